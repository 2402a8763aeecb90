''' <summary>
''' Holds one block of a drawing: a geometry type, a position, a size, a text, a script string and a
''' data string that names a file under the user folder's Files directory. Getters round position
''' and size to two decimals, while setters and Clone work on the raw fields. Hit tests compare a
''' point in the block's own coordinate space against a square centred on (X, Y). Paint and
''' PaintPoint map block coordinates to pixels as origin plus X times zoom and origin minus Y times
''' zoom, so Y grows upward on screen. Clone copies geometry and content, but the new block gets a
''' fresh ID and starts unselected.
''' </summary>
Public Class Cbloc
    Private _TypeGeo As Integer
    Private _X As Single
    Private _Y As Single
    Private _Width As Single
    Private _Height As Single
    Private _texte As String
    Private _script As String
    Private _data As String
    Private _isSelect As Boolean = False
    Private _ID As String
    Public Sub New(IdType As Integer)
        _TypeGeo = IdType 'Type du bloc=Type + Texte+ Image selon le logiciel
        ' The ID joins two random values from 0 to 1500 around the month, year, day, hour, minute
        ' and second of creation, so two blocks made in the same second differ only by their
        ' random parts.
        _ID = CInt(Rnd() * 1500) & "_" & Date.Now.Month & "_" & Date.Now.Year & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & Date.Now.Second & "_" & CInt(Rnd() * 1500)
    End Sub
    Public Property TypeGeo() As Integer
        Get
            Return _TypeGeo
        End Get
        Set(ByVal Value As Integer)
            _TypeGeo = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property
    Public Property X() As Single
        Get
            ' For example, a stored 12.3456 reads back as 12.35; callers never see more than two
            ' decimals.
            Return Math.Round(_X, 2)
        End Get
        Set(ByVal Value As Single)
            _X = Value
        End Set
    End Property
    Public Property Y() As Single
        Get
            Return Math.Round(_Y, 2)
        End Get
        Set(ByVal Value As Single)
            _Y = Value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return Math.Round(_Width, 2)
        End Get
        Set(ByVal Value As Single)
            _Width = Value
        End Set
    End Property
    Public Property Height() As Single
        Get
            Return Math.Round(_Height, 2)
        End Get
        Set(ByVal Value As Single)
            _Height = Value
        End Set
    End Property
    Public Property texte() As String
        Get
            Return _texte
        End Get
        Set(ByVal Value As String)
            _texte = Value
        End Set
    End Property
    Public Property script() As String
        Get
            Return _script
        End Get
        Set(ByVal Value As String)
            _script = Value
        End Set
    End Property
    Public Property data() As String
        Get
            Return _data
        End Get
        Set(ByVal Value As String)
            _data = Value
        End Set
    End Property
    Public Property isSelect() As Boolean
        Get
            Return _isSelect
        End Get
        Set(ByVal Value As Boolean)
            _isSelect = Value
        End Set
    End Property
    ''' <summary>
    ''' The 10000 sentinel is replaced by X whenever X is below it, so for X = 120 the result is 115
    ''' with the default margin; X at or above 10000 yields 9995.
    ''' </summary>
    Public Function MinX(Optional dec As Integer = 5) As Single
        Dim m As Single = 10000
        If X < m Then m = X
        Return m - dec
    End Function
    Public Function MaxX(Optional dec As Integer = 5) As Single
        Dim m As Single = -10000
        If X > m Then m = X
        Return m + dec
    End Function
    Public Function MinY(Optional dec As Integer = 5) As Single
        Dim m As Single = 10000
        If Y < m Then m = Y
        Return m - dec
    End Function
    Public Function MaxY(Optional dec As Integer = 5) As Single
        Dim m As Single = -10000
        If Y > m Then m = Y
        Return m + dec
    End Function
    ''' <summary>
    ''' Reads the private fields rather than the rounded properties, so the copy keeps full
    ''' precision.
    ''' </summary>
    Public Function Clone() As Cbloc
        Dim b As Cbloc = New Cbloc(_TypeGeo)
        b.X = _X
        b.Y = _Y
        b.Width = _Width
        b.Height = _Height

        b.data = _data
        b.texte = _texte
        b.script = _script
        b.TypeGeo = _TypeGeo
        Return b
    End Function
    Public Function MouseOnBloc(M As PointF) As Boolean
        ' The bounds are strict, so with X = 100 a mouse X of 106 is not a hit.
        If (M.X > (X - 6) And M.X < (X + 6)) Then
            If (M.Y < Y + 6 And M.Y > Y - 6) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function MouseOnBlocApproche(M As PointF) As Boolean
        Dim p As Integer = 20
        If (M.X > (X - p) And M.X < (X + p)) Then
            If (M.Y < Y + p And M.Y > Y - p) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Sub Paint(g As Graphics, Origine As PointF, zoom As Single)
        Dim SFormat As New StringFormat
        SFormat.Alignment = StringAlignment.Center
        SFormat.LineAlignment = StringAlignment.Center
        Dim fnt As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular)
        Dim p As New Pen(Color.Black)
        ' X is the horizontal centre, and Y lies a quarter of the height above the bottom edge.
        ' With origin (0, 500), X = Y = 100, a 40 by 20 size and zoom 1, the result is (80, 385,
        ' 40, 20).
        Dim rect As Rectangle = New System.Drawing.Rectangle(CInt(Origine.X + (X - (Width / 2)) * zoom), CInt(Origine.Y - (Y + (Height / 4 * 3)) * zoom), CInt(Width * zoom), CInt(Height * zoom))
        If TypeGeo = 10 Then
            ' For type 10, only the position follows the zoom. Width and height stay in pixels,
            ' and Y marks the bottom edge.
            rect = New System.Drawing.Rectangle(CInt(Origine.X + (X * zoom) - (Width / 2)), CInt(Origine.Y - Y * zoom - Height), CInt(Width), CInt(Height))
        End If
        Dim fic As String = WriteUserFolder.UserFolder & "\Files\" & _data
        If System.IO.File.Exists(fic) Then
            ' Disposing the image right after drawing releases the file lock that Image.FromFile
            ' holds.
            Using img As Image = Image.FromFile(fic.Replace("\", "/"))
                g.DrawImage(img, rect)
            End Using
        Else
            g.DrawRectangle(p, rect) '  draw the arbitrary rect 
        End If
        If TypeGeo = 10 Then ' Ecrire le texte
            ' The text box loses 12 pixels at the bottom, and the text is centred both ways in
            ' what is left.
            rect.Height = CInt(Height - 12)
            g.DrawString(_texte, fnt, Brushes.Black, rect, SFormat)
        End If
        SFormat.Dispose()
        fnt.Dispose()
        p.Dispose()
    End Sub
    Public Sub PaintPoint(g As Graphics, Origine As PointF, zoom As Single)
        ' Draws an 8-pixel dot centred on the screen position of (X, Y).
        Dim myRect As Rectangle = New System.Drawing.Rectangle(CInt(Origine.X + (X * zoom) - 4), CInt(Origine.Y - (Y * zoom + 4)), 8, 8)
        Dim rect As RectangleF = myRect
        g.FillEllipse(Brushes.Red, rect)
        g.DrawEllipse(Pens.Black, rect) '  draw the arbitrary rect 
    End Sub
    ''' <summary>
    ''' Marks an arbitrary point instead of the block, using the same screen mapping.
    ''' </summary>
    Public Sub PaintPoint(g As Graphics, Origine As PointF, zoom As Single, Pts As Point)
        Dim diam As Integer = 8
        Dim myRect As Rectangle = New System.Drawing.Rectangle(CInt(Origine.X + (Pts.X * zoom) - diam / 2), CInt(Origine.Y - (Pts.Y * zoom) - diam / 2), diam, diam)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.FillEllipse(Brushes.Red, myRect)
        g.DrawEllipse(Pens.Chartreuse, myRect)
        ' Afterwards the mode is set to HighSpeed, not back to its earlier value, so any later
        ' drawing on g is not anti-aliased.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
    End Sub

End Class
