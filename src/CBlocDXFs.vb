''' <summary>
''' Holds DXF blocks in insertion order: callers fill it with Add, read entries back by position
''' through Item or by ID through getByID, and delete by ID with Remove. The private ArrayList is
''' the only shared state, and removing an entry shifts every later entry down one position.
''' </summary>
Public Class CBlocDXFs
    Implements System.Collections.ICollection
    Private _Entitys As New ArrayList()
    Public LastIntTouche As String

#Region " Property's "
    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _Entitys.Count
        End Get
    End Property

    ''' <summary>
    ''' Any error while reading or casting the entry is caught and gives Nothing, so with three
    ''' items Item(3) or Item(-1) returns Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As Integer) As CBlocDXF
        Get
            Try
                Dim obj As CBlocDXF = CType(_Entitys(Key), CBlocDXF)
                Return obj
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
#End Region

    Public Sub Remove(ByVal ID As String)
        ' suppression d'une paRadee
        Dim i As Integer
        Dim Vobj As CEntity
        For i = 0 To _Entitys.Count - 1 Step 1
            Vobj = CType(_Entitys(i), CEntity)
            If (Vobj.ID = ID) Then
                ' Exit Sub right after RemoveAt removes only the first match and stops the loop
                ' before it indexes past the shortened list; with no match nothing changes.
                _Entitys.RemoveAt(i)
                Exit Sub
            End If
        Next i
    End Sub

    Public Function getByID(ByVal ID_obj As String) As CBlocDXF
        ' retourn l'object correspondant au ID
        ' --> sinon returne Nothing
        Dim i As Integer
        Dim obj As CBlocDXF = Nothing
        Dim objTemp As CBlocDXF
        For i = 0 To _Entitys.Count - 1 Step 1
            objTemp = CType(_Entitys(i), CBlocDXF)
            ' The loop never stops early, so with duplicate IDs the last match wins: for IDs "A",
            ' "B", "A" the third entry is returned.
            If (objTemp.ID = ID_obj) Then obj = objTemp
        Next i
        Return obj
    End Function

    Public Sub Add(ByRef Vobj As CBlocDXF)
        ' No check is made, so duplicates and Nothing are stored as given.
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

End Class
