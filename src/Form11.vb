Option Strict On

Imports System.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' canvas and kotacan are Public, so code outside this form can read or draw on them; the other
    ''' bitmaps and Graphics are private to the form.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Field initializers run in declaration order, so each bitmap exists before the Graphics
    ''' created from it.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan As New Bitmap(600, 600)
    ''' <summary>
    ''' Each private bitmap is paired with the Graphics on the next line, so drawing through g, g2,
    ''' g3, g4 or pg changes img, img2, img3, img4 or pic in that order.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(440, 540)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As New Bitmap(300, 300)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Sizes are in points, and if a named family is not installed, System.Drawing falls back to a
    ''' default family instead of throwing.
    ''' </summary>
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
    ''' <summary>
    ''' hpen and npen start out identical to pen1b, black and one unit wide.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' Keeping one Random for the form's life avoids the repeated sequences that time-seeded
    ''' instances created in quick succession can give.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' Visual Basic array bounds are inclusive, so these arrays hold 31 elements, indexes 0 to 30.
    ''' </summary>
    Public monkota(30) As Integer
    Public monkotas(30) As String
    Public monnum As Integer

    ''' <summary>
    ''' Field initializers have already run when this body starts, so every bitmap, Graphics, font
    ''' and pen exists before InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so it stays Nothing and this check
            ' keeps Dispose from calling through a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is disposed even if disposing the components
            ' throws.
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
        Me.PictureBox3.Location = New System.Drawing.Point(614, 236)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(275, 300)
        Me.PictureBox3.TabIndex = 261
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(625, 148)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 260
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(668, 557)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 259
        Me.Button8.Text = "6題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(713, 148)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 258
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(713, 92)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 26)
        Me.Button6.TabIndex = 257
        Me.Button6.Text = "問題6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(713, 60)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 26)
        Me.Button5.TabIndex = 256
        Me.Button5.Text = "問題5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(713, 28)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 26)
        Me.Button4.TabIndex = 255
        Me.Button4.Text = "問題4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(625, 92)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 254
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(625, 60)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 253
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(8, 9)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.TabIndex = 252
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(625, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 251
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form11
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(891, 618)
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
        Me.Name = "Form11"
        Me.Text = "Form11"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses.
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
    ''' Counts bytes in Shift_JIS, so full-width characters count two and half-width ones count one;
    ''' for example, "問題1" gives 5.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Passing Nothing makes GetByteCount throw rather than return zero.
        Return (System.Text.Encoding.GetEncoding( _
         "Shift_JIS").GetByteCount(stTarget))
    End Function
    Public Shared Function sRight(ByVal stTarget As String, _
       ByVal iLength As Integer) As String
        ' Lengths here are UTF-16 characters, not the byte counts LenB returns. A length beyond
        ' the string returns it whole, and a negative length makes Substring throw.
        If iLength > stTarget.Length Then Return (stTarget)
        ' For example, sRight("問題1", 2) starts at index 3 - 2 = 1 and returns "題1".
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    Public Shared Function sLeft(ByVal stTarget As String, _
       ByVal iLength As Integer) As String
        ' Same rules as sRight: an overlong length returns the whole string, and a negative one
        ' throws.
        If iLength > stTarget.Length Then Return (stTarget)
        ' For example, sLeft("問題1", 2) takes two characters from index 0 and returns "問題".
        Return stTarget.Substring(0, iLength)
    End Function
End Class
