''' <summary>
''' Models one 2-D drawing entity (a line, circle or arc chosen by TypeGeo) with its coordinates,
''' radius, sweep angles and display attributes. Arc points (start, end, middle and the 30 steps
''' between) are all derived on demand from the center, RAYON, AngelDep and AngelEcart. Angles run
''' clockwise, which matches Paint, where Y is flipped and GDI+ DrawArc also sweeps clockwise.
''' MouseOnLine and MouseOnArc record a hit in Touche and TouchePointf, and Clone carries that state
''' over. The coordinate getters round to two decimals while several members read the raw fields, so
''' the two can differ in the last digits.
''' </summary>
Public Class CBlocDXF


    Private _TypeGeo As Integer
    Private _X As Single
    Private _Y As Single
    Private _X1 As Single
    Private _Y1 As Single 'coordonnees
    Private _X2 As Single
    Private _Y2 As Single
    Private _X3 As Single
    Private _Y3 As Single
    Private _SCALE As Single
    Private _CouleurDXF As String
    Private _TEXTE As String
    Private _TexteHeight As Single
    Private _RAYON As Single
    Private _ID As String
    Private _isSelect As Boolean
    ''' <summary>
    ''' Start angle and sweep of an arc in degrees; stored as Double but read and written through
    ''' Single properties.
    ''' </summary>
    Private _AngelDep As Double
    Private _AngelEcart As Double
    ''' <summary>
    ''' Set only by the hit tests when they find the mouse on the entity; a miss leaves it
    ''' unchanged.
    ''' </summary>
    Private _Touche As Boolean
    ''' <summary>
    ''' Mouse position of the last hit, copied as-is from the tested point.
    ''' </summary>
    Private _TouchePointf As PointF
    Private _couleurTrait As Color
    Private _calque As String = ""
    Private _typetrait As String = ""
    Private _couleurRemplissage As Color
    Private _couleurTexte As Color
    Private _epaisseur As Single
    Private _gras As Boolean
    Private _visibleExec As Boolean
    Private _legendeObjet As String
    Private _textsouligne As Boolean = False
    Private _ligneDXF As String
    Private _Block As String 'INSERT
    Private _NAMEGROUPE As String = ""

    Public Sub New(ByVal IdType As Integer)
        _TypeGeo = IdType
        ' A new entity starts at scale 1; every other numeric field stays at zero until set.
        _SCALE = 1
    End Sub

    Public Property TypeGeo() As Integer
        Get
            Return _TypeGeo
        End Get
        Set(ByVal value As Integer)
            _TypeGeo = value
        End Set
    End Property

    Public Property ID() As String
        Get

            ' The key is built from rounded geometry, so two entities at the same place get the
            ' same ID. Math.Round rounds halves to even, so 20.5 gives 20 and 21.5 gives 22. For
            ' example, a line with X=10.4, Y=0, X1=20.6, Y1=5 and RAYON=0 yields "10_0_21_5_0_"
            ' followed by its type code.
            If _TypeGeo <> 5 And _TypeGeo <> IDTypeEntityFormeDXF.ArcDxf Then
                Return Math.Round(_X) & "_" & Math.Round(_Y) & "_" & Math.Round(_X1) & "_" & Math.Round(_Y1) & "_" & Math.Round(_RAYON) & "_" & Math.Round(_TypeGeo) 'permet de l'identifier dans le programme

            Else
                ' Arcs key on center, radius and both angles, with a fixed "_3" suffix in place of
                ' the type code.
                If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Then
                    Return Math.Round(_X) & "_" & Math.Round(_Y) & "_" & Math.Round(_RAYON) & "_" & Math.Round(_AngelDep) & "_" & Math.Round(_AngelEcart) & "_3"
                Else
                    If _TypeGeo = 5 Then
                        Return Math.Round(_X) & "_" & Math.Round(_Y) & "_5"
                    End If

                End If
            End If
            ' Only reached for types that fall through every branch above; no entity keys to an
            ' empty string otherwise.
            Return ""
        End Get

        Set(ByVal value As String)
            ' The stored value is never read back by the getter, which always recomputes from
            ' geometry; Clone copies the stored field.
            _ID = value
        End Set
    End Property

    Public ReadOnly Property toLiteral() As String
        Get
            Dim ligne As String = ""
            ' Only lines and circles list their numbers, rounded to four decimals; an arc gives
            ' just "ARC" and any other type an empty string.
            Select Case _TypeGeo
                Case IDTypeEntityFormeDXF.LineDxf
                    ligne = "LINE"
                    ligne &= " X:" & Math.Round(_X, 4)
                    ligne &= " Y:" & Math.Round(_Y, 4)
                    ligne &= " X1:" & Math.Round(_X1, 4)
                    ligne &= " Y1:" & Math.Round(_Y1, 4)
                Case IDTypeEntityFormeDXF.Circledxf
                    ligne = "CIRCLE"
                    ligne &= " X:" & Math.Round(_X, 4)
                    ligne &= " Y:" & Math.Round(_Y, 4)
                    ligne &= " RAYON:" & Math.Round(_RAYON, 4)

                Case IDTypeEntityFormeDXF.ArcDxf
                    ligne = "ARC"
            End Select
            Return ligne
        End Get
    End Property

    Public Property NAMEGROUPE() As String
        Get
            Return _NAMEGROUPE
        End Get
        Set(ByVal value As String)
            _NAMEGROUPE = value
        End Set
    End Property

    Public Property X() As Single
        Get
            ' Rounds to two decimals on read; the field keeps full precision, so code that reads
            ' _X directly sees the unrounded value.
            Return Math.Round(_X, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _X = value
        End Set
    End Property

    Public Property Y() As Single
        Get
            Return Math.Round(_Y, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _Y = value
        End Set
    End Property

    Public Property X1() As Single
        Get
            Return Math.Round(_X1, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _X1 = value
        End Set
    End Property

    Public Property Y1() As Single
        Get
            Return Math.Round(_Y1, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _Y1 = value
        End Set
    End Property

    Public Property X2() As Single
        Get
            Return Math.Round(_X2, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _X2 = value
        End Set
    End Property

    Public Property Y2() As Single
        Get
            Return Math.Round(_Y2, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _Y2 = value
        End Set
    End Property

    Public Property X3() As Single
        Get
            Return Math.Round(_X3, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _X3 = value
        End Set
    End Property

    Public Property Y3() As Single
        Get
            Return Math.Round(_Y3, 2) 'on evite d'avoir x =
        End Get
        Set(ByVal value As Single)
            _Y3 = value
        End Set
    End Property

    Public Property TEXTE() As String
        Get
            Return _TEXTE
        End Get
        Set(ByVal value As String)
            _TEXTE = value
        End Set
    End Property

    Public Property TexteHeight() As Single
        Get
            Return _TexteHeight
        End Get
        Set(ByVal value As Single)
            _TexteHeight = value
        End Set
    End Property

    Public Property SCALE() As Single
        Get
            Return _SCALE
        End Get
        Set(ByVal value As Single)
            _SCALE = value
        End Set
    End Property

    Public Property epaisseur() As Single
        Get
            Return _epaisseur
        End Get
        Set(ByVal value As Single)
            _epaisseur = value
        End Set
    End Property

    Public Property textsouligne() As Boolean
        Get
            Return _textsouligne
        End Get
        Set(ByVal value As Boolean)
            _textsouligne = value
        End Set
    End Property

    Public Property CouleurDXF() As String
        Get
            If _CouleurDXF = "" Then
                ' An empty colour is replaced with "0" and kept, so later reads return "0" without
                ' reaching this branch.
                _CouleurDXF = 0
            End If
            Return _CouleurDXF
        End Get
        Set(ByVal value As String)
            _CouleurDXF = value
        End Set
    End Property

    Public Property ligneDXF() As String
        Get
            Return _ligneDXF
        End Get
        Set(ByVal value As String)
            _ligneDXF = value
        End Set
    End Property

    Public Property Touche() As Boolean
        Get
            Return _Touche
        End Get
        Set(ByVal value As Boolean)
            _Touche = value
        End Set
    End Property

    Public Property TouchePointf() As PointF
        Get
            Return _TouchePointf
        End Get
        Set(ByVal value As PointF)
            _TouchePointf = value
        End Set
    End Property

    Public ReadOnly Property P_CENTER() As PointF
        Get
            Dim P As PointF
            ' Midpoint of the two end points, taken from the raw fields rather than the rounded
            ' getters.
            P.X = (_X + _X1) / 2
            P.Y = (_Y + _Y1) / 2
            Return P
        End Get
    End Property

    Public Property RAYON() As Single
        Get
            Return _RAYON
        End Get
        Set(ByVal value As Single)
            _RAYON = value
        End Set
    End Property

    Public Property Block() As String
        Get
            Return _Block
        End Get
        Set(ByVal value As String)
            _Block = value
        End Set
    End Property


    Public Property calque() As String
        Get
            Return _calque
        End Get
        Set(ByVal value As String)
            _calque = value
        End Set
    End Property

    Public Property typetrait() As String
        Get
            Return _typetrait
        End Get
        Set(ByVal value As String)
            _typetrait = value
        End Set
    End Property

    Public Property AngelDep() As Single

        Get
            Return _AngelDep

        End Get
        Set(ByVal value As Single)
            _AngelDep = value
        End Set
    End Property
    Public Property AngelEcart() As Single

        Get
            Return _AngelEcart

        End Get
        Set(ByVal value As Single)
            _AngelEcart = value
        End Set
    End Property

    Public ReadOnly Property AngelFin() As Single

        Get
            Dim Fin, ecart As Single
            ' Adds the mirrored start and the mirrored sweep without reducing modulo 360; for
            ' AngelDep 30 and AngelEcart 60 it gives 330 + 300 = 630, which is the same direction
            ' as 270.
            Fin = 360 - _AngelDep
            ecart = 360 - (_AngelEcart)
            Fin += ecart
            Return Fin

        End Get
    End Property

    Public Property Extrem1() As PointF
        Get
            Dim Fin As Double
            Dim P As PointF
            Dim val As Double
            ' Mirrors the clockwise start angle into a counter-clockwise one for Cos and Sin.
            ' Example: center (0,0), RAYON 10, AngelDep 90 gives Fin 270 and the point (0, -10),
            ' below the center.
            Fin = 360 - _AngelDep 'correction horaire 360 = total-
            val = (Fin) * radians
            P.X = Math.Round(Math.Cos(val) * RAYON + X, 2)
            P.Y = Math.Round(Math.Sin(val) * RAYON + Y, 2)
            Return P
        End Get
        Set(ByVal value As PointF)
            Dim angel As Double
            angel = _AngelDep
            ' Moves the start to the clicked point and changes the sweep by the opposite amount,
            ' so the far end stays put. Start 30 with sweep 60 moved to 20 gives sweep 70, and the
            ' end remains at 90.
            _AngelDep = 360 - angleDirection(value.X, value.Y, _X, _Y, 0) * degrées
            _AngelEcart += (angel - _AngelDep)
        End Set


    End Property

    Public Property Extrem2() As PointF

        Get

            Dim val, Fin, ecart As Single
            Dim P As PointF
            Fin = 360 - _AngelDep 'correction horaire 360 = total-
            ecart = 360 - (_AngelEcart)
            ' Fin becomes 720 minus (start + sweep), the mirrored end angle. AngelDep 30 and
            ' AngelEcart 60 give 630, which is 270 modulo 360; with the radius that puts the end
            ' point straight below the center.
            Fin += ecart
            val = (Fin) * radians
            P.X = Math.Round(Math.Cos(val) * RAYON + X, 2)
            P.Y = Math.Round(Math.Sin(val) * RAYON + Y, 2)
            Return P

        End Get

        Set(ByVal value As PointF)
            Dim angel As Single
            angel = 360 - angleDirection(value.X, value.Y, _X, _Y, 0) * degrées
            ' The angle is lifted once into the 0 to 360 range before the sweep is measured from
            ' the start. The sweep can still come out negative when the new end lies before
            ' AngelDep.
            If angel < 0 Then
               
                angel += 360
            End If
            ' Only the sweep changes; the start point is left where it was.
            _AngelEcart = angel - _AngelDep

        End Set

    End Property
    Public ReadOnly Property ExtremMilieu() As PointF

        Get
            Dim Fin As Double
            Dim P As PointF
            Dim ecart2, val As Double
            Fin = 360 - _AngelDep 'correction horaire 360 = total-
            ' Half the sweep places the point at the middle of the arc. Unlike the two ends, this
            ' point is not rounded.
            ecart2 = 360 - (_AngelEcart / 2)
            Fin += ecart2
            val = (Fin) * radians
            P.X = Math.Cos(val) * RAYON + X
            P.Y = Math.Sin(val) * RAYON + Y
            Return P

        End Get

    End Property

    ''' <summary>
    ''' Given one end of the arc, returns the other. Ends are matched to one decimal. A point that
    ''' matches neither end gives (0,0). When both ends match, the second test runs last, so Extrem1
    ''' is returned.
    ''' </summary>
    Public Function TrouvePointNonUtiliseArc(ByVal pts As PointF) As PointF

        Dim pnonutilise As PointF
        If Math.Round(Extrem1.X, 1) = Math.Round(pts.X, 1) And Math.Round(Extrem1.Y, 1) = Math.Round(pts.Y, 1) Then
            pnonutilise.X = Extrem2.X
            pnonutilise.Y = Extrem2.Y
        End If
        If Math.Round(Extrem2.X, 1) = Math.Round(pts.X, 1) And Math.Round(Extrem2.Y, 1) = Math.Round(pts.Y, 1) Then
            pnonutilise.X = Extrem1.X
            pnonutilise.Y = Extrem1.Y
        End If
        Return pnonutilise
    End Function
    ''' <summary>
    ''' Point at NB thirtieths of the sweep from the start: NB 0 gives the start and NB 30 the end,
    ''' both unrounded. MouseOnArc steps through 1 to 30 to build its chords.
    ''' </summary>
    Default Public ReadOnly Property ExtremByEcart(ByVal NB As Integer) As PointF

        Get

            Dim Fin, ecart, val As Single
            Dim Pointcentre As PointF

            Fin = 360 - _AngelDep 'correction horaire 360 = total-
            ecart = 360 - (_AngelEcart / 30 * NB)
            Fin += ecart
            val = (Fin) * radians
            Pointcentre.X = Math.Cos(val) * RAYON + X
            Pointcentre.Y = Math.Sin(val) * RAYON + Y
            Return Pointcentre

        End Get

    End Property


    Public Function MouseOnArc(ByVal M As PointF, Optional ByVal snap As Integer = 2) As Boolean
        Dim D, ND As Single
        MouseOnArc = False
        Dim i As Integer
        Dim Pointcentre As PointF

        ' The chord test below runs only when the mouse lies closer to the center than RAYON, on
        ' the inner side of the arc.
        ND = distancepyta(X, Y, M.X, M.Y)
        If ND < RAYON Then
            Dim pointA, pointB As PointF

            pointA = Extrem1
            Dim X1, Y1, X2, Y2 As Single

            X1 = pointA.X
            Y1 = pointA.Y

            ' Each chord runs one thirtieth of the sweep further, from the start to the end.
            For i = 1 To 30
                pointB = ExtremByEcart(i)
                X2 = pointB.X
                Y2 = pointB.Y

                Dim slope As Double

                ' This is the negated chord slope, so the test below compares the mouse with the
                ' chord's line y = Y1 + (M.X - X1)·(Y2 - Y1)/(X2 - X1), measured vertically within
                ' ±snap. Int floors the product first.
                slope = (Y1 - Y2) / (X2 - X1)

                'TEST SI POINT DE MOUSE PROCHE EXTREMITE
                If Int((M.X - X1) * slope) < Y1 - M.Y + snap And Int((M.X - X1) * slope) > Y1 - M.Y - snap Then

                    ' X must lie strictly between the chord ends, so a vertical chord (X1 = X2)
                    ' never hits here. The second block covers chords that run right to left.
                    If M.X < X2 And M.X > X1 Then
                        _Touche = True
                        _TouchePointf.X = M.X
                        _TouchePointf.Y = M.Y
                        Return True

                    End If
                End If
                If Int((M.X - X1) * slope) < Y1 - M.Y + snap And Int((M.X - X1) * slope) > Y1 - M.Y - snap Then

                    If M.X > X2 And M.X < X1 Then
                        _Touche = True
                        _TouchePointf.X = M.X
                        _TouchePointf.Y = M.Y
                        Return True

                    End If
                End If
                ' The end of this chord becomes the start of the next.
                X1 = X2
                Y1 = Y2
            Next
        End If


        ' If no chord is hit, or the mouse is outside the radius, the mouse still counts as on the
        ' arc when it is within 3 units of the arc's midpoint.
        Pointcentre = ExtremMilieu

        'la distance par rapport au centre
        D = (M.X - Pointcentre.X) * (M.X - Pointcentre.X) + (Pointcentre.Y - M.Y) * (Pointcentre.Y - M.Y)
        D = Math.Sqrt(D)
        If D < 3 Then
            _Touche = True
            _TouchePointf.X = M.X
            _TouchePointf.Y = M.Y
            Return True
        End If
        MouseOnArc = False
    End Function


    Public Function MouseOnAngle(ByVal M As PointF) As Boolean

        Dim ang As Single
        ' Direction of the mouse seen from the arc center, converted to degrees before the
        ' quadrant checks.
        ang = angleDirection(M.X, M.Y, X, Y, 0) * degrées
        ' Only 90-degree sweeps starting at 0, 90, 180 or 270 are tested; every other arc gives
        ' False. Bounds are strict.
        If Math.Round(_AngelDep) = 0 And Math.Round(_AngelEcart) = 90 Then
            If ang > 270 And ang < 360 Then
                Return True
            End If
        End If
        If Math.Round(_AngelDep) = 180 And Math.Round(_AngelEcart) = 90 Then
            If ang > 90 And ang < 180 Then
                Return True
            End If
        End If
        If Math.Round(_AngelDep) = 270 And Math.Round(_AngelEcart) = 90 Then
            If ang > 0 And ang < 90 Then
                Return True
            End If
        End If
        If Math.Round(_AngelDep) = 90 And Math.Round(_AngelEcart) = 90 Then
            If ang > 180 And ang < 270 Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function trouveG2G3(ByVal p As PointF) As Integer

        ' End points are compared exactly, after their two-decimal rounding, so p must carry those
        ' same rounded values. Leaving from the start with a positive sweep gives the
        ' counter-clockwise tool; the sign flips when leaving from the end.
        If Extrem1.X = p.X And Extrem1.Y = p.Y Then
            If AngelEcart > 0 Then
                Return IDTool.Arc2CounterClockWise 'G3
            Else
                Return IDTool.Arc2ClockWise 'G2
            End If
        End If
        ' A point matching neither end falls through, and the function returns the Integer default
        ' 0.
        If Extrem2.X = p.X And Extrem2.Y = p.Y Then

            If AngelEcart > 0 Then
                Return IDTool.Arc2ClockWise 'G2
            Else
                Return IDTool.Arc2CounterClockWise 'G3
            End If
        End If


    End Function


    Public ReadOnly Property Angle1() As Single

        Get
            ' Direction from the start point toward the second point; Angle2 below is the reverse
            ' direction.
            Return angleDirection(X, Y, X1, Y1, 0)
        End Get
    End Property

    Public ReadOnly Property Angle2() As Single

        Get
            Return angleDirection(X1, Y1, X, Y, 0)
        End Get
    End Property

    Public Function MouseOnLine(ByVal M As PointF, Optional ByVal Precision As Integer = 2, Optional ByVal snap As Integer = 4) As Boolean
        MouseOnLine = False

        Dim slope As Double
        'TEST SI POINT DE MOUSE PROCHE EXTREMITE

        Dim xDep, yDep, xFin, yFin As Single
        xDep = _X
        yDep = _Y
        xFin = _X1
        yFin = _Y1

       
        ' Same vertical-distance test as the arc chords. A vertical line (xDep = xFin) fails the
        ' strict X range checks, so it is handled by the Precision test further down.
        slope = (yDep - yFin) / (xFin - xDep)

        If Int((M.X - xDep) * slope) < yDep - M.Y + snap And Int((M.X - xDep) * slope) > yDep - M.Y - snap Then

            
            If M.X < xFin And M.X > xDep Then
                _Touche = True
                _TouchePointf.X = M.X
                _TouchePointf.Y = M.Y
                Return True

            End If
        End If
        If Int((M.X - xDep) * slope) < yDep - M.Y + snap And Int((M.X - xDep) * slope) > yDep - M.Y - snap Then

            
            If M.X > xFin And M.X < xDep Then
                _Touche = True
                _TouchePointf.X = M.X
                _TouchePointf.Y = M.Y
                Return True

            End If
        End If
        ' Treats the line as vertical when the mouse and both ends fall in the same X bucket of
        ' width Precision. With Precision 2, xDep = xFin = 10 and M.X = 10.8 give buckets 5, 5 and
        ' 5.4 → 5, so they match. Y must then lie strictly between the ends, whichever end is
        ' higher.
        If Math.Round(M.X / Precision) = Math.Round(xDep / Precision) And Math.Round(M.X / Precision) = Math.Round(xFin / Precision) Then
            If yDep > yFin Then
                If M.Y < yDep And M.Y > yFin Then
                    _Touche = True
                    _TouchePointf.X = M.X
                    _TouchePointf.Y = M.Y
                    Return True

                End If
            Else
                If M.Y > yDep And M.Y < yFin Then
                    _Touche = True
                    _TouchePointf.X = M.X
                    _TouchePointf.Y = M.Y
                    Return True

                End If
            End If
        End If

        Return False
       
    End Function

    Public Property isSelect() As Boolean
        Get
            Return _isSelect
        End Get
        Set(ByVal value As Boolean)
            _isSelect = value
        End Set
    End Property

    Public Sub Paint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single, ByVal Col As Color)

        ' Selection overrides the given colour with chartreuse at width 2.
        Dim crayon As New Pen(Col)
        If _isSelect = True Then
            crayon.Color = Color.Chartreuse
            crayon.Width = 2
        End If
        ' World Y grows upward, so each point maps to Origine.X + x·zoom and Origine.Y - y·zoom.
        ' Any drawing exception is swallowed so one entity cannot stop the repaint.
        Try
            If _TypeGeo = IDTypeEntityFormeDXF.LineDxf Then
                g.DrawLine(crayon, Origine.X + (X1 * zoom), Origine.Y - (Y1 * zoom), Origine.X + (X * zoom), Origine.Y - (Y * zoom))
            End If
            If _TypeGeo = IDTypeEntityFormeDXF.Circledxf Then
                ' The bounding square's top-left corner is the world point (X - RAYON, Y + RAYON)
                ' after the Y flip.
                g.DrawArc(crayon, Origine.X + ((X - RAYON) * zoom), Origine.Y - (Y + RAYON) * zoom, RAYON * 2 * zoom, RAYON * 2 * zoom, 0, 360)
            End If
            If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Then
                ' The arc is drawn with the same clockwise start and sweep that Extrem1 and
                ' Extrem2 mirror.
                g.DrawArc(crayon, Origine.X + ((X - RAYON) * zoom), Origine.Y - (Y + RAYON) * zoom, RAYON * 2 * zoom, RAYON * 2 * zoom, AngelDep, AngelEcart)
            End If

        Catch ex As Exception

        End Try
        ' Disposed after the Try block, so the pen is released whether or not drawing failed.
        crayon.Dispose()

    End Sub

    Public Function MinX(Optional ByVal dec As Integer = 5) As Single
        ' Starts from a 10000 sentinel, so a type other than line, arc or circle returns 10000 -
        ' dec.
        Dim val As Single = 10000
        If _TypeGeo = IDTypeEntityFormeDXF.LineDxf Then
            If X < val Then
                val = X
            End If
            If X1 < val Then
                val = X1
            End If
        End If
        ' Arcs use the whole circle's extent, not only the swept part. Center X 50 with RAYON 20
        ' and dec 5 gives 25.
        If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Or _TypeGeo = IDTypeEntityFormeDXF.Circledxf Then
            If X < val Then
                val = X
            End If
            If X - RAYON < val Then
                val = X - RAYON
            End If
        End If
        ' dec widens the box by a margin on every side; MaxX, MinY and MaxY apply it the same way.
        Return val - dec
    End Function

    Public Function MaxX(Optional ByVal dec As Integer = 5) As Single
        ' Mirror of MinX, starting from -10000; an unsupported type gives -10000 + dec.
        Dim val As Single = -10000
        If _TypeGeo = IDTypeEntityFormeDXF.LineDxf Then
            If X > val Then
                val = X
            End If
            If X1 > val Then
                val = X1
            End If
        End If
        If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Or _TypeGeo = IDTypeEntityFormeDXF.Circledxf Then
            If X > val Then
                val = X
            End If
            If X + RAYON > val Then
                val = X + RAYON
            End If
        End If
        Return val + dec
    End Function

    Public Function MinY(Optional ByVal dec As Integer = 5) As Single
        Dim val As Single = 10000
        If _TypeGeo = IDTypeEntityFormeDXF.LineDxf Then
            If Y < val Then
                val = Y
            End If
            If Y1 < val Then
                val = Y1
            End If
        End If
        If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Or _TypeGeo = IDTypeEntityFormeDXF.Circledxf Then
            If Y < val Then
                val = Y
            End If
            If Y - RAYON < val Then
                val = Y - RAYON
            End If
        End If
        Return val - dec
    End Function


    Public Function MaxY(Optional ByVal dec As Integer = 5) As Single
        Dim val As Single = -10000
        If _TypeGeo = IDTypeEntityFormeDXF.LineDxf Then
            If Y > val Then
                val = Y
            End If
            If Y1 > val Then
                val = Y1
            End If
        End If
        If _TypeGeo = IDTypeEntityFormeDXF.ArcDxf Or _TypeGeo = IDTypeEntityFormeDXF.Circledxf Then
            If Y > val Then
                val = Y
            End If
            If Y + RAYON > val Then
                val = Y + RAYON
            End If
        End If
        Return val + dec
    End Function
    Public Function Clone() As CEntity
        ' Builds a CEntity rather than another CBlocDXF. Only the type, the first two points,
        ' radius, stored ID, angles and hit state are copied; X2 to Y3, text, colours and layer
        ' are not.
        Dim co As New CEntity(_TypeGeo)

        ' Values pass through the rounding getters, so the copy holds two-decimal coordinates.
        co.X = Me.X
        co.Y = Me.Y
        co.X1 = Me.X1
        co.Y1 = Me.Y1
       
        co.RAYON = Me.RAYON
        co.ID = Me._ID

        co.AngelDep = Me.AngelDep
        co.AngelEcart = Me.AngelEcart
       

        co.Touche = Me._Touche
        co.TouchePointf = New PointF(Me._TouchePointf.X, Me._TouchePointf.Y)
      

        Return co
    End Function
End Class
