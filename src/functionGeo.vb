''' <summary>
''' Plane geometry helpers that work in radians, with the two module fields converting between
''' degrees and radians. angleVecteur gives the polar angle of a vector, and angleDirection applies
''' it to a pair of points. angleCompris and codeAngle then compare such angles. trouveAB yields the
''' slope or intercept of the line through two points, which droitesParralele uses for its parallel
''' test. trouveCoorXYInter intersects two slope and intercept pairs. The two LWBulgeCalc overloads
''' turn a DXF polyline bulge segment into a centre, radius and angles in degrees stored in a
''' CBlocDXF, and several functions write changed values back through ByRef parameters.
''' </summary>
Module functionGeo

    ''' <summary>
    ''' Multiply degrees by radians to get radians, and radians by degrées to get degrees; both are
    ''' Single, so conversions carry single precision.
    ''' </summary>
    Public radians As Single = Math.PI / 180
    Public degrées As Single = 180 / Math.PI

    ''' <summary>
    ''' Euclidean distance, so (0,0) to (3,4) gives 5; the ByRef arguments are only read.
    ''' </summary>
    Function distancepyta(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Single 'distance entre deux point dans un plan
        Dim dif1, dif2, da As Single

        dif1 = (x1 - x2) * (x1 - x2)
        dif2 = (y1 - y2) * (y1 - y2)
        da = (dif1 + dif2)

        Return CType(Math.Sqrt(da), Single)
    End Function

    ''' <summary>
    ''' Gives the polar angle from +X toward +Y in [0, 2π), boxed as Object. Each quadrant corrects
    ''' Atan, whose result lies in (−π/2, π/2): (−1,1) gives −45° + 180° = 135°, (1,−1) gives −45° +
    ''' 360° = 315°, and (−1,−1) gives 45° + 180° = 225°. The zero vector falls through to 0, the
    ''' same as a vector along +X.
    ''' </summary>
    Function angleVecteur(ByRef longX As Single, ByRef longY As Single) As Object
        If (longX < 0 And longY > 0) Then

            Return 90 * radians + System.Math.Atan(longY / longX) + 90 * radians

        ElseIf (longX > 0 And longY > 0) Then

            Return System.Math.Atan(longY / longX)

        ElseIf (longX > 0 And longY < 0) Then

            Return System.Math.Atan(longY / longX) + 360 * radians

        ElseIf (longX < 0 And longY < 0) Then

            Return System.Math.Atan(longY / longX) + 180 * radians

        ElseIf (longX = 0 And longY > 0) Then

            Return 90 * radians

        ElseIf (longX = 0 And longY < 0) Then

            Return 270 * radians

        ElseIf (longX > 0 And longY = 0) Then

            Return 0

        ElseIf (longX < 0 And longY = 0) Then

            Return 180 * radians

        End If
        Return 0
    End Function

    ''' <summary>
    ''' Finds the line y = a·x + b through both points. AB = 2 returns the intercept b = (y1·x2 −
    ''' y2·x1)/(x2 − x1), and any other AB returns the slope a = (y1 − b)/x1. For (1,3) and (2,5), b
    ''' = (6 − 5)/1 = 1 and a = (3 − 1)/1 = 2.
    ''' </summary>
    Function trouveAB(ByRef DX1 As Single, ByRef DY1 As Single, ByRef DX2 As Single, ByRef DY2 As Single, ByRef AB As Byte) As Object
        Dim A As Double

        ' A zero coordinate becomes 0.001 so the slope division by x1 is never by zero; being
        ' ByRef, the caller's variable changes too.
        If DX1 = 0 Then DX1 = 0.001
        If DY1 = 0 Then DY1 = 0.001
        If DX2 = 0 Then DX2 = 0.001
        If DY2 = 0 Then DY2 = 0.001

        If AB = 2 Then

            Return (DY1 * DX2 + (DY2 * DX1 * -1)) / (DX2 - DX1)

        Else

            A = ((DY1 * DX2 + (DY2 * DX1 * -1)) / (DX2 - DX1))
            Return (DY1 - A) / DX1

        End If

    End Function

    ''' <summary>
    ''' Intersects y = a1·x + b1 with y = a2·x + b2: x = −(b1 − b2)/(a1 − a2), and any XY other than
    ''' 2 returns y = a2·x + b2. For a1 = 2, b1 = 1, a2 = −1 and b2 = 4, x = 3/3 = 1 and y = 3.
    ''' </summary>
    Function trouveCoorXYInter(ByRef a1 As Single, ByRef b1 As Single, ByRef a2 As Single, ByRef b2 As Single, ByRef XY As Byte) As Object
        On Error Resume Next
        Dim A As Single


        If XY = 2 Then

            trouveCoorXYInter = ((b1 + (b2 * -1)) / (a1 + (a2 * -1))) * -1

        Else
            A = ((b1 + (b2 * -1)) / (a1 + (a2 * -1))) * -1

            trouveCoorXYInter = (a2 * A) + b2

        End If

    End Function

    ''' <summary>
    ''' Gives the direction of point 1 as seen from point 2, as angleVecteur of (x1 − x2, y1 − y2).
    ''' With g = 1, points equal to two decimals return the sentinel −9 that angleCompris
    ''' recognises; with any other g they give 0, which becomes 2π below.
    ''' </summary>
    Function angleDirection(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single, ByRef g As Short) As Single

        If (System.Math.Round(x1, 2) = System.Math.Round(x2, 2) And System.Math.Round(y1, 2) = System.Math.Round(y2, 2)) And g = 1 Then

            Return -9

        End If

        Dim dx, dy, x As Single
        dx = x1 - x2
        dy = y1 - y2

        x = CSng(angleVecteur(dx, dy))
        ' A zero angle is reported as 2π, so results lie in (0, 2π] and the +X direction reads 360
        ' once converted to degrees.
        If x = 0 Then x = 360 * radians

        Return x
    End Function

    ''' <summary>
    ''' Subtracts one turn, once, only above 2π: 7 becomes about 0.717, but negative angles and
    ''' angles above 4π stay outside [0, 2π].
    ''' </summary>
    Function noAn(ByRef anglecourant As Single) As Single
        If anglecourant > 360 * radians Then Return anglecourant - 360 * radians Else Return anglecourant
    End Function

    ''' <summary>
    ''' Returns whichever of A1 and A2 is nearer anglecourant, measured the shorter way round the
    ''' circle; ties go to A1. With the current angle at 350°, A1 at 10° and A2 at 300°, the gaps
    ''' are 20° and 50°, so A1 is returned. A −9 on either side yields the other angle.
    ''' </summary>
    Function angleCompris(ByRef anglecourant As Single, ByRef A1 As Single, ByRef A2 As Single) As Single


        If A1 = -9 Then Return A2
        If A2 = -9 Then Return A1

        Dim diffA1 As Single = anglecourant - A1
        If diffA1 < 0 Then diffA1 *= -1
        If diffA1 > 180 * radians Then diffA1 = 360 * radians - diffA1

        Dim diffA2 As Single = anglecourant - A2
        If diffA2 < 0 Then diffA2 *= -1
        If diffA2 > 180 * radians Then diffA2 = 360 * radians - diffA2

        If diffA2 < diffA1 Then
            Return A2
        Else
            Return A1
        End If

    End Function

    ''' <summary>
    ''' Builds a key: 1 or 2 for whether A1 is above anglecourant, 3 or 4 for A2, then l and k as
    ''' decimal text with no separator. With A1 above, A2 not, l = 5 and k = 12, the key is 14512.
    ''' </summary>
    Function codeAngle(ByRef anglecourant As Single, ByRef A1 As Single, ByRef A2 As Single, ByRef l As Short, ByRef k As Short) As String

        Dim d1 As String = l, cod As String
        If A1 > anglecourant Then

            cod = "1"
        Else
            cod = "2"
        End If

        If A2 > anglecourant Then
            cod += "3"
        Else
            cod += "4"
        End If

        cod += d1

        d1 = k
        cod += d1

        Return cod

    End Function

    ''' <summary>
    ''' Returns 1 when the line through points 1 and 2 is parallel to the line through points 3 and
    ''' 4, otherwise 0.
    ''' </summary>
    Function droitesParralele(ByRef cX1 As Single, ByRef cy1 As Single, ByRef CX2 As Single, ByRef CY2 As Single, ByRef CX3 As Single, ByRef CY3 As Single, ByRef CX4 As Single, ByRef CY4 As Single) As Short

        Dim d, t, x, y As Double
        Dim retour As Short = 0

        ' Rounding to 3 decimals lets near-equal coordinates compare equal; being ByRef, the
        ' rounded values are written back to the caller.
        cX1 = System.Math.Round(cX1, 3)
        CX2 = System.Math.Round(CX2, 3)
        cy1 = System.Math.Round(cy1, 3)
        CY2 = System.Math.Round(CY2, 3)

        CX3 = System.Math.Round(CX3, 3)
        CX4 = System.Math.Round(CX4, 3)
        CY3 = System.Math.Round(CY3, 3)
        CY4 = System.Math.Round(CY4, 3)


        ' Axis-aligned lines are settled without slopes: a vertical line with a horizontal one
        ' gives 0, and two verticals or two horizontals give 1.
        If cX1 = CX2 Then
            If CY3 = CY4 Then Return 0
        End If

        If CX3 = CX4 Then
            If cy1 = CY2 Then Return 0
        End If

        If cX1 = CX2 Then
            If CX3 = CX4 Then Return 1
        End If

        If cy1 = CY2 Then
            If CY3 = CY4 Then Return 1
        End If


        If retour = 0 Then

            ' Otherwise the slopes from trouveAB are compared at 2 decimals; (1,1)-(2,3) and
            ' (1,5)-(3,9) both have slope 2 and return 1. trouveAB may also replace zero
            ' coordinates with 0.001 in the caller's variables.
            d = trouveAB(cX1, cy1, CX2, CY2, 1)
            t = trouveAB(cX1, cy1, CX2, CY2, 2)

            x = trouveAB(CX3, CY3, CX4, CY4, 1)
            y = trouveAB(CX3, CY3, CX4, CY4, 2)

            If System.Math.Round(d, 2) = System.Math.Round(x, 2) Then
                Return 1
            Else
                Return 0

            End If

        Else
            Return 0


        End If

    End Function

    ''' <summary>
    ''' Uses the law of cosines: a is the cosine of the angle between sides l1 and l3, opposite l2.
    ''' The angle is rebuilt as Atan(l1·sin / l1·cos), and π is added when the cosine is negative so
    ''' obtuse angles come out right. Sides 1, 1, 1 give a = 0.5 and 60°. Sides 3, 5, 4 give b = 0,
    ''' and hyp / 0 is +Infinity in Double, so Atan returns 90°.
    ''' </summary>
    Function cercle2angle(ByRef l1 As Single, ByRef l2 As Single, ByRef l3 As Single) As Single

        Dim a, b, c As Double
        a = ((l1 * l1) + (l3 * l3) - (l2 * l2)) / (2 * l1 * l3)
        b = a * l1
        Dim hyp As Double = ((l1 * l1) - (b * b))
        hyp = Math.Sqrt(hyp)
        c = System.Math.Atan((hyp / b))
        If c < 0 Then
            c = 180 * radians + c
        End If
        Return c

    End Function

    ''' <summary>
    ''' Finds the arc from (xs,ys) to (xe,ye) for a DXF bulge, the tangent of a quarter of the
    ''' included angle. The radius is chord·(bulge² + 1)/(4·|bulge|), and a is the sagitta
    ''' |bulge·chord/2|, so the centre lies rayon − a from the chord midpoint along its
    ''' perpendicular. Bulge 1 on a chord of 2 gives radius 1 and a = 1, which puts the centre on
    ''' the midpoint.
    ''' </summary>
    Function LWBulgeCalc(ByVal xs As Single, ByVal ys As Single, ByVal xe As Single, ByVal ye As Single, ByVal bulge As Double) As CBlocDXF
        Dim a, b As Double
        Dim angleFin, angleDeb As Double
        Dim angleDepart, angleEcart As Object
        ' s records the branches taken: A or B for a slanted or vertical chord, C when dx > 0, D
        ' for a horizontal chord, 1 or 2 for whether the centre lies right of the end point, and 3
        ' or 4 for a negative or positive bulge. The final If picks the angle fix-up from s.
        Dim s As String = ""
        Dim xcenter As Double
        Dim ycenter As Double
        Dim rayon As Double
        Dim dx As Single
        Dim dy As Single
        Dim midX As Single
        Dim midY As Single

        dx = xe - xs
        dy = ye - ys
        midX = (dx / 2) + xs
        midY = (dy / 2) + ys

        Dim corde As Double = System.Math.Sqrt((dx ^ 2) + (dy ^ 2))
        rayon = corde * ((bulge ^ 2) + 1)
        rayon = rayon / (bulge * 4)
        rayon = System.Math.Abs(rayon)

        a = System.Math.Abs(bulge * corde / 2)

        ' b is the bulge's sign, flipped below when dx > 0, and it chooses the side of the chord
        ' on which the centre lies.
        b = bulge / System.Math.Abs(bulge)
        Dim angleCorde As Object

        If dx <> 0 Then
            angleCorde = System.Math.Atan(dy / dx)
            s &= "A"
        Else
            ' A vertical chord cannot use dy / dx, so its angle is set to π/2 directly.
            angleCorde = 1.5707963267948966

            s &= "B"
        End If

        If dx > 0 Then
            b = b * -1
            s &= "C"
        End If


        xcenter = midX + (b * (rayon - a) * System.Math.Sin(angleCorde))
        ycenter = midY - (b * (rayon - a) * System.Math.Cos(angleCorde))

        ' For a horizontal chord angleCorde is 0 and its cosine is 1, and the centre's y offset is
        ' applied with the opposite sign.
        If dy = 0 And dx <> 0 Then
            ycenter = midY + (b * (rayon - a) * System.Math.Cos(angleCorde))
            s &= "D"
        End If

        ' Asin only covers (−π/2, π/2), so angleFin is moved into the right half by comparing the
        ' centre with the end point.
        angleFin = System.Math.Asin((ye - ycenter) / rayon)
        angleDeb = System.Math.Asin((ycenter - ys) / rayon)


        If xcenter > xe Then
            angleFin = Math.PI - angleFin
            s &= "1"
        Else
            angleFin = Math.PI * 2 + angleFin
            s &= "2"
        End If

        If bulge < 0 Then
            angleEcart = angleFin
            angleDepart = Math.PI + angleDeb
            s &= "3"
        Else
            angleDepart = angleFin
            angleEcart = Math.PI + angleDeb
            s &= "4"
        End If

        angleEcart = angleEcart * degrées
        angleDepart = angleDepart * degrées

        ' Each branch measures the end and start directions from the centre in degrees. A1 lies in
        ' (0, 360] and A2, shifted by −360, in (−360, 0], so A1 − A2 runs from 0 to 720, and a
        ' value over 360 is folded back once.
        If s = "ACD24" Then

            Dim A1 As Single = angleDirection(xe, ye, xcenter, ycenter, 0) * degrées

            Dim A2 As Single = angleDirection(xs, ys, xcenter, ycenter, 0) * degrées - 360

            Dim y As CBlocDXF
            y = New CBlocDXF(3)
            y.X = xcenter
            y.Y = ycenter
            y.RAYON = rayon
            y.AngelDep = 360 - angleEcart
            y.AngelEcart = A1 - A2
            ' The sweep kept is 360 − (A1 − A2), the complement of the raw difference.
            y.AngelEcart = 360 - (A1 - A2)

            If y.AngelEcart > 360 Then y.AngelEcart = y.AngelEcart - 360
            y.ligneDXF = " Code:" & s
            Return y

        ElseIf s = "AD14" Then

            Dim A1 As Single = angleDirection(xe, ye, xcenter, ycenter, 0) * degrées

            Dim A2 As Single = angleDirection(xs, ys, xcenter, ycenter, 0) * degrées - 360

            Dim y As CBlocDXF
            y = New CBlocDXF(3)
            y.X = xcenter
            y.Y = ycenter
            y.RAYON = rayon
            y.AngelDep = 360 - angleEcart
            y.AngelEcart = A1 - A2
            ' This is the same complement as for ACD24 but negated, so this code stores a negative
            ' sweep.
            y.AngelEcart = (360 - (A1 - A2)) * -1
            If y.AngelEcart > 360 Then y.AngelEcart = y.AngelEcart - 360
            y.ligneDXF = " Code:" & s
            Return y


        ElseIf s = "B14" Then

            Dim A1 As Single = angleDirection(xe, ye, xcenter, ycenter, 0) * degrées

            Dim A2 As Single = angleDirection(xs, ys, xcenter, ycenter, 0) * degrées - 360

            Dim y As CBlocDXF
            y = New CBlocDXF(3)
            y.X = xcenter
            y.Y = ycenter
            y.RAYON = rayon
            y.AngelDep = 360 - angleEcart
            ' Code B14 changes the sweep only when A1 is under 180, or when A1 is over 180 with A2
            ' below −180. In that second case the start angle also turns half a circle and the
            ' centre x is mirrored across the chord midpoint; otherwise AngelEcart is left as
            ' constructed.
            If A1 < 180 Then
                y.AngelEcart = (360 - (A1 - A2))
            End If
            If A1 > 180 And A2 < -180 Then
                y.AngelDep = (360 - angleEcart) + 180
                y.AngelEcart = (360 - (A1 - A2))
                xcenter = midX - (b * (rayon - a) * System.Math.Sin(angleCorde))
                y.X = xcenter

            End If

            If y.AngelEcart > 360 Then y.AngelEcart = y.AngelEcart - 360
            y.ligneDXF = " Code:" & s
            Return y

        ElseIf s = "AD13" Or s = "B23" Or s <> "" Then

            Dim A1 As Single = angleDirection(xe, ye, xcenter, ycenter, 0) * degrées

            Dim A2 As Single = angleDirection(xs, ys, xcenter, ycenter, 0) * degrées - 360

            Dim y As CBlocDXF
            y = New CBlocDXF(3)
            y.X = xcenter
            y.Y = ycenter
            y.RAYON = rayon
            y.AngelDep = 360 - angleEcart
            y.AngelEcart = A1 - A2

            If y.AngelEcart > 360 Then y.AngelEcart = y.AngelEcart - 360
            y.ligneDXF = " Code:" & s
            Return y

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the bulge-to-centre form: b = (1/bulge − bulge)/2 scales the chord's perpendicular, and
    ''' the centre is the chord midpoint offset by b times half of it. For Pa (0,0), Pe (2,0) and
    ''' bulge 1, b = 0, the centre is (1,0) and the radius is 1. AngelDep is then 180 and AngelEcart
    ''' 360, because angleDirection turns 0 into 2π.
    ''' </summary>
    Function LWBulgeCalc(ByVal Pa As PointF, ByVal Pe As PointF, ByVal bulge As Double) As CBlocDXF

        Dim b As Double = (1 / bulge - bulge) / 2
        Dim centerx As Double
        Dim centery As Double
        Dim center As PointF

        centerx = (Pa.X + Pe.X - (Pe.Y - Pa.Y) * b) / 2
        centery = (Pa.Y + Pe.Y + (Pe.X - Pa.X) * b) / 2
        center = New PointF(centerx, centery)
        Dim rayon As Double
        rayon = distancepyta(Pa.X, Pa.Y, center.X, center.Y)

        If (bulge > 0.0) Then
            ' counter clockwise

            Dim crc As New CBlocDXF(3)
            crc.X = center.X
            crc.Y = center.Y
            crc.RAYON = rayon
            ' Both angles are absolute directions from the centre in degrees, start and end,
            ' whereas the other overload stores a difference of directions in AngelEcart.
            crc.AngelDep = angleDirection(Pa.X, Pa.Y, center.X, center.Y, 0) * degrées
            crc.AngelEcart = angleDirection(Pe.X, Pe.Y, center.X, center.Y, 0) * degrées
            Return crc
        Else

            ' clockwise (minus sign in bulge): the same arc counter clockwise from Pe to Pa

            Dim crc As New CBlocDXF(3)
            crc.X = center.X
            crc.Y = center.Y
            crc.RAYON = rayon
            crc.AngelDep = angleDirection(Pe.X, Pe.Y, center.X, center.Y, 0) * degrées
            crc.AngelEcart = angleDirection(Pa.X, Pa.Y, center.X, center.Y, 0) * degrées
            Return crc
        End If

    End Function
End Module
