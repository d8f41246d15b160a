Imports System.Collections.Generic
Imports System.Linq

Public Class Cal2Tests
    <Fact>
    Public Sub NonlinearCurveRunsThroughSettings()
        Dim d As String = TempDir()
        Dim dat As String = Path.Combine(d, "bh2.dat")
        Dim rep As String = Path.Combine(d, "bh2.rep")
        File.Copy(DataFile("bh2.dat"), dat)
        CalcTests.RunCalc(dat)
        Dim f As ElMa2DCal2 = Application.OpenForms.OfType(Of ElMa2DCal2)().Single()
        Assert.True(f.TextBox1.Visible)

        ' Two materials, so environment material 3 is refused and the form stays open.
        f.TextBox1.Text = "20"
        f.TextBox2.Text = "0.0001"
        f.TextBox3.Text = "3"
        Dim msgs As List(Of String) = Boxes(Sub() f.Button1.PerformClick())
        Assert.Equal({"入力データエラー|環境材料番号が正しくありません！"}, msgs)
        Assert.False(f.IsDisposed)
        Assert.False(File.Exists(rep))

        ' Material 0 is accepted, and the calculation runs to the end.
        f.TextBox3.Text = "0"
        msgs = Boxes(Sub()
                          f.Button1.PerformClick()
                          ' DoEvents lets the pending window messages run before the form's state
                          ' is checked.
                          Application.DoEvents()
                      End Sub)
        Assert.True(f.IsDisposed)
        Assert.Contains(msgs, Function(b) b.StartsWith("計算確認|計算が終了しました。"))
        Dim lines() As String = File.ReadAllLines(rep)
        Assert.Contains("最大繰返し計算回数, 20", lines)
        ' The report prints the tolerance without its leading zero, so the expected line is
        ' ".0001".
        Assert.Contains("収束基準誤差率, .0001", lines)
        Dim passes As Integer = Val(lines.Single(Function(l) l.StartsWith("繰返し計算回数,")).Split(","c)(1))
        ' Passes between 3 and 19 show the nonlinear loop both iterated and converged before the
        ' limit of 20.
        Assert.InRange(passes, 3, 19)
        ' Series path: B = μ1(B)·H1 = H2 with H1 + H2 = 1 and μ1 = 3 - 2B gives B = (3 - √3)/2.
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(rep)
        ' (3 - √3)/2 ≈ 0.634, so node 3 is expected at about 0.366 to three decimals.
        Assert.Equal(1 - (3 - Math.Sqrt(3)) / 2, t(3)(0), 3)
    End Sub
End Class
