Imports System.IO.Compression

''' <summary>
''' End-to-end tests that start a plan through NewPlan, drive its controls and helper forms, then
''' check the blocks, the form's state and the files in the user folder.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' A plain file is put in a library subfolder beside the program before the start, so the test
    ''' can check that starting does not turn that file into a folder.
    ''' </summary>
    <Fact>
    Sub Start_CreatesTheUserFolders()
        Dim notes As String = Path.Combine(Application.StartupPath, "Bibliotheque", "Animaux", "notes.txt")
        File.WriteAllText(notes, "")
        Dim f As FormP
        ' Try/Finally removes the planted file even when NewPlan throws.
        Try
            f = NewPlan(Nothing)
        Finally
            File.Delete(notes)
        End Try
        For Each d As String In {"Bibliotheque", "Files", "decompress", "Floor", "RenderHTML"}
            Assert.True(Directory.Exists(WriteUserFolder.UserFolder & "\" & d), d)
        Next
        Assert.False(Directory.Exists(WriteUserFolder.UserFolder & "\Bibliotheque\Animaux\notes.txt"))
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\loca.txt"))
        ' Assert.Same checks identity: FormGen must hold the very form NewPlan returned.
        Assert.Same(f, WriteUserFolder.FormGen)
    End Sub

    ''' <summary>
    ''' Picking a picture arms the clip-art tool, each left click drops one copy and the right click
    ''' ends it, so two clicks give two blocks and outil is back to 0.
    ''' </summary>
    <Fact>
    Sub ClipArt_EachLeftClickDropsACopyUntilARightClick()
        Dim f As FormP = NewPlan()
        Dim b As New AccessBiblio
        b.Show()
        ' Sorting first keeps the check independent of the order the list box was filled in.
        Dim dossiers As List(Of String) = b.ListeFolder.Items.Cast(Of String).ToList()
        dossiers.Sort()
        Assert.Equal({"Animaux", "Mobilier"}, dossiers)
        Assert.Equal(2, b.Panel_Images.Controls.Count)
        Dim pic As PictureBox = b.Panel_Images.Controls(0)
        Raise(pic, "OnClick", EventArgs.Empty)
        ClickAt(f, 40, 20)
        ClickAt(f, -60, -30)
        ClickAt(f, 0, 0, MouseButtons.Right)
        Assert.Equal(2, f.BaseBlocs.Count)
        Assert.Equal(0, f.outil)
        Assert.Equal(40, f.BaseBlocs(0).X)
        ' The second block's data is the bare file name of the picture's Tag, and that file must
        ' exist among the user files.
        Assert.True(File.Exists(UserFile(f.BaseBlocs(1).data)))
        Assert.Equal(Path.GetFileName(pic.Tag), f.BaseBlocs(1).data)
    End Sub

    ''' <summary>
    ''' The title starts on the 70 banner; with the 13 characters of "Salle de jeux" it must switch
    ''' to the 166 banner, width 166, with that banner file among the user files.
    ''' </summary>
    <Fact>
    Sub InsertTitle_ThenEditItsText_PicksTheBannerByLength()
        Dim f As FormP = NewPlan()
        Dim titre As Cbloc = TitleWithMenu(f)
        Assert.Equal(1, f.BaseBlocs.Count)
        Assert.Equal(10, titre.TypeGeo)
        Assert.Equal("title_ba_70.png", titre.data)
        Assert.Same(titre, f.menuBlocs)
        ClickAt(f, f.toolPoints(0).X, f.toolPoints(0).Y)
        Assert.True(f.PanelTitle.Visible)
        f.TextObj.Text = "Salle de jeux"
        f.BtnValidEditTitle.PerformClick()
        Assert.Equal("title_ba_166.png", titre.data)
        Assert.Equal(166, titre.Width)
        Assert.Equal("Salle de jeux", titre.texte)
        Assert.True(File.Exists(UserFile("title_ba_166.png")))

        ' The menu is reopened after a click away, this time to check that BtnOverview hides the
        ' edit panel.
        ClickAt(f, 100, 50)
        Pump(400)
        ClickAt(f, f.toolPoints(0).X, f.toolPoints(0).Y)
        f.BtnOverview.PerformClick()
        Assert.False(f.PanelTitle.Visible)
        f.CloseoverViewForm()
    End Sub

    ''' <summary>
    ''' All 20 blocks must be background tiles (TypeGeo 2) with existing files, so the picture
    ''' yields tiles and nothing else.
    ''' </summary>
    <Fact>
    Sub BackgroundPicture_IsCutIntoTwentyTiles()
        Dim f As FormP = PlanWithBackground()
        Dim fonds As Integer = 0
        For i As Integer = 0 To f.BaseBlocs.Count - 1
            If f.BaseBlocs(i).TypeGeo = 2 AndAlso File.Exists(UserFile(f.BaseBlocs(i).data)) Then fonds += 1
        Next
        Assert.Equal(20, fonds)
        Assert.Equal(20, f.BaseBlocs.Count)
    End Sub

    ''' <summary>
    ''' The package must hold exactly three entries, and reopening it after the user files are wiped
    ''' must bring back the block, zoom, origin and background colour.
    ''' </summary>
    <Fact>
    Sub SaveThenOpen_RestoresThePlanAndItsBackgroundColour()
        Dim f As FormP = NewPlan()
        f.BtnTitle.PerformClick()
        ClickAt(f, 100, 50)
        f.BaseBlocs(0).texte = "Accueil"
        f.backgroundcolor = Color.Navy
        f.zoom = 0.5
        f.origine = New PointF(300, 200)
        f.calculRender()
        Dim plan As String = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "plan.seldevik")
        f.cheminFile = plan
        f.EnregistrerToolStripMenuItem.PerformClick()
        Using zip As ZipArchive = ZipFile.OpenRead(plan)
            Dim noms As List(Of String) = zip.Entries.Select(Function(en) en.Name).ToList()
            noms.Sort()
            Assert.Equal({"overviewseldevik.jpg", "seldevik.xml", "title_ba_70.png"}, noms)
        End Using

        ' The view is reset and the user files erased, so every value asserted below must come
        ' from the package.
        f.backgroundcolor = Color.LightGray
        f.zoom = 1
        f.origine = New PointF(0, 0)
        WriteUserFolder.Efface_Fichiers()
        Dim tf As New T3DFiles(UserFile(""))
        tf.Extract(plan, UserFile(""))
        ' ouvrirPlan returns the blocks and also sets zoom, origine and backgroundcolor on f, as
        ' the asserts below show.
        f.BaseBlocs = ouvrirPlan(UserFile("seldevik.xml"), f)
        Assert.Equal(1, f.BaseBlocs.Count)
        Assert.Equal("Accueil", f.BaseBlocs(0).texte)
        Assert.Equal(100, f.BaseBlocs(0).X)
        Assert.True(File.Exists(UserFile("title_ba_70.png")))
        Assert.Equal(0.5F, f.zoom)
        Assert.Equal(New PointF(300, 200), f.origine)
        ' ToArgb is compared because Color equality also compares whether a colour is named, and a
        ' colour rebuilt from the file need not be the named Navy.
        Assert.Equal(Color.Navy.ToArgb(), f.backgroundcolor.ToArgb())
    End Sub

    ''' <summary>
    ''' 20 background tiles, one clip-art picture and one title make the 22 data elements expected
    ''' in the exported XML, each naming a file copied beside it.
    ''' </summary>
    <Fact>
    Sub ExportHtml_LeavesThePageThePlanAndItsPictures()
        Dim f As FormP = PlanWithBackground()
        Dim b As New AccessBiblio
        b.Show()
        Raise(b.Panel_Images.Controls(0), "OnClick", EventArgs.Empty)
        ClickAt(f, 40, 20)
        ClickAt(f, 0, 0, MouseButtons.Right)
        f.BtnTitle.PerformClick()
        ClickAt(f, 100, 50)
        f.BaseBlocs(f.BaseBlocs.Count - 1).texte = "Accueil"
        ' A file whose name contains ".exe" is planted among the user files; no folder of that
        ' name may appear in the export.
        File.WriteAllText(UserFile("carte.exe.png"), "")

        Dim dossier As String = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "export")
        Directory.CreateDirectory(dossier)
        f.GoToFolder(dossier)
        Assert.False(Directory.Exists(Path.Combine(dossier, "seldevik", "carte.exe.png")))
        Assert.True(File.Exists(Path.Combine(dossier, "index.html")))
        Assert.True(File.Exists(Path.Combine(dossier, "javascript", "seldevik.js")))
        Dim xml As New Xml.XmlDocument
        xml.Load(Path.Combine(dossier, "seldevik", "seldevik.xml"))
        Dim images As Xml.XmlNodeList = xml.GetElementsByTagName("data")
        Assert.Equal(22, images.Count)
        For Each n As Xml.XmlNode In images
            Assert.True(File.Exists(Path.Combine(dossier, "seldevik", n.InnerText)), n.InnerText)
        Next
    End Sub

    <Fact>
    Sub Language_FrenchCaptionsAtTheNextStart()
        Dim f As FormP = NewPlan("fr-FR")
        Assert.Equal("Fichier", f.FichierToolStripMenuItem.Text)
        Assert.Equal("Enregistrer", f.EnregistrerToolStripMenuItem.Text)
        Assert.Equal("Aide", f.HelpToolStripMenuItem.Text)
        Assert.Equal("Insérer un titre", f.BtnTitle.Text)
        Assert.Equal("Exporter en HTML", f.ToolExportHtml.Text)
        Assert.Equal("Modifier l'objet", f.LabelTitreText.Text)
        Assert.Equal("Texte :", f.LabelTitre.Text)
        Assert.Equal("Fermer", f.BtnClose.Text)

        ' The separator sits before Save, so the translated item is at index 1 of the drop-down.
        Dim barre = Function()
                        Dim m As New MenuStrip
                        m.Items.Add(New ToolStripMenuItem("File", Nothing, New ToolStripSeparator, New ToolStripMenuItem("Save")))
                        Return m
                    End Function
        ' One menu sits on the form and another inside a panel, so traducAll must reach menus
        ' nested in child controls.
        Dim fenetre As New Form, panneau As New Panel
        Dim haut As MenuStrip = barre(), dedans As MenuStrip = barre()
        fenetre.Controls.Add(haut)
        fenetre.Controls.Add(panneau)
        panneau.Controls.Add(dedans)
        traducAll(fenetre)
        Assert.Equal("Enregistrer", CType(haut.Items(0), ToolStripMenuItem).DropDownItems(1).Text)
        Assert.Equal("Enregistrer", CType(dedans.Items(0), ToolStripMenuItem).DropDownItems(1).Text)
    End Sub

    ''' <summary>
    ''' The layer list starts with the all-layers entry; importing MURS and MEUBLES renders
    ''' render_dxf.png, and Instamap then lays the drawing as 20 background tiles.
    ''' </summary>
    <Fact>
    Sub DxfImport_LaysTheTickedLayersAsBackground()
        Dim f As FormP = NewPlan()
        Dim dxf As New FormImportDxf
        dxf.Show()
        dxf.loadDXF(TestDxf())
        Assert.Equal({"Tous les calques", "MURS", "MEUBLES"}, dxf.ListeCalques.Items.Cast(Of String))
        dxf.ListeCalques.SetItemChecked(1, True)
        dxf.ListeCalques.SetItemChecked(2, True)
        dxf.BtnImportCalque.PerformClick()
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\decompress\render_dxf.png"))
        Assert.True(dxf.BtnInstamap.Enabled)
        dxf.BtnInstamap.PerformClick()
        Assert.Equal(20, f.BaseBlocs.Count)
        Assert.Equal(2, f.BaseBlocs(0).TypeGeo)
        Assert.True(File.Exists(UserFile(f.BaseBlocs(19).data)))

        ' The arguments alternate DXF group codes and values: one MURS layer and a single
        ' 10000-unit line, to check that a wide drawing still enables Instamap.
        Dim large As New FormImportDxf
        large.Show()
        large.loadDXF(DxfFile("0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER", "0", "LAYER", "2", "MURS", "62", "1", "6", "CONTINUOUS", "0", "ENDTAB", "0", "ENDSEC",
                              "0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "MURS", "10", "0.0", "20", "0.0", "11", "10000.0", "21", "0.0", "0", "ENDSEC", "0", "EOF"))
        large.ListeCalques.SetItemChecked(1, True)
        large.BtnImportCalque.PerformClick()
        Assert.True(large.BtnInstamap.Enabled)
    End Sub

    ''' <summary>
    ''' Under en-US the reader must keep the decimals of the file's numbers, such as 100.5, 50.25
    ''' and the radius 12.5.
    ''' </summary>
    <Fact>
    Sub DxfImport_ReadsTheFileNumbersUnderEnglish()
        NewPlan("en-US")
        Dim s As convertDxfToSchemaEntity = LoadDxf(0)
        Dim ligne As CBlocDXF = Trouve(s, Function(b) b.TypeGeo = 1 AndAlso b.Block = "" AndAlso b.X = 0 AndAlso b.Y = 0).Single()
        Dim cercle As CBlocDXF = Trouve(s, Function(b) b.TypeGeo = 2).Single()
        Assert.Equal(New Single() {0, 0, 100.5F, 50.25F}, New Single() {ligne.X, ligne.Y, ligne.X1, ligne.Y1})
        Assert.Equal(New Single() {40, 20, 12.5F}, New Single() {cercle.X, cercle.Y, cercle.RAYON})
    End Sub

    ''' <summary>
    ''' The second menu point starts a move: a right click cancels and leaves the title at (100,
    ''' 50), a left click drops it at the clicked point.
    ''' </summary>
    <Fact>
    Sub MoveBlock_RadialMenuThenAClickDropsItElsewhere()
        Dim f As FormP = NewPlan()
        TitleWithMenu(f)
        ClickAt(f, f.toolPoints(1).X, f.toolPoints(1).Y)
        ClickAt(f, -200, -80, MouseButtons.Right)
        Assert.Equal(New PointF(100, 50), New PointF(f.BaseBlocs(0).X, f.BaseBlocs(0).Y))
        ClickAt(f, 100, 50)
        Pump(400)
        ' While carried, the block is out of BaseBlocs, so the count is 0 and outil is 3 until the
        ' drop.
        ClickAt(f, f.toolPoints(1).X, f.toolPoints(1).Y)
        Assert.Equal(0, f.BaseBlocs.Count)
        Assert.Equal(3, f.outil)
        ClickAt(f, -200, -80)
        Assert.Equal(1, f.BaseBlocs.Count)
        Assert.Equal(New PointF(-200, -80), New PointF(f.BaseBlocs(0).X, f.BaseBlocs(0).Y))
        Assert.Equal(0, f.outil)
    End Sub

    ''' <summary>
    ''' The third menu point deletes the block and clears menuBlocs, so no menu stays on a removed
    ''' block.
    ''' </summary>
    <Fact>
    Sub DeleteBlock_RadialMenuDeleteButton()
        Dim f As FormP = NewPlan()
        TitleWithMenu(f)
        ClickAt(f, f.toolPoints(2).X, f.toolPoints(2).Y)
        Assert.Equal(0, f.BaseBlocs.Count)
        Assert.Null(f.menuBlocs)
    End Sub

    ''' <summary>
    ''' Dragging from (300, 300) to (350, 330) must move the origin by (50, 30), with TempRender at
    ''' the negative of the origin's X.
    ''' </summary>
    <Fact>
    Sub PanAndZoom_DragMovesTheOriginAndTheWheelZoomsWithinItsBounds()
        Dim f As FormP = NewPlan()
        Dim depart As PointF = f.origine
        Raise(f.Ecran, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 300, 300, 0))
        Raise(f.Ecran, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 300, 300, 0))
        Raise(f.Ecran, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 350, 330, 0))
        Raise(f.Ecran, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 350, 330, 0))
        Assert.Equal(New PointF(depart.X + 50, depart.Y + 30), f.origine)
        Assert.Equal(-f.origine.X, f.TempRender.X)
        ' Width on a disposed GDI+ image throws ArgumentException, so this proves calculRender
        ' disposes the previous render.
        Dim ancien As Image = f.TempRender.dataFile
        f.calculRender()
        Assert.Throws(Of ArgumentException)(Function() ancien.Width)

        ' One wheel step down (delta -120) divides the zoom by 1.15.
        Raise(f, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Assert.Equal(1 / 1.15F, f.zoom, 3)
        ' 1.15 to the tenth is about 4.05, so ten steps give about 0.247; the range shows no step
        ' is taken once the zoom is at or under 0.25.
        For i As Integer = 1 To 20
            Raise(f, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Next
        Assert.InRange(f.zoom, 0.25F / 1.15F, 0.25F)
        Pump(1300)
        ' The render must be as wide as the screen in plan units, Ecran.Width divided by zoom.
        Assert.Equal(f.Ecran.Width / f.zoom, f.TempRender.Width, 0)
        For i As Integer = 1 To 20
            Raise(f, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        Next
        ' Exactly 1.0 after twenty steps up, so zooming in stops at 1.
        Assert.Equal(1.0F, f.zoom)
    End Sub

    ''' <summary>
    ''' BtnOverview must rebuild the site in RenderHTML, page, script, plan XML and the title's
    ''' banner, then show the overview window.
    ''' </summary>
    <Fact>
    Sub Overview_RebuildsTheSiteAndOpensItsWindow()
        Dim f As FormP = NewPlan()
        f.BtnTitle.PerformClick()
        ClickAt(f, 100, 50)
        f.BtnOverview.PerformClick()
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\RenderHTML\index.html"))
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\RenderHTML\javascript\seldevik.js"))
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\RenderHTML\seldevik\seldevik.xml"))
        Assert.True(File.Exists(WriteUserFolder.UserFolder & "\RenderHTML\seldevik\title_ba_70.png"))
        Assert.True(f.overViewForm.Visible)
        f.CloseoverViewForm()
    End Sub
End Class
