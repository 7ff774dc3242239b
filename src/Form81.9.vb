' Measures and marks the angle at a vertex point on one of three drawing targets, and extends a
' line segment past its end point. Kakudo, GKakudo and G4Kakudo run the same steps and differ only
' in which member gets the drawing calls: g, pg or g4. Each one turns the two arms into screen
' angles, folds them so the arc covers the inner angle, and then may draw helper lines, one or two
' arcs, a label or a right-angle mark. Each returns the angles in a Single array. The pens and
' fonts they use, and whichever of g, pg or g4 they draw on, must be set before ka or kei is True,
' or the drawing calls fail.
Partial Public Class Form81
    Inherits Form


#Region "なれ鈴用"
    ''' <summary>
    ''' Takes the vertex (x2,y2) with arm points (x1,y1) and (x3,y3). ka draws helper lines along
    ''' the arms. kei turns on the marking, sen picks the arc pens, siti is the arc radius, hiti is
    ''' the label distance, hyouji picks the label mode and st is caller text. Returns kaku with
    ''' slots 1 to 4 filled and slot 0 left at 0. Nothing stops the angles being computed when both
    ''' flags are False.
    ''' </summary>
    Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                    sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kaku(4) As Single
        Dim theta1, theta2 As Single
        '-------------角度の計算-----------------------
        theta1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI) '角度を求める
        theta2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        If ka Then '補助線
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Only theta1 is moved, by one full turn toward theta2, so the arc covers the inner angle
        ' instead of the reflex one. For example, theta1 = 170 and theta2 = -170 gives a gap of
        ' 340; theta1 becomes -190, and the gap becomes 20. After this step the gap is at most
        ' 180, which keeps kaku(4) in the range 0 to 180.
        If Math.Abs(theta2 - theta1) > 180 Then '差が180度以上なら
            If theta1 + 360 < 360 Then '片方が0~180_まだ+360をしていない
                theta1 = 360 + theta1
            Else
                theta1 = -360 + theta1
            End If
        End If
        Dim mm, ss, dd As Single
        ' ss is the start angle and dd the sweep for every DrawArc below, so the arc always runs
        ' clockwise from the smaller angle. mm is used for the far arm of the right-angle mark and
        ' for the bisector of the label.
        If theta1 > theta2 Then
            mm = theta1 'große 大きい数
            ss = theta2 'kleine 小さい数

            dd = theta1 - theta2 'dändo 角度を求める
        Else
            mm = theta2
            ss = theta1
            dd = theta2 - theta1
        End If
        Dim st1 As String
        Dim p1, P2 As Pen
        p1 = pen1b
        P2 = pen1b
        ' With kei False nothing beyond the helper lines is drawn, but the angles are still
        ' returned. sen values 1 to 4 choose a single pen. Values 5 to 7 choose an inner and an
        ' outer pen. Any other sen keeps pen1b and draws no arc further on.
        If kei Then
            Select Case sen
                Case 1
                    p1 = pen1b
                Case 2
                    p1 = pen2b
                Case 3
                    p1 = pen3b
                Case 4
                    p1 = pen4b
                Case 5
                    p1 = pen1b
                    P2 = pen1b
                Case 6
                    p1 = pen2b
                    P2 = pen2b
                Case 7
                    p1 = pen1b
                    P2 = pen3b
            End Select
            st1 = st
            Dim nx1, ny1, nx2, ny2, numx1, numy1, numx2, numy2 As Integer
            ' Label modes: below 0 draws nothing. 0 draws the arc only. 1 labels the measured
            ' angle. 2 and 4 print st as given, in different fonts and places. 3 is like 1 but
            ' uses st as the number. A value above 4 matches no case and draws nothing.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            ' The second arc uses the same start and sweep, with a radius 3 px
                            ' larger, which gives the double-arc look for sen 5 to 7.
                            g.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 1
                    ' Math.Round rounds halves to even, so 89.5 and 90.5 both give "90". The test
                    ' is on the text, so only a whole 90 after rounding gets the square mark
                    ' instead of a number.
                    st1 = Math.Round(Math.Abs(theta2 - theta1)).ToString 'スタートからの角度を求める
                    If st1 = "90" Then
                        ' nx1 lies on the start arm at radius siti, and numx1 lies on the far arm.
                        ' nx2 is siti*1.42 out along the 45° line between them, which in the
                        ' angle's own frame is about (siti, siti). The two lines to nx2 then close
                        ' a small square corner in place of an arc.
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        g.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        g.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        ' The label sits on the bisector at distance hiti. For example, vertex
                        ' (100,100) with ss = 0, mm = 60 and hiti = 40 gives a bisector at 30°, so
                        ' numx1 = 135 and numy1 = 120.
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        ' The text is centred by taking about 15 px per character of the number,
                        ' with the degree sign not counted. In the example above, "60" moves x
                        ' back by 15 to 120, and y is drawn at 105.
                        g.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                g.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                ' st1 still holds st from the assignment above, so the caller's text is printed
                ' without a degree sign and without a right-angle check. The offsets -5 and -20
                ' apply to fntcc only.
                Case 2
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                    g.DrawString(st1, fntcc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 5, numy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            g.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 3
                    ' Same layout as mode 1, but the number comes from the caller. The square mark
                    ' appears only when st is exactly "90", whatever the real angle is.
                    st1 = st
                    If st1 = "90" Then
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        g.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        g.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        g.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                g.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                Case 4
                    st1 = st '角度の数値をセット
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))

                    ' This mode uses fntc and puts the text top at numy1 instead of above it,
                    ' shifted 10 px further left than the centring alone.
                    g.DrawString(st1, fntc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 10, numy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            g.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select

            End Select
        End If


        ' kaku(1) holds theta1 after folding, which can fall outside -180 to 180, for example
        ' -190. kaku(3) is the signed gap theta2 - theta1, and kaku(4) is its rounded size, the
        ' same number mode 1 prints.
        kaku(1) = theta1
        kaku(2) = theta2
        kaku(3) = theta2 - theta1
        kaku(4) = CSng(Math.Round(Math.Abs(theta2 - theta1))) '度数の表示
        Return kaku
    End Function

#End Region
#Region "なれ鈴用"
    ''' <summary>
    ''' Same steps and parameters as Kakudo, with every drawing call sent to pg. A change to one of
    ''' the three functions has to be copied to the others, or the targets will render the same
    ''' angle differently.
    ''' </summary>
    Function GKakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                    sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kaku(4) As Single
        Dim theta1, theta2 As Single
        '-------------角度の計算-----------------------
        theta1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI) '角度を求める
        theta2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        If ka Then '補助線
            pg.DrawLine(pen2b, x2, y2, x1, y1)
            pg.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Same folding as in Kakudo: a gap over 180 moves theta1 by 360 toward theta2, so ss and
        ' dd describe the inner angle.
        If Math.Abs(theta2 - theta1) > 180 Then '差が180度以上なら
            If theta1 + 360 < 360 Then '片方が0~180_まだ+360をしていない
                theta1 = 360 + theta1
            Else
                theta1 = -360 + theta1
            End If
        End If
        Dim mm, ss, dd As Single
        If theta1 > theta2 Then
            mm = theta1 'große 大きい数
            ss = theta2 'kleine 小さい数

            dd = theta1 - theta2 'dändo 角度を求める
        Else
            mm = theta2
            ss = theta1
            dd = theta2 - theta1
        End If
        Dim st1 As String
        Dim p1, P2 As Pen
        p1 = pen1b
        P2 = pen1b
        If kei Then
            Select Case sen
                Case 1
                    p1 = pen1b
                Case 2
                    p1 = pen2b
                Case 3
                    p1 = pen3b
                Case 4
                    p1 = pen4b
                Case 5
                    p1 = pen1b
                    P2 = pen1b
                Case 6
                    p1 = pen2b
                    P2 = pen2b
                Case 7
                    p1 = pen1b
                    P2 = pen3b
            End Select
            st1 = st
            Dim nx1, ny1, nx2, ny2, numx1, numy1, numx2, numy2 As Integer
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            pg.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 1
                    ' Mode 1 on pg: the measured angle, rounded half to even, chooses between the
                    ' square mark and a centred numeric label.
                    st1 = Math.Round(Math.Abs(theta2 - theta1)).ToString 'スタートからの角度を求める
                    If st1 = "90" Then
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        pg.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        pg.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        pg.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                pg.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                Case 2
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                    ' Prints st unchanged in fntcc, as mode 2 does on the other targets.
                    pg.DrawString(st1, fntcc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 5, numy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            pg.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 3
                    st1 = st
                    If st1 = "90" Then
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        pg.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        pg.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        pg.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                pg.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                Case 4
                    st1 = st '角度の数値をセット
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))

                    pg.DrawString(st1, fntc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 10, numy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            pg.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            pg.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select

            End Select
        End If


        ' Slot 0 is never written, so callers read from index 1.
        kaku(1) = theta1
        kaku(2) = theta2
        kaku(3) = theta2 - theta1
        kaku(4) = CSng(Math.Round(Math.Abs(theta2 - theta1))) '度数の表示
        Return kaku
    End Function

#End Region

#Region "なれ鈴用"
    ''' <summary>
    ''' Same steps and parameters as Kakudo and GKakudo, with every drawing call sent to g4. The
    ''' returned angles are the same for the same points whatever the target.
    ''' </summary>
    Function G4Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer,
                    sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kaku(4) As Single
        Dim theta1, theta2 As Single
        '-------------角度の計算-----------------------
        theta1 = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI) '角度を求める
        theta2 = CSng(Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI)
        If ka Then '補助線
            g4.DrawLine(pen2b, x2, y2, x1, y1)
            g4.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Folding so that the drawn arc spans at most 180°.
        If Math.Abs(theta2 - theta1) > 180 Then '差が180度以上なら
            If theta1 + 360 < 360 Then '片方が0~180_まだ+360をしていない
                theta1 = 360 + theta1
            Else
                theta1 = -360 + theta1
            End If
        End If
        Dim mm, ss, dd As Single
        If theta1 > theta2 Then
            mm = theta1 'große 大きい数
            ss = theta2 'kleine 小さい数

            dd = theta1 - theta2 'dändo 角度を求める
        Else
            mm = theta2
            ss = theta1
            dd = theta2 - theta1
        End If
        Dim st1 As String
        Dim p1, P2 As Pen
        p1 = pen1b
        P2 = pen1b
        If kei Then
            Select Case sen
                Case 1
                    p1 = pen1b
                Case 2
                    p1 = pen2b
                Case 3
                    p1 = pen3b
                Case 4
                    p1 = pen4b
                Case 5
                    p1 = pen1b
                    P2 = pen1b
                Case 6
                    p1 = pen2b
                    P2 = pen2b
                Case 7
                    p1 = pen1b
                    P2 = pen3b
            End Select
            st1 = st
            Dim nx1, ny1, nx2, ny2, numx1, numy1, numx2, numy2 As Integer
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            g4.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 1
                    ' When the rounded angle is 90, the square corner is drawn at radius siti
                    ' instead of a number.
                    st1 = Math.Round(Math.Abs(theta2 - theta1)).ToString 'スタートからの角度を求める
                    If st1 = "90" Then
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        g4.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        g4.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        g4.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                g4.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                Case 2
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                    g4.DrawString(st1, fntcc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 5, numy1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            g4.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select
                Case 3
                    st1 = st
                    If st1 = "90" Then
                        nx1 = CInt(x2 + siti * Math.Cos(ss / 180 * Math.PI))
                        ny1 = CInt(y2 + siti * Math.Sin(ss / 180 * Math.PI))
                        nx2 = CInt(x2 + siti * 1.42 * Math.Cos((ss + 45) / 180 * Math.PI))
                        ny2 = CInt(y2 + siti * 1.42 * Math.Sin((ss + 45) / 180 * Math.PI))
                        numx1 = CInt(x2 + siti * Math.Cos(mm / 180 * Math.PI))
                        numy1 = CInt(y2 + siti * Math.Sin(mm / 180 * Math.PI))
                        g4.DrawLine(pen2b, nx1, ny1, nx2, ny2)
                        g4.DrawLine(pen2b, numx1, numy1, nx2, ny2)
                    Else
                        numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                        numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))
                        g4.DrawString(st1 & "°", fnt1, Brushes.Black, numx1 - st1.Length / 2 * 15, numy1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            Case 5 To 7
                                g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                                g4.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                        End Select
                    End If
                Case 4
                    st1 = st '角度の数値をセット
                    numx1 = CInt(x2 + hiti * Math.Cos((ss + mm) / 2 / 180 * Math.PI)) '中点の位置
                    numy1 = CInt(y2 + hiti * Math.Sin((ss + mm) / 2 / 180 * Math.PI))

                    ' Mode 4 on g4: caller text in fntc, with the top edge at the bisector point.
                    g4.DrawString(st1, fntc, Brushes.Black, numx1 - st1.Length / 2 * 15 - 10, numy1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                        Case 5 To 7
                            g4.DrawArc(p1, x2 - siti, y2 - siti, siti * 2, siti * 2, ss, dd)
                            g4.DrawArc(P2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, ss, dd)
                    End Select

            End Select
        End If


        ' The return values match Kakudo for the same inputs. kaku(4) stays in the range 0 to 180.
        kaku(1) = theta1
        kaku(2) = theta2
        kaku(3) = theta2 - theta1
        kaku(4) = CSng(Math.Round(Math.Abs(theta2 - theta1))) '度数の表示
        Return kaku
    End Function

#End Region

    ''' <summary>
    ''' Returns the point that lies dd pixels beyond (x2,y2) on the line from (x1,y1) through
    ''' (x2,y2), in ent(1) and ent(2). ent(0) is left at 0. A negative dd steps back toward (x1,y1).
    ''' </summary>
    Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim ent(2) As Integer
        Dim theta As Single
        Dim x, y As Integer

        theta = CSng(Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI)
        ' Since cos(180-theta) = -cos(theta) and sin(180-theta) = sin(theta), this is x2 -
        ' dd·cos(theta) and y2 - dd·sin(theta), which points away from (x1,y1). For example,
        ' (0,0), (10,0) and dd = 5 give theta = 180 and the result (15,0). If the two points are
        ' the same, theta is 0 and the result is (x2 - dd, y2).
        x = CInt(x2 + dd * Math.Cos((180 - theta) / 180 * Math.PI))
        y = CInt(y2 - dd * Math.Sin((180 - theta) / 180 * Math.PI))
        ent(1) = x
        ent(2) = y

        Return ent
    End Function

End Class
