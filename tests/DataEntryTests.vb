Imports System.Linq
Imports System.Reflection

Public Class DataEntryTests
    ''' <summary>Types one table of ElMa2DDat2 as a user would (cells, then a key) and presses 設定.</summary>
    Private Shared Function Enter(ByVal f As ElMa2DDat2, ByVal rows As String()()) As ElMa2DDat2
        For i As Integer = 0 To rows.Length - 1
            For j As Integer = 0 To rows(i).Length - 1
                f.DataGrid1.Rows(i).Cells(j + 1).Value = rows(i)(j)
            Next
        Next
        f.DataGrid1.EndEdit()
        f.GetType().GetMethod("DataGrid1_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(f, {f.DataGrid1, New KeyEventArgs(Keys.Enter)})
        f.Button1.PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of ElMa2DDat2)().LastOrDefault()
    End Function

    <Fact>
    Public Sub NewModelIsTypedThroughTheTables()
        Mprop = 0 : Ndim = 0
        Dim menu As New ElMa2DMenu
        menu.Show()
        Nelem = 0 : Npoint = 0 : Nbound = 0 : Nflux = 0 : NelecP = 0 : Nmat = 0
        Koption(2) = 1 : Koption(3) = 1
        Dim d1 As New ElMa2DDat1
        d1.Show()
        d1.TextBox3.Text = "13" : d1.TextBox4.Text = "2" : d1.TextBox5.Text = "1" : d1.TextBox6.Text = "6"
        d1.Button1.PerformClick()
        Dim f As ElMa2DDat2 = Application.OpenForms.OfType(Of ElMa2DDat2)().Single()
        f = Enter(f, {New String() {"1", "1", "2", "3", "7", "11", "10", "9", "6"},
                      New String() {"1", "3", "4", "5", "8", "13", "12", "11", "7"}})
        Dim xy As New List(Of String())
        For n As Integer = 0 To 12
            xy.Add(New String() {CStr(0.5 * {0, 1, 2, 3, 4, 0, 2, 4, 0, 1, 2, 3, 4}(n)), CStr(0.5 * {0, 0, 0, 0, 0, 1, 1, 1, 2, 2, 2, 2, 2}(n))})
        Next
        f = Enter(f, xy.ToArray())
        Assert.Equal(3, f.DataGrid1.Columns.Count)
        f = Enter(f, {New String() {"2", "0"}})
        f = Enter(f, {New String() {"1", "1", "0"}, New String() {"6", "1", "0"}, New String() {"9", "1", "0"},
                      New String() {"5", "1", "1"}, New String() {"8", "1", "1"}, New String() {"13", "1", "1"}})
        Assert.Empty(Application.OpenForms.OfType(Of ElMa2DDat2)())
        Assert.Equal({0, 1, 3, 4, 5, 8, 13, 12, 11, 7}, Enumerable.Range(0, 10).Select(Function(j) If(j < 2, If(j = 0, 0, NumMat(2)), NNelem(2, j - 1))).ToArray())
        Assert.Equal(1.5F, X(12)) : Assert.Equal(1.0F, Y(12))
        Assert.Equal(2.0F, DataMat(1, 1))
        Assert.Equal(13, Nrest(6)) : Assert.Equal(1.0F, Vrest(6))
        Dim nerr As Integer
        Assert.Empty(Boxes(Sub() DataCheck(0, nerr)))
        Assert.Equal(0, nerr)
        For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            fm.Close()
        Next
    End Sub
End Class
