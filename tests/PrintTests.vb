Imports System.Linq

Public Class PrintTests
    ''' <summary>
    ''' ベクトル図の作画 as the menu opens it (ElMa2DPost, KindPost 2 → ElMa2DPos6) on the report of
    ''' cap.dat, then コピー印刷 to the stand-in printer (CUPS-PDF): a PDF lands in ~/PDF and the
    ''' program goes on.
    ''' </summary>
    <Fact>
    Public Sub VectorPlotPrintsToPdf()
        Dim d As String = TempDir()
        Dim dat As String = Path.Combine(d, "cap.dat")
        File.Copy(DataFile("cap.dat"), dat)
        CalcTests.RunCalc(dat)
        KindPost = 2
        Dim post As New ElMa2DPost
        post.Show()
        post.TextBox1.Text = dat
        post.TextBox2.Text = Path.Combine(d, "cap.rep")
        post.Button1.PerformClick()
        Dim plot As ElMa2DPos6 = Application.OpenForms.OfType(Of ElMa2DPos6)().Last()
        Application.DoEvents()
        Dim pdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before As DateTime = DateTime.Now.AddSeconds(-1)
        plot.Button1.PerformClick()
        Dim pdf As String = Nothing
        For i As Integer = 1 To 100
            If Directory.Exists(pdfDir) Then
                pdf = Directory.GetFiles(pdfDir, "*.pdf").FirstOrDefault(Function(p) File.GetLastWriteTime(p) >= before)
            End If
            If pdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Assert.NotNull(pdf)
        Assert.True(plot.Visible)
        plot.Close()
    End Sub
End Class
