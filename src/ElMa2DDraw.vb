''' <summary>
''' 構造の作画: draws the mesh and, by the chosen data kind (KmouseDset) and way (KDrawDatMod),
''' picks an element by a click or entries by a dragged rectangle and opens ElMa2DDraw2 on them.
''' The frame (zoom, pan, print) follows ElMa2DPos6.
''' </summary>
Public Class ElMa2DDraw
  ''' <summary>
  ''' The full-size drawing at DrawRatio 1; ShowView scales and shifts it onto the box.
  ''' </summary>
  Dim PicImage As Bitmap
  Dim LabBuf As String
  ''' <summary>
  ''' KmouseDrag is 0 with no left drag, 1 after the press and 2 once a dashed frame is on screen;
  ''' InitFlag 0 makes the next draw recompute the axis range.
  ''' </summary>
  Dim InitFlag, KmouseDrag, KspecR As Integer
  'DrawRatio :全画面描画を基準とした画面描画率
  Dim DrawRatio As Single
  'Xm0: マウス押下位置  Xmove: マウスによる移動量
  Dim Xm0, Ym0, Xm1, Ym1, Xmove, Ymove As Single

  Private Sub DrawExecute(ByVal gr As Graphics)
    '材料番号による塗り色
    Dim Pal() As Color = {Color.Silver, Color.LightSkyBlue, Color.LightPink, Color.PaleGreen, _
      Color.Khaki, Color.Plum, Color.LightSalmon, Color.Aquamarine}
    Dim fnt As New Font("ＭＳ ゴシック", KnumSize)
    Dim pn As New Pen(Color.Red, 3)
    Dim pts(7), p As PointF
    Dim ipat, i, j, k As Integer
    Dim cx, cy As Single

    Kcolorfill = If(CheckBox1.Checked, 1, 0)
    KnumDisp = If(CheckBox2.Checked, 1, 0)
    ' Index of the checked option, 0 to 4, or -1 if none is checked; 0 means zooming, and the
    ' others choose which data a click or rectangle picks.
    KmouseDset = Array.IndexOf(New Boolean() {RadioButton1.Checked, RadioButton2.Checked, _
      RadioButton3.Checked, RadioButton4.Checked, RadioButton5.Checked}, True)
    KDrawDatMod = If(RadioButton7.Checked, 1, 0)

    ' A mouse zoom sets KspecR to -1, which stops the centre line from being drawn afterwards.
    ipat = KspecR
    If InitFlag = 0 Then
      AxisCheck(ipat, KE1, KE2, 1.2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
      LabBuf = "構造図      " & CStr(Choose(KindField + 1, "静電界", "静磁界（電流なし）", _
        "静磁界（電流有り）", "準定常電磁界（渦電流）"))
      Label1.Text = Title & vbCrLf & LabBuf
    End If
    DrawScale(Kaxis, gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

    '要素の8節点辺、色塗り、節点・要素番号
    For k = KE1 To KE2
      If KdrawElem(k) > 0 Then
        ' cx and cy become the mean of the eight node positions, where the element number is
        ' written.
        cx = 0 : cy = 0
        For j = 1 To 8
          pts(j - 1) = Scr(NNelem(k, j))
          Xdraw(j) = pts(j - 1).X : Ydraw(j) = pts(j - 1).Y
          cx += Xdraw(j) / 8 : cy += Ydraw(j) / 8
        Next
        ' Colours repeat every eight materials: material 9 takes Pal(1), the same as material 1,
        ' and material 8 takes Pal(0).
        If Kcolorfill > 0 Then PaintExe(gr, 8, Pal(NumMat(k) Mod 8), 0)
        gr.DrawPolygon(Pens.Gray, pts)
        If KnumDisp > 0 Then
          For j = 1 To 8
            gr.DrawString(CStr(NNelem(k, j)), fnt, Brushes.Black, pts(j - 1))
          Next
          DrawNodeVar(gr, CStr(k), cx - 6, cy - 6)
        End If
      End If
    Next
    If Kcolorfill > 0 Then
      For i = 1 To Nmat
        gr.FillRectangle(New SolidBrush(Pal(i Mod 8)), 4, 14 * i, 10, 10)
        gr.DrawString(CStr(i), fnt, Brushes.Black, 16, 14 * i - 2)
      Next
    End If
    OutlineDraw(gr, KE1, KE2)
    If Ntype = 4 And KspecR >= 0 Then CenterLine(gr, Kaxis)

    '修正するデータの位置
    Select Case KmouseDset
      ' Markers for the data kind being edited: circles on Nrest nodes (2) or KelecP nodes (4),
      ' three-node lines for flux sides (3); kinds 0 and 1 add none.
      Case 2, 4
        For i = 1 To If(KmouseDset = 2, Nbound, NelecP)
          p = Scr(If(KmouseDset = 2, Nrest(i), KelecP(i)))
          gr.DrawEllipse(pn, p.X - 5, p.Y - 5, 10, 10)
        Next
      Case 3
        For i = 1 To Nflux
          gr.DrawLines(pn, New PointF() {Scr(Kpflux(i, 1)), Scr(Kpflux(i, 2)), Scr(Kpflux(i, 3))})
        Next
    End Select
  End Sub

  Private Sub DrawFocusRect2()
    'マウスドラッグ矩形の描画 (二度描くと消える)
    Dim P1 As Point = PictureBox1.PointToScreen(New Point(Xmouse(1), Ymouse(1)))
    ' Drawn in screen coordinates; the width and height are positive only because MouseMove keeps
    ' index 1 at the top-left corner.
    ControlPaint.DrawReversibleFrame(New Rectangle(P1.X, P1.Y, Xmouse(2) - Xmouse(1), Ymouse(2) - Ymouse(1)), _
      Color.DarkGray, FrameStyle.Dashed)
  End Sub

  Private Sub InitDrawExe()
    '描画拡大・移動の初期化
    DrawRatio = 1
    ' Only the view is reset here; the axis range is recomputed only if InitFlag was cleared
    ' first.
    Xmove = 0 : Ymove = 0
    ReDrawExe()
    InitFlag = 1
  End Sub

  Private Sub ReDrawExe()
    Dim gr As Graphics = Graphics.FromImage(PicImage)
    gr.Clear(Color.White)
    DrawExecute(gr)
    gr.Dispose()
    PictureBox1.Image = PicImage
    ShowView(Xmove, Ymove)
  End Sub

  Private Function Scr(ByVal ip As Integer) As PointF
    '節点の画面座標
    Dim xa As Single = X(ip), ya As Single = Y(ip)
    ' Copied into locals because XYCalc2 converts them in place, which keeps X and Y in model
    ' units.
    XYCalc2(Kaxis, xa, ya)
    Return New PointF(xa, ya)
  End Function

  Private Sub ShowView(ByVal dx As Single, ByVal dy As Single)
    '描画率DrawRatioと移動量で画像を表示
    Dim gr As Graphics = PictureBox1.CreateGraphics
    ' Drawn directly on the control surface; PictureBox1.Image stays the unscaled bitmap.
    gr.Clear(Color.White)
    gr.DrawImage(PicImage, dx, dy, DrawRatio * PicImage.Width, DrawRatio * PicImage.Height)
    gr.Dispose()
  End Sub

  Private Sub SizeSet()
    If Kscreen = 0 Then
      Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
      ' 176 pixels of width and 112 of height are left for the surrounding controls.
      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
    Else
      Me.SetDesktopBounds(0, 0, 792, 603)
      PictureBox1.Size = New System.Drawing.Size(600, 450)
    End If
    Label3.Visible = Kaxis > 0
    Xlower = 40 : Xupper = PictureBox1.Width - 40
    Ylower = 40 : Yupper = PictureBox1.Height - 40
    ' A new bitmap matching the new box size, drawn at once by InitDrawExe.
    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
    InitDrawExe()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    PrintDocument1.Print()
  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    Me.Close()
  End Sub

  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    '全要素を表示範囲に戻す
    Elem2DPrep()
    ' KspecR 0 lets the centre line be drawn again, and InitFlag 0 has the axis range recomputed
    ' for the elements now drawn.
    KspecR = 0
    InitFlag = 0
    InitDrawExe()
  End Sub

  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    ' Resets zoom and pan only; InitFlag stays 1, so the zoomed area is kept.
    InitDrawExe()
  End Sub

  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
    ' Switches between the full working area (0) and the fixed 792 by 603 window (1).
    Kscreen = 1 - Kscreen
    OptFileOut()
    SizeSet()
  End Sub

  Private Sub Option_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    CheckBox1.Click, CheckBox2.Click, RadioButton1.Click, RadioButton2.Click, RadioButton3.Click, _
    RadioButton4.Click, RadioButton5.Click, RadioButton6.Click, RadioButton7.Click
    ' DrawExecute reads the check boxes and options itself, so a redraw is all that is needed.
    ReDrawExe()
  End Sub

  Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
      ' Set for any button inside the box; the middle button pans from Xm0, Ym0 and the left
      ' button drags a rectangle from them.
      Xm0 = e.X : Ym0 = e.Y : Xm1 = e.X : Ym1 = e.Y
      If e.Button = Windows.Forms.MouseButtons.Left Then
        Xmouse(1) = e.X : Ymouse(1) = e.Y : Xmouse(2) = e.X : Ymouse(2) = e.Y
        KmouseDrag = 1
      End If
    End If
  End Sub

  Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
    ' Taking focus is needed for the PictureBox to receive MouseWheel events.
    PictureBox1.Select()
  End Sub

  Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
    If e.X <= 0 Or e.Y <= 0 Or e.X >= PictureBox1.Width Or e.Y >= PictureBox1.Height Then Exit Sub
    If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 0 Then
      'マウスドラッグ矩形、index 1 が左上
      If KmouseDrag > 1 Then DrawFocusRect2()
      ' The old frame was just erased by drawing it again; a press at (100, 80) and a move to (60,
      ' 120) give corners (60, 80) and (100, 120).
      Xmouse(1) = Math.Min(Xm0, e.X) : Xmouse(2) = Math.Max(Xm0, e.X)
      Ymouse(1) = Math.Min(Ym0, e.Y) : Ymouse(2) = Math.Max(Ym0, e.Y)
      DrawFocusRect2()
      KmouseDrag = 2
    ElseIf e.Button = Windows.Forms.MouseButtons.Middle And (Math.Abs(e.X - Xm1) > 5 Or Math.Abs(e.Y - Ym1) > 5) Then
      'マウス中ボタンによる描画の移動 (確定はMouseUp)
      Xm1 = e.X : Ym1 = e.Y
      ' Only a preview: Xmove and Ymove change on MouseUp, and moves of 5 pixels or less from the
      ' last shown point are skipped.
      ShowView(Xmove + Xm1 - Xm0, Ymove + Ym1 - Ym0)
    End If
  End Sub

  Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
    Dim i, j, k, nb, KE1A, KE2A As Integer
    Dim pts(7) As PointF

    If e.Button = Windows.Forms.MouseButtons.Middle Then
      ' A middle click without movement adds nothing, as Xm1 and Ym1 still equal the press point.
      Xmove = Xmove + Xm1 - Xm0
      Ymove = Ymove + Ym1 - Ym0
    End If
    ' A left release without a press inside the box, or a release of any other button, ends here.
    If e.Button <> Windows.Forms.MouseButtons.Left Or KmouseDrag = 0 Then Exit Sub
    ' The dashed frame gives way to a rectangle on the picture, which the next redraw clears.
    If KmouseDrag > 1 Then DrawFocusRect2()
    KmouseDrag = 0
    Dim gr As Graphics = PictureBox1.CreateGraphics
    DrawFocusRect(gr)
    gr.Dispose()
    ' The corners are in pixels of the zoomed view and are converted back to bitmap pixels.
    For i = 1 To 2
      ' With Xmove 50 and DrawRatio 2, a view x of 250 becomes bitmap x 100.
      Xmouse(i) = (Xmouse(i) - Xmove) / DrawRatio
      Ymouse(i) = (Ymouse(i) - Ymove) / DrawRatio
    Next

    If KmouseDset = 0 Then
      '選択領域の拡大 (ElMa2DPos6と同じ)
      If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
        MouseCalc2()
        ' The current range is saved so it can be put back when the area holds no element.
        KE1A = KE1 : KE2A = KE2
        ' ElemSearch2 restores KdrawElem itself when the area holds no element.
        ElemSearch2(KE1, KE2)
        If KE1 > 0 Then
          KspecR = -1
          InitFlag = 0
          InitDrawExe()
          Exit Sub
        End If
        MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
        KE1 = KE1A : KE2 = KE2A
      End If
      ReDrawExe()
      Exit Sub
    End If

    ' Click mode: the first drawn element, by number, whose eight-node outline holds the clicked
    ' point becomes KmouseElem.
    If KDrawDatMod = 0 Then
      'クリック位置を8節点の外形内に含む要素
      For k = KE1 To KE2
        If KdrawElem(k) > 0 Then
          For j = 1 To 8
            pts(j - 1) = Scr(NNelem(k, j))
          Next
          Dim pth As New Drawing2D.GraphicsPath
          pth.AddPolygon(pts)
          ' For a plain click both corners are the press point.
          If pth.IsVisible(Xmouse(1), Ymouse(1)) Then
            KmouseElem = k
            nb = 1
            Exit For
          End If
        End If
      Next
    Else
      '矩形内のデータ
      MouseCalc2()
      Select Case KmouseDset
        Case 1
          ' The drawn-element flags are copied to KdrawElemOld before ElemSearch2 works on them;
          ' as in the zoom case, its first result is above 0 only when the area holds an element.
          KdrawElemOld = KdrawElem.Clone()
          ElemSearch2(nb, KE2A)
        Case 3
          ' Outer sides are those of the whole model, also when the view is zoomed.
          Dim kd() As Integer = KdrawElem.Clone()
          For i = 1 To Nelem
            KdrawElem(i) = 1
          Next
          OutSideCheck()
          KdrawElem = kd
          ' KAppSide, and KAppPoint below, are reset to zeros before each search.
          ReDim KAppSide(Nelem, 4)
          ElemSearch3(KE1, KE2, nb)
        Case Else
          ReDim KAppPoint(Npoint)
          PointSearch(nb)
      End Select
    End If

    If nb = 0 Then
      MsgBox("選択されたデータがありません！", MsgBoxStyle.OkOnly, "操作エラー")
    Else
      ' Cleared before the dialog so that only a change made in it marks the model as changed.
      KmouseDchange = 0
      Dim Draw2 As New ElMa2DDraw2
      Draw2.ShowDialog(Me)
      If KmouseDchange = 1 Then KdataChange = 1
    End If
    ReDrawExe()
  End Sub

  Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
    Dim ratio As Single

    If e.Delta <> 0 Then
      'マウス位置を中心に拡大・縮小
      ratio = If(e.Delta > 0, 1.1, 0.9)
      DrawRatio = ratio * DrawRatio
      ' Keeps the bitmap point under the cursor fixed: with Xmove 0, ratio 1.1 and e.X 100, Xmove
      ' becomes -10, and -10 + 1.1 * 100 is again 100.
      Xmove = e.X - ratio * (e.X - Xmove)
      Ymove = e.Y - ratio * (e.Y - Ymove)
      ShowView(Xmove, Ymove)
    End If
  End Sub

  Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
    ' e.Graphics belongs to the print job and is not disposed here.
    Dim gr As Graphics = e.Graphics
    Dim fnt As New Font("ＭＳ ゴシック", 12)
    Dim fnt1 As New Font("ＭＳ ゴシック", 10)
    gr.DrawString(Title, fnt, Brushes.Black, 20, 20)
    gr.DrawString(LabBuf, fnt1, Brushes.Black, 20, 40)
    If Kaxis > 0 Then
      gr.DrawString("    ＜右直角回転で表示＞", fnt1, Brushes.Black, 20, 60)
    End If
    ' The image is always scaled to 600x450 on the page, whatever the box size.
    gr.DrawImage(PictureBox1.Image, 20, 80, 600, 450)
  End Sub

  Private Sub ElMa2DDraw_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ReDim Xmouse(2), Ymouse(2)
    CheckBox1.Checked = Kcolorfill > 0
    CheckBox2.Checked = KnumDisp > 0
    ' RadioButton4 (flux sides, kind 3) is off for KindField 3, and RadioButton5 (KelecP nodes,
    ' kind 4) is offered only for KindField 0 or 2.
    RadioButton4.Enabled = KindField <> 3
    RadioButton5.Enabled = KindField = 0 Or KindField = 2
    SizeSet()
  End Sub

End Class
