' Reads the two field components of every node from a result file and plots them as arrows over
' the element outlines, drawing onto an off-screen bitmap that the picture box shows. Every redraw
' passes through DrawExecute, which recomputes axis ranges, vector magnitudes, angles, the
' standard length and the label only while InitFlag is 0; InitDrawExe and the resize handler set
' InitFlag to 1 after drawing, so later redraws reuse Angle, Vector, Stdlenb and Vecmax. A left
' drag picks a zoom rectangle, which re-selects elements and recomputes everything, while a middle
' drag pans and the wheel scales the finished bitmap through Xmove, Ymove and DrawRatio without
' redrawing it. A right click marks a node and shows its values, Escape clears the mark, and the
' print button sends the title, label and image to a page.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math

Public Class ElMa2DPos6
  ''' <summary>
  ''' Every plot is drawn into this bitmap, which is sized to the picture box when created and is
  ''' replaced after a zoom, a resize or a screen-size toggle.
  ''' </summary>
  Dim PicImage As Bitmap
  Dim LabBuf As String
  ''' <summary>
  ''' InitFlag 0 makes the next DrawExecute recompute data and label, and 1 reuses them; KmouseDrag
  ''' is 2 while a reversible drag frame is on screen and has to be erased before the next one is
  ''' drawn.
  ''' </summary>
  Dim InitFlag, KmouseDrag As Integer
  ''' <summary>
  ''' KspecR is -1 after a mouse zoom and 0 after the full view, and it suppresses the centre line
  ''' when negative; TextInputAll keeps LineWidth within 1 to 3.
  ''' </summary>
  Dim KspecR, LineWidth As Integer

  'Cvector: ベクトル長さはCvector*標準長さa/(vmax-vmin)
  'DrawRatio :全画面描画を基準とした画面描画率
  Dim Cvector, DrawRatio As Single
  'a :要素辺の最小長 出力単位[cm]
  'vmin,vmax: ベクトルの大きさの最小値，最大値
  Dim Stdlenb, Vecmax As Single
  'XmX: マウスドラッグによる描画拡大のためのパラメータ
  'Xmove: マウスモードによる移動量
  Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb As Single, Xmove, Ymove As Single
  Dim XYfocus As Rectangle
  ''' <summary>
  ''' Both are indexed by node from 1 to Npoint; a Vector entry of 0 means no arrow is drawn for
  ''' that node.
  ''' </summary>
  Dim Angle(), Vector() As Single

  ''' <summary>
  ''' Each node line is split on commas, and columns 2 and 3 go to Tu(2*ip-1) and Tu(2*ip), so node
  ''' 3 fills Tu(5) and Tu(6); a missing line or a short line throws, and the Load handler treats
  ''' any exception as an unreadable file.
  ''' </summary>
  Private Sub CfileInput1U(ByVal fxx As String)
    Dim sRead As New System.IO.StreamReader(fxx)
    Dim sLine, BufArr() As String
    Dim ip, nt1, nt2 As Integer

    ' The file must contain this marker line; a file that ends without it is closed and refused.
    ' The line that follows it is skipped, and each of the next Npoint lines holds one node.
    Do
      sLine = sRead.ReadLine
      If sLine Is Nothing Then sRead.Close() : Throw New IO.InvalidDataException(fxx)
    Loop Until sLine = "＊＊ 節点の計算出力 ＊＊"

    sLine = sRead.ReadLine
    ' Tu has to hold 2*Npoint entries already, which the Load handler arranges before calling
    ' this.
    For ip = 1 To Npoint
      sLine = sRead.ReadLine
      BufArr = sLine.Split(Chr(44))
      nt2 = ip * 2
      nt1 = nt2 - 1
      Tu(nt1) = CSng(BufArr(2))
      Tu(nt2) = CSng(BufArr(3))
    Next ip
    sRead.Close()
  End Sub


  ''' <summary>
  ''' Leaves a 40-pixel margin on every side, so a 600 by 450 box gives x from 40 to 560 and y from
  ''' 40 to 410; it has to run after every size change and before DrawExecute reads these bounds.
  ''' </summary>
  Private Sub DrawAreaSet()
    Xlower = 40
    Xupper = PictureBox1.Width - 40
    Ylower = 40
    Yupper = PictureBox1.Height - 40
  End Sub

  Private Sub DrawExecute(ByRef gr As Graphics)
    Dim Dkm As String
    Dim DpiXg, DpiYg, Dgx, Dgy, Ddx, Slenmin As Single
    Dim ipat As Integer
    Dim vxmax, vxmin, vymax, vymin As Single

    'テキストボックスの入力値を調整する
    TextInputAll()

    ' The text boxes have just been read, so edits made since the last draw take effect here.
    DpiXg = gr.DpiX
    DpiYg = gr.DpiY

    Dgx = Xupper - Xlower
    Dgy = Yupper - Ylower

    'Kaxisの値が<0なら描画範囲が最適化されている

    ipat = KspecR
    ' The centre line appears only for Ntype 4 and only while no mouse zoom is active.
    If Ntype = 4 And ipat >= 0 Then
      'Kaxis<=0 の場合に回転軸を表示するCenterLine
      CenterLine(gr, Kaxis)
    End If

    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    'データ初期化処理はファイル読込に伴う事項なので
    '初回描画時のみ処理するようにするLOAD時のみ
    If InitFlag = 0 Then

      ' The ranges cover elements KE1 to KE2 only, with the factor 1.2 as passed, so a zoom that
      ' narrows KE1 and KE2 also narrows the axes.
      AxisCheck(ipat, KE1, KE2, 1.2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

      'a :要素辺の最小長 出力単位[cm]
      'Stdlenb:ベクトル長さの標準単位長さb  現在は要素辺の最小長の1/2に設定
      SlengthCalc(KE1, KE2, Stdlenb)

      ' ReDim clears the old values, and VectorCalc depends on that because it treats a nonzero
      ' Vector entry as already computed.
      ReDim Angle(Npoint), Vector(Npoint)
      VectorCalc(KE1, KE2, Vecmax, vxmax, vxmin, vymax, vymin)

      If KindField = 0 Then
        Dkm = "電束密度ベクトル図"
      Else
        Dkm = "磁束密度ベクトル図"
      End If

      'vmin,vmax: ベクトルの大きさの最小値，最大値
      Dkm &= "      " & "作画範囲の最大値＝" & Str(Vecmax)
      ' LabBuf is kept for the print page, because Label1 is rewritten only while data is being
      ' recomputed.
      LabBuf = Dkm

      Label1.Text = Title & vbCrLf & LabBuf

    End If


    'Kaxis<=0 の場合に切断面のy座標位置を表示するDrawScale
    DrawScale(Kaxis, DpiXg, DpiYg, Dgx, Dgy, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

    'Stdlenb:ベクトル長さの標準単位長さ
    Slenmin = Stdlenb
    ' The base arrow length is the smaller of Stdlenb and 35 / XYscale; with XYscale 10 and
    ' Stdlenb 5, Slenmin becomes 3.5.
    Ddx = 35 / XYscale
    If Ddx < Slenmin Then Slenmin = Ddx

    OutlineDraw(gr, KE1, KE2)
    VectorDraw(gr, Kaxis, KE1, KE2, Slenmin, Vecmax)

    ' The selected node is drawn last so its marker and text lie over the arrows.
    If KmousePoint > 0 Then
      MousePointDisp(gr)
    End If
    Application.DoEvents()

  End Sub

  ''' <summary>
  ''' Draws in screen coordinates with a reversible frame, so drawing the same rectangle a second
  ''' time restores the screen; the drag code relies on this to erase the old frame.
  ''' </summary>
  Private Sub DrawFocusRect2()
    'マウスドラッグ矩形の描画
    Dim RectR As Rectangle, P1, P2 As Point

    If Xmouse(1) <= Xmouse(2) Then
      P1.X = Xmouse(1)
      P2.X = Xmouse(2)
    Else
      P1.X = Xmouse(2)
      P2.X = Xmouse(1)
    End If
    If Ymouse(1) <= Ymouse(2) Then
      P1.Y = Ymouse(1)
      P2.Y = Ymouse(2)
    Else
      P1.Y = Ymouse(2)
      P2.Y = Ymouse(1)
    End If

    P1 = PictureBox1.PointToScreen(P1)
    P2 = PictureBox1.PointToScreen(P2)

    RectR.X = P1.X
    RectR.Y = P1.Y
    RectR.Width = P2.X - P1.X
    RectR.Height = P2.Y - P1.Y

    ControlPaint.DrawReversibleFrame( _
        RectR, Color.DarkGray, FrameStyle.Dashed)
  End Sub

  ''' <summary>
  ''' Draws a fresh bitmap and resets zoom and pan, so the picture box shows the image unscaled at
  ''' its origin.
  ''' </summary>
  Private Sub InitDrawExe()
    PictureBox1.Image = PicImage
    Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
    gr.Clear(Color.White)

    DrawExecute(gr)
    '全画面描画時の描画率
    DrawRatio = 1
    '描画拡大初期化
    InitFlag = 1
    Xmove = 0 : Ymove = 0
    gr.Dispose()
    Application.DoEvents()
  End Sub

  ''' <summary>
  ''' Components come from Tu(2k-1) and Tu(2k) for node k, the same layout CfileInput1U writes.
  ''' </summary>
  Private Sub MousePointDisp(ByRef gr As Graphics)
    Dim ir1, ir2, ip, ilen, jlen As Integer
    Dim Rcx, Rcy, Ddx, Ddy, Ddr As Single
    Dim MDu, MDv, MDs, Dkm, Dkm0, Dkm1 As String
    Dim Pen As Pen
    Dim disp(2) As Single

    Pen = New Pen(Color.Purple)
    Pen.Width = 3

    ip = KmousePoint
    ip = 2 * ip
    ir2 = ip
    ir1 = ir2 - 1
    disp(1) = Tu(ir1)
    disp(2) = Tu(ir2)

    Rcx = X(KmousePoint)
    Rcy = Y(KmousePoint)
    XYCalc2(Kaxis, Rcx, Rcy)

    Ddr = 8
    Ddx = 2 * Ddr
    gr.DrawEllipse(Pen, Rcx - Ddr, Rcy - Ddr, Ddx, Ddx)
    Rcx = Rcx - Ddr

    ' Near the right edge the text is moved left by an estimate of 7 pixels per character; with
    ' Xupper 560, the circle's left edge at 500 and a longer number of 10 characters, ilen is 13
    ' and the text starts at 560 - 91 = 469.
    If Xupper - Rcx < 121 Then
      ilen = Len(Str(disp(1)))
      jlen = Len(Str(disp(2)))
      If jlen > ilen Then ilen = jlen
      ilen = 3 + ilen
      Ddx = Xupper - 7 * ilen
      If Ddx < Rcx Then Rcx = Ddx
    End If

    ' The text goes above the node when the node lies above the drawing centre, dropping below if
    ' that would pass y 10; otherwise it goes below, moving up if it would end within 40 pixels of
    ' Yupper.
    Ddx = 0.5 * (XaxisMax + XaxisMin)
    Ddy = 0.5 * (YaxisMax + YaxisMin)
    XYCalc2(Kaxis, Ddx, Ddy)
    Ddx = Rcy
    If Rcy < Ddy Then
      Rcy = Ddx - Ddr - 42
      If Rcy < 10 Then
        Rcy = Ddx + Ddr + 5
      End If
    Else
      Rcy = Ddx + Ddr + 5
      If Yupper < Rcy + 40 Then
        Rcy = Ddx - Ddr - 42
      End If
    End If

    ' Ddr is reused here for the total magnitude that the text shows.
    Ddr = Sqrt(disp(1) ^ 2 + disp(2) ^ 2)

    If KindField = 0 Then
      MDs = "全Ｄ" & Str(Ddr)
      MDs &= vbCrLf
      ' Ntype below 3 labels the components x and y; other values label them r and z.
      If Ntype < 3 Then
        MDu = "Ｄx "
        MDv = "Ｄy "
      Else
        MDu = "Ｄr "
        MDv = "Ｄz "
      End If
    Else
      MDs = "全Ｂ" & Str(Ddr)
      MDs &= vbCrLf
      If Ntype < 3 Then
        MDu = "Ｂx "
        MDv = "Ｂy "
      Else
        MDu = "Ｂr "
        MDv = "Ｂz "
      End If
    End If

    Dkm0 = MDu & Str(disp(1)) & vbCrLf
    Dkm1 = MDv & Str(disp(2))

    Dkm = MDs & Dkm0 & Dkm1

    DrawNodeVar(gr, Dkm, Rcx, Rcy)
    Pen.Dispose()
  End Sub

  ''' <summary>
  ''' Unlike InitDrawExe, this keeps DrawRatio, Xmove and Ymove and paints the redrawn bitmap onto
  ''' the control at the current zoom and pan, so the view does not jump.
  ''' </summary>
  Private Sub ReDrawExe()
    Dim gr As Graphics
    Dim width, height As Integer

    PictureBox1.Image = PicImage
    gr = Graphics.FromImage(PictureBox1.Image)
    gr.Clear(Color.White)
    DrawExecute(gr)
    gr.Dispose()

    gr = PictureBox1.CreateGraphics
    width = DrawRatio * PicImage.Width
    height = DrawRatio * PicImage.Height

    gr.Clear(Color.White)
    gr.DrawImage( _
      PicImage, Xmove, Ymove, width, height)
    gr.Dispose()
    Application.DoEvents()

  End Sub

  ''' <summary>
  ''' Compares squared lengths between NNelem positions 1-3, 3-5, 5-7 and 7-1 (ip1 9 wraps to 1) in
  ''' every drawn element and returns half the root of the smallest; squared edges 16 and 9 give 0.5
  ''' * 3 = 1.5, and with no drawn element the result is 0.
  ''' </summary>
  Private Sub SlengthCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByRef slen As Single)
    Dim lenmin As Single
    Dim ie, j1, ip, ip1 As Integer
    Dim dxx, dyy As Single

    'ベクトル表示する単位長さ(要素長)の最小値slen
    slen = 0
    For ie = k1 To k2
      If KdrawElem(ie) <= 0 Then GoTo Jump1
      For j1 = 1 To 7 Step 2
        ip = NNelem(ie, j1)
        dxx = X(ip)
        dyy = Y(ip)
        ip1 = j1 + 2
        If ip1 > 8 Then ip1 = 1
        ip = NNelem(ie, ip1)
        dxx = dxx - X(ip)
        dyy = dyy - Y(ip)
        lenmin = dxx * dxx + dyy * dyy
        ' While slen is still 0 it counts as unset, so the first edge found always initializes it.
        If slen = 0 Or lenmin < slen Then slen = lenmin
      Next j1
Jump1:
    Next ie
    slen = 0.5 * Sqrt(slen)
  End Sub

  ''' <summary>
  ''' LTrim removes the leading space that Str puts before a non-negative number.
  ''' </summary>
  Private Sub TextDispAll()
    TextBox1.Text = LTrim(Str(Cvector))
    TextBox2.Text = LTrim(Str(Carrow))
    TextBox3.Text = LTrim(Str(LineWidth))
  End Sub

  ''' <summary>
  ''' Val gives 0 for text that is not a number; only LineWidth is limited, so 0 becomes 1 and 5
  ''' becomes 3, while Cvector and Carrow pass through as typed.
  ''' </summary>
  Private Sub TextInputAll()
    Cvector = Val(TextBox1.Text)
    Carrow = Val(TextBox2.Text)
    LineWidth = Val(TextBox3.Text)
    If LineWidth < 1 Then
      LineWidth = 1
    ElseIf LineWidth > 3 Then
      LineWidth = 3
    End If
  End Sub

  ''' <summary>
  ''' A node shared by several elements is computed only once, since a nonzero Vector entry marks it
  ''' as finished; the x and y extremes and vecmax cover only the drawn elements.
  ''' </summary>
  Private Sub VectorCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByRef vecmax As Single, ByRef vxmax As Single, ByRef vxmin As Single, ByRef vymax As Single, ByRef vymin As Single)
    Dim ie, ip, ir1 As Integer
    Dim Rx, Ry, Rr As Single
    Dim j1, flg1 As Integer

    vecmax = 0
    flg1 = 0

    '節点データ用配列の初期化
    For ip = 1 To Npoint
      Vector(ip) = 0
      Angle(ip) = 0
    Next ip

    'ベクトルの大きさの最大値，最小値を求める
    For ie = k1 To k2
      If KdrawElem(ie) <= 0 Then GoTo Jump2

      For j1 = 1 To 8

        ip = NNelem(ie, j1)
        ir1 = 2 * ip
        If Vector(ip) <> 0 Then GoTo Jump1

        Rx = Tu(ir1 - 1)
        Ry = Tu(ir1)
        If flg1 = 0 Then
          flg1 = 1
          vxmax = Rx
          vxmin = Rx
          vymax = Ry
          vymin = Ry
        Else
          If Rx > vxmax Then
            vxmax = Rx
          ElseIf Rx < vxmin Then
            vxmin = Rx
          End If
          If Ry > vymax Then
            vymax = Ry
          ElseIf Ry < vymin Then
            vymin = Ry
          End If
        End If
        'ベクトルの長さを求める
        Rr = Sqrt(Rx * Rx + Ry * Ry)
        Vector(ip) = Rr

        ' Atan alone gives only -90 to 90 degrees, so Pai is added when Rx is negative; for Rx =
        ' -1 and Ry = 1, Atan gives -π/4 and Pai is added to it, and a zero Rx takes plus or minus
        ' Hpai from the sign of Ry.
        If Rx <> 0 Then
          If Rx > 0 Then
            Angle(ip) = Atan(Ry / Rx)
          Else
            Angle(ip) = Pai + Atan(Ry / Rx)
          End If
        Else
          If Ry >= 0 Then
            Angle(ip) = Hpai
          Else
            Angle(ip) = -Hpai
          End If
        End If

        If Rr > vecmax Then vecmax = Rr
Jump1:
      Next j1
Jump2:
    Next ie
  End Sub

  ''' <summary>
  ''' Arrows are built in model coordinates and converted for drawing one point at a time, with
  ''' shaft length Factor * Vector and two head strokes 0.3 * Carrow of that length at Theta ±
  ''' 2.618.
  ''' </summary>
  Private Sub VectorDraw(ByRef gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer, ByVal slen As Single, ByVal vecmax As Single)
    Dim ie, j1, j2, ip As Integer
    Dim Rx1, Ry1, Rx2, Ry2, Rx3, Ry3, Factor As Single
    Dim Theta, dTheta, slenr, aa, as1 As Single
    Dim Pen As Pen

    Pen = New Pen(Color.Blue)
    'a :要素辺の最小長 出力単位[cm]
    'Stdlenb:ベクトル長さの標準単位長さb  現在は要素辺の最小長の1/2に設定
    aa = 2.618 '150度

    ' The largest vector gets length Cvector * slen; for Cvector 1, slen 2 and vecmax 4, Factor is
    ' 0.5 and a vector of 3 is drawn 1.5 long. If vecmax is 0, every node has Vector 0 and is
    ' skipped.
    Factor = Cvector * slen / vecmax
    Pen.Width = LineWidth

    For ie = k1 To k2
      If KdrawElem(ie) <= 0 Then GoTo Jump
      For j1 = 1 To 8
        ip = NNelem(ie, j1)

        If Vector(ip) <= 0 Then GoTo Jump1
        Rx1 = X(ip)
        Ry1 = Y(ip)
        ' Rx1 and Ry1 keep the model-space tip for the arrowhead, while copies go to XYCalc2 and
        ' are used for drawing.
        Rx3 = Rx1
        Ry3 = Ry1
        XYCalc2(icheck, Rx3, Ry3)

        slenr = Factor * Vector(ip)
        Theta = Angle(ip)
        Rx1 = Rx1 + slenr * Cos(Theta)
        Ry1 = Ry1 + slenr * Sin(Theta)
        Rx2 = Rx1
        Ry2 = Ry1
        XYCalc2(icheck, Rx2, Ry2)
        gr.DrawLine(Pen, Rx3, Ry3, Rx2, Ry2)

        as1 = slenr * 0.3 * Carrow
        For j2 = 1 To 2
          If j2 = 1 Then
            dTheta = Theta + aa
          Else
            dTheta = Theta - aa
          End If
          Rx3 = Rx1 + as1 * Cos(dTheta)
          Ry3 = Ry1 + as1 * Sin(dTheta)
          XYCalc2(icheck, Rx3, Ry3)
          gr.DrawLine(Pen, Rx2, Ry2, Rx3, Ry3)
        Next j2
Jump1:
      Next j1
Jump:
    Next ie
    Pen.Dispose()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    PrintDocument1.Print()
    Application.DoEvents()
  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Marks every element as drawn and resets KspecR and InitFlag, so ranges and magnitudes are
  ''' recomputed for the whole model.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    Dim i As Integer
    KE1 = 1 : KE2 = Nelem
    For i = 1 To Nelem
      KdrawElem(i) = 1
    Next
    ' The full view ends a mouse zoom (KspecR -1), so the centre line shows again.
    KspecR = 0
    InitFlag = 0
    InitDrawExe()
  End Sub

  ''' <summary>
  ''' InitFlag stays 1, so this applies the current text box values and resets zoom and pan without
  ''' recomputing the data.
  ''' </summary>
  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    InitDrawExe()
  End Sub

  ''' <summary>
  ''' Only the text boxes change here; the values take effect at the next draw, which reads them
  ''' back.
  ''' </summary>
  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    Cvector = 1
    Carrow = 1
    LineWidth = 2

    TextDispAll()
  End Sub

  ''' <summary>
  ''' Toggles between the full working area and a fixed 792 by 603 window with a 600 by 450 picture,
  ''' then rebuilds the bitmap at the new size before drawing.
  ''' </summary>
  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
    If Kscreen = 0 Then
      Kscreen = 1
    Else
      Kscreen = 0
    End If
    OptFileOut()

    If Kscreen = 0 Then
      Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
    Else
      Me.SetDesktopBounds(0, 0, 792, 603)
      PictureBox1.Size = New System.Drawing.Size(600, 450)
    End If


    DrawAreaSet()
    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
    InitDrawExe()
  End Sub

  Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
    Dim Rx1, Ry1, Px0, Py0 As Single
    Dim KE As Integer
    Select Case e.Button
      Case Windows.Forms.MouseButtons.Left
        '左ボタン　マウスドラッグ矩形による拡大描画
        If e.X > 0 And e.Y > 0 _
        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
          ' Press point goes to Xm0, Ym0 as the fixed corner, and to Xmb, Ymb so an unmoved mouse
          ' draws no frame.
          Xmb = e.X : Ymb = e.Y
          Xm0 = Xmb : Ym0 = Ymb
          Xmouse(1) = Xmb : Ymouse(1) = Ymb
          KmouseDrag = 1
        End If

      Case Windows.Forms.MouseButtons.Middle
        If e.X > 0 And e.Y > 0 _
        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
          ' Xm1, Ym1 start at the press point, so a release without movement pans by zero.
          Xm0 = e.X : Ym0 = e.Y : Xm1 = e.X : Ym1 = e.Y
        End If
      Case Windows.Forms.MouseButtons.Right
        '右ボタン　節点のベクトル値表示
        Px0 = (e.X - Xmove) / DrawRatio
        Py0 = (e.Y - Ymove) / DrawRatio
        MouseCalc(Px0, Rx1, Py0, Ry1)
        MousePointSearch(KE1, KE2, KE, Rx1, Ry1)

        KmousePoint = KE
        ReDrawExe()

    End Select
  End Sub

  Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PictureBox1.MouseEnter
    ' Taking focus lets the picture box receive wheel events.
    PictureBox1.Select()
  End Sub

  Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
    Dim IntDammy As Integer

    If e.Button = Windows.Forms.MouseButtons.Left Then
      'マウスドラッグ矩形による拡大描画
      If e.X = Xmb And e.Y = Ymb Then
        'マウスが動いていない
      ElseIf e.X > 0 And e.Y > 0 _
              And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
        'マウス位置はPictureBox内
        If KmouseDrag > 1 Then
          'マウスドラッグによる拡大矩形が描画されている
          DrawFocusRect2()
          ' The old frame is erased first by drawing it again, and then the new one is drawn
          ' below.
          KmouseDrag = 1
        End If
        Xmb = e.X : Ymb = e.Y
        ' The rectangle spans from the press point (Xm0, Ym0) to this point, and the corners are
        ' ordered so that index 1 is the top-left corner.
        Xmouse(1) = Xm0 : Ymouse(1) = Ym0
        Xmouse(2) = Xmb : Ymouse(2) = Ymb
        If Xmouse(1) > Xmouse(2) Then
          IntDammy = Xmouse(1)
          Xmouse(1) = Xmouse(2)
          Xmouse(2) = IntDammy
        End If
        If Ymouse(1) > Ymouse(2) Then
          IntDammy = Ymouse(1)
          Ymouse(1) = Ymouse(2)
          Ymouse(2) = IntDammy
        End If

        XYfocus.X = Xmouse(1)
        XYfocus.Y = Ymouse(1)
        XYfocus.Width = Xmouse(2) - Xmouse(1)
        XYfocus.Height = Ymouse(2) - Ymouse(1)
        DrawFocusRect2()
        KmouseDrag = 2
      End If

    ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
      'マウス中ボタンによる描画の移動
      IntDammy = 5
      ' The view repaints only after the mouse moves more than 5 pixels from both the press point
      ' and the last repaint; Xmove is updated only on release.
      If (Math.Abs(e.X - Xm0) > IntDammy Or Math.Abs(e.Y - Ym0) > IntDammy) _
          And (Math.Abs(e.X - Xm1) > IntDammy Or Math.Abs(e.Y - Ym1) > IntDammy) _
          And e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
        Xm1 = e.X : Ym1 = e.Y
        Dim Dgx, Dgy As Single, width, height As Integer
        Dgx = Xmove + Xm1 - Xm0 : Dgy = Ymove + Ym1 - Ym0

        Dim gr As Graphics = PictureBox1.CreateGraphics
        width = DrawRatio * PicImage.Width
        height = DrawRatio * PicImage.Height

        gr.Clear(Color.White)
        gr.DrawImage( _
            PicImage, Dgx, Dgy, width, height)
        gr.Dispose()
      End If
    End If
  End Sub

  Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
    Dim flg, i, KE0, KE1A, KE2A As Integer
    Dim Dgx0, Dgy0, Dgx1, Dgy1 As Single

    If e.Button = Windows.Forms.MouseButtons.Left Then
      Dim gr As Graphics = PictureBox1.CreateGraphics
      flg = 0
      ' The frame is in control coordinates and is converted to bitmap coordinates with the same
      ' pan and zoom inversion as a right click.
      DrawFocusRect(gr)

      Dgx0 = Xmouse(1) : Dgy0 = Ymouse(1)
      Dgx1 = Xmouse(2) : Dgy1 = Ymouse(2)

      KE0 = MsgBox("選択領域を拡大しますか？", _
               MsgBoxStyle.YesNo, "画像の拡大")

      If KE0 = MsgBoxResult.Yes Then
        Xmouse(1) = (Dgx0 - Xmove) / DrawRatio
        Ymouse(1) = (Dgy0 - Ymove) / DrawRatio
        Xmouse(2) = (Dgx1 - Xmove) / DrawRatio
        Ymouse(2) = (Dgy1 - Ymove) / DrawRatio

        'x,y 座標を拡大指定された領域に基づいて計算し直す
        MouseCalc2()

        '領域内の要素の選択
        KE1A = KE1 : KE2A = KE2
        ' Only entries KE1A to KE2A are saved, and they are exactly the ones restored if the
        ' rectangle holds no element.
        Dim KElemP(Nelem) As Integer
        For i = KE1A To KE2A
          KElemP(i) = KdrawElem(i)
        Next

        ' KE1 below 1 after the search means nothing was found, and the earlier range and flags
        ' are put back.
        ElemSearch2(KE1, KE2)
        If KE1 < 1 Then
          '選択領域内に要素なし
          MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")

          '拡大領域要素指定の解除
          KE1 = KE1A : KE2 = KE2A
          For i = KE1A To KE2A
            KdrawElem(i) = KElemP(i)
          Next
        Else
          flg = 1
        End If
      End If

      ' Cancelling redraws at the current view, which also clears the frame from the screen.
      If flg = 0 Then
        '拡大矩形指定のキャンセル
        ReDrawExe()
      Else
        '選択された拡大領域に対応して拡大操作を実行する
        KspecR = -1
        KmouseDrag = 0
        InitFlag = 0

        'Grの作り直し
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
      End If
      gr.Dispose()

      KmouseDrag = 0

    ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
      ' Xm1 and Ym1 hold the last point that passed the 5-pixel threshold, not necessarily the
      ' release point; without such a point they hold the press point, and nothing moves.
      Xmove = Xmove + Xm1 - Xm0
      Ymove = Ymove + Ym1 - Ym0
    End If

  End Sub

  ''' <summary>
  ''' Scales by 1.1 or 0.9 per notch about the cursor; with e.X 200, Xmove 0 and DrawRatio 1,
  ''' zooming in gives Xmove -20, so bitmap x 200 stays at screen x 200.
  ''' </summary>
  Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
    Dim pcx, pcy, height, width As Integer
    Dim ratio As Single

    If e.Delta <> 0 Then
      pcx = e.X - Xmove
      pcy = e.Y - Ymove

      Dim gr As Graphics
      gr = PictureBox1.CreateGraphics

      'マウス位置を中心に拡大・縮小
      If e.Delta > 0 Then
        'プラス方向にホイールを回すと拡大
        ratio = 1.1
      Else
        'マイナス方向にホイールを回すと縮小
        ratio = 0.9
      End If
      DrawRatio = ratio * DrawRatio

      Xmove = e.X - ratio * pcx
      Ymove = e.Y - ratio * pcy
      ' Only the displayed copy is stretched, and the bitmap is not redrawn, so lines thicken as
      ' it enlarges.
      width = DrawRatio * PicImage.Width
      height = DrawRatio * PicImage.Height

      gr.Clear(Color.White)
      gr.DrawImage( _
        PicImage, Xmove, Ymove, width, height)
      gr.Dispose()

    End If
  End Sub

  Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
    Dim gr As Graphics = e.Graphics
    Dim fnt As New Font("ＭＳ ゴシック", 12)
    Dim fnt1 As New Font("ＭＳ ゴシック", 10)
    Dim brs As Brush = New SolidBrush(Color.Black)
    gr.DrawString(Title, fnt, brs, 20, 20)
    gr.DrawString(LabBuf, fnt1, brs, 20, 40)
    If Kaxis > 0 Then
      gr.DrawString("    ＜右直角回転で表示＞", fnt1, brs, 20, 60)
    End If


    ' The image is always printed at 600 by 450 from (20, 80), whatever size the picture box has.
    gr.DrawImage(PictureBox1.Image, 20, 80, 600, 450)
    fnt.Dispose() : fnt1.Dispose() : brs.Dispose()
  End Sub

  Private Sub ElMa2DPos6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    ' Chr(27) is Escape; it clears the marked node only when one is set.
    If e.KeyChar = Chr(27) And KmousePoint > 0 Then
      KmousePoint = 0
      ReDrawExe()
    End If
  End Sub

  Private Sub ElMa2DPos6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Index 0 is unused in these arrays, because nodes and the two drag corners are numbered from
    ' 1.
    ReDim Xmouse(2), Ymouse(2), Tu(2 * Npoint)
    If Kscreen = 0 Then
      Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
    Else
      Me.SetDesktopBounds(0, 0, 792, 603)
      PictureBox1.Size = New System.Drawing.Size(600, 450)
    End If

    Try
      CfileInput1U(Fy)
    Catch
      ' A result file without the node block is refused, and the plot closes.
      MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
      ' Closing from Load still returns here, so Exit Sub stops any drawing after a failed read.
      Me.Close()
      Exit Sub
    End Try

    Label1.Text = Title

    If Kaxis > 0 Then
      Label3.Visible = True
    Else
      Label3.Visible = False
    End If

    'ベクトル表示初期化
    Cvector = 1
    Carrow = 1
    LineWidth = 2

    TextDispAll()

    KmouseDrag = 0
    InitFlag = 0
    KmousePoint = 0

    DrawAreaSet()
    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

    InitDrawExe()
  End Sub

  ''' <summary>
  ''' The InitFlag guard keeps this from running before the first draw has finished.
  ''' </summary>
  Private Sub ElMa2DPos6_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
    'InitFlag=0 の時,以下は実行されない
    If InitFlag > 0 Then

      ' The window is kept at least 792 by 603.
      If Me.Width < 792 Then Me.Width = 792
      If Me.Height < 603 Then Me.Height = 603

      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)

      If Kaxis > 0 Then
        Label3.Visible = True
      Else
        Label3.Visible = False
      End If

      ' Resetting InitFlag makes DrawExecute recompute the ranges for the new drawing area, which
      ' DrawAreaSet sets just before drawing.
      InitFlag = 0
      PicImage.Dispose()
      PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

      PictureBox1.Image = PicImage
      Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

      DrawAreaSet()
      gr.Clear(Color.White)

      DrawExecute(gr)
      '全画面描画時の描画率
      DrawRatio = 1
      '描画拡大初期化
      Xmove = 0 : Ymove = 0
      gr.Dispose()

      InitFlag = 1
    End If
  End Sub

End Class
