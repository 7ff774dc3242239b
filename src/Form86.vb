' Holds a preallocated set of off-screen bitmaps, each with a Graphics object drawing onto it,
' plus shared fonts, pens, a random generator and public arrays. It also supplies static string
' helpers for Shift_JIS byte length and for clamped left and right substrings.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Text

Partial Public Class Form86
    ''' <summary>
    ''' Instance field initializers run in declaration order, so each bitmap must be declared before
    ''' the Graphics created from it.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The six 600x600 kotacan bitmaps pair in order with gc1 through gc6.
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
    ''' The six 600x50 strips pair in order with g4c1 through g4c6.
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
    ''' <summary>
    ''' A single instance is created per form, so successive Next calls draw from one sequence.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' VB array bounds are upper indices, so both arrays have 31 slots, 0 through 30.
    ''' </summary>
    Public monkota(30) As Integer
    Public monkotas(30) As String
    Public monnum As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Counts bytes, not characters: under Shift_JIS a half-width letter is 1 byte and a full-width
    ''' kana is 2, so "aあ" gives 3.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Takes the last iLength UTF-16 characters, or the whole string when it is shorter; ("abcde",
    ''' 2) gives "de" and ("ab", 5) gives "ab".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If stTarget.Length >= iLength Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Mirrors sRight from the start of the string and counts characters rather than the bytes LenB
    ''' counts; ("abcde", 2) gives "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If stTarget.Length >= iLength Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
End Class
