''' <summary>
''' Runs ElMa2DVol on a planar and an axisymmetric data file and expects exactly one message box,
''' giving the per-material and total area or volume.
''' </summary>
Public Class VolTests
    ''' <summary>体積計算の実行 as the menu opens it: ElMa2DVol, file typed in, 設定.</summary>
    <Theory>
    <InlineData("cap.dat", "２次元断面の面積|材料 1 : 2" & vbCrLf & "合計 : 2")>
    <InlineData("ring.dat", "軸対称体の体積|材料 1 : 9.42478" & vbCrLf & "合計 : 9.42478")>
    Public Sub AreaOrVolumePerMaterial(ByVal dat As String, ByVal box As String)
        Dim f As New ElMa2DVol
        Assert.Equal({box}, Boxes(Sub()
                                      f.Show()
                                      f.TextBox1.Text = DataFile(dat)
                                      f.Button1.PerformClick()
                                  End Sub))
    End Sub
End Class
