' Generates problem 6 of an inverse-proportion worksheet and handles the form's buttons and
' picture-box clicks. mon6 picks a random constant, fills a nine-column x/y table with three
' blanks marked ア, イ and ウ, stores the answer strings in monkotas, and passes the constant to
' graphwrite on a second grid drawn on pg. It sets monnum so that Button7 later shows this
' problem's answer. Button8 calls mon1 through mon6 in turn and copies the shared img2 and img4
' bitmaps after each call onto a two-column sheet for Form62. The picture-box clicks copy the
' shown image to the clipboard after a Yes/No prompt.
Imports System.Math
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws through shared Graphics objects (g, g2, g3, g4, g44, pg) and writes monkotas slots 1–4
    ''' and 30. With sy=25 and my=28, the grid square starts at pixel (75, 98).
    ''' </summary>
    Public Sub mon6()
        Dim sy As Integer = 25
        Dim my As Integer = 28
        ' Button7_Click reads monnum, so this value makes it show kotacan6 and g4can6 as the
        ' answer.
        monnum = 6
        ' Slots 1–3 end up holding the three blanked column indexes in ascending order, and slot 4
        ' serves only as the swap temporary.
        Dim kotawari(6) As Integer
        Dim moni As Integer
        Dim moj, lmj, lmjn As Integer
        Dim monvw As String
        ' A dotted one-pixel pen is used for the grid lines; the axes use pen3b instead.
        Dim penl As New Pen(Color.Black, 1): penl.DashStyle = Drawing2D.DashStyle.Dot
        ' Clears the answer panel so that an earlier problem's answer does not stay visible next
        ' to the new question.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        g2.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Twenty-one lines each way at 25-pixel spacing make a 20×20 grid, one cell per unit from
        ' -10 to 10 on both axes.
        For i As Integer = 0 To 20
            g2.DrawLine(penl, 50 + sy, 70 + i * 25 + my, 550 + sy, 70 + i * 25 + my)
            g2.DrawLine(penl, 50 + sy + i * 25, 70 + my, 50 + i * 25 + sy, 570 + my)
        Next
        ' The axes sit on the eleventh line in each direction (offset 250), so the origin is at
        ' (300+sy, 320+my), and the 5 and -5 labels are placed about five cells from it.
        g2.DrawLine(pen3b, 50 + sy, 270 + 50 + my, 550 + sy, 270 + 50 + my)
        g2.DrawLine(pen3b, 50 + sy + 250, 70 + my, 50 + 250 + sy, 570 + my)
        g2.DrawString("5", fntg, Brushes.Black, 280 + sy, 133 + 50 + my)
        g2.DrawString("-5", fntg, Brushes.Black, 270 + sy, 433 + my)
        g2.DrawString("5", fntg, Brushes.Black, 270 + 145 + sy, 320 + 4 + my)
        g2.DrawString("-5", fntg, Brushes.Black, 160 + 1 + sy, 320 + 4 + my)
        g2.DrawString("O", fntg, Brushes.Black, 280 + sy, 320 + 4 + my)
        g2.DrawString("x", fntge, Brushes.Black, 550 + 3 + sy, 300 + 6 + my)
        g2.DrawString("y", fntge, Brushes.Black, 290 + 3 + sy, 42 + 3 + my)
        ' The blank grid from img2 is scaled to 400×400 onto the question image; the answer graph
        ' is drawn separately on pg further down.
        g.DrawImage(img2, 100, 160, 400, 400)

        ' The table strip is 600×102 pixels: a top rule, a rule at y=40 between the x and y rows,
        ' a bottom rule, and a divider at x=54 after the row labels.
        g4.FillRectangle(Brushes.White, 0, 0, 600, 102)
        g4.DrawLine(pen2b, 25, 1, 25 + 560, 1)
        g4.DrawLine(pen2b, 25, 40, 25 + 560, 40)
        g4.DrawLine(pen2b, 25, 100, 25 + 560, 100)
        g4.DrawLine(pen2b, 54, 0, 54, 0 + 100)
        lmj = 1
        g4.DrawString("x", fntcc, Brushes.Black, 28, 0 - lmj)
        g4.DrawString("y", fntcc, Brushes.Black, 28, 50 - lmj)
        Dim m As Integer
        m = 6
        ' lmjn is 1 or 2 and sets the step between x values, so the header reads -4…4 or -8…8.
        lmjn = rnd.Next(1, 2 + 1)
        ' Negative x headers start at 65+60*i; the non-negative ones in the next loop get 8 extra
        ' pixels because they have no minus sign.
        For i As Integer = 0 To 3
            g4.DrawString(((i - 4) * lmjn).ToString, fnt, Brushes.Black, 65 + 60 * i, m)
        Next
        For i As Integer = 4 To 8
            g4.DrawString(((i - 4) * lmjn).ToString, fnt, Brushes.Black, 65 + 60 * i + 8, m)
        Next
' Re-entry point: the constant is drawn again until its text differs from every one of monkotas
' slots 25–29.
Dai6onetuban:
        Dim ms As Integer
        Dim mjo, seigo, monn, monn2, gcd As Integer
        ' ms, the numerator of the constant, is one of 20 listed values between 1 and 32, each
        ' with the same chance.
        Select Case rnd.Next(0, 19 + 1)
            Case = 0
                ms = 1
            Case = 1
                ms = 2
            Case = 2
                ms = 3
            Case = 3
                ms = 4
            Case = 4
                ms = 5
            Case = 5
                ms = 6
            Case = 6
                ms = 8
            Case = 7
                ms = 9
            Case = 8
                ms = 10
            Case = 9
                ms = 12
            Case = 10
                ms = 15
            Case = 11
                ms = 16
            Case = 12
                ms = 18
            Case = 13
                ms = 20
            Case = 14
                ms = 21
            Case = 15
                ms = 24
            Case = 16
                ms = 25
            Case = 17
                ms = 27
            Case = 18
                ms = 30
            Case = 19
                ms = 32
        End Select
        mjo = rnd.Next(1, 3 + 1)
        ' The denominator mjo is decided by seigo: 9 of the 11 outcomes give 1, so the constant is
        ' usually an integer; 9 gives 2 and 10 gives 3.
        seigo = rnd.Next(0, 10 + 1)
        Select Case seigo
            Case 0 To 8
                mjo = 1
            Case = 9
                mjo = 2
            Case = 10
                mjo = 3
        End Select
        ' The constant is made negative half of the time.
        If rnd.Next(0, 1 + 1) < 1 Then
            ms = ms
        Else
            ms = -1 * ms
        End If
        ' Keeps the largest i up to 32 that divides both values, which puts ms/mjo in lowest
        ' terms; for example, ms=-6 and mjo=3 give gcd 3 and then -2 over 1. VB's Mod gives 0 for
        ' divisors of a negative ms too, and because the division is exact, the Double from /
        ' converts back to the same integer.
        gcd = 1
        For i As Integer = 1 To 32
            If ms Mod i = 0 And mjo Mod i = 0 Then
                gcd = i
            End If
        Next
        ms = ms / gcd
        mjo = mjo / gcd
        ' The reduced pair, stored as text "ms,mjo", is the value compared against the other slots
        ' to avoid repeating a constant.
        monkotas(30) = ms.ToString + "," + mjo.ToString
        If monkotas(30) = monkotas(26) Or monkotas(30) = monkotas(25) Or monkotas(30) = monkotas(27) Or monkotas(30) = monkotas(28) Or monkotas(30) = monkotas(29) Then
            GoTo Dai6onetuban
        End If
        ' Fills the y row. Column i holds x=(i-4)*lmjn and y=ms/(mjo*x), kept as numerator moni
        ' over denominator moj. Column 4, where x=0, is skipped and gets a slash instead.
        For i As Integer = 0 To 8
            If i = 4 Then
            Else
                moni = ms
                moj = mjo * (i - 4) * lmjn
                ' Moves the sign to the numerator so the denominator is always positive.
                If moj < 0 Then
                    moni = -1 * moni
                    moj = -1 * moj
                End If
                ' Reduces the fraction. Example: ms=-6, mjo=1, lmjn=2 and i=0 give x=-8 and
                ' moj=-8. The sign flip makes moni=6 and moj=8, the gcd is 2, and the cell shows
                ' 3/4.
                gcd = 1
                For i2 As Integer = 1 To 16
                    If moni Mod i2 = 0 And moj Mod i2 = 0 Then
                        gcd = i2
                    End If
                Next
                moni = moni / gcd
                moj = moj / gcd
            End If
            Select Case i
                Case 0 To 3
                    ' A denominator of 1 is drawn as a plain integer, moved 8 pixels left for each
                    ' character beyond the first.
                    If moj = 1 Then
                        Select Case moni.ToString.Length
                            Case = 1
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + m)
                            Case = 2
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + m)
                            Case = 3
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + m)
                            Case = 4
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + m)
                        End Select
                    Else
                        ' monn2 is the wider of numerator and denominator in characters, with the
                        ' minus sign counted on the denominator side. For -3/4, monn is 2 and
                        ' moni's text "-3" is also 2 long, so monn2=2 and the text shifts 8
                        ' pixels.
                        If moni < 0 Then
                            monn = moj.ToString.Length + 1
                            monn2 = moj.ToString.Length + 1
                        Else
                            monn = moj.ToString.Length
                        End If
                        If moni.ToString.Length > monn Then
                            monn2 = moni.ToString.Length
                        Else
                            monn2 = monn
                        End If
                        If moni >= 0 Then
                            monvw = ""
                        Else
                            monvw = "-"
                        End If
                        ' Fractions are passed to gyou4 with the sign in front and the digits
                        ' wrapped in #…#, the same markup used for the answer strings in monkotas.
                        Select Case monn2
                            Case = 1
                                gyou4(65 + 60 * i + 8, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 2
                                gyou4(65 + 60 * i + 8 - 8, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 3
                                gyou4(65 + 60 * i + 8 - 16, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 4
                                gyou4(65 + 60 * i + 8 - 24, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                        End Select
                    End If
                Case = 4
                    ' y is undefined at x=0 under inverse proportion, so this cell gets a slash.
                    g4.DrawString("/", fnt, Brushes.Black, 313, 50 + m)


                ' The right-hand columns repeat the left-hand drawing with the same offsets.
                Case 5 To 8
                    If moj = 1 Then
                        Select Case moni.ToString.Length
                            Case = 1
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8, 50 + m)
                            Case = 2
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 8, 50 + m)
                            Case = 3
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 16, 50 + m)
                            Case = 4
                                g4.DrawString(moni.ToString, fnt, Brushes.Black, 65 + 60 * i + 8 - 24, 50 + m)
                        End Select
                    Else
                        If moni < 0 Then
                            monn = moj.ToString.Length + 1
                            monn2 = moj.ToString.Length + 1
                        Else
                            monn = moj.ToString.Length
                        End If
                        If moni.ToString.Length > monn Then
                            monn2 = moni.ToString.Length
                        Else
                            monn2 = monn
                        End If
                        If moni >= 0 Then
                            monvw = ""
                        Else
                            monvw = "-"
                        End If
                        Select Case monn2
                            Case = 1
                                gyou4(65 + 60 * i + 8, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 2
                                gyou4(65 + 60 * i + 8 - 8, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 3
                                gyou4(65 + 60 * i + 8 - 16, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                            Case = 4
                                gyou4(65 + 60 * i + 8 - 24, 45, monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#", 5)
                        End Select
                    End If
            End Select
        Next
' The first blank column is picked from 0–7, excluding column 4 where x=0.
Do1None:
        kotawari(1) = rnd.Next(0, 7 + 1)
        If kotawari(1) = 4 Then
            GoTo Do1None
        End If
' The second blank must differ from the first and also avoid column 4; the swap that follows puts
' the pair in order, with kotawari(4) as the temporary.
Do2None:
        kotawari(2) = rnd.Next(0, 7 + 1)
        If kotawari(1) <> kotawari(2) And kotawari(2) <> 4 Then

        Else
            GoTo Do2None
        End If
        If kotawari(1) > kotawari(2) Then
            kotawari(4) = kotawari(2)
            kotawari(2) = kotawari(1)
            kotawari(1) = kotawari(4)
        End If
' The third blank differs from both earlier ones. The two conditional swaps then insert it so that
' kotawari(1) < kotawari(2) < kotawari(3), and ア, イ, ウ read left to right. Example: 6, 1, 3
' becomes 1, 6 after the first swap, then 1, 3, 6.
Do3None:
        kotawari(3) = rnd.Next(0, 7 + 1)
        If kotawari(1) <> kotawari(3) And kotawari(2) <> kotawari(3) And kotawari(3) <> 4 Then

        Else
            GoTo Do3None
        End If
        If kotawari(3) < kotawari(2) Then
            kotawari(4) = kotawari(3)
            kotawari(3) = kotawari(2)
            kotawari(2) = kotawari(4)
        End If
        If kotawari(2) < kotawari(1) Then
            kotawari(4) = kotawari(2)
            kotawari(2) = kotawari(1)
            kotawari(1) = kotawari(4)
        End If
        ' Each blank first whites out a 62×53 area starting 8 pixels left of its box, so the
        ' computed value does not show through, then draws the box and its label.
        g4.FillRectangle(Brushes.White, 63 + 60 * kotawari(1) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kotawari(1), 42 + 10, 47, 33)
        g4.DrawString(" ア ", fnt, Brushes.Black, 63 + 2 + 60 * kotawari(1) - 11, 50 + m)


        g4.FillRectangle(Brushes.White, 63 + 60 * kotawari(2) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kotawari(2), 42 + 10, 47, 33)
        g4.DrawString(" イ ", fnt, Brushes.Black, 63 + 2 + 60 * kotawari(2) - 11, 50 + m)


        g4.FillRectangle(Brushes.White, 63 + 60 * kotawari(3) - 8, 42, 62, 53)
        g4.DrawRectangle(pen1b, 63 + 60 * kotawari(3), 42 + 10, 47, 33)
        g4.DrawString(" ウ ", fnt, Brushes.Black, 63 + 2 + 60 * kotawari(3) - 11, 50 + m)

        ' The finished table is placed at y=100 on the question image, above the scaled grid.
        g.DrawImage(img4, 0, 100, 600, 102)

        ' The answers for ア, イ and ウ repeat the table computation for the three blanked columns,
        ' so monkotas(1)–(3) match the hidden cells. In the earlier example, with kotawari(1)=0,
        ' the stored string is "#3/4#".
        moni = ms
        moj = mjo * lmjn * (kotawari(1) - 4)
        If moj < 0 Then
            moni = -1 * moni
            moj = -1 * moj
        End If
        gcd = 1
        For i As Integer = 1 To 16
            If moni Mod i = 0 And moj Mod i = 0 Then
                gcd = i
            End If
        Next
        moni = moni / gcd
        moj = moj / gcd
        If moni >= 0 Then
            monvw = ""
        Else
            monvw = "-"
        End If
        If moj = 1 Then
            monkotas(1) = moni.ToString
        Else
            monkotas(1) = monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#"
        End If

        moni = ms
        moj = mjo * lmjn * (kotawari(2) - 4)
        If moj < 0 Then
            moni = -1 * moni
            moj = -1 * moj
        End If
        gcd = 1
        For i As Integer = 1 To 100
            If moni Mod i = 0 And moj Mod i = 0 Then
                gcd = i
            End If
        Next
        moni = moni / gcd
        moj = moj / gcd
        If moni >= 0 Then
            monvw = ""
        Else
            monvw = "-"
        End If
        If moj = 1 Then
            monkotas(2) = moni.ToString
        Else
            monkotas(2) = monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#"
        End If

        moni = ms
        moj = mjo * lmjn * (kotawari(3) - 4)
        If moj < 0 Then
            moni = -1 * moni
            moj = -1 * moj
        End If
        gcd = 1
        For i As Integer = 1 To 100
            If moni Mod i = 0 And moj Mod i = 0 Then
                gcd = i
            End If
        Next
        moni = moni / gcd
        moj = moj / gcd
        If moni >= 0 Then
            monvw = ""
        Else
            monvw = "-"
        End If
        If moj = 1 Then
            monkotas(3) = moni.ToString
        Else
            monkotas(3) = monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "#"
        End If

        ' monkotas(4) holds the equation text for y = ms/(mjo·x). For example, ms=-6 and mjo=1
        ' give "y=-#6/x#", and ms=5 and mjo=2 give "y=#5/2x#".
        moni = ms
        moj = mjo
        gcd = 1
        For i As Integer = 1 To 100
            If moni Mod i = 0 And moj Mod i = 0 Then
                gcd = i
            End If
        Next
        moni = moni / gcd
        moj = moj / gcd
        If moni >= 0 Then
            monvw = ""
        Else
            monvw = "-"
        End If
        monkotas(4) = "y=" + monvw + "#" + Math.Abs(moni).ToString + "/" + moj.ToString + "x#"
        If moj = 1 Then
            monkotas(4) = "y=" + monvw + "#" + Math.Abs(moni).ToString + "/x#"
        End If

        ' The answer strip places the equation and the three labelled answers at x positions 0,
        ' 150, 260 and 380, and then g4can is copied onto g4c6 at 600×50.
        g44.FillRectangle(Brushes.White, 0, 0, 600, 102)
        gyou44(0, 0, monkotas(4), 5)
        gyou44(150, 0, "ｱ:" + monkotas(1), 5)
        gyou44(150 + 110, 0, "ｲ:" + monkotas(2), 5)
        gyou44(150 + 110 + 110 + 10, 0, "ｳ:" + monkotas(3), 5)
        g4c6.DrawImage(g4can, 0, 0, 600, 50)

        ' The answer graph reuses the same grid drawing with a new offset, so its square now
        ' starts at (5, 35) on the pg surface.
        sy = -45
        my = -35

        pg.FillRectangle(Brushes.White, 0, 0, 600, 600)
        For i As Integer = 0 To 20
            pg.DrawLine(penl, 50 + sy, 70 + i * 25 + my, 550 + sy, 70 + i * 25 + my)
            pg.DrawLine(penl, 50 + sy + i * 25, 70 + my, 50 + i * 25 + sy, 570 + my)
        Next
        ' penl is released here, after its last use for the second grid.
        penl.Dispose()
        pg.DrawLine(pen3b, 50 + sy, 270 + 50 + my, 550 + sy, 270 + 50 + my)
        pg.DrawLine(pen3b, 50 + sy + 250, 70 + my, 50 + 250 + sy, 570 + my)
        pg.DrawString("5", fntg, Brushes.Black, 280 + sy, 133 + 50 + my)
        pg.DrawString("-5", fntg, Brushes.Black, 270 + sy, 433 + my)
        pg.DrawString("5", fntg, Brushes.Black, 270 + 145 + sy, 320 + 4 + my)
        pg.DrawString("-5", fntg, Brushes.Black, 160 + 1 + sy, 320 + 4 + my)
        pg.DrawString("O", fntg, Brushes.Black, 280 + sy, 320 + 4 + my)

        ' graphwrite receives the offset and the constant as a Double, because / on two Integers
        ' yields a Double; for example, 5 and 2 pass 2.5.
        graphwrite(sy, my, ms / mjo)

        pg.DrawString("x", fntge, Brushes.Black, 550 + 3 + sy, 300 + 6 + my)
        pg.DrawString("y", fntge, Brushes.Black, 290 + 3 + sy, 42 + 3 + my)
        ' The finished graph on pic is copied onto gc6 at 600×600.
        gc6.DrawImage(pic, 0, 0, 600, 600)

        PictureBox1.Image = img

        ' The problem statement asks the student to fill the table's blanks, write y in terms of
        ' x, and draw the graph.
        Dim mp3 As String = "　yはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。"
        gyou2(0, 0, "６．", 5)
        gyou2(20, 0, mp3, 20)


    End Sub


    ''' <summary>
    ''' Closing each form before showing it makes Form54 and Form34 open again even if they are
    ''' already on screen.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form54.Close()
        Form54.Show()
        Form34.Close()
        Form34.Show()
    End Sub

    ''' <summary>
    ''' Shows the answer for the problem last generated, chosen by monnum. my is never assigned, so
    ''' the problem number is drawn at the top edge. A monnum outside 1–6 leaves the panel cleared.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim my As Integer
        Select Case monnum
            Case = 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan1, 0, 70, 300, 300)
                g3.DrawImage(g4can1, 0, 30, 350, 45)

            Case = 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan2, 2, 70, 300, 300)
                g3.DrawImage(g4can2, 2, 30, 350, 45)
            Case = 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan3, 0, 70, 300, 300)
                g3.DrawImage(g4can3, 0, 30, 350, 45)
            Case = 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan4, 0, 70, 300, 300)
                g3.DrawImage(g4can4, 0, 30, 350, 45)
            Case = 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan5, 0, 70, 300, 300)
                g3.DrawImage(g4can5, 0, 30, 350, 45)
            Case = 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, my)
                g3.DrawImage(kotacan6, 0, 70, 300, 300)
                g3.DrawImage(g4can6, 0, 30, 350, 45)
        End Select
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' Builds the full sheet. mon6 redraws the shared img2 and img4, and each call's pair is copied
    ''' onto gc right after it, before the next call runs. Problems 1–3 fill the left column and 4–6
    ''' the right (sx=675), at y offsets 15, 665 and 1290.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        ' Form62 and Form63 are closed first and shown again once the sheet is rebuilt.
        Form62.Close()

        Form63.Close()
        Dim sy As Integer
        gc.FillRectangle(Brushes.White, 0, 0, 1300, 1935)
        gyouc(0, 0, "　それぞれyはxに反比例している表の空欄を埋め，yをxの式で表しグラフを書きなさい。", 60)
        sy = 15
        mon1()
        gc.DrawString("１．", fnt, Brushes.Black, 0, 50 + sy)
        gc.DrawImage(img2, 0 + 25, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25, 0 + 50 + sy, 600, 102)
        sy = 665

        mon2()
        gc.DrawString("２．", fnt, Brushes.Black, 0, 50 + sy)
        gc.DrawImage(img2, 0 + 25, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25, 0 + 50 + sy, 600, 102)
        sy = 1290


        mon3()
        gc.DrawString("３．", fnt, Brushes.Black, 0, 50 + sy)
        gc.DrawImage(img2, 0 + 25, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25, 0 + 50 + sy, 600, 102)
        Dim sx As Integer = 675
        sy = 15

        mon4()
        gc.DrawString("４．", fnt, Brushes.Black, 0 + sx, 50 + sy)
        gc.DrawImage(img2, 0 + 25 + sx, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25 + sx, 0 + 50 + sy, 600, 102)
        sy = 665

        mon5()
        gc.DrawString("５．", fnt, Brushes.Black, 0 + sx, 50 + sy)
        gc.DrawImage(img2, 0 + 25 + sx, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25 + sx, 0 + 50 + sy, 600, 102)
        sy = 1290

        ' Calling mon6 last leaves monnum at 6, so Button7 afterwards shows problem 6's answer.
        mon6()
        gc.DrawString("６．", fnt, Brushes.Black, 0 + sx, 50 + sy)
        gc.DrawImage(img2, 0 + 25 + sx, 30 + 50 + sy, 550, 550)
        gc.DrawImage(img4, 0 + 25 + sx, 0 + 50 + sy, 600, 102)

        ' A vertical rule at x=650 separates the two columns.
        gc.DrawLine(pen1b, 650, 50, 650, 1935)
        Form62.PictureBox1.Image = canvas
        Form62.Show()

        Form63.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes the four windows it can open.
    ''' </summary>
    Private Sub Form31_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        Form62.Close()
        Form63.Close()
        Form54.Close()
        Form34.Close()

    End Sub

    ''' <summary>
    ''' Copies the question image after a Yes answer; passing True keeps the data on the clipboard
    ''' after the program exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", _
        "", _
         MessageBoxButtons.YesNo, _
         MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If (.Image IsNot Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as PictureBox1_MouseClick, but for the answer panel.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", _
        "", _
         MessageBoxButtons.YesNo, _
         MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox3
                If (.Image IsNot Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
