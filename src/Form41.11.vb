' Generates a worksheet of graph-drawing questions for linear functions y = (a/b)x. It shows them
' on this form and on preview forms. mon4, mon5 and mon6 each pick a random slope, reduce it, and
' retry until the question text in monkotas differs from the earlier questions. Each then redraws
' an empty grid and an x table, draws the line on a second grid, and records monnum so Button7 can
' show the matching answer image. The procedures share img2, monkotas and the drawing surfaces, so
' a caller must copy img2 before the next call. Button8 does this for all six questions in order
' and builds a two-column sheet for Form32.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds question 4. It redraws the empty grid through g2 and g and writes the x row of the
    ''' table through g4. It then picks a slope tal/son whose text differs from questions 1 to 3,
    ''' draws y = (tal/son)x through pg, copies pic through gc4, and writes the sentence with gyou2.
    ''' </summary>
    Sub mon4()  '1ページ目を構成する手順（1問分）
        monnum = 4
        ' x2 and y2 shift the whole grid. The axes are drawn at 300 + x2 and 320 + y2, so these
        ' values put the origin at (325, 348).
        Dim x2 As Integer = 25
        Dim y2 As Integer = 28

        ' Only indices 5 and 6 are used, holding the two end coordinates of the drawn line.
        Dim gpat(6) As Integer  '直線の座標を記録する場所

        Dim pen As New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot  'ペンを点線にする

        ' Blanks whatever Button7 last drew for a previous question.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)   '白い四角を描いて前に描いたものを消す
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す

        For i As Integer = 0 To 20
            g2.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            g2.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next

        g2.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        g2.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く

        ' The 5 and -5 labels sit about five cells (125 px) from the origin. For example, the x
        ' label at 415 + x2 is 10 px left of 425 + x2, which is the point x = 5.
        g2.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        g2.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        g2.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        g2.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        g2.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く
        ' Copies img2 through g offset by -20 on both axes, so the grid moves 20 px up and left.
        g.DrawImage(img2, -20, -20, 600, 600)

        'ここから「変化の様子を式に」の部分
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)     '表の部分を白で塗る
        ' Rules at y 1, 40 and 100 split the table into an x row and a y row. The vertical rule at
        ' x 54 separates the row labels from the values.
        g4.DrawLine(pen2b, 25, 1, 585, 1)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 40, 585, 40)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 100, 585, 100)      '黒の線を描く
        g4.DrawLine(pen2b, 54, 0, 54, 100)      '黒の線を描く
        Dim hh12 As Integer = 1     '文字列をどの高さに描くかを表す変数
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hh12) 'xを縦位置hh12の位置に描く
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hh12)     'yを縦位置hh12の位置に描く
        hh12 = 6   '文字を描く高さを6に

        Dim ten As Integer = rnd.Next(1, 2 + 1)     'xの増加値を1から2までの乱数で決める
        ' The nine x values are (i - 4) * ten. With ten = 2 they are -8, -6, -4, -2, 0, 2, 4, 6,
        ' 8, in columns 60 px apart starting at 65. The y row gets no values.
        For i As Integer = 0 To 3
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i, hh12)
        Next
        ' From i = 4 on, the values have no minus sign and are drawn 8 px further right. For
        ' example, 0 lands at 65 + 240 + 8 = 313.
        For i As Integer = 4 To 8
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, hh12)
        Next

        Dim x, y As Integer   '約分後の比の分子と分母
        Dim tal As Integer   'yの増加量
        Dim son As Integer    '約分前の線形関数の比
        Dim maxson As Integer   '約分する数
        Dim vp As String
        Dim kotaps As String   '１問の場合の小問の文字列
        Dim s As Integer
        ' Keeps tal unreduced for drawing, while x and y hold the reduced fraction for the text.
        ' The loop ends once tal * 4 * ten / son, the y value at the largest table x, is below 100
        ' and the text differs from monkotas 1, 5 and 9. For example, tal = 10, son = 1, ten = 2
        ' gives 80.
        Do
            tal = rnd.Next(1, 10 + 1)       'yの増加量を1から10までの整数乱数で決める
            son = rnd.Next(1, 5 + 1)        '約分前の線形関数の比を1から5の範囲で決める
            ' rnd.Next(0, 2) returns 0 or 1, so tal is negated about half the time. tal is never
            ' 0, because it starts in 1 to 10.
            If rnd.Next(0, 2) < 1 Then
                tal = tal
            Else
                tal = -1 * tal
            End If
            x = tal
            y = son

            ' maxson ends as the largest s in 1 to 16 dividing both numbers, which is their
            ' greatest common divisor since son is at most 5. VB's Mod also gives 0 for negative
            ' multiples, e.g. -6 Mod 2 = 0.
            maxson = 1
            For s = 1 To 16
                If x Mod s = 0 And y Mod s = 0 Then
                    maxson = s
                End If
            Next

            ' The / operator returns a Double, but the result is exact because maxson divides both
            ' numbers. Storing it back in an Integer therefore loses nothing. Example: tal = -6,
            ' son = 4 gives maxson = 2, x = -3, y = 2.
            x = x / maxson     'xを約分する
            y = y / maxson     'yを約分する
            ' vp carries the sign separately, so the fraction between the # marks is written from
            ' Math.Abs(x).
            If Not x < 0 Then
                vp = ""
            Else
                vp = "-"
            End If

            ' For tal = -6, son = 4 this yields y=-#3/2#x. The same monkotas(13) text is compared
            ' by later questions and printed by Button8.
            monkotas(13) = "y=" & vp & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#x"
            ' Slopes of 1 and -1 are written without a fraction. For example, tal = 3, son = 3
            ' reduces to y=x.
            If y = 1 And x = 1 Then monkotas(13) = "y=x"
            If y = 1 And x = -1 Then monkotas(13) = "y=-x"
        Loop Until tal * 4 * ten / son < 100 And monkotas(13) <> monkotas(1) And monkotas(13) <> monkotas(5) And monkotas(13) <> monkotas(9)


        ' The second grid uses x2 = -45 and y2 = -35, putting its origin at (255, 285).
        x2 = -45
        y2 = -35

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        For i As Integer = 0 To 20
            pg.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            pg.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next
        pg.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        pg.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く
        pg.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        pg.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        pg.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        pg.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        pg.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く

        ' Uses the unreduced tal / son, which is the same slope. If its size is below 1, the line
        ' is cut at the left and right edges (x = -10 and 10); otherwise it is cut at the top and
        ' bottom (y = 10 and -10). Either way, both ends stay on the grid.
        If Math.Abs(tal / son) < 1 Then
            ' At x = -10 the value is -10 * tal / son units of 25 px, and screen y grows downward,
            ' so the pixel is origin + 250 * tal / son. Example tal = 1, son = 2: 285 + 125 = 410
            ' on the left and 285 - 125 = 160 on the right.
            gpat(5) = 10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, 50 + x2, gpat(5), 550 + x2, gpat(6))    '直線を描く
        Else
            ' Here the ends are where y = 10 and y = -10, at x = ±10 * son / tal. Example tal =
            ' -6, son = 4: -166.67 + 255 is stored as 88 at the top, and 166.67 + 255 as 422 at
            ' the bottom.
            gpat(5) = 10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, gpat(5), 70 + y2, gpat(6), 570 + y2)    '直線を描く
        End If

        ' Copies pic through gc4 once the line is drawn. mon5 and mon6 use gc5 and gc6 here
        ' instead.
        gc4.DrawImage(pic, 0, 0, 600, 600)

        ' Points PictureBox1 at img so the refreshed drawing is displayed.
        PictureBox1.Image = img
        kotaps = "　関数" & monkotas(13) & "のグラフを書きなさい。"

        gyou2(0, 0, "４．", 5)
        gyou2(20, 0, kotaps, 20)

        ' pen is created on each call, so it is disposed here. The shared pen2b and pen3b are left
        ' alone.
        pen.Dispose()
    End Sub


    ''' <summary>
    ''' Same steps as mon4 for question 5. It stores the text in monkotas(17), copies pic through
    ''' gc5, and rejects texts equal to any of questions 1 to 4.
    ''' </summary>
    Sub mon5()  '1ページ目を構成する手順（1問分）
        monnum = 5
        Dim x2 As Integer = 25
        Dim y2 As Integer = 28

        Dim gpat(6) As Integer  '直線の座標を記録する場所

        Dim pen As New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot  'ペンを点線にする

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)   '白い四角を描いて前に描いたものを消す
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す

        For i As Integer = 0 To 20
            g2.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            g2.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next

        g2.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        g2.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く

        g2.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        g2.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        g2.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        g2.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        g2.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く
        g.DrawImage(img2, -20, -20, 600, 600)

        'ここから「変化の様子を式に」の部分
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)     '表の部分を白で塗る
        g4.DrawLine(pen2b, 25, 1, 585, 1)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 40, 585, 40)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 100, 585, 100)      '黒の線を描く
        g4.DrawLine(pen2b, 54, 0, 54, 100)      '黒の線を描く
        Dim hh12 As Integer = 1     '文字列をどの高さに描くかを表す変数
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hh12) 'xを縦位置hh12の位置に描く
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hh12)     'yを縦位置hh12の位置に描く
        hh12 = 6   '文字を描く高さを6に

        ' ten is drawn afresh, so question 5's table can use a different step from question 4's.
        Dim ten As Integer = rnd.Next(1, 2 + 1)     'xの増加値を1から2までの乱数で決める
        For i As Integer = 0 To 3
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i, hh12)
        Next
        For i As Integer = 4 To 8
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, hh12)
        Next

        Dim x, y As Integer   '約分後の比の分子と分母
        Dim tal As Integer   'yの増加量
        Dim son As Integer    '約分前の線形関数の比
        Dim maxson As Integer   '約分する数
        Dim vp As String
        Dim kotaps As String   '１問の場合の小問の文字列
        Dim s As Integer
        ' The loop condition adds monkotas(13) to the comparisons. Button8 runs mon4 before mon5,
        ' so the check sees the freshly generated question 4.
        Do
            tal = rnd.Next(1, 10 + 1)       'yの増加量を1から10までの整数乱数で決める
            son = rnd.Next(1, 5 + 1)        '約分前の線形関数の比を1から5の範囲で決める
            If rnd.Next(0, 2) < 1 Then
                tal = tal
            Else
                tal = -1 * tal
            End If
            x = tal
            y = son

            maxson = 1
            For s = 1 To 16
                If x Mod s = 0 And y Mod s = 0 Then
                    maxson = s
                End If
            Next

            x = x / maxson     'xを約分する
            y = y / maxson     'yを約分する
            If Not x < 0 Then
                vp = ""
            Else
                vp = "-"
            End If

            monkotas(17) = "y=" & vp & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#x"
            If y = 1 And x = 1 Then monkotas(17) = "y=x"
            If y = 1 And x = -1 Then monkotas(17) = "y=-x"
        Loop Until tal * 4 * ten / son < 100 And monkotas(17) <> monkotas(1) And monkotas(17) <> monkotas(5) And monkotas(17) <> monkotas(9) And monkotas(17) <> monkotas(13)


        x2 = -45
        y2 = -35

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        For i As Integer = 0 To 20
            pg.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            pg.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next
        pg.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        pg.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く
        pg.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        pg.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        pg.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        pg.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        pg.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く

        ' Same edge choice as mon4. For tal = 2, son = 5 the slope 0.4 runs edge to edge
        ' horizontally, with ends at 285 + 100 = 385 and 285 - 100 = 185.
        If Math.Abs(tal / son) < 1 Then
            gpat(5) = 10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, 50 + x2, gpat(5), 550 + x2, gpat(6))    '直線を描く
        Else
            gpat(5) = 10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, gpat(5), 70 + y2, gpat(6), 570 + y2)    '直線を描く
        End If

        ' gc5 receives this question's copy of pic.
        gc5.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img
        kotaps = "　関数" & monkotas(17) & "のグラフを書きなさい。"

        gyou2(0, 0, "５．", 5)
        gyou2(20, 0, kotaps, 20)

        pen.Dispose()
    End Sub


    ''' <summary>
    ''' Question 6 repeats the same steps with monkotas(21) and gc6. Its retry loop only requires
    ''' the text to differ from all five earlier questions; it has no test against 100.
    ''' </summary>
    Sub mon6()  '1ページ目を構成する手順（1問分）
        monnum = 6
        Dim x2 As Integer = 25
        Dim y2 As Integer = 28

        Dim gpat(6) As Integer  '直線の座標を記録する場所

        Dim pen As New Pen(Color.Black, 1)
        pen.DashStyle = Drawing2D.DashStyle.Dot  'ペンを点線にする

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)   '白い四角を描いて前に描いたものを消す
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す

        For i As Integer = 0 To 20
            g2.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            g2.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next

        g2.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        g2.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く

        g2.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        g2.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        g2.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        g2.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        g2.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        g2.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く
        g.DrawImage(img2, -20, -20, 600, 600)

        'ここから「変化の様子を式に」の部分
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)     '表の部分を白で塗る
        g4.DrawLine(pen2b, 25, 1, 585, 1)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 40, 585, 40)      '黒の線を描く
        g4.DrawLine(pen2b, 25, 100, 585, 100)      '黒の線を描く
        g4.DrawLine(pen2b, 54, 0, 54, 100)      '黒の線を描く
        Dim hh12 As Integer = 1     '文字列をどの高さに描くかを表す変数
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - hh12) 'xを縦位置hh12の位置に描く
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - hh12)     'yを縦位置hh12の位置に描く
        hh12 = 6   '文字を描く高さを6に

        Dim ten As Integer = rnd.Next(1, 2 + 1)     'xの増加値を1から2までの乱数で決める
        For i As Integer = 0 To 3
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i, hh12)
        Next
        For i As Integer = 4 To 8
            g4.DrawString(((i - 4) * ten).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, hh12)
        Next

        Dim x, y As Integer   '約分後の比の分子と分母
        Dim tal As Integer   'yの増加量
        Dim son As Integer    '約分前の線形関数の比
        Dim maxson As Integer   '約分する数
        Dim vp As String
        Dim kotaps As String   '１問の場合の小問の文字列
        Dim s As Integer
        ' Only distinctness ends this loop. With ten sizes, two signs and five values of son, far
        ' more than five distinct texts are possible.
        Do
            tal = rnd.Next(1, 10 + 1)       'yの増加量を1から10までの整数乱数で決める
            son = rnd.Next(1, 5 + 1)        '約分前の線形関数の比を1から5の範囲で決める
            If rnd.Next(0, 2) < 1 Then
                tal = tal
            Else
                tal = -1 * tal
            End If
            x = tal
            y = son

            maxson = 1
            For s = 1 To 16
                If x Mod s = 0 And y Mod s = 0 Then
                    maxson = s
                End If
            Next

            x = x / maxson     'xを約分する
            y = y / maxson     'yを約分する
            If Not x < 0 Then
                vp = ""
            Else
                vp = "-"
            End If

            monkotas(21) = "y=" & vp & "#" & Math.Abs(x).ToString & "/" & y.ToString & "#x"
            If y = 1 And x = 1 Then monkotas(21) = "y=x"
            If y = 1 And x = -1 Then monkotas(21) = "y=-x"
        Loop Until monkotas(21) <> monkotas(1) And monkotas(21) <> monkotas(5) And monkotas(21) <> monkotas(9) And monkotas(21) <> monkotas(13) And monkotas(21) <> monkotas(17)


        x2 = -45
        y2 = -35

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)   '白い四角を描いて前に描いたものを消す
        For i As Integer = 0 To 20
            pg.DrawLine(pen, 50 + x2, 70 + i * 25 + y2, 550 + x2, 70 + i * 25 + y2) '横方向の点線を引く
            pg.DrawLine(pen, 50 + x2 + i * 25, 70 + y2, 50 + i * 25 + x2, 570 + y2) '縦方向の点線を引く
        Next
        pg.DrawLine(pen3b, 50 + x2, 320 + y2, 550 + x2, 320 + y2) '横軸の太線を引く
        pg.DrawLine(pen3b, 50 + x2 + 250, 70 + y2, 300 + x2, 570 + y2) '縦軸の太線を引く
        pg.DrawString("5", fntg, Brushes.Black, 280 + x2, 183 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 270 + x2, 433 + y2) ' - 5と書く
        pg.DrawString("5", fntg, Brushes.Black, 415 + x2, 324 + y2) '５と書く
        pg.DrawString("-5", fntg, Brushes.Black, 161 + x2, 324 + y2) '-5と書く
        pg.DrawString("O", fntg, Brushes.Black, 280 + x2, 324 + y2) 'Oと書く
        pg.DrawString("x", fntge, Brushes.Black, 553 + x2, 306 + y2) 'xと書く
        pg.DrawString("y", fntge, Brushes.Black, 293 + x2, 45 + y2) 'yと書く

        ' A slope of exactly 1 or -1 goes to the top-and-bottom branch. There, 10 * son * 25 / tal
        ' = ±250, so the line meets the corners, e.g. 250 + 255 = 505, the right edge.
        If Math.Abs(tal / son) < 1 Then
            gpat(5) = 10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * tal * 25 / son + 70 + y2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, 50 + x2, gpat(5), 550 + x2, gpat(6))    '直線を描く
        Else
            gpat(5) = 10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            gpat(6) = -10 * son * 25 / tal + 50 + x2 + 250  '直線の端点の座標を計算する
            pg.DrawLine(pen2b, gpat(5), 70 + y2, gpat(6), 570 + y2)    '直線を描く
        End If

        gc6.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img
        kotaps = "　関数" & monkotas(21) & "のグラフを書きなさい。"

        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, kotaps, 20)

        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Regenerates question 5 only. Its text is still checked against the stored monkotas of
    ''' questions 1 to 4.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub

    ''' <summary>
    ''' Regenerates question 6 alone, again checked against the five stored texts.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub

    ''' <summary>
    ''' Closes and then shows Form15 and Form34, one after the other.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form15.Close()
        Form15.Show()
        Form34.Close()
        Form34.Show()
    End Sub

    ''' <summary>
    ''' Shows the answer image for the question last built, chosen by monnum. Any value outside 1 to
    ''' 6 leaves PictureBox3 blank after the clear.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click    '「小問画像表示」ボタンを押した時の手順
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)   '白い四角を描いて前に描いたものを消す
        Select Case monnum   'monnumの値に場合分けする
            Case 1  'monnumが1なら
                g3.DrawString("１．", fnt, Brushes.Black, 0, 0)   '「１．」と書く
                g3.DrawImage(kotacan1, 0, 30, 300, 300)       '小問の模範解答をpicture3に描く
            Case 2  'monnumが2なら
                g3.DrawString("２．", fnt, Brushes.Black, 0, 0)   '「２．」と書く
                g3.DrawImage(kotacan2, 2, 30, 300, 300)       '小問の模範解答をpicture3に描く
            Case 3  'monnumが3なら
                g3.DrawString("３．", fnt, Brushes.Black, 0, 0)   '「３．」と書く
                g3.DrawImage(kotacan3, 0, 30, 300, 300)       '小問の模範解答をpicture3に描く
            Case 4  'monnumが4なら
                g3.DrawString("４．", fnt, Brushes.Black, 0, 0)   '「４．」と書く
                g3.DrawImage(kotacan4, 0, 30, 300, 300)       '小問の模範解答をpicture3に描く
            Case 5  'monnumが5なら
                g3.DrawString("５．", fnt, Brushes.Black, 0, 0)   '「５．」と書く
                g3.DrawImage(kotacan5, 0, 30, 300, 300)       '小問の模範解答をpicture3に描く
            Case 6  'monnumが6なら
                g3.DrawString("６．", fnt, Brushes.Black, 0, 0)   '「６．」と書く
                g3.DrawImage(kotacan6, 0, 30, 300, 300)       '小問の模範解答をpicture3に描く
        End Select
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' Builds the full sheet on a 1300 x 1935 canvas. Questions 1 to 3 go in the left column and 4
    ''' to 6 at sx = 675, and the result is shown in Form32.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click   'プレビューボタンを押した時の手順
        ' This uses the same close-then-show pattern for the preview windows, and the image is
        ' assigned to Form32's PictureBox1 on the instance that is shown afterwards.
        Form32.Close()
        Form43.Close()
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)
        gyouc(0, 0, "　それぞれの関数のグラフを書きなさい。", 60) '問題文を描く
        Dim gy As Integer = 15  '今書こうとしている問題の上の座標を表す変数

        ' Each monN call overwrites img2, so its image is copied onto the sheet before the next
        ' call. Calling them in order 1 to 6 also lets each later question avoid the texts of the
        ' earlier ones.
        mon1()  '1番の画像を得る
        gc.DrawImage(img2, 0, 40 + gy, 600, 600)    '1番の画像を描く
        gyouc(0, 50 + gy, "１．" & monkotas(1), 10) '1番の小問の問題文を描く

        ' Rows start at gy = 15, 665 and 1290, placing the images at 55, 705 and 1330. The last
        ' image ends at 1930, inside the 1935-high canvas.
        gy = 40 + 25 + 600 '今書こうとしている問題の上の座標を表す変数
        mon2()  '2番の画像を得る
        gc.DrawImage(img2, 0, 40 + gy, 600, 600)    '2番の画像を描く
        gyouc(0, 50 + gy, "２．" & monkotas(5), 10) '2番の小問の問題文を描く

        gy = 40 + 25 + 600 + 25 + 600 '今書こうとしている問題の上の座標を表す変数
        mon3()  '3番の画像を得る
        gc.DrawImage(img2, 0, 40 + gy, 600, 600)    '3番の画像を描く
        gyouc(0, 50 + gy, "３．" & monkotas(9), 10) '3番の小問の問題文を描く

        ' sx = 675 starts the right column 25 px past the centre line at 650.
        Dim sx As Integer = 675
        gy = 15  '今書こうとしている問題の上の座標を表す変数
        mon4()  '4番の画像を得る
        gc.DrawImage(img2, sx, 40 + gy, 600, 600)    '4番の画像を描く
        gyouc(sx, 50 + gy, "４．" & monkotas(13), 10) '4番の小問の問題文を描く

        gy = 40 + 25 + 600 '今書こうとしている問題の上の座標を表す変数
        mon5()  '5番の画像を得る
        gc.DrawImage(img2, sx, 40 + gy, 600, 600)    '5番の画像を描く
        gyouc(sx, 50 + gy, "５．" & monkotas(17), 10) '5番の小問の問題文を描く

        gy = 40 + 25 + 600 + 25 + 600 '今書こうとしている問題の上の座標を表す変数
        mon6()  '6番の画像を得る
        gc.DrawImage(img2, sx, 40 + gy, 600, 600)    '6番の画像を描く
        gyouc(sx, 50 + gy, "６．" & monkotas(21), 10) '6番の小問の問題文を描く

        ' 1300 \ 2 is integer division, giving x = 650.
        gc.DrawLine(pen1b, 1300 \ 2, 50, 1300 \ 2, 1935)  'シートの中央に線を引く

        Form32.PictureBox1.Image = canvas

        Form32.Show()
        Form43.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes the four companion forms that its buttons open.
    ''' </summary>
    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form32.Close()
        Form43.Close()
        Form15.Close()
        Form34.Close()
    End Sub

    ''' <summary>
    ''' Copies PictureBox1's image to the clipboard only after a Yes answer. Passing True to
    ''' SetDataObject keeps the data on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
MessageBoxButtons.YesNo,
MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If result = DialogResult.Yes Then
            'はいボタンがクリックされたとき
            With PictureBox1
                If .Image Is Nothing Then

                Else
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Same confirmation and copy as for PictureBox1, applied to the answer image shown in
    ''' PictureBox3.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
MessageBoxButtons.YesNo,
MessageBoxIcon.Information)

        '何が選択されたか調べる 
        If result = DialogResult.Yes Then
            'はいボタンがクリックされたとき
            With PictureBox3
                If .Image Is Nothing Then

                Else
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
