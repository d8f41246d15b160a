Imports System.Collections.Generic

''' <summary>Faults once found in the solver, the data check and the post-processing, each run on the model that showed it.</summary>
Public Class RegressionTests
    ''' <summary>Copies data file name into a new folder, with the text from replaced by too.</summary>
    Private Shared Function Model(ByVal name As String, Optional ByVal from As String = "", Optional ByVal too As String = "") As String
        Dim dat As String = Path.Combine(TempDir(), name)
        Dim s As String = File.ReadAllText(DataFile(name))
        File.WriteAllText(dat, If(from = "", s, s.Replace(from, too)))
        Return dat
    End Function

    <Fact>
    Public Sub ChargedRegionForceIsIntegralOfRhoE()
        ' cap.dat with charge density 1: ∫ρE dA = -1.
        Dim dat As String = Model("cap.dat", " 1,    2,    0", " 1,    2,    1")
        CalcTests.RunCalc(dat)
        Dim rep() As String = File.ReadAllLines(Path.ChangeExtension(dat, ".rep"))
        Dim i As Integer = Array.FindIndex(rep, Function(l) l.Contains("電荷部が受けるクーロン力")) + 2
        Assert.Equal(-1.0, Val(rep(i).Split(","c)(1)), 3)
    End Sub

    <Fact>
    Public Sub EddyPrescribedValueIsReal()
        Dim dat As String = Model("eddy.dat")
        CalcTests.RunCalc(dat)
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(Path.ChangeExtension(dat, ".rep"))
        Assert.Equal(1.0, t(1)(0), 3)
        Assert.Equal(0.0, t(1)(1), 0.01)
        ' Exact: A = sinh(k(1 - y)) / sinh(k), k² = 2j, so |A| = 0.739 at -8.2° for y = 0.25.
        Assert.Equal(0.739, t(4)(0), 0.002)
        Assert.Equal(-8.2, t(4)(1), 0.2)
    End Sub

    <Fact>
    Public Sub DataCheckReportsUndefinedNodeAndGoesOn()
        DfileInputU(DataFile("cap.dat"))
        NNelem(2, 5) = 99
        Dim n As Integer
        Dim b As List(Of String) = Boxes(Sub() DataCheck(1, n))
        Assert.Contains(b, Function(s) s.Contains("節点番号 99は定義されていません！"))
    End Sub

    <Fact>
    Public Sub ForeignDataFileStopsTheCalculation()
        DfileInputU(DataFile("cap.dat"))
        Dim dat As String = Path.Combine(TempDir(), "other.dat")
        File.WriteAllText(dat, "プログラム名,Other" & vbLf)
        Dim b As List(Of String) = CalcTests.RunCalc(dat)
        Assert.Contains("データエラー|データファイルが違います！", b)
        Assert.False(File.Exists(Path.ChangeExtension(dat, ".rep")))
    End Sub

    <Fact>
    Public Sub RoundingEndsForZeroEddyColumn()
        ' A coil without conductor: the eddy-current maximum is 0.
        Dim dat As String = Model("eddy.dat", "0.3183099,    0", "0,    1")
        Dim b As List(Of String) = MenuTests.Post(3, dat)
        Assert.Contains(b, Function(s) s.StartsWith("ファイル出力理完了|"))
    End Sub

    <Fact>
    Public Sub ReportNameCutsAtTheExtension()
        Fm = "/data/v1.2/cap.dat"
        KdataChange = 0
        Dim f As New ElMa2DCalc
        f.Show()
        Assert.Equal("/data/v1.2/cap.rep", f.TextBox2.Text)
        f.Close()
    End Sub
End Class
