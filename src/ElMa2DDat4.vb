' Shows and edits the flux-density and relative-permeability table of each material in turn, from
' material 1 up to Nmat, plus three extra values per material when KindField is 2. MDatDisp builds
' a fresh string table from BMat, Rmyu and DataMat and binds it to the grid, and MDatStore parses
' the grid and text boxes back into those arrays with Val. PasteTreat first stores the current
' values, then keeps a copy of the grid's two value columns in DataBuf so that CancelTreat can put
' them back. Button1 steps to the next material and returns to ElMa2DDat1 after the last.
Imports System.Data
Imports System.Windows.Forms

Public Class ElMa2DDat4

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' Backup of grid columns 1 and 2, indexed column first and then row, filled by PasteTreat just
    ''' before it writes into the grid.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum hold the row and column of the cell where the last paste began; they are the
    ''' cell reselected after a paste or cancel, and MDatDisp uses them as the first row and column
    ''' shown.
    ''' </summary>
    Dim Inum As Integer
    Dim Jnum As Integer
    ''' <summary>
    ''' KSmat is the material now shown; KSmatP is the material that was shown at the last paste,
    ''' and it stays 0 until a paste happens.
    ''' </summary>
    Dim KSmat As Integer
    Dim KSmatP As Integer
    Dim Dtx As New DataTable

    '貼り付けキャンセル処理
    Private Sub CancelTreat()
        Dim Smax As Integer
        Dim ISmax As Integer
        Dim I As Integer
        Dim J As Integer

        ' A cancel is only allowed for the material the backup was taken from. Before any paste,
        ' KSmatP is 0 and KSmat is at least 1, so this message appears and DataBuf is never read.
        If KSmat <> KSmatP Then
            MsgBox("貼り付けた材料番号が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If


        '前の状態に戻す
        ISmax = NMdiv(KSmat)
        Smax = 2
        For I = 0 To ISmax
            For J = 1 To Smax
                ' Only the grid cells are restored; BMat and Rmyu take these values at the next
                ' MDatStore.
                DataGrid1.Item(J, I).Value = DataBuf(J, I)
            Next
        Next
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)

    End Sub

    '材料データのテキスト表示
    Private Sub MDatDisp(ByVal k As Integer)
        Dim I As Integer
        Dim Dt As New DataTable
        Dim DR As DataRow

        Label2.Text = "材料番号" & Str(k)
        If KindField = 2 Then
            TextBox1.Text = DataMat(k, 1)
            TextBox2.Text = DataMat(k, 2)
            TextBox3.Text = DataMat(k, 3)
        End If

        ' The table has one row for each division end from 0 to NMdiv(k), so NMdiv(k)+1 rows in
        ' all. Str puts a leading space before non-negative numbers, so row 3 shows " 3".
        Dt.MinimumCapacity = NMdiv(k) + 1
        Dt.Columns.Add("区分端番号", GetType(String))
        Dt.Columns.Add("磁束密度", GetType(String))
        Dt.Columns.Add("透磁率", GetType(String))

        For I = 0 To NMdiv(k)
            DR = Dt.NewRow
            DR.Item(0) = Str(I)
            DR.Item(1) = Str(BMat(k, I))
            DR.Item(2) = Str(Rmyu(k, I))
            Dt.Rows.Add(DR)
        Next

        ' The new table replaces the previous one, and MDatStore reads its values through Dtx.
        Dtx = Dt
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub

    '材料データの格納
    Private Sub MDatStore(ByVal k As Integer)
        Dim I As Integer
        Dim D(3) As Single

        If KindField = 2 Then
            ' The old values are kept so that KdataChange is set only when at least one of the
            ' three text box values really differs after parsing.
            For I = 1 To 3
                D(I) = DataMat(k, I)
            Next
            DataMat(k, 1) = Val(TextBox1.Text)
            DataMat(k, 2) = Val(TextBox2.Text)
            DataMat(k, 3) = Val(TextBox3.Text)
            For I = 1 To 3
                If D(I) <> DataMat(k, I) Then
                    KdataChange = 1
                    Exit For
                End If
            Next
        End If

        For I = 0 To NMdiv(k)
            ' Val parses the bound strings; text that is not a number gives 0.
            BMat(k, I) = Val(Dtx.Rows(I).Item(1))
            Rmyu(k, I) = Val(Dtx.Rows(I).Item(2))
        Next

    End Sub
    '貼り付け処理
    Private Sub PasteTreat()
        Dim RowNumMax As Integer
        Dim RowNum As Integer
        Dim Smax As Integer
        Dim ISmax As Integer
        Dim I As Integer
        Dim J As Integer
        Dim IStart As Integer
        Dim JStart As Integer
        Dim JCol As Integer

        Dim Retline(), SRetLine() As String '改行文字で区切られた文字列を格納
        Dim Word() As String    'タブ、カンマで区切られた文字列を格納
        Dim s() As Char = {ControlChars.Cr}   '改行文字を表します。
        Dim p() As Char = {ControlChars.Tab, ","c}  'Tabとカンマを表します。

        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        ' Line feeds are removed and lines are split on CR. For example,
        ' "1.0<Tab>200<CrLf>1.2<Tab>300<CrLf>" gives "1.0<Tab>200", "1.2<Tab>300" and a final
        ' empty string, and the check below drops that last entry, so RowNumMax is 2.
        Retline = Clipboard.GetText.Replace(vbLf, "").Split(s) 'vbLfは不要

        'RowNumMAx変数にクリップボードの行数（半角スペースは一つの文字列として数える）を代入
        RowNumMax = Retline.Length '改行数を数える
        If Retline(RowNumMax - 1) = "" Then
            RowNumMax = RowNumMax - 1
        End If

        JStart = DataGrid1.CurrentCell.ColumnIndex
        IStart = DataGrid1.CurrentCell.RowIndex
        Inum = IStart
        Jnum = JStart
        KSmatP = KSmat

        ' The grid's values before the paste are written to the arrays first, so the backup and
        ' the arrays agree.
        Call MDatStore(KSmat)

        ISmax = NMdiv(KSmat)
        Smax = 2
        ReDim DataBuf(Smax, ISmax)
        For I = 0 To ISmax
            For J = 1 To Smax
                DataBuf(J, I) = DataGrid1.Item(J, I).Value
            Next
        Next

        '改行で区切られた文字（列）の回数（行）繰り返す
        For RowNum = 0 To RowNumMax - 1
            '貼り付け先の行がデータグリッドの表より大きくなったら処理を終了する
            If (IStart + RowNum) > ISmax Then
                Exit For
            End If
            'タブとカンマで区切られた文字を格納する
            SRetLine = Retline(RowNum).Split(p)
            'タブで区切られた回数（列）繰り返す
            For I = 0 To SRetLine.Length - 1

                '貼り付け先の列がデータグリッドの表の範囲内のときだけ貼り付ける
                JCol = JStart + I
                ' Column 0 holds the division numbers and is never written, and values beyond
                ' column 2 are dropped. For instance, a paste started at column 1, row 3 with the
                ' two lines above fills cells (1,3), (2,3), (1,4) and (2,4).
                If JCol <= Smax And JCol > 0 Then
                    DataGrid1.Item(JCol, IStart + RowNum).Value = SRetLine(I)
                End If
            Next
        Next
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)

    End Sub



    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call MDatStore(KSmat)
        ' Data for the last material is stored before returning to ElMa2DDat1.
        If KSmat = Nmat Then
            Dim EMDATN As New ElMa2DDat1
            Call EMDATN.Show()
            Me.Close()
            Exit Sub
        End If
        Inum = 0
        Jnum = 0
        KSmat = KSmat + 1
        Call MDatDisp(KSmat)

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Returns without MDatStore, so grid edits made since the last store are not copied into
        ' BMat or Rmyu.
        Dim EMDATN As New ElMa2DDat1
        Call EMDATN.Show()
        Me.Close()
    End Sub

    Private Sub ElMa2DDat4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Ntype = 2 Then
            Label4.Text = "電流密度は面に垂直方向(Z軸方向)の値"
            Label5.Text = "磁化Ｍx"
            Label6.Text = "磁化Ｍy"
        Else
            Label4.Text = "電流密度は面に垂直方向(Z軸左回り円周方向)の値"
            Label5.Text = "磁化Ｍr"
            Label6.Text = "磁化Ｍz"
        End If

        ' KindField 1 has no extra per-material values, so their labels and text boxes are hidden.
        If KindField = 1 Then
            Label3.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            Label6.Visible = False
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
        End If

        KSmat = 1
        Call MDatDisp(1)
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Any key press in the grid, and any mouse release on it, marks the data as changed, even
        ' if no value changes.
        KdataChange = 1

    End Sub

    Private Sub DataGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGrid1.KeyPress
        ' Ctrl+V, as in ElMa2DDat2: the cell editor that the key may have opened is closed
        ' unstored and the grid takes the focus back.
        If e.KeyChar = Chr(22) Then
            DataGrid1.CancelEdit()
            DataGrid1.Focus()
            PasteTreat()
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' As in ElMa2DDat2: the cell editor that the release of Ctrl+V's V opens is closed.
        If e.KeyCode = Keys.V Then
            DataGrid1.CancelEdit()
            DataGrid1.Focus()
        End If
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Copies the selected cells in the grid's own clipboard format, which PasteTreat can read
        ' back because it accepts tab-separated lines.
        Call Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call PasteTreat()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call CancelTreat()
    End Sub

    Private Sub DataGrid1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGrid1.DataBindingComplete
        ' Columns are fitted to their contents once the table is bound (sizing them while the
        ' columns are added fails under Mono).
        DataGrid1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
    End Sub
End Class
