<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The single large bitmap, 1300 by 1935 pixels, is much taller than any of the 600-pixel
    ''' working canvases below, so it can hold several of them stacked on one surface.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935) 'キャンバスの作成
    Public gc As Graphics = Graphics.FromImage(canvas) 'キャンバスのGraphicsオブジェクト作成
    ''' <summary>
    ''' Each of these 600 by 600 bitmaps matches the size of PictureBox1.
    ''' </summary>
    Public kotacan1 As New Bitmap(600, 600)
    Public kotacan2 As New Bitmap(600, 600)
    Public kotacan3 As New Bitmap(600, 600)
    Public kotacan4 As New Bitmap(600, 600)
    Public kotacan5 As New Bitmap(600, 600)
    Public kotacan6 As New Bitmap(600, 600)
    ''' <summary>
    ''' Each GraphicsN draws straight onto the bitmap it was created from, so drawing through gc1
    ''' changes kotacan1 itself and nothing needs copying back.
    ''' </summary>
    Private gc1 As Graphics = Graphics.FromImage(kotacan1) 'キャンバスのGraphicsオブジェクト作成
    Private gc2 As Graphics = Graphics.FromImage(kotacan2)
    Private gc3 As Graphics = Graphics.FromImage(kotacan3)
    Private gc4 As Graphics = Graphics.FromImage(kotacan4)
    Private gc5 As Graphics = Graphics.FromImage(kotacan5)
    Private gc6 As Graphics = Graphics.FromImage(kotacan6)
    ''' <summary>
    ''' These strips are 600 wide like kotacan1 to kotacan6, so each matches the width of one 600 by
    ''' 600 canvas and is one twelfth of its height.
    ''' </summary>
    Public g4can1 As New Bitmap(600, 50)
    Public g4can2 As New Bitmap(600, 50)
    Public g4can3 As New Bitmap(600, 50)
    Public g4can4 As New Bitmap(600, 50)
    Public g4can5 As New Bitmap(600, 50)
    Public g4can6 As New Bitmap(600, 50)
    ''' <summary>
    ''' g4c1 to g4c6 are bound one-to-one to g4can1 to g4can6, in the same order as gc1 to gc6 with
    ''' kotacan1 to kotacan6.
    ''' </summary>
    Private g4c1 As Graphics = Graphics.FromImage(g4can1) 'キャンバスのGraphicsオブジェクト作成
    Private g4c2 As Graphics = Graphics.FromImage(g4can2)
    Private g4c3 As Graphics = Graphics.FromImage(g4can3)
    Private g4c4 As Graphics = Graphics.FromImage(g4can4)
    Private g4c5 As Graphics = Graphics.FromImage(g4can5)
    Private g4c6 As Graphics = Graphics.FromImage(g4can6)
    Private g4can As New Bitmap(600, 50) 'キャンバスの作成
    Private g44 As Graphics = Graphics.FromImage(g4can) 'キャンバスのGraphicsオブジェクト作成
    Private img As New Bitmap(600, 600) 'キャンバスの作成
    'Object.Graphicsオブジェクトの作成
    Private g As Graphics = Graphics.FromImage(img) 'キャンバスのGraphicsオブジェクト作成
    Private img2 As New Bitmap(600, 600) 'キャンバスの作成
    'Object.Graphicsオブジェクトの作成
    Private g2 As Graphics = Graphics.FromImage(img2) 'キャンバスのGraphicsオブジェクト作成
    ''' <summary>
    ''' img3 is 300 by 400, while PictureBox3 is 275 by 350, so the box shows only part of this
    ''' bitmap unless it is scaled.
    ''' </summary>
    Private img3 As New Bitmap(300, 400) 'キャンバスの作成
    'Object.Graphicsオブジェクトの作成
    Private g3 As Graphics = Graphics.FromImage(img3) 'キャンバスのGraphicsオブジェクト作成
    ''' <summary>
    ''' 600 by 102 pixels, the same width as PictureBox1 but much shorter.
    ''' </summary>
    Private img4 As New Bitmap(600, 102)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic) 'Object.Graphicsオブジェクトの作成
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
    ''' hpen and npen start out the same as pen1b, but they are separate Pen objects, so changing
    ''' the colour, width or dash of one leaves the others unchanged.
    ''' </summary>
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random is shared by the form. On .NET Framework, new instances created in quick
    ''' succession can get the same time-based seed and repeat the same numbers.
    ''' </summary>
    Private rnd As New Random()
    ''' <summary>
    ''' A bound of 30 gives 31 slots, indices 0 to 30.
    ''' </summary>
    Public monkota(30) As Integer
    ''' <summary>
    ''' Declared with the same bound as monkota, so index i in both arrays can describe the same
    ''' item.
    ''' </summary>
    Public monkotas(30) As String
    Public monnum As Integer

    ''' <summary>
    ''' In Visual Basic, field initializers run before the rest of the constructor body, so every
    ''' bitmap, Graphics, font and pen above exists before the controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when the call comes from the finalizer, and then managed
            ' components are left alone. InitializeComponent here never assigns components, so the
            ' Nothing check is what stops this line from throwing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is still disposed when components.Dispose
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
        Me.PictureBox3.Location = New System.Drawing.Point(617, 183)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(275, 350)
        Me.PictureBox3.TabIndex = 327
        Me.PictureBox3.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(629, 151)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(71, 26)
        Me.Button9.TabIndex = 326
        Me.Button9.Text = "ヒント"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(672, 560)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(71, 26)
        Me.Button8.TabIndex = 325
        Me.Button8.Text = "6題印刷"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(717, 151)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(71, 26)
        Me.Button7.TabIndex = 324
        Me.Button7.Text = "答え"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(717, 95)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 26)
        Me.Button6.TabIndex = 323
        Me.Button6.Text = "問題6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(717, 63)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 26)
        Me.Button5.TabIndex = 322
        Me.Button5.Text = "問題5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(717, 31)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 26)
        Me.Button4.TabIndex = 321
        Me.Button4.Text = "問題4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(629, 95)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 26)
        Me.Button3.TabIndex = 320
        Me.Button3.Text = "問題3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(629, 63)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 26)
        Me.Button2.TabIndex = 319
        Me.Button2.Text = "問題2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.TabIndex = 318
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(629, 31)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 26)
        Me.Button1.TabIndex = 317
        Me.Button1.Text = "問題1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form71
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(898, 618)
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
        Me.Name = "Form71"
        Me.Text = "Form71"
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets event handlers bind to these fields with Handles clauses, and assigning a
    ''' new control to a field moves the handlers to that control.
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
    ''' Counts bytes in Shift_JIS, so a full-width character counts 2 and a half-width one counts 1:
    ''' "比例" gives 4 and "ab" gives 2. Passing Nothing throws.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up again on every call, and GetByteCount only counts the bytes
        ' without building the encoded array.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function 'LenB
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer than it:
    ''' sRight("12345", 2) is "45". It counts characters, not the Shift_JIS bytes that LenB counts,
    ''' and a negative iLength throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' When iLength equals the length, the start index is 0 and the whole string comes back.
        ' For example, sRight("12345", 2) starts at index 5 - 2 = 3.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function 'sRight
    ''' <summary>
    ''' Same rule taken from the left: sLeft("12345", 2) is "12" and sLeft("ab", 5) is "ab". A
    ''' negative iLength throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' An iLength of 0 passes this test and Substring(0, 0) returns an empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function 'sLeft
End Class
