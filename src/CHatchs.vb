' Keeps CHatch records in insertion order in a private ArrayList, with indexed access, appending,
' removal by id and lookup by id. Removal and lookup are linear scans comparing each record's id
' property.
Imports System
Imports System.Collections
Public Class CHatchs
    Implements IEnumerable, ICollection

    Private _Geometrys As New ArrayList

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _Geometrys.Count
        End Get
    End Property
    ''' <summary>
    ''' Any exception, such as an index outside 0..Count-1, is swallowed and Nothing is returned.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As Integer) As CHatch
        Get
            Try
                Dim t As CHatch = CType(_Geometrys.Item(Key), CHatch)
                Return t
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Only the first record whose id matches is removed; an unknown id leaves the list unchanged.
    ''' </summary>
    Public Sub Remove(ByVal ID As String)
        ' Uses a For loop and exits, 
        ' as the list will be inconsistent by the time that the loop 
        ' has finished. If the code is being used in a multithreaded 
        ' scenario, then don't forget to lock during the 
        ' entire loop. 
        Dim i As Integer
        For i = 0 To _Geometrys.Count - 1
            Dim t As CHatch = CType(_Geometrys.Item(i), CHatch)
            If t.id = ID Then
                _Geometrys.RemoveAt(i)
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' The scan does not stop at a match, so the last record with that id is returned, or Nothing
    ''' when there is none.
    ''' </summary>
    Public Function GetByID(ByVal ID_obj As String) As CHatch
        Dim i As Integer
        Dim t_return As CHatch = Nothing
        For i = 0 To _Geometrys.Count - 1
            Dim t As CHatch = CType(_Geometrys.Item(i), CHatch)
            If t.id = ID_obj Then
                t_return = t
            End If
        Next i

        Return t_return
    End Function

    ''' <summary>
    ''' Appends without checking for an existing id, so duplicates can coexist.
    ''' </summary>
    Public Sub Add(ByRef Vobj As CHatch)
        _Geometrys.Add(Vobj)
    End Sub

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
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
