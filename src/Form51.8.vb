' Draws dashed, bowed curves between two points with a length or text label beside them, and
' provides the geometry helpers behind them: rotating a point about a centre, intersecting two
' lines, and drawing short tick strokes across a segment or an arc. Senatailong builds an
' eight-point dashed curve whose control points sit at 1/7, 2/7 and 3/7 of the chord from each
' end. Those points are turned off the chord by angles that shrink as the chord lengthens, and the
' label goes near the midpoint of two further points turned by a wider angle. Senlonghyouji
' repeats that anchor calculation without drawing, and Senhyouji does the same with a narrower
' angle. The tick routines rotate fixed 16-pixel strokes with Tenkaiten, and all drawing goes to
' the form-level Graphics objects g and g4 with shared pens and fonts.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the chord length, divided by bai in modes 0 and 1 and raw in modes 2 and 3, rounded
    ''' by CInt; syurui 1 bows the curve one way and any other value mirrors it; nothing is drawn
    ''' unless write is True.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kakudo1, kakudo2, kakudo3 As Single
        Dim o1x, o1y, o2x, o2y, o3x, o3y, o4x, o4y, o5x, o5y, o6x, o6y, o1x1, o1y1, o2x1, o2y1 As Integer
        Dim sp(7) As System.Drawing.Point
        Dim setubiling, set1x, set1y, endx As Integer
        Dim ue, mm As String
        Dim i As String
        Dim cx, cy As Integer
        Dim kyori, lspace, mspace, sspace, dn As Integer
        Dim moji As Integer
        Dim smx, smy As Integer
        Dim moji3 As Integer
        Dim setubi As Integer
        Dim rootw As Integer
        ' The chord midpoint is used only by the proximity test that nudges the label outward.
        cx = (ax + bx) / 2
        cy = (ay + by) / 2
        ' This overwrites the dash pattern of the shared npen on every call, so later drawing with
        ' npen is dashed as well.
        npen.DashPattern = {4, 4, 4, 4}
        ' Worked case A(0,0), B(340,0): kakudo1 is 0, kyori is 340, and the Double quotients round
        ' into lspace 49, mspace 97 and sspace 146; kakudo2 is about 23.8 degrees and kakudo3
        ' about 26.6, and both approach 0 as the chord grows.
        kakudo1 = Atan2(by - ay, bx - ax) * 180 / PI
        kyori = CInt(Sqrt(((ax - bx) ^ 2) + ((ay - by) ^ 2)))
        lspace = kyori / 7
        mspace = kyori * 2 / 7
        sspace = kyori * 3 / 7
        kakudo2 = Abs(Atan2(150, kyori) * 180 / PI)
        kakudo3 = Abs(Atan2(170, kyori) * 180 / PI)
        If syurui = 1 Then
            ' Going outward from A, the offsets step down from 1.5 to 1.2 to 1 times kakudo2, so
            ' the curve leaves A steeply and flattens towards the middle.
            o1x = ax + lspace * Cos((kakudo1 + kakudo2 * 1.5) / 180 * PI)
            o1y = ay + lspace * Sin((kakudo1 + kakudo2 * 1.5) / 180 * PI)
            o2x = ax + mspace * Cos((kakudo1 + kakudo2 * 1.2) / 180 * PI)
            o2y = ay + mspace * Sin((kakudo1 + kakudo2 * 1.2) / 180 * PI)
            o3x = ax + sspace * Cos((kakudo1 + kakudo2 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 + kakudo2 * 1) / 180 * PI)

            ' Adding 180 to kakudo1 points back along the chord from B, and the offset sign is
            ' flipped so these three points mirror o3, o2 and o1 on the same side of the chord.
            o4x = bx + sspace * Cos((180 + kakudo1 - kakudo2 * 1) / 180 * PI)
            o4y = by + sspace * Sin((180 + kakudo1 - kakudo2 * 1) / 180 * PI)
            o5x = bx + mspace * Cos((180 + kakudo1 - kakudo2 * 1.2) / 180 * PI)
            o5y = by + mspace * Sin((180 + kakudo1 - kakudo2 * 1.2) / 180 * PI)
            o6x = bx + lspace * Cos((180 + kakudo1 - kakudo2 * 1.5) / 180 * PI)
            o6y = by + lspace * Sin((180 + kakudo1 - kakudo2 * 1.5) / 180 * PI)

            ' These two points use the wider kakudo3 at 3/7 of the chord, so their midpoint lies a
            ' little beyond the curve and serves as the label anchor.
            o1x1 = ax + sspace * Cos((kakudo1 + kakudo3 * 1) / 180 * PI)
            o1y1 = ay + sspace * Sin((kakudo1 + kakudo3 * 1) / 180 * PI)
            o2x1 = bx + sspace * Cos((180 + kakudo1 - kakudo3 * 1) / 180 * PI)
            o2y1 = by + sspace * Sin((180 + kakudo1 - kakudo3 * 1) / 180 * PI)

        Else
            o1x = ax + lspace * Cos((kakudo1 - kakudo2 * 1.5) / 180 * PI)
            o1y = ay + lspace * Sin((kakudo1 - kakudo2 * 1.5) / 180 * PI)
            o2x = ax + mspace * Cos((kakudo1 - kakudo2 * 1.2) / 180 * PI)
            o2y = ay + mspace * Sin((kakudo1 - kakudo2 * 1.2) / 180 * PI)
            o3x = ax + sspace * Cos((kakudo1 - kakudo2 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 - kakudo2 * 1) / 180 * PI)


            o4x = bx + sspace * Cos((180 + kakudo1 + kakudo2 * 1) / 180 * PI)
            o4y = by + sspace * Sin((180 + kakudo1 + kakudo2 * 1) / 180 * PI)
            o5x = bx + mspace * Cos((180 + kakudo1 + kakudo2 * 1.2) / 180 * PI)
            o5y = by + mspace * Sin((180 + kakudo1 + kakudo2 * 1.2) / 180 * PI)
            o6x = bx + lspace * Cos((180 + kakudo1 + kakudo2 * 1.5) / 180 * PI)
            o6y = by + lspace * Sin((180 + kakudo1 + kakudo2 * 1.5) / 180 * PI)


            o1x1 = ax + sspace * Cos((kakudo1 - kakudo3 * 1) / 180 * PI)
            o1y1 = ay + sspace * Sin((kakudo1 - kakudo3 * 1) / 180 * PI)
            o2x1 = bx + sspace * Cos((180 + kakudo1 + kakudo3 * 1) / 180 * PI)
            o2y1 = by + sspace * Sin((180 + kakudo1 + kakudo3 * 1) / 180 * PI)

        End If
        ' For A(0,0), B(340,0) with syurui 1 the two points round to (131,65) and (209,65), which
        ' puts the anchor at (170,65).
        setubiling = (o1x1 + o2x1) / 2
        setubi = (o1y1 + o2y1) / 2
        ' Short chords pull the anchor close to the chord: for A(0,0), B(0,50) the anchor is
        ' (-20,25), only 20 pixels from the midpoint (0,25), so x is pushed to -36; only x is
        ' scaled, so on a horizontal chord the push does nothing.
        If (setubiling - cx) ^ 2 + (setubi - cy) ^ 2 < 1000 Then
            setubiling = (setubiling - cx) * 1.8 + cx
        End If

        ' The default label position sits 20 pixels off the anchor in x, towards the side syurui
        ' selects.
        If syurui = 1 Then
            setubiling = setubiling - 20
        Else
            setubiling = setubiling + 20
        End If


        ue = ""
        ' modori 0 draws sh as given, 1 draws the scaled length, 2 draws sh and accepts the
        ' "#numerator/denominator#" fraction form, and 3 draws the scaled length without undoing
        ' the 20-pixel shift.
        Select Case modori
            Case 0
                mm = sh
                If sen = True Then
                    ue = "cm"
                End If
                i = mm & ue

                ' moji is half the estimated label width at 15 pixels per character, used to
                ' centre the label; "12cm" gives 4 / 2 * 15 = 30.
                moji = CInt(i.Length / 2 * 15)
                If write = True Then
                    ' Under ordinary string comparison this catches text starting with a lowercase
                    ' Latin letter ("{" follows "z"), which is drawn in fntcc, 6 pixels higher,
                    ' with the 20-pixel shift undone.
                    If sh >= "a" And mm < "{" Then

                        If syurui = 1 Then
                            setubiling = setubiling + 20
                        Else
                            setubiling = setubiling - 20
                        End If
                        g.DrawString(mm, fntcc, Brushes.Black, setubiling - moji, setubi - 18)
                        g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15 + 2, setubi - 12)
                    Else
                        ' Other text is drawn one character at a time at 14 pixels apiece; each
                        ' pass consumes the first character of mm.
                        mm = sh
                        set1x = setubiling - moji : set1y = 0 : endx = 0
                        For dn = 1 To mm.Length
                            ' A root sign takes 19 pixels, and set1y is reused to hold the x
                            ' position just after the last root sign, where the overline starts.
                            If Microsoft.VisualBasic.Left(mm, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, set1x, setubi - 12)
                                set1x = set1x + (14 + 5)
                                set1y = set1x
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(mm, 1), fnt1, Brushes.Black, set1x, setubi - 12)
                                set1x = set1x + 14
                            End If
                            mm = mm.Substring(1)
                        Next
                        ' The overline runs from the end of the root sign to 7 pixels past the
                        ' last character and is drawn only if a root sign was seen.
                        endx = set1x + 7
                        If set1y <> 0 Then
                            g.DrawLine(pen2b, set1y, setubi - 12 + 2, endx, setubi - 12 + 1)
                        End If
                        g.DrawString(ue, fnt1, Brushes.Black, set1x + 5, setubi - 12)

                    End If
                End If
                ' For kyori 250 and bai 10 this returns 25.
                Senatailong = CInt(kyori / bai)
            Case 1
                ' Math.Round rounds halves to the even number, so a scaled length of 12.5 is
                ' labelled "12".
                mm = Round(kyori / bai).ToString
                If sen = True Then
                    ue = "cm"
                End If
                i = mm & ue

                moji = CInt(i.Length / 2 * 15)
                If write = True Then
                    ' The shift is undone before either branch, so this mode's label is always
                    ' centred on the anchor itself.
                    If syurui = 1 Then
                        setubiling = setubiling + 20
                    Else
                        setubiling = setubiling - 20
                    End If


                    ' A numeric label starting with a digit compares below "a" and goes to the
                    ' second branch, where the unit follows at 15 pixels per digit.
                    If mm >= "a" And mm < "{" Then
                        g.DrawString(mm, fntcc, Brushes.Black, setubiling - moji, setubi - 18)
                        g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15 + 2, setubi - 12)
                    Else
                        g.DrawString(mm, fnt1, Brushes.Black, setubiling - moji, setubi - 12)
                        g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15, setubi - 12)
                    End If
                End If
                Senatailong = CInt(kyori / bai)
            Case 2

                mm = sh
                If sen = True Then
                    ue = "cm"
                End If
                i = mm & ue

                moji = CInt(i.Length / 2 * 15)
                If write = True Then
                    ' The fraction form must be "#", the numerator, "/", the denominator and a
                    ' closing "#"; the padding appended below keeps each slice inside the string.
                    If Microsoft.VisualBasic.Left(mm, 1) = "#" Then
                        mm = sh
                        ' set1y here is a y position 9 pixels above the anchor, unlike mode 0
                        ' where it holds an x position.
                        set1x = setubiling - moji : set1y = setubi - 20 + 11

                        Dim kakusuu As Integer
                        Dim keyta As Integer
                        ' For "#2/3#": removing "#" and appending a space gives "2/3# ", the slash
                        ' sits at index 1, so mmue is "2"; the rest becomes "3# " plus padding,
                        ' the "#" sits at index 1, and mmsita is "3".
                        mm = mm.Remove(0, 1)   '"#"をとる
                        mm = mm & " "
                        kakusuu = mm.IndexOf("/")
                        Dim mmue, mmsita As String
                        Dim mmsita1 As Integer
                        mmue = Microsoft.VisualBasic.Left(mm, kakusuu)
                        mm = mm.Remove(0, kakusuu + 1)
                        mm = mm & "   " & "　  "

                        kakusuu = mm.IndexOf("#")

                        mmsita = Microsoft.VisualBasic.Left(mm, kakusuu)
                        mm = mm.Remove(0, kakusuu)
                        mm = mm & "    " & "　 "

                        ' A zero numerator is drawn as a plain "0" with no fraction bar, and keyta
                        ' advances one character width.
                        If mmue = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, set1x + keyta, set1y)
                            keyta = keyta + 15
                            moji3 = moji3 + 1
                        Else
                            ' A denominator of "1" drops the fraction and draws the numerator
                            ' alone.
                            If mmsita = "1" Then
                                g.DrawString(mmue, fnt1, Brushes.Black, set1x + keyta, set1y)
                                keyta = keyta + (mmue.Length * 15)
                                moji3 = moji3 + mmue.ToString.Length
                            Else
                                ' A shorter numerator is centred over the denominator by 7 pixels
                                ' per missing character, and the bar width comes from the
                                ' denominator's length at 13 pixels per character.
                                If mmue.ToString.Length < mmsita.ToString.Length Then
                                    mmsita1 = (mmsita.ToString.Length - mmue.ToString.Length) * 7
                                    g.DrawString(mmue.ToString, fnt1, Brushes.Black, set1x + keyta + 5 + mmsita1, set1y - 13)
                                    g.DrawString(mmsita.ToString, fnt1, Brushes.Black, set1x + keyta + 5, 23 + set1y - 12)
                                    smx = mmsita.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, set1x + keyta + 5, 25 + set1y - 12, set1x + keyta + smx + 7, 25 + set1y - 12)
                                    moji3 = moji3 + mmsita.ToString.Length + 1
                                Else
                                    mmsita1 = (mmue.ToString.Length - mmsita.ToString.Length) * 7
                                    smx = set1x + keyta + 5
                                    ' sspace and setubiling are reused as scratch x positions
                                    ' here; this is harmless because the curve points and the
                                    ' label anchor have already been taken from them.
                                    rootw = 0 : sspace = 0 : setubiling = 0 : smy = 0
                                    For i1 = 0 To mmue.Length - 1
                                        ' A root sign inside the numerator advances 17 pixels,
                                        ' records where its overline starts, and widens the
                                        ' fraction bar by 6 pixels.
                                        If mmue.Substring(i1, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, smx, set1y - 12)
                                            sspace = smx + 15 + 5
                                            smx = smx + 15 + 2
                                            rootw = 6 : smy = 2
                                        Else
                                            g.DrawString(mmue.Substring(i1, 1), fnt1, Brushes.Black, smx, set1y - 13)
                                            smx = smx + 14
                                        End If
                                    Next
                                    If rootw = 6 Then
                                        setubiling = smx + 5
                                        g.DrawLine(pen2b, sspace, set1y - 10, setubiling, set1y - 10)
                                    End If

                                    ' The denominator is indented by 7 pixels per character the
                                    ' numerator is longer, plus 2 more when a root sign is
                                    ' present.
                                    g.DrawString(mmsita.ToString, fnt1, Brushes.Black, set1x + keyta + 5 + mmsita1 + smy, 23 + set1y - 12)
                                    smx = mmue.ToString.Length * 13 + 5
                                    ' The bar spans the numerator's estimated width plus the root
                                    ' allowance.
                                    g.DrawLine(pen2b, set1x + keyta + 5, 25 + set1y - 12, set1x + keyta + smx + 7 + rootw, 25 + set1y - 12)
                                End If
                            End If
                        End If
                        If sen = True Then
                            ' The unit is placed after the fraction bar; in the zero and
                            ' denominator-1 branches smx and rootw are still 0, so it lands 12
                            ' pixels past the drawn digits.
                            g.DrawString(ue, fnt1, Brushes.Black, set1x + keyta + smx + 7 + rootw + 5, setubi - 12)
                        End If
                    Else

                        ' Non-fraction text is handled as in mode 0, except that the unit is drawn
                        ' only when sen is True.
                        If sh >= "a" And mm < "{" Then

                            If syurui = 1 Then
                                setubiling = setubiling + 20
                            Else
                                setubiling = setubiling - 20
                            End If
                            g.DrawString(mm, fntcc, Brushes.Black, setubiling - moji, setubi - 18)
                            g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15 + 2, setubi - 12)
                        Else
                            mm = sh
                            set1x = setubiling - moji : set1y = 0 : endx = 0
                            For dn = 1 To mm.Length
                                If Microsoft.VisualBasic.Left(mm, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, set1x, setubi - 12)
                                    set1x = set1x + (14 + 5)
                                    set1y = set1x
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(mm, 1), fnt1, Brushes.Black, set1x, setubi - 12)
                                    set1x = set1x + 14
                                End If
                                mm = mm.Substring(1)
                            Next
                            endx = set1x + 7
                            If set1y <> 0 Then
                                g.DrawLine(pen2b, set1y, setubi - 12 + 2, endx, setubi - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(ue, fnt1, Brushes.Black, set1x + 5, setubi - 12)
                            End If
                        End If
                    End If
                End If
                ' Modes 2 and 3 return the unscaled pixel distance.
                Senatailong = CInt(kyori)
            Case 3
                ' Mode 3 leaves the 20-pixel shift in place, so its label sits to one side of the
                ' anchor rather than centred on it.
                mm = Round(kyori / bai).ToString
                If sen = True Then
                    ue = "cm"
                End If
                i = mm & ue

                moji = CInt(i.Length / 2 * 15)
                If write = True Then
                    If mm >= "a" And mm < "{" Then
                        g.DrawString(mm, fntcc, Brushes.Black, setubiling - moji, setubi - 18)
                        g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15 + 2, setubi - 12)
                    Else
                        g.DrawString(mm, fnt1, Brushes.Black, setubiling - moji, setubi - 12)
                        g.DrawString(ue, fnt1, Brushes.Black, setubiling - moji + mm.Length * 15, setubi - 12)
                    End If
                End If

                Senatailong = CInt(kyori)
        End Select

        ' The curve is drawn after the label, through A, the six control points and B; a tension
        ' of 0.2 keeps it close to a polyline through those points.
        If write = True Then
            sp(0) = New Point(ax, ay)

            sp(1) = New Point(o1x, o1y)
            sp(2) = New Point(o2x, o2y)
            sp(3) = New Point(o3x, o3y)

            sp(4) = New Point(o4x, o4y)
            sp(5) = New Point(o5x, o5y)
            sp(6) = New Point(o6x, o6y)
            sp(7) = New Point(bx, by)
            g.DrawCurve(npen, sp, 0.2F)
        End If

    End Function
    ''' <summary>
    ''' Returns the label anchor of Senatailong's curve, before the proximity push and the 20-pixel
    ''' shift, in elements 1 and 2; element 0 is left at 0.
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim kakudo1, kakudo2, kakudo3 As Single
        Dim o2x, o2y, o3x, o3y As Integer
        Dim ttx, tty As Integer
        Dim cx, cy As Integer
        Dim kyori, lspace, mspace, sspace As Integer
        Dim ireturn(2) As Integer

        cx = (ax + bx) / 2
        cy = (ay + by) / 2

        kakudo1 = Atan2(by - ay, bx - ax) * 180 / PI
        kyori = CInt(Sqrt(((ax - bx) ^ 2) + ((ay - by) ^ 2)))
        lspace = kyori / 7
        mspace = kyori * 2 / 7
        sspace = kyori * 3 / 7
        kakudo2 = Abs(Atan2(150, kyori) * 180 / PI)
        kakudo3 = Abs(Atan2(170, kyori) * 180 / PI)
        If syurui = 1 Then

            ' These use kakudo3 from 170, the same angle Senatailong uses for its anchor, so both
            ' routines agree on where the label goes.
            o3x = ax + sspace * Cos((kakudo1 + kakudo3 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 + kakudo3 * 1) / 180 * PI)

            o2x = bx + sspace * Cos((180 + kakudo1 - kakudo3 * 1) / 180 * PI)
            o2y = by + sspace * Sin((180 + kakudo1 - kakudo3 * 1) / 180 * PI)

        Else

            o3x = ax + sspace * Cos((kakudo1 - kakudo3 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 - kakudo3 * 1) / 180 * PI)

            o2x = bx + sspace * Cos((180 + kakudo1 + kakudo3 * 1) / 180 * PI)
            o2y = by + sspace * Sin((180 + kakudo1 + kakudo3 * 1) / 180 * PI)

        End If


        ' For A(0,0), B(340,0) with syurui 1 this returns x 170 and y 65.
        ttx = (o3x + o2x) / 2
        tty = (o3y + o2y) / 2
        ireturn(1) = ttx
        ireturn(2) = tty
        Return ireturn


    End Function
    ''' <summary>
    ''' Same anchor calculation as Senlonghyouji, but the angle comes from 110 instead of 170, so
    ''' the point sits closer to the chord.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim kakudo1, kakudo2, kakudo3 As Single
        Dim o2x, o2y, o3x, o3y As Integer
        Dim ttx, tty As Integer
        Dim cx, cy As Integer
        Dim kyori, lspace, mspace, sspace As Integer
        Dim ireturn(2) As Integer

        cx = (ax + bx) / 2
        cy = (ay + by) / 2

        kakudo1 = Atan2(by - ay, bx - ax) * 180 / PI
        kyori = CInt(Sqrt(((ax - bx) ^ 2) + ((ay - by) ^ 2)))
        lspace = kyori / 7
        mspace = kyori * 2 / 7
        sspace = kyori * 3 / 7
        ' With A(0,0), B(340,0) and syurui 1, kakudo3 is about 17.9 degrees and the returned point
        ' is (170,45).
        kakudo2 = Abs(Atan2(80, kyori) * 180 / PI)
        kakudo3 = Abs(Atan2(110, kyori) * 180 / PI)
        If syurui = 1 Then

            o3x = ax + sspace * Cos((kakudo1 + kakudo3 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 + kakudo3 * 1) / 180 * PI)

            o2x = bx + sspace * Cos((180 + kakudo1 - kakudo3 * 1) / 180 * PI)
            o2y = by + sspace * Sin((180 + kakudo1 - kakudo3 * 1) / 180 * PI)

        Else


            o3x = ax + sspace * Cos((kakudo1 - kakudo3 * 1) / 180 * PI)
            o3y = ay + sspace * Sin((kakudo1 - kakudo3 * 1) / 180 * PI)

            o2x = bx + sspace * Cos((180 + kakudo1 + kakudo3 * 1) / 180 * PI)
            o2y = by + sspace * Sin((180 + kakudo1 + kakudo3 * 1) / 180 * PI)

        End If


        ttx = (o3x + o2x) / 2
        tty = (o3y + o2y) / 2
        ireturn(1) = ttx
        ireturn(2) = tty
        Return ireturn

    End Function
    ''' <summary>
    ''' Rotates (xx,yy) about (cx,cy) by an degrees and returns the rounded result in elements 1 and
    ''' 2; with screen y pointing down, positive angles turn clockwise on screen.
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim rad As Single
        Dim x As Integer, y As Integer
        Dim a1 As Integer, b1 As Integer
        Dim ireturn(2) As Integer

        rad = (an / 180) * PI

        a1 = xx - cx
        b1 = yy - cy
        ' Rotating (10,0) about (0,0) by 90 degrees gives (0,10).
        x = CInt(cx + a1 * Cos(rad) - b1 * Sin(rad))
        y = CInt(cy + a1 * Sin(rad) + b1 * Cos(rad))
        ireturn(1) = x
        ireturn(2) = y
        Return ireturn

    End Function
    ''' <summary>
    ''' Returns, in elements 1 and 2, where the line through (x1,y1)-(x2,y2) meets the line through
    ''' (x3,y3)-(x4,y4); flag is set False, so the second formula is the one that runs.
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim px, py As Integer
        Dim bunsi, bunbo As Integer
        Dim flag As Boolean
        Dim ireturn(2) As Integer
        flag = False
        If flag = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            px = CInt(bunsi / bunbo)
            If x1 <> x2 Then
                py = CInt((y2 - y1) * (px - x1) / (x2 - x1) + y1)
            Else
                py = CInt((y4 - y3) * (px - x3) / (x4 - x3) + y3)
            End If

        Else
            ' Lines (0,0)-(2,2) and (0,2)-(2,0) give 8 / 8 for px and -8 / -8 for py, so the
            ' result is (1,1).
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            ' Parallel lines make bunbo 0; the "/" quotient is then infinite or NaN, and CInt
            ' raises OverflowException.
            px = CInt(bunsi / bunbo)
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            py = CInt(bunsi / bunbo)

        End If
        ireturn(1) = px : ireturn(2) = py
        Return ireturn
    End Function
    ''' <summary>
    ''' Draws two 16-pixel strokes, 6 pixels apart, across the midpoint of the segment, both running
    ''' perpendicular to it.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim x(4), y(4), x3(4), y3(4) As Integer
        Dim cx, cy As Integer
        Dim an As Single
        Dim m1(2) As Integer

        cx = (x1 + x2) / 2 : cy = (y1 + y2) / 2
        ' an is the direction from the second point to the first; adding 90 turns the strokes,
        ' which start out horizontal, across the segment.
        an = Atan2(y1 - y2, x1 - x2) * 180 / PI
        ' Corners are laid out around the midpoint: stroke 1 joins points 1 and 2 at y - 3, stroke
        ' 2 joins points 3 and 4 at y + 3.
        x(1) = -8 + cx : x(2) = 8 + cx : x(3) = -8 + cx : x(4) = 8 + cx
        y(1) = -3 + cy : y(2) = -3 + cy : y(3) = 3 + cy : y(4) = 3 + cy
        For i = 1 To 4
            m1 = Tenkaiten(cx, cy, x(i), y(i), an + 90)

            x3(i) = m1(1) : y3(i) = m1(2)
        Next
        ' For a horizontal segment the strokes become vertical lines at cx - 3 and cx + 3, from cy
        ' - 8 to cy + 8.
        g.DrawLine(pen2b, x3(1), y3(1), x3(2), y3(2)) : g.DrawLine(pen2b, x3(3), y3(3), x3(4), y3(4))
    End Sub

    ''' <summary>
    ''' Draws two 6-pixel-apart strokes crossing the circle of radius rr about (cx,cy) at the mean
    ''' of the angles an1 and an2 in degrees; each stroke runs along the radius from rr - 8 to rr +
    ''' 8.
    ''' </summary>
    Sub GKoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(4), y(4), x1(4), y1(4) As Integer
        Dim m1(2) As Integer


        x(1) = cx + rr - 8 : x(2) = cx + rr + 8 : x(3) = cx + rr - 8 : x(4) = cx + rr + 8
        y(1) = cy - 3 : y(2) = cy - 3 : y(3) = cy + 3 : y(4) = cy + 3
        For i = 1 To 4
            ' The strokes are laid out at angle 0 and then rotated to the mid-angle; for an1 0 and
            ' an2 90 they end up at 45 degrees.
            m1 = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            x1(i) = m1(1) : y1(i) = m1(2)
        Next
        ' This version draws on g4; KoEkigo draws the same marks on g.
        g4.DrawLine(pen2b, x1(1), y1(1), x1(2), y1(2)) : g4.DrawLine(pen2b, x1(3), y1(3), x1(4), y1(4))

    End Sub
    ''' <summary>
    ''' Same two radial strokes as GKoEkigo, drawn on g.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(4), y(4), x1(4), y1(4) As Integer
        Dim m1(2) As Integer


        x(1) = cx + rr - 8 : x(2) = cx + rr + 8 : x(3) = cx + rr - 8 : x(4) = cx + rr + 8
        y(1) = cy - 3 : y(2) = cy - 3 : y(3) = cy + 3 : y(4) = cy + 3
        For i = 1 To 4
            m1 = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            x1(i) = m1(1) : y1(i) = m1(2)
        Next
        g.DrawLine(pen2b, x1(1), y1(1), x1(2), y1(2)) : g.DrawLine(pen2b, x1(3), y1(3), x1(4), y1(4))

    End Sub
    ''' <summary>
    ''' Draws a single radial stroke from rr - 8 to rr + 8 at the mean of an1 and an2, on g.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(2), y(2), x1(2), y1(2) As Integer
        Dim m1(2) As Integer

        x(1) = cx + rr - 8 : x(2) = cx + rr + 8
        y(1) = cy : y(2) = cy
        For i = 1 To 2
            m1 = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            x1(i) = m1(1) : y1(i) = m1(2)
        Next
        g.DrawLine(pen2b, x1(1), y1(1), x1(2), y1(2))

    End Sub
End Class
