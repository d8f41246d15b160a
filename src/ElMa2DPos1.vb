Imports System.Drawing.Printing
Imports System.IO
Imports System.Math

Public Class ElMa2DPos1
  'Msub: 要素の局所座標(s,t)の正方形を Msub×Msub のサブセルに分割して等高線をたどる
  Const Msub As Integer = 8
  Dim PicImage As Bitmap
  Dim LabBuf As String
  Dim InitFlag, KmouseDrag As Integer
  Dim KspecR As Integer

  'DrawRatio :全画面描画を基準とした画面描画率
  Dim DrawRatio As Single
  'XmX: マウスドラッグによる描画拡大のためのパラメータ
  'Xmove: マウスモードによる移動量
  Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb As Single, Xmove, Ymove As Single
  'Vname: 値の名前（Kvalue 1, 2）、Vlevel: 等高線の値（0..帯の数）
  Dim Vname(2) As String
  Friend Vlevel() As Single
  'サブセルの4隅（5番目は最初の隅）の画面座標と値
  Dim Cx(4), Cy(4), Cv(4) As Single
  '8節点要素の節点の局所座標
  ReadOnly Sk() As Single = {0, -1, 0, 1, 1, 1, 0, -1, -1}
  ReadOnly Tk() As Single = {0, -1, -1, -1, 0, 1, 1, 1, 0}

  Private Sub CfileInput1U(ByVal fxx As String)
    ' After the marker line come the heading (its first and last names are the two values) and
    ' one line per node. Tu(2*ip-1) takes the first value column, Tu(2*ip) the last (total flux
    ' density), so Tu(2*ip-2+Kvalue) is the value Kvalue picks.
    Dim L() As String = File.ReadAllLines(fxx)
    Dim i0 As Integer = Array.IndexOf(L, "＊＊ 節点の計算出力 ＊＊") + 1
    Dim BufArr() As String = L(i0).TrimEnd("＞"c).Split("、"c)
    Dim ip As Integer
    Vname(1) = BufArr(1)
    Vname(2) = BufArr(UBound(BufArr))
    For ip = 1 To Npoint
      BufArr = L(i0 + ip).Split(Chr(44))
      Tu(2 * ip - 1) = CSng(BufArr(1))
      Tu(2 * ip) = CSng(BufArr(UBound(BufArr)))
    Next ip
  End Sub

  Private Function BandColor(ByVal f As Single) As Color
    ' f = 0 blue, 0.25 cyan, 0.5 green, 0.75 yellow, 1 red.
    Dim c As Func(Of Single, Integer) = Function(v) CInt(255 * Max(0, Min(1, v)))
    Return Color.FromArgb(c(4 * f - 2), c(2 - Abs(4 * f - 2)), c(2 - 4 * f))
  End Function

  Private Sub ContourDraw(ByRef gr As Graphics)
    Dim Gx(Msub, Msub), Gy(Msub, Msub), Gv(Msub, Msub), s, t, Sh As Single
    Dim ie, i, j, k, n, c, m, Nd, pass As Integer
    Dim Pen As New Pen(Color.Black)

    Nd = UBound(Vlevel)
    ' With colour fill the bands are painted first (pass 1) for all elements, so that no band
    ' covers a line drawn in pass 2.
    For pass = 2 - Kcolorfill To 2
      For ie = KE1 To KE2
        If KdrawElem(ie) <= 0 Then Continue For
        For i = 0 To Msub
          For j = 0 To Msub
            s = 2 * i / Msub - 1
            t = 2 * j / Msub - 1
            Gx(i, j) = 0 : Gy(i, j) = 0 : Gv(i, j) = 0
            For k = 1 To 8
              ' Serendipity shape functions: corners (odd k) and midside nodes (even k).
              Sh = (1 + s * Sk(k)) * (1 + t * Tk(k))
              If k Mod 2 = 1 Then
                Sh = Sh * (s * Sk(k) + t * Tk(k) - 1) / 4
              Else
                Sh = Sh * (1 - (s * Tk(k)) ^ 2 - (t * Sk(k)) ^ 2) / 2
              End If
              n = NNelem(ie, k)
              Gx(i, j) += Sh * X(n)
              Gy(i, j) += Sh * Y(n)
              Gv(i, j) += Sh * Tu(2 * n - 2 + Kvalue)
            Next k
            ' The quadratic may overshoot the node values; the outer bands take the overshoot.
            Gv(i, j) = Max(Vlevel(0), Min(Vlevel(Nd), Gv(i, j)))
            XYCalc2(Kaxis, Gx(i, j), Gy(i, j))
          Next j
        Next i
        For i = 0 To Msub - 1
          For j = 0 To Msub - 1
            ' Corners counter-clockwise: (i,j), (i+1,j), (i+1,j+1), (i,j+1), then (i,j) again.
            For k = 0 To 4
              Cx(k) = Gx(i + ((k + 1) \ 2) Mod 2, j + (k \ 2) Mod 2)
              Cy(k) = Gy(i + ((k + 1) \ 2) Mod 2, j + (k \ 2) Mod 2)
              Cv(k) = Gv(i + ((k + 1) \ 2) Mod 2, j + (k \ 2) Mod 2)
            Next k
            If pass = 1 Then
              ' The band polygon: each corner inside the band, then where the side crosses the
              ' band's levels, in the order met. At most 2 points per side, so 8 at most.
              For c = 0 To Nd - 1
                m = 0
                For k = 0 To 3
                  If Cv(k) >= Vlevel(c) And Cv(k) <= Vlevel(c + 1) Then
                    m += 1 : Xdraw(m) = Cx(k) : Ydraw(m) = Cy(k)
                  End If
                  If Cv(k) < Cv(k + 1) Then
                    CrossPoint(m, k, Vlevel(c), 1)
                    CrossPoint(m, k, Vlevel(c + 1), 1)
                  Else
                    CrossPoint(m, k, Vlevel(c + 1), 1)
                    CrossPoint(m, k, Vlevel(c), 1)
                  End If
                Next k
                If m > 2 Then PaintExe(gr, m, BandColor((c + 0.5) / Nd), 0)
              Next c
            Else
              ' A level line crosses 0, 2 or 4 sides of the sub-cell.
              For c = 1 To Nd - 1
                m = 0
                For k = 0 To 3
                  CrossPoint(m, k, Vlevel(c), 0)
                Next k
                If Kcolorfill = 0 Then Pen.Color = BandColor(c / Nd) : Pen.Width = 2
                For k = 2 To m Step 2
                  gr.DrawLine(Pen, Xdraw(k - 1), Ydraw(k - 1), Xdraw(k), Ydraw(k))
                Next k
              Next c
            End If
          Next j
        Next i
      Next ie
    Next pass
    Pen.Dispose()
  End Sub

  Private Sub CrossPoint(ByRef m As Integer, ByVal k As Integer, ByVal lv As Single, ByVal kind As Integer)
    ' Adds to Xdraw/Ydraw the point where side k..k+1 of the sub-cell reaches the value lv.
    ' kind 1 (bands): only strictly between the corners, a corner at lv being in the band.
    ' kind 0 (lines): where "value >= lv" changes, so a line through a corner is drawn once.
    Dim u As Single
    If kind = 1 And (Cv(k) - lv) * (Cv(k + 1) - lv) >= 0 Then Exit Sub
    If kind = 0 And (Cv(k) >= lv) = (Cv(k + 1) >= lv) Then Exit Sub
    u = (lv - Cv(k)) / (Cv(k + 1) - Cv(k))
    m += 1
    Xdraw(m) = Cx(k) + u * (Cx(k + 1) - Cx(k))
    Ydraw(m) = Cy(k) + u * (Cy(k + 1) - Cy(k))
  End Sub

  Private Sub DrawAreaSet()
    Xlower = 40
    Xupper = PictureBox1.Width - 40
    Ylower = 40
    Yupper = PictureBox1.Height - 40
  End Sub

  Private Sub DrawExecute(ByRef gr As Graphics)
    Dim DpiXg, DpiYg, Dgx, Dgy, v As Single
    Dim ipat, ie, k, Nd As Integer

    'テキストボックスの入力値を調整する
    TextInputAll()

    DpiXg = gr.DpiX
    DpiYg = gr.DpiY

    Dgx = Xupper - Xlower
    Dgy = Yupper - Ylower

    ipat = KspecR
    If InitFlag = 0 Then
      AxisCheck(ipat, KE1, KE2, 1.2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
    End If

    ' The range and the levels follow the value chosen and the drawn elements on every draw.
    VdispMin = 1.0E+30 : VdispMax = -1.0E+30
    For ie = KE1 To KE2
      If KdrawElem(ie) <= 0 Then Continue For
      For k = 1 To 8
        v = Tu(2 * NNelem(ie, k) - 2 + Kvalue)
        VdispMin = Min(VdispMin, v)
        VdispMax = Max(VdispMax, v)
      Next k
    Next ie
    ' A range within the last digits the report prints (e.g. .9999995 to 1) is one flat band.
    Nd = NDisp
    If VdispMax - VdispMin <= 0.0001 * Max(Abs(VdispMax), Abs(VdispMin)) Then Nd = 1
    ReDim Vlevel(Nd)
    For k = 0 To Nd
      Vlevel(k) = VdispMin + k * (VdispMax - VdispMin) / Nd
    Next k

    LabBuf = Vname(Kvalue) & "の等高線図      作画範囲＝" & Str(VdispMin) & " ～" & Str(VdispMax)
    Label1.Text = Title & vbCrLf & LabBuf

    DrawScale(Kaxis, DpiXg, DpiYg, Dgx, Dgy, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

    ContourDraw(gr)
    OutlineDraw(gr, KE1, KE2)
    ' A mouse zoom sets KspecR to -1, which stops the centre line from being drawn afterwards.
    If Ntype = 4 And KspecR >= 0 Then
      CenterLine(gr, Kaxis)
    End If

    If KmousePoint > 0 Then
      MousePointDisp(gr)
    End If
    Application.DoEvents()

  End Sub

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

  Private Sub MousePointDisp(ByRef gr As Graphics)
    Dim Rcx, Rcy As Single
    Dim Dkm As String = Vname(Kvalue) & Str(Tu(2 * KmousePoint - 2 + Kvalue))
    Dim Pen As New Pen(Color.Purple, 3)

    Rcx = X(KmousePoint)
    Rcy = Y(KmousePoint)
    XYCalc2(Kaxis, Rcx, Rcy)
    gr.DrawEllipse(Pen, Rcx - 8, Rcy - 8, 16, 16)
    Pen.Dispose()
    ' The label goes above the node (below it near the top), moved left near the right edge at
    ' about 13 pixels per character.
    Rcx = Min(Rcx - 8, PictureBox1.Width - 13 * Len(Dkm))
    If Rcy < 40 Then
      Rcy = Rcy + 13
    Else
      Rcy = Rcy - 30
    End If
    DrawNodeVar(gr, Dkm, Rcx, Rcy)
  End Sub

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

  Private Sub ScreenSet()
    If Kscreen = 0 Then
      Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
    Else
      Me.SetDesktopBounds(0, 0, 792, 603)
      PictureBox1.Size = New System.Drawing.Size(600, 450)
    End If
  End Sub

  Private Sub TextDispAll()
    TextBox1.Text = LTrim(Str(NDisp))
    CheckBox1.Checked = Kcolorfill > 0
    RadioButton1.Checked = Kvalue = 1
    RadioButton2.Checked = Kvalue = 2
  End Sub

  Private Sub TextInputAll()
    NDisp = Val(TextBox1.Text)
    If NDisp < 1 Then NDisp = 1
    Kcolorfill = If(CheckBox1.Checked, 1, 0)
    Kvalue = If(RadioButton2.Checked, 2, 1)
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    PrintDocument1.Print()
    Application.DoEvents()
  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    Me.Close()
  End Sub

  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    Dim i As Integer
    KE1 = 1 : KE2 = Nelem
    For i = 1 To Nelem
      KdrawElem(i) = 1
    Next
    InitFlag = 0
    InitDrawExe()
  End Sub

  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    InitDrawExe()
  End Sub

  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    NDisp = 10
    Kcolorfill = 1

    ' This only fills the text boxes; the values take effect on the next redraw.
    TextDispAll()
  End Sub

  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
    If Kscreen = 0 Then
      Kscreen = 1
    Else
      Kscreen = 0
    End If
    OptFileOut()
    ScreenSet()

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
          Xmb = e.X : Ymb = e.Y
          Xm0 = Xmb : Ym0 = Ymb
          Xmouse(1) = Xmb : Ymouse(1) = Ymb
          KmouseDrag = 1
        End If

      Case Windows.Forms.MouseButtons.Middle
        If e.X > 0 And e.Y > 0 _
        And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
          Xm0 = e.X : Ym0 = e.Y : Xm1 = e.X : Ym1 = e.Y
        End If
      Case Windows.Forms.MouseButtons.Right
        '右ボタン　節点の値の表示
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
    ' Taking focus is needed for the PictureBox to receive MouseWheel events.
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

        DrawFocusRect2()
        KmouseDrag = 2
      End If

    ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
      'マウス中ボタンによる描画の移動
      IntDammy = 5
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
        Dim KElemP(Nelem) As Integer
        For i = KE1A To KE2A
          KElemP(i) = KdrawElem(i)
        Next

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
      ' Xm1 and Ym1 hold the last point that passed the 5-pixel threshold, or the press point.
      Xmove = Xmove + Xm1 - Xm0
      Ymove = Ymove + Ym1 - Ym0
    End If

  End Sub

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
      width = DrawRatio * PicImage.Width
      height = DrawRatio * PicImage.Height

      gr.Clear(Color.White)
      gr.DrawImage( _
        PicImage, Xmove, Ymove, width, height)
      gr.Dispose()

    End If
  End Sub

  Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
    ' e.Graphics belongs to the print controller and is not disposed here.
    Dim gr As Graphics = e.Graphics
    Dim fnt As New Font("ＭＳ ゴシック", 12)
    Dim fnt1 As New Font("ＭＳ ゴシック", 10)
    Dim brs As Brush = New SolidBrush(Color.Black)
    gr.DrawString(Title, fnt, brs, 20, 20)
    gr.DrawString(LabBuf, fnt1, brs, 20, 40)
    If Kaxis > 0 Then
      gr.DrawString("    ＜右直角回転で表示＞", fnt1, brs, 20, 60)
    End If

    ' The image is always scaled to 600x450 on the page, whatever the box size.
    gr.DrawImage(PictureBox1.Image, 20, 80, 600, 450)
  End Sub

  Private Sub ElMa2DPos1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    ' This is Esc. It reaches the form because KeyPreview is True.
    If e.KeyChar = Chr(27) And KmousePoint > 0 Then
      KmousePoint = 0
      ReDrawExe()
    End If
  End Sub

  Private Sub ElMa2DPos1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Tu must be sized before CfileInput1U writes indices 1..2*Npoint. ElMa2DPost sets up the
    ' drawn elements (Elem2DPrep) only for the vector plot, so it is done here.
    ReDim Xmouse(2), Ymouse(2), Tu(2 * Npoint)
    Elem2DPrep()
    ScreenSet()

    Try
      CfileInput1U(Fy)
    Catch
      MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
      Me.Close()
      Exit Sub
    End Try
    RadioButton1.Text = Vname(1)
    RadioButton2.Text = Vname(2)

    Label1.Text = Title
    Label3.Visible = Kaxis > 0

    '等高線図の標準条件（Kvalue は ElMa2DPost の設定）
    Button5_Click(Nothing, Nothing)

    KmouseDrag = 0
    InitFlag = 0
    KmousePoint = 0

    DrawAreaSet()
    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

    InitDrawExe()
  End Sub

  Private Sub ElMa2DPos1_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
    'InitFlag=0 の時,以下は実行されない
    If InitFlag > 0 Then

      If Me.Width < 792 Then Me.Width = 792
      If Me.Height < 603 Then Me.Height = 603

      PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
      Label3.Visible = Kaxis > 0

      ' Clearing InitFlag makes DrawExecute recompute the axis range for the new size.
      InitFlag = 0
      DrawAreaSet()
      PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
      InitDrawExe()
    End If
  End Sub

End Class
