Imports System.Collections.Generic
Imports System.Linq

Public Class EditTests
    ''' <summary>Runs a dialog of the data menu on cap.dat: its text boxes get the texts, then 設定.</summary>
    Private Shared Function RunOnCap(ByVal f As Form, ByVal box1 As TextBox, ByVal text1 As String, ByVal box2 As TextBox, ByVal text2 As String) As List(Of String)
        DfileInputU(DataFile("cap.dat"))
        KdataChange = 0
        Return Boxes(Sub()
                         f.Show()
                         box1.Text = text1
                         If box2 IsNot Nothing Then box2.Text = text2
                         CType(f.Controls("Button1"), Button).PerformClick()
                     End Sub)
    End Function

    <Fact>
    Public Sub MoveShiftsTheModel()
        Dim f As New AnalDat8
        RunOnCap(f, f.TextBox1, "10", f.TextBox2, "5")
        Assert.Equal(1, KdataChange)
        Assert.Equal(10.0F, X(1))
        Assert.Equal(5.0F, Y(1))
        Dim dat As String = Path.Combine(TempDir(), "moved.dat")
        Boxes(Sub() DfileOutU(dat))
        Assert.Contains(CalcTests.RunCalc(dat), Function(b) b.StartsWith("計算確認|計算が終了しました。"))
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(Path.ChangeExtension(dat, ".rep"))
        For Each n As Integer In t.Keys
            Assert.Equal((X(n) - 10) / 2, t(n)(0), 3)
        Next
    End Sub

    <Fact>
    Public Sub DeleteRenumbersTheNodes()
        Dim f As New Elem2Del1
        RunOnCap(f, f.TextBox1, "2", f.TextBox2, "2")
        Assert.Equal(1, KdataChange)
        Assert.Equal(1, Nelem)
        Assert.Equal(8, Npoint)
        Assert.Equal({1, 2, 3, 5, 8, 7, 6, 4}, Enumerable.Range(1, 8).Select(Function(j) NNelem(1, j)))
        Assert.Equal(1.0F, X(8))
        Assert.Equal(1.0F, Y(8))
    End Sub

    <Fact>
    Public Sub DeleteRefusesANumberPastTheLast()
        Dim f As New Elem2Del1
        Dim boxes As List(Of String) = RunOnCap(f, f.TextBox1, "2", f.TextBox2, "3")
        Assert.Contains("入力エラー|要素番号が間違っています！", boxes)
        Assert.Equal(2, Nelem)
    End Sub
End Class
