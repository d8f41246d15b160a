Public Class AnalDat6
    ''' <summary>
    ''' Reads the data file into the model (InOut = 0) or saves the model to it (InOut = 1), then
    ''' puts the file at the top of the recent-file list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        If InOut = 0 Then
            Try
                Dim sr As New System.IO.StreamReader(Fm)
                sr.Close()
            Catch
                MsgBox("構造ファイルが開けません！", , "オープンエラー")
                Exit Sub
            End Try
            Try
                DfileInputU(Fm)
            Catch
                MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
                Exit Sub
            End Try
            Nboundb = Nbound
            Nfluxb = Nflux
            NelecPb = NelecP
        Else
            ' With the backup option on, the old file is kept beside the new one as .bak.
            If Koption(1) > 0 And System.IO.File.Exists(Fm) Then
                Dim FileN As String = ""
                FileName(Fm, FileN)
                System.IO.File.Copy(Fm, FileN + ".bak", True)
            End If
            DfileOutU(Fm)
        End If
        KdataChange = 0
        UFileB(0) = Fm
        UFileAddB()
        KnewUFileB = 1
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fd As FileDialog = OpenFileDialog1
        If InOut > 0 Then fd = SaveFileDialog1
        KfileOK = 0
        fd.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        fd.FilterIndex = 2
        fd.FileName = TextBox1.Text
        fd.ShowDialog()
        ' KfileOK is set only by the FileOk handler, so a cancelled dialog leaves the text box.
        If KfileOK > 0 Then
            TextBox1.Text = fd.FileName
        End If
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If InOut > 0 Then Label1.Text = "データファイルへの保存"
        TextBox1.Text = Fm
    End Sub

    Private Sub FileDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk, SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
