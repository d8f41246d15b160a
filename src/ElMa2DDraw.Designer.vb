<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElMa2DDraw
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
  Friend WithEvents Button4 As System.Windows.Forms.Button
  Friend WithEvents Button6 As System.Windows.Forms.Button
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.Button4 = New System.Windows.Forms.Button()
    Me.Button6 = New System.Windows.Forms.Button()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.CheckBox1 = New System.Windows.Forms.CheckBox()
    Me.CheckBox2 = New System.Windows.Forms.CheckBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.RadioButton1 = New System.Windows.Forms.RadioButton()
    Me.RadioButton2 = New System.Windows.Forms.RadioButton()
    Me.RadioButton3 = New System.Windows.Forms.RadioButton()
    Me.RadioButton4 = New System.Windows.Forms.RadioButton()
    Me.RadioButton5 = New System.Windows.Forms.RadioButton()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.RadioButton6 = New System.Windows.Forms.RadioButton()
    Me.RadioButton7 = New System.Windows.Forms.RadioButton()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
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
    Me.Label2.Location = New System.Drawing.Point(450, 16)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(300, 12)
    Me.Label2.TabIndex = 15
    Me.Label2.Text = "マウスドラッグ矩形により部分拡大・データ選択できます"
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
    Me.Label7.Location = New System.Drawing.Point(20, 96)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(118, 36)
    Me.Label7.TabIndex = 26
    Me.Label7.Text = "マウス中ボタン、ホイール" & vbCrLf & "により移動、拡大・縮小" & vbCrLf & "できます"
    '
    'CheckBox1
    '
    Me.CheckBox1.Location = New System.Drawing.Point(20, 140)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.Size = New System.Drawing.Size(128, 16)
    Me.CheckBox1.TabIndex = 27
    Me.CheckBox1.Text = "材料の色塗り"
    '
    'CheckBox2
    '
    Me.CheckBox2.Location = New System.Drawing.Point(20, 160)
    Me.CheckBox2.Name = "CheckBox2"
    Me.CheckBox2.Size = New System.Drawing.Size(128, 16)
    Me.CheckBox2.TabIndex = 28
    Me.CheckBox2.Text = "節点・要素番号"
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.RadioButton1)
    Me.GroupBox1.Controls.Add(Me.RadioButton2)
    Me.GroupBox1.Controls.Add(Me.RadioButton3)
    Me.GroupBox1.Controls.Add(Me.RadioButton4)
    Me.GroupBox1.Controls.Add(Me.RadioButton5)
    Me.GroupBox1.Location = New System.Drawing.Point(8, 184)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(148, 120)
    Me.GroupBox1.TabIndex = 29
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "データの修正"
    '
    'RadioButton1
    '
    Me.RadioButton1.Checked = True
    Me.RadioButton1.Location = New System.Drawing.Point(8, 16)
    Me.RadioButton1.Name = "RadioButton1"
    Me.RadioButton1.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton1.TabIndex = 1
    Me.RadioButton1.Text = "なし（拡大のみ）"
    '
    'RadioButton2
    '
    Me.RadioButton2.Location = New System.Drawing.Point(8, 36)
    Me.RadioButton2.Name = "RadioButton2"
    Me.RadioButton2.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton2.TabIndex = 2
    Me.RadioButton2.Text = "要素の材料番号"
    '
    'RadioButton3
    '
    Me.RadioButton3.Location = New System.Drawing.Point(8, 56)
    Me.RadioButton3.Name = "RadioButton3"
    Me.RadioButton3.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton3.TabIndex = 3
    Me.RadioButton3.Text = "固定境界の節点"
    '
    'RadioButton4
    '
    Me.RadioButton4.Location = New System.Drawing.Point(8, 76)
    Me.RadioButton4.Name = "RadioButton4"
    Me.RadioButton4.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton4.TabIndex = 4
    Me.RadioButton4.Text = "流束固定境界の辺"
    '
    'RadioButton5
    '
    Me.RadioButton5.Location = New System.Drawing.Point(8, 96)
    Me.RadioButton5.Name = "RadioButton5"
    Me.RadioButton5.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton5.TabIndex = 5
    Me.RadioButton5.Text = "節点の電荷・電流"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.RadioButton6)
    Me.GroupBox2.Controls.Add(Me.RadioButton7)
    Me.GroupBox2.Location = New System.Drawing.Point(8, 310)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(148, 60)
    Me.GroupBox2.TabIndex = 30
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "選択方法"
    '
    'RadioButton6
    '
    Me.RadioButton6.Checked = True
    Me.RadioButton6.Location = New System.Drawing.Point(8, 16)
    Me.RadioButton6.Name = "RadioButton6"
    Me.RadioButton6.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton6.TabIndex = 1
    Me.RadioButton6.Text = "要素をクリック"
    '
    'RadioButton7
    '
    Me.RadioButton7.Location = New System.Drawing.Point(8, 36)
    Me.RadioButton7.Name = "RadioButton7"
    Me.RadioButton7.Size = New System.Drawing.Size(132, 16)
    Me.RadioButton7.TabIndex = 2
    Me.RadioButton7.Text = "矩形で囲む"
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(15, 384)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(128, 16)
    Me.Label3.TabIndex = 16
    Me.Label3.Text = "＜右直角回転で表示＞"
    '
    'ElMa2DDraw
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.ClientSize = New System.Drawing.Size(776, 566)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.CheckBox2)
    Me.Controls.Add(Me.CheckBox1)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Button6)
    Me.Controls.Add(Me.Button4)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.Label1)
    Me.Name = "ElMa2DDraw"
    Me.Text = "構造の作画"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub
End Class
