Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq

Public Class Pos1Tests
    ''' <summary>等高線図の作画 on the cap.dat report: V = x/2 gives straight vertical lines, |D| = 1 one flat band.</summary>
    <Fact>
    Public Sub CapReportGivesEqualVerticalContours()
        Dim d As String = TempDir()
        Dim dat As String = Path.Combine(d, "cap.dat"), rep As String = Path.Combine(d, "cap.rep")
        File.Copy(DataFile("cap.dat"), dat)
        CalcTests.RunCalc(dat)
        KindPost = 1
        Dim p As New ElMa2DPost
        Boxes(Sub()
                  p.Show()
                  p.TextBox1.Text = dat
                  p.TextBox2.Text = rep
                  p.Button1.PerformClick()
              End Sub)
        ' The newest ElMa2DPos1 is the plot just opened.
        Dim f As ElMa2DPos1 = Application.OpenForms.OfType(Of ElMa2DPos1)().Last()
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(rep)
        For Each n As Integer In t.Keys
            ' Tu holds two entries per node: odd index from report column 0, even index from
            ' column 3.
            Assert.Equal(t(n)(0), Tu(2 * n - 1), 5)
            Assert.Equal(t(n)(3), Tu(2 * n), 5)
        Next
        ' Levels 0 to 1 in steps of 0.1 give 11 values, rounded to absorb float error.
        Assert.Equal(Enumerable.Range(0, 11).Select(Function(k) k / 10), f.Vlevel.Select(Function(v) Math.Round(v, 5)))
        ' The 9 level lines and the two outline sides cross the middle rows at equal steps.
        Dim img As Bitmap = CType(f.PictureBox1.Image, Bitmap), xs As List(Of Integer) = Nothing
        ' Two rows, 40 pixels above and below the middle, check that the lines are straight.
        For Each y As Integer In {img.Height \ 2 - 40, img.Height \ 2 + 40}
            ' The scan starts at x = 1 so x − 1 is valid; each hit is the left edge of a dark
            ' line.
            xs = Enumerable.Range(1, img.Width - 1).Where(
                Function(x) img.GetPixel(x, y).GetBrightness() < 0.2 And img.GetPixel(x - 1, y).GetBrightness() >= 0.2).ToList()
            Assert.Equal(11, xs.Count)
            For k As Integer = 2 To 10
                ' Each gap must be within one pixel of the first gap.
                Assert.InRange(xs(k) - xs(k - 1), xs(1) - xs(0) - 1, xs(1) - xs(0) + 1)
            Next
        Next
        f.RadioButton2.Checked = True
        f.Button4.PerformClick()
        Assert.Equal(2, f.Vlevel.Length)
        img = CType(f.PictureBox1.Image, Bitmap)
        Dim row As Integer = img.Height \ 2
        ' Inset 2 pixels from each outline side, the middle row must hold one colour, so the
        ' two-level plot draws one flat band.
        Assert.Single(Enumerable.Range(xs(0) + 2, xs(10) - xs(0) - 4).Select(Function(x) img.GetPixel(x, row)).Distinct())
        Assert.Contains("全電束密度", f.Label1.Text)
        f.Close()
    End Sub
End Class
