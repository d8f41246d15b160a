Public Class ElMa2DCal2
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Mate As Integer
        ' Kmg is 1 when some material is magnetised; then the environment must name a material.
        Dim Kmg As Integer = 0
        Dim Kenv As Integer = Val(TextBox3.Text)
        If KindField = 2 Then
            For Mate = 1 To Nmat
                If DataMat(Mate, 2) <> 0 Or DataMat(Mate, 3) <> 0 Then Kmg = 1
            Next
        End If
        ' NKmax = 0 marks a nonlinear run, whose count and ratio fields are shown. All values are
        ' checked before any is stored, so a refused entry leaves NKmax at 0.
        If NKmax = 0 Then
            If Val(TextBox1.Text) < 1 Then
                MsgBox("最大繰返し計算回数は1以上にしてください！", , "入力データエラー")
                Exit Sub
            End If
            If Val(TextBox2.Text) <= 0 Then
                MsgBox("収束基準誤差率は正の値にしてください！", , "入力データエラー")
                Exit Sub
            End If
        End If
        If Kenv < Kmg Or Kenv > Nmat Then
            MsgBox("環境材料番号が正しくありません！", , "入力データエラー")
            Exit Sub
        End If
        If NKmax = 0 Then
            NKmax = Val(TextBox1.Text)
            EpsCalc = Val(TextBox2.Text)
        End If
        KMenv = Kenv
        CalcRes = ""
        Dim dForm3 As New ElMa2DCal3()
        dForm3.Show()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub ElMa2DCal2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If NKmax > 0 Then
            Label2.Visible = False
            TextBox1.Visible = False
            Label3.Visible = False
            TextBox2.Visible = False
        End If
    End Sub
End Class
