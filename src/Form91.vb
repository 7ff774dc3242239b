<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent creates and places the picture boxes and buttons only; nothing in this
    ''' file attaches a handler to any of them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs if disposing components throws.
        Try
            ' InitializeComponent never assigns the components container, so it stays Nothing and
            ' this branch is skipped; when disposing is False the managed container is left alone.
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
        Me.PictureBox3.Location = New System.Drawing.Point(3, 12)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(1141, 100)
        Me.PictureBox3.TabIndex = 423
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(1229, 54)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 422
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(1229, 21)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 421
        Me.Button8.Text = "3題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(1229, 86)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 420
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1150, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 419
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1150, 54)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 418
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(3, 118)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1300, 600)
        Me.PictureBox1.TabIndex = 417
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1150, 22)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 416
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form91
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1314, 725)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form91"
        Me.Text = "Form91"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets methods bind to these controls with Handles clauses. The three problem
    ''' buttons form a column at x 1150, and the print, hint and answer buttons form one at x 1229.
    ''' </summary>
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button1 As Button

    '共有変数の宣言
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Field initializers run before InitializeComponent, so every bitmap and Graphics here exists
    ''' before any control event fires.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Each of these 600 by 600 bitmaps gets its own Graphics below, so drawing through one never
    ''' touches the others.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Public kotacan2 As New Bitmap(600, 600)
    Public kotacan3 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Dim gc2 As Graphics = Graphics.FromImage(kotacan2)
    Dim gc3 As Graphics = Graphics.FromImage(kotacan3)

    ''' <summary>
    ''' These are three 600 by 50 strips, each paired with its own Graphics.
    ''' </summary>
    Public g4can1 As New Bitmap(600, 50)
    Public g4can2 As New Bitmap(600, 50)
    Public g4can3 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)
    Dim g4c2 As Graphics = Graphics.FromImage(g4can2)
    Dim g4c3 As Graphics = Graphics.FromImage(g4can3)

    ''' <summary>
    ''' A fourth strip of the same 600 by 50 size, kept private to the form unlike the three public
    ''' ones.
    ''' </summary>
    Dim g4can As New Bitmap(600, 50)
    Dim g44 As Graphics = Graphics.FromImage(g4can)

    ''' <summary>
    ''' Same size as PictureBox1, so changing one means changing the other.
    ''' </summary>
    Dim img As New Bitmap(1300, 600)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' 1143 by 100 is two pixels wider than PictureBox3's 1141 by 100, with the same height.
    ''' </summary>
    Dim img3 As New Bitmap(1143, 100)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' fntn and fnti share the same face, the same 20-point size and the same italic style.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' hpen and npen start out the same as pen1b, black and one pixel wide.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    ''' <summary>
    ''' Created once with the form, so every random draw comes from this one sequence.
    ''' </summary>
    Dim rnd As New Random
    ''' <summary>
    ''' Upper bound 40 means 41 slots, indices 0 to 40.
    ''' </summary>
    Public monkotas(40) As String
    ''' <summary>
    ''' monnum holds 0 until some code assigns it.
    ''' </summary>
    Public monnum As Integer
    Dim kx, ky As Integer
    Dim hx, hy As Single

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts Shift_JIS bytes, so a full-width character counts 2 and a half-width one 1; for
        ' example "比例1" gives 5.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount((stTarget))
    End Function

    '右からiLength文字を返す関数
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length longer than the string returns the whole string; for example sRight("12345", 2)
        ' gives "45" and sRight("45", 9) gives "45". A negative length throws from Substring.
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            ' A length of 0 starts the substring at Length and returns an empty string.
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

    '左からiLength文字を返す関数
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Same rule as sRight, from the left; for example sLeft("12345", 2) gives "12".
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            ' Substring counts from index 0, so an iLength equal to the string's length also
            ' returns the whole string.
            Return stTarget.Substring(0, iLength)
        End If
    End Function

End Class
