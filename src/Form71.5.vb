' Draws geometry annotations through g: a perpendicular with an optional right-angle square, and
' bowed curves between two points carrying a length label. senho3 and Senatai build the curve the
' same way. The segment's angle and rounded pixel length place three offset points near each end,
' rotated off the line by an angle that shrinks as the segment lengthens, and a cardinal spline
' runs through all eight points. Senatai adds a dashed pen, a nudge for labels near short
' segments' midpoints, fraction and square-root label layouts, and a return value. Because of that
' return value it can also be called with write False just to measure.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the foot of the perpendicular from C onto line AB and returns it in z(1), z(2); z(0)
    ''' stays 0. A and B must differ, because yD is the divisor and a non-finite result cannot be
    ''' stored in an Integer. Example: A(0,0), B(10,0), C(4,5) gives yD = 100, yE = 400 and the foot
    ''' (4,0).
    ''' </summary>
    Function twoone(ax%, ay%, bx%, by%, cx%, cy%, kaku%) As Integer()
        Dim yD As Integer
        Dim yE As Integer
        Dim z(2) As Integer
        ' Each ^ yields a Double and the sum is rounded into an Integer, so yD is exactly the
        ' squared length of AB for integer coordinates.
        yD = (ay - by) ^ 2 + (ax - bx) ^ 2
        ' yE is the x numerator of the projection; the y numerator two lines below swaps the roles
        ' of the axes. If a result exceeds Integer range, the conversion throws.
        yE = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ' The division gives a Double that VB rounds to the nearest Integer (halves to even) on
        ' storing, so the foot snaps to a whole pixel.
        z(1) = yE / yD
        z(2) = ((cx - bx) * (ax - bx) * (ay - by) + (ax - bx) ^ 2 * by + (ay - by) ^ 2 * cy) / yD

        ' kaku 1 draws only the perpendicular from C to the foot. kaku 2 and 3 also draw a 20 px
        ' right-angle square at the foot, on opposite sides. Any other value draws nothing and
        ' only returns the foot.
        Select Case kaku
            Case 1
                g.DrawLine(pen2b, cx, cy, z(1), z(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, z(1), z(2))
                Dim rad As Single
                ' rad is the direction from the foot toward C in degrees; the square's legs run
                ' along it and along AB at rad+90. Example: foot (4,0) and C(4,5) give rad 90,
                ' corners (4,20) and (-16,0), and far corner (-16,20).
                rad = Math.Atan2(cy - z(2), cx - z(1)) / Math.PI * 180
                Dim b As Integer = 20  '矢印の長さ
                Dim x1 As Integer, y1 As Integer, w1 As Integer, z1 As Integer, x2 As Integer, y2 As Integer
                x1 = z(1) + b * Math.Cos(rad / 180 * Math.PI)
                y1 = z(2) + b * Math.Sin(rad / 180 * Math.PI)
                w1 = b * Math.Cos((90 + rad) / 180 * Math.PI)
                z1 = b * Math.Sin((90 + rad) / 180 * Math.PI)
                w1 = z(1) + w1
                z1 = z(2) + z1
                ' 1.41 approximates √2, so this point is the square's corner diagonally opposite
                ' the foot.
                x2 = b * 1.41 * Math.Cos((rad + 45) / 180 * Math.PI)
                y2 = b * 1.41 * Math.Sin((rad + 45) / 180 * Math.PI)
                x2 = z(1) + x2
                y2 = z(2) + y2
                ' Only the two outer sides are drawn; the other two lie along the perpendicular
                ' and along AB.
                g.DrawLine(pen1b, x1, y1, x2, y2)
                g.DrawLine(pen1b, w1, z1, x2, y2)

            Case 3
                g.DrawLine(pen2b, cx, cy, z(1), z(2))
                Dim rad As Single
                rad = Math.Atan2(cy - z(2), cx - z(1)) / Math.PI * 180
                Dim b As Integer = 20  '矢印の長さ
                Dim x1 As Integer, y1 As Integer, w1 As Integer, z1 As Integer, x2 As Integer, y2 As Integer
                x1 = z(1) + b * Math.Cos(rad / 180 * Math.PI)
                y1 = z(2) + b * Math.Sin(rad / 180 * Math.PI)
                ' The same square as case 2, mirrored: the leg along AB uses rad-90 and the far
                ' corner rad-45.
                w1 = b * Math.Cos((-90 + rad) / 180 * Math.PI)
                z1 = b * Math.Sin((-90 + rad) / 180 * Math.PI)
                w1 = z(1) + w1
                z1 = z(2) + z1
                x2 = b * 1.41 * Math.Cos((rad - 45) / 180 * Math.PI)
                y2 = b * 1.41 * Math.Sin((rad - 45) / 180 * Math.PI)
                x2 = z(1) + x2
                y2 = z(2) + y2
                g.DrawLine(pen1b, x1, y1, x2, y2)
                g.DrawLine(pen1b, w1, z1, x2, y2)

        End Select

        Return z

    End Function

    ''' <summary>
    ''' Draws a solid bowed curve from A to B with a label outside the bow. syurui 1 bends toward
    ''' positive angles from AB, which is clockwise on a y-down surface; other values bend the other
    ''' way. bai above 0 labels the rounded length A/bai, otherwise sh is shown, and sen appends
    ''' "cm".
    ''' </summary>
    Sub senho3(ax%, ay%, bx%, by%, bai%, syurui%, sh$, sen As Boolean)
        ' rad is AB's direction in degrees; every offset point below converts back to radians with
        ' /180*PI.
        Dim rad As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim A As Integer
        ' A is AB's length rounded to whole pixels. syA, syA2 and syA3 are 1/7, 2/7 and 3/7 of it,
        ' the distances of the control points from each end.
        A = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim syA As Integer = A / 7
        Dim syA2 As Integer = A * 2 / 7
        Dim syA3 As Integer = A * 3 / 7
        ' punA is the base angle the control points are rotated off AB. atan2(80, A) shrinks as A
        ' grows, so the 3A/7 point's distance from the line approaches about 34 px. For A = 280 it
        ' is about 15.9 degrees, and that point sits about 33 px off the line.
        Dim punA As Single = Math.Abs(Math.Atan2(80, A) * 180 / Math.PI)
        Dim syato1 As Single
        Dim moji2$, moji3$
        Dim fnt1xy%
        Dim shiki1x%, shiki2x%, shiki3x%, shiki4x%, shiki5x%, shiki6x%, shiki7x%, fx%, fy%, shikiaxmojix%, shikiaxmojiy%
        Dim shiki1y%, shiki2y%, shiki3y%, shiki4y%, shiki5y%, shiki6y%, shiki7y%
        ' syato1 uses 110 instead of 80, so the label anchor points lie farther from the line than
        ' the curve's peak; for A = 280 it is about 21.4 degrees.
        syato1 = Math.Abs(Math.Atan2(110, A) * 180 / Math.PI)
        ' The near-A points are rotated from A along rad and the near-B points from B along
        ' rad+180. Their offsets have opposite signs so both sets fall on the same side. The
        ' larger factors near each end make the curve rise quickly, then level off.
        If syurui = 1 Then
            shiki1x = ax + syA * Math.Cos((rad + punA * 1.3) / 180 * Math.PI)
            shiki1y = ay + syA * Math.Sin((rad + punA * 1.3) / 180 * Math.PI)
            shiki2x = ax + syA2 * Math.Cos((rad + punA * 1.2) / 180 * Math.PI)
            shiki2y = ay + syA2 * Math.Sin((rad + punA * 1.2) / 180 * Math.PI)
            shiki3x = ax + syA3 * Math.Cos((rad + punA * 1) / 180 * Math.PI)
            shiki3y = ay + syA3 * Math.Sin((rad + punA * 1) / 180 * Math.PI)
            shiki4x = bx + syA3 * Math.Cos((180 + rad - punA * 1) / 180 * Math.PI)
            shiki4y = by + syA3 * Math.Sin((180 + rad - punA * 1) / 180 * Math.PI)
            shiki5x = bx + syA2 * Math.Cos((180 + rad - punA * 1.2) / 180 * Math.PI)
            shiki5y = by + syA2 * Math.Sin((180 + rad - punA * 1.2) / 180 * Math.PI)
            shiki6x = bx + syA * Math.Cos((180 + rad - punA * 1.3) / 180 * Math.PI)
            shiki6y = by + syA * Math.Sin((180 + rad - punA * 1.3) / 180 * Math.PI)
            shiki7x = ax + syA3 * Math.Cos((rad + syato1 * 1) / 180 * Math.PI)
            shiki7y = ay + syA3 * Math.Sin((rad + syato1 * 1) / 180 * Math.PI)
            shikiaxmojix = bx + syA3 * Math.Cos((180 + rad - syato1 * 1) / 180 * Math.PI)
            shikiaxmojiy = by + syA3 * Math.Sin((180 + rad - syato1 * 1) / 180 * Math.PI)
        Else
            shiki1x = ax + syA * Math.Cos((rad - punA * 1.3) / 180 * Math.PI)
            shiki1y = ay + syA * Math.Sin((rad - punA * 1.3) / 180 * Math.PI)
            shiki2x = ax + syA2 * Math.Cos((rad - punA * 1.2) / 180 * Math.PI)
            shiki2y = ay + syA2 * Math.Sin((rad - punA * 1.2) / 180 * Math.PI)
            shiki3x = ax + syA3 * Math.Cos((rad - punA * 1) / 180 * Math.PI)
            shiki3y = ay + syA3 * Math.Sin((rad - punA * 1) / 180 * Math.PI)
            shiki4x = bx + syA3 * Math.Cos((180 + rad + punA * 1) / 180 * Math.PI)
            shiki4y = by + syA3 * Math.Sin((180 + rad + punA * 1) / 180 * Math.PI)
            shiki5x = bx + syA2 * Math.Cos((180 + rad + punA * 1.2) / 180 * Math.PI)
            shiki5y = by + syA2 * Math.Sin((180 + rad + punA * 1.2) / 180 * Math.PI)
            shiki6x = bx + syA * Math.Cos((180 + rad + punA * 1.3) / 180 * Math.PI)
            shiki6y = by + syA * Math.Sin((180 + rad + punA * 1.3) / 180 * Math.PI)
            shiki7x = ax + syA3 * Math.Cos((rad - syato1 * 1) / 180 * Math.PI)
            shiki7y = ay + syA3 * Math.Sin((rad - syato1 * 1) / 180 * Math.PI)
            shikiaxmojix = bx + syA3 * Math.Cos((180 + rad + syato1 * 1) / 180 * Math.PI)
            shikiaxmojiy = by + syA3 * Math.Sin((180 + rad + syato1 * 1) / 180 * Math.PI)
        End If
        ' The anchor is the midpoint of the two 3A/7 points at angle syato1, on AB's perpendicular
        ' bisector outside the curve. Example: A(0,0), B(280,0), syurui 1 give (112,44) and
        ' (168,44), so the anchor is (140,44), beyond the curve's 33 px peak.
        fx = (shiki7x + shikiaxmojix) / 2
        fy = (shiki7y + shikiaxmojiy) / 2
        moji3 = ""
        ' A bai of zero or less means no scale, so the caller's text sh is shown instead of a
        ' measured length.
        If bai <= 0 Then
            moji2 = sh
            If sen = True Then moji3 = "cm"
            moji2 = moji2 + moji3
            ' Half the text width, assuming 15 px per character and rounded to Integer, so the
            ' text is centred on fx.
            fnt1xy = moji2.Length / 2 * 15
            ' Under the default binary comparison, this holds when the text starts with a
            ' lowercase ASCII letter, since "{" follows "z". Such text uses fntcc and is raised 20
            ' px instead of 12.
            If moji2 >= "a" And moji2 < "{" Then
                g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 20)  '小文字
            Else
                g.DrawString(moji2, fnt1, Brushes.Black, fx - fnt1xy, fy - 12)
            End If
        Else
            ' The length in scale units: A pixels divided by bai, rounded with halves to even and
            ' shown as an integer.
            moji2 = Math.Round(A / bai).ToString
            If sen = True Then moji3 = "cm"
            moji2 = moji2 + moji3
            fnt1xy = moji2.Length / 2 * 15
            If moji2 >= "a" And moji2 < "{" Then
                g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 20)  '小文字
            Else
                g.DrawString(moji2, fnt1, Brushes.Black, fx - fnt1xy, fy - 12)
            End If
        End If

        '注釈線================
        Dim p0 As New Point(ax, ay)
        Dim p1 As New Point(shiki1x, shiki1y)
        Dim p2 As New Point(shiki2x, shiki2y)
        Dim p3 As New Point(shiki3x, shiki3y)
        Dim p4 As New Point(shiki4x, shiki4y)
        Dim p5 As New Point(shiki5x, shiki5y)
        Dim p6 As New Point(shiki6x, shiki6y)
        Dim p7 As New Point(bx, by)
        Dim myPoints() As Point = {p0, p1, p2, p3, p4, p5, p6, p7}
        ' A tension of 0.2 keeps the cardinal spline close to straight segments between the eight
        ' points, from A through the near-A points and the near-B points to B.
        g.DrawCurve(pen1b, myPoints, 0.2)

    End Sub

    ''' <summary>
    ''' Measures AB and, when write is True, draws a dashed bowed curve and a label as senho3 does.
    ''' modori 0 shows sh and 1 the rounded A/bai, both returning A/bai. modori 2 shows sh with
    ''' fraction or root layout and 3 the rounded A/bai, both returning A. Any other modori draws
    ''' only the curve and returns 0. bai must be nonzero for modori 0 and 1, whose return converts
    ''' A/bai to Integer.
    ''' </summary>
    Function Senatai(ax%, ay%, bx%, by%, bai%, syurui%, sh$, sen As Boolean, modori%, write As Boolean) As Integer  'writeFalseはかかない

        ' AB's midpoint, used below to push a label that would sit too close to a short segment.
        Dim nlx As Integer = (ax + bx) / 2
        Dim nly As Integer = (ay + by) / 2

        ' This changes npen itself, 4 px on and 4 px off, so the pen stays dashed for any later
        ' use.
        npen.DashPattern = New Single() {4, 4, 4, 4}  '破線パターン設定
        Dim rad As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim A As Integer
        A = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim syA As Integer = A / 7
        Dim syA2 As Integer = A * 2 / 7
        Dim syA3 As Integer = A * 3 / 7
        Dim punA As Single = Math.Abs(Math.Atan2(80, A) * 180 / Math.PI)
        Dim syato1 As Single
        Dim moji3$, moji4$, moji5$, moji2$, moji7$
        Dim fnt1xy%, hosei%, longpen%, hosei2%
        Dim shiki1x%, shiki2x%, shiki3x%, shiki4x%, shiki5x%, shiki6x%, shiki7x%, fx%, fy%, hubii%, nbi%
        Dim shiki1y%, shiki2y%, shiki3y%, shiki4y%, shiki5y%, shiki6y%, shiki7y%
        syato1 = Math.Abs(Math.Atan2(110, A) * 180 / Math.PI)
        If syurui = 1 Then
            ' The construction matches senho3, except the outermost points use 1.5 instead of 1.3,
            ' so the curve leaves each end more steeply.
            shiki1x = ax + syA * Math.Cos((rad + punA * 1.5) / 180 * Math.PI)
            shiki1y = ay + syA * Math.Sin((rad + punA * 1.5) / 180 * Math.PI)
            shiki2x = ax + syA2 * Math.Cos((rad + punA * 1.2) / 180 * Math.PI)
            shiki2y = ay + syA2 * Math.Sin((rad + punA * 1.2) / 180 * Math.PI)
            shiki3x = ax + syA3 * Math.Cos((rad + punA * 1) / 180 * Math.PI)
            shiki3y = ay + syA3 * Math.Sin((rad + punA * 1) / 180 * Math.PI)
            shiki4x = bx + syA3 * Math.Cos((180 + rad - punA * 1) / 180 * Math.PI)
            shiki4y = by + syA3 * Math.Sin((180 + rad - punA * 1) / 180 * Math.PI)
            shiki5x = bx + syA2 * Math.Cos((180 + rad - punA * 1.2) / 180 * Math.PI)
            shiki5y = by + syA2 * Math.Sin((180 + rad - punA * 1.2) / 180 * Math.PI)
            shiki6x = bx + syA * Math.Cos((180 + rad - punA * 1.5) / 180 * Math.PI)
            shiki6y = by + syA * Math.Sin((180 + rad - punA * 1.5) / 180 * Math.PI)
            shiki7x = ax + syA3 * Math.Cos((rad + syato1 * 1) / 180 * Math.PI)
            shiki7y = ay + syA3 * Math.Sin((rad + syato1 * 1) / 180 * Math.PI)
            hubii = bx + syA3 * Math.Cos((180 + rad - syato1 * 1) / 180 * Math.PI)
            nbi = by + syA3 * Math.Sin((180 + rad - syato1 * 1) / 180 * Math.PI)
        Else
            shiki1x = ax + syA * Math.Cos((rad - punA * 1.5) / 180 * Math.PI)
            shiki1y = ay + syA * Math.Sin((rad - punA * 1.5) / 180 * Math.PI)
            shiki2x = ax + syA2 * Math.Cos((rad - punA * 1.2) / 180 * Math.PI)
            shiki2y = ay + syA2 * Math.Sin((rad - punA * 1.2) / 180 * Math.PI)
            shiki3x = ax + syA3 * Math.Cos((rad - punA * 1) / 180 * Math.PI)
            shiki3y = ay + syA3 * Math.Sin((rad - punA * 1) / 180 * Math.PI)
            shiki4x = bx + syA3 * Math.Cos((180 + rad + punA * 1) / 180 * Math.PI)
            shiki4y = by + syA3 * Math.Sin((180 + rad + punA * 1) / 180 * Math.PI)
            shiki5x = bx + syA2 * Math.Cos((180 + rad + punA * 1.2) / 180 * Math.PI)
            shiki5y = by + syA2 * Math.Sin((180 + rad + punA * 1.2) / 180 * Math.PI)
            shiki6x = bx + syA * Math.Cos((180 + rad + punA * 1.5) / 180 * Math.PI)
            shiki6y = by + syA * Math.Sin((180 + rad + punA * 1.5) / 180 * Math.PI)
            shiki7x = ax + syA3 * Math.Cos((rad - syato1 * 1) / 180 * Math.PI)
            shiki7y = ay + syA3 * Math.Sin((rad - syato1 * 1) / 180 * Math.PI)
            hubii = bx + syA3 * Math.Cos((180 + rad + syato1 * 1) / 180 * Math.PI)
            nbi = by + syA3 * Math.Sin((180 + rad + syato1 * 1) / 180 * Math.PI)
        End If
        fx = (shiki7x + hubii) / 2
        fy = (shiki7y + nbi) / 2


        ' Within about 31.6 px (√1000) of the midpoint, only the anchor's horizontal offset is
        ' stretched 1.8 times. Example: A(0,0), B(0,40) give A 40, anchor (-16,20), midpoint
        ' (0,20) and distance² 256, so fx becomes -29.
        If (fx - nlx) ^ 2 + (fy - nly) ^ 2 < 1000 Then
            fx = (fx - nlx) * 1.8 + nlx
        End If

        ' A fixed shift of 10 px left for syurui 1 and right otherwise, applied before the
        ' per-case adjustments below.
        If syurui = 1 Then
            fx = fx - 10
        Else
            fx = fx + 10
        End If

        moji3 = ""
        Select Case modori
            Case 0
                moji2 = sh
                If sen = True Then moji3 = "cm"
                moji4 = moji2 + moji3
                ' The width estimate includes the unit, so text and unit together are centred on
                ' fx.
                fnt1xy = moji4.Length / 2 * 15
                If write = True Then
                    ' Lowercase-initial text moves 20 px opposite to the earlier 10 px shift and
                    ' is drawn in fntcc, 18 px above fy.
                    If moji2 >= "a" And moji2 < "{" Then
                        If syurui = 1 Then
                            fx = fx + 20
                        Else
                            fx = fx - 20
                        End If
                        g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 18)  '小文字
                        ' The unit follows the text at 15 px per character plus 2, in fnt1 and 12
                        ' px above fy.
                        g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15) + 2, fy - 12)
                    Else
                        ' Other text is drawn one character at a time, 14 px apart, so a "√" can
                        ' get 5 px more room. x2 records where the radicand starts after the last
                        ' √.
                        moji2 = sh
                        Dim x As Integer = fx - fnt1xy
                        Dim x2 As Integer = 0
                        Dim x3 As Integer = 0
                        ' The To bound is evaluated once, so dropping the first character inside
                        ' the loop does not shorten it; each pass draws whatever is then first.
                        For index = 1 To moji2.Length
                            If Strings.Left(moji2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, x, fy - 12)
                                x = x + 14 + 5
                                x2 = x
                            Else
                                g.DrawString(Strings.Left(moji2, 1), fnt1, Brushes.Black, x, fy - 12)   '1文字ずつ表示
                                x = x + 14       '次の文字のための位置調整
                            End If
                            moji2 = moji2.Substring(1)   '1文字目を削除
                        Next
                        x3 = x + 7
                        ' When a √ was drawn, a bar from the radicand start to 7 px past the last
                        ' character forms the overline, one px higher at its right end.
                        If x2 <> 0 Then
                            g.DrawLine(pen2b, x2, fy - 12 + 2, x3, fy - 12 + 1)
                        End If
                        g.DrawString(moji3, fnt1, Brushes.Black, x + 5, fy - 12)
                    End If
                End If

                ' The scaled length is returned whether or not anything was drawn.
                Senatai = A / bai
            Case 1
                moji2 = Math.Round(A / bai).ToString
                If sen = True Then moji3 = "cm"
                moji4 = moji2 + moji3
                fnt1xy = moji4.Length / 2 * 15
                If write = True Then
                    ' Numeric labels always move 20 px, opposite to the earlier 10 px shift.
                    If syurui = 1 Then
                        fx = fx + 20
                    Else
                        fx = fx - 20
                    End If
                    If moji2 >= "a" And moji2 < "{" Then
                        g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 18)  '小文字
                        g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15) + 2, fy - 12)
                    Else
                        g.DrawString(moji2, fnt1, Brushes.Black, fx - fnt1xy, fy - 12)
                        g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15), fy - 12)
                    End If
                End If
                Senatai = A / bai
            Case 2
                moji2 = sh
                If sen = True Then moji3 = "cm"
                moji4 = moji2 + moji3
                fnt1xy = moji4.Length / 2 * 15
                If write = True Then
                    ' A leading "#" marks a fraction written as "#numerator/denominator#". Both
                    ' "/" and a second "#" are required, because Strings.Left throws on the -1
                    ' that IndexOf returns when one is missing. Example: "#3/4#" yields moji5 "3"
                    ' and moji7 "4".
                    If Strings.Left(moji2, 1) = "#" Then
                        moji2 = sh
                        Dim x As Integer = fx - fnt1xy
                        ' y is fy - 9; the numerator sits at y - 13, the denominator at y + 11 and
                        ' the bar at y + 13.
                        Dim y As Integer = fy - 20 + 11
                        Dim x2 As Integer = 0
                        Dim index2 As Integer = 0
                        moji2 = moji2.Remove(0, 1) + " "
                        Dim bunsi% = moji2.IndexOf("/")
                        moji5 = Strings.Left(moji2, bunsi)
                        moji2 = moji2.Remove(0, bunsi + 1) + "   　  "
                        bunsi = moji2.IndexOf("#")
                        moji7 = Strings.Left(moji2, bunsi)
                        moji2 = moji2.Remove(0, bunsi) + "    　 "
                        ' A numerator of "0" prints just 0 and a denominator of "1" prints the
                        ' numerator alone; otherwise a stacked fraction is drawn.
                        If moji5 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x + x2, y)
                            x2 = x2 + 15
                            index2 = index2 + 1
                        Else
                            If moji7 = "1" Then
                                g.DrawString(moji5, fnt1, Brushes.Black, x + x2, y)
                                x2 = x2 + moji5.Length * 15
                                index2 = index2 + moji5.ToString.Length
                            Else
                                ' When the denominator is longer, the numerator shifts right 7 px
                                ' per extra character to centre it, and the bar spans the
                                ' denominator. Example: "#3/12#" gives hosei 7, longpen 31 and a
                                ' 33 px bar.
                                If moji5.ToString.Length < moji7.ToString.Length Then
                                    hosei = (moji7.ToString.Length - moji5.ToString.Length) * 7
                                    g.DrawString(moji5.ToString, fnt1, Brushes.Black, x + x2 + 5 + hosei, y - 13)
                                    g.DrawString(moji7.ToString, fnt1, Brushes.Black, x + x2 + 5, 23 + y - 12)
                                    longpen = moji7.ToString.Length * 13 + 5  '横線の長さ
                                    g.DrawLine(pen2b, x + x2 + 5, 25 + y - 12, x + x2 + longpen + 7, 25 + y - 12)
                                    index2 = index2 + moji7.ToString.Length + 1
                                Else
                                    ' Otherwise the numerator sets the width, and the denominator
                                    ' shifts right 7 px per character it is shorter. The numerator
                                    ' is drawn character by character so a √ can get its overline.
                                    hosei = (moji5.ToString.Length - moji7.ToString.Length) * 7
                                    Dim x3 As Integer = x + x2 + 5
                                    hosei2 = 0
                                    Dim index31 As Integer = 0
                                    Dim index32 As Integer = 0
                                    Dim index33 As Integer = 0
                                    For index3 = 0 To moji5.Length - 1
                                        ' A √ advances 17 px and index31 marks the overline start
                                        ' 3 px beyond that. hosei2 6 lengthens the bar and index33
                                        ' 2 nudges the denominator to make room.
                                        If moji5.Substring(index3, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, x3, y - 12)
                                            index31 = x3 + 15 + 5
                                            x3 = x3 + 15 + 2
                                            hosei2 = 6
                                            index33 = 2
                                        Else
                                            g.DrawString(moji5.Substring(index3, 1), fnt1, Brushes.Black, x3, y - 13)
                                            x3 = x3 + 14       '次の文字のための位置調整

                                        End If
                                    Next
                                    ' The overline runs from after the last √ to 5 px past the
                                    ' numerator's end.
                                    If hosei2 = 6 Then
                                        index32 = x3 + 5
                                        g.DrawLine(pen2b, index31, y - 10, index32, y - 10)
                                    End If

                                    g.DrawString(moji7.ToString, fnt1, Brushes.Black, x + x2 + 5 + hosei + index33, 23 + y - 12)
                                    longpen = moji5.ToString.Length * 13 + 5  '横線の長さ

                                    g.DrawLine(pen2b, x + x2 + 5, 25 + y - 12, x + x2 + longpen + 7 + hosei2, 25 + y - 12)
                                End If

                            End If
                        End If

                        ' In the plain-numerator paths x2 advances and longpen stays 0; in the
                        ' stacked paths it is the reverse. Either way the unit lands 12 px or more
                        ' past what was drawn.
                        If sen = True Then
                            g.DrawString(moji3, fnt1, Brushes.Black, x + x2 + longpen + 7 + hosei2 + 5, fy - 12)
                        End If

                    Else
                        ' Without "#", the case 0 layout applies. Lowercase text gets a net 10 px
                        ' that cancels the earlier shift, and the unit is drawn only when sen is
                        ' True.
                        If moji2 >= "a" And moji2 < "{" Then
                            If syurui = 1 Then
                                fx = fx + 20 - 10
                            Else
                                fx = fx - 20 + 10
                            End If
                            g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 18)  '小文字
                            g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15) + 2, fy - 12)
                        Else
                            moji2 = sh
                            Dim x As Integer = fx - fnt1xy
                            Dim x2 As Integer = 0
                            Dim x3 As Integer = 0
                            For index = 1 To moji2.Length
                                If Strings.Left(moji2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, x, fy - 12)
                                    x = x + 14 + 5
                                    x2 = x
                                Else
                                    g.DrawString(Strings.Left(moji2, 1), fnt1, Brushes.Black, x, fy - 12)   '1文字ずつ表示
                                    x = x + 14       '次の文字のための位置調整
                                End If
                                moji2 = moji2.Substring(1)   '1文字目を削除
                            Next
                            x3 = x + 7
                            If x2 <> 0 Then
                                g.DrawLine(pen2b, x2, fy - 12 + 2, x3, fy - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(moji3, fnt1, Brushes.Black, x + 5, fy - 12)
                            End If
                        End If

                    End If

                End If

                ' The raw pixel length is returned, unscaled by bai.
                Senatai = A

            Case 3
                moji2 = Math.Round(A / bai).ToString
                If sen = True Then moji3 = "cm"
                moji4 = moji2 + moji3
                fnt1xy = moji4.Length / 2 * 15
                If write = True Then
                    ' Unlike modori 1, no 20 px shift is applied here.
                    If moji2 >= "a" And moji2 < "{" Then
                        g.DrawString(moji2, fntcc, Brushes.Black, fx - fnt1xy, fy - 18)  '小文字
                        g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15) + 2, fy - 12)
                    Else
                        g.DrawString(moji2, fnt1, Brushes.Black, fx - fnt1xy, fy - 12)
                        g.DrawString(moji3, fnt1, Brushes.Black, fx - fnt1xy + (moji2.Length * 15), fy - 12)
                    End If
                End If
                ' bai affects only the label; the return is the pixel length.
                Senatai = A

        End Select

        '注釈線================
        If write = True Then
            ' With write False nothing is drawn, although npen's dash pattern has already been
            ' set.
            Dim p0 As New Point(ax, ay)
            Dim p1 As New Point(shiki1x, shiki1y)
            Dim p2 As New Point(shiki2x, shiki2y)
            Dim p3 As New Point(shiki3x, shiki3y)
            Dim p4 As New Point(shiki4x, shiki4y)
            Dim p5 As New Point(shiki5x, shiki5y)
            Dim p6 As New Point(shiki6x, shiki6y)
            Dim p7 As New Point(bx, by)
            Dim myPoints() As Point = {p0, p1, p2, p3, p4, p5, p6, p7}
            ' The same eight-point spline as senho3, drawn with the dashed npen.
            g.DrawCurve(npen, myPoints, 0.2)
        End If

    End Function

End Class
