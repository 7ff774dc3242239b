<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(260, 30)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "1 変域と比例"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 48)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(260, 30)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "2 比例の式"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 84)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(260, 30)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "3 比例の表とグラフ"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 120)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(260, 30)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "4 比例のグラフ"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(12, 156)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(260, 30)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "5 反比例"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(12, 192)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(260, 30)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "6 反比例の表とグラフ"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 228)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(260, 30)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "7 反比例のグラフ"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(12, 264)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(260, 30)
        Me.Button8.TabIndex = 7
        Me.Button8.Text = "8 比例のグラフと変域"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(12, 300)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(260, 30)
        Me.Button9.TabIndex = 8
        Me.Button9.Text = "8 反比例のグラフと変域"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(12, 336)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(260, 30)
        Me.Button10.TabIndex = 9
        Me.Button10.Text = "9 比例と反比例の利用"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 378)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button10)
        Me.Name = "Form1"
        Me.Text = "比例・反比例"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
End Class
