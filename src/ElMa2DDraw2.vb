''' <summary>
''' A Windows Forms dialog for viewing and editing one kind of finite-element input at a time, held
''' in the shared ElMa2DCom tables: element material numbers, fixed-potential node constraints,
''' fixed-flux element sides, or nodal charges or currents. ElMa2DCom.KmouseDset picks the kind and
''' ElMa2DCom.KDrawDatMod picks the mode. In mode 0 the entries that touch the single picked element
''' KmouseElem are listed with one blank row for a new entry. Otherwise one value is typed once and
''' applied to every flagged node, side or element. On load a *setCheck routine fills Ndata and
''' KDset and a *DatDisp routine binds a fresh table to the grid. Button1 writes the grid back
''' through the matching *DatStore routine, and Button3 removes the flagged entries instead.
''' </summary>
Public Class ElMa2DDraw2
    ''' <summary>
    ''' Ndata is how many table entries touch the picked element, and KDset(1..Ndata) holds their
    ''' indices into the shared table (slot 0 is unused). BsetCheck, HsetCheck and FSetCheck fill
    ''' them, and the display and store routines both read them, so they must not change while the
    ''' dialog is open.
    ''' </summary>
    Dim Ndata, KDset() As Integer           '  データ数
    ''' <summary>
    ''' The table currently bound to the grid. The store routines read the user's edits back from it
    ''' purely by row and column position.
    ''' </summary>
    Dim Dtx As New DataTable                '  表示データ

    '-----------------------------------------------------------------------------------------------------
    Private Sub BDatDisp()
        '-----------------------------------------------------------------------------------------------------
        Dim ss1, ss3 As String
        Dim i, j, n, m As Integer
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        Select Case ElMa2DCom.KindField
            Case 0
                ss1 = "電位拘束"
                ss3 = "電位値"
                Label1.Text = "電位固定･非固定の節点の入力"
                Label2.Text = ""
            Case 1
                ss1 = "磁位拘束"
                ss3 = "磁位値"
                Label1.Text = "磁位固定･非固定の節点の入力"
                Label2.Text = ""
            Case Else
                If (ElMa2DCom.Ntype = 2) Then
                    ss1 = "Ａz拘束"
                    ss3 = "Ａz値"
                    Label1.Text = "Ａz固定･非固定の節点の入力"
                    Label2.Text = "Ａz：面に垂直方向(Z軸方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    ss1 = "Ａp拘束"
                    ss3 = "Ａp値"
                    Label1.Text = "Ａp固定･非固定の節点の入力"
                    Label2.Text = "Ａp：面に垂直方向(Z軸左周り円周方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        '---------
        Label5.Text = "［拘束区分］0:非固定、1:固定"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Label4.Visible = True
        '
        Dta.MinimumCapacity = Ndata + 1
        Dta.Columns.Add("固定番号", GetType(String))
        Dta.Columns.Add("節点番号", GetType(String))
        Dta.Columns.Add(ss1, GetType(String))
        Dta.Columns.Add(ss3, GetType(String))
        '
        If (Ndata > 0) Then
            For n = 1 To Ndata
                Dim DR = Dta.NewRow()
                'データテーブルの行を作成する
                m = KDset(n)
                DR(0) = Str(m)
                DR(1) = Str(ElMa2DCom.Nrest(m))
                DR(2) = Str(ElMa2DCom.Jrest(m))
                DR(3) = Str(ElMa2DCom.Vrest(m))
                Dta.Rows.Add(DR)
            Next n
        End If
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        ' The blank row is numbered Nbound + 1, the index it receives if BDatStore appends it.
        m = ElMa2DCom.Nbound + 1
        DRX(0) = Str(m)
        For j = 1 To 3
            DRX(j) = Str(0)
        Next j
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub BDatDispS()
        '-----------------------------------------------------------------------------------------------------
        Dim ss1, ss3 As String
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        Select Case ElMa2DCom.KindField
            Case 0
                ss1 = "電位拘束"
                ss3 = "電位値"
                Label1.Text = "電位固定･非固定の節点の入力"
                Label2.Text = ""
            Case 1
                ss1 = "磁位拘束"
                ss3 = "磁位値"
                Label1.Text = "磁位固定･非固定の節点の入力"
                Label2.Text = ""
            Case Else
                If (ElMa2DCom.Ntype = 2) Then
                    ss1 = "Ａz拘束"
                    ss3 = "Ａz値"
                    Label1.Text = "Ａz固定･非固定の節点の入力"
                    Label2.Text = "Ａz：面に垂直方向(Z軸方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    ss1 = "Ａp拘束"
                    ss3 = "Ａp値"
                    Label1.Text = "Ａp固定･非固定の節点の入力"
                    Label2.Text = "Ａp：面に垂直方向(Z軸左周り円周方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        '---------
        Label5.Text = "［拘束区分］0:非固定、1:固定"
        Label3.Text = ""
        Label4.Visible = False
        '
        Dta.MinimumCapacity = 1
        Dta.Columns.Add(ss1, GetType(String))
        Dta.Columns.Add(ss3, GetType(String))
        '
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        DRX(0) = Str(0)
        DRX(1) = Str(0)
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub BDatStore()
        '-----------------------------------------------------------------------------------------------------
        Dim i, m, k, m1 As Integer

        '----- 現データの更新  --------
        If (Ndata > 0) Then
            ' Edited rows go back to table positions KDset(i), read from grid row i - 1. A
            ' negative node number is stored as typed and removed by the compaction further down.
            For i = 1 To Ndata
                k = i - 1
                m = KDset(i)
                ElMa2DCom.Nrest(m) = Val(Dtx.Rows(k).Item(1))
                ElMa2DCom.Jrest(m) = Val(Dtx.Rows(k).Item(2))
                ElMa2DCom.Vrest(m) = Val(Dtx.Rows(k).Item(3))
            Next i
        End If
        '------新データの追加 ----------
        Dim Nr1() As Integer           '  節点番号
        Dim Jr1() As Integer           '  拘束区分
        Dim Vr1() As Single            '  変位

        ' Row Ndata is the blank row. Val turns a blank or non-numeric entry into 0, so nothing is
        ' appended unless a positive node number was typed. Example: with Nbound 5 and node 12
        ' typed, the arrays grow to 6 and entry 6 holds node 12.
        m = Val(Dtx.Rows(Ndata).Item(1))
        If (m > 0) Then
            ' ReDim without Preserve clears the array, so the current entries are copied into
            ' temporaries first and copied back afterwards. Entries run from index 1, and index 0
            ' stays unused.
            ReDim Nr1(ElMa2DCom.Nbound)
            ReDim Jr1(ElMa2DCom.Nbound)
            ReDim Vr1(ElMa2DCom.Nbound)
            For i = 1 To ElMa2DCom.Nbound
                Nr1(i) = ElMa2DCom.Nrest(i)
                Jr1(i) = ElMa2DCom.Jrest(i)
                Vr1(i) = ElMa2DCom.Vrest(i)
            Next i
            '
            m1 = ElMa2DCom.Nbound + 1
            ReDim ElMa2DCom.Nrest(m1)
            ReDim ElMa2DCom.Jrest(m1)
            ReDim ElMa2DCom.Vrest(m1)
            For i = 1 To ElMa2DCom.Nbound
                ElMa2DCom.Nrest(i) = Nr1(i)
                ElMa2DCom.Jrest(i) = Jr1(i)
                ElMa2DCom.Vrest(i) = Vr1(i)
            Next i
            '
            ElMa2DCom.Nrest(m1) = m
            ElMa2DCom.Jrest(m1) = Val(Dtx.Rows(Ndata).Item(2))
            ElMa2DCom.Vrest(m1) = Val(Dtx.Rows(Ndata).Item(3))
            ' Nbound and Nboundb are always set to the same count.
            ElMa2DCom.Nbound = m1
            ElMa2DCom.Nboundb = m1
        End If
        '-------  要素節点に無いものを消す --------
        m = 0
        ' Entries with a negative node are dropped, and entries with node 0 or above are kept.
        ' Example: Nbound 4 with node -1 at entry 2 gives m = 3, and entries 1, 3 and 4 move to
        ' slots 1..3 in their original order.
        For i = 1 To ElMa2DCom.Nbound
            If (ElMa2DCom.Nrest(i) >= 0) Then
                m = m + 1
            End If
        Next i
        If (m < ElMa2DCom.Nbound) Then
            '
            ReDim Nr1(ElMa2DCom.Nbound)
            ReDim Jr1(ElMa2DCom.Nbound)
            ReDim Vr1(ElMa2DCom.Nbound)
            For i = 1 To ElMa2DCom.Nbound
                Nr1(i) = ElMa2DCom.Nrest(i)
                Jr1(i) = ElMa2DCom.Jrest(i)
                Vr1(i) = ElMa2DCom.Vrest(i)
            Next i
            '
            ReDim ElMa2DCom.Nrest(m)
            ReDim ElMa2DCom.Jrest(m)
            ReDim ElMa2DCom.Vrest(m)
            '
            m = 0
            For i = 1 To ElMa2DCom.Nbound
                If (Nr1(i) >= 0) Then
                    m = m + 1
                    ElMa2DCom.Nrest(m) = Nr1(i)
                    ElMa2DCom.Jrest(m) = Jr1(i)
                    ElMa2DCom.Vrest(m) = Vr1(i)
                End If
            Next i
            ElMa2DCom.Nbound = m
            ElMa2DCom.Nboundb = m
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub BDatStoreS(kind As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim i, m, j1, m1, kZ As Integer
        Dim VB As Single
        '-------------  Add data to Boundary table --------
        If (kind = 0) Then
            ' kind 0 adds entries. Row 0 holds the constraint flag in column 0 and the value in
            ' column 1, and these are shared by every flagged node.
            j1 = Val(Dtx.Rows(0).Item(0))
            VB = Val(Dtx.Rows(0).Item(1))
            m1 = ElMa2DCom.Nbound
            ' Flagged nodes are counted first so the arrays are resized only once. Example: Nbound
            ' 3 with 2 flagged nodes gives a new size of 5.
            For i = 1 To ElMa2DCom.Npoint
                If (ElMa2DCom.KAppPoint(i) > 0) Then
                    m1 = m1 + 1
                End If
            Next i
            '
            Dim Nr1(ElMa2DCom.Nbound) As Integer           '  節点番号
            Dim Jr1(ElMa2DCom.Nbound) As Integer           '  拘束区分
            Dim Vr1(ElMa2DCom.Nbound) As Single            '  変位
            For i = 1 To ElMa2DCom.Nbound
                Nr1(i) = ElMa2DCom.Nrest(i)
                Jr1(i) = ElMa2DCom.Jrest(i)
                Vr1(i) = ElMa2DCom.Vrest(i)
            Next i
            ReDim ElMa2DCom.Nrest(m1)
            ReDim ElMa2DCom.Jrest(m1)
            ReDim ElMa2DCom.Vrest(m1)
            For i = 1 To ElMa2DCom.Nbound
                ElMa2DCom.Nrest(i) = Nr1(i)
                ElMa2DCom.Jrest(i) = Jr1(i)
                ElMa2DCom.Vrest(i) = Vr1(i)
            Next i
            '
            m1 = ElMa2DCom.Nbound
            ' Flagged nodes are appended in ascending node order after the existing entries, each
            ' with the same flag and value. A node that is already constrained gets a second entry
            ' at this point.
            For i = 1 To ElMa2DCom.Npoint
                If (ElMa2DCom.KAppPoint(i) > 0) Then
                    m1 = m1 + 1
                    ElMa2DCom.Nrest(m1) = i
                    ElMa2DCom.Jrest(m1) = j1
                    ElMa2DCom.Vrest(m1) = VB
                End If
            Next i
            ElMa2DCom.Nbound = m1
            ElMa2DCom.Nboundb = m1
            '
            Call ElMa2DCom.BoundDupCheck(kZ)
            Exit Sub
        End If
        '-------------  Remove data from Boundary table  --------
        For i = 1 To ElMa2DCom.Npoint
            If (ElMa2DCom.KAppPoint(i) > 0) Then
                For m = 1 To ElMa2DCom.Nbound
                    If (i = ElMa2DCom.Nrest(m)) Then
                        ElMa2DCom.Nrest(m) = 0
                    End If
                Next m
            End If
        Next i
        '
        m1 = 0
        For i = 1 To ElMa2DCom.Nbound
            If (ElMa2DCom.Nrest(i) > 0) Then
                m1 = m1 + 1
                ElMa2DCom.Nrest(m1) = ElMa2DCom.Nrest(i)
                ElMa2DCom.Jrest(m1) = ElMa2DCom.Jrest(i)
                ElMa2DCom.Vrest(m1) = ElMa2DCom.Vrest(i)
            End If
        Next i
        ElMa2DCom.Nbound = m1
        ElMa2DCom.Nboundb = m1

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub BsetCheck()
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, m As Integer
        ' Two passes over the constraint table: the first counts the matches and the second
        ' records their indices. The GoTo leaves the slot loop at the first matching node, so an
        ' entry is counted once even if its node fills several of the picked element's 8 node
        ' slots.
        m = 0
        If (ElMa2DCom.Nbound > 0) Then
            For i = 1 To ElMa2DCom.Nbound
                For j = 1 To 8
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.Nrest(i)) Then
                        m = m + 1
                        GoTo BCont
                    End If
                Next j
BCont:
            Next i
        End If
        Ndata = m
        If (Ndata > 0) Then
            ' KDset is resized only when there are matches. With none, Ndata is 0 and the display
            ' shows only the blank row.
            ReDim KDset(Ndata)
            m = 0
            For i = 1 To ElMa2DCom.Nbound
                For j = 1 To 8
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.Nrest(i)) Then
                        m = m + 1
                        KDset(m) = i
                        GoTo BCont1
                    End If
                Next j
BCont1:
            Next i
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub EDatDisp()
        '-----------------------------------------------------------------------------------------------------
        Dim s3, ss As String
        Dim i, j, m As Integer
        Dim Dta As New DataTable    '  表示データ
        '
        s3 = ""
        ' Shows a single row holding the picked element's number and its material number. A stored
        ' material of 0 is shown as 1.
        Label1.Text = "要素データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label5.Text = ""
        Label4.Visible = False
        '
        Dta.MinimumCapacity = ElMa2DCom.Nelem
        Dta.Columns.Add("要素番号", GetType(String))
        Dta.Columns.Add("材料番号", GetType(String))
        '
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        m = ElMa2DCom.KmouseElem
        For j = 0 To 1
            Select Case j
                Case 0
                    s3 = Str(m)
                Case 1
                    i = ElMa2DCom.NumMat(m)
                    ' A material number of 0 is displayed as 1, so accepting the dialog unchanged
                    ' stores material 1 for the element.
                    If (i = 0) Then
                        i = 1
                    End If
                    s3 = Str(i)
            End Select
            DRX(j) = s3
        Next j
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub EDatDispS()
        '-----------------------------------------------------------------------------------------------------
        Dim Dta As New DataTable    '  表示データ
        '
        Label1.Text = "要素データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label5.Text = ""
        Label4.Visible = False
        '
        Dta.MinimumCapacity = 1
        Dta.Columns.Add("材料番号", GetType(String))
        '
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        DRX(0) = Str(0)
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub EDatStore(ByRef kh As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim m, mat, m1 As Integer

        '----- 現データの更新  --------
        m = ElMa2DCom.KmouseElem
        ' Only column 1 is read. The element number in column 0 is display-only, and m always
        ' comes from KmouseElem.
        mat = Val(Dtx.Rows(0).Item(1))
        ' As in EDatStoreS, material 0 (also from blank or non-numeric input) is refused and kh =
        ' -1 keeps the dialog open.
        kh = 0
        If (mat = 0) Then
            MsgBox("材料番号が間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
            kh = -1
            Return
        End If
        ElMa2DCom.NumMat(m) = mat
        ' A material number above Nmat grows the material tables to that number through MDatSet2.
        ' Example: Nmat 3 and mat 5 keep rows 1..3 and add rows 4 and 5 holding zeros.
        If (ElMa2DCom.NumMat(m) > ElMa2DCom.Nmat) Then
            m1 = ElMa2DCom.NumMat(m)
            Call MDatSet2(ElMa2DCom.Mprop, ElMa2DCom.Nmat, m1)
            ElMa2DCom.Nmat = m1
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub EDatStoreS(ByRef kh As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim i, mat As Integer

        '-------------  Add data to Material table --------
        mat = Val(Dtx.Rows(0).Item(0))
        kh = 0
        If (mat = 0) Then
            MsgBox("材料番号が間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
            kh = -1
            Return
        End If
        ' Every flagged element gets the material. The loop also restores every element's
        ' KdrawElem flag from KdrawElemOld, flagged or not, which undoes the selection once the
        ' value is applied.
        For i = 1 To ElMa2DCom.Nelem
            If (ElMa2DCom.KdrawElem(i) > 0) Then
                ElMa2DCom.NumMat(i) = mat
            End If
            ElMa2DCom.KdrawElem(i) = ElMa2DCom.KdrawElemOld(i)
        Next i
        ' Same growth as in EDatStore, so a new material number gets zero-filled property rows.
        If (mat > ElMa2DCom.Nmat) Then
            Call MDatSet2(ElMa2DCom.Mprop, ElMa2DCom.Nmat, mat)
            ElMa2DCom.Nmat = mat
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub FDatDisp()
        '-----------------------------------------------------------------------------------------------------
        Dim ss As String
        Dim i, m As Integer
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        If (ElMa2DCom.KindField = 0) Then
            ss = "電荷"
            Label1.Text = "節点電荷の入力"
            Label2.Text = ""
        Else
            If (ElMa2DCom.Ntype = 2) Then
                ss = "電流Ｉz"
                Label1.Text = "節点電流Ｉzの入力"
                Label2.Text = "Ｉz：面に垂直方向(Z軸方向)の電流値"
            Else
                ss = "電流Ｉp"
                Label1.Text = "節点電流Ｉpの入力"
                Label2.Text = "Ｉp：面に垂直方向(Z軸左周り円周方向)の電流値"
            End If
        End If
        Label5.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Label4.Visible = True
        '
        Dta.MinimumCapacity = Ndata + 1
        Dta.Columns.Add("負荷番号", GetType(String))
        Dta.Columns.Add("節点番号", GetType(String))
        Dta.Columns.Add(ss, GetType(String))
        '
        If (Ndata > 0) Then
            For i = 1 To Ndata
                Dim DR = Dta.NewRow()
                'データテーブルの行を作成する
                m = KDset(i)
                DR(0) = Str(m)
                DR(1) = ElMa2DCom.KelecP(m)
                DR(2) = ElMa2DCom.QelecP(m)
                Dta.Rows.Add(DR)
            Next i
        End If
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        ' The blank row is numbered NelecP + 1, the index it receives if FDatStore appends it.
        m = ElMa2DCom.NelecP + 1
        DRX(0) = Str(m)
        DRX(1) = Str(0)
        DRX(2) = Str(0)
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub FDatDispS()
        '-----------------------------------------------------------------------------------------------------
        Dim ss As String
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        If (ElMa2DCom.KindField = 0) Then
            ss = "電荷"
            Label1.Text = "節点電荷の入力"
            Label2.Text = ""
        Else
            If (ElMa2DCom.Ntype = 2) Then
                ss = "電流Ｉz"
                Label1.Text = "節点電流Ｉzの入力"
                Label2.Text = "Ｉz：面に垂直方向(Z軸方向)の電流値"
            Else
                ss = "電流Ｉp"
                Label1.Text = "節点電流Ｉpの入力"
                Label2.Text = "Ｉp：面に垂直方向(Z軸左周り円周方向)の電流値"
            End If
        End If
        '-----
        Label5.Text = ""
        Label3.Text = ""
        Label4.Visible = False
        '
        Dta.MinimumCapacity = 1
        Dta.Columns.Add(ss, GetType(String))
        '
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        DRX(0) = Str(0)
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub FDatStore()
        '-----------------------------------------------------------------------------------------------------
        Dim i, m, k, m1 As Integer

        '----- 現データの更新  --------
        If (Ndata > 0) Then
            ' Edited rows go back to load-table positions KDset(i), read from grid row i - 1. A
            ' negative node number is kept until the compaction below removes it.
            For i = 1 To Ndata
                k = i - 1
                m = KDset(i)
                ElMa2DCom.KelecP(m) = Val(Dtx.Rows(k).Item(1))
                ElMa2DCom.QelecP(m) = Val(Dtx.Rows(k).Item(2))
            Next i
        End If
        '------新データの追加 ----------
        Dim Nr1() As Integer           '  節点番号
        Dim Qr1() As Single            '  拘束区分

        ' The blank row is appended only when its node number parses as positive. The copy-out and
        ' copy-back are needed because ReDim clears KelecP and QelecP.
        m = Val(Dtx.Rows(Ndata).Item(1))
        If (m > 0) Then
            ReDim Nr1(ElMa2DCom.NelecP)
            ReDim Qr1(ElMa2DCom.NelecP)
            For i = 1 To ElMa2DCom.NelecP
                Nr1(i) = ElMa2DCom.KelecP(i)
                Qr1(i) = ElMa2DCom.QelecP(i)
            Next i
            '
            m1 = ElMa2DCom.NelecP + 1
            ReDim ElMa2DCom.KelecP(m1)
            ReDim ElMa2DCom.QelecP(m1)
            For i = 1 To ElMa2DCom.NelecP
                ElMa2DCom.KelecP(i) = Nr1(i)
                ElMa2DCom.QelecP(i) = Qr1(i)
            Next i
            '
            ElMa2DCom.KelecP(i) = m
            ElMa2DCom.QelecP(i) = Val(Dtx.Rows(Ndata).Item(2))
            ElMa2DCom.NelecP = m1
            ElMa2DCom.NelecPb = m1
        End If
        '-------  要素節点に無いものを消す --------
        m = 0
        ' Loads with a negative node number are dropped, and the survivors keep their order.
        ' Example: nodes 3, -1, 7 become 3, 7 with NelecP 2.
        For i = 1 To ElMa2DCom.NelecP
            If (ElMa2DCom.KelecP(i) >= 0) Then
                m = m + 1
            End If
        Next i
        If (m < ElMa2DCom.NelecP) Then
            '
            ReDim Nr1(ElMa2DCom.NelecP)
            ReDim Qr1(ElMa2DCom.NelecP)
            For i = 1 To ElMa2DCom.NelecP
                Nr1(i) = ElMa2DCom.KelecP(i)
                Qr1(i) = ElMa2DCom.QelecP(i)
            Next i
            '
            ReDim ElMa2DCom.KelecP(m)
            ReDim ElMa2DCom.QelecP(m)
            '
            m = 0
            For i = 1 To ElMa2DCom.NelecP
                If (Nr1(i) >= 0) Then
                    m = m + 1
                    ElMa2DCom.KelecP(m) = Nr1(i)
                    ElMa2DCom.QelecP(m) = Qr1(i)
                End If
            Next i
            ElMa2DCom.NelecP = m
            ElMa2DCom.NelecPb = m
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub FDatStoreS(kind As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim i, m, m1, kZ As Integer
        Dim VB As Single
        '-------------  Add data to load table --------
        If (kind = 0) Then
            ' kind 0 adds loads. Row 0 column 0 is the single load value applied to every flagged
            ' node.
            VB = Val(Dtx.Rows(0).Item(0))
            m1 = ElMa2DCom.NelecP
            For i = 1 To ElMa2DCom.Npoint
                If (ElMa2DCom.KAppPoint(i) > 0) Then
                    m1 = m1 + 1
                End If
            Next i
            '
            Dim Nr1(ElMa2DCom.NelecP) As Integer           '  節点番号
            Dim Qr1(ElMa2DCom.NelecP) As Single            '  電荷
            For i = 1 To ElMa2DCom.NelecP
                Nr1(i) = ElMa2DCom.KelecP(i)
                Qr1(i) = ElMa2DCom.QelecP(i)
            Next i
            ReDim ElMa2DCom.KelecP(m1)
            ReDim ElMa2DCom.QelecP(m1)
            For i = 1 To ElMa2DCom.NelecP
                ElMa2DCom.KelecP(i) = Nr1(i)
                ElMa2DCom.QelecP(i) = Qr1(i)
            Next i
            'Add Data
            m1 = ElMa2DCom.NelecP
            For i = 1 To ElMa2DCom.Npoint
                If (ElMa2DCom.KAppPoint(i) > 0) Then
                    m1 = m1 + 1
                    ElMa2DCom.KelecP(m1) = i
                    ElMa2DCom.QelecP(m1) = VB
                End If
            Next i
            ElMa2DCom.NelecP = m1
            ElMa2DCom.NelecPb = m1
            '
            Call ElMa2DCom.FDatDupCheck(kZ)
            Exit Sub
        End If
        '-------------  Remove data from load table  --------
        For i = 1 To ElMa2DCom.Npoint
            If (ElMa2DCom.KAppPoint(i) > 0) Then
                For m = 1 To ElMa2DCom.NelecP
                    If (i = ElMa2DCom.KelecP(m)) Then
                        ElMa2DCom.KelecP(m) = 0
                    End If
                Next m
            End If
        Next i
        '
        m1 = 0
        For i = 1 To ElMa2DCom.NelecP
            If (ElMa2DCom.KelecP(i) > 0) Then
                m1 = m1 + 1
                ElMa2DCom.KelecP(m1) = ElMa2DCom.KelecP(i)
                ElMa2DCom.QelecP(m1) = ElMa2DCom.QelecP(i)
            End If
        Next i
        ElMa2DCom.NelecP = m1
        ElMa2DCom.NelecPb = m1

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub FSetCheck()
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, m As Integer
        ' Same two-pass scheme as BsetCheck, applied to the load table. Each load is matched
        ' against all 8 node slots of the picked element and counted once.
        m = 0
        If (ElMa2DCom.NelecP > 0) Then
            For i = 1 To ElMa2DCom.NelecP
                For j = 1 To 8
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.KelecP(i)) Then
                        m = m + 1
                        GoTo BCont
                    End If
                Next j
BCont:
            Next i
        End If
        Ndata = m
        If (Ndata > 0) Then
            ReDim KDset(Ndata)
            m = 0
            For i = 1 To ElMa2DCom.NelecP
                For j = 1 To 8
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.KelecP(i)) Then
                        m = m + 1
                        KDset(m) = i
                        GoTo BCont1
                    End If
                Next j
BCont1:
            Next i
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub HDatDisp()
        '-----------------------------------------------------------------------------------------------------
        Dim ss, ss1 As String
        Dim i, j, m, n As Integer
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        Select Case ElMa2DCom.KindField
            Case 0
                ss = "電束密度ｑ"
                Label1.Text = "電束固定境界の入力"
                Label2.Text = "電束密度ｑ：流出が正"
            Case 1
                ss = "磁束密度ｑ"
                Label1.Text = "磁束固定境界の入力"
                Label2.Text = "磁束密度ｑ：流出が正"
            Case Else
                Label1.Text = "流束ｑ 固定境界の入力"
                If (ElMa2DCom.Ntype = 2) Then
                    ss = "流束ｑ"
                    ss1 = "流束ｑ（流出が正）：－(1/μ)(∂Ａz/∂ｎ)、"
                    ss1 = ss1 + "  Ａz：面に垂直方向(Z軸方向)の"
                    Label2.Text = ss1 + "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    ss = "流束ｑ"
                    ss1 = "流束ｑ（流出が正）：－(1/μ)(∂Ａp/∂ｎ)、"
                    ss1 = ss1 + "  Ａp：面に垂直方向(Z軸左周り円周方向)の"
                    Label2.Text = ss1 + "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        ' Label5 asks for a side's three nodes in the order met when walking along it with the
        ' body on the left.
        Label5.Text = "辺の３節点は物体を左側に見て進む順に入力"
        Label3.Text = "辺節点1 に-1を入力すると、その行を削除・前詰めします。"
        Label4.Visible = True
        '
        Dta.MinimumCapacity = Ndata + 1
        Dta.Columns.Add("番号", GetType(String))
        Dta.Columns.Add("辺節点1", GetType(String))
        Dta.Columns.Add("辺節点2", GetType(String))
        Dta.Columns.Add("辺節点3", GetType(String))
        Dta.Columns.Add(ss, GetType(String))
        '
        If (Ndata > 0) Then
            For j = 1 To Ndata
                i = KDset(j)
                Dim DR = Dta.NewRow()
                'データテーブルの行を作成する
                DR(0) = Str(i)
                ' Kpflux(i, 1..3) holds a side's three nodes, and Pnorm(i) holds its flux value.
                For m = 1 To 3
                    DR(m) = Str(ElMa2DCom.Kpflux(i, m))
                Next m
                DR(4) = Str(ElMa2DCom.Pnorm(i))
                Dta.Rows.Add(DR)
            Next j
        End If
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        ' The blank row is numbered Nflux + 1 and all its other cells start at 0.
        i = ElMa2DCom.Nflux + 1
        For m = 0 To 4
            If (m = 0) Then
                ss1 = Str(i)
            Else
                ss1 = Str(0)
            End If
            DRX(m) = ss1
        Next m
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub HDatDispS()
        '-----------------------------------------------------------------------------------------------------
        Dim ss, ss1 As String
        Dim Dta As New DataTable    '  表示データ
        '
        '  Boundary condition
        '
        Select Case ElMa2DCom.KindField
            Case 0
                ss = "電束密度ｑ"
                Label1.Text = "電束固定境界の入力"
                Label2.Text = "電束密度ｑ：流出が正"
            Case 1
                ss = "磁束密度ｑ"
                Label1.Text = "磁束固定境界の入力"
                Label2.Text = "磁束密度ｑ：流出が正"
            Case Else
                Label1.Text = "流束ｑ 固定境界の入力"
                If (ElMa2DCom.Ntype = 2) Then
                    ss = "流束ｑ"
                    ss1 = "流束ｑ（流出が正）：－(1/μ)(∂Ａz/∂ｎ)、"
                    ss1 = ss1 + "  Ａz：面に垂直方向(Z軸方向)の"
                    Label2.Text = ss1 + "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    ss = "流束ｑ"
                    ss1 = "流束ｑ（流出が正）：－(1/μ)(∂Ａp/∂ｎ)、"
                    ss1 = ss1 + "  Ａp：面に垂直方向(Z軸左周り円周方向)の"
                    Label2.Text = ss1 + "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        '
        Label5.Text = ""
        Label3.Text = ""
        Label4.Visible = False
        '
        Dta.MinimumCapacity = 1
        Dta.Columns.Add(ss, GetType(String))
        '
        '----- １行追加 -------
        Dim DRX = Dta.NewRow()
        DRX(0) = Str(0)
        Dta.Rows.Add(DRX)
        '
        Dtx = Dta
        DataGrid1.DataSource = Dtx

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub HDatStore()
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, m, k, n, m1 As Integer

        '----- 現データの更新  --------
        If (Ndata > 0) Then
            ' Rows go back to flux-table positions KDset(i), read from grid row i - 1. A side
            ' whose first node is negative is removed by the compaction below.
            For i = 1 To Ndata
                k = i - 1
                m = KDset(i)
                For j = 1 To 3
                    ElMa2DCom.Kpflux(m, j) = Val(Dtx.Rows(k).Item(j))
                Next j
                If (ElMa2DCom.Kpflux(m, 1) >= 0) Then
                    n = n + 1
                End If
                ElMa2DCom.Pnorm(m) = Val(Dtx.Rows(k).Item(4))
            Next i
        End If
        '------新データの追加 ----------
        Dim Kp1(,) As Integer             '  辺の節点番号(3)
        Dim Pn1() As Single                '  法線面

        ' A new side is appended only when its first node parses as positive. Nodes 2 and 3 and
        ' the value are taken as typed, including 0.
        m = Val(Dtx.Rows(Ndata).Item(1))
        If (m > 0) Then
            ' ReDim of the two-dimensional Kpflux clears it too, so both the side nodes and the
            ' values are staged in Kp1 and Pn1.
            ReDim Kp1(ElMa2DCom.Nflux, 3)
            ReDim Pn1(ElMa2DCom.Nflux)
            For i = 1 To ElMa2DCom.Nflux
                For j = 1 To 3
                    Kp1(i, j) = ElMa2DCom.Kpflux(i, j)
                Next j
                Pn1(i) = ElMa2DCom.Pnorm(i)
            Next i
            '
            m1 = ElMa2DCom.Nflux + 1
            ReDim ElMa2DCom.Kpflux(m1, 3)
            ReDim ElMa2DCom.Pnorm(m1)
            For i = 1 To ElMa2DCom.Nflux
                For j = 1 To 3
                    ElMa2DCom.Kpflux(i, j) = Kp1(i, j)
                Next j
                ElMa2DCom.Pnorm(i) = Pn1(i)
            Next i
            '
            For j = 1 To 3
                ElMa2DCom.Kpflux(m1, j) = Val(Dtx.Rows(Ndata).Item(j))
            Next j
            ElMa2DCom.Pnorm(m1) = Val(Dtx.Rows(Ndata).Item(4))
            ElMa2DCom.Nflux = m1
            ElMa2DCom.Nfluxb = m1
        End If
        '-------  要素節点に無いものを消す --------
        m = 0
        ' A side is kept when its first node is 0 or above. The survivors move to the front in
        ' order, and Kpflux and Pnorm are resized to the new count.
        For i = 1 To ElMa2DCom.Nflux
            If (ElMa2DCom.Kpflux(i, 1) >= 0) Then
                m = m + 1
            End If
        Next i
        If (m < ElMa2DCom.Nflux) Then
            '-------  change
            ReDim Kp1(ElMa2DCom.Nflux, 3)
            ReDim Pn1(ElMa2DCom.Nflux)
            For i = 1 To ElMa2DCom.Nflux
                For j = 1 To 3
                    Kp1(i, j) = ElMa2DCom.Kpflux(i, j)
                Next j
                Pn1(i) = ElMa2DCom.Pnorm(i)
            Next i
            '
            ReDim ElMa2DCom.Kpflux(m, 3)
            ReDim ElMa2DCom.Pnorm(m)
            m = 0
            For i = 1 To ElMa2DCom.Nflux
                If (Kp1(i, 1) >= 0) Then
                    m = m + 1
                    For j = 1 To 3
                        ElMa2DCom.Kpflux(m, j) = Kp1(i, j)
                    Next j
                    ElMa2DCom.Pnorm(m) = Pn1(i)
                End If
            Next i
            ElMa2DCom.Nfluxb = m
            ElMa2DCom.Nflux = m

        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub HDatStoreS(kind As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, k, m, k2, m1, kZ As Integer
        Dim PNv As Single
        Dim ksid(3) As Integer
        '-------------  Add data to Flux table --------
        If (kind = 0) Then
            ' kind 0 adds sides. Row 0 column 0 is the flux value shared by every flagged side.
            PNv = Val(Dtx.Rows(0).Item(0))
            '
            '  Set k as number of melement side which is boundary
            '
            m1 = ElMa2DCom.Nflux
            ' Flagged sides are counted across all elements, using up to 4 sides per element from
            ' KAppSide(i, 1..4), so the arrays are resized once.
            For i = 1 To ElMa2DCom.Nelem
                For j = 1 To 4  ' Master element 
                    If (ElMa2DCom.KAppSide(i, j) > 0) Then
                        m1 = m1 + 1
                    End If
                Next j
            Next i
            Dim Kp1(ElMa2DCom.Nflux, 3) As Integer          '  辺の節点番号(3)
            Dim Pn1(ElMa2DCom.Nflux) As Single              '  流れ
            For i = 1 To ElMa2DCom.Nflux
                For j = 1 To 3
                    Kp1(i, j) = ElMa2DCom.Kpflux(i, j)
                Next j
                Pn1(i) = ElMa2DCom.Pnorm(i)
            Next i
            ReDim ElMa2DCom.Kpflux(m1, 3)
            ReDim ElMa2DCom.Pnorm(m1)
            For i = 1 To ElMa2DCom.Nflux
                For j = 1 To 3
                    ElMa2DCom.Kpflux(i, j) = Kp1(i, j)
                Next j
                ElMa2DCom.Pnorm(i) = Pn1(i)
            Next i
            'Add Data
            m1 = ElMa2DCom.Nflux
            For i = 1 To ElMa2DCom.Nelem
                For j = 1 To 4  ' Master element 
                    If (ElMa2DCom.KAppSide(i, j) > 0) Then
                        m1 = m1 + 1
                        ' Side j of element i uses node slots 2j-1, 2j and 2j+1, with slot 9
                        ' wrapping to 1. Example: j = 2 gives slots 3, 4, 5 and j = 4 gives slots
                        ' 7, 8, 1. The nodes keep the element's own slot order.
                        k2 = 2 * j - 1
                        ElMa2DCom.Kpflux(m1, 1) = ElMa2DCom.NNelem(i, k2)
                        ElMa2DCom.Kpflux(m1, 2) = ElMa2DCom.NNelem(i, k2 + 1)
                        k2 = k2 + 2
                        If (k2 > 8) Then
                            k2 = 1
                        End If
                        ElMa2DCom.Kpflux(m1, 3) = ElMa2DCom.NNelem(i, k2)
                        ElMa2DCom.Pnorm(m1) = PNv
                        '
                    End If
                Next j
            Next i
            ElMa2DCom.Nflux = m1
            ElMa2DCom.Nfluxb = m1
            '
            Call ElMa2DCom.FluxDupCheck(kZ)

            Exit Sub
        End If
        '-------------  Remove data from Boundary table  --------
        '
        '  Set k as number of melement side which is boundary
        '
        For i = 1 To ElMa2DCom.Nelem
            For j = 1 To 4  ' Master element 
                If (ElMa2DCom.KAppSide(i, j) > 0) Then
                    k2 = 2 * j - 1
                    ksid(1) = ElMa2DCom.NNelem(i, k2)
                    k2 = k2 + 1
                    ksid(2) = ElMa2DCom.NNelem(i, k2)
                    k2 = k2 + 1
                    If (k2 > 8) Then
                        k2 = 1
                    End If
                    ksid(3) = ElMa2DCom.NNelem(i, k2)
                    '
                    '  Check for matching
                    '
                    For k = 1 To ElMa2DCom.Nflux
                        m = 0
                        For m1 = 1 To 3
                            If (ksid(m1) <> ElMa2DCom.Kpflux(k, m1)) Then
                                m = 1
                                Exit For
                            End If
                        Next m1
                        If (m = 0) Then
                            ElMa2DCom.Kpflux(k, 2) = 0
                        End If
                    Next k
                End If
            Next j
        Next i
        'Remove Data
        m1 = 0
        ' Entries whose middle node is still positive are compacted in place. Only Nflux shrinks,
        ' and the array length stays the same.
        For i = 1 To ElMa2DCom.Nflux
            If (ElMa2DCom.Kpflux(i, 2) > 0) Then
                m1 = m1 + 1
                For j = 1 To 3
                    ElMa2DCom.Kpflux(m1, j) = ElMa2DCom.Kpflux(i, j)
                Next j
                ElMa2DCom.Pnorm(m1) = ElMa2DCom.Pnorm(i)
            End If
        Next i
        ElMa2DCom.Nfluxb = m1
        ElMa2DCom.Nflux = m1

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub HsetCheck()
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, m As Integer

        ' A side belongs to the picked element when its middle node equals one of the element's
        ' even node slots 2, 4, 6 or 8. These are the slots HDatStoreS takes middle nodes from.
        ' Each side is counted once, and a second pass records the indices in KDset.
        m = 0
        If (ElMa2DCom.Nflux > 0) Then
            For i = 1 To ElMa2DCom.Nflux
                For j = 2 To 8 Step 2
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.Kpflux(i, 2)) Then
                        m = m + 1
                        GoTo BCont
                    End If
                Next j
BCont:
            Next i
        End If
        Ndata = m
        If (Ndata > 0) Then
            ReDim KDset(Ndata)
            m = 0
            For i = 1 To ElMa2DCom.Nflux
                For j = 2 To 8 Step 2
                    If (ElMa2DCom.NNelem(ElMa2DCom.KmouseElem, j) = ElMa2DCom.Kpflux(i, 2)) Then
                        m = m + 1
                        KDset(m) = i
                        GoTo BCont1
                    End If
                Next j
BCont1:
            Next i
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub MDatSet2(mpropb As Integer, nm1 As Integer, nm2 As Integer)
        '-----------------------------------------------------------------------------------------------------
        Dim i, j, m, mdiv As Integer
        ' Grows the material tables from nm1 to nm2 rows, keeping rows 1..nm1. The new rows are
        ' zero because ReDim without Preserve clears the arrays, which is why everything is staged
        ' in temporaries first. The mpropb argument is the number of property columns.
        Dim DataMat1(,) As Single               '  節点データ
        Dim NMdiv1() As Integer                 '  節点データ
        Dim Rmyu1(,) As Single                  '  節点データ
        Dim BMat1(,) As Single                  '  節点データ

        ' The staging arrays are sized to the old material count. All callers pass nm2 greater
        ' than nm1.
        ReDim DataMat1(nm1, mpropb)
        ReDim NMdiv1(nm1)
        '
        For i = 1 To nm1
            For j = 1 To mpropb
                DataMat1(i, j) = ElMa2DCom.DataMat(i, j)
            Next j
        Next i
        '
        ReDim ElMa2DCom.DataMat(nm2, mpropb)
        '
        For i = 1 To nm1
            For j = 1 To mpropb
                ElMa2DCom.DataMat(i, j) = DataMat1(i, j)
            Next j
        Next i
        '
        If ((ElMa2DCom.KindField = 1) Or (ElMa2DCom.KindField = 2)) Then   ' for magnetic field
            ' mdiv becomes the largest NMdiv among the existing materials, and never less than 1.
            ' It sets the second dimension, so columns 0..mdiv are available.
            mdiv = 1
            For i = 1 To nm1
                NMdiv1(i) = ElMa2DCom.NMdiv(i)
                If (ElMa2DCom.NMdiv(i) > mdiv) Then
                    mdiv = ElMa2DCom.NMdiv(i)
                End If
            Next i
            ReDim Rmyu1(nm1, mdiv)
            ReDim BMat1(nm1, mdiv)
            '
            For i = 1 To nm1
                m = ElMa2DCom.NMdiv(i)
                For j = 0 To m
                    Rmyu1(i, j) = ElMa2DCom.Rmyu(i, j)
                    BMat1(i, j) = ElMa2DCom.BMat(i, j)
                Next j
            Next i
            '
            ReDim ElMa2DCom.NMdiv(nm2)
            ' NMdivMax is reset to that maximum, and the new materials' NMdiv entries start at 0.
            ElMa2DCom.NMdivMax = mdiv
            ReDim ElMa2DCom.Rmyu(nm2, ElMa2DCom.NMdivMax)
            ReDim ElMa2DCom.BMat(nm2, ElMa2DCom.NMdivMax)
            For i = 1 To nm1
                ElMa2DCom.NMdiv(i) = NMdiv1(i)
                m = ElMa2DCom.NMdiv(i)
                For j = 0 To m
                    ElMa2DCom.Rmyu(i, j) = Rmyu1(i, j)
                    ElMa2DCom.BMat(i, j) = BMat1(i, j)
                Next j
            Next i
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '-----------------------------------------------------------------------------------------------------

        If (ElMa2DCom.KDrawDatMod = 0) Then
            Dim kh As Integer
            Select Case ElMa2DCom.KmouseDset
                Case 1
                    Call EDatStore(kh)
                    If (kh < 0) Then
                        Exit Sub
                    End If
                Case 2
                    Call BDatStore()
                Case 3
                    Call HDatStore()
                Case 4
                    Call FDatStore()
            End Select
        Else
            Dim kh As Integer
            Select Case ElMa2DCom.KmouseDset
                Case 1
                    Call EDatStoreS(kh)
                    If (kh < 0) Then
                        Exit Sub
                    End If
                Case 2
                    Call BDatStoreS(0)
                Case 3
                    Call HDatStoreS(0)
                Case 4
                    Call FDatStoreS(0)
            End Select
        End If
        ' KmouseDchange = 1 is set only after a successful store, just before the form closes.
        MsgBox("データ変更を終了しました。", MsgBoxStyle.OkOnly, "処理終了")
        ElMa2DCom.KmouseDchange = 1
        Close()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '-----------------------------------------------------------------------------------------------------
        If (ElMa2DCom.KDrawDatMod > 0) Then
            Select Case ElMa2DCom.KmouseDset
                Case 1
                    Dim i As Integer
                    For i = 1 To ElMa2DCom.Nelem
                        ElMa2DCom.KdrawElem(i) = ElMa2DCom.KdrawElemOld(i)
                    Next i
            End Select
        End If
        Close()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Sub ElMa2DDraw2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '-----------------------------------------------------------------------------------------------------
        If (ElMa2DCom.KDrawDatMod = 0) Then
            Select Case ElMa2DCom.KmouseDset
                Case 1
                    Call EDatDisp()
                Case 2
                    Call BsetCheck()    '  BDatDisp　を呼ぶ前にｾｯﾄする
                    Call BDatDisp()
                Case 3
                    Call HsetCheck()    '  HDatDisp　を呼ぶ前にｾｯﾄする
                    Call HDatDisp()
                Case 4
                    Call FSetCheck()    '  FDatDisp　を呼ぶ前にｾｯﾄする
                    Call FDatDisp()
            End Select
            '
            Button3.Enabled = False
            Button3.Visible = False
        Else
            Select Case ElMa2DCom.KmouseDset
                Case 1
                    Call EDatDispS()
                    Button3.Enabled = False
                    Button3.Visible = False
                Case 2
                    Call BDatDispS()
                Case 3
                    Call HDatDispS()
                Case 4
                    Call FDatDispS()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Any mouse release over the grid sets KdataChange to 1, whether or not a cell value actually
    ''' changed.
    ''' </summary>
    Private Sub DataGrid1_MouseUp1(sender As Object, e As MouseEventArgs) Handles DataGrid1.MouseUp
        '-----------------------------------------------------------------------------------------------------

        ElMa2DCom.KdataChange = 1

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Calls the kind-1 path of each multi-select store, which removes entries for the flagged
        ' nodes or sides. Material input has no removal case here.
        Select Case ElMa2DCom.KmouseDset
            Case 2
                Call BDatStoreS(1)
            Case 3
                Call HDatStoreS(1)
            Case 4
                Call FDatStoreS(1)
        End Select
        MsgBox("データ変更を終了しました。", MsgBoxStyle.OkOnly, "処理終了")
        ElMa2DCom.KmouseDchange = 1
        Close()
    End Sub

    Private Sub DataGrid1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGrid1.DataBindingComplete
        ' Columns are fitted to their contents once the table is bound (sizing them while the
        ' columns are added fails under Mono).
        DataGrid1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
    End Sub
End Class
