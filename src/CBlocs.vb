''' <summary>
''' Holds an ordered list of Cbloc objects that an editor draws, selects and removes, and paints
''' them in layers. Paint draws backgrounds (TypeGeo 2) first, then TypeGeo 1 blocs, then TypeGeo 10
''' blocs on top, ordering the non-background blocs by Y through the zero-padded keys built by
''' FormatY. EntityClickDown marks the first clickable bloc under the mouse as selected and stores
''' its ID in LastIntTouch, while RemoveBySelect and deSelect act on that selection flag. The Min
''' and Max functions give the bounding box of all blocs, with fixed defaults when the collection is
''' empty.
''' </summary>
Public Class CBlocs
    Implements IEnumerable
    Implements ICollection

    ''' <summary>
    ''' Cbloc instances kept in insertion order; that order decides hit-test priority and the order
    ''' in which backgrounds are drawn.
    ''' </summary>
    Private _Entitys As New ArrayList
    ''' <summary>
    ''' Set by EntityClickDown to the ID of the bloc just clicked.
    ''' </summary>
    Public LastIntTouch As String


    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _Entitys.Count
        End Get
    End Property

    Public Default ReadOnly Property item(ByVal Key As Integer) As Cbloc
        Get
            ' An index outside the list returns Nothing instead of throwing, so callers must test
            ' the result.
            Try
                Return _Entitys.Item(Key)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Removes only the first bloc whose ID matches; an unknown ID changes nothing.
    ''' </summary>
    Public Sub Remove(ByVal ID As String)
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.ID = ID Then
                _Entitys.RemoveAt(i)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub RemoveBySelect(ByVal a As Integer)
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.isSelect = True Then
                _Entitys.RemoveAt(i)
                ' After a removal the scan restarts through recursion, because RemoveAt shifts
                ' later items down while the loop bound was fixed at entry; it ends when no
                ' selected bloc remains, with one nested call per removed bloc.
                RemoveBySelect(a)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub RemoveAllFond()
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.TypeGeo = 2 Then
                _Entitys.RemoveAt(i)
                ' Same restart scheme, removing every background bloc (TypeGeo 2).
                RemoveAllFond()
                Exit Sub
            End If
        Next
    End Sub

    Public Function getByID(ByVal ID_obj As String) As Cbloc
        Dim i As Integer
        Dim bloc As Cbloc
        Dim retour As Cbloc = Nothing
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            ' No early exit, so with duplicate IDs the last matching bloc is returned; Nothing
            ' when none match.
            If bloc.ID = ID_obj Then
                retour = bloc
            End If
        Next
        Return retour
    End Function


    Public Sub deSelect()
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            bloc.isSelect = False
        Next
    End Sub


    Public Sub Add(ByRef Vobj As Cbloc)
        _Entitys.Add(Vobj)
    End Sub

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo

    End Sub

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Nothing
    End Function

    Public Sub Paint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single)
        Dim i As Integer
        Dim blocsPositifs As New CBlocs
        Dim l As New ArrayList
        Dim blocsNegatifs As CBlocs
        'dessiner les fonds en premier
        For i = 0 To _Entitys.Count - 1
            Dim bloc As Cbloc = _Entitys.Item(i)
            If bloc.TypeGeo = 2 Then
                ' Backgrounds are drawn in list order, beneath everything else.
                bloc.Paint(g, Origine, zoom)
            End If
        Next
        'trier par Y et dessiner images
        ' depuis la fin
        For i = 0 To _Entitys.Count - 1
            Dim bloc As Cbloc = _Entitys.Item(i)
            If bloc.Y >= 0 Then
                ' The key is FormatY of Y, a semicolon, then the ID, so a plain string sort orders
                ' by Y: Y 120 and Y 30 give "000000120;a" and "000000030;b", and the reversed list
                ' puts the first before the second.
                l.Add(FormatY(bloc.Y) & ";" & bloc.ID)
            End If
        Next
        l.Sort()
        l.Reverse()
        ' Each sorted key is matched back to its bloc by rebuilding the same key for every item.
        For Each tri As Object In l
            For i = 0 To _Entitys.Count - 1
                Dim bloc As Cbloc = _Entitys.Item(i)
                If tri = (FormatY(bloc.Y) & ";" & bloc.ID) Then
                    blocsPositifs.Add(bloc)
                End If
            Next
        Next

        ' TypeGeo 1 blocs with Y >= 0 are drawn from highest Y to lowest, so those with lower Y
        ' land on top.
        For i = 0 To blocsPositifs.Count - 1
            Dim bloc As Cbloc = blocsPositifs.item(i)
            If bloc.TypeGeo = 1 Then
                bloc.Paint(g, Origine, zoom)
            End If
        Next

        'trier par Y et dessiner images negatifs/ texte avec front noir
        ' depuis le debut

        blocsNegatifs = New CBlocs
        l = New ArrayList
        For i = 0 To _Entitys.Count - 1
            Dim bloc As Cbloc = _Entitys.Item(i)
            If bloc.Y < 0 Then
                l.Add(FormatY(bloc.Y) & ";" & bloc.ID)
            End If
        Next
        ' Keys for negative Y are kept in sorted order, not reversed.
        l.Sort()
        For Each tri As Object In l
            For i = 0 To _Entitys.Count - 1
                Dim bloc As Cbloc = _Entitys.Item(i)
                If tri = (FormatY(bloc.Y) & ";" & bloc.ID) Then
                    blocsNegatifs.Add(bloc)
                End If
            Next
        Next
        ' Images with negative Y are painted after all the non-negative ones, so they cover them.
        For i = 0 To blocsNegatifs.Count - 1
            Dim bloc As Cbloc = blocsNegatifs.item(i)
            If bloc.TypeGeo = 1 Then
                bloc.Paint(g, Origine, zoom)
            End If
        Next

        ' TypeGeo 10 blocs come last, the negative-Y group before the non-negative one; a TypeGeo
        ' other than 1, 2 or 10 is never painted.
        For i = 0 To blocsNegatifs.Count - 1
            Dim bloc As Cbloc = blocsNegatifs.item(i)
            If bloc.TypeGeo = 10 Then
                bloc.Paint(g, Origine, zoom)
            End If
        Next

        For i = 0 To blocsPositifs.Count - 1
            Dim bloc As Cbloc = blocsPositifs.item(i)
            If bloc.TypeGeo = 10 Then
                bloc.Paint(g, Origine, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pads the rounded Y on the left with zeros to nine characters, so 123.4 becomes "000000123";
    ''' CInt rounds half to even, so 2.5 becomes "000000002". A number of ten or more characters
    ''' matches no case and is returned unpadded.
    ''' </summary>
    Public Function FormatY(ByVal Y As Single) As String
        Dim str As String
        str = CInt(Y)
        Select Case CInt(Y).ToString.Length - 1
            Case 0
                str = "00000000" + str
            Case 1
                str = "0000000" + str
            Case 2
                str = "000000" + str
            Case 3
                str = "00000" + str
            Case 4
                str = "0000" + str
            Case 5
                str = "000" + str
            Case 6
                str = "00" + str
            Case 7
                str = "0" + str
            Case 8
                str = "" + str
        End Select
        Return str
    End Function

    ''' <summary>
    ''' Smallest MinX over all blocs, with dec passed through; it starts at 10000, so an empty
    ''' collection returns 10000 and no result above 10000 is possible.
    ''' </summary>
    Public Function MinX(Optional ByVal dec As Integer = 5) As Single
        Dim i As Integer
        Dim bloc As Cbloc
        Dim retour As Single = 10000
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.MinX(dec) < retour Then
                retour = bloc.MinX(dec)
            End If
        Next
        Return retour
    End Function

    Public Function MinY(Optional ByVal dec As Integer = 5) As Single
        Dim i As Integer
        Dim bloc As Cbloc
        Dim retour As Single = 10000
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.MinY(dec) < retour Then
                retour = bloc.MinY(dec)
            End If
        Next
        Return retour
    End Function

    ''' <summary>
    ''' Mirror of MinX: starts at -10000, which is also the result for an empty collection.
    ''' </summary>
    Public Function MaxX(Optional ByVal dec As Integer = 5) As Single
        Dim i As Integer
        Dim bloc As Cbloc
        Dim retour As Single = -10000
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.MaxX(dec) > retour Then
                retour = bloc.MaxX(dec)
            End If
        Next
        Return retour
    End Function

    Public Function MaxY(Optional ByVal dec As Integer = 5) As Single
        Dim i As Integer
        Dim bloc As Cbloc
        Dim retour As Single = -10000
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.MaxY(dec) > retour Then
                retour = bloc.MaxY(dec)
            End If
        Next
        Return retour
    End Function

    ''' <summary>
    ''' Hit-tests only TypeGeo 1 and 10 blocs in list order; the first one under M is flagged
    ''' selected, and other selected blocs stay selected unless deSelect was called first.
    ''' </summary>
    Public Function EntityClickDown(ByVal M As PointF, ByVal zoom As Single) As Boolean
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.TypeGeo = 1 Or bloc.TypeGeo = 10 Then
                If bloc.MouseOnBloc(M) Then
                    bloc.isSelect = True
                    LastIntTouch = bloc.ID
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Hover test for the same bloc types using MouseOnBlocApproche; returns the first matching ID
    ''' or an empty string, and changes no selection.
    ''' </summary>
    Public Function EntityOnMove(ByVal M As PointF, ByVal zoom As Single) As String
        Dim i As Integer
        Dim bloc As Cbloc
        For i = 0 To _Entitys.Count - 1
            bloc = _Entitys.Item(i)
            If bloc.TypeGeo = 1 Or bloc.TypeGeo = 10 Then
                If bloc.MouseOnBlocApproche(M) Then
                    Return bloc.ID
                End If
            End If
        Next
        Return ""
    End Function
End Class
