<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElMa2DPos1
  Inherits System.Windows.Forms.Form

  'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Windows フォーム デザイナで必要です。
  Private components As System.ComponentModel.IContainer

  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents Button2 As System.Windows.Forms.Button
  Friend WithEvents Button3 As System.Windows.Forms.Button
  Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
  Friend WithEvents Button4 As System.Windows.Forms.Button
  Friend WithEvents Button6 As System.Windows.Forms.Button
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents Button5 As System.Windows.Forms.Button

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.RadioButton1 = New System.Windows.Forms.RadioButton()
    Me.RadioButton2 = New System.Windows.Forms.RadioButton()
    Me.Button4 = New System.Windows.Forms.Button()
    Me.Button5 = New System.Windows.Forms.Button()
    Me.Button6 = New System.Windows.Forms.Button()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.CheckBox1 = New System.Windows.Forms.CheckBox()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Label1.Location = New System.Drawing.Point(168, 56)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(576, 32)
    Me.Label1.TabIndex = 10
    Me.Label1.Text = "Label1"
    '
    'PictureBox1
    '
    Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PictureBox1.Location = New System.Drawing.Point(160, 96)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(600, 450)
    Me.PictureBox1.TabIndex = 1
    Me.PictureBox1.TabStop = False
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
    Me.Label2.Location = New System.Drawing.Point(570, 16)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(201, 12)
    Me.Label2.TabIndex = 15
    Me.Label2.Text = "マウスドラッグ矩形により部分拡大できます"
    '
    'Button1
    '
    Me.Button1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.Button1.Location = New System.Drawing.Point(24, 16)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(80, 24)
    Me.Button1.TabIndex = 5
    Me.Button1.Text = "コピー印刷"
    Me.Button1.UseVisualStyleBackColor = False
    '
    'Button2
    '
    Me.Button2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.Button2.Location = New System.Drawing.Point(128, 16)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(80, 24)
    Me.Button2.TabIndex = 6
    Me.Button2.Text = "中止"
    Me.Button2.UseVisualStyleBackColor = False
    '
    'Button3
    '
    Me.Button3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.Button3.Location = New System.Drawing.Point(236, 16)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(80, 24)
    Me.Button3.TabIndex = 7
    Me.Button3.Text = "全要素描画"
    Me.Button3.UseVisualStyleBackColor = False
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(15, 304)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(128, 16)
    Me.Label3.TabIndex = 16
    Me.Label3.Text = "＜右直角回転で表示＞"
    '
    'Label4
    '
    Me.Label4.Location = New System.Drawing.Point(15, 364)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(104, 16)
    Me.Label4.TabIndex = 17
    Me.Label4.Text = "等高線の分割数"
    '
    'Label5
    '
    Me.Label5.Location = New System.Drawing.Point(15, 383)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(56, 16)
    Me.Label5.TabIndex = 18
    Me.Label5.Text = "（標準10）"
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(72, 383)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(56, 19)
    Me.TextBox1.TabIndex = 19
    Me.TextBox1.Text = "TextBox1"
    '
    'Label6
    '
    Me.Label6.Location = New System.Drawing.Point(15, 425)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(128, 16)
    Me.Label6.TabIndex = 20
    Me.Label6.Text = "等高線図の値"
    '
    'RadioButton1
    '
    Me.RadioButton1.Location = New System.Drawing.Point(17, 444)
    Me.RadioButton1.Name = "RadioButton1"
    Me.RadioButton1.Size = New System.Drawing.Size(128, 18)
    Me.RadioButton1.TabIndex = 21
    '
    'RadioButton2
    '
    Me.RadioButton2.Location = New System.Drawing.Point(17, 466)
    Me.RadioButton2.Name = "RadioButton2"
    Me.RadioButton2.Size = New System.Drawing.Size(128, 18)
    Me.RadioButton2.TabIndex = 22
    '
    'Button4
    '
    Me.Button4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.Button4.Location = New System.Drawing.Point(340, 16)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(88, 24)
    Me.Button4.TabIndex = 23
    Me.Button4.Text = "再描画"
    Me.Button4.UseVisualStyleBackColor = False
    '
    'Button5
    '
    Me.Button5.BackColor = System.Drawing.SystemColors.ControlLight
    Me.Button5.Location = New System.Drawing.Point(452, 16)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(96, 24)
    Me.Button5.TabIndex = 24
    Me.Button5.Text = "標準条件に設定"
    Me.Button5.UseVisualStyleBackColor = False
    '
    'Button6
    '
    Me.Button6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
    Me.Button6.Location = New System.Drawing.Point(17, 62)
    Me.Button6.Name = "Button6"
    Me.Button6.Size = New System.Drawing.Size(114, 24)
    Me.Button6.TabIndex = 25
    Me.Button6.Text = "標準・全画面切換"
    Me.Button6.UseVisualStyleBackColor = False
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.ForeColor = System.Drawing.SystemColors.Highlight
    Me.Label7.Location = New System.Drawing.Point(20, 124)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(118, 48)
    Me.Label7.TabIndex = 26
    Me.Label7.Text = "マウス中ボタン、ホイール" & vbCrLf & "により移動、拡大・縮小" & vbCrLf & "できます" & vbCrLf & vbCrLf
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.ForeColor = System.Drawing.Color.Green
    Me.Label9.Location = New System.Drawing.Point(20, 196)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(124, 36)
    Me.Label9.TabIndex = 27
    Me.Label9.Text = "マウス右クリックで節点の" & vbCrLf & "値を表示できます" & vbCrLf & "（ESCキーで解除）" & vbCrLf
    '
    'CheckBox1
    '
    Me.CheckBox1.Location = New System.Drawing.Point(17, 336)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.Size = New System.Drawing.Size(128, 18)
    Me.CheckBox1.TabIndex = 28
    Me.CheckBox1.Text = "色の塗り分け"
    '
    'ElMa2DPos1
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.ClientSize = New System.Drawing.Size(776, 566)
    Me.Controls.Add(Me.CheckBox1)
    Me.Controls.Add(Me.Label9)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Button6)
    Me.Controls.Add(Me.Button5)
    Me.Controls.Add(Me.Button4)
    Me.Controls.Add(Me.RadioButton2)
    Me.Controls.Add(Me.RadioButton1)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.Label1)
    Me.KeyPreview = True
    Me.Name = "ElMa2DPos1"
    Me.Text = "ElMa2DPos1"
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub
End Class
