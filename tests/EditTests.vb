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
End Class
