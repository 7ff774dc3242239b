Imports System.Drawing.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up a drawing form with a 600×600 white picture box on the left, a smaller 275×350 white
    ''' picture box, and nine buttons to its right labeled 問題1–問題6, ヒント, 答え and 6題印刷. The shared
    ''' helpers LenB, sLeft and sRight measure and cut strings; LenB counts Shift_JIS bytes, while
    ''' the other two cut by characters. The fields are built before the constructor body runs
    ''' InitializeComponent: off-screen bitmaps, each paired with a Graphics drawing into it, plus
    ''' fonts, pens, one Random and two 31-slot arrays with a counter.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing components throws.
        Try
            ' components stays Nothing unless the designer added container-held components; when
            ' disposing is False (finalizer path), other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.White
        Me.PictureBox3.Location = New System.Drawing.Point(617, 183)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(275, 350)
        Me.PictureBox3.TabIndex = 316
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(629, 151)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 315
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(672, 560)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 314
        Me.Button8.Text = "6題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(717, 151)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 313
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(717, 95)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 26)
        Me.Button6.TabIndex = 312
        Me.Button6.Text = "問題6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(717, 63)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 26)
        Me.Button5.TabIndex = 311
        Me.Button5.Text = "問題5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(717, 31)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 26)
        Me.Button4.TabIndex = 310
        Me.Button4.Text = "問題4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(629, 95)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 309
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(629, 63)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 308
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.TabIndex = 307
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(629, 31)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 306
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form61
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(903, 622)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form61"
        Me.Text = "Form61"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls; each is Nothing until
    ''' InitializeComponent assigns it in the constructor.
    ''' </summary>
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button1 As Button

    ''' <summary>
    ''' A Nothing stTarget makes GetByteCount throw ArgumentNullException, not return 0.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts bytes in Shift_JIS, so full-width characters count 2 and half-width ones 1; "aあ"
        ' gives 3, while its Length is 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Cuts by characters, not bytes. An over-long iLength returns the whole string;
    ''' sRight("12345", 2) gives "45". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' When iLength equals Length, this test fails and Substring(0) still returns the whole
        ' string.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function
    ''' <summary>
    ''' Same rules from the left end: sLeft("12345", 2) gives "12", and sLeft("12", 5) gives "12".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A negative iLength passes this test and then makes Substring throw.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function


    ''' <summary>
    ''' gc stays bound to this bitmap, so replacing canvas needs a new Graphics too.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' These six 600×600 bitmaps match PictureBox1's size, so each can fill that box pixel for
    ''' pixel.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Public kotacan2 As New Bitmap(600, 600)
    Public kotacan3 As New Bitmap(600, 600)
    Public kotacan4 As New Bitmap(600, 600)
    Public kotacan5 As New Bitmap(600, 600)
    Public kotacan6 As New Bitmap(600, 600)
    ''' <summary>
    ''' Field initializers run in declaration order, so each bitmap must be declared before the
    ''' Graphics made from it.
    ''' </summary>
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Dim gc2 As Graphics = Graphics.FromImage(kotacan2)
    Dim gc3 As Graphics = Graphics.FromImage(kotacan3)
    Dim gc4 As Graphics = Graphics.FromImage(kotacan4)
    Dim gc5 As Graphics = Graphics.FromImage(kotacan5)
    Dim gc6 As Graphics = Graphics.FromImage(kotacan6)
    ''' <summary>
    ''' These six 600×50 strips keep the 600 width of the larger bitmaps, so a strip spans one in
    ''' full.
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
    ''' <summary>
    ''' The seventh strip is private and separate from g4can1–g4can6, so drawing on g44 leaves those
    ''' six untouched.
    ''' </summary>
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
    ''' <summary>
    ''' The Font constructor substitutes a default family when the named one is not installed, so
    ''' layout measured on such a machine may differ.
    ''' </summary>
    Dim fntg As New Font("ＭＳ 明朝", 16, FontStyle.Regular)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16, FontStyle.Regular)
    Dim fnt As New Font("ＭＳ 明朝", 20, FontStyle.Regular)
    Dim fntc As New Font("Times New Roman", 26, FontStyle.Regular)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20, FontStyle.Regular)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Regular)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Pens are mutable, so any width or color change on one of these persists for every later draw
    ''' that uses it.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One shared Random keeps values varied; Random objects made in quick succession can share a
    ''' time-based seed.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' Upper bound 30 gives 31 slots, indices 0 to 30.
    ''' </summary>
    Public monkota(30) As Integer
    ''' <summary>
    ''' monkotas has the same 0–30 index range as monkota, so one index can address both arrays.
    ''' </summary>
    Public monkotas(30) As String
    ''' <summary>
    ''' Integer fields start at 0 until code assigns them.
    ''' </summary>
    Public monnum As Integer


End Class
