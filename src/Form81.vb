' Sets up the form's drawing state and a few shared string helpers. Each bitmap field gets its own
' Graphics object when the form is constructed, so later drawing through gc, gc1–gc6 or g4c1–g4c6
' lands on the matching bitmap. The form also keeps fonts, pens, a Random and the parallel arrays
' monkota and monkotas for other code to use. LenB, sRight and sLeft are Shared, so they can be
' called without a form instance.
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class Form81
  Public canvas As New Bitmap(1300, 1935)
  ''' <summary>
  ''' gc stays bound to the bitmap canvas held at construction, so assigning a new Bitmap to canvas
  ''' leaves gc drawing on the old one.
  ''' </summary>
  Public gc As Graphics = Graphics.FromImage(canvas)
  Public kotacan1 As New Bitmap(600, 600), kotacan2 As New Bitmap(600, 600), kotacan3 As New Bitmap(600, 600), kotacan4 As New Bitmap(600, 600), kotacan5 As New Bitmap(600, 600), kotacan6 As New Bitmap(600, 600)
  Dim gc1 As Graphics = Graphics.FromImage(kotacan1), gc2 As Graphics = Graphics.FromImage(kotacan2), gc3 As Graphics = Graphics.FromImage(kotacan3), gc4 As Graphics = Graphics.FromImage(kotacan4), gc5 As Graphics = Graphics.FromImage(kotacan5), gc6 As Graphics = Graphics.FromImage(kotacan6)
  Public g4can1 As New Bitmap(600, 50), g4can2 As New Bitmap(600, 50), g4can3 As New Bitmap(600, 50), g4can4 As New Bitmap(600, 50), g4can5 As New Bitmap(600, 50), g4can6 As New Bitmap(600, 50)
  Dim g4c1 As Graphics = Graphics.FromImage(g4can1), g4c2 As Graphics = Graphics.FromImage(g4can2), g4c3 As Graphics = Graphics.FromImage(g4can3), g4c4 As Graphics = Graphics.FromImage(g4can4), g4c5 As Graphics = Graphics.FromImage(g4can5), g4c6 As Graphics = Graphics.FromImage(g4can6)
  Dim g4can As New Bitmap(600, 50), g44 As Graphics = Graphics.FromImage(g4can)
  Dim img As New Bitmap(600, 600), g As Graphics = Graphics.FromImage(img)
  Dim img2 As New Bitmap(600, 600), g2 As Graphics = Graphics.FromImage(img2)
  Dim img3 As New Bitmap(300, 400), g3 As Graphics = Graphics.FromImage(img3)
  Dim img4 As New Bitmap(600, 102), g4 As Graphics = Graphics.FromImage(img4)
  Dim pic As New Bitmap(600, 600), pg As Graphics = Graphics.FromImage(pic)
  Dim fntg As New Font("ＭＳ 明朝", 16), fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic), fntge As New Font("Times New Roman", 16, FontStyle.Italic), fnts As New Font("ＭＳ Ｐ明朝", 16), fnt As New Font("ＭＳ 明朝", 20), fntc As New Font("Times New Roman", 26), fntcc As New Font("Times New Roman", 23, FontStyle.Italic), fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic), fnt1 As New Font("ＭＳ Ｐゴシック", 20), fntt As New Font("ＭＳ Ｐゴシック", 12), fnte As New Font("Times New Roman", 32, FontStyle.Italic)
  Dim pen1b As New Pen(Color.Black, 1), pen2b As New Pen(Color.Black, 2), pen3b As New Pen(Color.Black, 3), pen4b As New Pen(Color.Black, 4), hpen As New Pen(Color.Black, 1), npen As New Pen(Color.Black, 1), pen1r As New Pen(Color.Red, 1)
  Dim rnd As New Random()
  ''' <summary>
  ''' Indices run 0 to 30, giving 31 slots, and monkotas has the same bounds.
  ''' </summary>
  Public monkota(30) As Integer
  Public monkotas(30) As String
  Public monnum As Integer

  Public Sub New()
    InitializeComponent()
  End Sub

  '文字数計算
  Public Shared Function LenB(ByVal stTarget As String) As Integer
    ' Counts bytes in the Shift_JIS encoding, not characters: one full-width kana counts 2 and an
    ' ASCII letter counts 1, so "あa" gives 3.
    Return (System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget))
  End Function

  '文字列の右側から指定した長さの文字を返す
  Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
    'iLengthで指定された長さがstTargetより長い場合はstTargetが返る
    If iLength <= stTarget.Length Then
      ' For "abcdef" and 2 this is Substring(4), giving "ef". A negative iLength passes the check,
      ' and Substring then throws ArgumentOutOfRangeException.
      Return (stTarget.Substring(stTarget.Length - iLength))
    Else
      Return (stTarget)
    End If
  End Function

  '文字列の左側から指定した長さの文字を返す
  Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
    'iLengthで指定された長さがstTargetより長い場合はstTargetが返る
    If iLength <= stTarget.Length Then
      ' For "abcdef" and 2 this gives "ab". A negative length throws here too.
      Return (stTarget.Substring(0, iLength))
    Else
      Return (stTarget)
    End If
  End Function


End Class
