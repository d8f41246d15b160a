' Takes an input data file and a result file, checks that both open, loads the input, and then,
' according to KindPost, opens a plotting form, writes a rounded copy of the results, or shows the
' summary values. Fm, Fy, KindField, KindPost, Npoint and KfileOK are shared with the rest of the
' program. KfileOK is cleared before each file dialog and set to 1 only by the FileOk handlers, so
' a cancelled dialog leaves it at 0 and the caller skips its work. For rounding, ResDataTreat
' reads the maxima and passes the derived settings to ResFileMakeU.
Option Explicit On

Imports System
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.IO

Public Class ElMa2DPost

    '解析主要値の表示データをファイル出力するメソッド
    Private Sub ResDataKeyDispU()

        Dim buf As String
        Dim Row As Integer
        Dim NL As Integer
        Dim Dout As String
        Dim DataRead As IO.StreamReader
        ' Reads Fy from its start: the first line is discarded, and the second becomes Title and
        ' the first line of CalcRes, whose lines are joined with Cr.
        DataRead = New IO.StreamReader(Fy)

        '主要値の表示のタイトルの種類
        buf = DataRead.ReadLine
        Title = DataRead.ReadLine

        CalcRes = Title

        ' The file must contain this marker line; a file that ends without it is closed and
        ' refused.
        Do
            buf = DataRead.ReadLine
            If buf Is Nothing Then DataRead.Close() : Throw New IO.InvalidDataException(Fy)
        Loop Until buf = "＜最大値データ＞"
        CalcRes = CalcRes & Cr & buf
        Select Case KindField
            Case 3
                NL = 6
            Case Else
                NL = 5
        End Select
        ' Seven lines are added after the marker for KindField 3, six otherwise.
        For Row = 1 To NL + 1
            ' At end of file ReadLine returns Nothing, which concatenates as an empty string, so a
            ' short block adds blank lines instead of failing.
            buf = DataRead.ReadLine
            CalcRes = CalcRes & Cr & buf
        Next Row
        CalcRes = CalcRes & Cr
        DataRead.Close()

        ' The question is added only to the message; a Yes answer puts CalcRes alone on the
        ' clipboard, and No does nothing.
        Dout = CalcRes & Cr & Cr & "クリップボードにコピーしますか？"
        Select Case MsgBox(Dout, MsgBoxStyle.YesNo, "解析結果の主要値表示")
            Case MsgBoxResult.Yes
                Clipboard.SetData(DataFormats.Text, CalcRes)
            Case MsgBoxResult.No
        End Select


    End Sub

    '解析結果の端数の処理（指数表記化）し、ファイル出力するメソッド
    Private Sub ResDataTreat()
        Dim buf, Fx, Cc As String
        Dim Dout As String
        Dim Row, Ncol, NL As Integer
        Dim Rat As Single
        Dim Knxs(), Knx() As Integer
        Dim MxMx(), XRat As Single
        ' Index 0 of these arrays is never used; slots 1 to 3 hold one entry per value group.
        ReDim Knxs(3)
        ReDim Knx(3)
        ReDim MxMx(3)

        ' Each maximum is scaled by this factor before RoundPrep, so a maximum of 25000 becomes
        ' 0.025.
        XRat = 0.000001
        buf = ""
        MxMx(1) = 0
        MxMx(2) = 0
        MxMx(3) = 0

        '読み込む列数と基本の単位
        Select Case KindField
            ' KindField below 3 reads four maximum rows and prepares two groups; any other value
            ' reads five rows and prepares three.
            Case Is < 3
                NL = 4
                Ncol = 2
            Case Else
                NL = 5
                Ncol = 3
        End Select

        '解析結果データの読み込み
        Dim DataRead As IO.StreamReader
        DataRead = New IO.StreamReader(Fy)

        '最大値の読み込み
        Do
            buf = DataRead.ReadLine
            If buf Is Nothing Then DataRead.Close() : Throw New IO.InvalidDataException(Fy)
        Loop Until buf = "＜最大値データ＞"

        ' The two lines after the marker are skipped; the maximum rows follow them.
        buf = DataRead.ReadLine
        buf = DataRead.ReadLine

        '最大値の集計
        For Row = 1 To NL
            buf = DataRead.ReadLine
            ' The second comma field of each row is taken as an absolute value; rows 1, 4 and 5
            ' feed groups 1, 2 and 3, and rows 2 and 3 are read but not kept, so with four rows
            ' group 3 stays 0.
            Rat = Math.Abs(CSng(buf.Split(",")(1)))
            Select Case Row
                Case 1
                    MxMx(1) = Rat
                Case 4
                    MxMx(2) = Rat
                Case 5
                    MxMx(3) = Rat
            End Select

        Next Row
        DataRead.Close()

        ' Only the first Ncol groups go to RoundPrep; Knx(3) and Knxs(3) are used by ResFileMakeU
        ' only in its branch for KindField 3 and above, which is also when Ncol is 3.
        For Row = 1 To Ncol
            Rat = MxMx(Row) * XRat
            Call RoundPrep(Knx(Row), Knxs(Row), Rat)
        Next Row

        '解析結果の端数を処理したデータのファイル出力
        KfileOK = 0
        Fx = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = Fx & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        Cc = SaveFileDialog1.FileName
        If KfileOK > 0 Then
            Fx = DirOpen & "ResFileBuf.dat"
            ' The rounded text goes to a file in DirOpen first, because the target defaults to Fy;
            ' reading Fy is finished before any existing target is deleted and replaced by the
            ' copy.
            Call ResFileMakeU(Fy, Fx, Knx, Knxs)
            If System.IO.File.Exists(Cc) = True Then
                System.IO.File.Delete(Cc)
            End If
            System.IO.File.Copy(Fx, Cc)
            System.IO.File.Delete(Fx)

            Dout = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(Dout, MsgBoxStyle.OkOnly, "ファイル出力理完了")
        End If

    End Sub

    '解析結果少数点を指定の桁に丸め指数表示したファイル出力のメソッド
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String,
                            ByVal kind() As Integer, _
                            ByVal nx() As Integer)
        Dim buf As String
        Dim Row, Col, I_node, Ix, Nrow As Integer
        Dim Rat As Single
        Dim Fline() As String
        Dim Data1 As IO.StreamReader
        Dim DataW As IO.StreamWriter

        ' Lines up to and including the node output heading, plus the line after it, are copied
        ' unchanged.
        Data1 = New IO.StreamReader(fyy)

        '解析結果の端数を処理したファイル出力
        DataW = New IO.StreamWriter(fxx)

        Do
            buf = Data1.ReadLine
            If buf Is Nothing Then Data1.Close() : DataW.Close() : Throw New IO.InvalidDataException(fyy)
            DataW.WriteLine(buf)
        Loop Until buf = "＊＊ 節点の計算出力 ＊＊"
        buf = Data1.ReadLine
        DataW.WriteLine(buf)
        ' Each of the Npoint node rows has its first field replaced by the node number from Str,
        ' which begins with a space for positive values; field 1 is rounded with group 1 and
        ' fields 2 to 4 with group 2.
        Select Case KindField
            Case Is < 3
                '節点数
                For I_node = 1 To Npoint
                    buf = Data1.ReadLine
                    Fline = buf.Split(",")
                    buf = Str(I_node)
                    For Col = 1 To 4
                        Rat = CSng(Fline(Col))
                        If Col = 1 Then
                            RoundTreat(kind(1), nx(1), Rat)
                        Else
                            RoundTreat(kind(2), nx(2), Rat)
                        End If
                        buf = buf & ",  " & Str(Rat)
                    Next Col
                    DataW.WriteLine(buf)
                Next I_node


            ' Five fields per row here: field 2 always uses the fixed settings 1 and 3, field 1
            ' uses group 1, and fields 3 to 5 use group 2.
            Case Else
                '節点数
                For I_node = 1 To Npoint
                    buf = Data1.ReadLine
                    Fline = buf.Split(",")
                    buf = Str(I_node)
                    For Col = 1 To 5
                        Rat = CSng(Fline(Col))
                        If Col = 1 Then
                            RoundTreat(kind(1), nx(1), Rat)
                        ElseIf Col = 2 Then
                            RoundTreat(1, 3, Rat)
                        Else
                            RoundTreat(kind(2), nx(2), Rat)
                        End If
                        buf = buf & ",  " & Str(Rat)
                    Next Col
                    DataW.WriteLine(buf)
                Next I_node

                ' The two lines between the node table and the second node table are copied
                ' unchanged.
                For Row = 1 To 2
                    buf = Data1.ReadLine
                    DataW.WriteLine(buf)
                Next Row

                ' ＊＊ 節点の物性値 ＊＊
                '節点数
                For I_node = 1 To Npoint
                    buf = Data1.ReadLine
                    Fline = buf.Split(",")
                    buf = Str(I_node)
                    For Col = 1 To 2
                        Rat = CSng(Fline(Col))
                        If Col = 1 Then
                            RoundTreat(kind(3), nx(3), Rat)
                        Else
                            RoundTreat(1, 3, Rat)
                        End If
                        buf = buf & ",  " & Str(Rat)
                    Next Col
                    DataW.WriteLine(buf)
                Next I_node
        End Select

        ' Everything after the node tables up to and including the maximum marker is copied
        ' unchanged, followed by its two heading lines.
        Do
            buf = Data1.ReadLine
            DataW.WriteLine(buf)
        Loop Until buf = "＜最大値データ＞"

        For Row = 1 To 2
            buf = Data1.ReadLine
            DataW.WriteLine(buf)
        Next Row

        Select Case KindField
            Case 3
                Nrow = 5
            Case Else
                Nrow = 4
        End Select

        For Row = 1 To Nrow
            buf = Data1.ReadLine
            Fline = buf.Split(",")
            Rat = CSng(Fline(1))
            ' Only rows 2 and 3 are rounded; the other maximum rows keep their parsed values.
            If Row > 1 And Row < 4 Then
                RoundTreat(kind(2), nx(2), Rat)
            End If
            Ix = CInt(Fline(2))
            buf = Fline(0) & ",  "
            ' The label and separator are padded to 14 characters and the value to 34, which lines
            ' up the columns; a label "Max" gives "Max,  " followed by 8 spaces.
            buf = buf & Space(14 - Len(buf)) & Str(Rat) & ",  "
            buf = buf & Space(34 - Len(buf)) & Str(Ix)
            DataW.WriteLine(buf)
        Next Row

        ' One more line after the maximum rows is copied; nothing after it goes to the new file.
        buf = Data1.ReadLine
        DataW.WriteLine(buf)

        Data1.Close()
        DataW.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim buf, Fn As String
        ' The text boxes are used as they stand, so a path typed by hand is accepted without a
        ' dialog.
        Fm = TextBox1.Text
        Fy = TextBox2.Text

        '入力データと解析結果ファイルのオープン確認
        For i = 1 To 2
            If i = 1 Then
                Fn = Fm
            Else
                Fn = Fy
            End If
            Try
                ' Each file is only opened and closed, to show an error message before any
                ' processing starts.
                Dim Fr As New IO.StreamReader(Fn)
                Fr.Close()
            Catch
                If i = 1 Then
                    buf = "入力"
                Else
                    buf = "結果"
                End If
                KfileOK = 0
                buf = buf & "データファイルが開けません！"
                MsgBox(buf, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
        Next i

        Dim Jerr As Integer
        Jerr = 0
        '入力データファイルの読み込み
        Try
            ' Any exception while loading the input is turned into Jerr, so one message covers
            ' every load failure.
            Call DfileInputU(Fm)
        Catch Ex As Exception
            Jerr = -1
        End Try
        If Jerr < 0 Then
            KfileOK = 0
            buf = "入力データファイルを読み込めません！"
            MsgBox(buf, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If

        '解析作動の一時ファイル出力
        Call TmpFileOut()

        '解析結果の作図かファイル出力
        Select Case KindPost
            ' Kvalue is set before ElMa2DPos1 is shown.
            Case 1
                Kvalue = 1
                Dim MyForm As New ElMa2DPos1
                MyForm.Show()
            Case 2
                ' The vector plot is refused for KindField 3 because its values are complex, as
                ' the message says.
                If KindField = 3 Then
                    buf = "準定常電磁界（渦電流）では、複素数となるため、"
                    buf = buf & vbCrLf
                    buf = buf & "ベクトル図は作画できません！"
                    MsgBox(buf, MsgBoxStyle.OkOnly, "ファイル指定エラー")
                    Exit Sub
                End If

                ' Elem2DPrep runs before ElMa2DPos6 is created.
                Call Elem2DPrep()
                Dim MyForm As New ElMa2DPos6
                MyForm.Show()
            Case 3
                ' A result file without its marker lines, or with a row that does not parse, is
                ' refused here, and the dialog stays open like the error paths above.
                Try
                    Call ResDataTreat()
                Catch
                    MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                    Exit Sub
                End Try
            Case 4
                Try
                    Call ResDataKeyDispU()
                Catch
                    MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                    Exit Sub
                End Try
        End Select

        ' The dialog closes after any branch that succeeds, and also when KindPost matches no
        ' case.
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Fx As String
        Fx = ""

        'ファイル入力ダイアログで入力データファイル指定
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Not Fm = "" Then
                ' The result path is set to Fx plus ".rep", so choosing an input file also
                ' replaces the result path.
                FileName(Fm, Fx)
                Fy = Fx & ".rep"
                TextBox2.Text = Fy
            End If
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        'ファイル入力ダイアログで解析結果のファイル指定
        KfileOK = 0
        Dim Fx As String
        Fx = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        OpenFileDialog1.Filter = Fx & "rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        ' An empty result box leaves the dialog's previous file name in place.
        If Not TextBox2.Text = "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy
        End If

    End Sub

    Private Sub ElMa2DPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Fx As String
        Fx = ""

        '作画かファイル化中のメニューの表題の表示
        Select Case KindPost
            Case 1
                Label1.Text = "等高線図の作成"
            Case 2
                Label1.Text = "ベクトル図の作成"
            Case 3
                Label1.Text = "解析結果の端数処理"
            Case 4
                Label1.Text = "解析結果の主要値表示"
        End Select

        '入力データファイルと解析結果ファイル名の初期設定
        If Fm = "" Then
            ' TmpFileIn runs only when no input path is set yet.
            Call TmpFileIn()
        End If
        TextBox1.Text = Fm

        ' A result path is derived only when an input path exists and none is already set, so an
        ' earlier choice is kept.
        If Not Fm = "" And Fy = "" Then
            FileName(Fm, Fx)
            Fy = Fx & ".rep"
        End If
        TextBox2.Text = Fy

    End Sub

    ''' <summary>
    ''' These two handlers are the only places that set KfileOK to 1, marking a confirmed file
    ''' choice.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
