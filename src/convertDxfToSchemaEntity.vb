''' <summary>
''' Turns an ASCII DXF drawing into CBlocDXF shapes and CHatch fills for the layer the user picked.
''' chargeFichier reads the file into TableauDXF, trouveCalques fills the layer arrays and list box,
''' changeNumCalque picks the layer, and chargeElements runs one forward scan per entity kind. Each
''' scan reads a group-code line as CLigneOLD and its value as CLigne. Every scan calls traiteBlocks
''' so shapes inside a BLOCK definition carry BlockID, and trouveInsert, run last, copies those
''' shapes to each INSERT point. The scans share the stockvar slots, the layer arrays, NumCalque and
''' BlockID, so they must follow loading and layer parsing.
''' </summary>
Public Class convertDxfToSchemaEntity
    ''' <summary>
    ''' One entry per line of the loaded file, in file order; chargeFichier also stores the final
    ''' Nothing that ends reading, which is why the scans stop at Lcount - 2.
    ''' </summary>
    Dim TableauDXF(10000000) As String
    ''' <summary>
    ''' Number of entries stored in TableauDXF, the trailing Nothing included.
    ''' </summary>
    Dim Lcount As Integer
    ''' <summary>
    ''' Scratch numbers shared by the scans: slots 3 and 4 hold the current point, 5 and 6 the
    ''' previous point or an arc start angle, 7 an arc end angle; -1 marks a slot with no value yet.
    ''' </summary>
    Dim stockvar(10000000) As Single
    ''' <summary>
    ''' Upper-case layer names from trouveCalques; index 0 is the "Tous les calques" entry, and
    ''' NumCalque indexes this array.
    ''' </summary>
    Dim stockcalque(10000000) As String
    ''' <summary>
    ''' Layer colour by layer index, read from code 62; shapes without a colour of their own take
    ''' this value.
    ''' </summary>
    Dim stockcouleurcalque(10000000) As String
    ''' <summary>
    ''' Lower-case line type by layer index, read from code 6.
    ''' </summary>
    Dim stocktypeTraitcalque(10000000) As String
    Dim calqueliste As String = ""
    ''' <summary>
    ''' Highest layer index filled by trouveCalques; findNumCalqueByName searches from 0 up to this
    ''' value.
    ''' </summary>
    Dim intcalque As Integer

    ''' <summary>
    ''' Vertex text built by trouvePolylines from addPointString pieces; the polyline, hatch and
    ''' spline scans reset it per entity.
    ''' </summary>
    Private nbpoint As String
    ''' <summary>
    ''' Index into stockcalque of the selected layer; 0 means every layer.
    ''' </summary>
    Dim NumCalque As Integer
    Private BlockID As String = "" 'si blockID <>vide ajouter ID de BLOCK à l'objet
    ''' <summary>
    ''' Output of the scans; chargeElements and chargeElementsForBlock replace it before scanning,
    ''' and every geometry, text and insert scan adds to it.
    ''' </summary>
    Friend objetsDXF As CBlocDXFs
    ''' <summary>
    ''' Translated copies of block contents made by trouveInsert, appended to objetsDXF once its
    ''' scan ends.
    ''' </summary>
    Friend objetsByBlockDXF As CBlocDXFs
    ''' <summary>
    ''' Form whose ProgressBar1 chargeElements updates; it must be set before chargeElements runs.
    ''' </summary>
    Friend FImportDXF As FormImportDxf

    ''' <summary>
    ''' Hatch fills built by trouveHACHURES, kept apart from objetsDXF, so trouveInsert does not
    ''' copy them.
    ''' </summary>
    Friend BaseHatchs As CHatchs
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Runs the scans in a fixed order. trouveInsert comes after the geometry and text scans
    ''' because it copies the block shapes they have already put into objetsDXF. objetsDXF is
    ''' replaced first, so only the shapes of this load remain in it.
    ''' </summary>
    Public Sub chargeElements()
        ' Each layer is loaded once because its number is appended to calqueliste as "_n_". Once
        ' "_0_" (all layers) is in the list, no further load runs. Example: after loading layer 3
        ' the list is "_3_", and a second call for 3 does nothing, while 1 still loads after 11.
        If calqueliste.IndexOf("_" & NumCalque & "_") = -1 And calqueliste.IndexOf("_0_") = -1 Then 'system pour verifier au chargeemnt du doc DXF si on a deja chargé ce calque une seul fois
            calqueliste &= "_" & NumCalque & "_"
            objetsDXF = New CBlocDXFs
            trouveLignes() ' dessine les lignes
            ' The bar value rises by 1000 after each group of scans.
            FImportDXF.ProgressBar1.Value = 1000
            FImportDXF.ProgressBar1.Refresh()
            trouveCercles()
            FImportDXF.ProgressBar1.Value = 2000
            FImportDXF.ProgressBar1.Refresh()
            trouveArcCercle() 'dessine les arcs de cercle
            FImportDXF.ProgressBar1.Value = 3000
            FImportDXF.ProgressBar1.Refresh()
            trouvePolylines() 'dessine les polylines
            trouveLWpolyline()
            FImportDXF.ProgressBar1.Value = 4000
            FImportDXF.ProgressBar1.Refresh()
            trouveMTEXT()
            trouveHACHURES()
            trouveInsert()
            FImportDXF.ProgressBar1.Value = 5000
            FImportDXF.ProgressBar1.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Runs the five geometry scans without the loaded-layer guard, the progress bar, text, hatches
    ''' or inserts.
    ''' </summary>
    Public Sub chargeElementsForBlock()
        ' les éléments ont été dessiné dans charge elements 
        objetsDXF = New CBlocDXFs
        trouveLignes() ' dessine les lignes
        trouveCercles()
        trouveArcCercle() 'dessine les arcs de cercle
        trouvePolylines() 'dessine les polylines
        trouveLWpolyline()

    End Sub
    ''' <summary>
    ''' Sets the layer used by controleCalque and trouveInsert; it must be called before
    ''' chargeElements, whose guard also keys on this number.
    ''' </summary>
    Public Sub changeNumCalque(ByVal numero As Integer)
        NumCalque = numero
    End Sub
    ''' <summary>
    ''' Empties entries 0 to 9,999,999 so lines of a previously loaded file are not read again as
    ''' content.
    ''' </summary>
    Private Sub videFichier()
        For txt As Integer = 0 To 9999999
            TableauDXF(txt) = ""
        Next
    End Sub
    Public Sub chargeFichier(ByVal fichier As String)
        videFichier()
        Dim FichierDXF As System.IO.StreamReader = Nothing
        Try
            FichierDXF = New System.IO.StreamReader(fichier)
            Dim Cligne As String
            ' Reading stops after ReadLine returns Nothing, but that Nothing is still stored and
            ' counted: a three-line file read from Lcount 0 leaves the lines in entries 0 to 2,
            ' Nothing in entry 3 and Lcount at 4.
            Do
                Cligne = FichierDXF.ReadLine
                TableauDXF(Lcount) = Cligne
                Lcount += 1
            Loop While Not Cligne Is Nothing
            FichierDXF.Close()
        Catch ex As Exception
            If FichierDXF IsNot Nothing Then FichierDXF.Close()
            MsgBox("Une erreur est survenue au cours de l'accès en lecture du fichier de configuration du logiciel." & vbCrLf & vbCrLf & "Veuillez vérifier l'emplacement : " & fichier, vbCritical, "Errueur lors e l'ouverture du fichier conf...")
        End Try
    End Sub
    Public Function findNumCalqueByName(ByVal nameCalque As String) As Integer
        ' Layer names are stored in upper case, so callers pass upper-case names. Returns 0, the
        ' "Tous les calques" entry with no colour and an empty line type, when the name is not found.
        For t As Integer = 0 To intcalque
            ' The comparison is exact, so a name that controleCalque accepts only without
            ' underscores is not found here and falls back to index 0.
            If stockcalque(t) = nameCalque And stockcalque(t) <> "" Then
                Return t
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Scans the LAYER entries and fills the layer arrays and the list together, so a list index
    ''' equals the layer index in stockcalque, with item 0 as "Tous les calques".
    ''' </summary>
    Public Sub trouveCalques(ByVal ListeCalques As ListBox)
        ListeCalques.Items.Clear()
        ListeCalques.Items.Add("Tous les calques")
        intcalque = 0
        stockcalque(intcalque) = "Tous les calques"
        stocktypeTraitcalque(intcalque) = ""
        Dim type As Short
        Dim CLigne As String = ""
        ' Each iteration sees the previous line as a group code and the current one as its value.
        For Linc As Integer = 0 To Lcount - 2
            Dim CLigneOLD As String = CLigne
            Try
                ' Points become the culture's decimal separator so the value converts to a number
                ' under any language. A Nothing line past the end of the file becomes empty.
                CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Catch ex As Exception
                CLigne = ""
            End Try
            ' A LAYER keyword sets type 1, which the next line promotes to 2, so codes are read
            ' from the line after the keyword.
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select

            Select Case type
                Case 2
                    ' Group codes in ASCII DXF are right-aligned in a three-character field;
                    ' collapsing double spaces turns "  2" into " 2", so it matches the cases
                    ' below on the next line.
                    CLigne = CLigne.Replace("  ", " ")
                    Select Case CLigneOLD.ToUpper
                        Case " 2"
                            ' A blank name adds no layer, so a colour and line type that follow go
                            ' to the previous index.
                            If Trim(CLigne) <> "" Then
                                intcalque += 1
                                stockcalque(intcalque) = CLigne.ToUpper
                                ListeCalques.Items.Add(CLigne)
                            End If
                        Case " 62"
                            ' The colour is stored as integer text, so a value of " 5" becomes
                            ' "5".
                            stockcouleurcalque(intcalque) = CInt(CLigne)
                        Case " 6"
                            stocktypeTraitcalque(intcalque) = CLigne.ToLower
                            ' The line type closes the entry; codes after it are ignored until the
                            ' next LAYER keyword.
                            type = 0
                    End Select
                Case Else

            End Select

            If CLigne.ToUpper = "LAYER" Then type = 1
        Next
        ListeCalques.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Emits one line shape per LINE entity when its end Y (code 21) is read, using the layer (8),
    ''' colour (62) and line type (6) read before it. With no 62 in the entity, Couleur stays
    ''' "calque" and the layer colour is used: a line on layer WALLS whose layer has colour 1 gets
    ''' "1".
    ''' </summary>
    Public Sub trouveLignes()
        ' Clears the shared slots; this scan keeps its coordinates on the shape itself.
        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim type As Short
        ' "calque" means the layer colour is taken from stockcouleurcalque.
        Dim Couleur As String = "calque"
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeDxf1 As CBlocDXF
        ' "calque" means the line type is taken from stocktypeTraitcalque.
        Dim typetypex As String = "calque"
        ShapeDxf1 = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
        Bufferstring = ""
        CLigne = ""
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            ' Called on every line so BlockID is set at a BLOCK line and cleared at ENDBLK before
            ' any shape in between is written.
            traiteBlocks(CLigne, Linc)
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select
            Select Case type
                Case 2
                    Select Case CLigneOLD.ToUpper ' verifier line
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                        Case " 10"
                            ' A new shape is created at each start X, so a shape is never changed
                            ' after it has been added.
                            ShapeDxf1 = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
                            ShapeDxf1.X = CLigne
                        Case " 20"
                            ShapeDxf1.Y = CLigne
                        Case " 11"
                            ShapeDxf1.X1 = CLigne
                        Case " 21"
                            ShapeDxf1.Y1 = CLigne
                            If controleCalque(Bufferstring) Then
                                If type = 2 Then

                                    If Couleur = "calque" Then
                                        Dim Calque As Integer = findNumCalqueByName(Bufferstring)
                                        ShapeDxf1.CouleurDXF = stockcouleurcalque(Calque)
                                    Else
                                        ShapeDxf1.CouleurDXF = Couleur
                                    End If


                                    If typetypex = "calque" Then
                                        ShapeDxf1.typetrait = stocktypeTraitcalque(findNumCalqueByName(Bufferstring))
                                    Else
                                        ShapeDxf1.typetrait = typetypex
                                    End If

                                    ShapeDxf1.calque = Bufferstring
                                    ' ligneDXF records the source line index and colour for
                                    ' tracing, for example "LINE : ligneDXF N°120 CouleurDXF:7".
                                    ShapeDxf1.ligneDXF = "LINE : ligneDXF N°" & Linc & " CouleurDXF:" & ShapeDxf1.CouleurDXF
                                    ShapeDxf1.Block = BlockID
                                    objetsDXF.Add(ShapeDxf1)

                                    type = 0 ' Fin d'enregistrement de la ligne

                                End If
                            End If
                        Case " 31"

                        Case " 6"
                            typetypex = CLigne.Trim.ToLower
                        Case " 62"
                            Couleur = CLigne.Trim
                        Case " 48"
                            ShapeDxf1.epaisseur = CLigne
                    End Select
                Case Else

            End Select

            ' Each LINE keyword resets the colour and line type to the layer defaults before the
            ' entity's codes are read.
            If CLigne.ToUpper = "LINE" Then
                type = 1
                Couleur = "calque"
                typetypex = "calque"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Emits an arc when the end angle (code 51) is read, using the centre (10, 20), radius (40)
    ''' and start angle (50) read before it; calculAngleEcart gives the sweep and calculAngleDep the
    ''' start angle stored on the shape.
    ''' </summary>
    Public Sub trouveArcCercle()

        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim type As Short
        ' Arcs and circles default to colour "0" rather than to the layer colour.
        Dim Couleur As String = "0"
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeArc As CBlocDXF
        ShapeArc = New CBlocDXF(IDTypeEntityFormeDXF.ArcDxf)
        Bufferstring = ""
        CLigne = ""
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select

            Select Case type
                Case 2
                    Select Case CLigneOLD.ToUpper
                        Case " 8"
                            Bufferstring = CLigne.ToUpper

                        Case " 10"
                            ShapeArc.X = CLigne
                        Case " 20"
                            ShapeArc.Y = CLigne
                        Case " 40"
                            ShapeArc.RAYON = CLigne
                        Case " 50"
                            stockvar(6) = CLigne
                        Case " 51"
                            stockvar(7) = CLigne
                            If type = 2 Then
                                If controleCalque(Bufferstring) Then

                                    ShapeArc.CouleurDXF = Couleur
                                    ShapeArc.ligneDXF = "ARC : ligneDXF N°" & Linc & " X :" & ShapeArc.X & " Y :" & ShapeArc.Y
                                    ' Example: a start of 350 and an end of 10 give a sweep of 20
                                    ' and a stored start of 350.
                                    ShapeArc.AngelEcart = calculAngleEcart(stockvar(6), stockvar(7))
                                    ShapeArc.AngelDep = calculAngleDep(stockvar(6), stockvar(7), ShapeArc.AngelEcart)
                                    ShapeArc.Block = BlockID
                                    objetsDXF.Add(ShapeArc)
                                    ' A fresh shape is prepared right after adding, since codes 10
                                    ' to 40 fill it before the next end angle.
                                    ShapeArc = New CBlocDXF(IDTypeEntityFormeDXF.ArcDxf)
                                End If

                                type = 0
                            End If

                        Case " 62"
                            Couleur = CLigne.Trim
                        Case " 48"
                            ShapeArc.SCALE = CLigne

                    End Select
                Case Else

            End Select
            ' A new ARC restarts the state and the colour, dropping an arc still waiting for its
            ' end angle.
            If CLigne.ToUpper = "ARC" Then
                If type = 2 Then type = 0
                Couleur = "0"
                type = 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Emits a circle when its radius (code 40) is read; the centre comes from codes 10 and 20
    ''' before it.
    ''' </summary>
    Public Sub trouveCercles()
        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim type As Short
        Dim Couleur As String = "0"
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeCercle As CBlocDXF
        ShapeCercle = New CBlocDXF(IDTypeEntityFormeDXF.Circledxf)
        Bufferstring = ""
        CLigne = ""
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select

            Select Case type
                Case 2
                    Select Case CLigneOLD.ToUpper
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                        Case " 10"
                            ' Each centre X starts a new shape.
                            ShapeCercle = New CBlocDXF(IDTypeEntityFormeDXF.Circledxf)
                            ShapeCercle.X = CLigne
                        Case " 20"
                            ShapeCercle.Y = CLigne
                        Case " 30"
                        Case " 40"
                            ShapeCercle.RAYON = CLigne
                            If type = 2 Then
                                If controleCalque(Bufferstring) Then

                                    ShapeCercle.Block = BlockID
                                    ShapeCercle.CouleurDXF = Couleur
                                    ShapeCercle.ligneDXF = "CIRCLE : ligneDXF N°" & Linc
                                    objetsDXF.Add(ShapeCercle)
                                End If
                                ' Reset even when the layer check fails, so one CIRCLE yields at
                                ' most one shape.
                                type = 0
                            End If
                        Case " 62"
                            Couleur = CLigne.Trim
                    End Select
                Case Else

            End Select
            If CLigne.ToUpper = "CIRCLE" Then
                If type = 2 Then type = 0
                Couleur = "0"
                type = 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Turns old-style POLYLINE entities, whose points come as separate VERTEX entities ending with
    ''' SEQEND, into straight line shapes between consecutive vertices. Example with vertices A, B,
    ''' C: the second VERTEX keyword sets Pdebut to A, the third writes B to A, and SEQEND writes C
    ''' to B, so three vertices give two segments and no closing one.
    ''' </summary>
    Public Sub trouvePolylines()

        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String

        Dim ShapeLigne As CBlocDXF
        ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
        nbpoint = ""
        Bufferstring = ""
        CLigne = ""

        Dim typex As Short = 0
        Dim Couleur As String = ""
        ' (-1, -1) means no previous vertex yet.
        Dim Pdebut As System.Drawing.PointF = New PointF(-1, -1)
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            ' Codes are read only after the first VERTEX, so the polyline header's own 10/20 are
            ' not taken as a vertex; of the header only the colour is read.
            Select Case typex
                Case 1
                    If CLigneOLD = " 62" Then Couleur = CLigne
                Case 2
                    Select Case CLigneOLD.ToUpper ' verifier line
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                        Case " 10"
                            stockvar(3) = CLigne
                        Case " 20"
                            stockvar(4) = CLigne
                        Case " 30"
                        Case " 11"
                            stockvar(5) = CLigne
                        Case " 21"
                            stockvar(6) = CLigne

                        Case " 31"
                        Case " 62"
                            Couleur = CLigne

                    End Select
            End Select

            ' SEQEND closes the last vertex as a VERTEX keyword closes the one before it.
            If CLigne.ToUpper = "VERTEX" Or (CLigne.ToUpper = "SEQEND" And typex = 2) Then
                Select Case typex
                    Case 1
                        typex = 2
                        Pdebut.X = stockvar(3)
                        Pdebut.Y = stockvar(4)
                    Case 2

                        ' Each finished vertex adds its x#y! text to nbpoint.
                        nbpoint = nbpoint & addPointString()
                        If Pdebut.X <> -1 And Pdebut.Y <> -1 Then
                            ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
                            ShapeLigne.CouleurDXF = Couleur
                            ShapeLigne.ligneDXF = "VERTEX : ligneDXF N°" & Linc
                            ShapeLigne.X = stockvar(3)
                            ShapeLigne.Y = stockvar(4)
                            ShapeLigne.X1 = Pdebut.X
                            ShapeLigne.Y1 = Pdebut.Y

                            ShapeLigne.Block = BlockID
                            ' The layer tested is the last code 8 read, which belongs to the
                            ' vertex just finished.
                            If controleCalque(Bufferstring) Then
                                objetsDXF.Add(ShapeLigne)
                            End If


                        End If
                        Pdebut.X = stockvar(3)
                        Pdebut.Y = stockvar(4)
                End Select

            End If

            If CLigne.ToUpper = "SEQEND" Then
                If typex = 2 Then
                    typex = 0
                    Couleur = CLigne
                End If
            End If
            ' A new POLYLINE clears the point slots and the point text; the colour returns to "0"
            ' until a 62 is read.
            If CLigne.ToUpper = "POLYLINE" Then
                typex = 1
                Couleur = "0"
                stockvar(3) = -1 : stockvar(4) = -1
                nbpoint = ""
            End If

        Next
    End Sub
    ''' <summary>
    ''' LWPOLYLINE: the vertices come as repeated 10/20 pairs inside one entity. From the second
    ''' vertex on, each " 20" joins the current point (stockvar 3, 4) to the previous one (point). A
    ''' " 42" bulge line after a vertex replaces the segment to the next vertex with the arc from
    ''' functionGeo.LWBulgeCalc.
    ''' </summary>
    Public Sub trouveLWpolyline()
        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1

        ' 0 until the first vertex is read, then 1; segments are written only from the second
        ' vertex on.
        Dim nbSommet As Integer
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String

        Dim ShapeLigne As CBlocDXF
        ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
        ' Previous vertex, the start of the next segment.
        Dim point As System.Drawing.PointF
        nbpoint = ""
        Bufferstring = ""
        Dim BulgeVal As Double = 0
        CLigne = ""

        Dim typex As Short = 0
        Dim Couleur As String = "calque"
        ' Value of code 43, stored as epaisseur on each shape and reset when the layer code is
        ' read.
        Dim epaisseur As Single = 0
        ' Closed flag, set when code 70 is read.
        Dim EcartVal As Boolean = False
        ' First vertex, the far end of the closing segment.
        Dim Pdebut As System.Drawing.PointF
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")

            Select Case typex
                Case 1
                    Select Case CLigneOLD.ToUpper ' verifier line
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                            epaisseur = 0
                        Case " 10"
                            stockvar(3) = CLigne
                        Case " 20"
                            stockvar(4) = CLigne
                            If nbSommet = 1 Then
                                stockvar(5) = point.X
                                stockvar(6) = point.Y
                                If controleCalque(Bufferstring) Then
                                    ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
                                    ShapeLigne.X = stockvar(3)
                                    ShapeLigne.Y = stockvar(4)
                                    ShapeLigne.X1 = stockvar(5)
                                    ShapeLigne.Y1 = stockvar(6)
                                    ShapeLigne.Block = BlockID
                                    If Couleur = "calque" Then
                                        ShapeLigne.CouleurDXF = stockcouleurcalque(findNumCalqueByName(Bufferstring))
                                    Else
                                        ShapeLigne.CouleurDXF = Couleur
                                    End If
                                    ShapeLigne.ligneDXF = "LWPOLYLINE : ligneDXF N°" & Linc & " Couleur:" & ShapeLigne.CouleurDXF & " epaisseur:" & epaisseur
                                    ShapeLigne.epaisseur = epaisseur

                                    ' A bulge read with the previous vertex belongs to the segment
                                    ' that ends here, which becomes the arc from LWBulgeCalc.
                                    If BulgeVal <> 0 Then
                                        Dim poinT1 As CBlocDXF = functionGeo.LWBulgeCalc(stockvar(3), stockvar(4), stockvar(5), stockvar(6), BulgeVal)
                                        poinT1.Block = BlockID
                                        If Couleur = "calque" Then
                                            poinT1.CouleurDXF = stockcouleurcalque(findNumCalqueByName(Bufferstring))
                                        Else
                                            poinT1.CouleurDXF = Couleur
                                        End If
                                        poinT1.ligneDXF = "LWPOLYLINE and Bulge : ligneDXF N°" & Linc & " Couleur:" & poinT1.CouleurDXF & " bulge Val : " & BulgeVal & poinT1.ligneDXF & "epaisseur :" & epaisseur
                                        poinT1.epaisseur = epaisseur
                                        ' A bulge arc whose returned RAYON is 1000 or more is not
                                        ' added, and no straight segment replaces it.
                                        If poinT1.RAYON < 1000 Then
                                            objetsDXF.Add(poinT1)
                                        End If
                                    Else
                                        ' -1 in any slot means a point was not read, and the
                                        ' segment is skipped.
                                        If stockvar(3) <> -1 And stockvar(4) <> -1 And stockvar(5) <> -1 And stockvar(6) <> -1 Then
                                            objetsDXF.Add(ShapeLigne)
                                        End If
                                    End If


                                End If
                            End If
                            BulgeVal = 0
                            point.X = stockvar(3)
                            point.Y = stockvar(4)
                            If nbSommet = 0 Then
                                Pdebut.X = stockvar(3)
                                Pdebut.Y = stockvar(4)
                            End If
                            nbSommet = 1

                        Case " 42"

                            If controleCalque(Bufferstring) Then
                                ' Kept for the segment to the next vertex.
                                BulgeVal = CSng(CLigne)
                            End If

                        Case " 43"
                            epaisseur = CLigne
                        Case " 31"

                        Case " 70" ' caractère fermeture de la ligne
                            ' Only a value of exactly 1 sets the flag; any other value leaves the
                            ' polyline open.
                            If CInt(CLigne) = 1 Then
                                EcartVal = True
                            End If

                        Case " 62" 'color
                            Couleur = CLigne

                    End Select
            End Select


            ' Checked before the "LWPOLYLINE" test below, so the previous polyline is finished,
            ' and closed if flagged, before the next one resets the state. No closing segment is
            ' added when the last vertex carries a bulge.
            If controlEnd(CLigne) And typex <> 0 Then
                If controleCalque(Bufferstring) Then
                    ' Example: a closed square A, B, C, D adds A–B, B–C and C–D from its vertices,
                    ' and D–A here.
                    If typex = 1 And BulgeVal = 0 And EcartVal Then
                        ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
                        If Couleur = "calque" Then
                            ShapeLigne.CouleurDXF = stockcouleurcalque(findNumCalqueByName(Bufferstring))
                        Else
                            ShapeLigne.CouleurDXF = Couleur
                        End If
                        ShapeLigne.ligneDXF = "LWPOLYLINE : Point FERMETURE : ligneDXF N°" & Linc & " epaisseur:" & epaisseur
                        ShapeLigne.X = Pdebut.X
                        ShapeLigne.Y = Pdebut.Y
                        ShapeLigne.X1 = point.X
                        ShapeLigne.Y1 = point.Y

                        ShapeLigne.Block = BlockID
                        ShapeLigne.epaisseur = epaisseur
                        objetsDXF.Add(ShapeLigne)
                    End If
                End If
                typex = 0
                Couleur = ""
            End If
            If CLigne.ToUpper = "LWPOLYLINE" Then
                stockvar(3) = -1 : stockvar(4) = -1
                stockvar(5) = -1 : stockvar(6) = -1
                BulgeVal = 0
                typex = 1
                nbSommet = 0
                nbpoint = ""
                Couleur = "calque"
                EcartVal = False
            End If
            ' Called last on each line, so a polyline ended by ENDBLK still writes its closing
            ' segment under the block's ID before BlockID is cleared.
            traiteBlocks(CLigne, Linc)

        Next
    End Sub
    ''' <summary>
    ''' MTEXT and TEXT entities, written when the text value (" 1") is read. Values here go through
    ''' trouveval instead of the decimal separator replacement.
    ''' </summary>
    Public Sub trouveMTEXT()

        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim un As Integer
        Dim type As Short
        Dim Couleur As String = "calque"
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeLigne As CBlocDXF
        Dim WMTEXT As Single = 0
        Dim hMTEXT As Single = 0
        ShapeLigne = New CBlocDXF(5)
        Bufferstring = ""
        CLigne = ""
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select
            Select Case type
                Case 2
                    Select Case CLigneOLD.ToUpper ' verifier line
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                        Case " 10"
                            ShapeLigne = New CBlocDXF(5)
                            ShapeLigne.X = trouveval(CLigne)
                        Case " 20"
                            ShapeLigne.Y = trouveval(CLigne)
                        Case " 40"
                            hMTEXT = trouveval(CLigne)
                        Case " 41"
                            WMTEXT = trouveval(CLigne)
                        Case " 43"
                        Case " 44"
                        Case " 50"
                        Case " 71"
                        Case " 72"
                        Case " 73"
                        ' Code 1 holds the text itself and the shape is written here, so the
                        ' position, height and width codes must come before it.
                        Case " 1"
                            ' ^J line breaks become \P so nbLineStr and FindTexteSeul treat them
                            ' as paragraph breaks.
                            CLigne = CLigne.Replace("^J", "\P")
                            ShapeLigne.TEXTE = FindTexteSeul(CLigne).Trim
                            ' \L marks underlined text; the marker is removed and the flag set.
                            If (ShapeLigne.TEXTE.IndexOf("\L") <> -1) Then
                                ShapeLigne.textsouligne = True
                                ShapeLigne.TEXTE = ShapeLigne.TEXTE.Replace("\L", "")
                            End If
                            ' The shape spans from X to X plus the width (code 41), and from Y
                            ' down by 1.4 heights per line. Example: a height of 2.5 and two lines
                            ' give Y1 = Y - 7 and a TexteHeight of 3.
                            ShapeLigne.X1 = ShapeLigne.X + WMTEXT
                            un = nbLineStr(CLigne)
                            ShapeLigne.Y1 = ShapeLigne.Y - hMTEXT * 1.4 * un
                            ShapeLigne.X = ShapeLigne.X - 0
                            ShapeLigne.Y = ShapeLigne.Y
                            ShapeLigne.TexteHeight = hMTEXT * 1.2
                            If ShapeLigne.TEXTE <> "" Then
                                If controleCalque(Bufferstring) Then
                                    If type = 2 Then
                                        ' ligneDXF below records this first value, so it shows
                                        ' "calque" when the colour comes from the layer.
                                        ShapeLigne.CouleurDXF = Couleur
                                        ShapeLigne.ligneDXF = "MTEXT : ligneDXF N°" & Linc & " CouleurDXF:" & ShapeLigne.CouleurDXF
                                        ShapeLigne.Block = BlockID
                                        If Couleur = "calque" Then
                                            ShapeLigne.CouleurDXF = stockcouleurcalque(findNumCalqueByName(Bufferstring))
                                        Else
                                            ShapeLigne.CouleurDXF = Couleur
                                        End If
                                        objetsDXF.Add(ShapeLigne)
                                        ' Once a text is written, later code 1 lines are ignored
                                        ' until the next MTEXT or TEXT keyword.
                                        type = 0
                                    End If
                                End If
                            End If
                        Case " 31"
                        Case " 62"
                            Couleur = CLigne.Trim
                        Case " 48"
                            ShapeLigne.SCALE = trouveval(CLigne)
                    End Select
                Case Else

            End Select

            If CLigne.ToUpper = "MTEXT" Or CLigne.ToUpper = "TEXT" Then
                type = 1
                Couleur = "calque"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Triangle or quadrilateral fills from SOLID hatches. The third boundary point writes a
    ''' three-point shape and the fourth a four-point one. Segment starts with 301 points and grows.
    ''' </summary>
    Public Sub trouveHATCH()
        Dim un As Integer
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeHatch As CBlocDXF
        ' Boundary points of the current hatch; -1 in X marks an unset point.
        Dim Segment(300) As System.Drawing.PointF
        Dim Couleur As String = ""
        ShapeHatch = New CBlocDXF(6)
        nbpoint = ""
        Bufferstring = ""
        CLigne = ""

        Dim typex As Short = 0
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            ' Codes are read only after the SOLID line below has switched reading on.
            If typex = 2 Then
                Select Case CLigneOLD.ToUpper ' verifier line
                    Case " 8"
                        Bufferstring = CLigne.ToUpper

                    Case " 10"
                        If un > UBound(Segment) Then ReDim Preserve Segment(un)
                        Segment(un).X = CLigne
                    Case " 20"
                        Segment(un).Y = CLigne
                        If un = 2 Then
                            If controleCalque(Bufferstring) Then
                                ShapeHatch = New CBlocDXF(6)
                                ShapeHatch.ligneDXF = "HATCH : ligneDXF N°" & Linc & " Couleur:" & Couleur
                                ShapeHatch.X = Segment(0).X
                                ShapeHatch.Y = Segment(0).Y
                                ShapeHatch.X1 = Segment(1).X
                                ShapeHatch.Y1 = Segment(1).Y
                                ShapeHatch.X2 = Segment(2).X
                                ShapeHatch.Y2 = Segment(2).Y
                                ShapeHatch.Block = BlockID
                                ShapeHatch.CouleurDXF = Couleur
                                ShapeHatch.Block = BlockID
                                If Segment(0).X <> -1 And Segment(1).X <> -1 And Segment(2).X <> -1 Then
                                    objetsDXF.Add(ShapeHatch)
                                End If


                            End If
                        End If
                        If un = 3 Then
                            If controleCalque(Bufferstring) Then
                                ShapeHatch = New CBlocDXF(6)
                                ShapeHatch.ligneDXF = "HATCH : ligneDXF N°" & Linc & " Couleur:" & Couleur
                                ShapeHatch.X = Segment(0).X
                                ShapeHatch.Y = Segment(0).Y
                                ShapeHatch.X1 = Segment(1).X
                                ShapeHatch.Y1 = Segment(1).Y
                                ShapeHatch.X2 = Segment(2).X
                                ShapeHatch.Y2 = Segment(2).Y
                                ShapeHatch.X3 = Segment(3).X
                                ShapeHatch.Y3 = Segment(3).Y
                                ShapeHatch.Block = BlockID
                                ShapeHatch.CouleurDXF = Couleur
                                ShapeHatch.Block = BlockID
                                If Segment(0).X <> -1 And Segment(1).X <> -1 And Segment(2).X <> -1 Then
                                    objetsDXF.Add(ShapeHatch)
                                End If


                            End If
                        End If
                        ' un counts points, so the fifth and later points write nothing.
                        un += 1
                    Case " 31"

                    Case " 62"
                        Couleur = CLigne
                End Select

            End If
            ' Checked before the HATCH test, so a HATCH keyword ends the previous fill and starts
            ' the next on the same line.
            If controlEnd(CLigne) And typex = 2 Then
                typex = 0
                un = 0
                Couleur = ""
                Segment(0).X = -1
                Segment(1).X = -1
                Segment(2).X = -1
            End If
            If CLigne.ToUpper = "HATCH" Then
                Segment(0).X = -1
                Segment(1).X = -1
                Segment(2).X = -1
                typex = 1
                un = 0
                nbpoint = ""
                Couleur = ""
            End If
            ' A SOLID line after the HATCH keyword switches reading on; hatches without it are
            ' never read.
            If CLigne.ToUpper = "SOLID" And typex = 1 Then
                typex = 2
                un = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects SOLID and ANGLE hatches into BaseHatchs, one CHatch per hatch, with its boundary
    ''' stored as edge entities. Layer and colour are read between the HATCH keyword and the pattern
    ''' value, and points only after it. Example: points P0, P1, P2, then code 97, then Q0, Q1 give
    ''' the edges P0–P1, P1–P2 and Q0–Q1.
    ''' </summary>
    Public Sub trouveHACHURES()

        BaseHatchs = New CHatchs
        Dim un As Integer
        Dim Bufferstring As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim Segment(300) As System.Drawing.PointF
        Dim Couleur As String = "calque"
        Dim ShapeHatchs As CHatch
        ShapeHatchs = New CHatch
        nbpoint = ""
        Bufferstring = ""
        CLigne = ""

        Dim typex As Short = 0
        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            'verifier line
            If typex = 1 Then
                Select Case CLigneOLD.ToUpper
                    Case " 8"
                        Bufferstring = CLigne.ToUpper
                    Case " 31"

                    Case " 62"
                        Couleur = CLigne
                End Select

            End If

            If typex = 2 Then
                Select Case CLigneOLD.ToUpper ' verifier line
                    Case " 10"
                        If un > UBound(Segment) Then ReDim Preserve Segment(un)
                        Segment(un).X = CLigne
                    Case " 20"
                        Segment(un).Y = CLigne
                        If un > 0 Then
                            If controleCalque(Bufferstring) Then
                                Dim base As New CEntity(1)
                                base.X = Segment(un - 1).X
                                base.Y = Segment(un - 1).Y
                                base.X1 = Segment(un).X
                                base.Y1 = Segment(un).Y
                                ' The fill colour is the hatch's code 62 or, without one, its
                                ' layer's colour; it is set again on every edge with the same
                                ' value.
                                If Couleur = "calque" Then
                                    ShapeHatchs.couleurRemplissage = stockcouleurcalque(findNumCalqueByName(Bufferstring))
                                Else
                                    ShapeHatchs.couleurRemplissage = Couleur
                                End If
                                ShapeHatchs.baseentity.Add(base)
                            End If
                        End If
                        un += 1
                    ' Restarts the point count, so the next point is not joined to the last point
                    ' of the previous boundary.
                    Case " 97"
                        un = 0

                End Select

            End If
            ' The hatch is stored only if reading reached the point stage, so hatches with other
            ' pattern values are never added.
            If controlEnd(CLigne) And typex = 2 Then
                BaseHatchs.Add(ShapeHatchs)
                typex = 0
                un = 0
                Couleur = "calque"
                Segment(0).X = -1
                Segment(1).X = -1
                Segment(2).X = -1
            End If
            ' A new hatch starts with an empty CHatch; the end check above has already stored the
            ' previous one.
            If CLigne.ToUpper = "HATCH" Then
                ShapeHatchs = New CHatch
                Segment(0).X = -1
                Segment(1).X = -1
                Segment(2).X = -1
                typex = 1
                un = 0
                nbpoint = ""
                Couleur = "calque"
            End If
            If (CLigne.ToUpper = "SOLID" Or CLigne.ToUpper = "ANGLE") And typex = 1 Then
                typex = 2
                un = 0
            End If

        Next
    End Sub
    ''' <summary>
    ''' Counts lines by splitting at \P markers; text without any gives 1. Example: "A\PB\PC" gives
    ''' 3.
    ''' </summary>
    Public Function nbLineStr(ByVal StreamText As String) As Integer
        StreamText = StreamText.Replace("\P", "!")
        Dim tab As String()
        Dim nb As Integer = 1
        If StreamText.IndexOf("!") <> -1 Then
            tab = StreamText.Split(CChar("!"))
            nb = tab.Length
        End If
        Return nb ' nbr ligne
    End Function
    ''' <summary>
    ''' Strips MTEXT formatting to leave the plain text. A string starting with a backslash keeps
    ''' what follows its last semicolon, so "\fArial|b0;Hello" gives "Hello". A braced string with
    ''' \P has each paragraph treated the same way, braces removed and a line break after each. A
    ''' braced string without \P keeps what follows its last semicolon, without braces. Anything
    ''' else comes back with only the three replacements applied.
    ''' </summary>
    Public Function FindTexteSeul(ByVal StreamText As String) As String
        StreamText = StreamText.Replace("\U+00BD", "½")
        StreamText = StreamText.Replace("\U+00E8", "è")
        StreamText = StreamText.Replace("\C4; }", "")
        If Mid$(StreamText, 1, 1) = "\" And StreamText.IndexOf(";") <> -1 Then

            Dim Breaker As Integer = InStrRev(StreamText, ";", -1, vbBinaryCompare)
            Return Mid$(StreamText, Breaker + 1)
        ElseIf Mid$(StreamText, 1, 1) = "{" And StreamText.IndexOf(";") <> -1 And StreamText.IndexOf("\P") <> -1 Then 'plusieurs texte
            Dim Result As String = ""
            Dim tab As String()
            Dim StreamTextx As String = StreamText
            StreamTextx = StreamTextx.Replace("\P", "!")
            tab = StreamTextx.Split(CChar("!"))
            For i As Integer = 0 To tab.Length - 1
                Dim Breaker As Integer = InStrRev(tab(i), ";", -1, vbBinaryCompare)
                ' A paragraph with no semicolon gives 0 from InStrRev, so Mid keeps the whole
                ' paragraph. Example: "{\fArial;A\PB}" yields "A" and "B", each followed by a line
                ' break.
                Dim StrResult As String = Mid$(tab(i), Breaker + 1)
                StrResult = StrResult.Replace("}", "")
                StrResult = StrResult.Replace("{", "")
                Result &= StrResult.Trim & vbNewLine
            Next
            Return Result
        ElseIf Mid$(StreamText, 1, 1) = "{" And StreamText.IndexOf(";") <> -1 And StreamText.IndexOf("\P") = -1 Then 'plusieurs texte


            Dim Breaker As Integer = InStrRev(StreamText, ";", -1, vbBinaryCompare)
            Dim StrResult As String = Mid$(StreamText, Breaker + 1)
            StrResult = StrResult.Replace("}", "")
            StrResult = StrResult.Replace("{", "")
            StreamText = StrResult
            Return StreamText
        End If
        Return StreamText

    End Function
    ''' <summary>
    ''' Draws each SPLINE as straight segments between consecutive 10/20 points, written from the
    ''' second point on, like trouveLWpolyline but without bulges or a closing segment. On Error
    ''' Resume Next makes a failing statement skip to the next one instead of ending the scan.
    ''' </summary>
    Public Sub trouveSplines()
        On Error Resume Next
        stockvar(3) = -1 : stockvar(4) = -1
        stockvar(5) = -1 : stockvar(6) = -1
        Dim un As Integer
        Dim compteur3 As Integer
        ' A local holding the layer name; it hides the field of the same name, which
        ' controleCalque still reads.
        Dim NumCalque As String
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeLigne As CBlocDXF
        ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
        Dim point As System.Drawing.PointF
        Dim Couleur As String
        nbpoint = ""
        NumCalque = ""
        CLigneOLD = ""
        Dim typex As Short = 0
        ' un is the line index here, not a point count.
        While un < Lcount - 1
            CLigneOLD = CLigne
            CLigne = TableauDXF(un).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, un)
            If typex = 1 Then
                Select Case CLigneOLD.ToUpper ' verifier line
                    Case " 8"
                        NumCalque = CLigne.ToUpper
                    Case " 10"
                        stockvar(3) = CLigne
                    Case " 20"
                        stockvar(4) = CLigne
                        If compteur3 = 1 Then
                            stockvar(5) = point.X
                            stockvar(6) = point.Y
                            If controleCalque(NumCalque) Then
                                ShapeLigne = New CBlocDXF(IDTypeEntityFormeDXF.LineDxf)
                                ShapeLigne.ligneDXF = "SPLINE : ligneDXF N°" & un
                                ShapeLigne.Block = BlockID
                                ShapeLigne.CouleurDXF = Couleur
                                ShapeLigne.X = stockvar(3)
                                ShapeLigne.Y = stockvar(4)
                                ShapeLigne.X1 = stockvar(5)
                                ShapeLigne.Y1 = stockvar(6)
                                If stockvar(3) <> -1 And stockvar(4) <> -1 And stockvar(5) <> -1 And stockvar(6) <> -1 Then
                                    objetsDXF.Add(ShapeLigne)
                                End If
                            End If
                        End If
                        point.X = stockvar(3)
                        point.Y = stockvar(4)
                        compteur3 = 1
                    Case " 31"
                    Case " 62"
                        Couleur = CLigne
                End Select

            End If

            If controlEnd(CLigne) And typex <> 0 Then

                typex = 0
                Couleur = ""

            End If
            If CLigne.ToUpper = "SPLINE" Then

                typex = 1
                compteur3 = 0
                nbpoint = ""
                Couleur = ""
            End If
            traiteBlocks(CLigne, un)
            un += 1
        End While

    End Sub
    ''' <summary>
    ''' Tracks whether the scan is inside a BLOCK definition: a BLOCK line sets BlockID to the
    ''' block's name, found by trouveIdBlock from that line on, and ENDBLK clears it. A second BLOCK
    ''' before ENDBLK keeps the first name.
    ''' </summary>
    Public Sub traiteBlocks(ByVal ligne As String, ByVal indexLigne As Integer)
        If ligne.ToUpper = "BLOCK" And BlockID = "" Then BlockID = trouveIdBlock(indexLigne)
        If ligne.ToUpper = "ENDBLK" And BlockID <> "" Then BlockID = ""
    End Sub
    ''' <summary>
    ''' Adds one shape per INSERT, written when its Y (code 20) is read, with Block set to the
    ''' inserted block's name from code 2. For an INSERT outside any block definition,
    ''' insertAllElementsOfBlocks copies that block's shapes to the insertion point. Those copies
    ''' are collected apart and added by transfertBlocks after the scan, so later INSERTs do not
    ''' copy them again.
    ''' </summary>
    Public Sub trouveInsert()
        Dim type As Short
        objetsByBlockDXF = New CBlocDXFs
        Dim Bufferstring As String
        Dim IdBlock As String = ""
        Dim CLigneOLD As String
        Dim CLigne As String
        Dim ShapeInsert As CBlocDXF
        ShapeInsert = New CBlocDXF(10)
        Bufferstring = ""
        CLigne = ""

        For Linc As Integer = 0 To Lcount - 2
            CLigneOLD = CLigne
            CLigne = TableauDXF(Linc).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            CLigne = CLigne.Replace("  ", " ")
            traiteBlocks(CLigne, Linc)
            Select Case type
                Case 1 'type 1 on recup le type du OBJET
                    type = 2
            End Select
            Select Case type
                Case 2
                    Select Case CLigneOLD.ToUpper ' verifier line
                        Case " 8"
                            Bufferstring = CLigne.ToUpper
                        Case " 2"
                            IdBlock = CLigne.Trim
                        Case " 10"
                            ShapeInsert = New CBlocDXF(10)
                            ShapeInsert.X = CLigne
                        Case " 20"
                            ShapeInsert.Y = CLigne
                            If type = 2 Then

                                ' The layer test is written out here instead of calling
                                ' controleCalque, so, unlike other shapes, an INSERT inside a
                                ' block definition must still be on the selected layer.
                                If Trim(stockcalque(NumCalque)) = Trim(Bufferstring) Or Trim(stockcalque(NumCalque)).Replace("_", "") = Trim(Bufferstring) Or NumCalque = 0 Then

                                    ShapeInsert.Block = IdBlock
                                    If Linc = 27273 Then
                                        BlockID = BlockID
                                    End If
                                    ShapeInsert.ligneDXF = "INSERT : ligneDXF N°" & Linc
                                    objetsDXF.Add(ShapeInsert)
                                    ' Only inserts outside block definitions are expanded; an
                                    ' insert nested in a block is kept as an INSERT shape only.
                                    If BlockID = "" Then insertAllElementsOfBlocks(IdBlock, ShapeInsert.X, ShapeInsert.Y, ShapeInsert.ligneDXF)
                                End If

                                type = 0
                            End If

                        Case "62"
                            ShapeInsert.CouleurDXF = CLigne.Trim
                    End Select
                Case Else

            End Select

            ' A new INSERT clears the layer name so none carries over from the previous entity.
            If CLigne.ToUpper = "INSERT" Then
                If type = 2 Then type = 0
                Bufferstring = ""
                type = 1
            End If
        Next
        transfertBlocks()

    End Sub
    ''' <summary>
    ''' Scans forward from indexLigne and returns the value after the first " 2" group code,
    ''' trimmed, or "BLKNOID" when that value is blank. Example: the lines "BLOCK", "  8", "0", "
    ''' 2", "DOOR" give "DOOR". If no " 2" occurs before the end, the final index is returned,
    ''' converted to text.
    ''' </summary>
    Public Function trouveIdBlock(ByVal indexLigne As Integer) As String
        Dim CLigne As String = ""
        While indexLigne < Lcount - 1
            Dim CLigneOLD As String = CLigne

            Try
                CLigne = TableauDXF(indexLigne).Replace(".", Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Catch ex As Exception
                CLigne = ""
            End Try
            CLigne = CLigne.Replace("  ", " ")

            Select Case CLigneOLD.ToUpper
                Case " 2"
                    Dim NomBlock As String = CLigne.Trim
                    If NomBlock = "" Then NomBlock = "BLKNOID"
                    Return NomBlock
            End Select

            indexLigne += 1
        End While
        Return indexLigne
    End Function
    ''' <summary>
    ''' True for keywords that begin another entity or close a section or block; the polyline, hatch
    ''' and spline scans use it to finish the entity in progress.
    ''' </summary>
    Private Function controlEnd(ByVal ligne As String) As Boolean
        Dim retour As Boolean = False
        If ligne.ToUpper = "ENDSEC" Or ligne.ToUpper = "HATCH" Or ligne.ToUpper = "LINE" Or ligne.ToUpper = "ARC" Or ligne.ToUpper = "CIRCLE" Then
            retour = True
        End If
        If ligne.ToUpper = "INSERT" Or ligne.ToUpper = "MTEXT" Or ligne.ToUpper = "TEXT" Or ligne.ToUpper = "SOLID" Or ligne.ToUpper = "ENDBLK" Or ligne.ToUpper = "HATCH" Then
            retour = True
        End If
        If ligne.ToUpper = "LWPOLYLINE" Or ligne.ToUpper = "POLYLINE" Then
            retour = True
        End If
        If ligne.ToUpper = "VIEWPORT" Then
            retour = True
        End If
        Return retour
    End Function
    ''' <summary>
    ''' Passes a shape when all layers are selected, when its layer equals the selected name, or
    ''' equals it with underscores removed from the selected name, or when the scan is inside a
    ''' block definition, so block contents are kept for later inserts. Example: with MUR_EXT
    ''' selected, layer MUREXT also passes.
    ''' </summary>
    Private Function controleCalque(ByVal calque As String) As Boolean
        Dim retour As Boolean = False
        If Trim(stockcalque(NumCalque)) = Trim(calque) Or Trim(stockcalque(NumCalque)).Replace("_", "") = Trim(calque) Or NumCalque = 0 Or BlockID <> "" Then
            retour = True
        End If
        Return retour
    End Function
    ''' <summary>
    ''' Copies every shape in objetsDXF whose Block equals IdBlock into objetsByBlockDXF, shifted by
    ''' the insertion point; angles, radius, text and style carry over, NAMEGROUPE takes the block
    ''' name and ligneDXF gains the insert's text. Example: a line from (1, 2) to (3, 2) in a block
    ''' inserted at (10, 5) becomes (11, 7) to (13, 7). An empty IdBlock copies nothing.
    ''' </summary>
    Private Function insertAllElementsOfBlocks(ByVal IdBlock As String, ByVal px As Single, ByVal py As Single, ByVal txtcomment As String) As Boolean
        For I As Integer = 0 To objetsDXF.Count - 1
            Dim blocDXF As CBlocDXF = objetsDXF.Item(I)
            If IdBlock <> "" Then
                If blocDXF.Block = IdBlock Then
                    Dim CBloc As New CBlocDXF(blocDXF.TypeGeo)
                    CBloc.X = px + blocDXF.X
                    CBloc.Y = py + blocDXF.Y
                    CBloc.X1 = px + blocDXF.X1
                    CBloc.Y1 = py + blocDXF.Y1
                    CBloc.X2 = px + blocDXF.X2
                    CBloc.Y2 = py + blocDXF.Y2
                    CBloc.AngelDep = blocDXF.AngelDep
                    CBloc.AngelEcart = blocDXF.AngelEcart
                    CBloc.RAYON = blocDXF.RAYON
                    CBloc.TEXTE = blocDXF.TEXTE
                    CBloc.TexteHeight = blocDXF.TexteHeight
                    CBloc.textsouligne = blocDXF.textsouligne
                    CBloc.CouleurDXF = blocDXF.CouleurDXF
                    CBloc.NAMEGROUPE = IdBlock
                    CBloc.epaisseur = blocDXF.epaisseur
                    CBloc.calque = blocDXF.calque
                    CBloc.typetrait = blocDXF.typetrait
                    CBloc.ligneDXF = blocDXF.ligneDXF & " IdBlock:" & IdBlock & " BY INSERT : " & txtcomment
                    objetsByBlockDXF.Add(CBloc)
                End If
            End If

        Next
    End Function
    ''' <summary>
    ''' Appends the insert copies to objetsDXF once the insert scan is over.
    ''' </summary>
    Private Function transfertBlocks() As Boolean
        For I As Integer = 0 To objetsByBlockDXF.Count - 1
            Dim BlocDXF As CBlocDXF = objetsByBlockDXF.Item(I)
            objetsDXF.Add(BlocDXF)
        Next
    End Function

    ''' <summary>
    ''' Formats the current point as x#y!, for example 1.5#2! for (1.5, 2); the decimal separator
    ''' follows the current culture.
    ''' </summary>
    Function addPointString() As String
        Dim retour As String = stockvar(3).ToString & "#" & stockvar(4).ToString & "!"
        Return retour
    End Function
    ''' <summary>
    ''' Sweep in degrees going from start a6 to end a7 in the direction of increasing angle,
    ''' treating 360 as 0. Examples: 30 to 90 gives 60; 350 to 10 gives 10 + 10 = 20; 270 to 360
    ''' turns the end into 0 and then 360, giving 90. Equal angles give 0.
    ''' </summary>
    Private Function calculAngleEcart(ByVal a6 As Single, ByVal a7 As Single) As Single
        If a6 = 360 Then a6 = 0
        If a7 = 360 Then a7 = 0

        If a6 > a7 Then
            If a7 = 0 Then a7 = 360
        End If

        calculAngleEcart = 0
        If a7 > a6 Then
            calculAngleEcart = a7 - a6
        End If
        If a6 > a7 Then
            a6 = 360 - a6
            calculAngleEcart = a6 + a7
        End If
        Return calculAngleEcart
    End Function
    ''' <summary>
    ''' Depends only on the end angle: 360 minus a7, so an end of 90 gives 270.
    ''' </summary>
    Private Function calculAngleDep(ByVal a6 As Single, ByVal a7 As Single, ByVal ecart As Single) As Single
        calculAngleDep = 360 - a7
        Return calculAngleDep
    End Function

End Class
