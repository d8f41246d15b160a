''' <summary>
''' Shared model state and routines for a two-dimensional field program built on 8-node elements.
''' Module-level arrays hold the mesh (X, Y, NNelem), the material, boundary, flux-side and
''' point-source data, and the drawing and mouse state, and every routine reads or rewrites them
''' directly. DfileInputU and DfileOutU load and save the model in a comma-separated layout with one
''' value per line. DataCheck validates the model, and BoundDupCheck, FDatDupCheck and FluxDupCheck
''' remove repeated entries. AxisCheck and DrawScale fix the model minima, the orientation Kaxis and
''' the scale XYscale; XYCalc2 maps model points to pixels and MouseCalc and MouseCalc2 map them
''' back, so these must run before drawing or mouse searches. Small files under DirOpen keep the
''' options, the last file names and a recent-file list of six entries.
''' </summary>
Module ElMa2DCom
    '----- Constant Definition
    Public Const Hpai As Single = 1.570796
    Public Const Pai As Single = 3.141593
    Public Const Dpai As Single = 6.283185
    '----- Global Variable
    Public Title As String
    Public CalcRes As String
    ''' <summary>
    ''' Fm and Fy are the two file names that TmpFileOut saves and TmpFileIn restores;
    ''' DataStoreCheck shows Fm in its unsaved-changes prompt.
    ''' </summary>
    Public Fm As String, Fy As String, Fadd As String, Cr As String
    ''' <summary>
    ''' Start time that TimCal records when called with ktim of 0 or less, and the base for the
    ''' elapsed time it reports later.
    ''' </summary>
    Public Timst As Date
    ''' <summary>
    ''' Folder that holds the .tmp files for the options, the last file names and the recent-file
    ''' list.
    ''' </summary>
    Public DirOpen As String
    ''' <summary>
    ''' Recent-file list. Slot 0 holds the name UFileAddB is adding, and slots 1 to 6 hold the list
    ''' with the most recent first; UseFileBOut stops writing at the first empty slot.
    ''' </summary>
    Public UFileB(6) As String
    '----- Integer Module-Level Declarations
    Public Kscreen As Integer, Kvalue As Integer
    Public KnumSize As Integer, KnumDisp As Integer
    ''' <summary>
    ''' KdataChange above 0 means the model was edited since it was last saved; DataStoreCheck asks
    ''' before discarding it and clears the flag on Yes.
    ''' </summary>
    Public KcomSide As Integer, KdataChange As Integer
    Public KfileOK As Integer, InOut As Integer
    Public KStage As Integer, KindPost As Integer
    ''' <summary>
    ''' Koption(1..3), Kscreen and KcomSide are the values OptFileOut saves and OptFileIn restores.
    ''' Kaxis is the orientation from AxisCheck: 0 draws model X across the screen, and 1 draws
    ''' model Y across the screen and model X down it.
    ''' </summary>
    Public Koption(3) As Integer, Kaxis As Integer
    ''' <summary>
    ''' Nbound, Nflux and NelecP count the boundary nodes, the flux sides and the point sources; the
    ''' duplicate checks set the copies ending in b to the compacted counts.
    ''' </summary>
    Public Nbound As Integer, Nboundb As Integer
    Public NelecP As Integer, NelecPb As Integer
    Public Nflux As Integer, Nfluxb As Integer
    ''' <summary>
    ''' Boundary entry i names node Nrest(i), with constraint column Jrest(i) and value Vrest(i);
    ''' all three arrays are indexed from 1 to Nbound.
    ''' </summary>
    Public NoBound As Integer, Nrest() As Integer
    Public Jrest() As Integer, NoRest() As Integer
    ''' <summary>
    ''' Kpflux(i,1..3) are the three nodes of flux side i, in the corner, midside, corner order that
    ''' SideSearch expects, and Pnorm(i) is its flux value. KelecP(i) and QelecP(i) are the node and
    ''' amount of point source i.
    ''' </summary>
    Public Kpflux(,) As Integer, KelecP() As Integer
    Public KnewUFileB As Integer
    ''' <summary>
    ''' NumMat(e) is the material number of element e; Mprop is the number of DataMat columns per
    ''' material.
    ''' </summary>
    Public Mprop As Integer, NumMat() As Integer
    Public NDisp As Integer, KmousePoint As Integer
    Public KindField As Integer, KindBound As Integer
    Public NKmax As Integer, Nall As Integer, Nvar As Integer
    Public Ngaus As Integer, Ndim As Integer
    ''' <summary>
    ''' Three Gauss points and weights, indexed 1 to 3, set by GausSet.
    ''' </summary>
    Public PosGaus(3) As Single, WeightG(3) As Single
    ''' <summary>
    ''' Fixed table that TrSet fills in rows 1 to 8 and columns 1 to 9.
    ''' </summary>
    Public Tr(8, 9) As Single, Pnorm() As Single
    ''' <summary>
    ''' Node coordinates indexed from 1 to Npoint; when Ntype is not 2, the headers DfileOutU writes
    ''' label X as R and Y as Z.
    ''' </summary>
    Public X() As Single, Y() As Single, QelecP() As Single
    ''' <summary>
    ''' The two drag corners, 1 and 2, are in screen pixels until MouseCalc2 converts them in place
    ''' to the model coordinates the search routines test against.
    ''' </summary>
    Public Xmouse() As Single, Ymouse() As Single
    ''' <summary>
    ''' Screen points of one polygon for PaintExe, read from index 1.
    ''' </summary>
    Public Xdraw(8) As Single, Ydraw(8) As Single
    Public XE(8) As Single, YE(8) As Single
    Public Ntype As Integer, Npoint As Integer, Nelem As Integer
    ''' <summary>
    ''' NMdiv(m) is the last row index of material m's table, so BMat(m, 0..NMdiv(m)) and Rmyu(m,
    ''' 0..NMdiv(m)) hold NMdiv(m)+1 rows of flux density and permeability.
    ''' </summary>
    Public NMdiv() As Integer, BMat(,) As Single, Rmyu(,) As Single
    ''' <summary>
    ''' NNelem(e,1..8) lists the nodes of element e around its boundary, with corners at odd
    ''' positions and midside nodes at even ones. KdrawElem(e) above 0 marks element e as shown, and
    ''' KE1 to KE2 is the range of shown elements.
    ''' </summary>
    Public NNelem(,) As Integer, KdrawElem() As Integer, KE1 As Integer, KE2 As Integer
    Public NMdivMax As Integer, KMenv As Integer
    ''' <summary>
    ''' KsidePoint also serves as the three-node buffer that InnerCheck fills through SideSet;
    ''' PointSearch sets KAppPoint(i) to 1 for each node inside the drag box.
    ''' </summary>
    Public KsidePoint(3) As Integer, KAppPoint() As Integer
    ''' <summary>
    ''' InnerCheck sets KSelem(e,s) to 1 for a side shared with another element; ElemSearch3 sets
    ''' KAppSide(e,s) to 1 for an outer side that lies inside the drag box.
    ''' </summary>
    Public KSelem(,) As Integer, KAppSide(,) As Integer
    Public Kcomp() As Integer, KcontourPoint As Integer
    Public KmousedataX As Integer, Kdel() As Integer, Ndel As Integer
    Public Nmat As Integer, DataMat(,) As Single, KRcomp() As Integer
    Public Kcolorfill As Integer, KDrawDatMod As Integer
    Public KmouseElem As Integer, KmouseDset As Integer
    ''' <summary>
    ''' KEInside(e,s) is 1 when side s of element e shares its midside node with another shown
    ''' element; OutSideCheck rebuilds it.
    ''' </summary>
    Public KmouseDchange As Integer, KEInside(,) As Integer
    Public KdrawElemOld() As Integer, KnumSb As Integer
    Public NPrefer() As Integer

    '----- Single Module-Level Declarations
    Public Carrow As Single, XaxisMin As Single, XaxisMax As Single
    Public YaxisMin As Single, YaxisMax As Single, EpsCalc As Single
    ''' <summary>
    ''' Plot bounds in pixels. With Kaxis 0, XaxisMin falls at Xlower and YaxisMin at Yupper. With
    ''' Kaxis 1, YaxisMin falls at Xlower and XaxisMin at Ylower, as XYCalc2 computes.
    ''' </summary>
    Public Xupper As Single, Xlower As Single, Yupper As Single
    Public Ylower As Single, VdispMax As Single, VdispMin As Single
    ''' <summary>
    ''' DrawScale sets Cfix, the ratio of vertical to horizontal resolution, and XYscale, the pixels
    ''' per model unit that XYCalc2 and the MouseCalc routines use.
    ''' </summary>
    Public Cfix As Single, XYscale As Single, Cycle As Single
    Public Vrest() As Single, Tu() As Single
    '----------------------------------------------------------------
    Public Sub AxisCheck(ByRef icheck As Integer, ByRef k1 As Integer, ByRef k2 As Integer, _
                         ByRef ratio As Single, ByRef xmin As Single, ByRef xmax As Single, _
                         ByRef ymin As Single, ByRef ymax As Single)

        '渦特軸がX軸と平行ならicheck=0、平行でないならicheck=1のチェック
        '渦特軸のＸ変動幅とＹ変動幅の比がratio以上ならicheck=-1

        '表示要素内の座標範囲(xmin,xmax,ymin,ymax)を求める

        Dim Ke, i, iye, k, np As Integer
        Dim xval, yval, xlen, ylen As Single

        ' Scans every node of the shown elements from k1 to k2 for the bounding box, seeding the
        ' minima and maxima from the first node met. If no element in the range is shown, the four
        ' outputs keep whatever the caller passed in.
        iye = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For i = 1 To 8
                    np = NNelem(k, i)
                    If iye = 0 Then
                        iye = 1
                        xmin = X(np)
                        xmax = xmin
                        ymin = Y(np)
                        ymax = ymin
                    Else
                        ' A value can only be a new minimum or a new maximum, so ElseIf skips the
                        ' second test once the first succeeds.
                        If X(np) < xmin Then
                            xmin = X(np)
                        ElseIf X(np) > xmax Then
                            xmax = X(np)
                        End If
                        If Y(np) < ymin Then
                            ymin = Y(np)
                        ElseIf Y(np) > ymax Then
                            ymax = Y(np)
                        End If
                    End If
                Next
            End If
        Next

        '渦特性解析においてＹ軸はすべて正、そのために座標最小値は0
        If Ntype = 4 And icheck >= 0 Then
            xmin = 0
        End If

        ' On exit icheck is 1 when height over width exceeds ratio, else 0; a zero width returns 0
        ' at once and avoids the division. Example: x from 0 to 10 and y from 0 to 15 with ratio
        ' 1.2 give 1.5 > 1.2, so icheck = 1.
        xlen = xmax - xmin
        ylen = ymax - ymin
        If xlen = 0 Then
            icheck = 0
            Exit Sub
        End If
        If ylen / xlen > ratio Then
            icheck = 1
        Else
            icheck = 0
        End If

    End Sub
    '---------------------------------------------------------------
    Public Sub AxisValueTreat(ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim icheck, Kecus, Ke, k As Integer
        Dim xmin, xmax, ymin, ymax, xlen, ylen, zlen As Single
        Dim k2 As Single, ipow, irnd, i As Integer

        '表示領域に対する座標ライン制限
        ReDim KdrawElem(Nelem)
        ' Marks every element as shown, so AxisCheck measures the whole mesh.
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next
        ' Kaxis is reset to 0 before the call, so the Ntype 4 zero-minimum rule applies, and
        ' AxisCheck writes the new orientation back into Kaxis. XaxisMin and YaxisMin receive the
        ' model minima that XYCalc2 later subtracts.
        zlen = 1.2
        Kaxis = 0
        AxisCheck(Kaxis, 1, Nelem, zlen, XaxisMin, xmax, YaxisMin, ymax)
        xlen = xmax - XaxisMin
        ylen = ymax - YaxisMin
        ' The larger extent sets the rounding step: k2 is 2e-5 times it, and RoundPrep turns k2
        ' into a power of ten. Example: an extent of 2 gives k2 = 0.00004, RoundPrep returns kind
        ' 1 and nb 5, and each coordinate is rounded to a multiple of 0.00001.
        If ylen > xlen Then
            xlen = ylen
        End If
        k2 = xlen * 0.00002
        '座標数値化処理
        RoundPrep(ipow, irnd, k2)
        ' The rounding works on copies in xbuf and ybuf, which the caller must size to at least
        ' Npoint; X and Y themselves stay unchanged.
        For i = 1 To Npoint
            xbuf(i) = X(i)
            ybuf(i) = Y(i)
        Next
        For i = 1 To Npoint
            ' Zero coordinates are skipped, since rounding would leave them unchanged.
            If xbuf(i) <> 0 Then
                RoundTreat(ipow, irnd, xbuf(i))
            End If
            If ybuf(i) <> 0 Then
                RoundTreat(ipow, irnd, ybuf(i))
            End If
        Next

    End Sub
    '---------------------------------------------------------------
    Public Sub BandWidth2(ByRef mb As Integer, ByVal kcbuf() As Integer)

        Dim Ke, i, k, ls, litt, idif, mbmax As Integer
        '最大バンド幅の算定
        mbmax = 0
        For Ke = 1 To Nelem
            For i = 1 To 7
                k = NNelem(Ke, i)
                For litt = i + 1 To 8
                    ls = NNelem(Ke, litt)
                    idif = System.Math.Abs(kcbuf(k) - kcbuf(ls))
                    If idif > mbmax Then
                        mbmax = idif
                    End If
                Next
            Next
        Next
        ' Each node carries Ndim unknowns, so the node gap is turned into a width in equations.
        ' Example: a largest gap of 12 with Ndim 2 gives mb = 2 * 13 = 26.
        mb = Ndim * (mbmax + 1)

    End Sub
    '----------------------------------------------------------------
    Public Sub BoundDupCheck(ByRef nd As Integer)

        Dim i, k, ll, nsum As Integer
        Dim Kdup() As Integer
        Dim kbufI(), jbufI() As Integer
        Dim vbuf() As Single

        ' Kdup(k) = -1 marks entry k as a repeat of an earlier entry with the same node, and nd
        ' counts the marked entries. Each entry is marked only once, because an entry already
        ' marked is never used as the base of a search.
        ReDim Kdup(Nbound)
        nd = 0
        For i = 1 To Nbound - 1
            If Kdup(i) = 0 Then
                For k = i + 1 To Nbound
                    If Nrest(i) = Nrest(k) Then
                        nd = nd + 1
                        Kdup(k) = -1
                        ' A later repeat with a nonzero Jrest overwrites the kept entry's
                        ' constraint and value, so the last nonzero repeat wins; repeats with
                        ' Jrest 0 leave the kept entry as it was.
                        If Jrest(k) <> 0 Then
                            Jrest(i) = Jrest(k)
                            Vrest(i) = Vrest(k)
                        End If
                    End If
                Next
            End If
        Next
        ' Only when repeats exist are the three arrays copied out, resized to Nbound - nd and
        ' refilled with the unmarked entries in their original order. Example: nodes 5, 9, 5 give
        ' nd = 1 and the list 5, 9.
        If nd > 0 Then
            ReDim kbufI(Nbound), jbufI(Nbound), vbuf(Nbound)
            For i = 1 To Nbound
                kbufI(i) = Nrest(i)
                jbufI(i) = Jrest(i)
                vbuf(i) = Vrest(i)
            Next
            nsum = Nbound - nd
            ReDim Nrest(nsum), Jrest(nsum), Vrest(nsum)
            nsum = 0
            For i = 1 To Nbound
                If Kdup(i) = 0 Then
                    nsum = nsum + 1
                    Nrest(nsum) = kbufI(i)
                    Jrest(nsum) = jbufI(i)
                    Vrest(nsum) = vbuf(i)
                End If
            Next
            ' Both counts are updated to match the resized arrays.
            Nbound = nsum
            Nboundb = nsum
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub CenterLine(ByVal gr As Graphics, ByVal icheck As Integer)

        Dim pen As Pen = New Pen(System.Drawing.Color.Black)

        ' Dash-dot line along the X = XaxisMin edge of the plot. For icheck 0 it is vertical at
        ' Xlower, and for icheck 1 horizontal at Ylower, matching XYCalc2 for each orientation;
        ' any other value draws nothing.
        pen.DashStyle = Drawing2D.DashStyle.DashDot
        Select Case icheck
            Case 0
                gr.DrawLine(pen, Xlower, Ylower, Xlower, Yupper)
            Case 1
                gr.DrawLine(pen, Xlower, Ylower, Xupper, Ylower)
        End Select
        ' The pen is created on each call and released here.
        pen.Dispose()

    End Sub
    '----------------------------------------------------------------
    Public Sub DataCheck(ByVal kdisp As Integer, ByRef num As Integer)

        Dim Ke, i, k, ls, lk, ic As Integer
        Dim nc, mdiv, np, kp As Integer
        Dim xd, yd As Single
        Dim aa, bb, kl, kt, abuf(10) As String
        Dim Kcomp() As Integer

        ' abuf(1..10) collects the messages, and num is both their count and the next slot. Each
        ' fault found appends a numbered line, and the tenth message stops the scan at once
        ' through ErrorDisp with kind 1, which adds the notice that checking stopped.
        aa = ""
        bb = ""
        kt = "になっています！"
        num = 0

        ' Ntype must be 2 or 4 and KindField 0 to 3. These checks and the three count checks below
        ' give at most five messages, so they need no early exit.
        If Ntype <> 2 And Ntype <> 4 Then
            num = num + 1
            kl = "Error" + LTrim(Str(num))
            abuf(num) = kl + "  問題のタイプの番号が間違っています！"
        End If

        If KindField < 0 Or KindField > 3 Then
            num = num + 1
            kl = "Error" + LTrim(Str(num))
            abuf(num) = kl + "  解析種類の番号が間違っています！"
        End If

        ' At least eight nodes are needed, enough for a single element.
        If Npoint < 8 Then
            num = num + 1
            kl = "Error" + LTrim(Str(num))
            abuf(num) = kl + "  節点数が不足です！"
        End If

        If Nelem < 1 Then
            num = num + 1
            kl = "Error" + LTrim(Str(num))
            abuf(num) = kl + "  要素数が" + Str(Nelem) + kt
        End If

        If Nmat < 1 Then
            num = num + 1
            kl = "Error" + LTrim(Str(num))
            abuf(num) = kl + "  材料データ数が" + Str(Nmat) + kt
        End If

        ' For each element: the material number must be in 1..Nmat, each of the eight nodes in
        ' 1..Npoint, and no node may repeat within the element. Each pair is tested once, position
        ' i against every later position.
        For Ke = 1 To Nelem
            nc = NumMat(Ke)
            If nc < 1 Or nc > Nmat Then
                num = num + 1
                kl = "Error" + LTrim(Str(num))
                kl = kl + "  要素番号" + Str(Ke) + "で"
                abuf(num) = kl + " 材料番号が" + Str(nc) + kt
                If num = 10 Then
                    ErrorDisp(1, num, abuf)
                    Exit Sub
                End If
            End If
            For i = 1 To 8
                nc = NNelem(Ke, i)
                If nc < 1 Or nc > Npoint Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + "  要素番号" + Str(Ke) + "の"
                    abuf(num) = kl + " 節点番号" + Str(nc) + "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                If i < 8 Then
                    For k = i + 1 To 8
                        ls = NNelem(Ke, k)
                        If nc = ls Then
                            num = num + 1
                            kl = "Error" + LTrim(Str(num))
                            kl = kl + "  要素番号" + Str(Ke) + "で"
                            abuf(num) = kl + " ２つの節点番号が" + Str(nc) + kt
                            If num = 10 Then
                                ErrorDisp(1, num, abuf)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            Next
        Next

        ' Every pair of nodes is compared, so this step grows with the square of Npoint; two nodes
        ' at exactly the same coordinates are reported.
        For i = 1 To Npoint - 1
            For k = i + 1 To Npoint
                xd = X(i) - X(k)
                yd = Y(i) - Y(k)
                If xd = 0 And yd = 0 Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + "  節点番号" + Str(i) + "、" + Str(k) + "が"
                    abuf(num) = kl + " 同じ座標位置" + kt
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        Next

        '各節点の使用状況のチェック
        ReDim Kcomp(Npoint)
        ' Kcomp is a local array that hides the module-level one. This pass flags every node that
        ' any element references, skipping numbers already reported as out of range, and any
        ' unflagged node is reported as unused.
        For Ke = 1 To Nelem
            For k = 1 To 8
                If NNelem(Ke, k) >= 1 And NNelem(Ke, k) <= Npoint Then Kcomp(NNelem(Ke, k)) = 1
            Next
        Next
        For i = 1 To Npoint
            If Kcomp(i) = 0 Then
                num = num + 1
                kl = "Error" + LTrim(Str(num))
                abuf(num) = kl + "  節点番号" + Str(i) + "が使われていません！"
                If num = 10 Then
                    ErrorDisp(1, num, abuf)
                    Exit Sub
                End If
            End If
        Next

        '節点の頂点・中間点検出
        '角にある節点に１を設定、
        '中間節点がKcomp(i)=1の節点と重複すればエラー
        ReDim Kcomp(Npoint)
        ' Second pass over a fresh Kcomp. Corner positions 1, 3, 5 and 7 flag their nodes, then
        ' any node at a midside position that is also flagged as a corner is reported, since a
        ' node may not play both roles.
        For Ke = 1 To Nelem
            For k = 1 To 7 Step 2
                np = NNelem(Ke, k)
                If np >= 1 AndAlso np <= Npoint AndAlso Kcomp(np) = 0 Then
                    Kcomp(np) = 1
                End If
            Next
        Next
        For Ke = 1 To Nelem
            For k = 2 To 8 Step 2
                np = NNelem(Ke, k)
                If np >= 1 AndAlso np <= Npoint AndAlso Kcomp(np) > 0 Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    abuf(num) = kl + "  節点番号" + Str(np) + "が頂点と中間節点に使われています！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        Next

        '材料データのチェック
        For nc = 1 To Nmat
            ' KindField 0 and 3 keep one DataMat row per material, and column 1 must be positive;
            ' the message calls it permittivity for 0 and permeability for 3.
            If KindField = 0 Or KindField = 3 Then
                '誘電率データチェック(静電界)と透磁率データチェック(準定常電磁界)
                xd = DataMat(nc, 1)
                If xd <= 0 Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + "  材料番号" + Str(nc) + "で"
                    aa = Str(xd) + kt
                    Select Case KindField
                        Case 0
                            bb = " 誘電率が"
                        Case 3
                            bb = " 透磁率が"
                    End Select
                    abuf(num) = kl + bb + aa
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' For KindField 3, columns 2 and 3 may not both be nonzero; the message says
                ' current and conductivity are both nonzero.
                If KindField = 3 Then
                    '準定常電磁界(透磁率)の電流と導電率のチェック
                    If DataMat(nc, 2) <> 0 And DataMat(nc, 3) <> 0 Then
                        num = num + 1
                        kl = "Error" + LTrim(Str(num))
                        kl = kl + "  材料番号" + Str(nc) + "で"
                        kl = kl + "電流・導電率とも0でありません！"
                        abuf(num) = kl
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' KindField 1 and 2 use the table of flux density and permeability instead, and a
                ' negative NMdiv is an error.
                mdiv = NMdiv(nc)
                If mdiv < 0 Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + "  材料番号" + Str(nc) + "で"
                    abuf(num) = kl + " 物性区分数が" + Str(mdiv) + kt
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
                ' For KindField 2, a material with a nonzero column 1 may not also have a nonzero
                ' column 2 or 3; Exit For limits this to one message per material.
                If KindField = 2 Then
                    If DataMat(nc, 1) <> 0 Then
                        For k = 2 To 3
                            If DataMat(nc, k) <> 0 Then
                                num = num + 1
                                kl = "Error" + LTrim(Str(num))
                                kl = kl + "  材料番号" + Str(nc) + "で"
                                abuf(num) = kl + "電流と磁化が重複しています！"
                                If num = 10 Then
                                    ErrorDisp(1, num, abuf)
                                    Exit Sub
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' Every table row from 0 to NMdiv needs a positive permeability, and every row
                ' after row 0 needs a positive flux density; row 0 may have B of 0 or less.
                For k = 0 To mdiv
                    xd = Rmyu(nc, k)
                    If xd <= 0 Then
                        num = num + 1
                        kl = "Error" + LTrim(Str(num))
                        kl = kl + "  材料番号" + Str(nc) + "の区分" + Str(k) + "で"
                        abuf(num) = kl + " 透磁率が" + Str(xd) + kt
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                    xd = BMat(nc, k)
                    If k > 0 And xd <= 0 Then
                        num = num + 1
                        kl = "Error" + LTrim(Str(num))
                        kl = kl + "  材料番号" + Str(nc) + "の区分" + Str(k) + "で"
                        abuf(num) = kl + " 磁束密度が" + Str(xd) + kt
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                Next
            End If
        Next

        '境界データの設定変数nboundのチェック
        '節点が定義されているか（１～Npoint）
        If Nbound > 0 Then
            ' The label in boundary messages depends on KindField, and for 2 also on Ntype; each
            ' Nrest entry must name a defined node.
            Select Case KindField
                Case 0
                    aa = "  電位固定境界"
                Case 1
                    aa = "  磁位固定境界"
                Case 2
                    If Ntype = 2 Then
                        aa = "  Ａz固定境界"
                    Else
                        aa = "  Ａp固定境界"
                    End If
            End Select
            For i = 1 To Nbound
                nc = Nrest(i)
                If nc < 1 Or nc > Npoint Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + aa + "の番号" + Str(i) + "の"
                    abuf(num) = kl + " 節点番号" + Str(nc) + "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        End If

        '流束境界データのチェック
        'まず全内部辺の辺認識配列KsidePointを作成する
        If Nflux > 0 Then
            ' The local KsidePoint(e,i) hides the module array. Each element's boundary is walked
            ' as segments from the previous position to position i, starting with 8 to 1, and
            ' every segment is compared with each segment of every later element. A match in
            ' either direction marks the end position in both elements, e.g. 12 to 30 in element 1
            ' and 30 to 12 in element 4.
            Dim KsidePoint(,) As Integer, ips As Integer
            Dim js As Integer, ie As Integer, l1, l2 As Integer
            Dim jpnt1, jpnt2, n1, n2, jpnt3, n3, nsf As Integer
            ReDim KsidePoint(Nelem, 8)
            For ie = 1 To Nelem
                jpnt3 = NNelem(ie, 8)
                For i = 1 To 8
                    'n1=節点番号
                    n1 = NNelem(ie, i)
                    For k = ie + 1 To Nelem
                        n3 = NNelem(k, 8)
                        For ls = 1 To 8
                            '全節点についてチェック
                            n2 = NNelem(k, ls)
                            '辺確認関数NumCheckで確認
                            '戻り値icはn1,n2が辺ならば１
                            NumCheck(ic, jpnt3, n1, n3, n2)
                            If ic = 1 Then
                                KsidePoint(ie, i) = 1
                                KsidePoint(k, ls) = 1
                            End If
                            ' n3 carries element k's previous node, so its segments also run from
                            ' n3 to n2.
                            n3 = n2
                        Next
                    Next
                    jpnt3 = n1
                Next
            Next

            Select Case KindField
                Case 0
                    aa = "  電束密度境界"
                Case 1
                    aa = "  磁束密度境界"
                Case Else
                    aa = "  流束ｑ固定境界"
            End Select
            ' Each flux side needs three defined, distinct nodes.
            For i = 1 To Nflux
                For k = 1 To 3
                    np = Kpflux(i, k)
                    If np < 1 Or np > Npoint Then
                        num = num + 1
                        kl = "Error" + LTrim(Str(num))
                        kl = kl + aa + "の番号" + Str(i) + "の"
                        abuf(num) = kl + " 節点番号" + Str(np) + "は定義されていません！"
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                    If k < 3 Then
                        '重複チェック
                        For ls = k + 1 To 3
                            lk = Kpflux(i, ls)
                            If np = lk Then
                                num = num + 1
                                kl = "Error" + LTrim(Str(num))
                                kl = kl + aa + "の番号" + Str(i) + "で"
                                abuf(num) = kl + " 節点番号" + Str(np) + "が重複しています！"
                                If num = 10 Then
                                    ErrorDisp(1, num, abuf)
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
                Next
                '流束ｑの確認指定が内部辺になっていないかのチェック
                jpnt1 = Kpflux(i, 1)
                jpnt2 = Kpflux(i, 2)
                jpnt3 = Kpflux(i, 3)
                ' SideSearch looks for an element whose corner, midside and next corner equal the
                ' three nodes in that order, and returns the midside position js. No such element
                ' means a bad side. A marked KsidePoint(Ke, js), the segment ending at that
                ' midside node, means the side is shared with another element.
                SideSearch(Ke, js, jpnt1, jpnt2, jpnt3)
                If Ke = 0 Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + aa + "の番号" + Str(i) + "で"
                    abuf(num) = kl + " 辺の指定が間違っています！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                Else
                    ic = KsidePoint(Ke, js)
                    If ic = 1 Then
                        num = num + 1
                        kl = "Error" + LTrim(Str(num))
                        kl = kl + aa + "の番号" + Str(i) + "で"
                        abuf(num) = kl + " 内部辺が指定されています！"
                        If num = 10 Then
                            ErrorDisp(1, num, abuf)
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If

        '点荷重・流源指定データのチェック
        If NelecP > 0 Then
            ' Point sources are labelled as charges for KindField 0 and as currents otherwise;
            ' each must name a defined node.
            If KindField = 0 Then
                aa = "  節点電荷"
            Else
                aa = "  節点電流"
            End If
            For i = 1 To NelecP
                nc = KelecP(i)
                If nc < 1 Or nc > Npoint Then
                    num = num + 1
                    kl = "Error" + LTrim(Str(num))
                    kl = kl + aa + "の番号" + Str(i) + "の"
                    abuf(num) = kl + " 節点番号" + Str(nc) + "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, abuf)
                        Exit Sub
                    End If
                End If
            Next
        End If

        ' With no errors, the OK box appears only when kdisp is 1, so the check can run silently;
        ' otherwise all messages are shown without the stopped notice.
        If num = 0 Then
            If kdisp = 1 Then
                kl = "データのエラーチェックが終了しました！"
                MsgBox(kl, 0, "データＯＫ")
            End If
        Else
            ErrorDisp(0, num, abuf)
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub DataStoreCheck(ByRef ix As Integer)

        Dim kl As String

        ' ix stays 0 when nothing changed. Otherwise a Yes/No box asks whether to continue without
        ' saving, and ix receives its result, 6 for Yes and 7 for No. Yes also clears KdataChange,
        ' so the warning is not repeated.
        ix = 0
        If KdataChange > 0 Then
            kl = Fm + "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(kl, 4, "データ変更の警告")
            If ix = 6 Then KdataChange = 0
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub DfileInputU(ByVal fxx As String)

        ' UTF-8データのEleMag2D入力ファイル読み込み

        Dim i As Integer, j As Integer
        Dim kline() As String
        Dim kread As IO.StreamReader

        ' Each line is comma separated, with a label in field 0 and the value in field 1. Values
        ' are assigned straight from the text by implicit conversion, so a non-numeric field
        ' raises a conversion error.
        kread = New IO.StreamReader(fxx)

        ' The first line must hold the program-name label followed by EleMag2D. On a mismatch a
        ' message is shown, the reader is closed and an InvalidDataException carrying the file
        ' name is thrown.
        kline = kread.ReadLine.Split(",")
        If kline(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", 0, "データエラー")
            kread.Close()
            Throw New IO.InvalidDataException(fxx)

        ElseIf kline(1) <> "EleMag2D" Then
            MsgBox("データファイルが違います！", 0, "データエラー")
            kread.Close()
            Throw New IO.InvalidDataException(fxx)
        End If

        Title = kread.ReadLine
        kline = kread.ReadLine.Split(",")
        Ntype = kline(1)
        kline = kread.ReadLine.Split(",")
        KindField = kline(1)
        kline = kread.ReadLine.Split(",")
        KindBound = kline(1)

        kline = kread.ReadLine.Split(",")
        Npoint = kline(1)
        kline = kread.ReadLine.Split(",")
        Nelem = kline(1)
        kline = kread.ReadLine.Split(",")
        Nmat = kline(1)
        kline = kread.ReadLine.Split(",")
        Nbound = kline(1)
        ' Which count lines exist depends on KindField, as in DfileOutU: no flux-side line for 3,
        ' no point-source line for 1 or 3, and a frequency line only for 3.
        If KindField = 3 Then
            Nflux = 0
        Else
            kline = kread.ReadLine.Split(",")
            Nflux = kline(1)
        End If
        If KindField = 1 Or KindField = 3 Then
            NelecP = 0
        Else
            kline = kread.ReadLine.Split(",")
            NelecP = kline(1)
        End If
        If KindField > 2 Then
            kline = kread.ReadLine.Split(",")
            Cycle = kline(1)
        End If
        kline = kread.ReadLine.Split(",")
        Ngaus = kline(1)
        kline = kread.ReadLine.Split(",")
        Ndim = kline(1)
        kline = kread.ReadLine.Split(",")
        Mprop = kline(1)

        ' Arrays are sized from the counts just read and indexed from 1. NoRest is sized from
        ' NoBound, which this routine does not read.
        ReDim NNelem(Nelem, 8), NumMat(Nelem)
        ReDim X(Npoint), Y(Npoint)
        ReDim NMdiv(Nmat), DataMat(Nmat, Mprop)
        ReDim Nrest(Nbound), Jrest(Nbound), Vrest(Nbound), NoRest(NoBound)
        ReDim Kpflux(Nflux, 3), Pnorm(Nflux)
        ReDim KelecP(NelecP), QelecP(NelecP)

        ' Each section begins with a header line, which is skipped. Element lines hold the element
        ' number, the material number, then eight nodes.
        kread.ReadLine() '（要素データ (要素番号、材料番号、8節点番号)）
        For i = 1 To Nelem
            kline = kread.ReadLine.Split(",")
            NumMat(i) = kline(1)
            For j = 1 To 8
                NNelem(i, j) = kline(j + 1)
            Next
        Next

        kread.ReadLine() '（節点データ（節点番号、Ｘ座標、Ｙ座標）)
        For i = 1 To Npoint
            kline = kread.ReadLine.Split(",")
            X(i) = kline(1)
            Y(i) = kline(2)
        Next

        kread.ReadLine() '各材料の〜）
        ' KindField 1 and 2 store tables of flux density and permeability. First comes one
        ' division-count line per material, and the largest count sets the second dimension of
        ' BMat and Rmyu.
        If KindField = 1 Or KindField = 2 Then

            NMdivMax = 0
            For i = 1 To Nmat
                kline = kread.ReadLine.Split(",")
                NMdiv(i) = kline(1)
                If NMdiv(i) > NMdivMax Then
                    NMdivMax = NMdiv(i)
                End If
            Next
            ReDim BMat(Nmat, NMdivMax), Rmyu(Nmat, NMdivMax)

            kread.ReadLine() '（各材料の物性データ）
            ' For each material, a material-number line is skipped. For KindField 2 a header is
            ' also skipped, and a line of Mprop values with no leading number fills DataMat from
            ' field 0. Then a header and NMdiv+1 rows of index, B and permeability follow.
            For i = 1 To Nmat
                kread.ReadLine()
                If KindField = 2 Then
                    kread.ReadLine() '（物性データ（材料番号、Ｊ０、Ｍx、Ｍy）
                    kline = kread.ReadLine.Split(",")
                    For j = 1 To Mprop
                        DataMat(i, j) = kline(j - 1)
                    Next
                End If
                kread.ReadLine()
                For j = 0 To NMdiv(i)
                    kline = kread.ReadLine.Split(",")
                    BMat(i, j) = kline(1)
                    Rmyu(i, j) = kline(2)
                Next
            Next

        Else

            ' KindField 0 and 3 read one row per material, with the material number in field 0 and
            ' Mprop values after it.
            For i = 1 To Nmat
                kline = kread.ReadLine.Split(",")
                For j = 1 To Mprop
                    DataMat(i, j) = kline(j)
                Next
            Next

        End If

        ' Boundary rows hold the entry number, node, constraint and value. This section and the
        ' two below are present only when their counts are positive.
        If Nbound > 0 Then
            kread.ReadLine() '（  境界〜条件）
            kread.ReadLine() '（  境界番号、境界節点番号、〜）
            For i = 1 To Nbound
                kline = kread.ReadLine.Split(",")
                Nrest(i) = kline(1)
                Jrest(i) = kline(2)
                Vrest(i) = kline(3)
            Next
        End If

        If Nflux > 0 Then
            kread.ReadLine() '（  ディリクレ境界〜流束）
            For i = 1 To Nflux
                kline = kread.ReadLine.Split(",")
                Kpflux(i, 1) = kline(1)
                Kpflux(i, 2) = kline(2)
                Kpflux(i, 3) = kline(3)
                Pnorm(i) = kline(4)
            Next
        End If

        If NelecP > 0 Then
            kread.ReadLine() '（  節点〜数）
            For i = 1 To NelecP
                kline = kread.ReadLine.Split(",")
                KelecP(i) = kline(1)
                QelecP(i) = kline(2)
            Next
        End If

        ' A file shorter than its counts promise makes ReadLine return Nothing, and the following
        ' Split then raises an exception.
        kread.Close()

    End Sub
    '----------------------------------------------------------------
    Public Sub DfileOutU(ByVal fxx As String)

        ' UTF-8データ形式の EleMag2D 入力ファイルを書き出す。（前処理用）

        Dim i As Integer, j As Integer
        Dim kline, aa As String, bb As String
        Dim kwrite As IO.StreamWriter

        bb = ""
        ' Writes the layout DfileInputU reads, so both must change together. Str formats the
        ' numbers and puts a space in front of any value that is not negative.
        kwrite = New IO.StreamWriter(fxx)
        kline = "プログラム名,EleMag2D"
        kwrite.WriteLine(kline)
        kwrite.WriteLine(Title)
        kline = "問題のタイプ(2:２次元、4:軸対称体)," + Str(Ntype)
        kwrite.WriteLine(kline)
        Select Case KindField
            Case 0
                kline = "解析種類(0:静電界)"
            Case 1
                kline = "解析種類(1:静磁界(電流なし))"
            Case 2
                kline = "解析種類(2:静磁界(電流有り))"
            Case 3
                kline = "解析種類(3:準定常電磁界)"
        End Select
        kline = kline + "," + Str(KindField)
        kwrite.WriteLine(kline)

        kline = "境界の設定区分（0:自動、1:非自動）," + Str(KindBound)
        kwrite.WriteLine(kline)
        kline = "節点数," + Str(Npoint)
        kwrite.WriteLine(kline)
        kline = "要素数," + Str(Nelem)
        kwrite.WriteLine(kline)
        kline = "材料データ数," + Str(Nmat)
        kwrite.WriteLine(kline)

        ' The labels for the boundary, flux and point-source count lines depend on KindField; bb
        ' stays empty for KindField 1, whose point-source line is not written.
        Select Case KindField
            Case 0
                kline = "電位固定･非固定の節点数"
                aa = "電束固定境界の辺の数"
                bb = "電荷の節点数"
            Case 1
                kline = "磁位固定･非固定の節点数"
                aa = "磁束固定境界の辺の数"
            Case Else
                aa = "流束ｑ固定境界の辺の数"
                If Ntype = 2 Then
                    kline = "Ａz固定･非固定の節点数"
                Else
                    kline = "Ａp固定･非固定の節点数"
                End If
                bb = "電流の節点数"
        End Select
        ' Ndim and Mprop are fixed from KindField here, and unused counts are set to zero. This
        ' changes module state before writing, so the counts match the lines the reader skips.
        ' KindField 3 gets two unknowns per node and the others one.
        Select Case KindField
            Case 0  '静電界
                Ndim = 1
                Mprop = 2
            Case 1  '静磁界(電流無)
                Ndim = 1
                Mprop = 1
                NelecP = 0
            Case 2  '静磁界(電流有)
                Ndim = 1
                Mprop = 3
            Case 3  '準定常電磁界
                Nflux = 0
                NelecP = 0
                Ndim = 2
                Mprop = 3
        End Select
        kline = kline + "," + Str(Nbound)
        kwrite.WriteLine(kline)
        ' The optional lines follow the reader's conditions: the flux line for KindField below 3,
        ' the point-source line for 0 and 2, and the frequency line for 3.
        If KindField < 3 Then
            kline = aa + "," + Str(Nflux)
            kwrite.WriteLine(kline)
        End If
        If KindField = 0 Or KindField = 2 Then
            kline = bb + "," + Str(NelecP)
            kwrite.WriteLine(kline)
        End If
        If KindField > 2 Then
            kline = "正弦波周波数(Hz)," + Str(Cycle)
            kwrite.WriteLine(kline)
        End If

        kline = "ガウス積分点数," + Str(Ngaus)
        kwrite.WriteLine(kline)
        kline = "１節点当り変数の数," + Str(Ndim)
        kwrite.WriteLine(kline)
        kline = "材料データの成分数," + Str(Mprop)
        kwrite.WriteLine(kline)

        kwrite.WriteLine("要素データ (要素番号、材料番号、8節点番号)")
        For i = 1 To Nelem
            kline = Str(i) + ",   " + Str(NumMat(i))
            For j = 1 To 8
                kline = kline + ",   " + Str(NNelem(i, j))
            Next
            kwrite.WriteLine(kline)
        Next

        ' For Ntype other than 2, the coordinate header names the two columns R and Z.
        If Ntype = 2 Then
            kline = "節点データ（節点番号、Ｘ座標、Ｙ座標）"
        Else
            kline = "節点データ（節点番号、Ｒ座標、Ｚ座標）"
        End If
        kwrite.WriteLine(kline)

        For i = 1 To Npoint
            kline = Str(i) + ",   " + Str(X(i)) + ",   " + Str(Y(i))
            kwrite.WriteLine(kline)
        Next

        If KindField = 1 Or KindField = 2 Then

            kwrite.WriteLine("各材料の透磁率区分数（材料番号、区分数)")
            For i = 1 To Nmat
                kline = "  " + Str(i) + ",  " + Str(NMdiv(i))
                kwrite.WriteLine(kline)
            Next

            kwrite.WriteLine("各材料の物性データ")
            For i = 1 To Nmat
                kline = "材料番号," + Str(i)
                kwrite.WriteLine(kline)
                'Ｊ0と磁化はKindField=2のとき
                If KindField = 2 Then
                    kline = "  垂直電流密度"
                    If Ntype = 2 Then
                        kline += "、磁化Ｍx、磁化Ｍy"
                    Else
                        kline += "、磁化Ｍr、磁化Ｍz"
                    End If
                    kwrite.WriteLine(kline)
                    ' The KindField 2 data line has no material number in front, which matches the
                    ' reader's use of field j-1.
                    kline = "  " + Str(DataMat(i, 1))
                    For j = 2 To 3
                        kline = kline + ",  " + Str(DataMat(i, j))
                    Next
                    kwrite.WriteLine(kline)
                End If
                kwrite.WriteLine("  区分番号、磁束密度、透磁率")
                For j = 0 To NMdiv(i)
                    kline = "    " + Str(j) + ",  " + Str(BMat(i, j))
                    kline = kline + ",  " + Str(Rmyu(i, j))
                    kwrite.WriteLine(kline)
                Next
            Next
        Else
            '静電界と準定常電磁界KindField=0,3の材料成分
            Select Case KindField
                Case 0
                    kwrite.WriteLine("材料データ（材料番号、誘電率、電荷密度）")
                Case 3
                    kline = "材料データ（材料番号、透磁率、導電率、垂直電流密度）"
                    kwrite.WriteLine(kline)
            End Select
            For i = 1 To Nmat
                kline = Str(i)
                For j = 1 To Mprop
                    kline = kline + ",   " + Str(DataMat(i, j))
                Next
                kwrite.WriteLine(kline)
            Next
        End If

        If Nbound > 0 Then
            Select Case KindField
                Case 0
                    kline = "＜電位固定･非固定の境界＞"
                    aa = "固定番号､節点番号､電位拘束､電位値"
                Case 1
                    kline = "＜磁位固定･非固定の境界＞"
                    aa = "固定番号､節点番号､磁位拘束､拘束値"
                Case Else
                    If Ntype = 2 Then
                        kline = "＜Ａz固定･非固定の境界＞"
                        aa = "固定番号､節点番号､Ａz拘束､Ａz値"
                    Else
                        kline = "＜Ａp固定･非固定の境界＞"
                        aa = "固定番号､節点番号､Ａp拘束､Ａp値"
                    End If
            End Select
            kwrite.WriteLine(kline)
            kwrite.WriteLine(aa)
            For i = 1 To Nbound
                kline = Str(i) + ",   " + Str(Nrest(i))
                kline = kline + ",   " + Str(Jrest(i))
                kline = kline + ",   " + Str(Vrest(i))
                kwrite.WriteLine(kline)
            Next
        End If

        If Nflux > 0 Then
            Select Case KindField
                Case 0
                    kline = "電束密度境界（境界番号、辺の３節点番号、"
                    kline = kline + "電束密度ｑ（単位面積当り））"
                Case 1
                    kline = "磁束密度境界（境界番号、辺の３節点番号、"
                    kline = kline + "磁束密度ｑ（単位面積当り））"
                Case Else
                    kline = "流束ｑ固定境界（境界番号、辺の３節点番号、"
                    kline = kline + "流束ｑ（単位面積当り））"
            End Select
            kwrite.WriteLine(kline)
            For i = 1 To Nflux
                kline = Str(i)
                For j = 1 To 3
                    kline = kline + ",   " + Str(Kpflux(i, j))
                Next
                kline = kline + ",   " + Str(Pnorm(i))
                kwrite.WriteLine(kline)
            Next
        End If

        If NelecP > 0 Then
            If KindField = 0 Then
                kline = "節点電荷データ（電荷番号、節点番号、"
                kline = kline + "電荷量（単位厚さ当り））"
            ElseIf Ntype = 2 Then
                kline = "節点電流データ（電流番号、節点番号、"
                kline = kline + "電流値（Ｚ軸方向））"
            Else
                kline = "節点電流データ（電流番号、節点番号、"
                kline = kline + "電流値（Ｚ軸左回り円周方向））"
            End If
            kwrite.WriteLine(kline)
            For i = 1 To NelecP
                kline = Str(i)
                kline = kline + ",   " + Str(KelecP(i))
                kline = kline + ",   " + Str(QelecP(i))
                kwrite.WriteLine(kline)
            Next
        End If

        ' The confirmation box is shown only after the writer has been closed.
        kwrite.Close()
        kline = "データをファイルへ保存しました。"
        MsgBox(kline, 0, "ファイル保存完了")

    End Sub
    '----------------------------------------------------------------
    Public Sub DrawFocusRect(ByRef gr As Graphics)

        Dim rect As Rectangle
        Dim pa, pb As Point

        ' Orders each pair of corner coordinates, so the rectangle has non-negative width and
        ' height whichever way the drag went; the Single pixel values become integer Point fields.
        If Xmouse(1) <= Xmouse(2) Then
            pa.X = Xmouse(1)
            pb.X = Xmouse(2)
        Else
            pa.X = Xmouse(2)
            pb.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            pa.Y = Ymouse(1)
            pb.Y = Ymouse(2)
        Else
            pa.Y = Ymouse(2)
            pb.Y = Ymouse(1)
        End If

        rect.X = pa.X
        rect.Y = pa.Y
        rect.Width = pb.X - pa.X
        rect.Height = pb.Y - pa.Y
        gr.DrawRectangle(System.Drawing.Pens.DarkGray, rect)

    End Sub
    '----------------------------------------------------------------
    Public Sub DrawNodeVar(ByRef gr As Graphics, ByVal aa As String, ByVal xb As Single, ByVal yb As Single)

        '文字列を白で縁取りして描画

        Dim font As System.Drawing.Font
        Dim xa, ya As Single

        font = New System.Drawing.Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        ' Draws the string four times in white, shifted one pixel left, right, up and down, then
        ' once in purple at the true spot. This gives a white outline around the purple text.
        xa = xb - 1
        ya = yb

        gr.DrawString(aa, font, Brushes.White, xa, ya)
        xa = xb + 1
        gr.DrawString(aa, font, Brushes.White, xa, ya)
        xa = xb
        ya = yb - 1
        gr.DrawString(aa, font, Brushes.White, xa, ya)
        ya = yb + 1
        gr.DrawString(aa, font, Brushes.White, xa, ya)
        '本体部分
        gr.DrawString(aa, font, Brushes.Purple, xb, yb)
        ' A new font is created on each call and disposed here.
        font.Dispose()

    End Sub
    '----------------------------------------------------------------
    Public Sub DrawScale(ByRef icheck As Integer, ByVal dpixb As Single, ByVal dpiyb As Single, _
                         ByVal xlen As Single, ByVal ylen As Single, _
                         ByVal xmin As Single, ByVal xmax As Single, _
                         ByVal ymin As Single, ByVal ymax As Single)

        Dim xdif, ydif, xscale, yscale As Single

        ' Cfix is the ratio of vertical to horizontal resolution. Each axis gets the scale that
        ' fits its model range into its pixel length, with Cfix applied on one side, and XYscale
        ' takes the smaller so both ranges fit. Example with Cfix 1: 600 by 400 pixels and a range
        ' of 10 by 5 give 60 and 80, so XYscale = 60.
        Cfix = dpiyb / dpixb
        xdif = xmax - xmin
        ydif = ymax - ymin
        Select Case icheck
            Case 0
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                '渦特性軸がX軸と平行である時
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                If Cfix < 1 Then
                    If xdif <> 0 Then
                        xscale = xlen / xdif
                    End If
                    If ydif <> 0 Then
                        yscale = ylen / ydif / Cfix
                    End If
                Else
                    If xdif <> 0 Then
                        xscale = Cfix * xlen / xdif
                    End If
                    If ydif <> 0 Then
                        yscale = ylen / ydif
                    End If
                End If
                ' A zero range on one axis leaves that scale unused, and the other one is taken;
                ' when both ranges are zero, XYscale becomes 0.
                If xdif = 0 Then
                    XYscale = yscale
                ElseIf ydif = 0 Then
                    XYscale = xscale
                Else
                    If yscale < xscale Then
                        XYscale = yscale
                    Else
                        XYscale = xscale
                    End If
                End If
            ' icheck 1 swaps the roles, fitting the model Y range across the horizontal length and
            ' the model X range down the vertical.
            Case 1
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                '渦特性軸がY軸と平行である時
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                If Cfix < 1 Then
                    If ydif <> 0 Then
                        xscale = xlen / ydif
                    End If
                    If xdif <> 0 Then
                        yscale = ylen / xdif / Cfix
                    End If
                Else
                    If ydif <> 0 Then
                        xscale = Cfix * xlen / ydif
                    End If
                    If xdif <> 0 Then
                        yscale = ylen / xdif
                    End If
                End If
                If ydif = 0 Then
                    XYscale = yscale
                ElseIf xdif = 0 Then
                    XYscale = xscale
                Else
                    If yscale < xscale Then
                        XYscale = yscale
                    Else
                        XYscale = xscale
                    End If
                End If
        End Select

    End Sub
    '----------------------------------------------------------------
    Public Sub Elem2DPrep()

        '表示領域に対するメッシュライン制限
        ReDim KdrawElem(Nelem)

        '要素表示領域の設定
        KE1 = 1
        ' Resets the view to the whole mesh: every element shown, node values hidden, and size 8.
        KE2 = Nelem
        'データ表示パラメタ
        '節点変数表示・非表示
        KnumDisp = 0
        KnumSize = 8
        Dim i, k, k1, k2 As Integer
        Dim xlen, ylen, zlen As Single
        For k = KE1 To KE2
            KdrawElem(k) = 1
        Next
        zlen = 1.2
        Kaxis = 0
        ' AxisCheck sets Kaxis, XaxisMin and YaxisMin, which XYCalc2 needs; the maxima land in
        ' xlen and ylen and are not used here. OutSideCheck then rebuilds KEInside for the fully
        ' shown mesh.
        AxisCheck(Kaxis, 1, Nelem, zlen, XaxisMin, xlen, YaxisMin, ylen)
        OutSideCheck()

    End Sub
    '----------------------------------------------------------------
    Public Sub ElemSearch2(ByRef k1 As Integer, ByRef k2 As Integer)

        'マウス指定range内部にある要素番号の調査、
        'その結果k1とk2に開始と終了の要素番号が戻される。
        Dim k, jr, nc, ns, kmin, kmax As Integer
        Dim epx, epy As Single
        Dim Kecntl() As Integer

        ' Kecntl saves the current visibility, so it can be restored if the box holds no element.
        ReDim Kecntl(Nelem)
        jr = 0
        For k = 1 To Nelem
            Kecntl(k) = KdrawElem(k)
            If KdrawElem(k) > 0 Then
                For nc = 1 To 8
                    ns = NNelem(k, nc)
                    ' A node is inside when X lies between the two Xmouse values and Y between the
                    ' two Ymouse values, in model coordinates from MouseCalc2. The Y order depends
                    ' on Kaxis because the screen flips the model direction. The tests only
                    ' succeed when corner 1 was above and left of corner 2 on screen.
                    epx = X(ns) - Xmouse(1)
                    epy = X(ns) - Xmouse(2)
                    If (epx >= 0 And epy <= 0) Then
                        If Kaxis = 0 Then
                            epx = Y(ns) - Ymouse(2)
                            epy = Y(ns) - Ymouse(1)
                        Else
                            epx = Y(ns) - Ymouse(1)
                            epy = Y(ns) - Ymouse(2)
                        End If
                        If (epx >= 0 And epy <= 0) Then
                            ' An element stays shown only when all eight nodes pass; the first
                            ' failing node hides it and leaves the loop. Example: only elements 4
                            ' to 7 fully inside give k1 = 4 and k2 = 7.
                            If nc = 8 Then
                                KdrawElem(k) = 1
                                If jr = 0 Then
                                    jr = 1
                                    kmax = k
                                    kmin = k
                                Else
                                    If k < kmin Then
                                        kmin = k
                                    ElseIf k > kmax Then
                                        kmax = k
                                    End If
                                End If
                            End If
                        Else
                            KdrawElem(k) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(k) = 0
                        Exit For
                    End If
                Next
            End If
        Next
        ' kmin and kmax start at 0, so k1 = 0 means no element was inside, and the old visibility
        ' is put back.
        k1 = kmin
        k2 = kmax
        '要素がない時
        If k1 = 0 Then
            For k = 1 To Nelem
                KdrawElem(k) = Kecntl(k)
            Next
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub ElemSearch3(ByVal k1 As Integer, ByVal k2 As Integer, ByRef nb As Integer)

        Dim ks, k, litt, nc, n1, n2 As Integer
        Dim epx, epy As Single
        Dim nsxy(3) As Integer

        ' Clears KAppSide for every element first, so it must already be sized to at least Nelem
        ' by 4.
        nb = 0
        For k = 1 To Nelem
            For nc = 1 To 4
                KAppSide(k, nc) = 0
            Next
        Next
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For litt = 1 To 4
                    ' Only outer sides, with KEInside 0, are candidates. Side litt uses positions
                    ' 2*litt-1, 2*litt and the next corner, wrapping 9 to 1. A side is marked only
                    ' when all three nodes pass the same box test as ElemSearch2, and nb counts
                    ' the marked sides.
                    If KEInside(k, litt) = 0 Then
                        nc = 2 * litt - 1
                        nsxy(1) = NNelem(k, nc)
                        nsxy(2) = NNelem(k, nc + 1)
                        nc = nc + 2
                        If nc > 8 Then
                            nc = 1
                        End If
                        nsxy(3) = NNelem(k, nc)
                        For ks = 1 To 3
                            n1 = nsxy(ks)
                            epx = X(n1) - Xmouse(1)
                            epy = X(n1) - Xmouse(2)
                            If (epx >= 0 And epy <= 0) Then
                                If Kaxis = 0 Then
                                    epx = Y(n1) - Ymouse(2)
                                    epy = Y(n1) - Ymouse(1)
                                Else
                                    epx = Y(n1) - Ymouse(1)
                                    epy = Y(n1) - Ymouse(2)
                                End If
                                If (epx >= 0 And epy <= 0) Then
                                    If ks = 3 Then
                                        KAppSide(k, litt) = 1
                                        nb = nb + 1
                                    End If
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)

        Dim l As Integer
        Dim kl As String, msgstr As String
        kl = vbCrLf

        ' Joins the first num messages with line breaks; kind above 0 appends the notice that
        ' checking stopped early.
        msgstr = ""
        For l = 1 To num
            msgstr = msgstr + abuf(l) & kl
        Next
        If kind > 0 Then
            msgstr = msgstr + "データチェックを打切りました！！"
        End If
        MsgBox(msgstr, 0, "データエラー")

    End Sub
    '----------------------------------------------------------------
    Public Sub FDatDupCheck(ByRef nd As Integer)

        Dim i, k, ll, nsum As Integer
        Dim Kdup() As Integer, kbufI() As Integer
        Dim qbuf() As Single

        ' Compacts the point sources the same way BoundDupCheck compacts boundary entries, keyed
        ' on KelecP, but every later repeat overwrites the kept amount, so the last value for a
        ' node wins. Example: nodes 3, 8, 3 with amounts 1, 2, 5 leave node 3 with 5 and node 8
        ' with 2.
        ReDim Kdup(NelecP)
        nd = 0
        For i = 1 To NelecP - 1
            If Kdup(i) = 0 Then
                For k = i + 1 To NelecP
                    If KelecP(i) = KelecP(k) Then
                        nd = nd + 1
                        Kdup(k) = -1
                        QelecP(i) = QelecP(k)
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            ReDim kbufI(NelecP), qbuf(NelecP)
            For i = 1 To NelecP
                kbufI(i) = KelecP(i)
                qbuf(i) = QelecP(i)
            Next
            nsum = NelecP - nd
            ReDim KelecP(nsum), QelecP(nsum)
            nsum = 0
            For i = 1 To NelecP
                If Kdup(i) = 0 Then
                    nsum = nsum + 1
                    KelecP(nsum) = kbufI(i)
                    QelecP(nsum) = qbuf(i)
                End If
            Next
            NelecP = nsum
            NelecPb = nsum
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)

        Dim nametop As Integer

        '最後の"."より前の部分を取り出す
        nametop = InStrRev(fxx, ".")
        ' Drops everything from the last dot on, so "model.dat" gives "model"; a name without a
        ' dot is returned whole.
        If nametop > 0 Then
            fxb = Left(fxx, nametop - 1)
        Else
            fxb = fxx
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub FluxDupCheck(ByRef nd As Integer)

        Dim i, k, ll, nsum, j As Integer
        Dim Kdup() As Integer, kbufI(,) As Integer
        Dim qbuf() As Single

        ' Two sides count as repeats when their first node matches, whatever the other two nodes
        ' are. The later side's flux overwrites the kept side's value, while the kept side keeps
        ' its own three nodes.
        ReDim Kdup(Nflux)
        nd = 0
        For i = 1 To Nflux - 1
            If Kdup(i) = 0 Then
                For k = i + 1 To Nflux
                    If Kpflux(i, 1) = Kpflux(k, 1) Then
                        nd = nd + 1
                        Kdup(k) = -1
                        Pnorm(i) = Pnorm(k)
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            ReDim kbufI(Nflux, 3), qbuf(Nflux)
            For i = 1 To Nflux
                For j = 1 To 3
                    kbufI(i, j) = Kpflux(i, j)
                Next
                qbuf(i) = Pnorm(i)
            Next
            nsum = Nflux - nd
            ReDim Kpflux(nsum, 3), Pnorm(nsum)
            nsum = 0
            For i = 1 To Nflux
                If Kdup(i) = 0 Then
                    nsum = nsum + 1
                    For j = 1 To 3
                        Kpflux(nsum, j) = kbufI(i, j)
                    Next
                    Pnorm(nsum) = qbuf(i)
                End If
            Next
            ' Both counts are updated to match the resized arrays.
            Nfluxb = nsum
            Nflux = nsum
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub GausSet()

        ' The values form the three-point Gauss-Legendre rule on -1 to 1, symmetric about 0, with
        ' weights summing to 2.
        PosGaus(3) = 0.7745967
        PosGaus(1) = -PosGaus(3)
        PosGaus(2) = 0
        WeightG(1) = 0.5555556
        WeightG(3) = WeightG(1)
        WeightG(2) = 0.8888889

    End Sub
    '----------------------------------------------------------------
    Public Sub InnerCheck(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim k, Ke, litt, ls, ic, js, ls1, ls2, jpnt1, jpnt2 As Integer
        Dim kbufJ(3) As Integer
        Dim kchk(,) As Integer

        ' kchk marks sides already paired, so each side is matched at most once. For each shown
        ' element from k1 to k2 - 1 and each unpaired side, the corner nodes at the side's ends
        ' are compared through NumCheck, in either direction, with those of every later shown
        ' element; midside nodes are not compared.
        ReDim kchk(Nelem, 4)
        For ls = k1 To k2 - 1
            If KdrawElem(ls) > 0 Then
                For litt = 1 To 4
                    If kchk(ls, litt) = 0 Then
                        ' Uses the module-level KsidePoint as its three-node buffer and overwrites
                        ' it.
                        SideSet(ls, litt, KsidePoint)
                        js = 0
                        ls1 = KsidePoint(1)
                        ls2 = KsidePoint(3)
                        For k = ls + 1 To k2
                            If KdrawElem(k) > 0 Then
                                For Ke = 1 To 4
                                    If kchk(k, Ke) = 0 Then
                                        SideSet(k, Ke, kbufJ)
                                        jpnt1 = kbufJ(1)
                                        jpnt2 = kbufJ(3)
                                        NumCheck(ic, ls1, ls2, jpnt1, jpnt2)
                                        ' A match sets KSelem to 1 for both sides; entries are
                                        ' only ever set here, never reset.
                                        If ic = 1 Then
                                            js = 1
                                            KSelem(ls, litt) = 1
                                            KSelem(k, Ke) = 1
                                            kchk(ls, litt) = 1
                                            kchk(k, Ke) = 1
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' js ends the search over later elements once this side is paired.
                                If js = 1 Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)

        'マウス点をMouseCalcでＸＯＮ座標に変換
        If Cfix < 1 Then
            ' Inverse of XYCalc2 for one point, using the same Cfix, XYscale, bounds and Kaxis;
            ' with Kaxis 1, screen y gives model X and screen x gives model Y. Example with Cfix
            ' 1, Kaxis 0, XYscale 60 and Xlower 20: screen x 140 gives XaxisMin + (140-20)/60 =
            ' XaxisMin + 2.
            If Kaxis = 0 Then
                xb = (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
                yb = (xa - Xlower) / XYscale + YaxisMin
            End If
        Else
            If Kaxis = 0 Then
                xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale + XaxisMin
                yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
            End If
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub MouseCalc2()

        'マウス点をＸＯＮ座標に変換
        Dim i As Integer
        Dim xm, xa As Single, ym, ya As Single
        ' Applies MouseCalc's conversion to both drag corners and overwrites Xmouse and Ymouse. It
        ' must run once per drag, before PointSearch, ElemSearch2 or ElemSearch3; a second call
        ' would convert model values again.
        For i = 1 To 2
            xm = Xmouse(i)
            ym = Ymouse(i)
            If Cfix < 1 Then
                If Kaxis = 0 Then
                    xa = (xm - Xlower) / XYscale + XaxisMin
                    ya = (Yupper - ym) / XYscale / Cfix + YaxisMin
                Else
                    xa = (ym - Ylower) / XYscale / Cfix + XaxisMin
                    ya = (xm - Xlower) / XYscale + YaxisMin
                End If
            Else
                If Kaxis = 0 Then
                    xa = Cfix * (xm - Xlower) / XYscale + XaxisMin
                    ya = (Yupper - ym) / XYscale + YaxisMin
                Else
                    xa = (ym - Ylower) / XYscale + XaxisMin
                    ya = Cfix * (xm - Xlower) / XYscale + YaxisMin
                End If
            End If
            Xmouse(i) = xa
            Ymouse(i) = ya
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, _
                                ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single)

        Dim Ke, i, np, nb As Integer
        Dim xd, yd, l, lmin As Single
        Dim kbuf() As Integer

        ' kbuf makes a node shared by several elements count once. Squared distance to (xb, yb) is
        ' enough to rank nodes, and kp = 0 forces the first candidate to be taken. If no element
        ' from k1 to k2 is shown, kp stays 0.
        ReDim kbuf(Npoint)
        kp = 0
        For Ke = k1 To k2
            If KdrawElem(Ke) > 0 Then
                For i = 1 To 8
                    np = NNelem(Ke, i)
                    If kbuf(np) = 0 Then
                        kbuf(np) = 1
                        xd = X(np) - xb
                        yd = Y(np) - yb
                        l = xd * xd + yd * yd
                        If kp = 0 Or l < lmin Then
                            kp = np
                            lmin = l
                        End If
                    End If
                Next
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub NumCheck(ByRef ic As Integer, ByRef i1 As Integer, ByRef i2 As Integer, _
                        ByRef j1 As Integer, ByRef j2 As Integer)

        'i1-i2とj1-j2が同一線分かどうかの確認
        ic = 0
        ' ic = 1 when the two segments have the same end nodes in either order, so (4, 9) matches
        ' both (4, 9) and (9, 4). The arguments are ByRef but only read.
        If i1 = j1 Then
            If i2 = j2 Then
                ic = 1
            End If
        ElseIf i1 = j2 Then
            If i2 = j1 Then
                ic = 1
            End If
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub OptFileIn()

        Dim fx As String
        Dim kread As IO.StreamReader

        ' Reads the five values in the order OptFileOut writes them. Val turns an unreadable line
        ' into 0, and any exception, such as a missing file, is swallowed and leaves the remaining
        ' values unchanged.
        fx = DirOpen + "\ElMa2DMenu.tmp"
        Try
            Dim i As Integer
            kread = New IO.StreamReader(fx)
            For i = 1 To 3
                Koption(i) = Val(kread.ReadLine())
            Next
            Kscreen = Val(kread.ReadLine())
            KcomSide = Val(kread.ReadLine())
            kread.Close()
        Catch
        End Try

    End Sub
    '----------------------------------------------------------------
    Public Sub OptFileOut()

        Dim fx As String
        Dim kwrite As IO.StreamWriter

        fx = DirOpen + "\ElMa2DMenu.tmp"
        Dim i As Integer
        ' Overwrites the options file on each call; exceptions here reach the caller.
        kwrite = New IO.StreamWriter(fx)
        For i = 1 To 3
            kwrite.WriteLine(Koption(i))
        Next
        kwrite.WriteLine(Kscreen)
        kwrite.WriteLine(KcomSide)
        kwrite.Close()

    End Sub
    '----------------------------------------------------------------
    Public Sub OutlineDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)

        Dim k, Ke, litt, js, ls1, ls2, nc, ic, cc As Integer
        Dim xa, ya, za, xb, yb, zb As Single

        ' KEInside is rebuilt first, so only sides not shared with another shown element are
        ' drawn.
        OutSideCheck()
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For cc = 1 To 4
                    If KEInside(k, cc) = 0 Then
                        '非内部要素の描画
                        For litt = 1 To 2
                            ' Each outer side is drawn as two straight segments, corner to midside
                            ' and midside to the next corner, with position 9 wrapped to 1.
                            ' Example: side 4 draws positions 7 to 8, then 8 to 1.
                            If litt = 1 Then
                                nc = 2 * cc - 1
                                js = nc + 1
                            Else
                                nc = js
                                js = nc + 1
                                If js > 8 Then js = 1
                            End If
                            ic = NNelem(k, nc)
                            xa = X(ic)
                            ya = Y(ic)
                            ' Points go through XYCalc2 with the current Kaxis, so the minima and
                            ' scale must already be set by AxisCheck and DrawScale.
                            XYCalc2(Kaxis, xa, ya)
                            ic = NNelem(k, js)
                            xb = X(ic)
                            yb = Y(ic)
                            XYCalc2(Kaxis, xb, yb)
                            gr.DrawLine(System.Drawing.Pens.Black, xa, ya, xb, yb)
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    '----------------------------------------------------------------
    Public Sub OutSideCheck()

        '辺の内部チェック

        Dim Ke, i, kein, js, litt, isn, ic, js2 As Integer

        ' A side of a shown element is inside when its midside node, at position 2*litt, is also a
        ' midside node of another shown element. Every pair of shown elements is compared, so the
        ' cost grows with the square of Nelem. Example: node 15 at position 4 of element 2 and
        ' position 8 of element 6 sets KEInside(2,2) and KEInside(6,4).
        ReDim KEInside(Nelem, 4)
        For Ke = 1 To Nelem - 1
            If KdrawElem(Ke) > 0 Then
                For litt = 1 To 4
                    isn = NNelem(Ke, 2 * litt)
                    For kein = Ke + 1 To Nelem
                        If KdrawElem(kein) > 0 Then
                            For js = 1 To 4
                                js2 = NNelem(kein, 2 * js)
                                If isn = js2 Then
                                    KEInside(Ke, litt) = 1
                                    KEInside(kein, js) = 1
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub PaintExe(ByRef gr As Graphics, ByVal ncount As Integer, ByVal colorx As System.Drawing.Color, ByVal kind As Integer)

        Dim i As Integer
        Dim pt(ncount - 1) As Point
        Dim brs As SolidBrush

        brs = New SolidBrush(colorx)
        ' Xdraw and Ydraw are read from index 1 into a zero-based Point array, with each Single
        ' becoming an integer coordinate; their size limits ncount to 8.
        For i = 1 To ncount
            pt(i - 1).X = Xdraw(i) + 0.001
            pt(i - 1).Y = Ydraw(i) + 0.001
        Next
        gr.FillPolygon(brs, pt)
        ' kind above 0 adds a black outline over the fill.
        If kind > 0 Then
            gr.DrawPolygon(System.Drawing.Pens.Black, pt)
        End If
        brs.Dispose()

    End Sub
    '----------------------------------------------------------------
    Public Sub PointSearch(ByRef nb As Integer)

        Dim i As Integer
        Dim epx, epy As Single
        Dim nxy(3) As Integer

        nb = 0
        ' Tests every node, shown or not, against the drag box in model coordinates, with the same
        ' Kaxis-dependent Y order as ElemSearch2; KAppPoint must be sized to Npoint and is cleared
        ' node by node.
        For i = 1 To Npoint
            KAppPoint(i) = 0
            epx = X(i) - Xmouse(1)
            epy = X(i) - Xmouse(2)
            If (epx >= 0 And epy <= 0) Then
                If Kaxis = 0 Then
                    epx = Y(i) - Ymouse(2)
                    epy = Y(i) - Ymouse(1)
                Else
                    epx = Y(i) - Ymouse(1)
                    epy = Y(i) - Ymouse(2)
                End If
                If (epx >= 0 And epy <= 0) Then
                    KAppPoint(i) = 1
                    nb = nb + 1
                End If
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)

        'kindはzbのべき乗kの正負（正なら0，負なら1）、
        'nbはkの絶対値、従ってzb=p*(10**k)で１<=p<10

        Dim iz As Single

        ' For zb of 1 or more, kind is 0 and zb is divided by ten until its rounded value is below
        ' 10, counting steps in nb. Otherwise kind is 1 and zb is multiplied by ten until its
        ' rounded value is positive. Example: 250 becomes 25 then 2.5, giving nb 2; 0.00004 needs
        ' five steps to reach 4, giving nb 5. Zero gives kind 1 and nb 0.
        iz = zb
        nb = 0
        If CInt(Int(iz)) > 0 Then
            kind = 0
            Do
                If CInt(iz) < 10 Then Exit Do
                nb = nb + 1
                iz = iz * 0.1
            Loop
        Else
            kind = 1
            Do
                If CInt(iz) > 0 Or iz = 0 Then Exit Do
                nb = nb + 1
                iz = iz * 10
            Loop
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)

        Dim iz As Integer

        '数値処理実行
        If kind = 0 Then
            ' Rounds zb to a multiple of 10^nb for kind 0, or of 10^-nb for kind 1, by scaling,
            ' storing in an Integer and scaling back; the Integer conversion rounds halves to
            ' even. Example: kind 0 with nb 2 turns 1234.5 into 1200, and kind 1 with nb 5 turns
            ' 0.123456 into about 0.12346.
            iz = CSng(zb * (10 ^ (-nb)))
            zb = iz * (10 ^ nb)
        Else
            iz = CSng(zb * (10 ^ nb))
            zb = iz * (10 ^ (-nb))
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub SideSet(ByVal ie As Integer, ByVal k As Integer, ByRef kbuf() As Integer)

        '辺定義 1-2-3,3-4-5,5-6-7,7-8-1
        Dim jpnt(3), i As Integer

        ' Side k takes positions 2k-1, 2k and 2k+1, with the last wrapping from 9 to 1. So kbuf(1)
        ' and kbuf(3) are corners and kbuf(2) is the midside node, and kbuf needs room for index
        ' 3.
        jpnt(1) = 2 * k - 1
        jpnt(2) = jpnt(1) + 1
        jpnt(3) = jpnt(2) + 1
        If jpnt(3) > 8 Then
            jpnt(3) = 1
        End If
        For i = 1 To 3
            kbuf(i) = NNelem(ie, jpnt(i))
        Next

    End Sub
    '----------------------------------------------------------------
    Private Sub SideSearch(ByRef kh As Integer, ByRef js As Integer, _
                           ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)

        Dim ke, k, kk, ls1, ls2 As Integer

        ' Finds the first element with n1 at a corner position, n2 at the next midside position
        ' and n3 at the next corner, wrapping from 7 through 8 to 1. Direction matters: the three
        ' nodes must follow that element's own order. kh returns the element or 0 if none, and js
        ' the midside position.
        kh = 0
        For ke = 1 To Nelem
            For k = 1 To 7 Step 2
                If NNelem(ke, k) = n1 Then
                    ls1 = NNelem(ke, k + 1)
                    If k < 7 Then
                        kk = k + 2
                    Else
                        kk = 1
                    End If
                    ls2 = NNelem(ke, kk)
                    If ls1 = n2 And ls2 = n3 Then
                        kh = ke
                        js = k + 1
                        Exit For
                    End If
                End If
            Next
            If kh > 0 Then
                Exit For
            End If
        Next

    End Sub
    '----------------------------------------------------------------
    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)

        Dim timd As Date
        Dim second, hor As Single
        Dim min As Single, isecPast As Single

        timd = Now

        ' For ktim above 0, reports the time since the stored start as hours, minutes and seconds;
        ' otherwise it only records the current time as the start. Example: 3725 seconds give 1, 2
        ' and 5, each written by Str with a leading space.
        If ktim > 0 Then
            second = DateDiff(DateInterval.Second, Timst, timd)
            hor = Int(second / 3600)
            second = second - hor * 3600
            min = Int(second / 60)
            second = Int(second - min * 60)
            timn = Str(hor) + "h" + Str(min) + "min" + Str(second) + "s"
        Else
            Timst = timd
        End If

    End Sub
    '----------------------------------------------------------------
    Public Sub TmpFileIn()

        Dim fx As String
        Dim kread As IO.StreamReader

        ' Restores Fm and Fy in the order TmpFileOut writes them; a missing or unreadable file is
        ' ignored and leaves both unchanged.
        fx = DirOpen + "\EleMag2D.tmp"
        Try
            kread = New IO.StreamReader(fx)
            Fm = kread.ReadLine()
            Fy = kread.ReadLine()
            kread.Close()
        Catch
        End Try

    End Sub
    '----------------------------------------------------------------
    Public Sub TmpFileOut()

        Dim fx As String
        Dim kwrite As IO.StreamWriter

        fx = DirOpen + "\EleMag2D.tmp"
        ' Writes Fm, then Fy, to the file TmpFileIn reads, replacing its contents.
        kwrite = New IO.StreamWriter(fx)

        kwrite.WriteLine(Fm)
        kwrite.WriteLine(Fy)
        kwrite.Close()

    End Sub
    '----------------------------------------------------------------
    Public Sub TrSet()

        Dim i As Integer, ht, ct, l4, l6, l9 As Single
        ' Fills the fixed table Tr. The loop sets columns 1, 3, 5, 7 and 9 of the odd rows, then
        ' single assignments fill the rest, some replacing loop values, so every entry in rows 1
        ' to 8 and columns 1 to 9 is assigned.
        ht = 1.93694
        ct = -0.4858871
        l4 = 0.02777768
        l6 = -0.5555556
        l9 = 0.3747762
        For i = 1 To 7 Step 2
            Tr(i, 1) = l4
            Tr(i, 3) = l4
            Tr(i, 7) = l4
            Tr(i, 9) = l4
            Tr(i, 5) = l6
        Next
        Tr(1, 1) = ht
        Tr(1, 2) = ct
        Tr(1, 4) = ct
        Tr(1, 6) = l9
        Tr(1, 8) = l9
        Tr(1, 9) = -0.2147176
        Tr(3, 2) = l9
        Tr(3, 3) = -0.2147176
        Tr(3, 4) = ct
        Tr(3, 6) = l9
        Tr(3, 7) = ht
        Tr(3, 8) = ct
        Tr(5, 1) = -0.2147176
        Tr(5, 2) = l9
        Tr(5, 4) = l9
        Tr(5, 6) = ct
        Tr(5, 8) = ct
        Tr(5, 9) = ht
        Tr(7, 2) = ct
        Tr(7, 3) = ht
        Tr(7, 4) = l9
        Tr(7, 6) = ct
        Tr(7, 7) = -0.2147176
        Tr(7, 8) = l9

        ' The same variables are reused with new values for the even rows 2, 4, 6 and 8.
        ht = 0.1666667
        ct = -0.3333336
        l4 = 0.1666668
        l6 = 1.145497
        l9 = 0
        For i = 2 To 8 Step 2
            Tr(i, 1) = ht
            Tr(i, 3) = ht
            Tr(i, 7) = ht
            Tr(i, 9) = ht
            Tr(i, 5) = l9
        Next
        Tr(2, 2) = ct
        Tr(2, 3) = l4
        Tr(2, 4) = l6
        Tr(2, 6) = -0.1454973
        Tr(2, 8) = ct
        Tr(2, 9) = l4
        Tr(4, 1) = l4
        Tr(4, 2) = -0.1454973
        Tr(4, 3) = l4
        Tr(4, 4) = ct
        Tr(4, 6) = ct
        Tr(4, 8) = l6
        Tr(6, 1) = l4
        Tr(6, 2) = ct
        Tr(6, 4) = -0.1454973
        Tr(6, 6) = l6
        Tr(6, 7) = l4
        Tr(6, 8) = ct
        Tr(8, 2) = l6
        Tr(8, 4) = ct
        Tr(8, 6) = ct
        Tr(8, 7) = l4
        Tr(8, 8) = -0.1454973
        Tr(8, 9) = l4

    End Sub
    '----------------------------------------------------------------
    Public Sub UFileAddB()

        Dim k, litt, ls As Integer

        ' UFileB(0) holds the file to add. If it equals slot k (1..6), slots 0..k-1 move down one
        ' place, so it lands in slot 1 and overwrites the old copy. Otherwise all slots move down
        ' and slot 6 is dropped. Example: adding C to A,B,C gives C,A,B.
        litt = 0
        For k = 1 To 6
            If UFileB(k) = UFileB(0) Then
                For ls = k - 1 To 0 Step -1
                    UFileB(ls + 1) = UFileB(ls)
                Next
                litt = 1
                Exit For
            End If
        Next
        If litt = 0 Then
            For k = 5 To 0 Step -1
                UFileB(k + 1) = UFileB(k)
            Next
        End If
        ' The list is written to disk after every addition.
        UseFileBOut()

    End Sub
    '----------------------------------------------------------------
    Public Sub UseFileBIn()

        Dim fx As String
        Dim kread As IO.StreamReader

        ' Reads lines into slots 1, 2 and onward until the end of the file. A seventh line would
        ' index past slot 6, and the empty Catch absorbs that error as it does a missing file.
        fx = DirOpen + "\ElMa2DUFileB.tmp"
        Try
            kread = New IO.StreamReader(fx)
            Dim k As Integer = 0
            Do While kread.Peek <> -1
                k = k + 1
                UFileB(k) = kread.ReadLine
            Loop
            kread.Close()
        Catch
        End Try

    End Sub
    '----------------------------------------------------------------
    Public Sub UseFileBOut()

        Dim fx As String
        Dim kwrite As IO.StreamWriter

        fx = DirOpen & "\ElMa2DUFileB.tmp"
        kwrite = New IO.StreamWriter(fx)

        Dim k As Integer
        ' Writes slots 1 to 6 in order and stops at the first empty or unset slot, so nothing
        ' after a gap is saved.
        For k = 1 To 6
            If UFileB(k) = "" Then Exit For
            kwrite.WriteLine(UFileB(k))
        Next
        kwrite.Close()

    End Sub
    '----------------------------------------------------------------
    Public Sub XYCalc2(ByVal icheck As Integer, ByRef xb As Single, ByRef yb As Single)

        '渦特軸がX軸と平行ならicheck=0、平行でないならicheck=1のチェック
        Dim zs As Single, zt As Single

        ' Maps a model point to pixels in place by scaling its offsets from XaxisMin and YaxisMin
        ' by XYscale; Cfix multiplies the vertical part when below 1 and divides the horizontal
        ' part otherwise. With icheck 0, model Y grows upward from Yupper; with icheck 1, model Y
        ' runs right from Xlower and model X runs down from Ylower. Example: Cfix 1, icheck 0,
        ' XYscale 60, Xlower 20 and a point at XaxisMin + 2 give x = 140.
        zs = xb - XaxisMin
        zt = yb - YaxisMin
        If Cfix < 1 Then
            If icheck = 0 Then
                xb = zs * XYscale + Xlower
                yb = Yupper - zt * XYscale * Cfix
            Else
                xb = zt * XYscale + Xlower
                yb = zs * XYscale * Cfix + Ylower
            End If
        Else
            If icheck = 0 Then
                xb = zs * XYscale / Cfix + Xlower
                yb = Yupper - zt * XYscale
            Else
                xb = zt * XYscale / Cfix + Xlower
                yb = zs * XYscale + Ylower
            End If
        End If

    End Sub
    '----------------------------------------------------------------

End Module
