<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    'キャンバス
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Each Graphics is bound to its bitmap when the field initializes, so assigning a new bitmap
    ''' to the field later leaves this Graphics drawing on the old one.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)

    Public kotacan As New Bitmap(600, 600)
    ''' <summary>
    ''' The Bitmap fields are declared before their Graphics because VB runs field initializers in
    ''' declaration order, so each FromImage call finds its bitmap already created. kotacan has no
    ''' Graphics bound here.
    ''' </summary>
    Private img As New Bitmap(600, 600)
    ''' <summary>
    ''' Same binding rule as gc: g draws on the img bitmap it was created with. img matches
    ''' PictureBox1's 600 by 600 size.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(440, 540)
    Private g2 As Graphics = Graphics.FromImage(img2)
    Private img3 As New Bitmap(300, 300)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private img4 As New Bitmap(400, 50)
    Private g4 As Graphics = Graphics.FromImage(img4)

    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Sizes are in points, the Font default unit; the ＭＳ faces are Japanese Mincho and Gothic
    ''' fonts.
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

    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen start identical to pen1b, but as separate Pen objects a width or style change
    ''' on one leaves the others unchanged.
    ''' </summary>
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)

    ''' <summary>
    ''' One Random kept for the form's lifetime lets successive draws continue a single sequence,
    ''' instead of new instances that may share a time-based seed.
    ''' </summary>
    Private rnd As New Random

    ''' <summary>
    ''' Bound 30 gives indexes 0 to 30, 31 slots.
    ''' </summary>
    Public monkota(30) As Integer
    ''' <summary>
    ''' monkotas has the same bound as monkota, so an index from 0 to 30 fits both arrays.
    ''' </summary>
    Public monkotas(30) As String
    Public monnum As Integer

    ''' <summary>
    ''' Field initializers run before this body, so all bitmaps, fonts and pens exist before the
    ''' controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally runs the base dispose even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed components
            ' are left alone.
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
        Me.PictureBox3.Location = New System.Drawing.Point(618, 239)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(275, 300)
        Me.PictureBox3.TabIndex = 272
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(629, 151)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 271
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(672, 560)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 270
        Me.Button8.Text = "6題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(717, 151)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 269
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(717, 95)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 26)
        Me.Button6.TabIndex = 268
        Me.Button6.Text = "問題6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(717, 63)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 26)
        Me.Button5.TabIndex = 267
        Me.Button5.Text = "問題5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(717, 31)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 26)
        Me.Button4.TabIndex = 266
        Me.Button4.Text = "問題4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(629, 95)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 265
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(629, 63)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 264
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.TabIndex = 263
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(629, 31)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 262
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form21
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 621)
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
        Me.Name = "Form21"
        Me.Text = "Form21"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These fields stay Nothing until InitializeComponent assigns them, and WithEvents lets
    ''' handlers attach through Handles clauses.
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
    ''' A Nothing argument makes GetByteCount throw.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts Shift_JIS bytes, not characters: full-width text counts two per character and
        ' half-width one, so "比例" gives 4 and "ab" gives 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Counts UTF-16 characters, unlike LenB: sRight("abcdef", 2) takes Substring(4) and gives
    ''' "ef".
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length longer than the string returns it whole; a negative length makes Substring
        ' throw.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    ''' <summary>
    ''' sLeft("abcdef", 2) gives "ab", and a length equal to the string's length returns it whole
    ''' through Substring.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Same rule as sRight: an oversize length returns the whole string, a negative one throws.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            Return stTarget.Substring(0, iLength)
        End If
    End Function
End Class
