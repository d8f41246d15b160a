''' <summary>
''' Reports the area of a 2D section, or for Ntype 4 the volume of an axisymmetric body, per
''' material and in total. Button1 first checks that the data file opens, loads it with DfileInputU,
''' and then integrates every 8-node element over 3×3 Gauss points into the sum for its material.
''' Button3 and the FileOk handler share KfileOK, so closing the dialog without choosing a file
''' leaves Fm and the text box as they were.
''' </summary>
Public Class ElMa2DVol
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        Try
            ' Opening and closing the reader only proves that the file can be read before
            ' DfileInputU replaces the model with its contents.
            Dim sr As New System.IO.StreamReader(Fm)
            sr.Close()
        Catch
            KfileOK = 0
            MsgBox("構造ファイルが開けません！", , "オープンエラー")
            Exit Sub
        End Try
        Try
            DfileInputU(Fm)
        Catch ex As Exception
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try

        ' Serendipity shape functions of ElMa2DCal3's ShapeFunc, written per node from its local
        ' corner (Sn, Tn): corner, midside on s = 0, midside on t = 0.
        Dim Sn() As Integer = {0, -1, 0, 1, 1, 1, 0, -1, -1}
        Dim Tn() As Integer = {0, -1, -1, -1, 0, 1, 1, 1, 0}
        ' Sums are indexed by material number, and slot 0 stays free until it takes the grand
        ' total after the loop.
        Dim Vol(Nmat) As Double
        Dim Ke, i, j, k As Integer
        Dim s, t, a, b, sh, ds, dt, r, xs, ys, xt, yt As Double
        GausSet()
        For Ke = 1 To Nelem
            For k = 1 To 8
                ' XE and YE take the element's eight node coordinates in its local node order,
                ' which is the order Sn and Tn follow.
                XE(k) = X(NNelem(Ke, k))
                YE(k) = Y(NNelem(Ke, k))
            Next
            For i = 1 To 3
                s = PosGaus(i)
                For j = 1 To 3
                    t = PosGaus(j)
                    r = 0 : xs = 0 : ys = 0 : xt = 0 : yt = 0
                    For k = 1 To 8
                        a = 1 + s * Sn(k)
                        b = 1 + t * Tn(k)
                        If Sn(k) = 0 Then
                            sh = (1 - s * s) * b / 2 : ds = -s * b : dt = (1 - s * s) * Tn(k) / 2
                        ElseIf Tn(k) = 0 Then
                            sh = a * (1 - t * t) / 2 : ds = Sn(k) * (1 - t * t) / 2 : dt = -t * a
                        Else
                            ' At the centre s = t = 0, each corner gives 1·1·(1+1-3)/4 = -1/4 and
                            ' each midside gives 1/2, so the eight values sum to -1 + 2 = 1.
                            sh = a * b * (a + b - 3) / 4
                            ds = Sn(k) * b * (2 * a + b - 3) / 4
                            dt = Tn(k) * a * (a + 2 * b - 3) / 4
                        End If
                        ' r is x interpolated at the Gauss point, and it is used only as the
                        ' radius for Ntype 4.
                        r = r + sh * XE(k)
                        xs = xs + ds * XE(k) : ys = ys + ds * YE(k)
                        xt = xt + dt * XE(k) : yt = yt + dt * YE(k)
                    Next
                    ' Jacobian as in JacobElem; Ntype 4 weights by 2πr as ElemMatrix does.
                    a = (xs * yt - ys * xt) * WeightG(i) * WeightG(j)
                    If Ntype = 4 Then a = a * Dpai * r
                    Vol(NumMat(Ke)) = Vol(NumMat(Ke)) + a
                Next
            Next
        Next

        Dim kl As String = ""
        For k = 1 To Nmat
            ' G6 prints at most six significant digits.
            kl = kl & "材料" & Str(k) & " : " & Format(Vol(k), "G6") & vbCrLf
            Vol(0) = Vol(0) + Vol(k)
        Next
        kl = kl & "合計 : " & Format(Vol(0), "G6")
        If Ntype = 4 Then
            MsgBox(kl, , "軸対称体の体積")
        Else
            MsgBox(kl, , "２次元断面の面積")
        End If
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
        End If
    End Sub

    Private Sub ElMa2DVol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
