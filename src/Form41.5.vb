' Draws curved dimension brackets between two points on the form's shared Graphics g, labelling
' each with given text or with the segment length divided by bai. Both routines build the same
' eight-point path: A, three points fanned out from A at 1/7, 2/7 and 3/7 of the length, the
' mirrored three from B, then B. syurui picks the side the path bulges to, and the path goes to
' DrawCurve at low tension. The label anchor is the midpoint of a second pair of points at 3/7
' length on a wider angle, so the text sits beyond the bulge. senho3 always draws with pen1b;
' Senatai draws with npen only when write is True and also returns a length.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Partial Public Class Form41
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Draws the bracket from A to B and its label unconditionally and returns nothing. bai &lt;= 0
	''' means sh is shown as given; otherwise the label is the rounded pixel length divided by bai.
	''' </summary>
	Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
		Dim ra As Integer, sab As Integer, sac As Integer, sad As Integer, kakext As Single, kakexy As Single, emx As Integer, emy As Integer
		Dim sinax1 As Integer, sinay1 As Integer, sinax2 As Integer, sinay2 As Integer, sinax3 As Integer, sinay3 As Integer, sinbx1 As Integer, sinby1 As Integer
		Dim sinbx2 As Integer, sinby2 As Integer, sinbx3 As Integer, sinby3 As Integer, mara As Single, barabe As String, sn As String, slen As Double
		Dim kakoax As Integer, kakoay As Integer, kakobx As Integer, kakoby As Integer

		' mara is the direction of A→B in degrees. sab is the pixel length, rounded to Integer,
		' and sac, sad and ra are its 1/7, 2/7 and 3/7 fractions.
		mara = CType(Atan2(by - ay, bx - ax) * 180 / PI, Single)
		sab = CType(Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2), Integer)
		sac = CType(sab / 7, Integer)
		sad = CType(sab * 2 / 7, Integer)
		ra = CType(sab * 3 / 7, Integer)
		' kakext is the angle whose tangent is 80/sab, so the fan narrows as the segment grows:
		' sab=700 gives about 6.5°, and sab=0 gives 90°. kakexy uses 110, so it is always wider
		' than kakext and the label points lie outside the curve.
		kakext = CType(Abs(Atan2(80, sab) * 180 / PI), Single)
		kakexy = CType(Abs(Atan2(110, sab) * 180 / PI), Single)

		' syurui=1 adds the offset at A and subtracts it from the reversed direction at B, so both
		' fans turn to the same side. Any other value mirrors the bend. Trace A(0,0), B(700,0),
		' syurui=1: the curve points come out as (99,15), (198,27), (298,34), (402,34), (502,27),
		' (601,15).
		If syurui = 1 Then
			sinax1 = CType(ax + sac * Cos((mara + (kakext * 1.3)) / 180 * PI), Integer)
			sinay1 = CType(ay + sac * Sin((mara + (kakext * 1.3)) / 180 * PI), Integer)
			sinax2 = CType(ax + sad * Cos((mara + (kakext * 1.2)) / 180 * PI), Integer)
			sinay2 = CType(ay + sad * Sin((mara + (kakext * 1.2)) / 180 * PI), Integer)
			sinax3 = CType(ax + ra * Cos((mara + (kakext * 1)) / 180 * PI), Integer)
			sinay3 = CType(ay + ra * Sin((mara + (kakext * 1)) / 180 * PI), Integer)
			sinbx3 = CType(bx + ra * Cos(((180 + mara) - (kakext * 1)) / 180 * PI), Integer)
			sinby3 = CType(by + ra * Sin(((180 + mara) - (kakext * 1)) / 180 * PI), Integer)
			sinbx2 = CType(bx + sad * Cos(((180 + mara) - (kakext * 1.2)) / 180 * PI), Integer)
			sinby2 = CType(by + sad * Sin(((180 + mara) - (kakext * 1.2)) / 180 * PI), Integer)
			sinbx1 = CType(bx + sac * Cos(((180 + mara) - (kakext * 1.3)) / 180 * PI), Integer)
			sinby1 = CType(by + sac * Sin(((180 + mara) - (kakext * 1.3)) / 180 * PI), Integer)
			' Label points sit at the 3/7 distance on the wider kakexy angle. In the 700-px
			' example they are (296,47) and (404,47).
			kakoax = CType(ax + ra * Cos((mara + (kakexy * 1)) / 180 * PI), Integer)
			kakoay = CType(ay + ra * Sin((mara + (kakexy * 1)) / 180 * PI), Integer)
			kakobx = CType(bx + ra * Cos(((180 + mara) - (kakexy * 1)) / 180 * PI), Integer)
			kakoby = CType(by + ra * Sin(((180 + mara) - (kakexy * 1)) / 180 * PI), Integer)
		Else
			sinax1 = CType(ax + sac * Cos((mara - (kakext * 1.3)) / 180 * PI), Integer)
			sinay1 = CType(ay + sac * Sin((mara - (kakext * 1.3)) / 180 * PI), Integer)
			sinax2 = CType(ax + sad * Cos((mara - (kakext * 1.2)) / 180 * PI), Integer)
			sinay2 = CType(ay + sad * Sin((mara - (kakext * 1.2)) / 180 * PI), Integer)
			sinax3 = CType(ax + ra * Cos((mara - (kakext * 1)) / 180 * PI), Integer)
			sinay3 = CType(ay + ra * Sin((mara - (kakext * 1)) / 180 * PI), Integer)
			sinbx3 = CType(bx + ra * Cos(((180 + mara) + (kakext * 1)) / 180 * PI), Integer)
			sinby3 = CType(by + ra * Sin(((180 + mara) + (kakext * 1)) / 180 * PI), Integer)
			sinbx2 = CType(bx + sad * Cos(((180 + mara) + (kakext * 1.2)) / 180 * PI), Integer)
			sinby2 = CType(by + sad * Sin(((180 + mara) + (kakext * 1.2)) / 180 * PI), Integer)
			sinbx1 = CType(bx + sac * Cos(((180 + mara) + (kakext * 1.3)) / 180 * PI), Integer)
			sinby1 = CType(by + sac * Sin(((180 + mara) + (kakext * 1.3)) / 180 * PI), Integer)
			kakoax = CType(ax + ra * Cos((mara - (kakexy * 1)) / 180 * PI), Integer)
			kakoay = CType(ay + ra * Sin((mara - (kakexy * 1)) / 180 * PI), Integer)
			kakobx = CType(bx + ra * Cos(((180 + mara) + (kakexy * 1)) / 180 * PI), Integer)
			kakoby = CType(by + ra * Sin(((180 + mara) + (kakexy * 1)) / 180 * PI), Integer)
		End If
		' The anchor is the midpoint of the two label points, (350,47) in the example, 13 px
		' beyond the curve's deepest point at y=34.
		emx = CType((kakoax + kakobx) / 2, Integer)
		emy = CType((kakoay + kakoby) / 2, Integer)

		sn = ""
		If bai <= 0 Then
			barabe = sh
			If sen = True Then
				sn = "cm"
			End If
			barabe = barabe + sn
			' Half the label width is estimated at 15 px per character so the text centres on emx.
			' For example, "35cm" gives slen=30.
			slen = CType(barabe.Length / 2 * 15, Integer)
			' String comparison picks labels sorting from "a" up to but not including "{"; under
			' ordinal order these are labels starting with a lowercase letter. Such labels use
			' fntcc, drawn 8 px higher than the fnt1 text.
			If barabe >= "a" And barabe < "{" Then g.DrawString(barabe, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 20, Single)) Else g.DrawString(barabe, fnt1, Brushes.Black, CType(emx - slen, Single), CType(emy - 12, Single))
		Else
			' Math.Round rounds midpoints to even. With sab=700 and bai=20 the label is "35".
			barabe = Round(sab / bai).ToString
			If sen = True Then
				sn = "cm"
			End If
			barabe = barabe + sn
			slen = CType(barabe.Length / 2 * 15, Integer)
			If barabe >= "a" And barabe < "{" Then g.DrawString(barabe, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 20, Single)) Else g.DrawString(barabe, fnt1, Brushes.Black, CType(emx - slen, Single), CType(emy - 12, Single))
		End If

		Dim pt1 = New Point(ax, ay)
		Dim pt2 = New Point(sinax1, sinay1)
		Dim pt3 = New Point(sinax2, sinay2)
		Dim pt4 = New Point(sinax3, sinay3)
		Dim pt5 = New Point(sinbx3, sinby3)
		Dim pt6 = New Point(sinbx2, sinby2)
		Dim pt7 = New Point(sinbx1, sinby1)
		Dim pt8 = New Point(bx, by)
		Dim pts = New Point() {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8}
		' A tension of 0.2 makes the cardinal spline hug the straight segments between the eight
		' points.
		g.DrawCurve(pen1b, pts, 0.2F)
	End Sub

	''' <summary>
	''' Returns sab/bai converted to Integer for modori 0 and 1, and the raw pixel length sab for
	''' modori 2 and 3. With write False nothing is drawn, but the value is still computed and
	''' npen's dash pattern is still set. modori chooses the label: 0 shows sh, 1 shows a scaled
	''' number, 2 shows sh with "#a/b#" fraction support, and 3 shows a scaled number without the 20
	''' px shift.
	''' </summary>
	Public Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
		Dim kakext As Single, kakexy As Single, sn As String, barabe As String, slen As Double, SS As String
		Dim sinex As Integer, sintx As Integer, emx As Integer, emy As Integer
		Dim sinax1 As Integer, sinay1 As Integer, sinax2 As Integer, sinay2 As Integer, sinax3 As Integer, sinay3 As Integer
		Dim sinbx1 As Integer, sinby1 As Integer, sinbx2 As Integer, sinby2 As Integer, sinbx3 As Integer, sinby3 As Integer
		Dim saby As Integer
		Dim kakoax As Integer, kakoay As Integer, kakobx As Integer, kakoby As Integer
		Dim mara As Single, sab As Integer, sac As Integer, sad As Integer, sae As Integer, pby As Integer, pty As Integer, ptx As Integer, paax As Integer, ttt As Integer
		Dim tu As Integer
		Dim ruto As Integer, rutoa As Integer, rutob As Integer, rutoc As Integer
		' These midpoint values are overwritten by the label-point midpoint below before any use.
		emx = CType((ax + bx) / 2, Integer)
		emy = CType((ay + by) / 2, Integer)
		' Changes the form-level npen on every call, so any later use of npen is dashed too.
		npen.DashPattern = New Single() {4.0F, 4.0F, 4.0F, 4.0F}
		mara = CType(Atan2(by - ay, bx - ax) * 180 / PI, Single)
		sab = CType(Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2), Integer)
		sac = CType(sab / 7, Integer)
		sad = CType(sab * 2 / 7, Integer)
		sae = CType(sab * 3 / 7, Integer)
		kakext = CType(Abs(Atan2(80, sab) * 180 / PI), Single)
		kakexy = CType(Abs(Atan2(110, sab) * 180 / PI), Single)

		If syurui = 1 Then
			' Fan multipliers of 1.5, 1.2 and 1 make the curve leave each end more steeply than
			' senho3's 1.3.
			sinax1 = CType(ax + sac * Cos((mara + (kakext * 1.5)) / 180 * PI), Integer)
			sinay1 = CType(ay + sac * Sin((mara + (kakext * 1.5)) / 180 * PI), Integer)
			sinax2 = CType(ax + sad * Cos((mara + (kakext * 1.2)) / 180 * PI), Integer)
			sinay2 = CType(ay + sad * Sin((mara + (kakext * 1.2)) / 180 * PI), Integer)
			sinax3 = CType(ax + sae * Cos((mara + (kakext * 1)) / 180 * PI), Integer)
			sinay3 = CType(ay + sae * Sin((mara + (kakext * 1)) / 180 * PI), Integer)
			sinbx3 = CType(bx + sae * Cos(((180 + mara) - (kakext * 1)) / 180 * PI), Integer)
			sinby3 = CType(by + sae * Sin(((180 + mara) - (kakext * 1)) / 180 * PI), Integer)
			sinbx2 = CType(bx + sad * Cos(((180 + mara) - (kakext * 1.2)) / 180 * PI), Integer)
			sinby2 = CType(by + sad * Sin(((180 + mara) - (kakext * 1.2)) / 180 * PI), Integer)
			sinbx1 = CType(bx + sac * Cos(((180 + mara) - (kakext * 1.5)) / 180 * PI), Integer)
			sinby1 = CType(by + sac * Sin(((180 + mara) - (kakext * 1.5)) / 180 * PI), Integer)

			kakoax = CType(ax + sae * Cos((mara + (kakexy * 1)) / 180 * PI), Integer)
			kakoay = CType(ay + sae * Sin((mara + (kakexy * 1)) / 180 * PI), Integer)
			kakobx = CType(bx + sae * Cos(((180 + mara) - (kakexy * 1)) / 180 * PI), Integer)
			kakoby = CType(by + sae * Sin(((180 + mara) - (kakexy * 1)) / 180 * PI), Integer)
		Else
			sinax1 = CType(ax + sac * Cos((mara - (kakext * 1.5)) / 180 * PI), Integer)
			sinay1 = CType(ay + sac * Sin((mara - (kakext * 1.5)) / 180 * PI), Integer)
			sinax2 = CType(ax + sad * Cos((mara - (kakext * 1.2)) / 180 * PI), Integer)
			sinay2 = CType(ay + sad * Sin((mara - (kakext * 1.2)) / 180 * PI), Integer)
			sinax3 = CType(ax + sae * Cos((mara - (kakext * 1)) / 180 * PI), Integer)
			sinay3 = CType(ay + sae * Sin((mara - (kakext * 1)) / 180 * PI), Integer)
			sinbx3 = CType(bx + sae * Cos(((180 + mara) + (kakext * 1)) / 180 * PI), Integer)
			sinby3 = CType(by + sae * Sin(((180 + mara) + (kakext * 1)) / 180 * PI), Integer)
			sinbx2 = CType(bx + sad * Cos(((180 + mara) + (kakext * 1.2)) / 180 * PI), Integer)
			sinby2 = CType(by + sad * Sin(((180 + mara) + (kakext * 1.2)) / 180 * PI), Integer)
			sinbx1 = CType(bx + sac * Cos(((180 + mara) + (kakext * 1.5)) / 180 * PI), Integer)
			sinby1 = CType(by + sac * Sin(((180 + mara) + (kakext * 1.5)) / 180 * PI), Integer)

			kakoax = CType(ax + sae * Cos((mara - (kakexy * 1)) / 180 * PI), Integer)
			kakoay = CType(ay + sae * Sin((mara - (kakexy * 1)) / 180 * PI), Integer)
			kakobx = CType(bx + sae * Cos(((180 + mara) + (kakexy * 1)) / 180 * PI), Integer)
			kakoby = CType(by + sae * Sin(((180 + mara) + (kakexy * 1)) / 180 * PI), Integer)
		End If

		emx = CType((kakoax + kakobx) / 2, Integer)
		emy = CType((kakoay + kakoby) / 2, Integer)
		' If the anchor is within about 31.6 px of AB's midpoint (squared distance < 1000), only
		' its x offset is stretched by 1.8, so horizontal segments are never moved here. Trace
		' A(0,0), B(0,70): the label points are (-25,16) and (-25,54), giving an anchor of
		' (-25,35) and a squared distance of 625, so emx becomes -45.
		If (emx - CType((ax + bx) / 2, Integer)) ^ 2 + (emy - CType((ay + by) / 2, Integer)) ^ 2 < 1000 Then
			emx = CType((emx - CType((ax + bx) / 2, Integer)) * 1.8 + CType((ax + bx) / 2, Integer), Integer)
		End If
		' A 10 px nudge: left for syurui=1, right otherwise.
		If syurui = 1 Then
			emx = emx - 10
		Else
			emx = emx + 10
		End If
		sn = ""
		Select Case modori
			Case 0
				SS = sh
				If sen = True Then
					sn = "cm"
				End If
				barabe = SS + sn
				slen = CType(barabe.Length / 2 * 15, Integer)
				If write = True Then
					' For lowercase-initial text, the 20 px shift outweighs the earlier 10,
					' leaving emx 10 px right of the stretched anchor for syurui=1. The "cm" unit
					' follows at 15 px per character plus 2.
					If sh >= "a" And SS < "{" Then
						If syurui = 1 Then
							emx = emx + 20
						Else
							emx = emx - 20
						End If

						g.DrawString(SS, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 18, Single))
						g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15 + 2, Single), CType(emy - 12, Single))
					Else
						SS = sh
						paax = CType(emx - slen, Integer)
						sinex = 0
						sintx = 0
						' Draws one character at a time with a 14 px advance, or 19 px after "√".
						' sinex keeps the position after the latest radical, so the overbar runs
						' from there to 7 px past the last character. Example "2√3" starting at x:
						' "3" is drawn at x+33, and the bar runs from x+33 to x+54.
						For TT = 1 To SS.Length
							If VB.Left(SS, 1) = "√" Then
								g.DrawString("√", fnt1, Brushes.Black, CType(paax, Single), CType(emy - 12, Single))
								paax = CType(paax + 14 + 5, Integer)
								sinex = CType(paax, Integer)
							Else
								g.DrawString(VB.Left(SS, 1), fnt1, Brushes.Black, CType(paax, Single), CType(emy - 12, Single))
								paax = CType(paax + 14, Integer)
							End If
							SS = SS.Substring(1)
						Next
						sintx = CType(paax + 7, Integer)
						If sinex <> 0 Then
							g.DrawLine(pen2b, sinex, emy - 12 + 2, sintx, emy - 12 + 1)
						End If
						' The unit is drawn 5 px after the text even when sn is empty.
						g.DrawString(sn, fnt1, Brushes.Black, CType(paax + 5, Single), CType(emy - 12, Single))
					End If
				End If
				' bai must be nonzero here. An infinite or NaN quotient makes the Integer
				' conversion throw OverflowException.
				saby = CType(sab / bai, Integer)
			Case 1
				SS = Round(sab / bai).ToString
				If sen = True Then
					sn = "cm"
				End If
				barabe = SS + sn
				slen = CType(barabe.Length / 2 * 15, Integer)
				If write = True Then
					' Numeric labels are always shifted 20 px against the earlier 10 px nudge
					' before drawing.
					If syurui = 1 Then
						emx = emx + 20
					Else
						emx = emx - 20
					End If

					If SS >= "a" And SS < "{" Then
						g.DrawString(SS, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 18, Single))
						g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15 + 2, Single), CType(emy - 12, Single))
					Else
						g.DrawString(SS, fnt1, Brushes.Black, CType(emx - slen, Single), CType(emy - 12, Single))
						g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15, Single), CType(emy - 12, Single))
					End If
				End If
				saby = CType(sab / bai, Integer)
			Case 2
				SS = sh
				If sen = True Then
					sn = "cm"
				End If
				barabe = SS + sn
				slen = CType(barabe.Length / 2 * 15, Integer)
				If write = True Then
					' A leading "#" means "#numerator/denominator#". For "#3/4#", ue becomes "3"
					' and sita becomes "4". If the "/" or the closing "#" is missing, IndexOf
					' returns -1 and VB.Left throws ArgumentException.
					If VB.Left(sh, 1) = "#" Then
						SS = sh
						paax = CType(emx - slen, Integer)
						' pby = emy-9. The numerator is drawn at pby-13, the denominator at pby+11
						' and the fraction bar at pby+13.
						pby = CType(emy - 20 + 11, Integer)
						SS = SS.Remove(0, 1) + " "
						tu = CType(SS.IndexOf("/"), Integer)
						Dim ue = VB.Left(SS, tu)
						SS = SS.Remove(0, tu + 1) + "   　  "
						tu = CType(SS.IndexOf("#"), Integer)
						Dim sita = VB.Left(SS, tu)
						SS = SS.Remove(0, tu) + "    　 "

						' A numerator of "0" is drawn alone, and a denominator of "1" draws just
						' the numerator, so neither produces a bar. ptx then stays 0 for the
						' unit's position.
						If ue = "0" Then
							g.DrawString("0", fnt1, Brushes.Black, CType(paax + sinex, Single), CType(pby, Single))
							sinex = CType(sinex + 15, Integer)
							sintx = CType(sintx + 1, Integer)

						Else
							If sita = "1" Then
								g.DrawString(ue, fnt1, Brushes.Black, CType(paax + sinex, Single), CType(pby, Single))
								sinex = CType(sinex + ue.Length * 15, Integer)
								sintx = CType(sintx + ue.ToString.Length, Integer)
							Else
								' A shorter numerator is shifted right 7 px per missing character
								' to centre it, and the bar length follows the denominator. For
								' "1/12", pty=7 and ptx=31.
								If ue.ToString.Length < sita.ToString.Length Then
									pty = CType((sita.ToString.Length - ue.ToString.Length) * 7, Integer)
									g.DrawString(ue.ToString, fnt1, Brushes.Black, CType(paax + sinex + 5 + pty, Single), CType(pby - 13, Single))
									g.DrawString(sita.ToString, fnt1, Brushes.Black, CType(paax + sinex + 5, Single), CType(23 + pby - 12, Single))

									ptx = CType(sita.ToString.Length * 13 + 5, Integer)
									g.DrawLine(pen2b, paax + sinex + 5, CType(25 + pby - 12, Integer), CType(paax + sinex + ptx + 7, Integer), CType(25 + pby - 12, Integer))
									sintx = CType(sintx + sita.ToString.Length + 1, Integer)
								Else
									' The numerator is scanned character by character. A "√"
									' advances 17 px and starts the radical overbar 20 px after
									' it; ruto=6 lengthens the fraction bar and rutoc=2 nudges the
									' denominator right.
									pty = CType((ue.ToString.Length - sita.ToString.Length) * 7, Integer)
									ttt = CType(paax + sinex + 5, Integer)
									ruto = 0
									rutoa = 0
									rutob = 0
									rutoc = 0
									For jj = 0 To ue.Length - 1
										If ue.Substring(jj, 1) = "√" Then
											g.DrawString("√", fnt1, Brushes.Black, CType(ttt, Single), CType(pby - 12, Single))
											rutoa = CType(ttt + (15) + 5, Integer)
											ttt = CType(ttt + (15) + 2, Integer)
											ruto = 6
											rutoc = 2
										Else
											g.DrawString(ue.Substring(jj, 1), fnt1, Brushes.Black, CType(ttt, Single), CType(pby - 13, Single))
											ttt = ttt + 14
										End If
									Next
									If ruto = 6 Then
										rutob = CType(ttt + 5, Integer)
										g.DrawLine(pen2b, rutoa, pby - 10, rutob, pby - 10)
									End If
									g.DrawString(sita.ToString, fnt1, Brushes.Black, CType(paax + sinex + 5 + pty + rutoc, Single), CType(23 + pby - 12, Single))
									ptx = CType(ue.ToString.Length * 13 + 5, Integer)
									g.DrawLine(pen2b, paax + sinex + 5, CType(25 + pby - 12, Integer), CType(paax + sinex + ptx + 7 + ruto, Integer), CType(25 + pby - 12, Integer))
								End If
							End If
						End If
						' The unit is placed 5 px past the end of the fraction bar.
						If sen = True Then
							g.DrawString(sn, fnt1, Brushes.Black, CType(paax + sinex + ptx + 7 + ruto + 5, Single), CType(emy - 12, Single))

						End If
					Else

						' Here the ±20 exactly cancels the 10 px nudge, so lowercase-initial text
						' is centred on the stretched anchor.
						If sh >= "a" And SS < "{" Then
							If syurui = 1 Then
								emx = emx - 10 + 20
							Else
								emx = emx + 10 - 20
							End If

							g.DrawString(SS, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 18, Single))
							g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15 + 2, Single), CType(emy - 12, Single))
						Else
							SS = sh
							paax = CType(emx - slen, Integer)
							sinex = 0
							sintx = 0
							For TT = 1 To SS.Length
								If VB.Left(SS, 1) = "√" Then
									g.DrawString("√", fnt1, Brushes.Black, CType(paax, Single), CType(emy - 12, Single))
									paax = CType(paax + 14 + 5, Integer)
									sinex = CType(paax, Integer)
								Else
									g.DrawString(VB.Left(SS, 1), fnt1, Brushes.Black, CType(paax, Single), CType(emy - 12, Single))
									paax = CType(paax + 14, Integer)
								End If
								SS = SS.Substring(1)
							Next
							sintx = CType(paax + 7, Integer)
							If sinex <> 0 Then
								g.DrawLine(pen2b, sinex, emy - 12 + 2, sintx, emy - 12 + 1)
							End If
							' Unlike modori 0, the unit is drawn only when sen is True.
							If sen = True Then
								g.DrawString(sn, fnt1, Brushes.Black, CType(paax + 5, Single), CType(emy - 12, Single))
							End If
						End If

					End If
				End If
				' The returned length for modori 2 is the unscaled pixel length.
				saby = sab
			Case 3
				SS = Round(sab / bai).ToString
				If sen = True Then
					sn = "cm"
				End If
				barabe = SS + sn
				slen = CType(barabe.Length / 2 * 15, Integer)
				If write = True Then
					' Keeps only the 10 px nudge and, unlike modori 1, applies no 20 px shift.
					If SS >= "a" And SS < "{" Then
						g.DrawString(SS, fntcc, Brushes.Black, CType(emx - slen, Single), CType(emy - 18, Single))
						g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15 + 2, Single), CType(emy - 12, Single))
					Else
						g.DrawString(SS, fnt1, Brushes.Black, CType(emx - slen, Single), CType(emy - 12, Single))
						g.DrawString(sn, fnt1, Brushes.Black, CType(emx - slen + SS.Length * 15, Single), CType(emy - 12, Single))
					End If
				End If
				saby = sab
		End Select

		' Builds the same eight-point path as senho3 but draws it with the dashed npen.
		If write = True Then
			Dim pt1 = New Point(ax, ay)
			Dim pt2 = New Point(sinax1, sinay1)
			Dim pt3 = New Point(sinax2, sinay2)
			Dim pt4 = New Point(sinax3, sinay3)
			Dim pt5 = New Point(sinbx3, sinby3)
			Dim pt6 = New Point(sinbx2, sinby2)
			Dim pt7 = New Point(sinbx1, sinby1)
			Dim pt8 = New Point(bx, by)
			Dim pts = New Point() {pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8}
			g.DrawCurve(npen, pts, 0.2F)
		End If

		Senatai = CType(saby, Integer)

	End Function
End Class
