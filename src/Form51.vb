' Holds the drawing state for this form: one 1300x1935 canvas, six 600x600 bitmaps, six 600x50
' strips and several scratch bitmaps, each with a Graphics object drawing onto it, plus shared
' fonts, pens and a Random. It also keeps two 31-slot arrays with a count, and three shared string
' helpers that measure Shift_JIS byte length and cut a string from the left or right.
Partial Public Class Form51
    ''' <summary>
    ''' Fields start in declaration order, so canvas already exists when gc is created from it on
    ''' the next line; anything drawn through gc lands on canvas.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Each kotacanN is paired with gcN below, so drawing through gcN changes only kotacanN.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Public kotacan2 As New Bitmap(600, 600)
    Public kotacan3 As New Bitmap(600, 600)
    Public kotacan4 As New Bitmap(600, 600)
    Public kotacan5 As New Bitmap(600, 600)
    Public kotacan6 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Dim gc2 As Graphics = Graphics.FromImage(kotacan2)
    Dim gc3 As Graphics = Graphics.FromImage(kotacan3)
    Dim gc4 As Graphics = Graphics.FromImage(kotacan4)
    Dim gc5 As Graphics = Graphics.FromImage(kotacan5)
    Dim gc6 As Graphics = Graphics.FromImage(kotacan6)
    ''' <summary>
    ''' Each g4canN is paired with g4cN below.
    ''' </summary>
    Public g4can1 As New Bitmap(600, 50)
    Public g4can2 As New Bitmap(600, 50)
    Public g4can3 As New Bitmap(600, 50)
    Public g4can4 As New Bitmap(600, 50)
    Public g4can5 As New Bitmap(600, 50)
    Public g4can6 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    Dim g4c2 As Graphics = Graphics.FromImage(g4can2)
    Dim g4c3 As Graphics = Graphics.FromImage(g4can3)
    Dim g4c4 As Graphics = Graphics.FromImage(g4can4)
    Dim g4c5 As Graphics = Graphics.FromImage(g4can5)
    Dim g4c6 As Graphics = Graphics.FromImage(g4can6)
    Dim g4can As New Bitmap(600, 50)
    Dim g44 As Graphics = Graphics.FromImage(g4can)
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As New Bitmap(300, 400)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 102)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' An upper bound of 30 gives 31 slots in each array, indices 0 through 30.
    ''' </summary>
    Public monkota(30) As Integer
    Public monkotas(30) As String
    Public monnum As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Counts bytes rather than characters, so "Aあ" gives 3: one byte for "A" and two for "あ".
    ''' </summary>
    Shared Function LenB(stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Keeps the last iLength characters: "abcde" with 3 gives "cde", and an iLength of 0 gives "".
    ''' When iLength is longer than the string, the whole string comes back.
    ''' </summary>
    Shared Function sRight(stTarget As String, iLength As Integer) As String

        If (iLength > stTarget.Length) Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If

    End Function
    ''' <summary>
    ''' Keeps the first iLength characters: "abcde" with 2 gives "ab". When iLength is longer than
    ''' the string, the whole string comes back.
    ''' </summary>
    Shared Function sLeft(stTarget As String, iLength As Integer) As String

        If (iLength > stTarget.Length) Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If

    End Function
End Class
