' Lets the user edit the model arrays of a field analysis one table at a time: element data, node
' data, material data or permeability segment counts, fixed-value constraints, flux boundaries and
' point loads, numbered as stages 0 to 5 in KStage. For each stage a Disp routine turns the arrays
' into a string DataTable bound to DataGrid1, and a matching Store routine parses the bound table
' back with Val, dropping rows marked -1 where the stage allows it. The Set button stores the
' current table if it was touched, moves to the next stage that has data and, after stage 5, opens
' the next form and closes this one. Paste, undo of the last paste, bulk fill and copy all work on
' the arrays between a Store and a Disp, so the bound table and the arrays must hold the same rows
' whenever one of them runs.
Option Explicit On
Option Strict Off

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math

Public Class ElMa2DDat2
    ''' <summary>
    ''' Snapshot of the bound table taken by PasteTreat just before it pastes, indexed (column, row)
    ''' with rows from 0 and data columns from 1; CancelTreat writes it back into the arrays. Column
    ''' 0, the row number, is never filled.
    ''' </summary>
    Private DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum are the row and column a redisplay scrolls to and that paste and undo make
    ''' current; Kchange is nonzero once the grid was touched, so Set stores it; KStageP is the
    ''' stage of the last paste plus one, so 0 means no paste yet.
    ''' </summary>
    Private Inum, Jnum, Kchange, KStageP As Integer
    ''' <summary>
    ''' The table currently bound to DataGrid1. Every Store reads it by row position, so grid row L
    ''' must be entry L+1 of the stage's arrays.
    ''' </summary>
    Private Dtx As System.Data.DataTable = New System.Data.DataTable

    ''' <summary>
    ''' Shows the constraint table (stage 3), one row per entry 1 to Nbound. Headings and labels
    ''' follow KindField and, for kinds other than 0 and 1, Ntype: 2 gives the Az wording, any other
    ''' value the Ap wording.
    ''' </summary>
    Private Sub BDatDisp()
        Dim I As Integer
        Dim CName0, CName2 As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        Select Case KindField   '物理量の種類による場合分け
            Case Is = 0  '静電界の場合
                CName0 = "電位拘束"
                CName2 = "電位値"
                Label1.Text = "電位固定･非固定の節点の入力"
                Label2.Text = ""
            Case Is = 1  '静磁界の場合
                CName0 = "磁位拘束"
                CName2 = "磁位値"
                Label1.Text = "磁位固定･非固定の節点の入力"
                Label2.Text = ""
            Case Else    '準定常場の場合
                If Ntype = 2 Then
                    CName0 = "Ａz拘束"
                    CName2 = "Ａz値"
                    Label1.Text = "Ａz固定･非固定の節点の入力"
                    Label2.Text = "Ａz：面に垂直方向(Z軸方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    CName0 = "Ａp拘束"
                    CName2 = "Ａp値"
                    Label1.Text = "Ａp固定･非固定の節点の入力"
                    Label2.Text = "Ａp：面に垂直方向(Z軸左周り円周方向)のﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        ' Kind 0 leaves a node free and 1 fixes it; a node number of -1 is the deletion mark that
        ' BDatStore acts on.
        Label3.Text = "［拘束区分］0:非固定、1:固定"
        Label4.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Button3.Text = "一括コピー"
        ' Kind 2 offers the bulk button, here labelled for bulk copy, together with copy, paste
        ' and undo.
        ButtonDisp(2)
        '
        '（格納領域を予約）
        Dt.MinimumCapacity = Nbound
        Dt.Columns.Add("固定番号", GetType(String))
        Dt.Columns.Add("節点番号", GetType(String))
        Dt.Columns.Add(CName0, GetType(String))
        Dt.Columns.Add(CName2, GetType(String))
        '
        '節点固定データを書き込む
        For I = 1 To Nbound
            Dim dr As System.Data.DataRow = Dt.NewRow()
            ' Str puts a leading space before non-negative numbers, so cells read " 3"; Val
            ' ignores it when the table is stored.
            dr(0) = Str(I)
            dr(1) = Str(Nrest(I))
            dr(2) = Str(Jrest(I))
            dr(3) = Str(Vrest(I))
            Dt.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()             '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        ' Returns to where the last paste, undo or bulk operation left off; Set resets both to 0.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Reads the constraint table back into Nrest, Jrest and Vrest, then compacts the three arrays
    ''' if any node number is negative. Example: Nbound 4 with row 2 marked -1 gives Ncount 3; rows
    ''' 1, 3 and 4 become entries 1 to 3, and Nbound and Nboundb drop to 3.
    ''' </summary>
    Private Sub BDatStore()
        Dim I, L, Ncount As Integer
        Dim Nbuf(), Jbuf() As Integer
        Dim Vbuf() As Single
        '
        '節点固定データの新規項目を保存
        Ncount = 0
        For I = 1 To Nbound
            L = I - 1
            Nrest(I) = Val(Dtx.Rows(L).Item(1))
            ' Any negative value, not only -1, marks the row for removal.
            If Nrest(I) >= 0 Then Ncount = Ncount + 1
            Jrest(I) = Val(Dtx.Rows(L).Item(2))
            Vrest(I) = Val(Dtx.Rows(L).Item(3))
        Next I
        '
        If Ncount < Nbound Then  '拘束条件の消去がある場合
            ' ReDim without Preserve clears an array, so all entries are copied to buffers first
            ' and copied back afterwards, skipping marked rows and keeping their order.
            ReDim Nbuf(Nbound)
            ReDim Jbuf(Nbound)
            ReDim Vbuf(Nbound)
            For I = 1 To Nbound
                Nbuf(I) = Nrest(I)
                Jbuf(I) = Jrest(I)
                Vbuf(I) = Vrest(I)
            Next I
            ' Index 0 stays unused; if every row was marked, Ncount is 0 and the arrays keep only
            ' that slot.
            ReDim Nrest(Ncount)
            ReDim Jrest(Ncount)
            ReDim Vrest(Ncount)
            Ncount = 0
            For I = 1 To Nbound
                If Nbuf(I) >= 0 Then
                    Ncount = Ncount + 1
                    Nrest(Ncount) = Nbuf(I)
                    Jrest(Ncount) = Jbuf(I)
                    Vrest(Ncount) = Vbuf(I)
                End If
            Next I
            Nbound = Ncount
            Nboundb = Ncount
        End If
    End Sub

    ''' <summary>
    ''' Kind below 2 hides the bulk button (Button3); kinds 0 and 3 hide copy, paste and undo
    ''' (Buttons 4 to 6), and every other kind shows them. Example: kind 1 offers copy, paste and
    ''' undo without the bulk button.
    ''' </summary>
    Private Sub ButtonDisp(ByVal kind As Integer)
        '表示するボタンを切り替える
        If kind < 2 Then
            Button3.Visible = False
            Button3.Enabled = False
        Else
            Button3.Visible = True
            Button3.Enabled = True
        End If
        If kind = 0 Or kind = 3 Then
            Button4.Visible = False
            Button4.Enabled = False
            Button5.Visible = False
            Button5.Enabled = False
            Button6.Visible = False
            Button6.Enabled = False
            Exit Sub
        Else
            Button4.Visible = True
            Button4.Enabled = True
            Button5.Visible = True
            Button5.Enabled = True
            Button6.Visible = True
            Button6.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes the last paste by writing DataBuf back into the current stage's arrays and rebuilding
    ''' the table. PasteTreat sets KStageP to its stage plus 1, so before any paste KStageP is 0,
    ''' the test compares KStage with -1 and the undo is always refused.
    ''' </summary>
    Private Sub CancelTreat()
        '取り消しボタンのための処理
        Dim I, L, M As Integer
        '
        If KStage <> KStageP - 1 Then
            VB.MsgBox("貼り付けたデータ種類が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If
        Select Case KStage
            Case Is = 0 '要素データの場合
                For I = 1 To Nelem
                    L = I - 1
                    ' DataBuf column 1 is the material number and columns 2 to 9 node positions 1
                    ' to 8, matching the element table's columns.
                    NumMat(I) = Val(DataBuf(1, L))
                    For M = 1 To 8
                        NNelem(I, M) = Val(DataBuf(M + 1, L))
                    Next M
                Next I
                EDatDisp()
            Case Is = 1 '節点データの場合
                For I = 1 To Npoint
                    L = I - 1
                    X(I) = Val(DataBuf(1, L))
                    Y(I) = Val(DataBuf(2, L))
                Next I
                PDatDisp()
            Case Is = 2 '材料データの場合
                For I = 1 To Nmat
                    L = I - 1
                    For M = 1 To Mprop
                        DataMat(I, M) = Val(DataBuf(M, L))
                    Next M
                Next I
                MDatDisp()
            Case Is = 3 '拘束条件データの場合
                For I = 1 To Nbound
                    L = I - 1
                    Nrest(I) = Val(DataBuf(1, L))
                    Jrest(I) = Val(DataBuf(2, L))
                    Vrest(I) = Val(DataBuf(3, L))
                Next I
                BDatDisp()
            Case Is = 4 '導体内磁束データの場合
                For I = 1 To Nflux
                    L = I - 1
                    For M = 1 To 3
                        ' Columns 1 to 3 are the edge nodes and column 4 the flux value, as in the
                        ' flux table.
                        Kpflux(I, M) = Val(DataBuf(M, L))
                    Next M
                    Pnorm(I) = Val(DataBuf(4, L))
                Next I
                HDatDisp()
            Case Is = 5 '点荷重データ（電荷・電流）の場合
                For I = 1 To NelecP
                    L = I - 1
                    KelecP(I) = Val(DataBuf(1, L))
                    QelecP(I) = Val(DataBuf(2, L))
                Next I
                FDatDisp()
        End Select
        ' Makes the paste origin current again: column Jnum, row Inum.
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    ''' <summary>
    ''' Shows the element table (stage 0): element number, material number and node positions 1 to
    ''' 8, with the bulk button labelled for setting material numbers over element ranges.
    ''' </summary>
    Private Sub EDatDisp()
        '要素データの表示
        Dim I, J, NumMt As Integer
        Dim CName As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        Label1.Text = "要素データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Button3.Text = "材料番号一括設定"
        ButtonDisp(2)
        '
        Dt.MinimumCapacity = Nelem
        Dt.Columns.Add("要素番号", GetType(String))
        Dt.Columns.Add("材料番号", GetType(String))
        For J = 1 To 8
            CName = "節点順" & Str(J)
            Dt.Columns.Add(CName, GetType(String))
        Next J
        '要素データを書き込む
        For I = 1 To Nelem
            Dim dr As System.Data.DataRow = Dt.NewRow()
            For J = 0 To 9
                Select Case J
                    Case Is = 0
                        CName = Str(I)
                    Case Is = 1
                        NumMt = NumMat(I)
                        ' A material number of 0 is shown as 1; since Store reads the grid back,
                        ' the next EDatStore writes 1 into NumMat for that element.
                        If NumMt = 0 Then NumMt = 1
                        CName = Str(NumMt)
                    Case Else
                        ' Grid columns 2 to 9 hold NNelem positions 1 to 8, hence J - 1.
                        CName = Str(NNelem(I, J - 1))
                End Select
                dr(J) = CName
            Next J
            Dt.Rows.Add(dr)
        Next I
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Reads every element row back into NumMat and NNelem; unlike the constraint, flux and load
    ''' tables, element rows are never removed.
    ''' </summary>
    Private Sub EDatStore()
        '要素データの保存
        Dim I, J, L As Integer
        '
        '要素データの新規項目を保存
        For I = 1 To Nelem
            L = I - 1
            NumMat(I) = Val(Dtx.Rows.Item(L).Item(1))
            For J = 1 To 8
                NNelem(I, J) = Val(Dtx.Rows.Item(L).Item(J + 1))
            Next J
        Next I
    End Sub

   
    ''' <summary>
    ''' Shows the point-load table (stage 5): load number, node number and one value column whose
    ''' heading follows KindField and Ntype. Copy, paste and undo are offered, but no bulk button.
    ''' </summary>
    Private Sub FDatDisp()
        '点荷重データ（電荷・電流）の表示
        Dim I As Integer
        Dim CName, CName2 As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        If KindField = 0 Then
            CName = "電荷"
            Label1.Text = "節点電荷の入力"
            Label2.Text = ""
        Else
            If Ntype = 2 Then
                CName = "電流Ｉz"
                Label1.Text = "節点電流Ｉzの入力"
                Label2.Text = "Ｉz：面に垂直方向(Z軸方向)の電流値"
            Else
                CName = "電流Ｉp"
                Label1.Text = "節点電流Ｉpの入力"
                Label2.Text = "Ｉp：面に垂直方向(Z軸左周り円周方向)の電流値"
            End If
        End If
        Label3.Text = ""
        Label4.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        ButtonDisp(1)
        '
        '（格納領域を予約）
        Dt.MinimumCapacity = NelecP
        Dt.Columns.Add("負荷番号", GetType(String))
        Dt.Columns.Add("節点番号", GetType(String))
        Dt.Columns.Add(CName, GetType(String))
        '
        '点荷重データ（電荷・電流）を書き込む
        For I = 1 To NelecP
            Dim dr As System.Data.DataRow = Dt.NewRow()
            dr(0) = Str(I)
            dr(1) = KelecP(I)
            dr(2) = QelecP(I)
            Dt.Rows.Add(dr)
        Next I
        Dtx.Columns.Clear()               '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Same read-and-compact pass as BDatStore, over KelecP and QelecP: rows whose node number is
    ''' negative are dropped, and NelecP and NelecPb take the new count.
    ''' </summary>
    Private Sub FDatStore()
        Dim I, L, Ncount As Integer
        Dim Ibuf() As Integer
        Dim Fbuf() As Single
        '
        '点荷重データ（電荷・電流）の新規項目を保存
        Ncount = 0
        For I = 1 To NelecP
            L = I - 1
            KelecP(I) = Val(Dtx.Rows.Item(L).Item(1))
            If KelecP(I) >= 0 Then Ncount = Ncount + 1
            QelecP(I) = Val(Dtx.Rows.Item(L).Item(2))
        Next I
        '
        If Ncount < NelecP Then  '消去がある場合
            ReDim Ibuf(NelecP)
            ReDim Fbuf(NelecP)
            For I = 1 To NelecP
                Ibuf(I) = KelecP(I)
                Fbuf(I) = QelecP(I)
            Next I
            ReDim KelecP(Ncount)
            ReDim QelecP(Ncount)
            Ncount = 0
            For I = 1 To NelecP
                If Ibuf(I) >= 0 Then
                    Ncount = Ncount + 1
                    KelecP(Ncount) = Ibuf(I)
                    QelecP(Ncount) = Fbuf(I)
                End If
            Next I
            NelecP = Ncount
            NelecPb = Ncount
        End If
    End Sub

    ''' <summary>
    ''' Shows the flux-boundary table (stage 4): a number, the three nodes of an edge in order and
    ''' the flux value, with heading and labels following KindField and Ntype.
    ''' </summary>
    Private Sub HDatDisp()
        Dim I, M As Integer
        Dim CName0, CName2 As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        Select Case KindField   '物理量の種類による場合分け
            Case Is = 0  '静電界の場合
                CName0 = "電束密度ｑ"
                Label1.Text = "電束固定境界の入力"
                Label2.Text = "電束密度ｑ：流出が正"
            Case Is = 1  '静磁界の場合
                CName0 = "磁束密度ｑ"
                Label1.Text = "磁束固定境界の入力"
                Label2.Text = "磁束密度ｑ：流出が正"
            Case Else    '準定常場の場合
                Label1.Text = "流束ｑ 固定境界の入力"
                If Ntype = 2 Then
                    CName0 = "流束ｑ"
                    CName2 = "流束ｑ（流出が正）：－(1/μ)(∂Ａz/∂ｎ)、"
                    CName2 = CName2 & "  Ａz：面に垂直方向(Z軸方向)の"
                    Label2.Text = CName2 & "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                Else
                    CName0 = "流束ｑ"
                    CName2 = "流束ｑ（流出が正）：－(1/μ)(∂Ａp/∂ｎ)、"
                    CName2 = CName2 & "  Ａp：面に垂直方向(Z軸左周り円周方向)の"
                    Label2.Text = CName2 & "ﾍﾞｸﾄﾙﾎﾟﾃﾝｼｬﾙ"
                End If
        End Select
        Label3.Text = "辺の３節点は物体を左側に見て進む順に入力"
        Label4.Text = "辺節点1 に-1を入力すると、その行を削除・前詰めします。"
        Button3.Text = "一括コピー"
        ButtonDisp(2)
        '
        '（格納領域を予約）
        Dt.MinimumCapacity = Nflux
        Dt.Columns.Add("番号", GetType(String))
        Dt.Columns.Add("辺節点1", GetType(String))
        Dt.Columns.Add("辺節点2", GetType(String))
        Dt.Columns.Add("辺節点3", GetType(String))
        Dt.Columns.Add(CName0, GetType(String))
        '
        '導体内磁束データを書き込む
        For I = 1 To Nflux
            Dim dr As System.Data.DataRow = Dt.NewRow()
            dr(0) = Str(I)
            For M = 1 To 3
                dr(M) = Str(Kpflux(I, M))
            Next M
            dr(4) = Str(Pnorm(I))
            Dt.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()             '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Reads the three edge nodes and the flux value of each row, then compacts as BDatStore does,
    ''' keyed on the first edge node only: a row with -1 there is removed even if nodes 2 and 3 are
    ''' set.
    ''' </summary>
    Private Sub HDatStore()
        Dim I, J, L, Ncount As Integer
        Dim Ibuf(,) As Integer
        Dim Fbuf() As Single
        '
        '導体内磁束データの新規項目を保存
        Ncount = 0
        For I = 1 To Nflux
            L = I - 1
            For J = 1 To 3
                Kpflux(I, J) = Val(Dtx.Rows.Item(L).Item(J))
            Next J
            If Kpflux(I, 1) >= 0 Then Ncount = Ncount + 1
            Pnorm(I) = Val(Dtx.Rows.Item(L).Item(4))
        Next I
        '
        If Ncount < Nflux Then  '消去がある場合
            ' The buffers take the bounds the arrays had before the ReDim below, which clears
            ' Kpflux and Pnorm.
            ReDim Ibuf(Nflux, 3)
            ReDim Fbuf(Nflux)
            For I = 1 To Nflux
                For J = 1 To 3
                    Ibuf(I, J) = Kpflux(I, J)
                Next J
                Fbuf(I) = Pnorm(I)
            Next I
            ReDim Kpflux(Ncount, 3)
            ReDim Pnorm(Ncount)
            Ncount = 0
            For I = 1 To Nflux
                If Ibuf(I, 1) >= 0 Then
                    Ncount = Ncount + 1
                    For J = 1 To 3
                        Kpflux(Ncount, J) = Ibuf(I, J)
                    Next J
                    Pnorm(Ncount) = Fbuf(I)
                End If
            Next I
            Nflux = Ncount
            Nfluxb = Ncount
        End If
    End Sub

    ''' <summary>
    ''' Shows the material table (stage 2) with columns chosen by KindField: 0 adds three, 1 adds
    ''' two and 3 adds four. The row loop writes columns 0 to Mprop, so Mprop must equal the number
    ''' of columns added here minus one.
    ''' </summary>
    Private Sub MDatDisp()
        '材料データの表示
        Dim I, M As Integer
        Dim CName As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        '（格納領域を予約）
        Dt.MinimumCapacity = Nmat
        Select Case KindField
            Case Is = 0   '静電界の場合
                Label1.Text = "静電界の材料データの入力"
                Label2.Text = ""
                Label3.Text = ""
                Dt.Columns.Add("材料番号", GetType(String))
                Dt.Columns.Add("誘電率", GetType(String))
                Dt.Columns.Add("電荷密度", GetType(String))
            Case Is = 1   '静磁界の場合
                Label1.Text = "静磁界の材料データの入力"
                Label2.Text = ""
                Label3.Text = False
                Dt.Columns.Add("材料番号", GetType(String))
                Dt.Columns.Add("透磁率", GetType(String))
            Case Is = 3   '準定常場の場合
                Label1.Text = "準定常電磁界の材料データの入力"
                If Ntype = 2 Then
                    Label2.Text = "電流密度は面に垂直方向（Z軸方向）の電流値を使用"
                Else
                    Label2.Text = "電流密度は面に垂直方向（Z軸左周り円周方向）の電流値を使用"
                End If
                Label3.Text = "電流密度を与える場合は、導電率を0にすること"
                Dt.Columns.Add("材料番号", GetType(String))
                Dt.Columns.Add("透磁率", GetType(String))
                Dt.Columns.Add("導電率", GetType(String))
                Dt.Columns.Add("電流密度", GetType(String))
        End Select
        Label4.Text = ""
        ButtonDisp(1)
        '
        '材料データを書き込む
        For I = 1 To Nmat
            Dim dr As System.Data.DataRow = Dt.NewRow()
            For M = 0 To Mprop
                If M = 0 Then
                    CName = Str(I)
                Else
                    CName = Str(DataMat(I, M))
                End If
                dr(M) = CName
            Next M
            Dt.Rows.Add(dr)
        Next I
        Dtx.Columns.Clear()               '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    ''' <summary>
    ''' Reads properties 1 to Mprop of every material row into DataMat; column 0, the material
    ''' number, is not read back.
    ''' </summary>
    Private Sub MDatStore()
        '材料データの保存
        Dim I, J, L As Integer
        '
        '材料データの新規項目を保存
        For I = 1 To Nmat
            L = I - 1
            For J = 1 To Mprop
                DataMat(I, J) = Val(Dtx.Rows.Item(L).Item(J))
            Next J
        Next I
    End Sub

    ''' <summary>
    ''' Shows the number of permeability segments for each material, the stage-2 table that Load and
    ''' Set choose when KindField is 1 or 2. ButtonDisp(0) offers no bulk, copy, paste or undo
    ''' button, and the scroll position is not restored.
    ''' </summary>
    Private Sub MdivDisp()
        '透磁率の物性区分数データの表示
        Dim I As Integer
        Dim CName As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        Label1.Text = "材料の透磁率の物性区分数の入力"
        Label2.Text = "各区分で線形変化。透磁率一定の場合は区分数を0とする。"
        Label3.Text = ""
        Label4.Text = ""
        ButtonDisp(0)
        '
        '（格納領域を予約）
        Dt.MinimumCapacity = Nmat
        Dt.Columns.Add("材料番号", GetType(String))
        Dt.Columns.Add("物性区分数", GetType(String))
        '
        '透磁率の区分数データを書き込む
        For I = 1 To Nmat
            Dim dr As System.Data.DataRow = Dt.NewRow()
            dr(0) = Str(I)
            dr(1) = Str(NMdiv(I))
            Dt.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()               '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Stores the new segment counts into NMdiv and widens Rmyu and BMat when a count exceeds
    ''' NMdivMax, keeping entries 0 to each material's old count. Example: NMdivMax 3 and new counts
    ''' 2 and 5 give NMmax 5, both arrays become (Nmat, 5) with their old values, and NMdivMax
    ''' becomes 5. A smaller maximum leaves the arrays as they are and only lowers NMdivMax.
    ''' </summary>
    Private Sub MdivStore()
        Dim I, J, L As Integer
        Dim NMd1(), NMmax As Integer
        Dim Rmbuf(,), Bmbuf(,) As Single
        '
        NMmax = 0   '物性の区分数の最大値を求める
        ReDim NMd1(Nmat)
        For I = 1 To Nmat
            ' Val's result is rounded into the Integer array, so "1.6" counts as 2 segments.
            NMd1(I) = Val(Dtx.Rows(I - 1).Item(1))
            If NMd1(I) > NMmax Then NMmax = NMd1(I)
        Next I
        If NMmax > NMdivMax Then    '物性区分数が増大する場合
            ReDim Rmbuf(Nmat, NMdivMax)
            ReDim Bmbuf(Nmat, NMdivMax)
            For I = 1 To Nmat
                L = NMdiv(I)
                For J = 0 To L
                    Rmbuf(I, J) = Rmyu(I, J)
                    Bmbuf(I, J) = BMat(I, J)
                Next J
            Next I
            ReDim Rmyu(Nmat, NMmax)
            ReDim BMat(Nmat, NMmax)
            For I = 1 To Nmat
                L = NMdiv(I)
                For J = 0 To L
                    Rmyu(I, J) = Rmbuf(I, J)
                    BMat(I, J) = Bmbuf(I, J)
                Next J
            Next I
        End If
        '
        '透磁率の物性区分数の新規項目を保存
        For I = 1 To Nmat
            ' The counts are written only after the widening, because the copy loops above use the
            ' old NMdiv values as their limits.
            NMdiv(I) = NMd1(I)
        Next I
        NMdivMax = NMmax
    End Sub

    ''' <summary>
    ''' Pastes clipboard text into the current table from the current cell: lines go down the rows
    ''' and tab- or comma-separated values go across the columns, straight into the stage's arrays,
    ''' after which the table is rebuilt. The table is stored and snapshotted into DataBuf first, so
    ''' CancelTreat can undo the paste.
    ''' </summary>
    Private Sub PasteTreat()
        'クリップボードから貼り付けるための処理
        Dim I, J, Id, Jd, Ncount, Nc, Mc, NN, MM As Integer
        Dim Ctext() As String
        Dim Ctline As String
        ' Lines are cut at CR after every LF has been removed, so CRLF and CR endings both work;
        ' text with LF-only line ends becomes one run-together line.
        Dim Samep As Char() = {Chr(13)} '改行文字（ゴミ文字）
        Dim Sep As Char() = {Chr(9), ","}  '区切文字   Chr(9)  はTAB文字
        Dim Carr() As String
        '貼り付け
        If Not Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
            VB.MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        Else
            '最後尾のゴミがあれば除去
            Ctline = Clipboard.GetText()
            Ctline = Ctline.Replace(vbLf, "")
            '貼り付けデータを行ごとに配列に分解
            Ctext = Ctline.Split(Samep)
            ' Example: "1<TAB>2<CRLF>3<TAB>4<CRLF>" splits into "1<TAB>2", "3<TAB>4" and a
            ' trailing "", which the next line drops, leaving Ncount 2.
            Ncount = Ctext.Length
            If Ctext(Ncount - 1) = "" Then Ncount = Ncount - 1
        End If
        '
        'カレントセル位置をカレント場所とする
        Id = DataGrid1.CurrentCell.ColumnIndex
        Jd = DataGrid1.CurrentCell.RowIndex
        Inum = Jd
        Jnum = Id
        ' Records the pasted stage for CancelTreat.
        KStageP = KStage + 1
        '
        '元のデータをdataframeから読み込む
        Select Case KStage
            Case Is = 0     '要素データの場合
                EDatStore()
                NN = Nelem - 1
                MM = 9
            Case Is = 1     '節点データの場合
                PDatStore()
                NN = Npoint - 1
                MM = 2
            Case Is = 2     '材料データの場合
                MDatStore()
                NN = Nmat - 1
                MM = Mprop
            Case Is = 3     '拘束条件データの場合
                BDatStore()
                NN = Nbound - 1
                MM = 3
            Case Is = 4     '導体内磁束データの場合
                HDatStore()
                NN = Nflux - 1
                MM = 4
            Case Is = 5     '点荷重データ（電荷・電流）の場合
                FDatStore()
                NN = NelecP - 1
                MM = 2
        End Select
        If NN + 1 < Dtx.Rows.Count Then
            ' The Store removed rows marked -1 (stages 3 to 5, marked in column 1): the paste
            ' origin moves up past those above it, and the grid is rebuilt from the compacted
            ' arrays, so that the snapshot and the paste below use the same rows as the arrays.
            For I = 0 To Jd - 1
                ' Dtx is still the uncompacted table here. Example: pasting at row 5 after rows 1
                ' and 3 were marked -1 moves the origin to row 3.
                If Val(Dtx.Rows(I).Item(1)) < 0 Then Inum = Inum - 1
            Next I
            Jd = Inum
            Select Case KStage
                Case Is = 3
                    BDatDisp()
                Case Is = 4
                    HDatDisp()
                Case Is = 5
                    FDatDisp()
            End Select
        End If
        ' DataBuf spans columns 0 to MM and rows 0 to NN, matching the arrays as just stored.
        ReDim DataBuf(MM, NN)       'コピー先に合わせて配列の大きさを再設定
        '
        'デフォルトを設定（既存データの読み込み）
        For I = 0 To NN
            For J = 1 To MM
                ' Takes the cell values as shown, the strings built by the Disp routine.
                DataBuf(J, I) = DataGrid1(J, I).Value
            Next J
        Next I
        'バッファーデータにクリップボード値をコピー
        Select Case KStage
            ' For each pasted line I, Mc is the target row and Nc its 1-based array index; lines
            ' beyond the last row NN are dropped, so a paste never adds rows. Value J goes to
            ' column Id + J, and only columns 1 to MM are written, so column 0 and anything past
            ' the right edge are ignored.
            Case Is = 0     '要素データの場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        If Mc <= MM And Mc > 0 Then
                            If Mc = 1 Then
                                NumMat(Nc) = Val(Carr(J))
                            Else
                                NNelem(Nc, Mc - 1) = Val(Carr(J))
                            End If
                        End If
                    Next J
                Next I
                EDatDisp()
            ' Example: with the current cell at row 2, column 1, the lines "10<TAB>20" and
            ' "30<TAB>40" set X(3)=10, Y(3)=20, X(4)=30 and Y(4)=40; pasted at column 2, only 10
            ' and 30 land, both in Y.
            Case Is = 1     '節点データの場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        If Mc <= MM And Mc > 0 Then
                            If Mc = 1 Then
                                X(Nc) = Val(Carr(J))
                            Else
                                Y(Nc) = Val(Carr(J))
                            End If
                        End If
                    Next J
                Next I
                PDatDisp()
            Case Is = 2     '材料データの場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        ' The DataMat column equals the grid column, because grid column 0 is the
                        ' material number.
                        If Mc <= MM And Mc > 0 Then DataMat(Nc, Mc) = Val(Carr(J))
                    Next J
                Next I
                MDatDisp()
            Case Is = 3     '拘束条件データの場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        ' Columns outside 1 to 3 match no case and are skipped, as the range check
                        ' does for stages 0 to 2.
                        Select Case Mc
                            Case Is = 1
                                Nrest(Nc) = Val(Carr(J))
                            Case Is = 2
                                Jrest(Nc) = Val(Carr(J))
                            Case Is = 3
                                Vrest(Nc) = Val(Carr(J))
                        End Select
                    Next J
                Next I
                BDatDisp()
            Case Is = 4     '導体内磁束データの場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        Select Case Mc
                            Case Is = 1
                                Kpflux(Nc, 1) = Val(Carr(J))
                            Case Is = 2
                                Kpflux(Nc, 2) = Val(Carr(J))
                            Case Is = 3
                                Kpflux(Nc, 3) = Val(Carr(J))
                            Case Is = 4
                                Pnorm(Nc) = Val(Carr(J))
                        End Select
                    Next J
                Next I
                HDatDisp()
            Case Is = 5     '点荷重データ（電荷・電流）の場合
                For I = 0 To Ncount - 1
                    Mc = Jd + I
                    If Mc > NN Then Exit For
                    Nc = Mc + 1
                    Carr = Ctext(I).Split(Sep)
                    For J = 0 To Carr.Length - 1
                        Mc = Id + J
                        Select Case Mc
                            Case Is = 1
                                KelecP(Nc) = Val(Carr(J))
                            Case Is = 2
                                QelecP(Nc) = Val(Carr(J))
                        End Select
                    Next J
                Next I
                FDatDisp()
        End Select
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    ''' <summary>
    ''' Shows the node table (stage 1) with X and Y; the headings read X and Y for Ntype below 4 and
    ''' R and Z otherwise. The bulk button is labelled for multiplying all values by a constant.
    ''' </summary>
    Private Sub PDatDisp()
        '節点データの表示
        Dim I As Integer
        Dim CName, CName1, CName2 As String
        Dim Dt As System.Data.DataTable = New System.Data.DataTable
        '
        Label1.Text = "節点データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Button3.Text = "一括定数掛算"
        ButtonDisp(2)

        '
        '（格納領域を予約）
        Dt.MinimumCapacity = Npoint
        Dt.Columns.Add("節点番号", GetType(String))
        If Ntype < 4 Then
            CName1 = "Ｘ座標"
            CName2 = "Ｙ座標"
        Else
            CName1 = "Ｒ座標"
            CName2 = "Ｚ座標"
        End If
        Dt.Columns.Add(CName1, GetType(String))
        Dt.Columns.Add(CName2, GetType(String))
        '
        '節点データを書き込む
        For I = 1 To Npoint
            Dim dr As System.Data.DataRow = Dt.NewRow()
            dr(0) = Str(I)
            dr(1) = Str(X(I))
            dr(2) = Str(Y(I))
            Dt.Rows.Add(dr)
        Next I
        '
        Dtx.Columns.Clear()               '既存の列を削除
        Dtx = Dt
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Reads X and Y back from columns 1 and 2; node rows are never removed.
    ''' </summary>
    Private Sub PDatStore()
        Dim I As Integer
        '
        '節点データの新規項目を保存
        For I = 1 To Npoint
            X(I) = Val(Dtx.Rows(I - 1).Item(1))
            Y(I) = Val(Dtx.Rows(I - 1).Item(2))
        Next I
    End Sub

    ''' <summary>
    ''' Set button: stores the current table when Kchange shows it was touched, advances KStage past
    ''' stages without data, resets the position and the change flag and shows the next table; at
    ''' stage 6 it opens the next form and closes this one.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '設定ボタンの処理
        Dim Kdata As Integer
        '
        If Kchange > 0 Then          'データ変化がある場合
            Select Case KStage       'データの更新
                Case Is = 0     '要素データの場合
                    EDatStore()
                Case Is = 1     '節点データの場合
                    PDatStore()
                Case Is = 2     '材料データ、物性区分数データの場合
                    ' For KindField 1 and 2 the stage-2 table holds segment counts, so MdivStore
                    ' parses it instead of MDatStore.
                    If KindField = 1 Or KindField = 2 Then
                        MdivStore()
                    Else
                        MDatStore()
                    End If
                Case Is = 3     '拘束条件データの場合
                    BDatStore()
                Case Is = 4     '導体内磁束データの場合
                    HDatStore()
                Case Is = 5     '点荷重データ（電荷・電流）の場合
                    FDatStore()

            End Select
        End If
        '
        KStage = KStage + 1
        If KStage < 6 Then
            Kdata = 0
            ' Skips node data when Koption(3) is 0, constraints when Nbound is 0 and flux
            ' boundaries when Nflux is 0; stage 2 is always shown and stage 5 ends the loop either
            ' way. Example: leaving stage 2 with Nbound 0 and Nflux 3 moves to stage 3, then 4,
            ' and shows the flux table.
            Do While Kdata = 0
                Select Case KStage
                    Case Is = 1     '節点データの場合
                        If Koption(3) = 0 Then
                            KStage = KStage + 1
                        Else
                            Kdata = 1
                        End If
                    Case Is = 2     '材料データ、物性区分数データの場合
                        Kdata = 1
                    Case Is = 3     '拘束条件データの場合
                        If Nbound = 0 Then
                            KStage = KStage + 1
                        Else
                            Kdata = 1
                        End If
                    Case Is = 4     '導体内磁束データの場合
                        If Nflux = 0 Then
                            KStage = KStage + 1
                        Else
                            Kdata = 1
                        End If
                    Case Is = 5     '点荷重データ（電荷・電流）の場合
                        ' With no loads KStage becomes 6, which leads to the next form below.
                        If NelecP = 0 Then KStage = KStage + 1   '入力無しなし
                        Kdata = 1
                End Select
            Loop
        End If
        Inum = 0
        Jnum = 0
        Kchange = 0
        Select Case KStage
            Case Is = 1     '節点データの場合
                PDatDisp()
            Case Is = 2     '材料データ、物性区分数データの場合
                If KindField = 1 Or KindField = 2 Then
                    MdivDisp()
                Else
                    MDatDisp()
                End If
            Case Is = 3     '拘束条件データの場合
                BDatDisp()
            Case Is = 4     '導体内磁束データの場合
                HDatDisp()
            Case Is = 5     '点荷重データ（電荷・電流）の場合
                FDatDisp()
            Case Is = 6     '材料データへ移行する
                If KindField = 1 Or KindField = 2 Then       ' 磁界解析の場合
                    Dim ElMa2DDat4Form = New ElMa2DDat4()    '透磁率曲線データ画面
                    ElMa2DDat4Form.Show()
                Else
                    Dim ElMa2DDat1Form = New ElMa2DDat1()     '次画面へ移行 
                    ElMa2DDat1Form.Show()
                End If
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Back button: returns to ElMa2DDat1 without storing the current table.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '戻るボタンの処理
        Dim ElMa2DDat1Form = New ElMa2DDat1()    '元の画面へ戻る 
        ElMa2DDat1Form.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Bulk button, by stage: stage 0 sets one material number on element ranges, stage 1
    ''' multiplies X and Y by a constant, stages 3 and 4 copy one row's values onto a range of rows.
    ''' Each path stores the table first so typed edits are kept, changes the arrays, and then
    ''' redisplays at the start of the last range.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '一括設定ボタンの処理（材料番号、定数掛算、一括コピー）
        Dim I, J, Ncount, Kopt, Ic1, Isep, Ic3, MatNum, Ktop As Integer
        Dim Irest As Integer
        Dim Ipara As Single
        Dim Ns As Integer
        Dim Name2, Comment, Message As String
        Dim Code As String = ""
        Dim Crlf As String = ControlChars.NewLine       '改行コード
        Dim Inibuf, Ibuff As String
        Dim Wtitle As String
        '
        Message = "データ入力が間違っています！"

        If KStage = 0 Then          '第1段階は材料番号の一括設定の場合
            EDatStore()
            Name2 = "次の３項目を入力します。"           'Name：１行目
            Name2 = Name2 & Crlf & "  1)開始要素番号   2)終了要素番号"
            Name2 = Name2 & Crlf & "  3)材料番号"
            Name2 = Name2 & Crlf & "先ず、開始要素番号を入力してください。"
            Name2 = Name2 & Crlf & "終了させる場合は、-1を入れてください。"
            Name2 = Name2 & Crlf
            Comment = "入力された材料番号を設定しました。"
            Comment = Comment & Crlf
            I = 0
            ' Prompts repeat until a negative start is entered. Example: start 3, end 5 and
            ' material 2 set NumMat(3) to NumMat(5) and grid rows 2 to 4 to 2.
            Do
                If I = 0 Then
                    Inibuf = Name2
                Else
                    Inibuf = Comment & Name2
                End If
                Try
                    Ibuff = InputBox(Inibuf, "材料番号の一括設定")
                    ' InputBox returns an empty string on Cancel. That leaves the routine at once,
                    ' without the redisplay at the end; the grid already shows the ranges set.
                    If Ibuff = "" Then Exit Sub Else Ic1 = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                ' Only a negative start ends the loop normally; 0 falls into the range check below
                ' and leaves with the error.
                If Ic1 < 0 Then Exit Do   '負の値を入れた場合、終了
                If Ic1 < 1 Or Ic1 > Nelem Then     '誤入力の場合、エラー
                    VB.MsgBox(Message, MsgBoxStyle.OkOnly, "データエラー")
                    Exit Sub
                End If
                Inibuf = "次に、終了要素番号を入力してください。"
                Try
                    Ibuff = InputBox(Inibuf, "材料番号の一括設定")
                    If Ibuff = "" Then Exit Sub Else Isep = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                ' The end must lie between the start and Nelem, and the material number below
                ' between 1 and Nmat.
                If Isep < Ic1 Or Isep > Nelem Then     '誤入力の場合、エラー
                    VB.MsgBox(Message, MsgBoxStyle.OkOnly, "データエラー")
                    Exit Sub
                End If
                Inibuf = "最後に、材料番号を入力してください。"
                Try
                    Ibuff = InputBox(Inibuf, "材料番号の一括設定")
                    If Ibuff = "" Then Exit Sub Else Ic3 = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                If Ic3 < 1 Or Ic3 > Nmat Then     '誤入力の場合、エラー
                    VB.MsgBox(Message, MsgBoxStyle.OkOnly, "データエラー")
                    Exit Sub
                End If
                For J = Ic1 To Isep
                    NumMat(J) = Ic3
                    ' The grid follows at once, so a later Cancel or refused entry, which leaves
                    ' without the redisplay, cannot have Set store the old numbers back.
                    Dtx.Rows(J - 1).Item(1) = Str(Ic3)
                Next J
                KdataChange = 1
                I = 1
            Loop
            Ic1 = Isep
        ElseIf KStage = 1 Then     '節点データの場合は一括定数掛算
            ' Both X and Y are scaled. Example: factor 0.001 turns 1500 into 1.5. The grid is stored
            ' first, so edits typed there are scaled too and not lost by the redisplay.
            PDatStore()
            Inibuf = "座標値に一括掛算する定数値を入力してください。"
            Try
                Ibuff = InputBox(Inibuf, "一括定数掛算")
                If Ibuff = "" Then Exit Sub Else Ipara = Val(Ibuff)
            Catch
                Exit Sub
            End Try
            ' A factor of 0, or text Val reads as 0, changes nothing; Isep set to 1 gives Inum 0
            ' below.
            If Ipara = 0 Then Exit Sub Else Isep = 1
            For I = 1 To Npoint
                X(I) = Ipara * X(I)
                Y(I) = Ipara * Y(I)
            Next I
        Else    '拘束条件、導体内磁束の場合は一括コピー
            Select Case KStage
                Case Is = 3  '拘束条件の場合
                    Code = "固定番号"
                    BDatStore()
                    ' Kopt is the row count after the Store, which may have removed -1 rows, so
                    ' the numbers entered refer to the compacted table.
                    Kopt = Nbound
                Case Is = 4     '導体内磁束データの場合
                    Code = "番号"
                    HDatStore()
                    Kopt = Nflux
            End Select
            Name2 = "次の３項目を入力します。"           'Name：１行目
            Name2 = Name2 & Crlf & "  1)コピー元の" & Code
            Name2 = Name2 & Crlf & "  2)コピー先の開始" & Code
            Name2 = Name2 & Crlf & "  3)コピー先の終了" & Code
            Name2 = Name2 & Crlf & "先ず、コピー元の" & Code & "を入力してください。"
            Name2 = Name2 & Crlf & "終了させる場合は、-1を入れてください。"
            Name2 = Name2 & Crlf
            Comment = "データをコピーしました。"
            Comment = Comment & Crlf
            I = 0
            Do
                If I = 0 Then
                    Inibuf = Name2 & Crlf
                Else
                    Inibuf = Comment & Name2
                End If
                Inibuf = Inibuf & Crlf
                ' Cancel ends the prompts like -1, so the copies made so far, and the rows the
                ' Store above may have removed, reach the grid through the redisplay below.
                Try
                    Ibuff = InputBox(Inibuf, "一括コピー")
                    If Ibuff = "" Then Exit Do Else Ic1 = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                If Ic1 < 0 Then Exit Do   '負の値を入れた場合、終了
                Inibuf = "次に、コピー先の開始" & Code & "を入力してください。"
                Try
                    Ibuff = InputBox(Inibuf, "一括コピー")
                    If Ibuff = "" Then Exit Do Else Isep = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                Inibuf = "最後に、コピー先の終了" & Code & "を入力してください。"
                Try
                    Ibuff = InputBox(Inibuf, "一括コピー")
                    If Ibuff = "" Then Exit Do Else Ic3 = Val(Ibuff)
                Catch
                    Exit Do
                End Try
                '
                For J = 1 To 3
                    Select Case J
                        Case Is = 1
                            Irest = Ic1
                        Case Is = 2
                            Irest = Isep
                        Case Is = 3
                            Irest = Ic3
                    End Select
                    ' Source, start and end must all lie between 1 and Kopt; a failure ends the
                    ' prompts.
                    If Irest < 1 Or Irest > Kopt Then
                        VB.MsgBox(Message, MsgBoxStyle.OkOnly, "データエラー")
                        Exit Do
                    End If
                Next J
                If Ic3 < Isep Then    '終了番号<開始番号の場合、エラー
                    VB.MsgBox(Message, MsgBoxStyle.OkOnly, "データエラー")
                    Exit Do
                End If
                Select Case KStage
                    Case Is = 3  '拘束条件の場合
                        ' Only the constraint kind and value are copied; each row keeps its node
                        ' number. Example: source 2 and range 5 to 7 give rows 5, 6 and 7 the kind
                        ' and value of row 2.
                        For J = Isep To Ic3
                            Jrest(J) = Jrest(Ic1)
                            Vrest(J) = Vrest(Ic1)
                        Next J
                        Exit Select
                    Case Is = 4  '導体内磁束の場合
                        For J = Isep To Ic3
                            ' Only the flux value is copied; the edge nodes of the target rows
                            ' stay.
                            Pnorm(J) = Pnorm(Ic1)
                        Next J
                        Exit Select
                End Select
                I = 1
            Loop
        End If
        ' The change flags are raised even when nothing changed, so Set will store this table.
        KdataChange = 1
        Kchange = 1
        ' Isep holds the start of the last range entered, so the grid reopens at that row.
        Inum = Isep - 1        ' 対象基点の位置を保存
        ' No range (-1 or Cancel at the first prompt) or a refused copy range outside the table
        ' scrolls to the top instead.
        If Isep < 1 Or (KStage > 2 And Isep > Kopt) Then Inum = 0
        ' The horizontal scroll position is kept as it is.
        Jnum = DataGrid1.FirstDisplayedScrollingColumnIndex
        Select Case KStage
            Case Is = 0     '要素データの場合
                EDatDisp()
            Case Is = 1     '節点データの場合
                PDatDisp()
            Case Is = 3     '拘束条件データの場合
                BDatDisp()
            Case Is = 4     '導体節内磁束データの場合
                HDatDisp()
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the first stage: element data when Koption(2) is positive, else node data when
    ''' Koption(3) is positive, else the stage-2 table, segment counts for KindField 1 and 2 and
    ''' material data otherwise.
    ''' </summary>
    Private Sub ElMa2DDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ロードイベントの処理
        If Koption(2) > 0 Then
            KStage = 0  '要素定義から来た場合：要素データ
            EDatDisp()
        Else
            If Koption(3) > 0 Then
                KStage = 1  '節点定義から来た場合：節点データ
                PDatDisp()
            Else        '物性定義から来た場合：材料・物性区分数データ
                KStage = 2
                If KindField = 1 Or KindField = 2 Then
                    MdivDisp()
                Else
                    MDatDisp()
                End If
            End If
        End If
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        'キーダウンイベントの処理
        ' Any key, or a mouse release below, marks the table as changed, so Set nearly always
        ' stores it.
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGrid1.KeyPress
        ' Ctrl+V is known by its character, which keeps Ctrl even where the key event has lost
        ' it. The cell editor that the key may have opened, holding the raw clipboard text, is
        ' closed unstored and the grid takes the focus back; then the key takes the same path as
        ' the paste button, and only where that button is offered: the segment-count table has
        ' none, since PasteTreat handles the material table there.
        If e.KeyChar = Chr(22) Then
            DataGrid1.CancelEdit()
            DataGrid1.Focus()
            If Button5.Enabled Then PasteTreat()
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' The grid gets the release of V only after Ctrl+V gave it the focus back; the cell
        ' editor that the release opens again is closed the same way.
        If e.KeyCode = Keys.V Then
            DataGrid1.CancelEdit()
            DataGrid1.Focus()
        End If
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        'MouseUpイベントの処理
        KdataChange = 1
        Kchange = 1
    End Sub

    ''' <summary>
    ''' Copy button: puts the selected cells on the clipboard as the grid renders them, including a
    ''' tab-separated text form that PasteTreat can read back.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click   'コピー処理
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click   '貼り付け処理
        ' Paste button: the same path that Ctrl+V takes in the grid.
        PasteTreat()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click   '取消し処理
        ' Undo button: reverses the last paste, provided it was made in the current stage.
        CancelTreat()
    End Sub
    Private Sub DataGrid1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGrid1.DataBindingComplete
        ' Columns are fitted to their contents once the table is bound (sizing them while the
        ' columns are added fails under Mono).
        DataGrid1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
    End Sub
End Class
