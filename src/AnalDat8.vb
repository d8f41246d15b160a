''' <summary>
''' Moves every node of the model by the offsets typed into the two boxes, and closes at once when
''' no elements or nodes are loaded.
''' </summary>
Public Class AnalDat8
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Val gives 0 for blank or non-numeric text, so an empty box leaves that coordinate as it
        ' is.
        Dim dx As Single = Val(TextBox1.Text)
        Dim dy As Single = Val(TextBox2.Text)
        Dim i As Integer
        For i = 1 To Npoint
            X(i) = X(i) + dx
            Y(i) = Y(i) + dy
        Next
        KdataChange = 1
        MsgBox("構造モデルを移動しました。", , "処理終了")
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub AnalDat8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", MsgBoxStyle.OkOnly, "データエラー")
            Close()
        End If
    End Sub
End Class
