Public Class FormImport

    ''' <summary>
    ''' The window stays disabled while a picture is chosen. It is enabled again before it closes,
    ''' since Mono ignores closing a disabled window, or when no path comes back.
    ''' </summary>
    Private Sub BtnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImage.Click

        Me.Enabled = False
        Dim cheminImage As String = AquerirIMG()
        If cheminImage <> "" Then
            FormGen.creationPartitionImage(cheminImage)
            Me.Enabled = True
            Me.Close()
        Else
            Me.Enabled = True
        End If

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub
    
    Private Sub BtnCAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCAD.Click
        '======= importation image PlanDXF
        Dim resultat As DialogResult = OpenFileDxf.ShowDialog()

        ' Any other dialog result goes on to the file name test below.
        If resultat = Windows.Forms.DialogResult.Cancel Or resultat = Windows.Forms.DialogResult.Abort Then
            Exit Sub
        End If
        If OpenFileDxf.FileName <> "" Then
            Me.Enabled = False
            ' The DXF window is shown before the file is loaded into it, and this window closes
            ' straight after.
            Dim f As New FormImportDxf
            f.Show()
            f.loadDXF(OpenFileDxf.FileName)
            Me.Enabled = True
            Me.Close()
        Else
            Me.Enabled = True
        End If
    End Sub



End Class
