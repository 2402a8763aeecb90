' Lists the subfolders of the user's Bibliotheque folder, shows the selected folder's images as
' clickable thumbnails, and resizes FormGen's pending block by a percentage. Load fills the folder
' list, and selecting the first entry fills the image panel. It then restores the saved percentage
' and sets isLoad, so that only later changes to the percentage write SizePourcent and resize
' FormGen.TempBlocs.
Partial Public Class AccessBiblio

    ''' <summary>
    ''' Stays False until Load ends, so the Value set during Load neither overwrites SizePourcent
    ''' nor touches FormGen.TempBlocs.
    ''' </summary>
    Public isLoad As Boolean = False

    Private Sub AccessBiblio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListeFolders()
        'recherche du pourcent sauvegarde
        Try
            ' If SizePourcent fails to convert or lies outside the control's range, the Catch
            ' falls back to 100.
            NumericPourcent.Value = CDec(SizePourcent)
        Catch ex As Exception
            NumericPourcent.Value = 100
        End Try
        'on autorise les changement automatique
        isLoad = True
    End Sub

    Private Sub ListeFolders()
        Me.ListeFolder.Items.Clear()
        Dim fileARRAY() As String = System.IO.Directory.GetFileSystemEntries(UserFolder & "\Bibliotheque")
        Dim tempFIL As String
        For Each TempOBJ As String In fileARRAY
            ' Removes the library path, then the separator, leaving only the entry name.
            tempFIL = Mid(TempOBJ, Len(UserFolder & "\Bibliotheque") + 1)
            tempFIL = Replace(Replace(tempFIL, "\", ""), "/", "")
            ' Only directories are added; plain files at the library root are skipped.
            If System.IO.File.Exists(TempOBJ) Then
            Else
                Me.ListeFolder.Items.Add(tempFIL)
            End If
        Next
        If Me.ListeFolder.Items.Count > 0 Then
            ' Setting index 0 raises SelectedIndexChanged, which fills the panel with the first
            ' folder's images.
            Me.ListeFolder.SelectedIndex = 0
        End If
    End Sub

    Private Sub ListeFolder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeFolder.SelectedIndexChanged
        Call ListeImages(Me.ListeFolder.Text)
    End Sub

    ''' <summary>
    ''' Replaces the pictures of Panel_Images with those of Bibliotheque\folder, four a row. Each
    ''' PictureBox holds its picture's full path in Tag, and a click hands it to AddElementBlocTemp.
    ''' </summary>
    Private Sub ListeImages(ByVal folder As String)
        Me.Panel_Images.Controls.Clear()
        Dim n As Integer = 0
        For Each fichier As String In System.IO.Directory.GetFiles(UserFolder & "\Bibliotheque\" & folder)
            If isImage(fichier) Then
                Dim pic As New PictureBox
                pic.SizeMode = PictureBoxSizeMode.Zoom
                pic.Size = New Size(90, 90)
                ' Cells are 98 pixels apart, so the fifth image (n = 4) lands at (4, 102),
                ' starting row two.
                pic.Location = New Point(4 + (n Mod 4) * 98, 4 + (n \ 4) * 98)
                pic.Image = Image.FromFile(fichier.Replace("\", "/"))
                pic.Tag = fichier
                pic.Cursor = Cursors.Hand
                AddHandler pic.Click, AddressOf FormGen.AddElementBlocTemp
                Me.Panel_Images.Controls.Add(pic)
                n += 1
            End If
        Next
    End Sub

    Private Sub NumericPourcent_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericPourcent.ValueChanged
        If isLoad Then
            SizePourcent = Me.NumericPourcent.Value
            If FormGen.TempBlocs Is Nothing = False Then
                ' Offsets use the unscaled image size while Width and Height are scaled: a
                ' 200-wide image at 50% gives X = -100 and Width = 100.
                FormGen.TempBlocs.X = FormGen.TempimgDATA.Width / 2 * -1
                FormGen.TempBlocs.Y = FormGen.TempimgDATA.Height / 2 * -1
                FormGen.TempBlocs.Width = FormGen.TempimgDATA.Width * (SizePourcent / 100)
                FormGen.TempBlocs.Height = FormGen.TempimgDATA.Height * (SizePourcent / 100)
            End If
        End If
    End Sub
End Class
