Imports System.Collections.Generic
Imports System.Linq

Public Class CalcTests
    ''' <summary>Reads the node table of a report: node number -> its values.</summary>
    Friend Shared Function NodeTable(ByVal rep As String) As Dictionary(Of Integer, Double())
        Dim t As New Dictionary(Of Integer, Double())
        Dim lines() As String = File.ReadAllLines(rep)
        ' Data rows start two lines below the heading line.
        Dim i As Integer = Array.FindIndex(lines, Function(l) l.Contains("節点の計算出力")) + 2
        While i < lines.Length
            Dim p() As String = lines(i).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim n As Integer
            ' The table ends at the first line that has fewer than two fields or whose first field
            ' is not an integer node number.
            If p.Length < 2 OrElse Not Integer.TryParse(p(0).Trim(), n) Then Exit While
            ' Val turns a non-numeric field into 0 rather than failing, and a repeated node number
            ' keeps its last row.
            t(n) = p.Skip(1).Select(Function(s) Val(s)).ToArray()
            i += 1
        End While
        Return t
    End Function

    ''' <summary>Runs 解析計算の実行 as the menu does (ElMa2DCalc → ElMa2DCal3) on a data file.</summary>
    Friend Shared Function RunCalc(ByVal dat As String, Optional ByVal rep As String = Nothing) As List(Of String)
        ' By default the report goes next to the data file with a .rep extension.
        If rep Is Nothing Then rep = Path.ChangeExtension(dat, ".rep")
        ' KdataChange is cleared before the calculation form opens.
        KdataChange = 0
        Dim f As New ElMa2DCalc
        Return Boxes(Sub()
                         f.Show()
                         f.TextBox1.Text = dat
                         f.TextBox2.Text = rep
                         f.Button1.PerformClick()
                         Application.DoEvents()
                     End Sub)
    End Function

    <Fact>
    Public Sub CapacitorGivesLinearPotential()
        Dim d As String = TempDir()
        Dim dat As String = Path.Combine(d, "cap.dat")
        File.Copy(DataFile("cap.dat"), dat)
        Dim boxes As List(Of String) = RunCalc(dat)
        Assert.Contains(boxes, Function(b) b.StartsWith("計算確認|計算が終了しました。"))
        Dim t As Dictionary(Of Integer, Double()) = NodeTable(Path.Combine(d, "cap.rep"))
        Assert.Equal(13, t.Count)
        For Each n As Integer In t.Keys
            ' For cap.dat the first value is x/2 at every node, so the node at x = 2 gets 1 and
            ' the nodes at x = 0 get 0.
            Assert.Equal(X(n) / 2, t(n)(0), 3)
            ' The second value is -1 at every node.
            Assert.Equal(-1.0, t(n)(1), 3)
        Next
    End Sub
End Class
