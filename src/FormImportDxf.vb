' Imports a DXF drawing as a picture. loadDXF copies the file into the user's decompress folder,
' reads it through convertDxfToSchemaEntity and fills the layer checklist. The import button turns
' each checked layer's elements into CEntity objects, which collect in schemaObjets. While doing
' so it maps DXF colour indices and line weights to display values. chargeImage draws those
' objects into a 2000-pixel-wide bitmap, saves it as render_dxf.png and shows a copy in the
' preview. The Instamap button then copies that PNG under a unique name into the Files folder,
' hands the name to FormGen and closes the form.
Imports System.IO

Public Class FormImportDxf
    ''' <summary>
    ''' Path of the working copy in the decompress folder, set by loadDXF and passed to the reader.
    ''' </summary>
    Dim chemindxf As String = ""
    Dim lecteurDXF As convertDxfToSchemaEntity
    ''' <summary>
    ''' Every imported entity is collected here, and chargeImage draws this collection.
    ''' </summary>
    Dim schemaObjets As CEntitys
    Public Sub loadDXF(ByVal pathdxf As String)
        ' The reader opens the copy rather than the chosen file, and chemindxf below is built from
        ' the same destination path.
        copieFileExecute(pathdxf, UserFolder & "\decompress\" & nomFichier(pathdxf))
        lecteurDXF = New convertDxfToSchemaEntity
        schemaObjets = New CEntitys
        Cursor = Cursors.WaitCursor
        Refresh()
        chemindxf = UserFolder & "\decompress\" & nomFichier(pathdxf)
        ' Loading advances the bar in fixed steps of 25, 30 and 35 out of 100, then ListeDesBlocks
        ' rescales it to the object count.
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 25 : ProgressBar1.Refresh()
        lecteurDXF.chargeFichier(chemindxf)
        ProgressBar1.Value = 30 : ProgressBar1.Refresh()
        ' The order of the checklist items is the layer index that the import button later passes
        ' to ImportCalque.
        lecteurDXF.trouveCalques(ListeCalques)
        ProgressBar1.Value = 35 : ProgressBar1.Refresh()
        ListeDesBlocks()
        Cursor = Cursors.Default
    End Sub
    Private Sub FormImportDxf_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lecteurDXF = New convertDxfToSchemaEntity
        lecteurDXF.FImportDXF = Me
        ' schemaObjets is created again only when a file is loaded, so each import click adds to
        ' the objects from earlier clicks.
        schemaObjets = New CEntitys
    End Sub
    ''' <summary>
    ''' Loads block elements and gathers each distinct block name once into a semicolon-delimited
    ''' string. For example, blocks A, B, A give ";A;;B;", because the second A finds ";A;" already
    ''' present.
    ''' </summary>
    Private Sub ListeDesBlocks()
        lecteurDXF.chargeElementsForBlock()

        Dim blocsTrouves As String = ""
        Dim compexx As Integer = 0

        ProgressBar1.Maximum = lecteurDXF.objetsDXF.Count()
        For i As Integer = 0 To lecteurDXF.objetsDXF.Count - 1
            Dim ligneCalque As CBlocDXF = lecteurDXF.objetsDXF.Item(i)
            If ligneCalque.Block <> "" And blocsTrouves.IndexOf(";" & ligneCalque.Block & ";") = -1 Then
                blocsTrouves &= ";" & ligneCalque.Block & ";"
            End If
            compexx += 1
            ' The counter resets after passing 1000, so the bar is redrawn about once every 1001
            ' objects, and the last line sets it full.
            If compexx > 1000 Then
                ProgressBar1.Value = i : ProgressBar1.Refresh()
                compexx = 0

            End If
        Next
        ProgressBar1.Value = lecteurDXF.objetsDXF.Count()
    End Sub

    ''' <summary>
    ''' j is the item's position in the checklist, so it matches the layer numbering filled by
    ''' trouveCalques. Checked layers are imported one after another into the same collection.
    ''' </summary>
    Private Sub BtnImportCalque_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImportCalque.Click
        Dim j As Integer

        For Each calD As String In ListeCalques.Items
            ' IndexOf looks the item up by its text, so if two layers share a name, the check
            ' state read is that of the first one.
            Dim etatCoche As CheckState = ListeCalques.GetItemCheckState(ListeCalques.Items.IndexOf(calD))
            If etatCoche = CheckState.Checked Then
                ImportCalque(j)
            End If
            j += 1
        Next
        ' The drawing is rendered once after all checked layers are added, and only then can the
        ' Instamap export run.
        chargeImage()
        BtnInstamap.Enabled = True

    End Sub

    ''' <summary>
    ''' Selects layer i in the reader, loads its elements and copies each element that is not part
    ''' of a block into a new CEntity. With i = -1 nothing is converted, but the bar is still set
    ''' full.
    ''' </summary>
    Private Sub ImportCalque(ByVal i As Integer)
        Dim compex As Integer = 0
        Dim compe As Integer = 0

        Cursor = Cursors.WaitCursor
        Dim ligneCalque As CBlocDXF
        If i <> -1 Then
            ProgressBar1.Maximum = 5000
            ProgressBar1.Value = 0 : ProgressBar1.Refresh()
            ' loadDXF replaces lecteurDXF with a new instance without setting FImportDXF, so it is set
            ' again here before loading elements.
            lecteurDXF.FImportDXF = Me
            lecteurDXF.changeNumCalque(i)
            lecteurDXF.chargeElements()
            ProgressBar1.Value = 0 : ProgressBar1.Refresh()
            ' compex wraps from 4999 to 0 so the value stays within Maximum 5000. compe counts to
            ' 101, so the bar moves every 102 non-block elements.
            For j As Integer = 0 To lecteurDXF.objetsDXF.Count - 1
                ligneCalque = lecteurDXF.objetsDXF.Item(j)
                ' le test suivant  ligneCalque.Block evite l'import des blocks
                If ligneCalque.Block = "" Then
                    Dim ajouteObjet As Boolean = True
                    If ajouteObjet = True Then
                        Dim z As New CEntity(ligneCalque.TypeGeo)


                        ' Coordinates are copied for every type. The branches below repeat some of
                        ' them and add type-specific data: angles for type 3, radius for types 2
                        ' and 3, and text, height and underline for type 5.
                        z.X = ligneCalque.X
                        z.Y = ligneCalque.Y
                        z.X1 = ligneCalque.X1
                        z.Y1 = ligneCalque.Y1
                        z.X2 = ligneCalque.X2
                        z.Y2 = ligneCalque.Y2
                        If z.TypeGeo = 1 Then
                            z.X = ligneCalque.X
                            z.Y = ligneCalque.Y
                            z.X1 = ligneCalque.X1
                            z.Y1 = ligneCalque.Y1
                        End If
                        If z.TypeGeo = 3 Then  'arc circle
                            z.AngelDep = ligneCalque.AngelDep
                            z.AngelEcart = ligneCalque.AngelEcart
                        End If
                        If z.TypeGeo = 3 Or z.TypeGeo = 2 Then  'arc circle&cercle
                            'cercle
                            z.X = ligneCalque.X
                            z.Y = ligneCalque.Y
                            z.RAYON = ligneCalque.RAYON

                        End If
                        If z.TypeGeo = 5 Then
                            'speudo CERT
                            z.X = ligneCalque.X
                            z.Y = ligneCalque.Y
                            z.X1 = ligneCalque.X1
                            z.Y1 = ligneCalque.Y1
                            z.TEXTE = ligneCalque.TEXTE
                            z.sizeTexte = ligneCalque.TexteHeight
                            z.textsouligne = ligneCalque.textsouligne
                        End If

                        ' Colour goes through the DXF index table below, and the line weight is
                        ' bucketed into a pen width.
                        z.couleurTrait = trouveCouleurCorrespondante(ligneCalque.CouleurDXF)
                        z.epaisseur = trouveEpaisseurCorrespondante(ligneCalque.epaisseur)
                        z.typetrait = ligneCalque.typetrait
                        z.calque = ligneCalque.calque
                        z.ligneDXF = ligneCalque.ligneDXF
                        z.idstr = ligneCalque.ID
                        z.NAMEGROUPE = ligneCalque.NAMEGROUPE
                        ' Type 10 elements are converted but not kept in the collection.
                        If ligneCalque.TypeGeo <> 10 Then
                            schemaObjets.Add(z)
                        End If

                    End If
                    compex += 1
                    If compex > 4999 Then compex = 0
                    If compe > 100 Then
                        ProgressBar1.Value = compex : ProgressBar1.Refresh()
                        compe = 0
                    Else
                        compe += 1
                    End If
                End If
            Next



        End If


        ProgressBar1.Value = ProgressBar1.Maximum : ProgressBar1.Refresh()
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Converts a DXF colour index string with CInt, so a non-numeric value throws. Listed indices
    ''' get fixed colours and all others get Brown. For example, "1" gives red; "0", "7" and "255"
    ''' give white; "42" gives Brown.
    ''' </summary>
    Private Function trouveCouleurCorrespondante(ByVal c As String) As Color
        Select Case CInt(c)
            Case 255, 0
                Return Color.White
            Case 1
                Return Color.Red
            Case 2
                Return Color.FromArgb(255, 255, 0)
            Case 3
                Return Color.FromArgb(0, 255, 0)
            Case 4
                Return Color.FromArgb(0, 255, 255)
            Case 5
                Return Color.FromArgb(0, 0, 255)
            Case 6
                Return Color.FromArgb(255, 0, 255)
            Case 7
                Return Color.White
            Case 8
                Return Color.FromArgb(65, 65, 65)
            Case 40
                Return Color.FromArgb(255, 191, 0)
            Case 90
                Return Color.Chartreuse
            Case 170
                Return Color.Blue
            Case 191
                Return Color.FromArgb(212, 170, 255)
            Case 246
                Return Color.FromArgb(104, 0, 25)
            Case 247
                Return Color.FromArgb(104, 69, 78)
            Case 248
                Return Color.FromArgb(79, 0, 19)
            Case 249
                Return Color.FromArgb(79, 53, 59)
            Case 250
                Return Color.FromArgb(51, 51, 51)
            Case 251
                Return Color.FromArgb(80, 80, 80)
            Case 252
                Return Color.Gray
            Case 253
                Return Color.FromArgb(130, 130, 130)
            Case 254
                Return Color.FromArgb(190, 190, 190)
            Case Else
                Return Color.Brown
        End Select

    End Function
    ''' <summary>
    ''' Buckets a DXF line weight into a pen width in steps of 0.5. For example, 0.035 falls in the
    ''' 0.03–0.04 band and gives 2, any value from 0.08 up gives 4, and anything under 0.02,
    ''' negatives included, gives 1.
    ''' </summary>
    Private Function trouveEpaisseurCorrespondante(ByVal epp As Single) As Single
        If epp < 0.02F Then
            Return 1
        ElseIf epp >= 0.02F And epp < 0.03F Then
            Return 1.5
        ElseIf epp >= 0.03F And epp < 0.04F Then
            Return 2
        ElseIf epp >= 0.04F And epp < 0.05F Then
            Return 2.5
        ElseIf epp >= 0.05F And epp < 0.06F Then
            Return 3
        ElseIf epp >= 0.06F And epp < 0.08F Then
            Return 3.5
        ElseIf epp >= 0.08F Then
            Return 4
        ElseIf epp > 0.08 Then
            Return 5
        End If
        Return 1
    End Function
    ''' <summary>
    ''' When two segments share an endpoint, adds a type 6 entity running from ent1's far end
    ''' through the shared point to ent2's far end, with fill and stroke in one colour. Example:
    ''' ent1 (0,0)-(1,0) and ent2 (0,0)-(0,1) share (0,0), giving points (1,0), (0,0), (0,1).
    ''' </summary>
    Private Sub createRemplissageBy2lines(ByVal ent1 As CEntity, ByVal ent2 As CEntity, ByVal coul As String)
        Dim arePointIdentique As Boolean = False
        Dim PCommun As New System.Drawing.PointF
        ' Each match overwrites PCommun, so when several pairs of ends coincide, the last matching
        ' test decides the shared point.
        If ent1.X = ent2.X And ent1.Y = ent2.Y Then
            PCommun.X = ent1.X
            PCommun.Y = ent1.Y
            arePointIdentique = True
        End If
        If ent1.X1 = ent2.X And ent1.Y1 = ent2.Y Then
            PCommun.X = ent1.X1
            PCommun.Y = ent1.Y1
            arePointIdentique = True
        End If
        If ent2.X1 = ent1.X1 And ent2.Y1 = ent1.Y1 Then
            PCommun.X = ent2.X1
            PCommun.Y = ent2.Y1
            arePointIdentique = True
        End If
        If ent2.X1 = ent1.X And ent2.Y1 = ent1.Y Then
            PCommun.X = ent2.X1
            PCommun.Y = ent2.Y1
            arePointIdentique = True
        End If

        If arePointIdentique Then
            Dim p1, p2 As System.Drawing.PointF
            p1 = New System.Drawing.PointF
            If ent1.X = PCommun.X And ent1.Y = PCommun.Y Then
                p1.X = ent1.X1
                p1.Y = ent1.Y1
            Else
                p1.X = ent1.X
                p1.Y = ent1.Y
            End If
            p2 = New System.Drawing.PointF
            If ent2.X = PCommun.X And ent2.Y = PCommun.Y Then
                p2.X = ent2.X1
                p2.Y = ent2.Y1
            Else
                p2.X = ent2.X
                p2.Y = ent2.Y
            End If
            Dim z As New CEntity(6)

            z.X = p1.X
            z.Y = p1.Y
            z.X1 = PCommun.X
            z.Y1 = PCommun.Y
            z.X2 = p2.X
            z.Y2 = p2.Y

            z.couleurRemplissage = trouveCouleurCorrespondante(coul)
            z.couleurTrait = z.couleurRemplissage

            schemaObjets.Add(z)

        End If

    End Sub

    ''' <summary>
    ''' Scales the drawing so its width fills 2000 pixels. For example, X from 100 to 500 gives
    ''' width 400 and coef 5, and Y from 0 to 100 gives a height of 500 pixels. The offset f is
    ''' (-500, 500), moving MinX to the left edge, with MaxY supplying the vertical offset.
    ''' </summary>
    Private Sub chargeImage()
        Dim largeurCanva As Integer = 2000

        Dim largeurOrigin As Integer = CInt(schemaObjets.MaxX(1) - schemaObjets.MinX(1))
        Dim hauteurOrigin As Integer = CInt(schemaObjets.MaxY(1) - schemaObjets.MinY(1))
        Dim hauteurCanva As Integer
        Dim coef As Single
        coef = largeurCanva / largeurOrigin
        ' At least one pixel high, for a drawing much wider than high.
        hauteurCanva = Math.Max(1, hauteurOrigin * coef)
        Dim f As New PointF(schemaObjets.MinX(1) * coef * -1, schemaObjets.MaxY(1) * coef)

        Dim rendu As Bitmap = New Bitmap(largeurCanva, hauteurCanva)
        Dim g As Graphics = Graphics.FromImage(rendu)

        ' Fill the background.
        g.Clear(PictureColor.BackColor)
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If schemaObjets IsNot Nothing Then
            ' calculPosH receives the same offset and scale before Paint draws with them.
            schemaObjets.calculPosH(f, coef, largeurOrigin, hauteurOrigin)
            schemaObjets.Paint(g, f, coef)

        End If

        Dim name As String = UserFolder & "\decompress" & "\render_dxf.png"
        ' Windows accepts forward slashes, so the saved path is equivalent to the backslash form
        ' used elsewhere.
        rendu.Save(name.Replace("\", "/"))
        Dim rendu2 As Image = rendu
        ' The preview gets a copy of the bitmap, not the one just saved, and the previous copy is
        ' released.
        If PictureOverview.Image IsNot Nothing Then PictureOverview.Image.Dispose()
        PictureOverview.Image = rendu2.Clone
        g.Dispose()
        rendu.Dispose()


    End Sub

    ''' <summary>
    ''' The export name joins two random numbers with the month, year, day, hour, minute and second,
    ''' so repeated exports do not overwrite each other.
    ''' </summary>
    Private Sub BtnInstamap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnInstamap.Click
        Dim name As String = UserFolder & "\decompress" & "\render_dxf.png"

        Dim largeur As Integer = Rnd() * 1500
        Dim hauteur As Integer = Rnd() * 1500
        Dim aleastr As String = largeur.ToString & "_" & Date.Now.Month & "_" & Date.Now.Year & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & Date.Now.Second & "_" & hauteur

        ' Renders again so the saved PNG matches the current background colour before it is
        ' copied.
        chargeImage()

        'execute traitement 
        Dim myfilename As String = UserFolder & "\Files\" & "render_dxf_" & aleastr & ".png"

        ' Both removal calls ignore errors, so a missing file does not stop the export.
        Try
            Kill(myfilename)
        Catch ex As Exception

        End Try

        Try
            File.Delete(myfilename)
        Catch ex As Exception

        End Try
        Try
            SimplifieImageByCopie(name, myfilename)

        Catch ex As Exception
            ' One retry. A second failure is shown, and the window stays open.
            Try
                SimplifieImageByCopie(name, myfilename)

            Catch ex2 As Exception
                MsgBox(ex2.Message)
                Exit Sub
            End Try
        End Try
        ' FormGen gets only the file name, and the file itself sits in the Files folder. The form
        ' closes only after a successful copy.
        WriteUserFolder.FormGen.creationPartitionImage("render_dxf_" & aleastr & ".png")
        Me.Close()


    End Sub

    ''' <summary>
    ''' Opens a colour picker with custom colours allowed.
    ''' </summary>
    Private Sub PictureColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureColor.Click
        Dim colorDialog As New ColorDialog
        colorDialog.AllowFullOpen = True

        ' Affiche la boite de dialogue
        ' et verifie que l'utilisateur a valide son choix
        If colorDialog.ShowDialog() = DialogResult.OK Then
            ' chargeImage clears the bitmap with PictureColor's background, so the new colour
            ' shows only after the redraw below.
            PictureColor.BackColor = colorDialog.Color
            PictureOverview.BackColor = PictureColor.BackColor
            chargeImage()
        End If
    End Sub
End Class
