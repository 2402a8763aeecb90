''' <summary>
''' Holds one image with a position and size and draws it scaled by a zoom factor relative to an
''' origin.
''' </summary>
Public Class CRender

    Private _TypeGeo As Integer
    Private _X As Single
    Private _Y As Single
    Private _Width As Single
    Private _Height As Single
    Private _data As String
    Private _datafile As Image
    Private _ID As String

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

    ''' <summary>
    ''' Getters round to two decimals while the fields keep full precision.
    ''' </summary>
    Public Property X() As Single
        Get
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

    Public Property data() As String
        Get
            Return _data
        End Get
        Set(ByVal Value As String)
            _data = Value
        End Set
    End Property

    Public Property dataFile() As Image
        Get
            Return _datafile
        End Get
        Set(ByVal Value As Image)
            _datafile = Value
        End Set
    End Property

    ''' <summary>
    ''' X runs right and Y upward from Origine: Origine (100, 500), X 10, Y 20 and zoom 2 give a
    ''' top-left corner at (120, 460) with Width and Height doubled; Rectangle takes integers, so
    ''' the Single values are rounded.
    ''' </summary>
    Public Sub Paint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single)
        ' Any drawing error is skipped silently, so a failing image simply does not appear.
        On Error Resume Next
        Dim My_Rectangle As New Rectangle(Origine.X + X * zoom, Origine.Y - Y * zoom, Width * zoom, Height * zoom)
        If _datafile IsNot Nothing Then
            g.DrawImage(_datafile, My_Rectangle)
        End If

    End Sub
End Class
