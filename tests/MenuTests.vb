Imports System.Collections.Generic
Imports System.Linq

''' <summary>The menu's own jobs: options, data check, post-processing of the report, end.</summary>
Public Class MenuTests
    ''' <summary>Calculates dat (a copy of cap.dat when Nothing) and opens ElMa2DPost for a post job as the menu does.</summary>
    Friend Shared Function Post(ByVal kind As Integer, ByVal dat As String, ParamArray answers() As DialogResult) As List(Of String)
        Dim m As New ElMa2DMenu
        m.Show()
        ' With no file given, a fresh copy of cap.dat goes to a new folder, so the report written
        ' beside it leaves the shipped data untouched.
        If dat Is Nothing Then
            dat = Path.Combine(TempDir(), "cap.dat")
            File.Copy(DataFile("cap.dat"), dat)
        End If
        CalcTests.RunCalc(dat)
        Return OpenPost(kind, dat, answers)
    End Function

    ''' <summary>Opens ElMa2DPost for a post job on dat and its report, as the menu does.</summary>
    Friend Shared Function OpenPost(ByVal kind As Integer, ByVal dat As String, ParamArray answers() As DialogResult) As List(Of String)
        ' KindPost is set before ElMa2DPost is built, because the post form reads the job kind
        ' from it.
        KindPost = kind
        Dim p As New ElMa2DPost
        Return Boxes(Sub()
                         p.Show()
                         p.TextBox1.Text = dat
                         ' The report path is the data path with .rep, where RunCalc writes it.
                         p.TextBox2.Text = Path.ChangeExtension(dat, ".rep")
                         p.Button1.PerformClick()
                     End Sub, answers)
    End Function

    <Fact>
    Public Sub OptionToggleIsKeptForTheNextStart()
        Dim m As New ElMa2DMenu
        m.Show()
        Dim was As Integer = Koption(1)
        m.MenuOpt1.PerformClick()
        Assert.Equal(1 - was, Koption(1))
        ' Restoring the variable before opening a second menu proves the new value was stored and
        ' read back at start.
        Koption(1) = was
        Dim m2 As New ElMa2DMenu
        m2.Show()
        Assert.Equal(1 - was, Koption(1))
        Assert.Equal(was = 0, m2.MenuOpt1.Checked)
        ' Toggling again restores the stored option for later tests.
        m2.MenuOpt1.PerformClick()
        m.Close() : m2.Close()
    End Sub

    <Fact>
    Public Sub DataCheckPassesAGoodModel()
        Dim m As New ElMa2DMenu
        m.Show()
        DfileInputU(DataFile("cap.dat"))
        Assert.Equal({"データＯＫ|データのエラーチェックが終了しました！"}, Boxes(Sub() m.MenuFile8.PerformClick()))
        m.Close()
    End Sub

    <Fact>
    Public Sub MainValuesAreShownAndCopied()
        ' The Yes reply accepts the question the job asks; the last box carries the main values.
        Dim b As String = Post(4, Nothing, DialogResult.Yes).Last()
        Assert.StartsWith("解析結果の主要値表示|capacitor test", b)
        Assert.Contains("＜最大値データ＞", b)
        Assert.Contains("＜最大値データ＞", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub RoundedCopyReplacesTheReport()
        Dim b As List(Of String) = Post(3, Nothing)
        Assert.Equal("ファイル出力理完了|端数処理した解析結果のファイル出力が終了しました。", b.Last())
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(Path.ChangeExtension(Fm, ".rep"))
        Assert.Equal(13, t.Count)
        ' Node 7 must read 0.5 to four decimals in the rounded report.
        Assert.Equal(0.5, t(7)(0), 4)
    End Sub

    ''' <summary>A report without its marker lines (here a copy of the data file) is refused by each post job, and no plot stays open.</summary>
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    <InlineData(4)>
    Public Sub ReportWithoutMarkersIsRefused(ByVal kind As Integer)
        Dim dat As String = Path.Combine(TempDir(), "cap.dat")
        File.Copy(DataFile("cap.dat"), dat)
        ' A copy of the data file serves as the report, so it lacks the report's marker lines.
        File.Copy(dat, Path.ChangeExtension(dat, ".rep"))
        Assert.Equal({"ファイルエラー|結果データファイルを読み込めません！"}, OpenPost(kind, dat))
        ' A failed read must not leave a visible contour plot form behind.
        Assert.DoesNotContain(Application.OpenForms.OfType(Of ElMa2DPos1)(), Function(f) f.Visible)
    End Sub

    <Fact>
    Public Sub RecentFileAsksFirstWhenTheModelChanged()
        Dim m As New ElMa2DMenu
        m.Show()
        UFileB(1) = DataFile("cap.dat")
        KdataChange = 1
        ' Answering No to the single question must open no data form.
        Assert.Equal(1, Boxes(Sub() m.UseFileB1.PerformClick(), DialogResult.No).Count)
        Assert.Empty(Application.OpenForms.OfType(Of AnalDat6)())
        KdataChange = 0
        m.Close()
    End Sub

    <Fact>
    Public Sub EndAsksFirstWhenTheModelChanged()
        Dim m As New ElMa2DMenu
        m.Show()
        KdataChange = 1
        Assert.Equal(1, Boxes(Sub() m.MenuEnd.PerformClick(), DialogResult.No).Count)
        ' Declining the end question keeps the program running and the change flag untouched.
        Assert.Equal(1, KdataChange)
        ' KdataChange is reset so later tests are not asked.
        KdataChange = 0
        m.Close()
    End Sub
End Class
