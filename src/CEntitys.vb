' Holds an ordered list of CEntity items and provides lookup, removal, selection, hit testing,
' extents and painting over it. Nearly every method is a linear scan of the private ArrayList that
' branches on each entity's TypeGeo code and hands geometry tests and drawing to CEntity methods.
' Selection state lives on the entities through isSelect: the click and box methods set it,
' deSelect clears it, RemoveBySelect deletes the flagged entities, and PaintH reads it to choose
' colours. LastIntTouch is shared state that records the ID of the last entity hit by
' EntityClickDown or IsToucheProfilPrecis. The extent functions feed calculPosH, which positions
' TypeGeo 5 entities against the current MaxX and MaxY. List order matters, because lookups return
' the first or the last match and hit tests stop at the first hit.
Option Explicit On
Option Strict On

Imports System
Imports System.Collections
Imports System.Drawing

Public Class CEntitys
    Implements IEnumerable, ICollection

    ''' <summary>
    ''' Backing list for all entities; every method reads it by index and casts each element to
    ''' CEntity, so only CEntity objects may be stored in it.
    ''' </summary>
    Private _Entitys As ArrayList
    ''' <summary>
    ''' ID of the last entity hit by EntityClickDown or IsToucheProfilPrecis; it is only written on
    ''' a hit, so after a miss it still holds the previous ID.
    ''' </summary>
    Public LastIntTouch As String

    Public Sub New()
        _Entitys = New ArrayList
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _Entitys.Count
        End Get
    End Property
    ''' <summary>
    ''' Any exception during lookup is swallowed and Nothing is returned, including an index outside
    ''' 0..Count-1 or an element that is not a CEntity. Callers must therefore test the result for
    ''' Nothing rather than catch an exception.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As Integer) As CEntity
        Get
            Try
                Dim t As CEntity = CType(_Entitys.Item(Key), CEntity)
                Return t
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Only the first entity whose ID equals the argument is removed; later entries with the same
    ''' ID stay, and an unknown ID leaves the list unchanged.
    ''' </summary>
    Public Sub Remove(ByVal ID As String)
        ' Uses a For loop and exits, 
        ' as the list will be inconsistent by the time that the loop 
        ' has finished. If the code is being used in a multithreaded 
        ' scenario, then don't forget to lock during the 
        ' entire loop. 
        Dim i As Integer
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.ID = ID Then
                _Entitys.RemoveAt(i)
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' After removing the first selected entity, the method calls itself to rescan from index 0.
    ''' Every selected entity is removed this way, with one nested call per removal, and the
    ''' argument a is only passed along.
    ''' </summary>
    Public Sub RemoveBySelect(ByVal a As Integer)
        ' Uses a For loop and exits, 
        ' as the list will be inconsistent by the time that the loop 
        ' has finished. If the code is being used in a multithreaded 
        ' scenario, then don't forget to lock during the 
        ' entire loop. 
        Dim i As Integer
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.isSelect = True Then
                _Entitys.RemoveAt(i)
                RemoveBySelect(a)
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Uses the same remove-and-restart pattern as RemoveBySelect to delete every entity whose
    ''' TypeGeo is 6, leaving the rest in their original order.
    ''' </summary>
    Public Sub RemoveRemplissage()
        ' Uses a For loop and exits, 
        ' as the list will be inconsistent by the time that the loop 
        ' has finished. If the code is being used in a multithreaded 
        ' scenario, then don't forget to lock during the 
        ' entire loop. 
        Dim i As Integer
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 6 Then
                _Entitys.RemoveAt(i)
                RemoveRemplissage()
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' The loop does not stop at a match, so when several entities share an ID the last one in list
    ''' order is returned; the result is Nothing when none matches.
    ''' </summary>
    Public Function getByID(ByVal ID_obj As String) As CEntity
        Dim i As Integer
        Dim t_return As CEntity = Nothing
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.ID = ID_obj Then
                t_return = t
            End If
        Next i

        Return t_return
    End Function
    ''' <summary>
    ''' Builds a new collection of the entities whose IDGLOBAL matches, in list order; with no match
    ''' the result is an empty CEntitys, not Nothing.
    ''' </summary>
    Public Function getElementsByID(ByVal IDGLOBAL As String) As CEntitys
        Dim i As Integer
        Dim t_return As New CEntitys
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.IDGLOBAL = IDGLOBAL Then
                t_return.Add(t)
            End If
        Next i

        Return t_return
    End Function
    ''' <summary>
    ''' Matches on idstr and, like getByID, returns the last match, or Nothing.
    ''' </summary>
    Public Function getByIdDxfMarker(ByVal ID_str As String) As CEntity
        Dim i As Integer
        Dim t_return As CEntity = Nothing
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            If t.idstr = ID_str Then
                t_return = t
            End If
        Next i

        Return t_return
    End Function

    ''' <summary>
    ''' Clears isSelect on every entity; the click and box selection methods only ever set the flag,
    ''' so this is how a selection is reset.
    ''' </summary>
    Public Sub deSelect()
        Dim i As Integer
        For i = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(i), CEntity)
            t.isSelect = False
        Next i
    End Sub

    ''' <summary>
    ''' Appends with no duplicate check; AddCercle is the variant that compares TypeGeo, X, Y and
    ''' RAYON first.
    ''' </summary>
    Public Sub Add(ByRef Vobj As CEntity)
        _Entitys.Add(Vobj)
    End Sub
    ''' <summary>
    ''' Returns True when Vobj shares an X and a Y with TypeGeo 1 entities, within the 0.1 tolerance
    ''' of compare. Either endpoint of Vobj (X or X1) may match either endpoint of a stored entity.
    ''' The Y search is a separate pass, so the X and Y matches may come from different entities.
    ''' Example: with stored (0,0)-(5,5) and (9,2)-(9,8), Vobj (5.05,8)-(1,1) gives True, taking X
    ''' from the first entity and Y from the second.
    ''' </summary>
    Public Function findSameInEntitys(ByRef Vobj As CEntity) As Boolean
        Dim i As Integer
        Dim t As CEntity

        Dim sameX As Boolean = False
        Dim sameY As Boolean = False
        Dim testX As Integer = 0
        Dim testY As Integer = 0

        For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 1 Then
                sameX = (compare(t.X, Vobj.X) Or compare(t.X1, Vobj.X))
                If sameX Then
                    testX = 1
                    Exit For
                Else
                    sameX = (compare(t.X, Vobj.X1) Or compare(t.X1, Vobj.X1))
                    If sameX Then
                        testX = 1
                        Exit For
                    End If

                End If
            End If

        Next i
        ' The Y pass only runs after an X match, so without one testY stays 0 and the result is
        ' False.
        If testX = 1 Then
            For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 1 Then
                sameY = (compare(t.Y, Vobj.Y) Or compare(t.Y1, Vobj.Y))
                If sameY Then
                    testY = 1
                    Exit For
                Else
                    sameY = (compare(t.Y, Vobj.Y1) Or compare(t.Y1, Vobj.Y1))
                    If sameY Then
                        testY = 1
                        Exit For
                    End If
                End If
            End If
            Next i
        End If


        If testX = 1 And testY = 1 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Two values count as equal when they differ by strictly less than 0.1, in either direction:
    ''' compare(2.0, 2.05) is True and compare(2.0, 2.2) is False.
    ''' </summary>
    Public Function compare(ByVal v As Single, ByVal v2 As Single) As Boolean
        If v = v2 Then
            Return True
        ElseIf v > v2 Then
            If v - v2 < 0.1 Then
                Return True
            End If
        ElseIf v < v2 Then
            If v2 - v < 0.1 Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Divides by 11 and rounds to a whole number with Math.Round's default round-half-to-even. For
    ''' example, 25 becomes 2.27 and then 2, while 181.5 becomes 16.5 and then 16.
    ''' </summary>
    Public Function mathRound2(ByVal s As Single) As Single
        s = s / 11
        s = CSng(Math.Round(s))
        Return s
    End Function
    ''' <summary>
    ''' Entities with RAYON 0 are ignored. Otherwise the method looks for a stored entity with the
    ''' same TypeGeo, X, Y and RAYON, compared exactly without compare's tolerance. If none exists,
    ''' Vobj is appended. If one exists, Vobj is not added and the first stored entity whose ID
    ''' equals Vobj.ID is removed instead.
    ''' </summary>
    Public Sub AddCercle(ByRef Vobj As CEntity)
        If Vobj.RAYON = 0 Then
        Else
            Dim i As Integer
            Dim t As CEntity
            Dim same As Boolean
            same = False
            For i = 0 To _Entitys.Count - 1
                t = CType(_Entitys.Item(i), CEntity)
                If t.TypeGeo = Vobj.TypeGeo And t.X = Vobj.X And t.Y = Vobj.Y And t.RAYON = Vobj.RAYON Then
                    same = True
                End If

            Next i
            If same = False Then
                _Entitys.Add(Vobj)
            Else
                Remove(Vobj.ID)
            End If
        End If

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

    ''' <summary>
    ''' Draws in three passes so that the layering does not depend on list order: TypeGeo 10
    ''' entities first, then TypeGeo 6, then all others on top. Each entity is painted with
    ''' Color.White and 0 as its last two arguments.
    ''' </summary>
    Public Sub Paint(ByVal g As Graphics, ByVal Origine As PointF, ByVal zoom As Single)
        Dim i As Integer
        Dim t As CEntity

        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 10 Then
                t.Paint(g, Origine, zoom, Color.White, 0)
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 6 Then
                t.Paint(g, Origine, zoom, Color.White, 0)
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo <> 6 And t.TypeGeo <> 10 Then
                t.Paint(g, Origine, zoom, Color.White, 0)
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Draws every entity, whatever its TypeGeo, as a labelled box at XH, YH of size W by H, all
    ''' scaled by zoom. With zoom 2, an entity at XH 10 with W 30 spans pixels 20 to 80
    ''' horizontally.
    ''' </summary>
    Public Sub PaintH(ByVal g As Graphics, ByVal zoom As Single, Optional ByVal searchText As String = "")
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim j As Integer
        For j = 0 To _Entitys.Count - 1
            Dim t As CEntity = CType(_Entitys.Item(j), CEntity)

            Dim rect As New Rectangle(CInt(t.XH * zoom), CInt(t.YH * zoom), CInt(t.W * zoom), CInt(t.H * zoom))
            ' The text height is sizeTexte times 0.8 times zoom, in pixels, so sizeTexte 10 at
            ' zoom 1.5 gives 12 px; a sizeTexte or zoom of 0 makes the Font constructor throw.
            Dim Police As New Font(FontFamily.GenericSansSerif, CSng(t.sizeTexte * 0.8 * zoom), FontStyle.Regular, GraphicsUnit.Pixel)
            If t.isSelect = False Then
                g.FillRectangle(Brushes.White, rect)
            Else
                g.FillRectangle(Brushes.Red, rect)
            End If
            ' The searchText <> "" test is needed because IndexOf of an empty string returns 0,
            ' which would outline every box in red. TEXTE is lowercased before the search but
            ' searchText is not, so searchText must be passed in lowercase to match.
            If Not t.TEXTE.ToLower.IndexOf(searchText) = -1 And searchText <> "" Then
                Using penRouge As New Pen(Color.Red, 2)
                    g.DrawRectangle(penRouge, rect)
                End Using
            Else
                g.DrawRectangle(Pens.White, rect)
            End If

            If t.isSelect = True Then
                g.DrawString(t.TEXTE, Police, Brushes.White, rect, sf)
            Else
                g.DrawString(t.TEXTE, Police, Brushes.Black, rect, sf)
            End If
            ' A new font is built for each entity because its size depends on that entity's
            ' sizeTexte, and it is disposed at the end of the same iteration.
            Police.Dispose()
        Next j
        sf.Dispose()
    End Sub
    ''' <summary>
    ''' Calls calculPos on every TypeGeo 5 entity, passing the current MaxY(1) and MaxX(1) of the
    ''' whole collection in that order. Both extents are recomputed by a full scan for each such
    ''' entity.
    ''' </summary>
    Public Sub calculPosH(ByVal Origine As PointF, ByVal zoom As Single, ByVal largX As Single, ByVal largY As Single)
        Dim i As Integer
        Dim t As CEntity

        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 5 Then
                t.calculPos(Origine, zoom, largX, largY, MaxY(1), MaxX(1))
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns the smallest MinX(dec) over entities that are not TypeGeo 6 and have a distance
    ''' above 0. The search starts from 10000, so an empty collection, or one with no qualifying
    ''' entity, returns 10000 while MaxX returns -10000; a Min above the matching Max means nothing
    ''' was measured.
    ''' </summary>
    Public Function MinX(Optional ByVal dec As Integer = 1) As Single
        Dim i As Integer
        Dim t As CEntity
        Dim x As Single = 10000
        For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo <> 6 Then

                If t.distance > 0 Then

                    If t.MinX(dec) < x Then
                        x = t.MinX(dec)
                    End If
                End If
            End If
        Next i
        Return x
    End Function
    ''' <summary>
    ''' Applies the same filter and 10000 starting value as MinX, on the Y axis.
    ''' </summary>
    Public Function MinY(Optional ByVal dec As Integer = 1) As Single
        Dim i As Integer
        Dim t As CEntity
        Dim y As Single = 10000
        For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo <> 6 Then
                If t.distance > 0 Then
                    If t.MinY(dec) < y Then
                        y = t.MinY(dec)
                    End If
                End If
            End If
        Next i
        Return y
    End Function
    ''' <summary>
    ''' Returns the largest MaxX(dec) under the same filter as MinX, starting from -10000, which is
    ''' returned when no entity qualifies.
    ''' </summary>
    Public Function MaxX(Optional ByVal dec As Integer = 1) As Single
        Dim i As Integer
        Dim t As CEntity
        Dim x As Single = -10000
        For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo <> 6 Then
                If t.distance > 0 Then
                    If t.MaxX(dec) > x Then
                        x = t.MaxX(dec)
                    End If
                End If
            End If
        Next i
        Return x
    End Function
    ''' <summary>
    ''' Same as MaxX for the Y axis; calculPosH calls it with dec 1.
    ''' </summary>
    Public Function MaxY(Optional ByVal dec As Integer = 1) As Single
        Dim i As Integer
        Dim t As CEntity
        Dim y As Single = -10000
        For i = 0 To _Entitys.Count - 1
            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo <> 6 Then
                If t.distance > 0 Then
                    If t.MaxY(dec) > y Then
                        y = t.MaxY(dec)
                    End If
                End If
            End If
        Next i
        Return y
    End Function

    ''' <summary>
    ''' Probes points of a circle of radius rayon around M through the two-argument IsToucheProfil.
    ''' It tests the edge point in the direction of each non-zero sensX or sensY sign, then always
    ''' the centre M. When fullColide is set, it also tests the diagonal point at +rayon on Y on the
    ''' sensX side. Example: M (10,10), rayon 5, sensX 1, sensY -1 probes (10,5), (15,10), (10,10)
    ''' and, with fullColide, (15,15). Every probe still runs after a hit; ok only records that one
    ''' matched.
    ''' </summary>
    Public Function IsCercleToucheProfil(ByVal M As PointF, ByVal rayon As Single, ByVal sensX As Single, ByVal sensY As Single, Optional ByVal fullColide As Boolean = False, Optional ByVal zoom As Single = 1) As Boolean
        Dim M1 As PointF

        Dim ok As Boolean = False
        If sensY < 0 Then
            M1 = New PointF(M.X, M.Y - rayon)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If
        If sensX < 0 Then
            M1 = New PointF(M.X - rayon, M.Y)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If
        If sensY > 0 Then
            M1 = New PointF(M.X, M.Y + rayon)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If
        If sensX > 0 Then
            M1 = New PointF(M.X + rayon, M.Y)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If


        M1 = New PointF(M.X, M.Y)
        If Me.IsToucheProfil(M1, zoom) And ok = False Then
            ok = True
        End If
        If sensX > 0 And fullColide = True Then
            M1 = New PointF(M.X + rayon, M.Y + rayon)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If
        If sensX < 0 And fullColide = True Then
            M1 = New PointF(M.X - rayon, M.Y + rayon)
            If Me.IsToucheProfil(M1, zoom) And ok = False Then
                ok = True
            End If
        End If

        Return ok
    End Function


    ''' <summary>
    ''' Returns True on the first TypeGeo 1 entity that MouseOnLine hits at this zoom, or the first
    ''' TypeGeo 3 entity that MouseOnArc hits with 1 as its second argument. The hit entity's ID is
    ''' stored in LastIntTouch, and other types are ignored. On a miss it returns False and leaves
    ''' LastIntTouch unchanged.
    ''' </summary>
    Public Function IsToucheProfilPrecis(ByVal M As PointF, ByVal zoom As Single) As Boolean
        Dim i As Integer
        Dim t As CEntity
        Dim ok As Boolean = False
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)

            If t.TypeGeo = 1 Then
                If t.MouseOnLine(M, zoom) = True Then

                    LastIntTouch = t.ID
                    Return True
                End If
            End If
            If t.TypeGeo = 3 Then
                If t.MouseOnArc(M, 1) = True Then

                    LastIntTouch = t.ID
                    Return True
                End If
            End If
        Next i
        Return ok


    End Function
    ''' <summary>
    ''' Same scan as IsToucheProfilPrecis, but it passes the caller's snap to MouseOnArc and does
    ''' not record LastIntTouch.
    ''' </summary>
    Public Function IsToucheProfil(ByVal M As PointF, ByVal snap As Integer, ByVal zoom As Single) As Boolean
        Dim i As Integer
        Dim t As CEntity
        Dim ok As Boolean = False
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)

            If t.TypeGeo = 1 Then
                If t.MouseOnLine(M, zoom) = True Then
                    Return True
                End If
            End If
            If t.TypeGeo = 3 Then
                If t.MouseOnArc(M, snap) = True Then
                    Return True
                End If
            End If
        Next i
        Return ok


    End Function
    ''' <summary>
    ''' The variant IsCercleToucheProfil calls: arcs are tested with 6 as MouseOnArc's second
    ''' argument, and nothing is written to LastIntTouch.
    ''' </summary>
    Public Function IsToucheProfil(ByVal M As PointF, ByVal zoom As Single) As Boolean
        Dim i As Integer
        Dim t As CEntity
        Dim ok As Boolean = False
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)

            If t.TypeGeo = 1 Then
                If t.MouseOnLine(M, zoom) = True Then
                    Return True
                End If
            End If
            If t.TypeGeo = 3 Then
                If t.MouseOnArc(M, 6) = True Then
                    Return True
                End If
            End If
        Next i
        Return ok


    End Function

    ''' <summary>
    ''' Selects at most one entity per call, by priority passes: unselected TypeGeo 5 annotations,
    ''' then TypeGeo 20 entities whether selected or not, then unselected TypeGeo 10 images, then
    ''' unselected TypeGeo 1 lines tested with -1 in place of zoom. The last pass covers unselected
    ''' lines at the given zoom, TypeGeo 2 and 3 with 6, and TypeGeo 6. The first hit has isSelect
    ''' set and its ID stored in LastIntTouch, and True is returned, so an early pass shadows later
    ''' ones. Existing selections are kept.
    ''' </summary>
    Public Function EntityClickDown(ByVal M As PointF, ByVal zoom As Single) As Boolean
        Dim i As Integer
        Dim t As CEntity
        Dim ok As Boolean = False
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If Not t.isSelect Then

                If t.TypeGeo = 5 Then
                    If t.MouseOnAnnotation(M) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)

            ' A TypeGeo 20 entity is hit on the outline of the rectangle with corners (X,Y) and
            ' (X1,Y1), tested side by side: the X and X1 sides first, then the Y and Y1 sides.
            If t.TypeGeo = 20 Then
                If t.MouseOnLine(t.X, t.Y, t.X, t.Y1, M, zoom) = True Then

                    t.isSelect = True
                    LastIntTouch = t.ID
                    Return True
                End If
                If t.MouseOnLine(t.X1, t.Y, t.X1, t.Y1, M, zoom) = True Then

                    t.isSelect = True
                    LastIntTouch = t.ID
                    Return True
                End If
                If t.MouseOnLine(t.X1, t.Y, t.X, t.Y, M, zoom) = True Then

                    t.isSelect = True
                    LastIntTouch = t.ID
                    Return True
                End If
                If t.MouseOnLine(t.X1, t.Y1, t.X, t.Y1, M, zoom) = True Then

                    t.isSelect = True
                    LastIntTouch = t.ID
                    Return True
                End If
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If Not t.isSelect Then
                If t.TypeGeo = 10 Then
                    If t.MouseOnImage(M) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If Not t.isSelect Then
                If t.TypeGeo = 1 Then
                    If t.MouseOnLine(M, -1) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
            End If
        Next i
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If Not t.isSelect Then
                If t.TypeGeo = 1 Then
                    If t.MouseOnLine(M, zoom) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
                If t.TypeGeo = 2 Then
                    If t.MouseOnCercle(M, 6) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
                If t.TypeGeo = 3 Then
                    If t.MouseOnArc(M, 6) = True Then

                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If

                ' A TypeGeo 6 entity is tested on the three segments joining (X,Y), (X1,Y1) and
                ' (X2,Y2), with 6 in place of zoom.
                If t.TypeGeo = 6 Then
                    If t.MouseOnLine(t.X, t.Y, t.X1, t.Y1, M, 6) = True Then
                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                    If t.MouseOnLine(t.X1, t.Y1, t.X2, t.Y2, M, 6) = True Then
                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                    If t.MouseOnLine(t.X, t.Y, t.X2, t.Y2, M, 6) = True Then
                        t.isSelect = True
                        LastIntTouch = t.ID
                        Return True
                    End If
                End If
            End If
        Next i


        Return ok
    End Function
    ''' <summary>
    ''' Selects the unselected entities inside the box between S1 and S2, without deselecting
    ''' anything. The tests are strict and assume S1.X &lt; S2.X and S1.Y &gt; S2.Y, so corners
    ''' given in another order select nothing. TypeGeo 1 needs both endpoints inside, TypeGeo 3 only
    ''' (X,Y), and TypeGeo 6 only (X,Y) and (X1,Y1). Example: S1 (0,10) and S2 (10,0) take a line
    ''' from (2,3) to (8,7), but not one starting at (0,5), which lies on the border.
    ''' </summary>
    Public Sub EntityClickDownBySelection(ByVal S1 As PointF, ByVal S2 As PointF)
        Dim i As Integer
        Dim t As CEntity
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If Not t.isSelect Then
                If t.TypeGeo = 1 Then
                    If S1.X < t.X And S2.X > t.X Then
                        If S1.Y > t.Y And S2.Y < t.Y Then
                            If S1.X < t.X1 And S2.X > t.X1 Then
                                If S1.Y > t.Y1 And S2.Y < t.Y1 Then
                                    t.isSelect = True
                                End If
                            End If
                        End If
                    End If
                End If
                If t.TypeGeo = 3 Then
                    If S1.X < t.X And S2.X > t.X Then
                        If S1.Y > t.Y And S2.Y < t.Y Then
                            t.isSelect = True
                        End If
                    End If
                End If
                If t.TypeGeo = 6 Then
                    If S1.X < t.X And S2.X > t.X Then
                        If S1.Y > t.Y And S2.Y < t.Y Then

                            If S1.X < t.X1 And S2.X > t.X1 Then
                                If S1.Y > t.Y1 And S2.Y < t.Y1 Then
                                    t.isSelect = True
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Returns the ID of the first TypeGeo 5 entity for which MouseOnAnnotation reports a hit, or
    ''' an empty string; selection state is not touched.
    ''' </summary>
    Public Function annotationsClickDown(ByVal M As PointF, ByVal zoom As Single) As String
        Dim i As Integer
        Dim t As CEntity
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 5 Then
                If t.MouseOnAnnotation(M) = True Then
                    Return t.ID
                End If
            End If
        Next i
        Return ""
    End Function
    ''' <summary>
    ''' The hit test is done here rather than through CEntity: M must lie strictly inside the XH,
    ''' YH, W, H box scaled by zoom. With XH 10, W 20 and zoom 2, X must lie between 20 and 60,
    ''' exclusive. Returns the first matching ID or an empty string.
    ''' </summary>
    Public Function OnAnnotations(ByVal M As PointF, ByVal zoom As Single) As String
        Dim i As Integer
        Dim t As CEntity
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 5 Then
                If M.X > t.XH * zoom And M.X < (t.XH + t.W) * zoom Then
                    If M.Y > t.YH * zoom And M.Y < (t.YH + t.H) * zoom Then
                        Return t.ID
                    End If
                End If
            End If
        Next i
        Return ""
    End Function
    ''' <summary>
    ''' Uses the same four-sided outline test as the TypeGeo 20 pass of EntityClickDown, but only
    ''' reports the ID, or an empty string on a miss, without selecting.
    ''' </summary>
    Public Function OnBibliotheque(ByVal M As PointF, ByVal zoom As Single) As String
        Dim i As Integer
        Dim t As CEntity
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 20 Then
                If t.MouseOnLine(t.X, t.Y, t.X, t.Y1, M, zoom) = True Then
                    Return t.ID
                End If
                If t.MouseOnLine(t.X1, t.Y, t.X1, t.Y1, M, zoom) = True Then
                    Return t.ID
                End If
                If t.MouseOnLine(t.X1, t.Y, t.X, t.Y, M, zoom) = True Then
                    Return t.ID
                End If
                If t.MouseOnLine(t.X1, t.Y1, t.X, t.Y1, M, zoom) = True Then
                    Return t.ID
                End If
            End If
        Next i
        Return ""
    End Function
    ''' <summary>
    ''' True when any TypeGeo 10 entity's FileImage equals what WriteUserFolder.nomFichier returns
    ''' for fileActive; the match is exact and the scan covers the whole list.
    ''' </summary>
    Public Function isFileActive(ByVal fileActive As String) As Boolean
        Dim i As Integer
        Dim t As CEntity
        Dim ok As Boolean = False
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)

            If t.TypeGeo = 10 And t.FileImage = WriteUserFolder.nomFichier(fileActive) Then
                ok = True
            End If

        Next i
        Return ok

    End Function
    ''' <summary>
    ''' Returns the ID of the first TypeGeo 10 entity that MouseOnImage reports under M, or an empty
    ''' string on a miss.
    ''' </summary>
    Public Function OnImage(ByVal M As PointF, ByVal zoom As Single) As String

        Dim i As Integer
        Dim t As CEntity
        For i = 0 To _Entitys.Count - 1

            t = CType(_Entitys.Item(i), CEntity)
            If t.TypeGeo = 10 Then
                If t.MouseOnImage(M) = True Then
                    Return t.ID
                End If
            End If
        Next i
        Return ""
    End Function
End Class
