''' <summary>
''' Draws a red cross of axes and a small dot at an origin, and tests whether one point lies near
''' another.
''' </summary>
Module DessineSystem
    Sub paintorigine(ByVal g As Graphics, ByVal Origine As PointF)
        Dim a As Integer = 700
        g.DrawLine(Pens.Red, Origine.X, Origine.Y - a, Origine.X, Origine.Y + a)
        g.DrawLine(Pens.Red, Origine.X - a, Origine.Y, Origine.X + a, Origine.Y)
        g.FillEllipse(Brushes.Chocolate, New RectangleF(Origine.X - 2, Origine.Y - 2, 4, 4))
    End Sub

    Function onPoint(ByVal p As PointF, ByVal p1 As PointF) As Boolean
        Dim a As Integer = 17
        ' The hit zone is a square, not a circle: each axis offset must be strictly under 17.
        If p.X > p1.X - a And p.X < p1.X + a Then
            If p.Y > p1.Y - a And p.Y < p1.Y + a Then
                Return True
            End If
        End If
        Return False

    End Function
End Module
