Imports System.Reflection

''' <summary>
''' The rules the jobs rest on: drawing order and hit areas, the plan file, the user folder, the
''' dictionaries, the DXF reader and its geometry.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Calls a non-public instance method by name through reflection; an unknown name gives Nothing
    ''' and a NullReferenceException, an overloaded one an AmbiguousMatchException.
    ''' </summary>
    Private Shared Function Prive(ByVal obj As Object, ByVal nom As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(nom, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' A 20 by 20 block of the given TypeGeo at (x, y), with empty text and data empty unless a
    ''' file name is given.
    ''' </summary>
    Private Shared Function Bloc(ByVal type As Integer, ByVal x As Single, ByVal y As Single, Optional ByVal data As String = "") As Cbloc
        Dim b As New Cbloc(type)
        b.X = x
        b.Y = y
        b.Width = 20
        b.Height = 20
        b.data = data
        b.texte = ""
        Return b
    End Function

    ''' <summary>
    ''' Each picture has one colour named after it, so a pixel's colour tells which block was
    ''' painted last there: the banner covers the pictures, and without it the picture at Y 0 covers
    ''' the one at Y 4 while the red background shows at none of the tested pixels.
    ''' </summary>
    <Fact>
    Sub CBlocsPaint_BackgroundsFirstThenPicturesFromHighYThenBanners()
        NewPlan()
        For Each c As Color In {Color.Red, Color.Blue, Color.Lime, Color.Yellow}
            Using bmp As New Bitmap(20, 20)
                Graphics.FromImage(bmp).Clear(c)
                bmp.Save(UserFile(c.Name & ".png"))
            End Using
        Next
        Dim l As New CBlocs
        l.Add(Bloc(1, 0, 4, "Blue.png"))
        Dim banniere As Cbloc = Bloc(10, 0, -10, "Yellow.png")
        l.Add(banniere)
        l.Add(Bloc(1, 0, 0, "Lime.png"))
        l.Add(Bloc(2, 0, 0, "Red.png"))
        Using rendu As New Bitmap(100, 100)
            l.Paint(Graphics.FromImage(rendu), New PointF(50, 50), 1)
            Assert.Equal(Color.Yellow.ToArgb(), rendu.GetPixel(50, 45).ToArgb())
        End Using
        l.Remove(banniere.ID)
        Using rendu As New Bitmap(100, 100)
            l.Paint(Graphics.FromImage(rendu), New PointF(50, 50), 1)
            Assert.Equal(Color.Lime.ToArgb(), rendu.GetPixel(50, 45).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), rendu.GetPixel(50, 53).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), rendu.GetPixel(50, 33).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' 42.5 gives 42, so halves go to the even number; zeros pad the front to nine characters with
    ''' the minus sign counting as one, and a ten-digit value is not cut.
    ''' </summary>
    <Fact>
    Sub FormatY_RoundsHalfToEvenAndPadsToNine()
        Dim l As New CBlocs
        Assert.Equal("000000042", l.FormatY(42.5))
        Assert.Equal("000000043", l.FormatY(42.6))
        Assert.Equal("0000000-5", l.FormatY(-5))
        Assert.Equal("1000000000", l.FormatY(1.0E+9F))
    End Sub

    ''' <summary>
    ''' A click hits only strictly within 6 on each axis: (5.9, -5.9) gets the image at the origin,
    ''' not the block at (1, 1) whose Y gap is 6.9. Hovering uses 20: (19, -19) finds the image, the
    ''' (1, 1) block being exactly 20 away in Y. The background at the origin is not the one
    ''' returned.
    ''' </summary>
    <Fact>
    Sub HitAreas_ClickInsideTwelveAndHoverInsideForty()
        Dim l As New CBlocs
        l.Add(Bloc(2, 0, 0))
        Dim image As Cbloc = Bloc(1, 0, 0)
        l.Add(image)
        l.Add(Bloc(1, 1, 1))
        Dim banniere As Cbloc = Bloc(10, 100, 0)
        l.Add(banniere)
        Assert.True(l.EntityClickDown(New PointF(5.9, -5.9), 1))
        Assert.Equal(image.ID, l.LastIntTouch)
        Assert.False(l.EntityClickDown(New PointF(-6, 0), 1))
        Assert.True(l.EntityClickDown(New PointF(100, 0), 1))
        Assert.Equal(banniere.ID, l.LastIntTouch)
        Assert.Equal(image.ID, l.EntityOnMove(New PointF(19, -19), 1))
        Assert.Equal("", l.EntityOnMove(New PointF(21, 0), 1))
    End Sub

    ''' <summary>
    ''' Backgrounds before and after the image all go, and the image left is the same object.
    ''' </summary>
    <Fact>
    Sub RemoveAllFond_RemovesEveryBackgroundOnly()
        Dim l As New CBlocs
        l.Add(Bloc(2, 0, 0))
        l.Add(Bloc(2, 1, 0))
        Dim image As Cbloc = Bloc(1, 0, 0)
        l.Add(image)
        l.Add(Bloc(2, 2, 0))
        l.RemoveAllFond()
        Assert.Equal(1, l.Count)
        Assert.Same(image, l(0))
    End Sub

    ''' <summary>
    ''' An empty plan reports MinX 10000 and MaxY -10000. With margin 5 the bounds span -105 to 305,
    ''' 410 wide, so the zoom is 90 percent of the canvas width over 410 and the origin is (105, 55)
    ''' scaled by it; a block at X 50000 stops the zoom at 0.05.
    ''' </summary>
    <Fact>
    Sub ZoomEtendu_FitsThePlanBoundsIntoTheCanvas()
        Dim f As FormP = NewPlan()
        Assert.Equal(10000, f.BaseBlocs.MinX())
        Assert.Equal(-10000, f.BaseBlocs.MaxY())
        f.BaseBlocs.Add(Bloc(1, -100, 50))
        f.BaseBlocs.Add(Bloc(10, 300, -20))
        Assert.Equal(New Single() {-105, 305, -25, 55}, New Single() {f.BaseBlocs.MinX(5), f.BaseBlocs.MaxX(5), f.BaseBlocs.MinY(5), f.BaseBlocs.MaxY(5)})
        f.zoomEtendu()
        Assert.Equal(f.Ecran.Width * 0.9F / 410, f.zoom, 4)
        Assert.Equal(New PointF(105 * f.zoom, 55 * f.zoom), f.origine)
        f.BaseBlocs.Add(Bloc(1, 50000, 0))
        f.zoomEtendu()
        Assert.Equal(0.05F, f.zoom)
    End Sub

    ''' <summary>
    ''' Both differences must be below 17: 116.9 and 83.1 are 16.9 away and pass, 117 and 83 are
    ''' exactly 17 away and fail.
    ''' </summary>
    <Fact>
    Sub OnPoint_StrictlyInsideSeventeen()
        Assert.True(onPoint(New PointF(116.9, 83.1), New PointF(100, 100)))
        Assert.False(onPoint(New PointF(117, 100), New PointF(100, 100)))
        Assert.False(onPoint(New PointF(100, 83), New PointF(100, 100)))
    End Sub

    ''' <summary>
    ''' A missing file gives Nothing; only the plan entry closed by an end element is kept, and the
    ''' zoom text "0,5" is read as 0.5.
    ''' </summary>
    <Fact>
    Sub OuvrirPlan_MissingFileAndPlanWithoutEnd()
        Dim f As FormP = NewPlan()
        Assert.Null(ouvrirPlan(UserFile("absent.xml"), f))
        Dim xml As String = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "plan.xml")
        File.WriteAllText(xml, "<d><infos><zoom>0,5</zoom></infos><plan><id>a</id><TypeGeo>1</TypeGeo><end>end</end></plan><plan><id>b</id><TypeGeo>10</TypeGeo></plan></d>")
        Dim l As CBlocs = ouvrirPlan(xml, f)
        Assert.Equal(1, l.Count)
        Assert.Equal("a", l(0).ID)
        Assert.Equal(0.5F, f.zoom)
    End Sub

    ''' <summary>
    ''' Written under fr-FR, read under en-US: the origin (478.6, 300.4) comes back rounded to (479,
    ''' 300), while the block keeps 40, -12.5 and 21.12.
    ''' </summary>
    <Fact>
    Sub OuvrirPlan_ReadsAPlanSavedUnderFrenchUnderEnglish()
        NewPlan("fr-FR")
        Dim blocs As New CBlocs
        Dim b As Cbloc = Bloc(1, 40, -12.5)
        b.Width = 21.12
        blocs.Add(b)
        Dim xml As String = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "plan.xml")
        sauvegardePlan(blocs, xml, New PointF(478.6, 300.4), 1, Color.White)
        Dim f As FormP = NewPlan("en-US")
        Dim l As CBlocs = ouvrirPlan(xml, f)
        Assert.Equal(New PointF(479, 300), f.origine)
        Assert.Equal(New Single() {40, -12.5F, 21.12F}, New Single() {l(0).X, l(0).Y, l(0).Width})
    End Sub

    ''' <summary>
    ''' 18, 52 and 86 are 12, 34 and 56 in hexadecimal, giving "#123456".
    ''' </summary>
    <Fact>
    Sub ReturnColorHTML_NamesAndHexCodes()
        Assert.Equal("blue", ReturnColorHTML(Color.Blue))
        Assert.Equal("Red", ReturnColorHTML(Color.FromArgb(255, 0, 0)))
        Assert.Equal("#123456", ReturnColorHTML(Color.FromArgb(18, 52, 86)))
        Assert.Equal("transparent", ReturnColorHTML(Color.FromArgb(254, 255, 255)))
    End Sub

    <Fact>
    Sub CopieFileExecuteOne_NeverOverwrites()
        Dim dossier As String = Path.Combine(Path.GetTempPath(), "seldevik_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        File.WriteAllText(Path.Combine(dossier, "a.txt"), "nouveau")
        File.WriteAllText(Path.Combine(dossier, "b.txt"), "ancien")
        CopieFileExecuteOne(Path.Combine(dossier, "a.txt"), Path.Combine(dossier, "b.txt"))
        CopieFileExecuteOne(Path.Combine(dossier, "a.txt"), Path.Combine(dossier, "c.txt"))
        Assert.Equal("ancien", File.ReadAllText(Path.Combine(dossier, "b.txt")))
        Assert.Equal("nouveau", File.ReadAllText(Path.Combine(dossier, "c.txt")))
    End Sub

    <Fact>
    Sub ListerFichiers_GivesBareNamesAndSkipsExeAndFolders()
        NewPlan()
        Dim files As String = UserFile("")
        File.WriteAllText(Path.Combine(files, "seldevik.xml"), "")
        File.WriteAllText(Path.Combine(files, "setup.exe"), "")
        Directory.CreateDirectory(Path.Combine(files, "sous"))
        Assert.Equal(New Object() {"seldevik.xml"}, WriteUserFolder.listerFichiers().ToArray())
    End Sub

    ''' <summary>
    ''' " Nom : " finds the key "nom" and becomes "Name :", colon kept and outer spaces gone; a
    ''' blank translation leaves "Vide" as it is.
    ''' </summary>
    <Fact>
    Sub TradControl_KeepsTheColonAndSkipsBlankTranslations()
        Traduction.ParamTraduction = New Hashtable From {{"nom", "Name"}, {"vide", " "}}
        Dim nom As New Label With {.Text = " Nom : "}
        Dim vide As New Label With {.Text = "Vide"}
        tradControl(nom)
        tradControl(vide)
        Assert.Equal("Name :", nom.Text)
        Assert.Equal("Vide", vide.Text)
    End Sub

    ''' <summary>
    ''' The culture "xx-XX" is read from xx_XX.txt; keys are trimmed and lower-cased, so " SAVE "
    ''' repeats "save" and is dropped, and the line without a semicolon adds nothing.
    ''' </summary>
    <Fact>
    Sub ChargeDico_FirstEntryOfAKeyWins()
        Dim fichier As String = Path.Combine(Application.StartupPath, "traductor", "xx_XX.txt")
        File.WriteAllText(fichier, "Save;Premier" & vbCrLf & "no pair" & vbCrLf & " SAVE ;Second" & vbCrLf)
        Try
            ChargeDico("xx-XX")
        Finally
            File.Delete(fichier)
        End Try
        Assert.Equal("Premier", Traduction.ParamTraduction("save"))
        Assert.Equal(1, Traduction.ParamTraduction.Count)
    End Sub

    ''' <summary>
    ''' Font codes up to their semicolon and the braces are removed, and each \P becomes a new line,
    ''' with one after the last line too; two \P separators count as three lines.
    ''' </summary>
    <Fact>
    Sub DxfText_StripsFormattingAndCountsLines()
        Dim s As New convertDxfToSchemaEntity
        Assert.Equal("Hello", s.FindTexteSeul("\fArial|b0;Hello"))
        Assert.Equal("A" & vbNewLine & "B" & vbNewLine, s.FindTexteSeul("{\fArial;A\PB}"))
        Assert.Equal("Salon", s.FindTexteSeul("Salon"))
        Assert.Equal(3, s.nbLineStr("a\Pb\Pc"))
        Assert.Equal(2, s.nbLineStr("Hi!"))
        Assert.Equal(1, s.nbLineStr("Salon"))
    End Sub

    ''' <summary>
    ''' The counter-clockwise sweep from the first angle to the second: 350 to 10 wraps to 20, and
    ''' equal angles give 0, not a full turn.
    ''' </summary>
    <Fact>
    Sub CalculAngleEcart_CountsCounterClockwiseAcrossZero()
        Dim s As New convertDxfToSchemaEntity
        Assert.Equal(90.0F, Prive(s, "calculAngleEcart", 30.0F, 120.0F))
        Assert.Equal(20.0F, Prive(s, "calculAngleEcart", 350.0F, 10.0F))
        Assert.Equal(270.0F, Prive(s, "calculAngleEcart", 90.0F, 360.0F))
        Assert.Equal(0.0F, Prive(s, "calculAngleEcart", 45.0F, 45.0F))
    End Sub

    ''' <summary>
    ''' No MEUBLES element in this load, and four polyline segments, one of them from (0, 60) to (0,
    ''' 80); after changeNumCalque(1), chargeElements must load MURS elements outside any block.
    ''' </summary>
    <Fact>
    Sub DxfReader_LayerFilterAndClosedPolyline()
        NewPlan()
        Dim s As convertDxfToSchemaEntity = LoadDxf(1)
        Assert.Empty(Trouve(s, Function(b) b.calque = "MEUBLES"))
        Dim polyligne As List(Of CBlocDXF) = Trouve(s, Function(b) b.ligneDXF.StartsWith("LWPOLYLINE"))
        Assert.Equal(4, polyligne.Count)
        Assert.Single(Trouve(s, Function(b) b.TypeGeo = 1 AndAlso b.X = 0 AndAlso b.Y = 60 AndAlso b.X1 = 0 AndAlso b.Y1 = 80))
        s = LoadDxf(11)
        s.changeNumCalque(1)
        s.chargeElements()
        Assert.NotEmpty(Trouve(s, Function(b) b.calque = "MURS" AndAlso b.Block = ""))
    End Sub

    <Fact>
    Sub DxfReader_PolylinesCirclesUnlistedLayerHatchAndBlockText()
        NewPlan()
        Dim codes As New List(Of String) From {"0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER", "0", "LAYER", "2", "MURS", "62", "1", "6", "CONTINUOUS", "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "8", "0", "2", "ETIQ", "10", "0.0", "20", "0.0", "0", "MTEXT", "8", "MURS", "10", "1.0", "20", "2.0", "40", "2.5", "41", "30.0", "1", "Porte", "0", "ENDBLK", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "POLYLINE", "8", "MURS", "62", "5", "66", "1",
            "0", "VERTEX", "8", "MURS", "10", "0.0", "20", "0.0", "0", "VERTEX", "8", "MURS", "10", "10.0", "20", "0.0", "0", "VERTEX", "8", "MURS", "10", "10.0", "20", "10.0", "0", "SEQEND",
            "0", "POLYLINE", "8", "MURS", "66", "1", "0", "VERTEX", "8", "MURS", "10", "20.0", "20", "0.0", "0", "VERTEX", "8", "MURS", "10", "30.0", "20", "0.0", "0", "SEQEND",
            "0", "CIRCLE", "8", "MURS", "62", "3", "10", "100.0", "20", "0.0", "40", "5.0", "0", "CIRCLE", "8", "MURS", "10", "120.0", "20", "0.0", "40", "5.0",
            "0", "LINE", "8", "DIVERS", "10", "0.0", "20", "50.0", "11", "10.0", "21", "50.0", "0", "INSERT", "8", "MURS", "2", "ETIQ", "10", "100.0", "20", "50.0",
            "0", "HATCH", "8", "MURS", "2", "SOLID", "70", "1", "91", "1", "92", "2", "93", "302"}
        For i As Integer = 0 To 301
            codes.AddRange({"10", i & ".0", "20", "0.0"})
        Next
        codes.AddRange({"0", "ENDSEC", "0", "EOF"})
        Dim s As convertDxfToSchemaEntity = LoadDxf(0, DxfFile(codes.ToArray()))
        ' X, Y hold the later vertex and X1, Y1 the earlier, so "10,0,0,0" runs from (0, 0) to
        ' (10, 0); the first polyline's colour 5 reaches its vertices, and an element without code
        ' 62 gets "0".
        Dim segments = Trouve(s, Function(b) b.ligneDXF.StartsWith("VERTEX")).Select(Function(b) b.X & "," & b.Y & "," & b.X1 & "," & b.Y1 & ":" & b.CouleurDXF)
        Assert.Equal({"10,0,0,0:5", "10,10,10,0:5", "30,0,20,0:0"}, segments)
        Assert.Equal({"3", "0"}, Trouve(s, Function(b) b.TypeGeo = 2).Select(Function(b) b.CouleurDXF))
        Dim divers As CBlocDXF = Trouve(s, Function(b) b.calque = "DIVERS").Single()
        ' The line on DIVERS, a layer missing from the table, gets colour "0" and an empty line
        ' type.
        Assert.Equal({"0", ""}, {divers.CouleurDXF, divers.typetrait})
        ' The 302 hatch points, the count given under code 93, give 301 entities.
        Assert.Equal(301, s.BaseHatchs(0).baseentity.Count)
        Dim texte As CBlocDXF = Trouve(s, Function(b) b.NAMEGROUPE = "ETIQ" AndAlso b.TypeGeo = 5).Single()
        Assert.Equal("Porte", texte.TEXTE)
        Assert.Equal(3.0F, texte.TexteHeight)
    End Sub

    ''' <summary>
    ''' Centre (60, 60) and radius 10 are what LWBulgeCalc gives for a bulge of 1 from (70, 60) to
    ''' (50, 60): a bulge is the tangent of a quarter of the included angle, so 1 is a half circle
    ''' on a 20-long chord.
    ''' </summary>
    <Fact>
    Sub DxfReader_BulgeGivesAnArc()
        NewPlan()
        Dim s As convertDxfToSchemaEntity = LoadDxf(2)
        Dim arc As CBlocDXF = Trouve(s, Function(b) b.ligneDXF.StartsWith("LWPOLYLINE and Bulge")).Single()
        Assert.Equal(New Single() {60, 60, 10}, New Single() {arc.X, arc.Y, arc.RAYON})
        Assert.Equal(New PointF(60, 50), arc.ExtremMilieu)
        Assert.Empty(Trouve(s, Function(b) b.TypeGeo = 1 AndAlso b.Y = 60 AndAlso b.Y1 = 60))
    End Sub

    ''' <summary>
    ''' The PORTE line is copied to the insertion point, (200, 100) to (210, 100), with one TypeGeo
    ''' 10 element tied to PORTE.
    ''' </summary>
    <Fact>
    Sub DxfReader_InsertCopiesItsBlockAtTheInsertionPoint()
        NewPlan()
        Dim s As convertDxfToSchemaEntity = LoadDxf(0)
        Dim copie As CBlocDXF = Trouve(s, Function(b) b.NAMEGROUPE = "PORTE" AndAlso b.TypeGeo = 1).Single()
        Assert.Equal(New Single() {200, 100, 210, 100}, New Single() {copie.X, copie.Y, copie.X1, copie.Y1})
        Assert.Single(Trouve(s, Function(b) b.TypeGeo = 10 AndAlso b.Block = "PORTE"))
    End Sub

    ''' <summary>
    ''' For radius 10, start 270 and sweep 90, the ends are (0, 10) and (10, 0); trouveG2G3 gives 3
    ''' at the first, 2 at the second and 0 elsewhere, in both classes.
    ''' </summary>
    <Fact>
    Sub ArcEndsAndDirection_InCBlocDXFAndCEntity()
        For Each arc As Object In New Object() {New CBlocDXF(3), New CEntity(3)}
            arc.RAYON = 10
            arc.AngelDep = 270
            arc.AngelEcart = 90
            Assert.Equal(New PointF(0, 10), CType(arc.Extrem1, PointF))
            Assert.Equal(New PointF(10, 0), CType(arc.Extrem2, PointF))
            Assert.Equal(3, CInt(arc.trouveG2G3(arc.Extrem1)))
            Assert.Equal(2, CInt(arc.trouveG2G3(arc.Extrem2)))
            Assert.Equal(0, CInt(arc.trouveG2G3(New PointF(5, 5))))
        Next
    End Sub

    ''' <summary>
    ''' (5.2, 8.5) lies about 9.96 from the centre and (4, 5.5) about 6.8, so only the first is on
    ''' the arc; arcs differing only in sweep get different IDs.
    ''' </summary>
    <Fact>
    Sub ArcHits_QuarterFromNinetyChordsAlongTheArcAndKeysWithAngles()
        Dim quart As New CBlocDXF(3), autre As New CBlocDXF(3), cercle As New CBlocDXF(2)
        quart.RAYON = 10
        quart.AngelEcart = 90
        quart.AngelDep = 90
        Assert.True(quart.MouseOnAngle(New PointF(-5, -5)))
        quart.AngelDep = 270
        Assert.False(quart.MouseOnAngle(New PointF(5, -5)))
        Assert.False(quart.MouseOnArc(New PointF(4, 5.5)))
        Assert.True(quart.MouseOnArc(New PointF(5.2, 8.5)))
        autre.RAYON = 10
        autre.AngelDep = 90
        cercle.RAYON = 10
        Assert.NotEqual(quart.ID, autre.ID)
        Assert.NotEqual("", cercle.ID)
    End Sub

    ''' <summary>
    ''' At zoom 25 the line at X 100 is missed from 200 away and hit from 0.2 away, both overloads
    ''' agreeing.
    ''' </summary>
    <Fact>
    Sub MouseOnLine_KeepsItsToleranceAboveZoomTwenty()
        Dim ligne As New CEntity(1)
        ligne.X = 100 : ligne.Y = 0 : ligne.X1 = 100 : ligne.Y1 = 50
        Assert.False(ligne.MouseOnLine(New PointF(300, 20), 25))
        Assert.False(ligne.MouseOnLine(100, 0, 100, 50, New PointF(300, 20), 25))
        Assert.True(ligne.MouseOnLine(New PointF(100.2, 20), 25))
    End Sub

    ''' <summary>
    ''' Margins: the circle at X 20 with radius 3 spans 12 to 28, 5 beyond; the arc and the text
    ''' extend 1 beyond; MinY(0) and MaxY(0) give the bare line ends.
    ''' </summary>
    <Fact>
    Sub Bounds_OfCBlocDXFAndCEntity()
        Dim cercle As New CBlocDXF(2)
        cercle.X = 20
        cercle.RAYON = 3
        Assert.Equal(New Single() {12, 28}, New Single() {cercle.MinX(), cercle.MaxX()})
        Assert.StartsWith("CIRCLE X:20", cercle.toLiteral)
        Dim ligne As New CBlocDXF(1)
        ligne.X = 1 : ligne.Y = 2 : ligne.X1 = 5 : ligne.Y1 = -3
        Assert.Equal(New Single() {-3, 2}, New Single() {ligne.MinY(0), ligne.MaxY(0)})
        Assert.StartsWith("LINE", ligne.toLiteral)
        Dim arc As New CEntity(3)
        arc.RAYON = 10
        Assert.Equal(New Single() {-11, 11}, New Single() {arc.MinX(), arc.MaxY()})
        Dim texte As New CEntity(5)
        texte.X = 4 : texte.X1 = 9
        Assert.Equal(New Single() {3, 10}, New Single() {texte.MinX(), texte.MaxX()})
    End Sub

    ''' <summary>
    ''' (0, -1) gives 3 pi over 2, not minus pi over 2; a bulge of 1 over a chord of 2 gives a half
    ''' circle of radius 1 centred at (1, 0), and -1 gives start 360 and sweep 180.
    ''' </summary>
    <Fact>
    Sub FunctionGeo_DistanceAngleAndBulge()
        Assert.Equal(5.0F, distancepyta(0, 0, 3, 4))
        Assert.Equal(3 * Math.PI / 4, CDbl(angleVecteur(-1, 1)), 5)
        Assert.Equal(3 * Math.PI / 2, CDbl(angleVecteur(0, -1)), 5)
        Assert.Equal(0.0, CDbl(angleVecteur(0, 0)))
        Dim arc As CBlocDXF = LWBulgeCalc(New PointF(0, 0), New PointF(2, 0), 1)
        Assert.Equal(New Single() {1, 0, 1}, New Single() {arc.X, arc.Y, arc.RAYON})
        arc = LWBulgeCalc(New PointF(0, 0), New PointF(2, 0), -1)
        Assert.Equal(New Single() {360, 180}, New Single() {arc.AngelDep, arc.AngelEcart})
        arc = LWBulgeCalc(70, 60, 50, 60, 1.0)
        Assert.Equal(New Single() {60, 60, 10}, New Single() {arc.X, arc.Y, arc.RAYON})
    End Sub

    <Fact>
    Sub EnregistrerDiaAndImage_ReadBackWhatTheyWrite()
        Dim dossier As String = Path.Combine(Path.GetTempPath(), "seldevik_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        enregistrerDia(Path.Combine(dossier, "dia.xml"), New CEncaissement)
        Assert.NotNull(LoadDia(Path.Combine(dossier, "dia.xml")))
        Using bmp As New Bitmap(3, 2)
            EnregistrerImage(Path.Combine(dossier, "image.xml"), bmp)
        End Using
        Assert.Equal(New Size(3, 2), LoadImage(Path.Combine(dossier, "image.xml")).Size)
    End Sub

    ''' <summary>
    ''' Colour 1 is red, 0 and 7 white, unknown 999 brown; widths -1, 0.035, 0.06 and 0.5 map to 1,
    ''' 2, 3.5 and 4.
    ''' </summary>
    <Fact>
    Sub FormImportDxf_ColourAndLineWidthTables()
        Dim f As New FormImportDxf
        Assert.Equal(Color.Red, Prive(f, "trouveCouleurCorrespondante", "1"))
        Assert.Equal(Color.White, Prive(f, "trouveCouleurCorrespondante", "0"))
        Assert.Equal(Color.White, Prive(f, "trouveCouleurCorrespondante", "7"))
        Assert.Equal(Color.Brown, Prive(f, "trouveCouleurCorrespondante", "999"))
        Assert.Equal(1.0F, Prive(f, "trouveEpaisseurCorrespondante", -1.0F))
        Assert.Equal(2.0F, Prive(f, "trouveEpaisseurCorrespondante", 0.035F))
        Assert.Equal(3.5F, Prive(f, "trouveEpaisseurCorrespondante", 0.06F))
        Assert.Equal(4.0F, Prive(f, "trouveEpaisseurCorrespondante", 0.5F))
    End Sub
End Class
