Imports System.Collections.Generic

Public Class AnalDat6Tests
    ''' <summary>Opens AnalDat6 as the menu does (InOut set first) on a file and clicks 設定.</summary>
    Private Shared Function Run(ByVal io As Integer, ByVal dat As String) As List(Of String)
        ' InOut must be set before the form is created: the tests use 0 to read a file and 1 to
        ' save one.
        InOut = io
        Dim f As New AnalDat6
        Return Boxes(Sub()
                         f.Show()
                         f.TextBox1.Text = dat
                         f.Button1.PerformClick()
                     End Sub)
    End Function

    <Fact>
    Public Sub ReadsDataFileIntoModel()
        DirOpen = TempDir()
        ' Nelem and Nboundb are zeroed and KdataChange is set first, so the asserts can only pass
        ' if the read overwrote them and cleared the change flag.
        Nelem = 0 : Nboundb = 0 : KdataChange = 1
        Run(0, DataFile("cap.dat"))
        Assert.Equal(2, Nelem)
        Assert.Equal(13, Npoint)
        Assert.Equal(3, NNelem(2, 1))
        Assert.Equal(2.0F, X(5))
        Assert.Equal(2.0F, DataMat(1, 1))
        Assert.Equal(6, Nboundb)
        Assert.Equal(0, KdataChange)
        Assert.Equal(DataFile("cap.dat"), UFileB(1))
    End Sub

    <Fact>
    Public Sub SavesAndReadsBack()
        Dim d As String = TempDir()
        DirOpen = d
        Dim dat As String = Path.Combine(d, "cap.dat")
        File.Copy(DataFile("cap.dat"), dat)
        Run(0, dat)
        Title = "changed"
        Koption(1) = 1
        Assert.Contains("ファイル保存完了|データをファイルへ保存しました。", Run(1, dat))
        ' Saving over an existing file leaves its earlier contents in a .bak file next to it.
        Assert.Equal(File.ReadAllText(DataFile("cap.dat")), File.ReadAllText(Path.Combine(d, "cap.bak")))
        ' These values are reset so that the second read has to restore them from the saved file,
        ' including Vrest(6) = 1 from the constraint table.
        Title = "" : Nelem = 0 : Vrest(6) = 0
        Run(0, dat)
        Assert.Equal("changed", Title)
        Assert.Equal(2, Nelem)
        Assert.Equal(1.0F, Vrest(6))
        Assert.Equal(dat, UFileB(1))
        ' After reading, UFileB(1) holds the file just read, and entry 2 holds something else.
        Assert.NotEqual(dat, UFileB(2))
    End Sub
End Class
