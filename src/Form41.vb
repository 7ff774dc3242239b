<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both fields are Public, so code outside this class can draw on or read this 1300x1935
    ''' bitmap. gc is created by the field initializer and stays tied to this Bitmap object, so
    ''' assigning a new Bitmap to canvas later would leave gc drawing on the old one.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Six 600x600 bitmaps, the same size as PictureBox1. Each is paired by number with a private
    ''' Graphics below (kotacan1 with gc1 through kotacan6 with gc6), so outside code can read a
    ''' bitmap but only this class holds its Graphics.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Public kotacan2 As New Bitmap(600, 600)
    Public kotacan3 As New Bitmap(600, 600)
    Public kotacan4 As New Bitmap(600, 600)
    Public kotacan5 As New Bitmap(600, 600)
    Public kotacan6 As New Bitmap(600, 600)
    Private gc1 As Graphics = Graphics.FromImage(kotacan1)
    Private gc2 As Graphics = Graphics.FromImage(kotacan2)
    Private gc3 As Graphics = Graphics.FromImage(kotacan3)
    Private gc4 As Graphics = Graphics.FromImage(kotacan4)
    Private gc5 As Graphics = Graphics.FromImage(kotacan5)
    Private gc6 As Graphics = Graphics.FromImage(kotacan6)
    ''' <summary>
    ''' Six 600x50 strips, each paired by number with g4c1 to g4c6. The g4can/g44 pair further down
    ''' is a seventh strip of the same size with its own Graphics.
    ''' </summary>
    Public g4can1 As New Bitmap(600, 50)
    Public g4can2 As New Bitmap(600, 50)
    Public g4can3 As New Bitmap(600, 50)
    Public g4can4 As New Bitmap(600, 50)
    Public g4can5 As New Bitmap(600, 50)
    Public g4can6 As New Bitmap(600, 50)
    Private g4c1 As Graphics = Graphics.FromImage(g4can1)
    Private g4c2 As Graphics = Graphics.FromImage(g4can2)
    Private g4c3 As Graphics = Graphics.FromImage(g4can3)
    Private g4c4 As Graphics = Graphics.FromImage(g4can4)
    Private g4c5 As Graphics = Graphics.FromImage(g4can5)
    Private g4c6 As Graphics = Graphics.FromImage(g4can6)
    Private g4can As New Bitmap(600, 50)
    Private g44 As Graphics = Graphics.FromImage(g4can)
    ''' <summary>
    ''' img, img2 and pic are 600x600, the same size as PictureBox1. img3 is 300x400 and img4 is
    ''' 600x102. Each has its own Graphics, so drawing on one never touches another.
    ''' </summary>
    Private img As New Bitmap(600, 600)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    Private img3 As New Bitmap(300, 400)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private img4 As New Bitmap(600, 102)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Sizes are in points, the Font default unit. If a named face is not installed, GDI+
    ''' substitutes another font rather than throwing.
    ''' </summary>
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Widths are in pixels at the default scale. hpen and npen start out identical, but they are
    ''' separate objects, so changing a property on one leaves the other unchanged.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random per form, seeded once when the form is built. Repeated draws continue a single
    ''' sequence, instead of coming from new instances created in quick succession that could share
    ''' a time-based seed.
    ''' </summary>
    Private rnd As New Random()
    ''' <summary>
    ''' A VB bound of 30 gives 31 slots, indices 0 to 30.
    ''' </summary>
    Public monkota(30) As Integer
    ''' <summary>
    ''' Same bound as monkota, so the two arrays can be indexed together.
    ''' </summary>
    Public monkotas(30) As String
    ''' <summary>
    ''' Defaults to 0 until some code assigns it.
    ''' </summary>
    Public monnum As Integer

    ''' <summary>
    ''' VB runs the field initializers above before this body, so every bitmap, Graphics, font and
    ''' pen already exists when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even when disposing the components throws.
        Try
            ' disposing is False on the finalizer path, and then the managed components must not
            ' be touched, so only the base call below runs.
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
        Me.PictureBox3.TabIndex = 294
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(629, 151)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 293
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(672, 560)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 292
        Me.Button8.Text = "6題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(717, 151)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 291
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(717, 95)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 26)
        Me.Button6.TabIndex = 290
        Me.Button6.Text = "問題6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(717, 63)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 26)
        Me.Button5.TabIndex = 289
        Me.Button5.Text = "問題5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(717, 31)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 26)
        Me.Button4.TabIndex = 288
        Me.Button4.Text = "問題4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(629, 95)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 287
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(629, 63)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 286
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.TabIndex = 285
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(629, 31)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 284
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form41
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(901, 621)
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
        Me.Name = "Form41"
        Me.Text = "Form41"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the partial class attach to these controls with
    ''' Handles clauses.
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

    '文字列が何バイトあるかを返す
    Public Shared Function LenB( _
        ByVal stTarget As String) As Integer
        ' Full-width characters count two bytes and half-width ones count one, so "ab" gives 2 and
        ' "比例" gives 4. Passing Nothing throws instead of returning 0.
        Return _
            System.Text.Encoding.GetEncoding("Shift_JIS"). _
            GetByteCount(stTarget)
    End Function

    '文字列の右側を文字数指定で取り出す
    Public Shared Function sRight( _
        ByVal stTarget As String, _
        ByVal iLength As Integer) As String
        ' Counts in characters, not bytes. When iLength is longer than the string, the whole
        ' string comes back instead of an error, so sRight("12", 5) gives "12". sRight("12345", 2)
        ' gives "45". A negative iLength or a Nothing string throws.
        If iLength <= stTarget.Length Then
            ' The start index is Length minus iLength, so "12345" with 2 starts at 3. An iLength
            ' of 0 starts at Length and gives "".
            Return _
                stTarget.Substring( _
                    stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    '文字列の左側を文字数指定で取り出す
    Public Shared Function sLeft( _
        ByVal stTarget As String, _
        ByVal iLength As Integer) As String
        ' sLeft("12345", 2) gives "12". When iLength is longer than the string, the whole string
        ' comes back unchanged. A negative iLength makes Substring throw.
        If iLength <= stTarget.Length Then
            ' An iLength equal to the length returns the whole string, and 0 returns "".
            Return _
                stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
End Class
