''' <summary>
''' Holds one drawing entity (a line, circle, arc, text box or image, chosen by the TypeGeo code)
''' with its style, identifiers, five action/menu/link/meta slots and hit-test state. Coordinates
''' are stored at full precision, and every coordinate property rounds them to 2 decimals on read.
''' Bounds, arc end points, Clone and painting read through those properties, while MouseOnLine,
''' P_CENTER and the line distance use the raw fields. World y points up: Paint, PaintCadre and the
''' point markers map (x, y) to (Origine.X + x*zoom, Origine.Y - y*zoom). Arcs keep a GDI+ start
''' angle and sweep, which Extrem1, Extrem2, ExtremMilieu and ExtremByEcart turn into world points
''' by negating the angle. The MouseOn* tests record a hit in Touche and TouchePointf.
''' </summary>
Public Class CEntity

    ''' <summary>
    ''' returnType maps this code as 1 LIN, 2 CIR, 3 ARC, 5 TXT and 10 IMG, and any other value to
    ''' OBJ. Paint and the MinX/MaxX/MinY/MaxY bounds branch on the same numbers.
    ''' </summary>
    Private _TypeGeo As Integer
    ''' <summary>
    ''' Raw coordinates. For a line, (X,Y) and (X1,Y1) are the two ends. For a circle or arc, (X,Y)
    ''' is the centre. For text, image and frame boxes, (X,Y) is the top-left and (X1,Y1) the
    ''' bottom-right corner in y-up units.
    ''' </summary>
    Private _X As Single
    Private _Y As Single
    Private _X1 As Single
    Private _Y1 As Single
    Private _X2 As Single
    Private _Y2 As Single
    ''' <summary>
    ''' Written only by calculPos in this class.
    ''' </summary>
    Private _XH As Single
    Private _YH As Single
    ''' <summary>
    ''' Paint overwrites these with the absolute width and height of a text box, in unzoomed units.
    ''' </summary>
    Private _W As Single
    Private _H As Single
    Private _FileImage As String
    Private _distance As Single
    Private _distanceTotale As Single

    'variable Cercle ou arc
    Private _RAYON As Single
    ''' <summary>
    ''' Set once by the constructor from random numbers and the clock. It is independent of the
    ''' geometric ID.
    ''' </summary>
    Private _IDSTR As String
    Private _TEXTE As String
    ''' <summary>
    ''' Start angle and sweep in degrees, in the form Graphics.DrawArc takes them. The properties
    ''' expose them as Single, so values set through them lose Double precision.
    ''' </summary>
    Private _AngelDep As Double
    Private _AngelEcart As Double
    Private _action1 As Boolean
    Private _action2 As Boolean
    Private _action3 As Boolean
    Private _action4 As Boolean
    Private _action5 As Boolean
    Private _menu1 As String
    Private _menu2 As String
    Private _menu3 As String
    Private _menu4 As String
    Private _menu5 As String
    Private _lien1 As String
    Private _lien2 As String
    Private _lien3 As String
    Private _lien4 As String
    Private _lien5 As String
    Private _meta1 As String
    Private _meta2 As String
    Private _meta3 As String
    Private _meta4 As String
    Private _meta5 As String
    ''' <summary>
    ''' Base text size in pixels. fontTexte multiplies it by the zoom.
    ''' </summary>
    Private _sizeTexte As Single = 8
    ''' <summary>
    ''' 0 makes Paint anchor text at the top-left of its box. Any other value centres it both ways.
    ''' </summary>
    Private _alignTexte As Integer = 0
    Private _couleurTrait As Drawing.Color
    Private _isRempli As Boolean = False
    Private _couleurRemplissage As Drawing.Color = Color.White
    Private _couleurTexte As Drawing.Color = Color.White
    Private _epaisseur As Single = 1
    Private _textsouligne As Boolean = False

    Private _visibleExec As Boolean
    Private _legendeObjet As String
    Private _calque As String = ""
    Private _typetrait As String = ""
    Private _NoRender As Boolean = False
    ''' <summary>
    ''' Cached geometric key. Empty or Nothing means the next ID read recomputes it through
    ''' affecteID.
    ''' </summary>
    Private _ID As String
    ''' <summary>
    ''' When not empty, this replaces ID in SingleID.
    ''' </summary>
    Private _IDGLOBAL As String
    Private _isSelect As Boolean
    Private _largX As Single
    Private _largY As Single
    ''' <summary>
    ''' The hit tests in this class only ever set this to True. Clearing it is left to callers
    ''' through the Touche property.
    ''' </summary>
    Private _Touche As Boolean
    Private _TouchePointf As PointF
    ''' <summary>
    ''' Owned by the entity. The fontTexte getter disposes it and builds a new one on every read.
    ''' </summary>
    Private _fontTexte As Font
    Private _ligneDXF As String
    Private _Block As String
    Private _nbConnexion As Integer = 0
    Private _NAMEGROUPE As String = ""

    ''' <summary>
    ''' The coordinates start at 0 and the line colour at white. Rnd() * 1500 is rounded into an
    ''' Integer, so each random part lies in 0..1500. _IDSTR joins random, month, year, day, hour,
    ''' minute, second and random with "_". Two entities built in the same second differ only
    ''' through the two random numbers.
    ''' </summary>
    Sub New(ByVal IdType As Integer)
        Me._TypeGeo = IdType
        Me._couleurTrait = System.Drawing.Color.White
        Dim randX As Integer = Rnd() * 1500
        Dim randY As Integer = Rnd() * 1500
        _IDSTR = randX.ToString & "_" & System.DateTime.Now.Month & "_" & System.DateTime.Now.Year & "_" & _
            System.DateTime.Now.Day & "_" & System.DateTime.Now.Hour & "_" & System.DateTime.Now.Minute & "_" & System.DateTime.Now.Second & "_" & randY

    End Sub
    Public Property TypeGeo() As Integer
        Get
            Return _TypeGeo
        End Get
        Set(ByVal value As Integer)
            Me._TypeGeo = value
        End Set
    End Property

    ''' <summary>
    ''' ID = type, X, Y, X1, Y1 and RAYON separated by "_". Example for a line (1.5, 2)-(3, 4) under
    ''' a comma-decimal culture: "LIN_1_5_2_3_4_0". Entities of the same type and coordinates get the
    ''' same ID.
    ''' </summary>
    Sub affecteID()
        ' The key uses the raw fields rounded to 3 decimals by partieID, so coordinates that
        ' differ by less than 0.0005 give the same key. X2, Y2 and the arc angles are not
        ' included, so two arcs on one circle with different angles share an ID.
        Me._ID = Me.returnType & "_" & partieID(Me._X) & "_" & partieID(Me._Y) & "_" & partieID(Me._X1) & "_" & partieID(Me._Y1) & "_" & partieID(Me._RAYON)
    End Sub

    Function returnType() As String

        If Me._TypeGeo = 10 Then

            Return "IMG"

        ElseIf Me._TypeGeo = 5 Then

            Return "TXT"

        ElseIf Me._TypeGeo = 1 Then

            Return "LIN"


        ElseIf Me._TypeGeo = 2 Then

            Return "CIR"

        ElseIf Me._TypeGeo = 3 Then

            Return "ARC"

        End If

        ' Any code not tested above, including 0 and 4, falls through to OBJ.
        Return "OBJ"

    End Function


    Public Property ID() As String
        Get
            ' VB string comparison treats Nothing as "", so a new entity computes its ID on first
            ' read. After that the cached value is kept even when coordinates change, until ID is
            ' set back to "".
            If Me._ID = "" Then affecteID()
            Return _ID
        End Get
        Set(ByVal value As String)
            Me._ID = value
        End Set
    End Property

    Public ReadOnly Property SingleID() As String
        Get
            'Si il y a un ID particulier on l'affecte sinon c'est comem si il ny en avait pas 
            If _IDGLOBAL <> "" Then
                Return _IDGLOBAL
            Else
                Return ID
            End If
        End Get

    End Property

    Public Property IDGLOBAL() As String
        Get
            Return _IDGLOBAL
        End Get
        Set(ByVal value As String)
            Me._IDGLOBAL = value
        End Set
    End Property

    Public Property idstr() As String
        Get
            Return _IDSTR
        End Get
        Set(ByVal value As String)
            Me._IDSTR = value
        End Set
    End Property

    Function partieID(ByVal s As Single) As String

        ' ToString follows the current culture, so only a comma decimal separator is replaced. For
        ' example, 1.23456 rounds to 1.235, which becomes "1_235" under a comma culture and stays
        ' "1.235" under a dot culture.
        Return (Math.Round(s, 3)).ToString.Replace(",", "_")

    End Function

    Public Property X() As Single
        Get
            ' Reads round to 2 decimals while writes keep full precision: 12.3456 stored reads
            ' back as 12.35. Code that reads, changes and writes back therefore rounds the stored
            ' value as well.
            Return Math.Round(_X, 2)
        End Get

        Set(ByVal value As Single)
            _X = value

        End Set
    End Property

    Public Property Y() As Single
        Get
            Return Math.Round(_Y, 2)
        End Get
        Set(ByVal value As Single)
            _Y = value
        End Set
    End Property

    Public Property X1() As Single
        Get
            Return Math.Round(_X1, 2)
        End Get

        Set(ByVal value As Single)
            _X1 = value

        End Set
    End Property

    Public Property Y1() As Single
        Get
            Return Math.Round(_Y1, 2)
        End Get
        Set(ByVal value As Single)
            _Y1 = value
        End Set
    End Property

    Public Property X2() As Single
        Get
            Return Math.Round(_X2, 2)
        End Get

        Set(ByVal value As Single)
            _X2 = value

        End Set
    End Property

    Public Property Y2() As Single
        Get
            Return Math.Round(_Y2, 2)
        End Get
        Set(ByVal value As Single)
            _Y2 = value
        End Set
    End Property

    Public Property XH() As Single
        Get
            Return Math.Round(_XH, 2)
        End Get

        Set(ByVal value As Single)
            _XH = value

        End Set
    End Property

    Public Property YH() As Single
        Get
            Return Math.Round(_YH, 2)
        End Get
        Set(ByVal value As Single)
            _YH = value
        End Set
    End Property

    Public Property W() As Single
        Get
            Return Math.Round(_W, 2)
        End Get

        Set(ByVal value As Single)
            _W = value

        End Set
    End Property

    Public Property H() As Single
        Get
            Return Math.Round(_H, 2)
        End Get
        Set(ByVal value As Single)
            _H = value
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

    Public Property sizeTexte() As Single
        Get
            Return _sizeTexte
        End Get

        Set(ByVal value As Single)
            _sizeTexte = value

        End Set
    End Property

    Public Property alignTexte() As Integer
        Get
            Return _alignTexte
        End Get

        Set(ByVal value As Integer)
            _alignTexte = value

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

    Public Property isRempli() As Boolean
        Get
            Return _isRempli
        End Get

        Set(ByVal value As Boolean)
            _isRempli = value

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
    Public Property NAMEGROUPE() As String
        Get
            Return _NAMEGROUPE
        End Get

        Set(ByVal value As String)
            _NAMEGROUPE = value

        End Set
    End Property

    Public Property FileImage() As String
        Get
            Return _FileImage
        End Get

        Set(ByVal value As String)
            _FileImage = value

        End Set
    End Property

    Public Property nbConnexion() As Integer
        Get
            Return _nbConnexion
        End Get

        Set(ByVal value As Integer)
            _nbConnexion = value

        End Set
    End Property

    Public Property NoRender() As Boolean
        Get
            Return _NoRender
        End Get

        Set(ByVal value As Boolean)
            _NoRender = value

        End Set
    End Property

    Public Property couleurTrait() As Drawing.Color
        Get
            Return _couleurTrait
        End Get

        Set(ByVal value As System.Drawing.Color)
            _couleurTrait = value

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

    Public Property couleurRemplissage() As Drawing.Color
        Get
            Return _couleurRemplissage
        End Get

        Set(ByVal value As Drawing.Color)
            _couleurRemplissage = value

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

    Public Property RAYON() As Single
        Get
            Return _RAYON
        End Get

        Set(ByVal value As Single)
            _RAYON = value

        End Set
    End Property


    ''' <summary>
    ''' Default property: entity(zoom) builds a new Arial font of sizeTexte * zoom pixels on every
    ''' read, e.g. 8 * 1.5 = 12 px, and disposes the one it built before. A value set here is
    ''' replaced on the next read. A size of 0 makes the Font constructor throw.
    ''' </summary>
    Default Public Property fontTexte(ByVal zoom As Single) As Font
        Get
            Dim size As Single = _sizeTexte * zoom
            If _fontTexte IsNot Nothing Then _fontTexte.Dispose()

            If _textsouligne Then
                _fontTexte = New Font("Arial", size, FontStyle.Underline, GraphicsUnit.Pixel)
            Else
                _fontTexte = New Font("Arial", size, FontStyle.Regular, GraphicsUnit.Pixel)
            End If
            Return _fontTexte

        End Get


        Set(ByVal value As Font)
            _fontTexte = value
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

    Public Property Block() As String
        Get
            Return _Block
        End Get

        Set(ByVal value As String)
            _Block = value

        End Set
    End Property

    Public ReadOnly Property distance() As Single
        Get
            ' For a line this is the length from functionGeo.distancepyta on the raw end points,
            ' rounded to a whole number. For circles and arcs it is the radius to 2 decimals.
            ' Every other type gets the Single default of 0.
            If TypeGeo = 1 Then
                Return CSng(Math.Round((functionGeo.distancepyta(_X, _Y, _X1, _Y1)), 0))
            ElseIf TypeGeo = 2 Or TypeGeo = 3 Then
                Return CSng(Math.Round(_RAYON, 2))
            End If

        End Get
    End Property
    Public Property distanceTotale() As Single
        Get
            Return _distanceTotale
        End Get

        Set(ByVal value As Single)
            _distanceTotale = value

        End Set
    End Property

    Public ReadOnly Property point1() As Point
        Get
            ' The rounded Single coordinates are narrowed to Integer with banker's rounding, so
            ' 2.5 gives 2 and 3.5 gives 4.
            Dim p As New Point(Me.X, Me.Y)

            Return p
        End Get
    End Property

    Public ReadOnly Property point2() As Point
        Get
            Dim p As New Point(Me.X1, Me.Y1)

            Return p
        End Get
    End Property

    Public Property largX() As Single
        Get
            Return _largX
        End Get

        Set(ByVal value As Single)
            _largX = value

        End Set
    End Property

    Public Property largY() As Single
        Get
            Return _largY
        End Get

        Set(ByVal value As Single)
            _largY = value

        End Set
    End Property

    Public ReadOnly Property P_CENTER() As PointF
        Get
            Dim p As New PointF
            ' Midpoint of the raw corners: (0,0) and (4,2) give (2,1). It applies to lines and
            ' boxes, not to the centre of a circle.
            p.X = (Me._X + Me._X1) / 2
            p.Y = (Me._Y + Me._Y1) / 2

            Return p
        End Get
    End Property

    Public Property action1() As Boolean
        Get
            Return _action1
        End Get

        Set(ByVal value As Boolean)
            _action1 = value

        End Set
    End Property

    Public Property menu1() As String
        Get
            Return _menu1
        End Get

        Set(ByVal value As String)
            _menu1 = value

        End Set
    End Property

    Public Property lien1() As String
        Get
            Return _lien1
        End Get

        Set(ByVal value As String)
            _lien1 = value

        End Set
    End Property

    Public Property meta1() As String
        Get
            Return _meta1
        End Get

        Set(ByVal value As String)
            _meta1 = value

        End Set
    End Property

    Public Property action2() As Boolean
        Get
            Return _action2
        End Get

        Set(ByVal value As Boolean)
            _action2 = value

        End Set
    End Property

    Public Property menu2() As String
        Get
            Return _menu2
        End Get

        Set(ByVal value As String)
            _menu2 = value

        End Set
    End Property

    Public Property lien2() As String
        Get
            Return _lien2
        End Get

        Set(ByVal value As String)
            _lien2 = value

        End Set
    End Property

    Public Property meta2() As String
        Get
            Return _meta2
        End Get

        Set(ByVal value As String)
            _meta2 = value

        End Set
    End Property

    Public Property action3() As Boolean
        Get
            Return _action3
        End Get

        Set(ByVal value As Boolean)
            _action3 = value

        End Set
    End Property

    Public Property menu3() As String
        Get
            Return _menu3
        End Get

        Set(ByVal value As String)
            _menu3 = value

        End Set
    End Property

    Public Property lien3() As String
        Get
            Return _lien3
        End Get

        Set(ByVal value As String)
            _lien3 = value

        End Set
    End Property

    Public Property meta3() As String
        Get
            Return _meta3
        End Get

        Set(ByVal value As String)
            _meta3 = value

        End Set
    End Property

    Public Property action4() As Boolean
        Get
            Return _action4
        End Get

        Set(ByVal value As Boolean)
            _action4 = value

        End Set
    End Property

    Public Property menu4() As String
        Get
            Return _menu4
        End Get

        Set(ByVal value As String)
            _menu4 = value

        End Set
    End Property

    Public Property lien4() As String
        Get
            Return _lien4
        End Get

        Set(ByVal value As String)
            _lien4 = value

        End Set
    End Property

    Public Property meta4() As String
        Get
            Return _meta4
        End Get

        Set(ByVal value As String)
            _meta4 = value

        End Set
    End Property

    Public Property action5() As Boolean
        Get
            Return _action5
        End Get

        Set(ByVal value As Boolean)
            _action5 = value

        End Set
    End Property

    Public Property menu5() As String
        Get
            Return _menu5
        End Get

        Set(ByVal value As String)
            _menu5 = value

        End Set
    End Property

    Public Property lien5() As String
        Get
            Return _lien5
        End Get

        Set(ByVal value As String)
            _lien5 = value

        End Set
    End Property

    Public Property meta5() As String
        Get
            Return _meta5
        End Get

        Set(ByVal value As String)
            _meta5 = value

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
            ' Returns (360 - start) + (360 - sweep), the same angle Extrem2 uses. For start 30 and
            ' sweep 60 that is 330 + 300 = 630, equal to -90 modulo 360.
            Dim ang As Single = (360 - _AngelDep)
            Dim ang2 As Single = 360 - _AngelEcart
            ang = ang + ang2
            Return ang
        End Get
    End Property

    Public Property Extrem1() As PointF
        Get
            'ERREUR en debut de constrcuiton de la ligne


            Dim angelX As Double = 360 - _AngelDep
            Dim p As New PointF

            ' GDI+ measures arc angles clockwise on a y-down screen. With world y flipped, the
            ' drawn start lies at world angle -AngelDep, written as 360 - AngelDep. Example:
            ' centre (10,0), radius 5, start 90 gives angle 270 and the point (10, -5).
            p.X = Math.Round(Math.Cos(angelX * functionGeo.radians) * RAYON + X, 2)
            p.Y = Math.Round(Math.Sin(angelX * functionGeo.radians) * RAYON + Y, 2)
            Return p

        End Get

        Set(ByVal p As PointF)

            Dim autreAngle As Double = _AngelDep
            ' The new start angle is taken from the direction of p relative to the centre,
            ' converted with functionGeo.degrées. The sweep is changed by the old start minus the
            ' new one, so start + sweep stays the same and Extrem2 does not move. Example: start
            ' 30, sweep 60, new start 50 gives sweep 40, with the end still at 90.
            _AngelDep = 360 - functionGeo.angleDirection(p.X, p.Y, _X, _Y, 0) * functionGeo.degrées
            _AngelEcart += autreAngle - _AngelDep

        End Set
    End Property

    Public Property Extrem2() As PointF
        Get
            'ERREUR en debut de constrcuiton de la ligne

            Dim ang As Single = (360 - _AngelDep)
            Dim ang2 As Single = 360 - _AngelEcart
            ang = ang + ang2
            Dim p As New PointF
            p.X = Math.Round(Math.Cos(ang * functionGeo.radians) * RAYON + X, 2)
            p.Y = Math.Round(Math.Sin(ang * functionGeo.radians) * RAYON + Y, 2)
            Return p

        End Get

        Set(ByVal p As PointF)

            Dim ang As Single
            ' The end angle taken from p is kept in the 0..360 range. The sweep is recomputed
            ' against the unchanged start, so Extrem1 stays put. Example: angle 120 with start 30
            ' gives sweep 90. An angle below the start gives a negative sweep, which DrawArc draws
            ' in the other direction.
            ang = 360 - (functionGeo.angleDirection(p.X, p.Y, _X, _Y, 0) * functionGeo.degrées)
            If ang < 0 Then ang = ang + 360
            _AngelEcart = ang - _AngelDep


        End Set
    End Property

    Public ReadOnly Property ExtremMilieu() As PointF
        Get
            Dim angelX As Double = 360 - _AngelDep
            ' Uses half the sweep, so the point sits halfway along the arc and is not rounded.
            ' Start 0 and sweep 90 give 360 + 315 = 675, which is world angle -45, midway between
            ' 0 and -90.
            Dim angelY As Double = 360 - Me._AngelEcart / 2
            angelX = angelX + angelY
            Dim p As New PointF
            p.X = Math.Cos(angelX * functionGeo.radians) * RAYON + X
            p.Y = Math.Sin(angelX * functionGeo.radians) * RAYON + Y
            Return p
        End Get
    End Property

    Public Function TrouvePointNonUtiliseArc(ByVal pts As PointF) As PointF
        Dim serch As New PointF

        ' The ends are compared at 1 decimal. When p matches neither end, the default PointF (0,0)
        ' is returned. When both ends match, as for a closed arc, the second test wins and Extrem1
        ' is returned.
        If Math.Round(Me.Extrem1.X, 1) = Math.Round(pts.X, 1) And Math.Round(Me.Extrem1.Y, 1) = Math.Round(pts.Y, 1) Then
            serch.X = Me.Extrem2.X
            serch.Y = Me.Extrem2.Y
        End If

        If Math.Round(Me.Extrem2.X, 1) = Math.Round(pts.X, 1) And Math.Round(Me.Extrem2.Y, 1) = Math.Round(pts.Y, 1) Then
            serch.X = Me.Extrem1.X
            serch.Y = Me.Extrem1.Y
        End If
        Return serch

    End Function
    ReadOnly Property ExtremByEcart(ByVal NB As Integer) As PointF
        Get

            Dim ang As Single = (360 - Me._AngelDep)
            ' Point NB/30 of the way along the sweep: 0 is the start and 30 the end. For a
            ' 90-degree sweep, NB 10 lies 30 degrees past the start. Unlike Extrem1 and Extrem2,
            ' the result is not rounded.
            Dim ang2 As Single = 360 - (Me._AngelEcart / 30 * NB)
            ang = ang + ang2
            Dim p As New PointF
            p.X = Math.Cos(ang * functionGeo.radians) * RAYON + X
            p.Y = Math.Sin(ang * functionGeo.radians) * RAYON + Y
            Return p
        End Get


    End Property
    Function MouseOnArc(ByVal M As System.Drawing.PointF, Optional ByVal snap As Integer = 2) As Boolean
        Dim dis As Single

        ' Chords lie inside the circle, so only points strictly closer to the centre than the
        ' radius are tested against them. Points at or beyond the radius can only hit through the
        ' midpoint check below.
        If functionGeo.distancepyta(Me.X, Me.Y, M.X, M.Y) < RAYON Then
            Dim p1 As PointF = Extrem1
            Dim a1 As Single = p1.X
            Dim b1 As Single = p1.Y
            Dim i As Integer
            ' The passes walk the 30 sub-chords from the start to the end.
            For i = 1 To 30
                Dim p2 As PointF = ExtremByEcart(i)
                Dim a2 As Single = p2.X
                Dim b2 As Single = p2.Y

                ' This is the negated usual slope, matching the test below, which compares b1 -
                ' M.Y instead of M.Y - b1. A vertical chord divides by zero, but the strict
                ' X-range tests then fail, so it never matches.
                Dim pente As Double = (b1 - b2) / (a2 - a1)

                ' Int of (M.X - a1) * pente is the predicted drop from b1 along the chord. A hit
                ' needs it within snap of the actual drop and M.X strictly between the chord ends.
                ' Example: chord (0,0)-(10,10) gives pente -1. M (5, 5.5) gives -5 against -5.5,
                ' which is inside ±2, so it is a hit.
                If Int((M.X - a1) * pente) < b1 - M.Y + snap And Int((M.X - a1) * pente) > b1 - M.Y - snap And M.X < a2 And M.X > a1 Then
                    Me.Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If
                ' The same band test for chords running toward smaller X.
                If Int((M.X - a1) * pente) < b1 - M.Y + snap And Int((M.X - a1) * pente) > b1 - M.Y - snap And M.X > a2 And M.X < a1 Then
                    Me.Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If

                a1 = a2
                b1 = b2
            Next
        End If

        ' If no chord matched, the arc still counts as hit within 3 units of its midpoint,
        ' wherever M lies relative to the radius.
        Dim p As PointF = ExtremMilieu
        dis = (M.X - p.X) ^ 2 + (p.Y - M.Y) ^ 2
        dis = Math.Sqrt(dis)
        If dis < 3 Then
            Me.Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y

            Return True
        End If

        Return False

    End Function

    Function MouseOnCercle(ByVal M As System.Drawing.PointF, Optional ByVal snap As Integer = 2) As Boolean
        Dim dis As Single

        If functionGeo.distancepyta(Me.X, Me.Y, M.X, M.Y) < RAYON Then
            ' Forces a full sweep so that the chords cover the whole circle. The stored sweep
            ' stays 360 after the call and is used by the angle-based properties, by Paint for
            ' type 3 and by Clone.
            Me._AngelEcart = 360
            Dim p1 As PointF = Extrem1
            Dim a1 As Single = p1.X
            Dim b1 As Single = p1.Y
            Dim i As Integer
            ' Walks the 31 sample points from the end back to the start. With a 360 sweep both
            ' ends share one angle, so the first chord spans at most a rounding difference in X.
            For i = 30 To 0 Step -1
                Dim p2 As PointF = ExtremByEcart(i)
                Dim a2 As Single = p2.X
                Dim b2 As Single = p2.Y

                Dim pente As Double = (b1 - b2) / (a2 - a1)

                If Int((M.X - a1) * pente) < b1 - M.Y + snap And Int((M.X - a1) * pente) > b1 - M.Y - snap And M.X < a2 And M.X > a1 Then
                    Me.Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If
                If Int((M.X - a1) * pente) < b1 - M.Y + snap And Int((M.X - a1) * pente) > b1 - M.Y - snap And M.X > a2 And M.X < a1 Then
                    Me.Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If

                a1 = a2
                b1 = b2
            Next
        End If

        ' The midpoint fallback uses ExtremMilieu with the forced 360 sweep, that is, the point
        ' opposite the start.
        Dim p As PointF = ExtremMilieu
        dis = (M.X - p.X) ^ 2 + (p.Y - M.Y) ^ 2
        dis = Math.Sqrt(dis)
        If dis < 3 Then
            Me.Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y

            Return True
        End If

        Return False

    End Function


    Function MouseOnAngle(ByVal M As PointF) As Boolean

        Dim ang As Single = functionGeo.angleDirection(M.X, M.Y, Me.X, Me.Y, 0) * functionGeo.degrées

        ' Only quarter arcs (rounded AngelEcart 90) that start at 0, 90, 180 or 270 are
        ' recognised. The angle bounds are open, and any other arc returns False.
        If Math.Round(_AngelDep) = 0 And Math.Round(_AngelEcart) = 90 Then
            If ang > 270 And ang < 360 Then Return True
        End If

        If Math.Round(_AngelDep) = 180 And Math.Round(_AngelEcart) = 90 Then
            If ang > 90 And ang < 180 Then Return True
        End If

        If Math.Round(_AngelDep) = 270 And Math.Round(_AngelEcart) = 90 Then
            If ang > 0 And ang < 90 Then Return True
        End If
        If Math.Round(_AngelDep) = 90 And Math.Round(_AngelEcart) = 90 Then
            If ang > 180 And ang < 270 Then Return True
        End If

        Return False

    End Function
    Function trouveG2G3(ByVal p As PointF) As Integer

        ' The test is exact equality against the rounded ends, so p must carry the same 2-decimal
        ' values that Extrem1 or Extrem2 return. Reaching p at Extrem1 with a positive sweep gives
        ' 3, and at Extrem2 gives the opposite code. A point matching neither end returns the
        ' Integer default 0.
        If Me.Extrem1.X = p.X And Me.Extrem1.Y = p.Y Then
            If Me.AngelEcart > 0 Then 'extrem1.X and extrem1.y = 55.x ,y

                Return 3  ' ICI G3
            Else
                Return 2 ' G2
            End If


        ElseIf Me.Extrem2.X = p.X And Me.Extrem2.Y = p.Y Then
            If Me.AngelEcart > 0 Then
                Return 2
            Else
                Return 3

            End If

        End If

    End Function

    ReadOnly Property Angle1() As Single
        Get
            ' Returned as functionGeo.angleDirection gives it, without the functionGeo.degrées
            ' factor used elsewhere in this class. Angle2 swaps the two ends.
            Return functionGeo.angleDirection(X, Y, X1, Y1, 0)

        End Get
    End Property
    ReadOnly Property Angle2() As Single
        Get
            Return functionGeo.angleDirection(X1, Y1, X, Y, 0)

        End Get
    End Property

    Function MouseOnAnnotation(ByVal M As System.Drawing.PointF) As Boolean

        ' Strict box test that expects X < X1 and Y > Y1, that is (X,Y) as top-left in y-up units.
        ' Points on an edge, and boxes stored with other corner orders, never match.
        If M.X > Me.X And M.X < Me.X1 Then
            If M.Y < Me.Y And M.Y > Me.Y1 Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' The same corner-order and open-edge rules as MouseOnAnnotation apply.
    ''' </summary>
    Function MouseOnImage(ByVal M As System.Drawing.PointF) As Boolean

        If M.X > Me.X And M.X < Me.X1 Then
            If M.Y < Me.Y And M.Y > Me.Y1 Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Tests M against this entity's own raw end points. approximat is the allowed vertical gap for
    ''' the slope test, and val is the X bucket width for near-vertical segments. Both shrink as
    ''' zoom grows.
    ''' </summary>
    Function MouseOnLine(ByVal M As System.Drawing.PointF, Optional ByVal zoom As Single = 1) As Boolean

        Dim val As Single = 1
        Dim approximat As Short = 1

        ' Passing -1 keeps both tolerances at 1. Example: zoom 2 gives val 5; zoom 0.5 gives val
        ' 30 and approximat 20; from zoom 20 up val stays 1. Zoom 0, or one small enough that
        ' 10/zoom exceeds the Short range, makes CInt throw OverflowException.
        If zoom <> -1 Then

            If zoom >= 1 Then
                val = Math.Max(1, CInt(10 / zoom))

            End If

            If zoom < 1 Then
                val = CInt(15 / zoom)
            End If
            If zoom < 1 Then

                approximat = CInt(10 / zoom)

            End If
        End If
        Dim retval As Boolean = False

        Dim px1, py1, px2, py2 As Single
        px1 = Me._X
        py1 = Me._Y
        px2 = Me._X1
        py2 = Me._Y1

        ' A vertical segment makes this infinite or NaN. The strict X-range tests below then fail,
        ' and only the bucket test can catch it.
        Dim pente As Double = (py1 - py2) / (px2 - px1)


        ' A hit needs the truncated predicted drop from py1 to lie within approximat of py1 - M.Y,
        ' with M.X strictly between the ends. The second test covers segments drawn right to left.
        If Int((M.X - px1) * pente) < py1 - M.Y + approximat And Int((M.X - px1) * pente) > py1 - M.Y - approximat And M.X < px2 And M.X > px1 Then
            Me._Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y
            Return True
        End If
        If Int((M.X - px1) * pente) < py1 - M.Y + approximat And Int((M.X - px1) * pente) > py1 - M.Y - approximat And M.X > px2 And M.X < px1 Then
            Me._Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y
            Return True

        End If

        ' Near-vertical segments: both ends and M.X must fall in the same X bucket. Example: val
        ' 5, ends at X 100 and 102, and M.X 101 give 20, 20 and 20 (Math.Round of 20.2, 20 and
        ' 20.4), so Y is then tested strictly between the ends.
        If Math.Round((M.X) / val) = Math.Round(px1 / val) And Math.Round((M.X) / val) = Math.Round(px2 / val) Then

            If py1 > py2 Then
                If M.Y < py1 And M.Y > py2 Then
                    Me._Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If
            Else
                If M.Y > py1 And M.Y < py2 Then
                    Me._Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If

            End If


        End If

        Return retval

    End Function

    ''' <summary>
    ''' Same tolerance and band tests as the other overload, applied to the given segment. A hit
    ''' still records Touche and TouchePointf on this entity.
    ''' </summary>
    Function MouseOnLine(ByVal VX As Single, ByVal VY As Single, ByVal VX1 As Single, ByVal VY1 As Single, ByVal M As System.Drawing.PointF, Optional ByVal zoom As Single = 1) As Boolean


        Dim val As Single = 1
        Dim approximat As Short = 1

        If zoom <> -1 Then

            If zoom >= 1 Then
                val = Math.Max(1, CInt(10 / zoom))

            End If

            If zoom < 1 Then
                val = CInt(15 / zoom)
            End If
            If zoom < 1 Then

                approximat = CInt(10 / zoom)

            End If
        End If
        Dim retval As Boolean = False

        Dim px1, py1, px2, py2 As Single
        px1 = VX
        py1 = VY
        px2 = VX1
        py2 = VY1

        Dim pente As Double = (py1 - py2) / (px2 - px1)


        If Int((M.X - px1) * pente) < py1 - M.Y + approximat And Int((M.X - px1) * pente) > py1 - M.Y - approximat And M.X < px2 And M.X > px1 Then
            Me._Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y
            Return True
        End If
        If Int((M.X - px1) * pente) < py1 - M.Y + approximat And Int((M.X - px1) * pente) > py1 - M.Y - approximat And M.X > px2 And M.X < px1 Then
            Me._Touche = True
            Me._TouchePointf.X = M.X
            Me._TouchePointf.Y = M.Y
            Return True

        End If

        If Math.Round((M.X) / val) = Math.Round(px1 / val) And Math.Round((M.X) / val) = Math.Round(px2 / val) Then

            If py1 > py2 Then
                If M.Y < py1 And M.Y > py2 Then
                    Me._Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If
            Else
                If M.Y > py1 And M.Y < py2 Then
                    Me._Touche = True
                    Me._TouchePointf.X = M.X
                    Me._TouchePointf.Y = M.Y
                    Return True
                End If

            End If


        End If

        Return retval

    End Function

    Public Property isSelect() As Boolean
        Get
            Return _isSelect
        End Get

        Set(ByVal value As Boolean)
            _isSelect = value

        End Set
    End Property

    Function MinX(Optional ByVal dec As Integer = 1) As Single
        ' The sentinel 10000 is returned, less dec, for types other than 1, 2, 3 and 5. Arcs use
        ' their full circle extent. Example: circle X 50, radius 10, dec 1 gives 39.
        Dim v As Single = 10000
        If _TypeGeo = 1 Or _TypeGeo = 5 Then
            If X < v Then v = X
            If X1 < v Then v = X1
        End If
        If _TypeGeo = 3 Or _TypeGeo = 2 Then
            If X < v Then v = X
            If X - RAYON < v Then v = X - RAYON
        End If
        Return v - dec
    End Function

    Function MaxX(Optional ByVal dec As Integer = 1) As Single
        ' Mirror of MinX, with a -10000 sentinel and dec added. Circle X 50, radius 10, dec 1
        ' gives 61.
        Dim v As Single = -10000
        If _TypeGeo = 1 Or _TypeGeo = 5 Then
            If X > v Then v = X
            If X1 > v Then v = X1
        End If
        If _TypeGeo = 3 Or _TypeGeo = 2 Then
            If X > v Then v = X
            If X + RAYON > v Then v = X + RAYON
        End If
        Return v + dec
    End Function

    Function MinY(Optional ByVal dec As Integer = 1) As Single
        Dim v As Single = 10000
        If _TypeGeo = 1 Or _TypeGeo = 5 Then
            If Y < v Then v = Y
            If Y1 < v Then v = Y1
        End If
        If _TypeGeo = 3 Or _TypeGeo = 2 Then
            If Y < v Then v = Y
            If Y - RAYON < v Then v = Y - RAYON
        End If
        Return v - dec
    End Function

    Function MaxY(Optional ByVal dec As Integer = 1) As Single
        ' max
        Dim v As Single = -10000
        If _TypeGeo = 1 Or _TypeGeo = 5 Then
            If Y > v Then v = Y
            If Y1 > v Then v = Y1
        End If
        If _TypeGeo = 3 Or _TypeGeo = 2 Then
            If Y > v Then v = Y
            If Y + RAYON > v Then v = Y + RAYON
        End If
        Return v + dec
    End Function

    ''' <summary>
    ''' Copies the rounded coordinates, style, radius, group, cached ID, arc angles and touch state.
    ''' Text, font size, alignment, layer, line type, IDGLOBAL, the action/menu/link/meta slots and
    ''' the image file keep new-entity defaults, and idstr is newly generated by the constructor.
    ''' </summary>
    Function Clone() As CEntity
        Dim ent As New CEntity(_TypeGeo)
        ent.X = Me.X
        ent.Y = Me.Y
        ent.X1 = Me.X1
        ent.Y1 = Me.Y1
        ent.X2 = Me.X2
        ent.Y2 = Me.Y2
        ent.couleurTrait = Me.couleurTrait
        ent.couleurRemplissage = couleurRemplissage
        ent.isRempli = Me.isRempli
        ent.epaisseur = Me._epaisseur
        ent.RAYON = Me.RAYON
        ent.NAMEGROUPE = Me._NAMEGROUPE
        ent.ID = Me._ID
        ent.AngelDep = Me.AngelDep
        ent.AngelEcart = Me.AngelEcart
        ent.Touche = Me._Touche
        ent.TouchePointf = New PointF(Me._TouchePointf.X, Me._TouchePointf.Y)
        Return ent
    End Function

    ''' <summary>
    ''' Each coordinate is read through its rounding getter, so repeated scaling rounds each time:
    ''' 1.234 * 2 gives 2.46. X2, Y2 and RAYON are not scaled.
    ''' </summary>
    Sub FactorApply(ByVal Z As Single)
        X = X * Z
        Y = Y * Z
        X1 = X1 * Z
        Y1 = Y1 * Z
    End Sub

    ''' <summary>
    ''' The parameters largX, MaxX and MaxY hide the members of the same names inside this sub. XH =
    ''' X - (MaxX - largX) and YH = MaxY - Y. Example: MaxX 500, largX 200, X 350 give XH 50, and
    ''' MaxY 300, Y 100 give YH 200.
    ''' </summary>
    Sub calculPos(ByVal Origine As System.Drawing.PointF, ByVal zoom As Single, ByVal largX As Single, ByVal largY As Single, ByVal MaxY As Single, ByVal MaxX As Single)
        Dim C As Single
        C = MaxX - largX
        Dim P As New PointF(X - C, MaxY - Y)
        XH = P.X
        YH = P.Y

    End Sub

    ''' <summary>
    ''' renduM 0 marks selected entities, renduM 2 draws in Col, and any other value keeps the
    ''' entity's own line colour. Types other than 1, 2, 3 and 5 draw nothing here.
    ''' </summary>
    Sub Paint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single, ByVal Col As Color, Optional ByVal renduM As Integer = 0)
        Dim SF As StringFormat = New StringFormat
        SF.Alignment = Drawing.StringAlignment.Center
        SF.LineAlignment = Drawing.StringAlignment.Center
        Dim epaiss As Single = epaisseur
        ' epaiss replaces a zero width, but only the selection and renduM 2 branches apply it to
        ' the pen.
        If epaiss = 0 Then epaiss = 1
        Dim penTrait As New Pen(Col, epaisseur)
        Dim psBrush As New SolidBrush(Col)
        penTrait.Color = _couleurTrait
        Dim sBrush As New SolidBrush(couleurRemplissage)
        If renduM = 0 Then
            If Me._isSelect Then
                penTrait.Color = Drawing.Color.Chartreuse
                penTrait.DashStyle = Drawing.Drawing2D.DashStyle.Dot
                penTrait.Width = epaiss
            End If

        End If
        If renduM = 2 Then
            penTrait.Color = Col
            penTrait.Width = epaiss
        End If
        ' The text brush takes the pen's final colour, so text follows the selection or renduM 2
        ' colour like lines do.
        psBrush.Color = penTrait.Color
        If typetrait.ToLower = "fantome" Then
            ' GDI+ reads these dash and gap lengths as multiples of the pen width.
            penTrait.DashPattern = New Single() {4, 4, 1, 3}
            penTrait.DashStyle = Drawing2D.DashStyle.Custom
        End If

        Try
            ' Example: Origine (100,400), zoom 2 and world point (10,20) give screen point (120,
            ' 360).
            If _TypeGeo = 1 Then g.DrawLine(penTrait, Origine.X + X1 * zoom, Origine.Y - Y1 * zoom, Origine.X + X * zoom, Origine.Y - Me.Y * zoom)
            ' The bounding square's top-left is (X - R, Y + R) in world units, because world y is
            ' flipped on screen. The sweep of 360 draws a full circle.
            If _TypeGeo = 2 Then g.DrawArc(penTrait, Origine.X + (X - RAYON) * zoom, Origine.Y - (Y + RAYON) * zoom, RAYON * 2 * zoom, RAYON * 2 * zoom, 0, 360)
            If _TypeGeo = 3 Then
                ' The stored angles go to DrawArc unchanged. Extrem1 and Extrem2 apply the same
                ' convention in world coordinates.
                g.DrawArc(penTrait, Origine.X + (X - RAYON) * zoom, Origine.Y - (Y + RAYON) * zoom, RAYON * 2 * zoom, RAYON * 2 * zoom, AngelDep, AngelEcart)

            End If

            If _TypeGeo = 5 Then

                ' Only alignment 0 changes the centred StringFormat set at the top.
                If alignTexte = 0 Then
                    SF.LineAlignment = Drawing.StringAlignment.Near
                    SF.Alignment = Drawing.StringAlignment.Near
                End If

                Dim lar As Single = (X1 - X) * zoom
                Dim haut As Single = (Y - Y1) * zoom
                Dim larF As Single = (X1 - X)
                Dim hautF As Single = (Y - Y1)

                If lar < 0 Then lar = lar * -1
                If haut < 0 Then haut = haut * -1
                If larF < 0 Then larF = larF * -1
                If hautF < 0 Then hautF = hautF * -1
                ' Stores the unzoomed absolute size so that W and H describe the box after a
                ' paint.
                _W = larF
                _H = hautF

                ' Rectangle takes integers, so the zoomed position and size are rounded
                ' implicitly.
                Dim rect As New Rectangle(Origine.X + X * zoom, Origine.Y - Me.Y * zoom, lar, haut)


                If _TypeGeo = 5 Then
                    ' The font is the entity-owned one from fontTexte, and the next read disposes
                    ' it. Text that was never set is Nothing, and textfordraw then throws, which
                    ' the Try below swallows.
                    g.DrawString(textfordraw(_TEXTE), Me.fontTexte(zoom), psBrush, rect, SF)
                End If

            End If

        Catch ex As Exception

        End Try
        ' The Catch swallows drawing errors, so these disposals run after a failed draw as well.
        penTrait.Dispose()
        psBrush.Dispose()
        sBrush.Dispose()
        SF.Dispose()

    End Sub


   
    Function textfordraw(ByVal t As String) As String

        ' Only the &frac12; entity is turned into its character. Other entities are drawn
        ' literally.
        t = t.Replace("&frac12;", "½")
        Return t

    End Function


    ''' <summary>
    ''' Draws a dotted 2-pixel frame around the box in Col, with a red handle at each stored corner.
    ''' </summary>
    Sub PaintCadre(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single, ByVal Col As Color)
        Dim SF As StringFormat = New StringFormat
        SF.Alignment = Drawing.StringAlignment.Center
        SF.LineAlignment = Drawing.StringAlignment.Center
        Dim penCadre As New Pen(Col)
        penCadre.DashStyle = Drawing2D.DashStyle.Dot
        penCadre.Width = 2


        Dim lar As Single = (X1 - X) * zoom
        Dim haut As Single = (Y - Y1) * zoom

        If lar < 0 Then lar = lar * -1
        If haut < 0 Then haut = haut * -1
        Dim rect As New Rectangle(Origine.X + X * zoom, Origine.Y - Me.Y * zoom, lar, haut)
        g.DrawRectangle(penCadre, rect)
        ' Handles go through Integer Points, so they snap to whole world units even when the
        ' corners are fractional.
        Me.PaintPoint(g, Origine, zoom, New Point(Me.X, Me.Y))
        Me.PaintPoint(g, Origine, zoom, New Point(Me.X1, Me.Y1))
        penCadre.Dispose()
        SF.Dispose()

    End Sub

    Sub PaintPoint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single, ByVal Pts As Point)
        Dim taille As Integer = 8
        ' An 8-pixel circle centred on the mapped point. The size stays fixed on screen at any
        ' zoom.
        Dim rect As New Rectangle(Origine.X + Pts.X * zoom - taille / 2, Origine.Y - Pts.Y * zoom - taille / 2, taille, taille)

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        g.FillEllipse(Brushes.Red, rect)
        g.DrawEllipse(Pens.Chartreuse, rect)
        ' The Graphics is left in HighSpeed mode whatever mode it had before the call.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

    End Sub

    ''' <summary>
    ''' Like PaintPoint, but 6 pixels, pink and without an outline, and it takes a PointF so that
    ''' fractional positions are kept until the rectangle rounds them.
    ''' </summary>
    Sub PaintMiniPoint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single, ByVal Pts As PointF)
        Dim taille As Integer = 6
        Dim rect As New Rectangle(Origine.X + Pts.X * zoom - taille / 2, Origine.Y - Pts.Y * zoom - taille / 2, taille, taille)

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        g.FillEllipse(Brushes.Pink, rect)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

    End Sub

End Class
