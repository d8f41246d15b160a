''' <summary>
''' Merges a second data file into the model in memory. The model's scalars and arrays are held in
''' locals while DfileInputU reads the added file into the globals. When the problem type and field
''' kind match, each added node is matched to a model node or appended after them. Elements, new
''' materials, restraints, flux sides and KelecP entries are then appended, with their node numbers
''' renumbered. The globals are set back from the locals on every path, so a failed read or a
''' mismatch leaves the model as it was.
''' </summary>
Public Class ElMa2DDat9
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fadd = TextBox1.Text
        ' The model is kept here while DfileInputU reads Fadd into the globals (its ReDims leave
        ' these arrays alone). The added data are appended to these, and they all go back.
        Dim tt As String = Title, cy As Single = Cycle
        Dim nt As Integer = Ntype, kf As Integer = KindField, kb As Integer = KindBound
        Dim np0 As Integer = Npoint, ne0 As Integer = Nelem, nm0 As Integer = Nmat
        Dim nb0 As Integer = Nbound, nf0 As Integer = Nflux, nq0 As Integer = NelecP
        Dim ng As Integer = Ngaus, nd As Integer = Ndim, mp As Integer = Mprop, mx As Integer = NMdivMax
        Dim x0() As Single = X, y0() As Single = Y, nn0(,) As Integer = NNelem, mat0() As Integer = NumMat
        Dim div0() As Integer = NMdiv, dm0(,) As Single = DataMat, bm0(,) As Single = BMat, rm0(,) As Single = Rmyu
        Dim nr0() As Integer = Nrest, jr0() As Integer = Jrest, vr0() As Single = Vrest
        Dim kp0(,) As Integer = Kpflux, pn0() As Single = Pnorm, ke0() As Integer = KelecP, qe0() As Single = QelecP
        Dim msg As String = ""
        Try
            DfileInputU(Fadd)
        Catch ex As Exception
            msg = "合成するデータファイルを読み込めません！"
        End Try
        ' Only Ntype and KindField must agree; KindBound, Cycle, the title and the Gauss and
        ' dimension settings stay those of the model.
        If msg = "" And (Ntype <> nt Or KindField <> kf) Then
            msg = "問題のタイプまたは解析種類が異なります！"
        End If
        Dim join As Boolean = (msg = "")
        Dim i, j, k, na As Integer
        If join Then
            ' An added node on an existing node (within 1/100000 of the model size) takes its
            ' number; the others are appended.
            Dim map(Npoint) As Integer
            ' eps is the largest x or y distance of any model node from node 1, times 0.00001; a
            ' model spanning 200 in x from node 1 gives eps = 0.002.
            Dim eps As Single = 0
            For i = 1 To np0
                eps = Math.Max(eps, Math.Max(Math.Abs(x0(i) - x0(1)), Math.Abs(y0(i) - y0(1))))
            Next
            eps = eps * 0.00001
            na = np0
            ' Room for every added node; the arrays are trimmed to the real count once matching is
            ' done.
            ReDim Preserve x0(np0 + Npoint), y0(np0 + Npoint)
            For i = 1 To Npoint
                ' Only the model's own nodes are searched, since np0 is not raised until the loop
                ' ends, so two coinciding added nodes both get new numbers.
                For k = 1 To np0
                    If Math.Abs(X(i) - x0(k)) <= eps And Math.Abs(Y(i) - y0(k)) <= eps Then
                        map(i) = k
                        Exit For
                    End If
                Next
                ' map starts at 0 and node numbers start at 1, so 0 means no match; e.g. with 100
                ' model nodes the first unmatched added node becomes 101.
                If map(i) = 0 Then
                    na = na + 1 : map(i) = na : x0(na) = X(i) : y0(na) = Y(i)
                End If
            Next
            ReDim Preserve x0(na), y0(na)
            np0 = na

            ' Element rows of the added file are renumbered through map and placed after the
            ' model's ne0 rows.
            nn0 = JoinRows(nn0, ne0, NNelem, Nelem, map)
            ReDim Preserve mat0(ne0 + Nelem)
            For i = 1 To Nelem
                mat0(ne0 + i) = NumMat(i)
            Next
            ne0 = ne0 + Nelem

            ' Materials the model did not have come from the added file.
            If Nmat > nm0 Then
                mx = Math.Max(mx, NMdivMax)
                Dim dm(Nmat, mp), bm(Nmat, mx), rm(Nmat, mx) As Single
                ReDim Preserve div0(Nmat)
                For i = 1 To Nmat
                    For j = 1 To mp
                        ' Materials up to the model's count keep the model's data; only higher
                        ' numbers come from the added file, so an added element with a shared
                        ' number uses the model's material.
                        If i > nm0 Then dm(i, j) = DataMat(i, j) Else dm(i, j) = dm0(i, j)
                    Next
                    If i > nm0 Then div0(i) = NMdiv(i)
                    ' The BMat and Rmyu tables are built only for KindField 1 or 2; for other
                    ' kinds bm0 and rm0 stay as they were.
                    If kf = 1 Or kf = 2 Then
                        For j = 0 To div0(i)
                            If i > nm0 Then bm(i, j) = BMat(i, j) : rm(i, j) = Rmyu(i, j) Else bm(i, j) = bm0(i, j) : rm(i, j) = rm0(i, j)
                        Next
                    End If
                Next
                dm0 = dm : nm0 = Nmat
                If kf = 1 Or kf = 2 Then bm0 = bm : rm0 = rm
            End If

            ReDim Preserve nr0(nb0 + Nbound), jr0(nb0 + Nbound), vr0(nb0 + Nbound)
            For i = 1 To Nbound
                ' Restraint, flux and KelecP entries get mapped node numbers like the elements;
                ' their other values are copied as read.
                nr0(nb0 + i) = map(Nrest(i)) : jr0(nb0 + i) = Jrest(i) : vr0(nb0 + i) = Vrest(i)
            Next
            nb0 = nb0 + Nbound
            kp0 = JoinRows(kp0, nf0, Kpflux, Nflux, map)
            ReDim Preserve pn0(nf0 + Nflux)
            For i = 1 To Nflux
                pn0(nf0 + i) = Pnorm(i)
            Next
            nf0 = nf0 + Nflux
            ReDim Preserve ke0(nq0 + NelecP), qe0(nq0 + NelecP)
            For i = 1 To NelecP
                ke0(nq0 + i) = map(KelecP(i)) : qe0(nq0 + i) = QelecP(i)
            Next
            nq0 = nq0 + NelecP
        End If
        ' Needed on both paths, since DfileInputU has overwritten every global listed here;
        ' without it the added file's data would stand as the model.
        Title = tt : Ntype = nt : KindField = kf : KindBound = kb : Cycle = cy
        Npoint = np0 : Nelem = ne0 : Nmat = nm0 : Nbound = nb0 : Nflux = nf0 : NelecP = nq0
        Ngaus = ng : Ndim = nd : Mprop = mp : NMdivMax = mx
        X = x0 : Y = y0 : NNelem = nn0 : NumMat = mat0 : NMdiv = div0 : DataMat = dm0 : BMat = bm0 : Rmyu = rm0
        Nrest = nr0 : Jrest = jr0 : Vrest = vr0 : Kpflux = kp0 : Pnorm = pn0 : KelecP = ke0 : QelecP = qe0
        If Not join Then
            If msg <> "" Then MsgBox(msg, , "ファイルエラー")
            Exit Sub
        End If
        BoundDupCheck(k)
        FluxDupCheck(k)
        FDatDupCheck(k)
        Nboundb = Nbound : Nfluxb = Nflux : NelecPb = NelecP
        KdataChange = 1
        MsgBox("構造を合成しました。", , "処理終了")
        Close()
    End Sub

    ''' <summary>
    ''' Rows 1..n0 of a0, then rows 1..n of a with their node numbers mapped through map.
    ''' </summary>
    Private Function JoinRows(ByVal a0(,) As Integer, ByVal n0 As Integer, ByVal a(,) As Integer, ByVal n As Integer, ByVal map() As Integer) As Integer(,)
        Dim i, j As Integer
        ' The column count comes from a, and row 0 and column 0 stay 0; for n0 = 3 and n = 2, row
        ' 4 is row 1 of a passed through map.
        Dim b(n0 + n, a.GetUpperBound(1)) As Integer
        For i = 1 To n0 + n
            For j = 1 To a.GetUpperBound(1)
                If i > n0 Then b(i, j) = map(a(i - n0, j)) Else b(i, j) = a0(i, j)
            Next
        Next
        Return b
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        KfileOK = 0
        OpenFileDialog1.FileName = Fadd
        OpenFileDialog1.ShowDialog()
        ' KfileOK is set only by the FileOk handler below, so a cancelled dialog keeps Fadd.
        If KfileOK > 0 Then
            Fadd = OpenFileDialog1.FileName
            TextBox1.Text = Fadd
        End If
    End Sub

    Private Sub ElMa2DDat9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", MsgBoxStyle.OkOnly, "データエラー")
            Close()
        End If
        TextBox1.Text = Fadd
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
