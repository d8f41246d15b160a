Imports System.Linq
Imports System.Reflection

Public Class DataEntryTests
    ''' <summary>Types one table of ElMa2DDat2 as a user would (cells, then a key) and presses 設定.</summary>
    Private Shared Function Enter(ByVal f As ElMa2DDat2, ByVal rows As String()()) As ElMa2DDat2
        For i As Integer = 0 To rows.Length - 1
            For j As Integer = 0 To rows(i).Length - 1
                ' Cells are filled from the second column, so rows(i)(0) lands in column 1.
                f.DataGrid1.Rows(i).Cells(j + 1).Value = rows(i)(j)
            Next
        Next
        ' EndEdit commits the cell being edited before the key handler reads the grid.
        f.DataGrid1.EndEdit()
        ' The private key handler is called through reflection because pressing a key in a hidden
        ' test form does not reach it.
        f.GetType().GetMethod("DataGrid1_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(f, {f.DataGrid1, New KeyEventArgs(Keys.Enter)})
        f.Button1.PerformClick()
        Application.DoEvents()
        ' After 設定, either a new ElMa2DDat2 holds the next table or no form is left, and in that
        ' case Nothing is returned.
        Return Application.OpenForms.OfType(Of ElMa2DDat2)().LastOrDefault()
    End Function

    ''' <summary>Opens ElMa2DDat2 on a data file at the element (0), node (1) or material (2) table.</summary>
    Private Shared Function Open(ByVal dat As String, ByVal stage As Integer) As ElMa2DDat2
        DfileInputU(DataFile(dat))
        KdataChange = 0
        ' Stage 0 sets Koption(2), stage 1 sets Koption(3), and stage 2 clears both; these are the
        ' flags the form reads to choose its first table.
        Koption(2) = If(stage = 0, 1, 0) : Koption(3) = If(stage = 1, 1, 0)
        Dim f As New ElMa2DDat2
        f.Show()
        Return f
    End Function

    ''' <summary>A key pressed in the grid.</summary>
    Private Shared Sub Key(ByVal f As ElMa2DDat2, ByVal k As Keys)
        f.GetType().GetMethod("DataGrid1_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(f, {f.DataGrid1, New KeyEventArgs(k)})
    End Sub

    ''' <summary>
    ''' Ctrl+V as the grid gets it under Mono when Ctrl is let go quickly: V down (which opens the
    ''' cell editor), its character Chr(22), V up.
    ''' </summary>
    Private Shared Sub CtrlV(ByVal g As DataGridView)
        ' The codes are the Windows key-down, character and key-up messages; 22 is the character
        ' Ctrl+V produces.
        For Each m As Integer() In {New Integer() {&H100, Keys.V}, New Integer() {&H102, 22}, New Integer() {&H101, Keys.V}}
            ' Control.WndProc is fetched through reflection and invoked on the grid, so the grid's
            ' own message handling sees each message.
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance) _
                .Invoke(g, {Message.Create(g.Handle, m(0), New IntPtr(m(1)), IntPtr.Zero)})
        Next
    End Sub

    <Fact>
    Public Sub CtrlVLeavesTheSegmentCountTableAlone()
        Dim f As ElMa2DDat2 = Open("bh2.dat", 2)
        Dim mu As Single = DataMat(1, 1)
        Clipboard.SetText("7")
        f.DataGrid1.CurrentCell = f.DataGrid1(1, 0)
        CtrlV(f.DataGrid1)
        ' On the bh2.dat material stage the segment-count table is shown, so a paste there must
        ' leave the permeability in DataMat untouched.
        Assert.Equal(mu, DataMat(1, 1))
        Assert.Equal("物性区分数", f.DataGrid1.Columns(1).HeaderText)
        Assert.False(f.DataGrid1.IsCurrentCellInEditMode)
        f.Close()
    End Sub

    ''' <summary>Ctrl+V in the node table and in the permeability curve pastes once and leaves no cell editor open.</summary>
    <Fact>
    Public Sub CtrlVPastesAsTheButtonDoes()
        Dim f As ElMa2DDat2 = Open("cap.dat", 1)
        Clipboard.SetText("3" & vbTab & "4" & vbCrLf)
        ' Row 12 is node 13, and the tab-separated text fills its X and Y.
        f.DataGrid1.CurrentCell = f.DataGrid1(1, 12)
        CtrlV(f.DataGrid1)
        Assert.Equal({3.0F, 4.0F}, {X(13), Y(13)})
        Assert.False(f.DataGrid1.IsCurrentCellInEditMode)
        f.Close()
        DfileInputU(DataFile("bh2.dat"))
        Dim d4 As New ElMa2DDat4
        d4.Show()
        Clipboard.SetText("5" & vbTab & "2")
        d4.DataGrid1.CurrentCell = d4.DataGrid1(1, 0)
        CtrlV(d4.DataGrid1)
        Assert.False(d4.DataGrid1.IsCurrentCellInEditMode)
        ' The curve table reaches BMat and Rmyu only when its 設定 button is pressed.
        d4.Button1.PerformClick()
        Assert.Equal({5.0F, 2.0F}, {BMat(1, 0), Rmyu(1, 0)})
        d4.Close()
    End Sub

    <Fact>
    Public Sub PasteBelowADeletedRowLandsOnTheRowShownAndUndoes()
        Dim f As ElMa2DDat2 = Open("cap.dat", 2)
        ' The first 設定 moves the form from the material table to the constraint table.
        f.Button1.PerformClick()
        ' The constraint table: node 1 is deleted, then 7 pasted as the value of node 9.
        f.DataGrid1.Rows(0).Cells(1).Value = "-1"
        f.DataGrid1.EndEdit()
        f.DataGrid1.CurrentCell = f.DataGrid1(3, 2)
        Clipboard.SetText("7")
        ' Row 2 of the shown grid is still node 9 after node 1 is marked with -1, so the pasted 7
        ' goes to Vrest(2), which belongs to node 9 once the arrays close up.
        f.Button5.PerformClick()
        Assert.Equal({0, 6, 9, 5, 8, 13}, Nrest)
        Assert.Equal({0, 0, 7, 1, 1, 1}, Vrest)
        ' Undo clears only the paste, and node 1 stays deleted.
        f.Button6.PerformClick()
        Assert.Equal({0, 6, 9, 5, 8, 13}, Nrest)
        Assert.Equal({0, 0, 0, 1, 1, 1}, Vrest)
        f.Close()
    End Sub

    <Fact>
    Public Sub BulkMaterialEndedAtOnceKeepsTheTable()
        Dim f As ElMa2DDat2 = Open("cap.dat", 0)
        ' -1 ends the bulk material input at its first prompt.
        Inputs.Enqueue("-1")
        Boxes(Sub() f.Button3.PerformClick())
        ' The grid must stay scrolled to the top after the input ends.
        Assert.Equal(0, f.DataGrid1.FirstDisplayedScrollingRowIndex)
        f.Close()
    End Sub

    <Fact>
    Public Sub BulkMaterialSurvivesACancelAndSet()
        Dim f As ElMa2DDat2 = Open("cap.dat", 0)
        ' Two materials give the prompts a second material number to accept.
        Nmat = 2
        ReDim DataMat(2, 2)
        Key(f, Keys.Enter)
        ' The queued answers run out with Nothing, yet the values already given must survive the
        ' following 設定.
        For Each t As String In {"1", "2", "2", Nothing}
            Inputs.Enqueue(t)
        Next
        Boxes(Sub() f.Button3.PerformClick())
        f.Button1.PerformClick()
        ' Both elements end with material 2, and the change is flagged.
        Assert.Equal({0, 2, 2}, NumMat)
        Assert.Equal(1, KdataChange)
        Application.OpenForms.OfType(Of ElMa2DDat2)().Last().Close()
    End Sub

    <Fact>
    Public Sub ScalingKeepsTheTypedCoordinates()
        Dim f As ElMa2DDat2 = Open("cap.dat", 1)
        ' Node 5 is typed as x = 3 but not yet stored when the scaling asks for its factor.
        f.DataGrid1.Rows(4).Cells(1).Value = "3"
        f.DataGrid1.EndEdit()
        Inputs.Enqueue("2")
        Boxes(Sub() f.Button3.PerformClick())
        ' The typed 3 was taken before scaling, so 3·2 = 6, while node 2 goes from 0.5 to 1.
        Assert.Equal(6.0F, X(5))
        Assert.Equal(1.0F, X(2))
        f.Close()
    End Sub

    <Fact>
    Public Sub EddyKindTakesTheAutomaticBoundary()
        DfileInputU(DataFile("cap.dat"))
        Dim d1 As New ElMa2DDat1
        d1.Show()
        ' cap.dat opens with RadioButton6 checked.
        Assert.True(d1.RadioButton6.Checked)
        ' Choosing RadioButton4 switches the boundary to kind 0, and RadioButton5 shows it.
        d1.RadioButton4.PerformClick()
        Assert.Equal(0, KindBound)
        Assert.True(d1.RadioButton5.Checked)
        d1.Close()
    End Sub

    <Fact>
    Public Sub NewModelIsTypedThroughTheTables()
        ' Mprop and Ndim are cleared before the menu is shown.
        Mprop = 0 : Ndim = 0
        Dim menu As New ElMa2DMenu
        menu.Show()
        ' Every count is zeroed, and both flags are set, so the form opens at the element table.
        Nelem = 0 : Npoint = 0 : Nbound = 0 : Nflux = 0 : NelecP = 0 : Nmat = 0
        Koption(2) = 1 : Koption(3) = 1
        Dim d1 As New ElMa2DDat1
        d1.Show()
        ' The counts typed match the tables entered next: 13 node rows, 2 element rows, 1 material
        ' row and 6 constraint rows.
        d1.TextBox3.Text = "13" : d1.TextBox4.Text = "2" : d1.TextBox5.Text = "1" : d1.TextBox6.Text = "6"
        d1.Button1.PerformClick()
        Dim f As ElMa2DDat2 = Application.OpenForms.OfType(Of ElMa2DDat2)().Single()
        ' Each element row is its material followed by its eight nodes.
        f = Enter(f, {New String() {"1", "1", "2", "3", "7", "11", "10", "9", "6"},
                      New String() {"1", "3", "4", "5", "8", "13", "12", "11", "7"}})
        Dim xy As New List(Of String())
        For n As Integer = 0 To 12
            ' Coordinates are 0.5 times a 5×3 grid, so node 12 at index 11 is (1.5, 1.0).
            xy.Add(New String() {CStr(0.5 * {0, 1, 2, 3, 4, 0, 2, 4, 0, 1, 2, 3, 4}(n)), CStr(0.5 * {0, 0, 0, 0, 0, 1, 1, 1, 2, 2, 2, 2, 2}(n))})
        Next
        f = Enter(f, xy.ToArray())
        Assert.Equal(3, f.DataGrid1.Columns.Count)
        f = Enter(f, {New String() {"2", "0"}})
        f = Enter(f, {New String() {"1", "1", "0"}, New String() {"6", "1", "0"}, New String() {"9", "1", "0"},
                      New String() {"5", "1", "1"}, New String() {"8", "1", "1"}, New String() {"13", "1", "1"}})
        ' After the last table no ElMa2DDat2 remains open.
        Assert.Empty(Application.OpenForms.OfType(Of ElMa2DDat2)())
        ' The expected array is {0, NumMat(2), NNelem(2, 1..8)}, which checks the second element
        ' row as typed.
        Assert.Equal({0, 1, 3, 4, 5, 8, 13, 12, 11, 7}, Enumerable.Range(0, 10).Select(Function(j) If(j < 2, If(j = 0, 0, NumMat(2)), NNelem(2, j - 1))).ToArray())
        Assert.Equal(1.5F, X(12)) : Assert.Equal(1.0F, Y(12))
        Assert.Equal(2.0F, DataMat(1, 1))
        Assert.Equal(13, Nrest(6)) : Assert.Equal(1.0F, Vrest(6))
        Dim nerr As Integer
        ' A model entered this way shows no message from DataCheck and reports no errors.
        Assert.Empty(Boxes(Sub() DataCheck(0, nerr)))
        Assert.Equal(0, nerr)
        ' OpenForms is copied first because closing a form removes it from the live collection.
        For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            fm.Close()
        Next
    End Sub
End Class
