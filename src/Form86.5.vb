' Draws measurement arcs between two integer points and labels them. Each routine builds an
' eight-point curve that leaves point A, bows to a side chosen by syurui and ends on point B, then
' places a length label near the bulge. senho3 draws a solid arc with either the caller's text or
' a scaled length. Senatai draws a dashed arc with npen, offers several label styles through
' modori (including root signs and stacked fractions) and returns a length value; with write False
' it draws nothing and only returns that value. Both rely on g, the fonts and the pens being ready
' before they are called, and Senatai resets npen's dash pattern on every call.
Partial Public Class Form86
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a solid arc from (ax, ay) to (bx, by) with pen1b and a label beside it. The label is
    ''' sh when bai is zero or negative, and otherwise the chord length divided by bai and rounded;
    ''' sen appends "cm". syurui = 1 bends the arc one way and any other value mirrors it.
    ''' </summary>
    Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
        Dim kaku As Single, kaku1 As Single, cm As Integer
        Dim shita As String, shita1 As String, moji As String
        Dim bx1 As Integer, by1 As Integer
        Dim bx2 As Integer, by2 As Integer
        Dim bx3 As Integer, by3 As Integer
        Dim bx4 As Integer, by4 As Integer
        Dim bx5 As Integer, by5 As Integer
        Dim bx6 As Integer, by6 As Integer
        Dim bx7 As Integer, by7 As Integer
        Dim bx8 As Integer, by8 As Integer

        Dim bx9 As Integer, by9 As Integer

        Dim ooy As Integer
        Dim h As Integer
        ' kaku is the chord's direction in degrees and h its rounded length in pixels; every
        ' control point below is placed relative to both.
        kaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        h = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        ' Control points sit at one, two and three sevenths of the chord from each end, so the
        ' flattest stretch of the curve lies around the middle.
        cm = CInt(h / 7)
        Dim cm2 As Integer = CInt(h * 2 / 7)
        Dim cm3 = CInt(h * 3 / 7)
        ' kaku1 narrows as the chord grows, which keeps the bulge height about the same: at 3h/7
        ' the offset is near 3h/7 × 80/h ≈ 34 px for long chords. Example: h = 700 gives kaku1 ≈
        ' 6.5°, so the third point is about 34 px off the chord. kaku2 uses 110 instead of 80 and
        ' yields points farther out, which are used for the label.
        kaku1 = Math.Abs(Math.Atan2(80, h) * 180 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, h) * 180 / Math.PI)
        ' Points measured from A turn by +kaku1, and points from B start at 180 + kaku and turn by
        ' −kaku1, so both sets fall on the same side; the Else branch flips every sign. Example:
        ' chord (0,0) to (700,0) with syurui = 1 gives (99,15), (198,27), (298,34), (402,34),
        ' (502,27), (601,15).
        If syurui = 1 Then
            bx1 = CInt(ax + cm * Math.Cos((kaku + kaku1 * 1.3) / 180 * Math.PI))
            by1 = CInt(ay + cm * Math.Sin((kaku + kaku1 * 1.3) / 180 * Math.PI))
            bx2 = CInt(ax + cm2 * Math.Cos((kaku + kaku1 * 1.2) / 180 * Math.PI))
            by2 = CInt(ay + cm2 * Math.Sin((kaku + kaku1 * 1.2) / 180 * Math.PI))
            bx3 = CInt(ax + cm3 * Math.Cos((kaku + kaku1 * 1) / 180 * Math.PI))
            by3 = CInt(ay + cm3 * Math.Sin((kaku + kaku1 * 1) / 180 * Math.PI))
            bx4 = CInt(bx + cm3 * Math.Cos((180 + kaku - kaku1 * 1) / 180 * Math.PI))
            by4 = CInt(by + cm3 * Math.Sin((180 + kaku - kaku1 * 1) / 180 * Math.PI))
            bx5 = CInt(bx + cm2 * Math.Cos((180 + kaku - kaku1 * 1.2) / 180 * Math.PI))
            by5 = CInt(by + cm2 * Math.Sin((180 + kaku - kaku1 * 1.2) / 180 * Math.PI))
            bx6 = CInt(bx + cm * Math.Cos((180 + kaku - kaku1 * 1.3) / 180 * Math.PI))
            by6 = CInt(by + cm * Math.Sin((180 + kaku - kaku1 * 1.3) / 180 * Math.PI))
            bx7 = CInt(ax + cm3 * Math.Cos((kaku + kaku2 * 1) / 180 * Math.PI))
            by7 = CInt(ay + cm3 * Math.Sin((kaku + kaku2 * 1) / 180 * Math.PI))
            bx8 = CInt(bx + cm3 * Math.Cos((180 + kaku - kaku2 * 1) / 180 * Math.PI))
            by8 = CInt(by + cm3 * Math.Sin((180 + kaku - kaku2 * 1) / 180 * Math.PI))
        Else
            bx1 = CInt(ax + cm * Math.Cos((kaku - kaku1 * 1.3) / 180 * Math.PI))
            by1 = CInt(ay + cm * Math.Sin((kaku - kaku1 * 1.3) / 180 * Math.PI))
            bx2 = CInt(ax + cm2 * Math.Cos((kaku - kaku1 * 1.2) / 180 * Math.PI))
            by2 = CInt(ay + cm2 * Math.Sin((kaku - kaku1 * 1.2) / 180 * Math.PI))
            bx3 = CInt(ax + cm3 * Math.Cos((kaku - kaku1 * 1) / 180 * Math.PI))
            by3 = CInt(ay + cm3 * Math.Sin((kaku - kaku1 * 1) / 180 * Math.PI))
            bx4 = CInt(bx + cm3 * Math.Cos((180 + kaku + kaku1 * 1) / 180 * Math.PI))
            by4 = CInt(by + cm3 * Math.Sin((180 + kaku + kaku1 * 1) / 180 * Math.PI))
            bx5 = CInt(bx + cm2 * Math.Cos((180 + kaku + kaku1 * 1.2) / 180 * Math.PI))
            by5 = CInt(by + cm2 * Math.Sin((180 + kaku + kaku1 * 1.2) / 180 * Math.PI))
            bx6 = CInt(bx + cm * Math.Cos((180 + kaku + kaku1 * 1.3) / 180 * Math.PI))
            by6 = CInt(by + cm * Math.Sin((180 + kaku + kaku1 * 1.3) / 180 * Math.PI))
            bx7 = CInt(ax + cm3 * Math.Cos((kaku - kaku2 * 1) / 180 * Math.PI))
            by7 = CInt(ay + cm3 * Math.Sin((kaku - kaku2 * 1) / 180 * Math.PI))
            bx8 = CInt(bx + cm3 * Math.Cos((180 + kaku + kaku2 * 1) / 180 * Math.PI))
            by8 = CInt(by + cm3 * Math.Sin((180 + kaku + kaku2 * 1) / 180 * Math.PI))
        End If

        ' The label anchor is the midpoint of the two kaku2 points and lies outside the arc. In
        ' the 700 px example it is about 47 px off the chord, against 34 px for the arc itself.
        bx9 = CInt((bx7 + bx8) / 2)
        by9 = CInt((by7 + by8) / 2)

        moji = ""

        ' Zero or negative bai means no scale, so the caller's text is shown unchanged and h / bai
        ' is never evaluated with a zero divisor.
        If bai <= 0 Then
            shita1 = sh
            If sen = True Then moji = "cm"
            shita = shita1 + moji
            ' ooy is half the label width at an assumed 15 px per character and centres the text
            ' on the anchor; "35cm" gives 4 / 2 × 15 = 30.
            ooy = CInt(shita.Length / 2 * 15)
            ' Under ordinal comparison this holds for text whose first character is a lowercase
            ' letter a to z ("{" follows "z"). Such labels use fntcc and sit 20 px above the
            ' anchor instead of 12.
            If "a" <= shita And shita < "{" Then
                g.DrawString(shita, fntcc, Brushes.Black, bx9 - ooy, by9 - 20)
            Else
                g.DrawString(shita, fnt1, Brushes.Black, bx9 - ooy, by9 - 12)
            End If
        Else
            ' Math.Round on a Double rounds halves to even, so h = 50 and bai = 20 give 2.5, which
            ' becomes "2".
            shita1 = Math.Round(h / bai).ToString
            If sen = True Then moji = "cm"
            shita = shita1 + moji
            ooy = CInt(shita.Length / 2 * 15)
            If "a" <= shita And shita < "{" Then
                g.DrawString(shita, fntcc, Brushes.Black, bx9 - ooy, by9 - 20)
            Else
                g.DrawString(shita, fnt1, Brushes.Black, bx9 - ooy, by9 - 12)
            End If
        End If

        Dim aa1 As Point
        aa1.X = ax
        aa1.Y = ay
        Dim aa2 As Point
        aa2.X = bx1
        aa2.Y = by1
        Dim aa3 As Point
        aa3.X = bx2
        aa3.Y = by2
        Dim aa4 As Point
        aa4.X = bx3
        aa4.Y = by3
        Dim aa5 As Point
        aa5.X = bx4
        aa5.Y = by4
        Dim aa6 As Point
        aa6.X = bx5
        aa6.Y = by5
        Dim aa7 As Point
        aa7.X = bx6
        aa7.Y = by6
        Dim aa8 As Point
        aa8.X = bx
        aa8.Y = by


        ' The order is A, three points from A's side, three from B's side, then B. Tension 0.2
        ' keeps the spline close to the polyline through them, so the control points shape the arc
        ' directly.
        Dim aaa() As Point = {aa1, aa2, aa3, aa4, aa5, aa6, aa7, aa8} '.X,.Y
        g.DrawCurve(pen1b, aaa, 0.2)

    End Sub
    ''' <summary>
    ''' Uses the same arc geometry as senho3 with a wider 1.5 factor at the ends, drawn dashed with
    ''' npen. modori picks the label: 0 is sh, 1 is round(h / bai) nudged outward, 2 is sh with
    ''' support for "#numerator/denominator#", and 3 is round(h / bai) without the nudge. Other
    ''' values draw no label and return 0. Modes 0 and 1 return CInt(h / bai), so bai must be
    ''' non-zero for them; modes 2 and 3 return h.
    ''' </summary>
    Public Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim kaku As Single, kaku1 As Single, kaku2 As Single
        Dim shita As String, shita1 As String, moji As String
        Dim bx1 As Integer, by1 As Integer
        Dim bx2 As Integer, by2 As Integer
        Dim bx3 As Integer, by3 As Integer
        Dim bx4 As Integer, by4 As Integer
        Dim bx5 As Integer, by5 As Integer
        Dim bx6 As Integer, by6 As Integer
        Dim bx7 As Integer, by7 As Integer
        Dim bx8 As Integer, by8 As Integer
        Dim bx9 As Integer, by9 As Integer
        Dim bx10 As Integer, by10 As Integer
        Dim bx11 As Integer, by11 As Integer
        Dim bx12 As Integer

        Dim ooy As Integer
        Dim h As Integer
        Dim cm As Integer, cm2 As Integer, cm3 As Integer
        Dim bai2 As Integer

        ' mx, my is the chord midpoint, used below to push the label away when it crowds the
        ' middle.
        Dim mx As Integer = CInt((ax + bx) / 2)
        Dim my As Integer = CInt((ay + by) / 2)
        ' The dash pattern is set on the shared pen on every call, even when write is False, so it
        ' stays set for any later user of npen.
        npen.DashPattern = {4, 4, 4, 4}
        kaku = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        h = CInt(Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2))

        cm = CInt(h / 7)
        cm2 = CInt(h * 2 / 7)
        cm3 = CInt(h * 3 / 7)
        ' Uses the same angle scheme as senho3. For a 700 px chord kaku1 ≈ 6.5°, so the 1.5 factor
        ' tilts the first point about 9.8° off the chord, against 8.5° in senho3.
        kaku1 = Math.Abs(Math.Atan2(80, h) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, h) * 180 / Math.PI)

        If syurui = 1 Then
            bx1 = CInt(ax + cm * Math.Cos((kaku + kaku1 * 1.5) / 180 * Math.PI))
            by1 = CInt(ay + cm * Math.Sin((kaku + kaku1 * 1.5) / 180 * Math.PI))
            bx2 = CInt(ax + cm2 * Math.Cos((kaku + kaku1 * 1.2) / 180 * Math.PI))
            by2 = CInt(ay + cm2 * Math.Sin((kaku + kaku1 * 1.2) / 180 * Math.PI))
            bx3 = CInt(ax + cm3 * Math.Cos((kaku + kaku1 * 1) / 180 * Math.PI))
            by3 = CInt(ay + cm3 * Math.Sin((kaku + kaku1 * 1) / 180 * Math.PI))
            bx4 = CInt(bx + cm3 * Math.Cos((180 + kaku - kaku1 * 1) / 180 * Math.PI))
            by4 = CInt(by + cm3 * Math.Sin((180 + kaku - kaku1 * 1) / 180 * Math.PI))
            bx5 = CInt(bx + cm2 * Math.Cos((180 + kaku - kaku1 * 1.2) / 180 * Math.PI))
            by5 = CInt(by + cm2 * Math.Sin((180 + kaku - kaku1 * 1.2) / 180 * Math.PI))
            bx6 = CInt(bx + cm * Math.Cos((180 + kaku - kaku1 * 1.5) / 180 * Math.PI))
            by6 = CInt(by + cm * Math.Sin((180 + kaku - kaku1 * 1.5) / 180 * Math.PI))
            bx9 = CInt(ax + cm3 * Math.Cos((kaku + kaku2 * 1) / 180 * Math.PI))
            by9 = CInt(ay + cm3 * Math.Sin((kaku + kaku2 * 1) / 180 * Math.PI))
            bx10 = CInt(bx + cm3 * Math.Cos((180 + kaku - kaku2 * 1) / 180 * Math.PI))
            by10 = CInt(by + cm3 * Math.Sin((180 + kaku - kaku2 * 1) / 180 * Math.PI))
        Else
            bx1 = CInt(ax + cm * Math.Cos((kaku - kaku1 * 1.5) / 180 * Math.PI))
            by1 = CInt(ay + cm * Math.Sin((kaku - kaku1 * 1.5) / 180 * Math.PI))
            bx2 = CInt(ax + cm2 * Math.Cos((kaku - kaku1 * 1.2) / 180 * Math.PI))
            by2 = CInt(ay + cm2 * Math.Sin((kaku - kaku1 * 1.2) / 180 * Math.PI))
            bx3 = CInt(ax + cm3 * Math.Cos((kaku - kaku1 * 1) / 180 * Math.PI))
            by3 = CInt(ay + cm3 * Math.Sin((kaku - kaku1 * 1) / 180 * Math.PI))
            bx4 = CInt(bx + cm3 * Math.Cos((180 + kaku + kaku1 * 1) / 180 * Math.PI))
            by4 = CInt(by + cm3 * Math.Sin((180 + kaku + kaku1 * 1) / 180 * Math.PI))
            bx5 = CInt(bx + cm2 * Math.Cos((180 + kaku + kaku1 * 1.2) / 180 * Math.PI))
            by5 = CInt(by + cm2 * Math.Sin((180 + kaku + kaku1 * 1.2) / 180 * Math.PI))
            bx6 = CInt(bx + cm * Math.Cos((180 + kaku + kaku1 * 1.5) / 180 * Math.PI))
            by6 = CInt(by + cm * Math.Sin((180 + kaku + kaku1 * 1.5) / 180 * Math.PI))
            bx9 = CInt(ax + cm3 * Math.Cos((kaku - kaku2 * 1) / 180 * Math.PI))
            by9 = CInt(ay + cm3 * Math.Sin((kaku - kaku2 * 1) / 180 * Math.PI))
            bx10 = CInt(bx + cm3 * Math.Cos((180 + kaku + kaku2 * 1) / 180 * Math.PI))
            by10 = CInt(by + cm3 * Math.Sin((180 + kaku + kaku2 * 1) / 180 * Math.PI))
        End If

        bx11 = CInt((bx9 + bx10) / 2)
        by11 = CInt((by9 + by10) / 2)
        ' When the anchor is within about 31.6 px of the chord midpoint (squared distance under
        ' 1000), only its x offset is stretched by 1.8 and y is left alone. A 50 px horizontal
        ' chord puts the anchor about 19 px out (361), which triggers the stretch, though a zero x
        ' offset stays zero.
        If Math.Pow((bx11 - mx), 2) + Math.Pow((by11 - my), 2) < 1000 Then
            bx11 = CInt((bx11 - mx) * 1.8 + mx)
        End If

        ' This nudges the anchor 10 px left for syurui = 1 and right otherwise. Some label styles
        ' below then shift it back by 20 or 10 px.
        If syurui = 1 Then
            bx11 = bx11 - 10
        Else
            bx11 = bx11 + 10
        End If

        moji = ""

        Select Case modori
            Case 0

                shita1 = sh
                If sen = True Then moji = "cm"
                shita = shita1 + moji
                ooy = CInt(shita.Length / 2 * 15)
                If write = True Then
                    ' Text starting with a lowercase letter is drawn whole in fntcc, 18 px up,
                    ' with moji placed after it at 15 px per character plus 2. The ±20 shift
                    ' leaves a net 10 px opposite to the earlier nudge.
                    If "a" <= sh And shita1 < "{" Then

                        If syurui = 1 Then
                            bx11 = bx11 + 20
                        Else
                            bx11 = bx11 - 20
                        End If
                        g.DrawString(shita1, fntcc, Brushes.Black, bx11 - ooy, by11 - 18)
                        g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15 + 2, by11 - 12)
                    Else

                        ' Other text is drawn one character at a time in 14 px steps. A √ takes 19
                        ' px and records where its radicand starts. The For limit is evaluated
                        ' once, so shortening shita1 with Substring(1) on each pass still visits
                        ' every character.
                        shita1 = sh

                        bx12 = bx11 - ooy
                        Dim hanten1 As Integer = 0
                        Dim hanten2 As Integer = 0
                        For i = 1 To shita1.Length
                            If Strings.Left(shita1, 1) = "√" Then
                                g.DrawString(Strings.Left(shita1, 1), fnt1, Brushes.Black, bx12, by11 - 12)
                                bx12 = bx12 + 14 + 5
                                hanten1 = bx12
                            Else
                                g.DrawString(Strings.Left(shita1, 1), fnt1, Brushes.Black, bx12, by11 - 12)
                                bx12 = bx12 + 14
                            End If
                            shita1 = shita1.Substring(1)
                        Next
                        ' The overline runs from the radicand start to 7 px past the last
                        ' character. For "√2" it spans offsets 19 to 40; with several roots
                        ' hanten1 holds the last one.
                        hanten2 = bx12 + 7
                        If hanten1 <> 0 Then
                            g.DrawLine(pen2b, hanten1, by11 - 12 + 2, hanten2, by11 - 12 + 1)
                        End If
                        ' moji goes 5 px after the last character; when sen is False moji is empty
                        ' and nothing visible appears.
                        g.DrawString(moji, fnt1, Brushes.Black, bx12 + 5, by11 - 12)
                    End If
                End If

                ' The result for mode 0 is the chord length in bai units, rounded by CInt with
                ' halves to even.
                bai2 = CInt(h / bai)
            Case 1

                shita1 = Math.Round(h / bai).ToString
                If sen = True Then moji = "cm"
                shita = shita1 + moji
                ooy = CInt(shita.Length / 2 * 15)
                If write = True Then
                    ' Numeric labels always get the ±20 shift here, which leaves a net 10 px
                    ' opposite to the earlier nudge.
                    If syurui = 1 Then
                        bx11 = bx11 + 20
                    Else
                        bx11 = bx11 - 20
                    End If
                    ' A rounded number's text starts with a digit or minus sign, which sorts
                    ' before "a" under ordinal comparison, so ordinary values take the fnt1
                    ' branch.
                    If "a" <= shita1 And shita1 < "{" Then
                        g.DrawString(shita1, fntcc, Brushes.Black, bx11 - ooy, by11 - 18)

                        g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15 + 2, by11 - 12)
                    Else
                        g.DrawString(shita1, fnt1, Brushes.Black, bx11 - ooy, by11 - 12)
                        g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15, by11 - 12)
                    End If
                End If
                bai2 = CInt(h / bai)
            Case 2

                shita1 = sh
                If sen = True Then moji = "cm"
                shita = shita1 + moji
                ooy = CInt(shita.Length / 2 * 15)
                If write = True Then
                    ' A label starting with "#" is read as "#numerator/denominator#". The first
                    ' "#" is dropped, shita2 takes the text before "/" and shita3 the text up to
                    ' the next "#"; "#3/4#" gives "3" and "4". Both "/" and the closing "#" must
                    ' be present, because IndexOf returns -1 otherwise and Strings.Left rejects a
                    ' negative length.
                    If Strings.Left(sh, 1) = "#" Then

                        Dim syoki1 As Integer
                        Dim nextedai1 As Integer

                        shita1 = sh
                        ' syoki1 is the label's left edge and nextedai1 = by11 − 9 is the
                        ' reference line. Numerators are drawn 13 px above it, denominators 11 px
                        ' below it and the bar 13 px below it.
                        syoki1 = bx11 - ooy
                        nextedai1 = by11 - 20 + 11
                        shita1 = shita1.Remove(0, 1)
                        shita1 &= " "
                        Dim ic As Integer

                        ic = shita1.IndexOf("/")
                        Dim shita2 As String = Strings.Left(shita1, ic)

                        shita1 = shita1.Remove(0, ic + 1)
                        shita1 &= "   　  "

                        ic = shita1.IndexOf("#")
                        Dim shita3 As String = Strings.Left(shita1, ic)
                        shita1 = shita1.Remove(0, ic)
                        shita1 &= "    　 "
                        ' hanten3 is the running x offset from syoki1. irogineno and hanten6a stay
                        ' 0 unless a fraction bar is drawn, and that decides where moji lands at
                        ' the end.
                        Dim hanten3 As Integer = 0
                        Dim hanten4 As Integer = 0

                        Dim hanten5a As Integer
                        Dim hanten6a As Integer
                        Dim ti As Integer
                        Dim irogineno As Integer
                        ' A zero numerator is shown as a plain "0" and a denominator of "1" as the
                        ' numerator alone; only the remaining cases draw a stacked fraction.
                        If shita2 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, syoki1 + hanten3, nextedai1)
                            hanten3 = hanten3 + 15
                            hanten4 = hanten4 + 1
                        Else
                            If shita3 = "1" Then
                                g.DrawString(shita2, fnt1, Brushes.Black, syoki1 + hanten3, nextedai1)
                                hanten3 = hanten3 + shita2.Length * 15
                                hanten4 = hanten4 + shita2.ToString.Length
                            Else
                                ' A shorter numerator is indented 7 px per missing character to
                                ' centre it over the denominator. The bar runs from offset 5 to 13
                                ' × the denominator length + 12; "#3/40#" gives ti = 7 and a bar
                                ' from 5 to 38.
                                If shita2.ToString.Length < shita3.ToString.Length Then
                                    ti = (shita3.ToString.Length - shita2.ToString.Length) * 7
                                    g.DrawString(shita2.ToString, fnt1, Brushes.Black, syoki1 + hanten3 + 5 + ti, nextedai1 - 13)
                                    g.DrawString(shita3.ToString, fnt1, Brushes.Black, syoki1 + hanten3 + 5, +23 + nextedai1 - 12)
                                    'drawline
                                    irogineno = shita3.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, syoki1 + hanten3 + 5, 25 + nextedai1 - 12, syoki1 + hanten3 + irogineno + 7, 25 + nextedai1 - 12)
                                    hanten4 = hanten4 + shita3.ToString.Length + 1
                                Else
                                    ' When the numerator is at least as long as the denominator,
                                    ' the denominator is indented 7 px per extra numerator
                                    ' character. The numerator is drawn character by character so
                                    ' a √ can be handled.
                                    ti = (shita2.ToString.Length - shita3.ToString.Length) * 7
                                    hanten5a = syoki1 + hanten3 + 5
                                    hanten6a = 0
                                    Dim i1 As Integer = 0
                                    Dim i2 As Integer = 0

                                    Dim i4 As Integer = 0
                                    For i = 0 To shita2.Length - 1
                                        ' A √ advances 17 px and marks the radicand start 20 px
                                        ' past the sign. hanten6a = 6 lengthens the fraction bar
                                        ' and i4 = 2 nudges the denominator right to match.
                                        If shita2.Substring(i, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, hanten5a, nextedai1 - 12)
                                            i1 = hanten5a + 15 + 5
                                            hanten5a = hanten5a + 15 + 2
                                            hanten6a = 6
                                            i4 = 2
                                        Else
                                            g.DrawString(shita2.Substring(i, 1), fnt1, Brushes.Black, hanten5a, nextedai1 - 13)
                                            hanten5a = hanten5a + 14
                                        End If
                                    Next
                                    ' The radical overline runs from the radicand start to 5 px
                                    ' past the last numerator character, 10 px above the reference
                                    ' line.
                                    If hanten6a = 6 Then
                                        i2 = hanten5a + 5
                                        g.DrawLine(pen2b, i1, nextedai1 - 10, i2, nextedai1 - 10)

                                    End If

                                    g.DrawString(shita3.ToString, fnt1, Brushes.Black, syoki1 + hanten3 + 5 + ti + i4, +23 + nextedai1 - 12)
                                    'drawline
                                    irogineno = shita2.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, syoki1 + hanten3 + 5, 25 + nextedai1 - 12, syoki1 + hanten3 + irogineno + 7 + hanten6a, 25 + nextedai1 - 12)
                                End If

                            End If
                        End If

                        ' moji is placed 5 px past the bar's end. In the plain "0" and
                        ' numerator-only cases irogineno and hanten6a are 0, so it lands 12 px
                        ' past the drawn width hanten3.
                        If sen = True Then
                            g.DrawString(moji, fnt1, Brushes.Black, syoki1 + hanten3 + irogineno + 7 + hanten6a + 5, by11 - 12)
                        End If
                    Else
                        ' Non-fraction text follows mode 0, except that lowercase-initial text
                        ' shifts only ±10, which cancels the earlier nudge. Here moji is drawn
                        ' only when sen is True.
                        If "a" <= sh And shita1 < "{" Then
                            If syurui = 1 Then
                                bx11 = bx11 + 20 - 10
                            Else
                                bx11 = bx11 - 20 + 10
                            End If
                            g.DrawString(shita1, fntcc, Brushes.Black, bx11 - ooy, by11 - 18)

                            g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15 + 2, by11 - 12)
                        Else

                            shita1 = sh

                            bx12 = bx11 - ooy
                            Dim hanten1 As Integer = 0
                            Dim hanten2 As Integer = 0
                            For i = 1 To shita1.Length
                                If Strings.Left(shita1, 1) = "√" Then


                                    g.DrawString(Strings.Left(shita1, 1), fnt1, Brushes.Black, bx12, by11 - 12)
                                    bx12 = bx12 + 14 + 5
                                    hanten1 = bx12
                                Else
                                    g.DrawString(Strings.Left(shita1, 1), fnt1, Brushes.Black, bx12, by11 - 12)
                                    bx12 = bx12 + 14
                                End If
                                shita1 = shita1.Substring(1)
                            Next
                            hanten2 = bx12 + 7
                            If hanten1 <> 0 Then
                                g.DrawLine(pen2b, hanten1, by11 - 12 + 2, hanten2, by11 - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(moji, fnt1, Brushes.Black, bx12 + 5, by11 - 12)
                            End If
                        End If
                    End If

                End If

                ' Modes 2 and 3 return the pixel length h itself, so bai affects only mode 3's
                ' label text.
                bai2 = CInt(Math.Round(CDec(h)))
            Case 3

                ' This works like mode 1 without the ±20 shift, so the label keeps the earlier ±10
                ' nudge.
                shita1 = Math.Round(h / bai).ToString
                If sen = True Then moji = "cm"
                shita = shita1 + moji
                ooy = CInt(shita.Length / 2 * 15)

                If write = True Then
                    If "a" <= shita1 And shita1 < "{" Then
                        g.DrawString(shita1, fntcc, Brushes.Black, bx11 - ooy, by11 - 18)
                        g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15 + 2, by11 - 12)
                    Else
                        g.DrawString(shita1, fnt1, Brushes.Black, bx11 - ooy, by11 - 12)
                        g.DrawString(moji, fnt1, Brushes.Black, bx11 - ooy + shita1.Length * 15, by11 - 12)
                    End If
                End If
                bai2 = CInt(Math.Round(CDec(h)))
        End Select

        Dim aa1 As Point
        aa1.X = ax
        aa1.Y = ay
        Dim aa2 As Point
        aa2.X = bx1
        aa2.Y = by1
        Dim aa3 As Point
        aa3.X = bx2
        aa3.Y = by2
        Dim aa4 As Point
        aa4.X = bx3
        aa4.Y = by3
        Dim aa5 As Point
        aa5.X = bx4
        aa5.Y = by4
        Dim aa6 As Point
        aa6.X = bx5
        aa6.Y = by5
        Dim aa7 As Point
        aa7.X = bx6
        aa7.Y = by6
        Dim aa8 As Point
        aa8.X = bx
        aa8.Y = by

        ' The curve is drawn only when write is True. The control points are computed either way,
        ' but the return value does not depend on them.
        If write = True Then

            Dim aaa() As Point = {aa1, aa2, aa3, aa4, aa5, aa6, aa7, aa8}     '.X,.Y
            g.DrawCurve(npen, aaa, 0.2)
        End If
        ' The caller gets bai2 whether or not anything was drawn, so a call with write False works
        ' as a measurement-only call.
        Senatai = bai2

    End Function

End Class
