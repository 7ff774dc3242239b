' Generates randomized inverse-proportion problems 3 to 6 as Japanese question text drawn into a
' shared image, and keeps each problem's answer strings in the shared monkotas array. Each mon
' method clears both picture boxes and records its number in monnum. It then draws values from the
' shared rnd, writes answers to its own monkotas slots (11–14, 15–18, 19–22, 23–24) and lays out
' the question with gyou2. Button7 reads monnum and the matching slots to draw the answers with
' gyou23, so it shows answers for the problem generated last. Button8 composes all six problems
' into one sheet on gc by copying img after each generator runs, and the picture-box click
' handlers copy a displayed image to the clipboard.
Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds problem 3 from a hidden constant a/b with y = a/(bx). Four x values with distinct
    ''' magnitudes give the stated point, question (2)'s x, question (3)'s y and the endpoints of
    ''' question (4)'s range, and the answers go to monkotas(11) to (14).
    ''' </summary>
    Sub mon3()
        Dim ansk(10) As Integer, y2 As Integer, y3 As Integer, y4 As Integer, y5 As String, y6 As String, y7 As String, y8 As String, y9 As Integer, y10 As String, y11 As String, y12 As String
        monnum = 3

        ' Wipes the answer canvas and the 600×600 question area so nothing from the previous
        ' problem remains.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)


        ' a is a multiple of 6 from 6 to 114. The Select below always overwrites b, making it 1
        ' with chance 9 in 11, otherwise 2 or 3.
        Dim a As Integer = rnd.Next(1, 20) * 6
        Dim b As Integer = rnd.Next(1, 4)
        Select Case rnd.Next(0, 11)
            Case 0 To 8
                b = 1
            Case 9
                b = 2
            Case 10
                b = 3
        End Select
        ' Coin flip for the sign of the constant; the first branch leaves a unchanged.
        If rnd.Next(0, 2) < 1 Then a = a Else a = -1 * a
        y2 = a
        y3 = b
        Dim s3 As Integer = 1
        ' Keeps the largest i in 1..100 that divides both values, then divides it out. VB's Mod
        ' gives 0 for exact divisors of negatives too, so a negative y2 reduces the same way; e.g.
        ' a = -36, b = 3 gives s3 = 3, y2 = -12, y3 = 1. The same pattern repeats throughout.
        For i = 1 To 100
            If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
        Next

        ' Both values divide exactly, so assigning the Double result of / back to Integer loses
        ' nothing.
        y2 = y2 / s3
        y3 = y3 / s3

        If y2 < 0 Then y5 = "-" Else y5 = ""
        If y3 = 1 Then
            y7 = y2.ToString
        Else
            y7 = y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
        End If

        ' Answer (1) puts the sign before the # pair and the magnitude inside with x after the
        ' denominator. When the denominator reduces to 1, the next line rewrites it as |num|/x,
        ' e.g. a = -36, b = 3 gives y=-#12/x#.
        monkotas(11) = "y=" & y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "x#"
        If y3 = 1 Then monkotas(11) = "y=" & y5 & "#" & Math.Abs(y2).ToString & "/x#"

        ' Question (2)'s x is a random ±1..30.
        ansk(1) = rnd.Next(1, 31)
        If rnd.Next(0, 2) < 1 Then ansk(1) = ansk(1) Else ansk(1) = -1 * ansk(1)
        ' y at that x is a/(b·x) as a fraction; flipping both signs when the denominator is
        ' negative keeps any minus on the numerator. Example: a = 36, b = 1, x = -8 gives -36/8,
        ' reduced to y=-#9/2#.
        y2 = a
        y3 = b * ansk(1)
        If y3 < 0 Then
            y2 = -1 * y2
            y3 = -1 * y3
        End If
        s3 = 1
        For i = 1 To 100
            If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
        Next
        y2 = y2 / s3
        y3 = y3 / s3

        If y2 < 0 Then y5 = "-" Else y5 = ""
        If y3 = 1 Then
            monkotas(12) = "y=" & y2.ToString
        Else
            monkotas(12) = "y=" & y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
        End If

        ' Question (3): ansk(2) is the answer x, and the y there (y6) appears in the question. The
        ' loop compares magnitudes before the sign is applied, so (2) and (3) never share |x|.
        Do
            ansk(2) = rnd.Next(1, 31)
        Loop Until Math.Abs(ansk(1)) <> ansk(2)
        If rnd.Next(0, 2) < 1 Then ansk(2) = ansk(2) Else ansk(2) = -1 * ansk(2)
        y2 = a
        y3 = b * ansk(2)
        If y3 < 0 Then
            y2 = -1 * y2
            y3 = -1 * y3
        End If
        s3 = 1
        For i = 1 To 100
            If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
        Next
        y2 = y2 / s3
        y3 = y3 / s3

        If y2 < 0 Then y5 = "-" Else y5 = ""
        If y3 = 1 Then
            y6 = "y=" & y2.ToString
        Else
            y6 = "y=" & y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
        End If

        monkotas(13) = "x=" & ansk(2).ToString

        ' x for the point stated in the opening sentence; its magnitude differs from both question
        ' x values, and y8 is y at that x.
        Do
            ansk(3) = rnd.Next(1, 31)
        Loop Until (Math.Abs(ansk(1)) <> ansk(3)) And (Math.Abs(ansk(2)) <> ansk(3))
        If rnd.Next(0, 2) < 1 Then ansk(3) = ansk(3) Else ansk(3) = -1 * ansk(3)
        y2 = a
        y3 = b * ansk(3)
        If y3 < 0 Then
            y2 = -1 * y2
            y3 = -1 * y3
        End If
        s3 = 1
        For i = 1 To 100
            If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
        Next
        y2 = y2 / s3
        y3 = y3 / s3

        If y2 < 0 Then y5 = "-" Else y5 = ""
        If y3 = 1 Then
            y8 = "y=" & y2.ToString
        Else
            y8 = "y=" & y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
        End If

        ' Question (4) takes an x range entirely on one side of zero, so y = a/(bx) is monotonic
        ' over it and the y range is bounded by the values at the two endpoints.
        If rnd.Next(0, 2) < 1 Then

            y9 = rnd.Next(1, 11)
            y2 = a
            y3 = b * y9
            If y3 < 0 Then
                y2 = -1 * y2
                y3 = -1 * y3
            End If
            s3 = 1
            For i = 1 To 100
                If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
            Next
            y2 = y2 / s3
            y3 = y3 / s3

            ' y5 is the sign of y over this range; both x values are positive, so y at y4 shares
            ' it and y11 reuses it.
            If y2 > 0 Then y5 = "" Else y5 = "-"

            If y3 = 1 Then
                y10 = y2.ToString
            Else
                y10 = y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
            End If

            ' y4 = y9 + Next(y9, y9+20) lies in 2·y9..2·y9+19, so y9 < y4 and the x range reads
            ' y9≦x≦y4.
            y4 = y9 + rnd.Next(y9, y9 + 20)
            y2 = a
            y3 = b * y4
            If y3 < 0 Then
                y2 = -1 * y2
                y3 = -1 * y3
            End If
            s3 = 1
            For i = 1 To 100
                If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
            Next
            y2 = y2 / s3
            y3 = y3 / s3

            If y3 = 1 Then
                y11 = y2.ToString
            Else
                y11 = y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
            End If

            y12 = y9.ToString & "≦x≦" & y4.ToString

            ' For a > 0, y falls as x grows, so y at y9 is the upper bound (a = 12, b = 1, x from
            ' 2 to 6 gives 6≧y≧2); for a < 0 the order flips.
            If y5 = "-" Then
                monkotas(14) = y10 & "≦y≦" & y11
            Else
                monkotas(14) = y10 & "≧y≧" & y11
            End If
        Else
            ' Negative branch: y9 is -10..-1, and normalising the negative denominator makes y2 =
            ' -a, so y5 is "-" exactly when a > 0.
            y9 = -1 * rnd.Next(1, 11)
            y2 = a
            y3 = b * y9
            If y3 < 0 Then
                y2 = -1 * y2
                y3 = -1 * y3
            End If
            s3 = 1
            For i = 1 To 100
                If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
            Next
            y2 = y2 / s3
            y3 = y3 / s3
            If y2 > 0 Then y5 = "" Else y5 = "-"

            If y3 = 1 Then
                y10 = y2.ToString
            Else
                y10 = y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
            End If

            ' The positive-branch formula negated: y4 lands in 2·y9-19..2·y9, so y4 < y9; e.g. y9
            ' = -3 gives y4 between -25 and -6.
            y4 = -1 * (y9 * -1 + rnd.Next(y9 * -1, y9 * -1 + 20))
            y2 = a
            y3 = b * y4
            If y3 < 0 Then
                y2 = -1 * y2
                y3 = -1 * y3
            End If
            s3 = 1
            For i = 1 To 100
                If y2 Mod i = 0 And y3 Mod i = 0 Then s3 = i
            Next
            y2 = y2 / s3
            y3 = y3 / s3


            If y3 = 1 Then
                y11 = y2.ToString
            Else
                y11 = y5 & "#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
            End If

            y12 = y4.ToString & "≦x≦" & y9.ToString

            ' With x < 0 and a > 0, y is negative and falls as x rises, so the value at y4 is the
            ' larger bound: a = 6, b = 1, x from -2 to -1 gives -3≧y≧-6.
            If y5 = "-" Then
                monkotas(14) = y11 & "≧y≧" & y10
            Else
                monkotas(14) = y11 & "≦y≦" & y10
            End If
        End If

        ' Reads: "y is inversely proportional to x, and when x = ansk(3), y8. Answer the questions
        ' below."
        Dim txt1 As String = "　yはxに反比例し,x=" & ansk(3).ToString & "のとき，" & y8 & "であった。以下の問いに答えなさい。"

        ' gyou2 takes a position in the question area, the text and a numeric last argument;
        ' labels and question bodies are set in rows 100 apart.
        Call gyou2(0, 0, "３．", 5)
        Call gyou2(30, 0, txt1, 20)

        Call gyou2(20, 100, "(1)", 5)
        Call gyou2(20, 200, "(2)", 5)
        Call gyou2(20, 300, "(3)", 5)
        Call gyou2(20, 400, "(4)", 5)
        Call gyou2(60, 100, "　yをxの式で表しなさい。", 25)
        Call gyou2(60, 200, "  x=" & ansk(1).ToString & "のとき，yの値を求めなさい。", 25)
        Call gyou2(60, 300, "  " & y6 & "のとき，xの値を求めなさい。", 25)
        Call gyou2(60, 400, "  xの変域が" & y12 & "のときのyの変域を求めなさい。", 18)

        PictureBox1.Image = img

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call mon4()
    End Sub
    ''' <summary>
    ''' Builds problem 4: four word problems, each picked from three scenarios, ask for y as a
    ''' formula in x and a ○ where y is inversely proportional to x. The ○ appears in monkotas(15)
    ''' to (18) only for the inversely proportional scenarios.
    ''' </summary>
    Sub mon4()
        Dim ansk(3) As Integer, ent1 As String
        Dim txt1 As String = "", txt2 As String = "", txt3 As String = "", txt4 As String = ""
        Dim a As Integer, b As Integer, c As Integer

        monnum = 4

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 3)
            Case 0
                ansk(1) = rnd.Next(5, 21)
                txt1 = "　三角形の面積が" & ansk(1).ToString & "@cm@^で，底辺がx@cm@，高さがy@cm@"
                ' Triangle area S = xy/2 gives y = 2S/x, hence the doubled numerator; the
                ' parallelogram's S = xy gives y = S/x.
                monkotas(15) = "y=#" & (ansk(1) * 2).ToString & "/x#   ○"
            Case 1
                ansk(1) = rnd.Next(10, 36)
                txt1 = "　平行四辺形の面積が" & ansk(1).ToString & "@cm@^で，底辺がx@cm@，高さがy@cm@"
                monkotas(15) = "y=#" & ansk(1).ToString & "/x#   ○"
            Case 2
                ' Semicircle area grows with x squared, so this answer carries no ○.
                txt1 = "　半径がx@m@の半円の面積y@m@^"
                monkotas(15) = "y=#1/2#πx^"
        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ansk(1) = rnd.Next(1, 6) * 100
                txt2 = "　" & ansk(1).ToString & "Lが入る空の石油タンクに毎分xL入れるとき，満タンになるまでの時間y分"
                monkotas(16) = "y=#" & ansk(1).ToString & "/x#   ○"
            Case 1
                ansk(1) = rnd.Next(10, 60)
                txt2 = "　長さ" & ansk(1).ToString & "@m@のロープをx人で均等に分けるときの一人あたりの長さy@m@"
                monkotas(16) = "y=#" & ansk(1).ToString & "/x#   ○"
            Case 2
                ansk(1) = rnd.Next(2, 6)
                txt2 = "　硬貨の１個の質量が" & ansk(1).ToString & "@g@のとき，硬貨x個の全体の質量y@g@"
                ' Total mass is directly proportional to the coin count, so no ○.
                monkotas(16) = "y=" & ansk(1).ToString & "x"
        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ansk(1) = rnd.Next(80, 150)
                txt3 = "　分速" & ansk(1).ToString & "@m@の速さで進んだとき，x時間で進んだ距離y@m@"
                ' Speed is per minute but time is in hours, so y = 60·v·x; 100 m per minute gives
                ' y=6000x.
                monkotas(17) = "y=" & (ansk(1) * 60).ToString & "x"
            Case 1
                ansk(1) = rnd.Next(8, 15) * 10
                txt3 = "　分速" & ansk(1).ToString & "@m@で進んだとき，x@km@離れたところに着くまでにかかった時間y分"
                ' Minutes to cover x km at v m per minute is 1000x/v. The fraction is reduced by
                ' the largest common divisor up to 200, which covers every v here (80..140); v =
                ' 120 gives divisor 40 and y=#25/3#x.
                a = 1000
                b = ansk(1)
                c = 1
                For j = 1 To 200
                    If a Mod j = 0 And b Mod j = 0 Then c = j
                Next
                a = a / c
                b = b / c
                If b = 1 Then
                    monkotas(17) = "y=" & a.ToString & "x"
                Else
                    monkotas(17) = "y=#" & a.ToString & "/" & b.ToString & "#x"
                End If
            Case 2
                ' Next(10, 11) only returns 10, so the distance is 100 km.
                ansk(1) = rnd.Next(10, 11) * 10
                txt3 = "　距離" & ansk(1).ToString & "@km@を時速x@km@で進んだときの所要時間y時間"
                monkotas(17) = "y=#" & ansk(1).ToString & "/x#  ○"
        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                ansk(1) = rnd.Next(20, 31)
                ansk(2) = rnd.Next(3, 10) * 10
                txt4 = "　歯数" & ansk(1).ToString & "個のA歯車と歯数y個のB歯車がかみ合っている。Aが" & ansk(2).ToString & "回転すると，Bがx回転したとき"
                ' Meshed gears pass equal numbers of teeth: teeth_A·turns_A = y·x, so y =
                ' product/x.
                monkotas(18) = "y=#" & (ansk(1) * ansk(2)).ToString & "/x#  ○"
            Case 1
                ansk(1) = rnd.Next(5, 10)
                ansk(2) = rnd.Next(5, 10)
                txt4 = "　天秤の左側に" & ansk(1).ToString & "@g@を支点から" & ansk(2).ToString & "@cm@に，右側にx@g@支点からy@cm@におもりを吊り下げたら釣り合ったとき"
                ' A balanced beam has equal weight × distance on both sides, so y = (left weight ·
                ' distance)/x.
                monkotas(18) = "y=#" & (ansk(1) * ansk(2)).ToString & "/x#  ○"
            Case 2
                ansk(1) = rnd.Next(20, 31) * 10
                ansk(2) = rnd.Next(15, 31)
                txt4 = "　" & ansk(1).ToString & "ページの本を１日" & ansk(2).ToString & "ページx日間読んだとき，残りのページがyページであったとき"
                ' Remaining pages fall linearly with the days, so no ○.
                monkotas(18) = "y=" & ansk(1).ToString & "-" & ansk(2).ToString & "x"
        End Select
        PictureBox1.Image = img

        ' Reads: "For (1)–(4), express y in terms of x and mark ○ where y is inversely
        ' proportional to x."
        ent1 = "　次の(1)～(4)について，yをxの式で表し，yがxに反比例しているとき○を付けなさい。"
        Call gyou2(0, 0, "４．", 5)
        Call gyou2(30, 0, ent1, 20)
        Call gyou2(20, 120, "(1)", 5)
        Call gyou2(20, 240, "(2)", 5)
        Call gyou2(20, 360, "(3)", 5)
        Call gyou2(20, 480, "(4)", 5)

        Call gyou2(60, 120, txt1, 18)
        Call gyou2(60, 240, txt2, 18)
        Call gyou2(60, 360, txt3, 18)
        Call gyou2(60, 480, txt4, 18)

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call mon5()
    End Sub
    ''' <summary>
    ''' Builds problem 5: a function y = k/x and a point on it with integer coordinates, then that
    ''' point reflected across the y-axis, the x-axis, the origin and y = x, stored in monkotas(19)
    ''' to (22).
    ''' </summary>
    Sub mon5()
        Dim anssk(10) As Integer, A1 As String, A2 As String, A3 As String, A4 As String, a As Integer, b As Integer, c As Integer, d As Integer, A5 As Integer

        monnum = 5

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim s3 As Integer
        Do

            ' a is a multiple of 6 from 6 to 54 and b is 1, 2 or 3, so b divides a and the
            ' reduction leaves d = 1 with c = a/b. A2 therefore takes the #|c|/x# form.
            a = rnd.Next(1, 10) * 6
            b = rnd.Next(1, 4)
            Select Case rnd.Next(0, 11)
                Case 0 To 8
                    b = 1
                Case 9
                    b = 2
                Case 10
                    b = 3
            End Select
            If rnd.Next(0, 2) < 1 Then a = a Else a = -1 * a

            c = a
            d = b
            s3 = 1
            For k = 1 To 100
                If c Mod k = 0 And d Mod k = 0 Then s3 = k
            Next
            c = c / s3
            d = d / s3

            If c < 0 Then A1 = "-" Else A1 = ""
            If d = 1 Then
                A2 = "y=" & A1 & "#" & Math.Abs(c).ToString & "/x#"
            Else
                A2 = "y=" & A1 & "#" & Math.Abs(c).ToString & "/" & d.ToString & "x#"
            End If
            ' A5 is ±1..9; the loop redraws everything until A5 divides c, so the point's y, c/A5,
            ' is an integer.
            A5 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then A5 = -1 * A5
        Loop Until c Mod A5 = 0
        ' Recomputes y = a/(b·A5) with a positive denominator; given the loop condition d ends at
        ' 1 and A4 is the integer y. Example: a = -24, b = 1, A5 = 3 gives A4 = -8.
        c = a
        d = b * A5
        If d < 0 Then
            c = -1 * a
            d = -1 * d
        End If
        s3 = 1
        For k = 1 To 100
            If c Mod k = 0 And d Mod k = 0 Then s3 = k
        Next

        c = c / s3
        d = d / s3

        If c < 0 Then A1 = "-" Else A1 = ""
        If d = 1 Then
            A4 = c.ToString
        Else
            A4 = A1 & "#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
        End If
        ' For the point (A5, y), swapping coordinates reflects across y = x (answer 4) and
        ' negating x reflects across the y-axis (answer 1); the example gives (-8,3) and (-3,-8).
        monkotas(22) = "(" & A4 & "," & A5.ToString & ")"
        monkotas(19) = "(" & (-1 * A5).ToString & "," & A4 & ")"
        ' Negating y yields the x-axis image (A5, -y) and the origin image (-A5, -y), (3,8) and
        ' (-3,8) in the example. The sign prefix is toggled for the fraction form.
        c = -1 * c

        If A1 = "-" Then A1 = "" Else A1 = "-"

        If d = 1 Then
            A4 = c.ToString
        Else
            A4 = A1 & "#" & Math.Abs(c).ToString & "/" & d.ToString & "#"
        End If
        monkotas(20) = "(" & A5.ToString & "," & A4 & ")"
        monkotas(21) = "(" & (-1 * A5).ToString & "," & A4 & ")"


        ' Reads: "For the function A2, answer the following about the point with x = A5."
        A3 = "　関数" & A2 & "で，x=" & A5.ToString & "の座標について以下の問いに答えなさい。"

        Call gyou2(0, 0, "５．", 5)
        Call gyou2(30, 0, A3, 20)

        Call gyou2(20, 100, "(1)", 5)
        Call gyou2(20, 200, "(2)", 5)
        Call gyou2(20, 300, "(3)", 5)
        Call gyou2(20, 400, "(4)", 5)
        Call gyou2(60, 100, "　y軸について対称な座標を求めなさい。", 25)
        Call gyou2(60, 200, "  x軸について対称な座標を求めなさい。", 25)
        Call gyou2(60, 300, "  原点について対称な座標を求めなさい。", 25)
        Call gyou2(60, 400, "  y=xについて対称な座標を求めなさい。", 18)
        PictureBox1.Image = img

    End Sub


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Call mon6()
    End Sub
    ''' <summary>
    ''' Builds problems 6 and 7 on gears: a driven gear's turns equal the driver's teeth × turns
    ''' divided by its own teeth. Answers go to monkotas(23) and (24).
    ''' </summary>
    Sub mon6()
        Dim anssk(10) As Integer

        monnum = 6

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Redraws until B's turns come out whole and the two tooth counts differ; e.g. 24 teeth ×
        ' 5 turns = 120, so B with 20 teeth turns 6 times.
        Do
            anssk(1) = rnd.Next(20, 41)
            anssk(2) = rnd.Next(5, 11)
            anssk(3) = anssk(1) * anssk(2)
            anssk(4) = rnd.Next(10, 30)

        Loop Until anssk(3) Mod anssk(4) = 0 And anssk(1) <> anssk(4)
        monkotas(23) = (anssk(3) / anssk(4)).ToString & "回転"
        Dim A1 As String = "　歯の数が" & anssk(1).ToString & "の歯車Ａと歯の数が" & anssk(4).ToString & "の歯車Ｂがかみ合っています。歯車Ａが" & anssk(2).ToString & "回転する間に歯車Ｂは何回転するか求めなさい。"

        Call gyou2(0, 0, "６．", 5)
        Call gyou2(20, 0, A1, 20)

        Do
            anssk(5) = rnd.Next(20, 41)
            anssk(6) = rnd.Next(5, 11)
            anssk(7) = anssk(5) * anssk(6)
            anssk(8) = rnd.Next(10, 30)

        Loop Until anssk(7) Mod anssk(8) = 0 And anssk(5) <> anssk(8)
        ' The middle gear B (30..79 teeth, distinct from A and C) passes teeth through unchanged.
        ' C's answer therefore uses only A's teeth, A's turns and C's teeth.
        Do
            anssk(9) = rnd.Next(30, 80)
        Loop Until anssk(9) <> anssk(5) And anssk(9) <> anssk(8)
        monkotas(24) = (anssk(7) / anssk(8)).ToString & "回転"

        A1 = "　歯の数が" & anssk(5).ToString & "の歯車Ａと歯の数が" & anssk(9).ToString & "の歯車Ｂがかみ合い，歯車Ｂと歯の数が" & anssk(8).ToString & "の歯車Ｃがかみ合っています。歯車Ａが" & anssk(6).ToString & "回転する間に歯車Ｃは何回転するか求めなさい。"


        Call gyou2(0, 300, "７．", 5)
        Call gyou2(20, 300, A1, 20)
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Opens the form or forms tied to the current problem number. Closing first makes Show bring
    ''' up a fresh default instance; problems 2 and 3 share one case that opens two forms.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1
                Form54.Close()
                Form54.Show()
            Case 2 To 3
                Form56.Close()
                Form56.Show()
                Form55.Close()
                Form55.Show()
            Case 4
                Form57.Close()
                Form57.Show()
            Case 5
                Form58.Close()
                Form58.Show()
            Case 6
                Form59.Close()
                Form59.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the answers for the last generated problem (monnum) into img3. Each case prints the
    ''' problem number, then its monkotas slots in rows about 45–50 px apart.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim gsy As Integer = 0

        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, gsy)
                Call gyou23(0, gsy - 13 + 40, "(1) ア) " & monkotas(1).ToString, 15)
                Call gyou23(0, gsy - 13 + 85, "    イ) " & monkotas(2).ToString, 15)
                Call gyou23(0, gsy - 13 + 130, "    ウ) " & monkotas(3).ToString, 15)
                Call gyou23(0, gsy - 13 + 175, "(2) " & monkotas(4), 15)
                Call gyou23(0, gsy - 13 + 220, "(3) " & monkotas(5), 15)
                Call gyou23(0, gsy - 13 + 265, "(4) " & monkotas(6), 15)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, gsy)
                Call gyou23(0, gsy - 13 + 40, "(1) " & monkotas(7), 15)
                Call gyou23(0, gsy - 13 + 90, "(2) " & monkotas(8), 15)
                Call gyou23(0, gsy - 13 + 140, "(3) " & monkotas(9), 15)
                Call gyou23(0, gsy - 13 + 190, "(4) " & monkotas(10), 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, gsy)
                Call gyou23(0, gsy - 13 + 40, "(1) " & monkotas(11), 15)
                Call gyou23(0, gsy - 13 + 90, "(2) " & monkotas(12), 15)
                Call gyou23(0, gsy - 13 + 140, "(3) " & monkotas(13), 15)
                Call gyou23(0, gsy - 13 + 190, "(4) " & monkotas(14), 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, gsy)
                Call gyou23(0, gsy - 13 + 50, "(1) " & monkotas(15), 15)
                Call gyou23(0, gsy - 13 + 100, "(2) " & monkotas(16), 15)
                Call gyou23(0, gsy - 13 + 150, "(3) " & monkotas(17), 15)
                Call gyou23(0, gsy - 13 + 200, "(4) " & monkotas(18), 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, gsy)
                Call gyou23(0, gsy - 13 + 50, "(1) " & monkotas(19), 15)
                Call gyou23(0, gsy - 13 + 100, "(2) " & monkotas(20), 15)
                Call gyou23(0, gsy - 13 + 150, "(3) " & monkotas(21), 15)
                Call gyou23(0, gsy - 13 + 200, "(4) " & monkotas(22), 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, gsy)
                ' Problems 6 and 7 share one case, with the second answer shifted 120 px down
                ' under its own label.
                Call gyou23(0, gsy - 13 + 50, monkotas(23), 15)
                g3.DrawString("７．", fnt, Brushes.Black, 0, gsy + 120)
                Call gyou23(0, gsy - 13 + 50 + 120, monkotas(24), 15)
        End Select
        PictureBox3.Image = img3

    End Sub

    ''' <summary>
    ''' Each generator redraws img, so its picture is copied into the sheet before the next
    ''' generator runs. Problems 1–3 fill the left column and 4–6 the right, in rows 645 px apart.
    ''' Because mon6 runs last, monnum ends at 6 and Button7 and Button9 then refer to problems 6
    ''' and 7.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click


        比例反比例.Form32.Close()
        比例反比例.Form53.Close()

        ' Clears the whole 1300×1935 sheet so nothing from an earlier sheet remains.
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)
        Dim d1 As Integer = 0

        Call mon1()
        gc.DrawImage(img, 25, d1, 600, 600)
        Call mon4()
        gc.DrawImage(img, 675, d1, 600, 600)

        d1 = d1 + 645

        Call mon2()
        gc.DrawImage(img, 25, d1, 600, 600)
        Call mon5()
        gc.DrawImage(img, 675, d1, 600, 600)

        d1 = d1 + 645

        Call mon3()
        gc.DrawImage(img, 25, d1, 600, 600)
        Call mon6()
        gc.DrawImage(img, 675, d1, 600, 600)
        ' Vertical rule between the two 650-px halves.
        gc.DrawLine(pen1b, 650, 0, 650, 1935)

        比例反比例.Form32.PictureBox1.Image = canvas
        比例反比例.Form32.Show()
        比例反比例.Form53.Show()


    End Sub

    ''' <summary>
    ''' Closing this form also closes every auxiliary form it can open.
    ''' </summary>
    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        比例反比例.Form32.Close()
        比例反比例.Form53.Close()
        比例反比例.Form54.Close()
        比例反比例.Form55.Close()
        比例反比例.Form56.Close()
        比例反比例.Form57.Close()
        比例反比例.Form58.Close()
        比例反比例.Form59.Close()
    End Sub


    ''' <summary>
    ''' Asks for confirmation before copying the question image.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim dr As DialogResult

        dr = MessageBox.Show("クリックボードにコピーしますか？", "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information)
        If dr = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub


    ''' <summary>
    ''' Same flow as the question-image handler, applied to the answer image.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim dr As DialogResult

        dr = MessageBox.Show("クリックボードにコピーしますか？", "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Information)
        If dr = DialogResult.Yes Then
            With PictureBox3
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
