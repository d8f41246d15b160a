''' <summary>
''' A form that takes an input structure file path and a report file path, reads and validates the
''' input, and then opens one of two follow-up forms. Button1 checks that the file opens, reads it
''' with DfileInputU, rejects conflicting flags or a zero Cycle, and sets KM and NKmax before
''' running DataCheck. The browse buttons clear the shared KfileOK flag, show a dialog, and adopt
''' the chosen path only if a FileOk handler set the flag to 1. The report name is built from the
''' input path through FileName plus ".rep".
''' </summary>
Public Class ElMa2DCalc
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        Try
            ' Opening and at once closing a reader only probes that the path can be opened; on
            ' failure the handler returns before any data is read.
            Dim sr As New System.IO.StreamReader(Fm)
            sr.Close()
        Catch
            KfileOK = 0
            MsgBox("構造ファイルが開けません！", , "オープンエラー")
            Exit Sub
        End Try
        Dim Mate As Integer
        Dim Ie As Integer
        Dim ierror As Integer = 0
        ' Any exception from DfileInputU becomes ierror = -1 so that the shared failure branch
        ' below handles it.
        Try
            DfileInputU(Fm)
        Catch ex As Exception
            ierror = -1
        End Try
        If ierror < 0 Then
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End If

        TmpFileOut()
        NKmax = 1
        ' For KindField 2, a material with column 1 set may not also have column 2 or 3 set;
        ' DataMat(3,1) and DataMat(3,2) both True stops here.
        If (KindField = 2) Then
            For Mate = 1 To Nmat
                If DataMat(Mate, 1) Then
                    For Ie = 2 To 3
                        If DataMat(Mate, Ie) Then
                            MsgBox("電流と磁化が重複しています！", , "入力データエラー")
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If
        Dim KM As Integer = 0
        ' KM becomes 1 and NKmax 0 when any NMdiv is positive; for KindField 2 only, a column 2 or
        ' 3 flag on any material also sets KM.
        If (KindField = 1 Or KindField = 2) Then
            For Mate = 1 To Nmat
                If NMdiv(Mate) > 0 Then
                    KM = 1
                    NKmax = 0
                    Exit For
                End If
            Next
            If KM = 0 And KindField = 2 Then
                For Mate = 1 To Nmat
                    For Ie = 2 To 3
                        If DataMat(Mate, Ie) Then
                            KM = 1
                            Exit For
                        End If
                    Next
                    ' The inner Exit For leaves only the Ie loop, so this test is needed to stop
                    ' the Mate loop.
                    If KM > 0 Then
                        Exit For
                    End If
                Next
            End If
        ElseIf KindField = 3 And Cycle = 0 Then
            MsgBox("正弦波周波数が0になっています！", , "データエラー")
            Exit Sub
        End If
        Dim nnn As Integer
        ' DataCheck reports through nnn, and only nnn = 0 opens a next form: ElMa2DCal2 when KM >
        ' 0, otherwise ElMa2DCal3 after clearing CalcRes.
        DataCheck(0, nnn)
        If nnn = 0 Then
            KMenv = 0
            If KM > 0 Then
                Dim dForm2 As New ElMa2DCal2()
                dForm2.Show()
            Else
                CalcRes = ""
                Dim dForm3 As New ElMa2DCal3()
                dForm3.Show()
            End If
        End If
        ' Reached whether or not a next form was opened, but skipped by the early exits above.
        Close()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim FileN As String = ""
        ' Clearing the flag first means it reads 1 afterwards only if OpenFileDialog1_FileOk ran,
        ' so a cancelled dialog leaves the text boxes unchanged.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                FileName(Fm, FileN)
                Fy = FileN + ".rep"
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim FileN As String = ""
        ' The suggested report name is rebuilt from Fm each time, replacing any earlier Fy.
        If Fm <> "" Then
            FileName(Fm, FileN)
            Fy = FileN + ".rep"
        End If
        KfileOK = 0
        Dim ps As String = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = ps + "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = SaveFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    Private Sub ElMa2DCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If KdataChange > 0 Then
            If MsgBox(Fm + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告") = MsgBoxResult.Yes Then
                KdataChange = 0
            Else
                ' Close is requested, but the rest of this handler still runs.
                Close()
            End If
        End If
        Dim FileN As String = ""
        ' With no input path, TmpFileIn is called and Fm is then read again to fill both text
        ' boxes.
        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" Then
            FileName(Fm, FileN)
            Fy = FileN + ".rep"
            TextBox2.Text = Fy
        Else
            TextBox2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Both FileOk handlers only set the flag that Button3 and Button4 test.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
