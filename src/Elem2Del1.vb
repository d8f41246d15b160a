''' <summary>
''' Deletes a range of element numbers typed into two boxes after checking that 1 ≤ first ≤ last ≤
''' Nelem, and then sets KdataChange. Val turns an empty or non-numeric box into 0, which the first
''' test rejects. Load shows the valid range from the current Nelem.
''' </summary>
Public Class Elem2Del1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim k1 As Integer = Val(TextBox1.Text)
        Dim k2 As Integer = Val(TextBox2.Text)
        Dim k As Integer
        If k1 < 1 Or k2 > Nelem Or k1 > k2 Then
            MsgBox("要素番号が間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        ' From the last number down, so the numbers still to delete keep their elements.
        For k = k2 To k1 Step -1
            ElMa2DMenu.ElemDelete(k)
        Next
        KdataChange = 1
        MsgBox("要素" & Str(k1) & " ～" & Str(k2) & " を削除しました。", , "処理終了")
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Elem2Del1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label4.Text = "（要素番号 1 ～" & Str(Nelem) & "）"
    End Sub
End Class
