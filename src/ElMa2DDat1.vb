' Lets the user edit the global control data of a two-dimensional field analysis kept in
' ElMa2DCom: title, element type, counts of nodes, elements, materials, boundary nodes, flux edges
' and load nodes, and the field and boundary kinds. On load the form fills its text boxes from
' ElMa2DCom and records the current counts as baselines. The radio buttons change the field kind
' in ElMa2DCom at once, while the text boxes are applied only by SpecSet, which runs when a
' navigation button is pressed. SpecSet clamps the inputs, sets KdataChange when anything differs
' from the baselines, grows each shared array whose count increased through the matching DatSet
' routine, and then moves the baselines to the new counts. The DatSet routines need the old counts
' in the baselines and the new counts in ElMa2DCom, so the baselines must be updated only after
' them.
Option Strict Off
Option Explicit On 

Public Class ElMa2DDat1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Baseline field kind and boundary kind, captured on load and after each SpecSet; SpecSet
    ''' compares the current kinds against them to decide whether the data changed.
    ''' </summary>
    Dim Kindb As Integer
    Dim KindBoundb As Integer
    ''' <summary>
    ''' Node, element and material counts as of the last load or SpecSet; the DatSet routines use
    ''' them as the number of entries to keep when growing arrays. The other three baselines,
    ''' Nboundb, Nfluxb and NelecPb, are stored in ElMa2DCom.
    ''' </summary>
    Dim Npointb As Integer
    Dim Nelemb As Integer
    Dim Nmatb As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    '---------------------------------------------------
    '　　節点パラメータの領域設定
    Private Sub BDatSet()

    Dim J As Integer
    ' Temporary copies sized by the old count: ReDim on the shared arrays discards their contents,
    ' so entries 1 to Nboundb are saved here first and copied back afterwards. With Nboundb = 3
    ' and Nbound = 5, entries 1 to 3 keep their values and entries 4 and 5 start at zero. Index 0
    ' is not carried over.
    Dim Nrestb(ElMa2DCom.Nboundb) As Integer
    Dim Jrestb(ElMa2DCom.Nboundb) As Integer
        Dim Vrestb(ElMa2DCom.Nboundb) As Single


        For J = 1 To ElMa2DCom.Nboundb
            Nrestb(J) = ElMa2DCom.Nrest(J)
            Jrestb(J) = ElMa2DCom.Jrest(J)
            Vrestb(J) = ElMa2DCom.Vrest(J)
        Next J
        ' SpecSet calls this only when Nbound exceeds Nboundb, so the new arrays are at least as
        ' long as the saved data.
        ReDim ElMa2DCom.Nrest(ElMa2DCom.Nbound)
        ReDim ElMa2DCom.Jrest(ElMa2DCom.Nbound)
        ReDim ElMa2DCom.Vrest(ElMa2DCom.Nbound)

        For J = 1 To ElMa2DCom.Nboundb
            ElMa2DCom.Nrest(J) = Nrestb(J)
            ElMa2DCom.Jrest(J) = Jrestb(J)
            ElMa2DCom.Vrest(J) = Vrestb(J)
        Next J
    End Sub
    '-------------------------------------------------------
    '　　要素パラメータの領域設定
    Private Sub EDatSet()

        Dim J As Integer
    Dim L As Integer
        ' Each element keeps eight values in columns 1 to 8 of NNelem, along with one NumMat
        ' entry; row 0 and column 0 are not copied.
        Dim Nnelemb(Nelemb, 8) As Integer
    Dim NumMatb(Nelemb) As Integer


        For J = 1 To Nelemb
            NumMatb(J) = ElMa2DCom.NumMat(J)
            For L = 1 To 8
                Nnelemb(J, L) = ElMa2DCom.NNelem(J, L)
            Next L
        Next J

        ReDim ElMa2DCom.NNelem(ElMa2DCom.Nelem, 8)
        ReDim ElMa2DCom.NumMat(ElMa2DCom.Nelem)

        For J = 1 To Nelemb
            ElMa2DCom.NumMat(J) = NumMatb(J)
            For L = 1 To 8
                ElMa2DCom.NNelem(J, L) = Nnelemb(J, L)
            Next L
        Next J
    End Sub

    '------------------------------------------------------------------
    '　　節点強制力のデータ数の変更
    Private Sub FDatSet()

    Dim J As Integer
        ' Same save, resize and restore pattern: KelecP and QelecP are kept pairwise for entries 1
        ' to NelecPb, and the new entries start at zero.
        Dim Kelecpb(ElMa2DCom.NelecPb) As Integer
        Dim Qelcpb(ElMa2DCom.NelecPb) As Single


        For J = 1 To ElMa2DCom.NelecPb
            Kelecpb(J) = ElMa2DCom.KelecP(J)
            Qelcpb(J) = ElMa2DCom.QelecP(J)
        Next J

        ReDim ElMa2DCom.KelecP(ElMa2DCom.NelecP)
        ReDim ElMa2DCom.QelecP(ElMa2DCom.NelecP)

        For J = 1 To ElMa2DCom.NelecPb
            ElMa2DCom.KelecP(J) = Kelecpb(J)
            ElMa2DCom.QelecP(J) = Qelcpb(J)
        Next J


    End Sub
    '------------------------------------------------------------
    '　　フラックス境界データの領域設定
    Private Sub HDatSet()
    ' フラックス領域設定
    Dim J, L As Integer
        ' Each flux edge has three integers in Kpflux columns 1 to 3 plus one Pnorm value, and all
        ' of them are restored for edges 1 to Nfluxb.
        Dim Kpfluxb(ElMa2DCom.Nfluxb, 3) As Integer
    Dim Pnormb(ElMa2DCom.Nfluxb) As Single


        For J = 1 To ElMa2DCom.Nfluxb
            For L = 1 To 3
                Kpfluxb(J, L) = ElMa2DCom.Kpflux(J, L)
            Next L
            Pnormb(J) = ElMa2DCom.Pnorm(J)
        Next J

        ReDim ElMa2DCom.Kpflux(ElMa2DCom.Nflux, 3)
        ReDim ElMa2DCom.Pnorm(ElMa2DCom.Nflux)

        For J = 1 To ElMa2DCom.Nfluxb
            For L = 1 To 3
                ElMa2DCom.Kpflux(J, L) = Kpfluxb(J, L)
            Next L
            ElMa2DCom.Pnorm(J) = Pnormb(J)
        Next J
    End Sub
    '-----------------------------------------------------
    ' 　　材料パラメータの領域設定
    Private Sub MDatSet()
        '材料データの領域設定と初期データの設定

    Dim J, I, KNMdiv As Integer
        ' Datmatb first holds the DataMat rows with Mprop columns and is then reused below for the
        ' Rmyu data; BMatb is allocated only in the KindField 1 or 2 branch.
        Dim Datmatb(Nmatb, ElMa2DCom.Mprop) As Single
        Dim BMatb(,) As Single
    Dim NMdivb(Nmatb) As Integer


        '--------------------------------------------------------
        ' 2004/05/19 add start --------------------
        For J = 1 To Nmatb
            For I = 1 To ElMa2DCom.Mprop
                Datmatb(J, I) = ElMa2DCom.DataMat(J, I)
            Next I
        Next J

        ' Mprop does not change here, so only the row count grows, and material rows above Nmatb
        ' start at zero.
        ReDim ElMa2DCom.DataMat(ElMa2DCom.Nmat, ElMa2DCom.Mprop)
        For J = 1 To Nmatb
            For I = 1 To ElMa2DCom.Mprop
                ElMa2DCom.DataMat(J, I) = Datmatb(J, I)
            Next I
        Next J
        ' 2004/05/19 add end ----------------------
        '--------------------------------------------------------


        '-------------------------------------------------
        If ElMa2DCom.KindField = 1 Or ElMa2DCom.KindField = 2 Then
            ' KNMdiv becomes the largest NMdiv among the old materials, but at least 1. For
            ' example, NMdiv values of 3 and 5 for two materials give 5, so Rmyu and BMat get
            ' columns 0 to 5.
            KNMdiv = 1
            For J = 1 To Nmatb
                NMdivb(J) = ElMa2DCom.NMdiv(J)
                If ElMa2DCom.NMdiv(J) > KNMdiv Then KNMdiv = ElMa2DCom.NMdiv(J)
            Next J
            ' ReDim without Preserve throws away the DataMat copy, which has already been written
            ' back above.
            ReDim Datmatb(Nmatb, KNMdiv)
            ReDim BMatb(Nmatb, KNMdiv)

            For J = 1 To Nmatb
                ' Columns 0 to NMdiv(J) are copied for each material, so each material keeps
                ' exactly as many entries as its own division count.
                For I = 0 To ElMa2DCom.NMdiv(J)
                    Datmatb(J, I) = ElMa2DCom.Rmyu(J, I)
                    BMatb(J, I) = ElMa2DCom.BMat(J, I)
                Next I
            Next J

            ' NMdiv is cleared here, so its old values are restored from NMdivb before the inner
            ' loop uses NMdiv(J) as its bound.
            ReDim ElMa2DCom.NMdiv(ElMa2DCom.Nmat)
            ' NMdivMax comes from the old materials only; materials added by the larger Nmat start
            ' with NMdiv 0 and zeroed Rmyu and BMat rows.
            ElMa2DCom.NMdivMax = KNMdiv
            ReDim ElMa2DCom.Rmyu(ElMa2DCom.Nmat, ElMa2DCom.NMdivMax)
            ReDim ElMa2DCom.BMat(ElMa2DCom.Nmat, ElMa2DCom.NMdivMax)

            For J = 1 To Nmatb
                ElMa2DCom.NMdiv(J) = NMdivb(J)
                For I = 0 To ElMa2DCom.NMdiv(J)
                    ElMa2DCom.Rmyu(J, I) = Datmatb(J, I)
                    ElMa2DCom.BMat(J, I) = BMatb(J, I)
                Next I
            Next J
        End If
        ' 2004/05/10 add end ---------------

    End Sub
    '-----------------------------------------------------
    ' 　節点データの領域配分
    Private Sub PDatSet()

        Dim J As Integer
        ' Node coordinates X and Y survive the resize for nodes 1 to Npointb, and new nodes start
        ' at (0, 0).
        Dim Xb(Npointb) As Single
        Dim Yb(Npointb) As Single


        For J = 1 To Npointb
            Xb(J) = ElMa2DCom.X(J)
            Yb(J) = ElMa2DCom.Y(J)
        Next J
        '2004/05/24************************************************
        ReDim ElMa2DCom.X(ElMa2DCom.Npoint)
        ReDim ElMa2DCom.Y(ElMa2DCom.Npoint)

        For J = 1 To Npointb
            ElMa2DCom.X(J) = Xb(J)
            ElMa2DCom.Y(J) = Yb(J)
        Next J

    End Sub
    '------------------------------------------------
    '　全体制御条件の設定関数
    Private Sub SpecSet()
        ' add 2004/07/02 start
        '  文字列を比較する
        Dim strRet As String
        ' Each input is compared with its previous value, and any difference sets KdataChange to
        ' 1; nothing in this routine resets it to 0.
        strRet = ElMa2DCom.Title
        ' add 2004/07/02 end
        ElMa2DCom.Title = TextBox1.Text
        If strRet <> ElMa2DCom.Title Then
            ElMa2DCom.KdataChange = 1
        End If
        ' add 2004/07/02 start
        Dim intRet As Integer
        intRet = ElMa2DCom.Ntype
        ' Val returns 0 for non-numeric or empty text, which then falls into the clamping below.
        ElMa2DCom.Ntype = CInt(Val(TextBox2.Text))

        ' Ntype is reduced to 2 or 4: an entry of 3 becomes 2, and an entry of 8 becomes 4.
        If ElMa2DCom.Ntype < 4 Then
            ElMa2DCom.Ntype = 2
        Else
            ElMa2DCom.Ntype = 4
        End If

        If intRet <> ElMa2DCom.Ntype Then
            ElMa2DCom.KdataChange = 1
        End If


        ' 2004/06/13 変更　このまま
        ElMa2DCom.Npoint = CInt(Val(TextBox3.Text))
        ' At least 8 nodes, one element and one material are enforced, so empty boxes give 8, 1
        ' and 1.
        If ElMa2DCom.Npoint < 8 Then
            ElMa2DCom.Npoint = 8
        End If
        If Npointb <> ElMa2DCom.Npoint Then
            ElMa2DCom.KdataChange = 1
        End If
        ElMa2DCom.Nelem = CInt(Val(TextBox4.Text))
        If ElMa2DCom.Nelem < 1 Then
            ElMa2DCom.Nelem = 1
        End If
        If Nelemb <> ElMa2DCom.Nelem Then
            ElMa2DCom.KdataChange = 1
        End If
        ElMa2DCom.Nmat = CInt(Val(TextBox5.Text))
        If ElMa2DCom.Nmat < 1 Then
            ElMa2DCom.Nmat = 1
        End If

        If Nmatb <> ElMa2DCom.Nmat Then
            ElMa2DCom.KdataChange = 1
        End If


        ' These three counts are not clamped.
        ElMa2DCom.Nbound = CInt(Val(TextBox6.Text))
        ElMa2DCom.Nflux = CInt(Val(TextBox7.Text))
        ElMa2DCom.NelecP = CInt(Val(TextBox8.Text))

        ' Kind 1 has no load nodes, and kind 3 has neither flux edges nor load nodes, which
        ' matches the boxes the form hides for those kinds.
        If ElMa2DCom.KindField = 1 Then
            ElMa2DCom.NelecP = 0
        ElseIf ElMa2DCom.KindField = 3 Then
            ElMa2DCom.Nflux = 0
            ElMa2DCom.NelecP = 0
        End If
        If ElMa2DCom.Nboundb <> ElMa2DCom.Nbound Or ElMa2DCom.Nfluxb <> ElMa2DCom.Nflux Or ElMa2DCom.NelecPb <> ElMa2DCom.NelecP Then
            ElMa2DCom.KdataChange = 1
        End If
        ' 2004/06/10 add start -----------
        Dim sngRet As Single
        sngRet = ElMa2DCom.Cycle
        ElMa2DCom.Cycle = CSng(Val(TextBox9.Text))
        If sngRet <> ElMa2DCom.Cycle Then
            ElMa2DCom.KdataChange = 1
        End If
        ' 2004/06/10 add  end  -----------
        If Kindb <> ElMa2DCom.KindField Or KindBoundb <> ElMa2DCom.KindBound Then
            ElMa2DCom.KdataChange = 1
        End If
        ElMa2DCom.Ngaus = 3
        ' SpecSet only grows arrays: a smaller count keeps the larger arrays and their contents.
        ' Each DatSet runs while the baselines still hold the old counts.
        If ElMa2DCom.Npoint > Npointb Then PDatSet()
        If ElMa2DCom.Nelem > Nelemb Then EDatSet()

        If ElMa2DCom.Nmat > Nmatb Then MDatSet()

        If ElMa2DCom.Nbound > ElMa2DCom.Nboundb Then BDatSet()
        If ElMa2DCom.Nflux > ElMa2DCom.Nfluxb Then HDatSet()
        If ElMa2DCom.NelecP > ElMa2DCom.NelecPb Then FDatSet()
        '2004/05/18#############################

        Kindb = ElMa2DCom.KindField
        ' Together with Kindb, the baselines move to the new values only now, after the DatSet
        ' calls have used the old ones.
        KindBoundb = ElMa2DCom.KindBound
        Npointb = ElMa2DCom.Npoint
        Nelemb = ElMa2DCom.Nelem
        Nmatb = ElMa2DCom.Nmat
        ElMa2DCom.Nboundb = ElMa2DCom.Nbound
        ElMa2DCom.Nfluxb = ElMa2DCom.Nflux
        ElMa2DCom.NelecPb = ElMa2DCom.NelecP
    End Sub
    ' add 2004/05/31
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Applies the inputs, opens the next data form, ElMa2DDat2, and closes this one.
        SpecSet()
        Dim EFD2 As New ElMa2DDat2
        EFD2.Show()
        Me.Close()
    End Sub

    ' add 2004/05/31
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes without SpecSet, so text box edits are dropped; field kind changes made with the
        ' radio buttons are already in ElMa2DCom.
        Me.Close()
    End Sub

    ' add 2004/05/31ーーーーーーーーーー
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The inputs are applied before the question is asked. If the answer is No, the form stays
        ' open with the new values and baselines already in effect.
        SpecSet()
        Dim result As MsgBoxResult = _
        MsgBox("ファイルへ保存しますか？", MsgBoxStyle.YesNo, "ファイル保存")

        If result = MsgBoxResult.Yes Then
            ' InOut is set to 1 before AnalDat6 opens.
            ElMa2DCom.InOut = 1
            Dim EFA6 As New AnalDat6
            EFA6.Show()
            Me.Close()
        End If
    End Sub

    ' add 2004/05/31
    Private Sub ElMa2DDat1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TextBox1.Text = ElMa2DCom.Title

        ' Str puts a leading space before non-negative numbers, and LTrim removes it.
        TextBox2.Text = LTrim(Str(ElMa2DCom.Ntype))

        TextBox3.Text = LTrim(Str(ElMa2DCom.Npoint))

        TextBox4.Text = LTrim(Str(ElMa2DCom.Nelem))

        TextBox5.Text = LTrim(Str(ElMa2DCom.Nmat))

        TextBox6.Text = LTrim(Str(ElMa2DCom.Nbound))

        TextBox7.Text = LTrim(Str(ElMa2DCom.Nflux))

        TextBox8.Text = LTrim(Str(ElMa2DCom.NelecP))

        ' 2004/06/10 add start ---------------------
        TextBox9.Text = LTrim(Str(ElMa2DCom.Cycle))
        ' 2004/06/10 add  end  ---------------------


        Select Case ElMa2DCom.KindField
            ' Each field kind sets the label texts and shows only the inputs it uses: kind 1 hides
            ' the load-node box, and kind 3 hides the flux and load-node boxes and shows the Cycle
            ' box. A KindField outside 0 to 3 leaves the designer defaults.
            Case 0
                RadioButton1.Checked = True

                Label6.Text = "電位固定･非固定の節点数"
                Label9.Text = "電束固定境界の辺の数（数値0は不要）"
                Label11.Text = "電荷負荷の節点数"

                Label9.Visible = True
                TextBox7.Visible = True
                Label11.Visible = True
                TextBox8.Visible = True

                Label16.Visible = False
                TextBox9.Visible = False
                Label17.Visible = False

            Case 1
                RadioButton2.Checked = True

                Label6.Text = "磁位固定･非固定の節点数"
                Label9.Text = "磁束固定境界の辺の数（数値0は不要）"

                Label9.Visible = True
                TextBox7.Visible = True
                Label11.Visible = False
                TextBox8.Visible = False

                Label16.Visible = False
                TextBox9.Visible = False
                Label17.Visible = False

            Case 2
                RadioButton3.Checked = True

                Label9.Text = "流束ｑ 固定境界の辺の数（数値0は不要）"
                ' add 2004/09/03
                If ElMa2DCom.Ntype = 2 Then
                    Label6.Text = "Ａz固定･非固定の節点数"
                    Label17.Visible = False
                Else
                    Label6.Text = "Ａp固定･非固定の節点数"
                    Label17.Visible = True
                End If
                Label11.Text = "電流負荷の節点数"

                Label9.Visible = True
                TextBox7.Visible = True
                Label11.Visible = True
                TextBox8.Visible = True

                Label16.Visible = False
                TextBox9.Visible = False

            Case 3
                RadioButton4.Checked = True
                ' add 2004/09/03
                If ElMa2DCom.Ntype = 2 Then
                    Label6.Text = "Ａz固定･非固定の節点数"
                    Label17.Visible = False
                Else
                    Label6.Text = "Ａp固定･非固定の節点数"
                    Label17.Visible = True
                End If
                Label9.Visible = False
                TextBox7.Visible = False
                Label11.Visible = False
                TextBox8.Visible = False

                Label16.Visible = True
                TextBox9.Visible = True

        End Select

        ' Any KindBound other than 0 selects RadioButton6.
        If ElMa2DCom.KindBound = 0 Then
            RadioButton5.Checked = True
        Else
            RadioButton6.Checked = True
        End If

        ' Baselines for SpecSet; Nboundb, Nfluxb and NelecPb are stored in ElMa2DCom rather than
        ' in this form.
        Kindb = ElMa2DCom.KindField
        KindBoundb = ElMa2DCom.KindBound
        Npointb = ElMa2DCom.Npoint
        Nelemb = ElMa2DCom.Nelem
        Nmatb = ElMa2DCom.Nmat
        ElMa2DCom.Nboundb = ElMa2DCom.Nbound
        ElMa2DCom.Nfluxb = ElMa2DCom.Nflux
        ElMa2DCom.NelecPb = ElMa2DCom.NelecP

    End Sub
    Private Sub RadioButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        ' The field kind takes effect at once, not at SpecSet. Clicking the current kind again
        ' does nothing, so existing material data is kept; switching to another kind re-dimensions
        ' DataMat with the new Mprop, which clears every material's properties.
        If ElMa2DCom.KindField <> 0 Then
            ElMa2DCom.KindField = 0
            ElMa2DCom.Ndim = 1
            ElMa2DCom.Mprop = 2
            ReDim ElMa2DCom.DataMat(ElMa2DCom.Nmat, ElMa2DCom.Mprop)
            Label6.Text = "電位固定･非固定の節点数"
            Label9.Text = "電束固定境界の辺の数（数値0は不要）"
            Label11.Text = "電荷負荷の節点数"

            Label9.Visible = True
            TextBox7.Visible = True
            Label11.Visible = True
            TextBox8.Visible = True

            Label16.Visible = False
            TextBox9.Visible = False
            Label17.Visible = False
        End If
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        If ElMa2DCom.KindField <> 1 Then
            ElMa2DCom.KindField = 1           ' 静磁界(電流なし)
            ElMa2DCom.Ndim = 1
            ElMa2DCom.Mprop = 1
            ' Kinds 1 and 2 also clear NMdiv and size BMat and Rmyu to columns 0 and 1 per
            ' material, discarding earlier entries.
            ReDim ElMa2DCom.NMdiv(ElMa2DCom.Nmat)
            ReDim ElMa2DCom.DataMat(ElMa2DCom.Nmat, ElMa2DCom.Mprop)
            ReDim ElMa2DCom.BMat(ElMa2DCom.Nmat, 1)
            ReDim ElMa2DCom.Rmyu(ElMa2DCom.Nmat, 1)

            Label6.Text = "磁位固定･非固定の節点数"
            Label9.Text = "磁束固定境界の辺の数（数値0は不要）"

            Label9.Visible = True
            TextBox7.Visible = True
            Label11.Visible = False
            TextBox8.Visible = False

            Label16.Visible = False
            TextBox9.Visible = False
            Label17.Visible = False
        End If
    End Sub
    Private Sub RadioButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        If ElMa2DCom.KindField <> 2 Then
            ElMa2DCom.KindField = 2          ' 静磁界(電流あり)
            ElMa2DCom.Ndim = 1
            ElMa2DCom.Mprop = 3
            ReDim ElMa2DCom.NMdiv(ElMa2DCom.Nmat)
            ReDim ElMa2DCom.DataMat(ElMa2DCom.Nmat, ElMa2DCom.Mprop)
            ReDim ElMa2DCom.BMat(ElMa2DCom.Nmat, 1)
            ReDim ElMa2DCom.Rmyu(ElMa2DCom.Nmat, 1)

            Label9.Text = "流束ｑ 固定境界の辺の数（数値0は不要）"

            ' add 2004/09/03
            If ElMa2DCom.Ntype = 2 Then
                Label6.Text = "Ａz固定･非固定の節点数"
                Label17.Visible = False
            Else
                Label6.Text = "Ａp固定･非固定の節点数"
                Label17.Visible = True
            End If

            Label11.Text = "電流負荷の節点数"

            Label9.Visible = True
            TextBox7.Visible = True
            Label11.Visible = True
            TextBox8.Visible = True

            Label16.Visible = False
            TextBox9.Visible = False

        End If
    End Sub
    Private Sub RadioButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        ' Kind 3 forces KindBound to 0 because RadioButton6_Click refuses boundary kind 1 for this
        ' field kind.
        If ElMa2DCom.KindField <> 3 Then
            ElMa2DCom.KindField = 3          '準定常電磁界(渦電流)
            ElMa2DCom.Ndim = 2
            ElMa2DCom.Mprop = 3
            ReDim ElMa2DCom.DataMat(ElMa2DCom.Nmat, ElMa2DCom.Mprop)
            ' Kind 3 allows only automatic boundaries (see RadioButton6_Click).
            ElMa2DCom.KindBound = 0
            ' Setting Checked from code does not raise Click, which is why KindBound is assigned
            ' directly above.
            RadioButton5.Checked = True

            ' add 2004/09/03
            If ElMa2DCom.Ntype = 2 Then
                Label6.Text = "Ａz固定･非固定の節点数"
                Label17.Visible = False
            Else
                Label6.Text = "Ａp固定･非固定の節点数"
                Label17.Visible = True
            End If

            Label11.Text = "電流負荷の節点数"

            Label9.Visible = False
            TextBox7.Visible = False
            Label11.Visible = False
            TextBox8.Visible = False

            Label16.Visible = True
            TextBox9.Visible = True

        End If
    End Sub
    Private Sub RadioButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton5.Click
        ElMa2DCom.KindBound = 0
    End Sub

    Private Sub RadioButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton6.Click
        ' Boundary kind 1 is refused for field kind 3: the radio selection is reverted and
        ' KindBound keeps its value.
        If ElMa2DCom.KindField = 3 Then
            MsgBox("準定常電磁界解析の境界設定は自動のみです！", MsgBoxStyle.OkOnly, _
                       "入力データエラー")
            RadioButton5.Checked = True
        Else
            ElMa2DCom.KindBound = 1
        End If
    End Sub


End Class
