''' <summary>
''' The main menu form of a finite element field analysis program for two-dimensional or
''' axisymmetric models. On load it fills the shared analysis data with defaults, shows a summary of
''' what the program handles, reads the option flags and the list of recently used files, and builds
''' the six recent-file menu items. Most menu handlers first call DataStoreCheck and stop when it
''' returns 7. Otherwise they set shared flags such as Fm, InOut or KindPost and then open the
''' input, mesh, calculation or post-processing form that reads those flags. ElemDelete removes one
''' element and renumbers the nodes that remain.
''' </summary>
Public Class ElMa2DMenu

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加してください。
    End Sub

    Public Shared Sub Main()
        ' Runs the message loop on the form's default instance, so closing this form ends the
        ' program.
        Application.Run(ElMa2DMenu)
    End Sub

    ''' <summary>
    ''' Resets the shared model to a default state: axisymmetric magnetic scalar analysis, every
    ''' element in material 1, no fixed-node, flux or charge entries, 3 Gauss points, and an element
    ''' range KE1..KE2 that covers all elements. If Nelem is 0 the material loop does nothing.
    ''' </summary>
    Private Sub DfilePrep()
        Ntype = 2   '2次元（1）,軸対称体（2）
        KindField = 0   '磁界解析（０），電界解析（１）
        KindBound = 0   'PE(P),JC(J),JE(E)
        Ndim = 1   'スカラー計算（１），ベクトル計算（２）
        Mprop = 2   'PE(1),μE(2)
        ReDim NumMat(Nelem)
        Dim n As Integer
        For n = 1 To Nelem
            NumMat(n) = 1 '材料番号
        Next
        Nmat = 1
        ' ReDim clears the material table, so any earlier material values are lost.
        ReDim NMdiv(Nmat), DataMat(Nmat, Mprop)
        NMdiv(1) = 1
        ReDim BMat(1, 1), Rmyu(1, 1)
        Nbound = 0 : Nflux = 0 : NelecP = 0
        Ngaus = 3
        KE1 = 1 : KE2 = Nelem
    End Sub
    ''' <summary>
    ''' Removes element kdel, drops the nodes that no remaining element uses, and renumbers the rest
    ''' in their old order. It then shifts the later elements down one place and rewrites their node
    ''' numbers, along with the fixed-node, flux and load lists.
    ''' </summary>
    Friend Sub ElemDelete(ByVal kdel As Integer)
        Dim n, m, m1, mp, mpp As Integer
        Dim NP1(Npoint), NPm(Npoint) As Integer, XP(Npoint), YP(Npoint) As Single
        ' The coordinates are copied first because X and Y are overwritten in place during
        ' compaction.
        For n = 1 To Npoint
            XP(n) = X(n) : YP(n) = Y(n)
        Next
        ' NP1 marks each node that the eight nodes of any surviving element refer to.
        For n = 1 To Nelem
            If n <> kdel Then
                For m = 1 To 8
                    m1 = NNelem(n, m)
                    NP1(m1) = 1
                Next
            End If
        Next
        ' NPm maps old to new numbers and stays 0 for dropped nodes. NP1 is reused as the
        ' new-to-old map, which is safe because mp never exceeds n. For example, with 5 nodes
        ' where node 3 is unused, NPm is 1,2,0,3,4 and NP1(1..4) is 1,2,4,5.
        mp = 0
        For n = 1 To Npoint
            If NP1(n) > 0 Then
                mp = mp + 1 : NPm(n) = mp : NP1(mp) = n
            End If
        Next
        Npoint = mp
        For n = 1 To Npoint
            X(n) = XP(NP1(n)) : Y(n) = YP(NP1(n))
        Next
        ' Elements before kdel keep their slot. For example, with kdel = 2, element 3 moves to
        ' slot 2 and takes its material number with it.
        For n = 1 To Nelem
            If n <> kdel Then
                If n < kdel Then
                    m = n
                Else
                    m = n - 1
                    NumMat(m) = NumMat(n)
                End If
                For mp = 1 To 8
                    mpp = NNelem(n, mp)
                    NNelem(m, mp) = NPm(mpp)
                Next
            End If
        Next
        Nelem = Nelem - 1
        ' Fixed-node, flux and load entries take the new node numbers; an entry on a dropped node
        ' is dropped and the rest move down in their order.
        m = 0
        For n = 1 To Nbound
            If NPm(Nrest(n)) > 0 Then
                m = m + 1 : Nrest(m) = NPm(Nrest(n)) : Jrest(m) = Jrest(n) : Vrest(m) = Vrest(n)
            End If
        Next
        ' The companion counts are set to the same new values as the active counts.
        Nbound = m : Nboundb = m
        m = 0
        For n = 1 To Nflux
            If NPm(Kpflux(n, 1)) > 0 And NPm(Kpflux(n, 2)) > 0 And NPm(Kpflux(n, 3)) > 0 Then
                m = m + 1 : Pnorm(m) = Pnorm(n)
                For mp = 1 To 3
                    Kpflux(m, mp) = NPm(Kpflux(n, mp))
                Next
            End If
        Next
        Nflux = m : Nfluxb = m
        m = 0
        For n = 1 To NelecP
            If NPm(KelecP(n)) > 0 Then
                m = m + 1 : KelecP(m) = NPm(KelecP(n)) : QelecP(m) = QelecP(n)
            End If
        Next
        NelecP = m : NelecPb = m
    End Sub
    ''' <summary>
    ''' Joins abuf(1..num) into one message box, one entry per line, and ignores index 0. A kind
    ''' above 0 adds the notice that checking was stopped.
    ''' </summary>
    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)
        Dim n As Integer
        Dim ebuf, cr As String
        cr = vbCrLf
        ebuf = ""
        For n = 1 To num
            ebuf = ebuf & abuf(n) & cr
        Next
        If kind > 0 Then ebuf = ebuf & "データチェックを打切りました！！"
        MsgBox(ebuf, MsgBoxStyle.OkOnly, "データエラー")
    End Sub
    Private Sub UFileBOpen(ByVal i As Integer)
        ' As in MenuFile0, DataStoreCheck first asks whether unsaved changes may be dropped; its
        ' message names the current Fm. Fm is then set before the form opens so the form reads
        ' the chosen file.
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck = 7 Then Exit Sub
        Fm = UFileB(i)
        InOut = 0
        Dim FPreB As New AnalDat6
        FPreB.Show()
    End Sub
    ''' <summary>
    ''' Shows each non-empty recent file as a numbered, enabled menu item and blanks and disables
    ''' the empty ones. Clearing KnewUFileB makes UseFileB_Popup skip the rebuild until the flag is
    ''' set again.
    ''' </summary>
    Private Sub UFileBtreat()
        Dim n As Integer
        For n = 1 To 6
            Select Case n
                Case 1
                    If UFileB(n) <> "" Then
                        UseFileB1.Enabled = True
                        UseFileB1.Text = "1: " & UFileB(n)
                    Else
                        UseFileB1.Enabled = False
                        UseFileB1.Text = ""
                    End If
                Case 2
                    If UFileB(n) <> "" Then
                        UseFileB2.Enabled = True
                        UseFileB2.Text = "2: " & UFileB(n)
                    Else
                        UseFileB2.Enabled = False
                        UseFileB2.Text = ""
                    End If
                Case 3
                    If UFileB(n) <> "" Then
                        UseFileB3.Enabled = True
                        UseFileB3.Text = "3: " & UFileB(n)
                    Else
                        UseFileB3.Enabled = False
                        UseFileB3.Text = ""
                    End If
                Case 4
                    If UFileB(n) <> "" Then
                        UseFileB4.Enabled = True
                        UseFileB4.Text = "4: " & UFileB(n)
                    Else
                        UseFileB4.Enabled = False
                        UseFileB4.Text = ""
                    End If
                Case 5
                    If UFileB(n) <> "" Then
                        UseFileB5.Enabled = True
                        UseFileB5.Text = "5: " & UFileB(n)
                    Else
                        UseFileB5.Enabled = False
                        UseFileB5.Text = ""
                    End If
                Case 6
                    If UFileB(n) <> "" Then
                        UseFileB6.Enabled = True
                        UseFileB6.Text = "6: " & UFileB(n)
                    Else
                        UseFileB6.Enabled = False
                        UseFileB6.Text = ""
                    End If
            End Select
        Next
        KnewUFileB = 0
    End Sub
    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            ' InOut tells AnalDat6 which kind of input to read.
            InOut = 0 '他所への入力
            Dim FPreB As New AnalDat6
            FPreB.Show()
        End If
    End Sub
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        Dim ANDat1 As New ElMa2DDat1
        ANDat1.Show()
    End Sub
    ''' <summary>
    ''' Unlike MenuFile0, this opens the form with InOut = 1 and calls no DataStoreCheck first.
    ''' </summary>
    Private Sub MenuFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile3.Click
        InOut = 1 '自所への入力
        Dim FPreB As New AnalDat6
        FPreB.Show()
    End Sub
    Private Sub MenuFile5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile5.Click
        ' Elem2DPrep runs before the drawing form is created.
        Elem2DPrep()
        Dim drawElmesh As New ElMa2DDraw
        drawElmesh.Show()
    End Sub
    Private Sub MenuFile6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile6.Click
        Dim ANDat8 As New AnalDat8
        ANDat8.Show()
    End Sub
    Private Sub MenuFile7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile7.Click
        Dim ANDat9 As New ElMa2DDat9
        ANDat9.Show()
    End Sub
    Private Sub MenuFile8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile8.Click
        Dim kerr As Integer
        DataCheck(1, kerr)
    End Sub
    Private Sub MenuFile9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile9.Click
        ' Deleting an element needs a mesh with at least one element and one node.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        Dim ElemD1 As New Elem2Del1
        ElemD1.Show()
    End Sub
    Private Sub ElMa2DMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The defaults are set before anything else so that later forms find the shared arrays
        ' already dimensioned.
        DfilePrep()
        DirOpen = Application.StartupPath
        Dim n0, n1, n2, n3, n4, n5, n6 As String
        n0 = "２次元または軸対称体"
        n1 = "静電界、静磁界、準定常電磁界に対応"
        n2 = "四角形８節点ｱｲｿﾊﾟﾗﾒﾄﾘｯｸ要素使用"
        n3 = "［境界条件］節点の変数値、辺の法線方向密度"
        n4 = "［内部条件］電荷、電流、磁化"
        Cr = vbCrLf
        n5 = n0 & Cr & Cr & n1 & Cr & Cr & n2
        n6 = n5 & Cr & Cr & n3 & Cr & n4
        Label1.Text = n6
        Dim n As Integer
        ' Every option starts as 1, and OptFileIn may then overwrite them. A check mark is only
        ' set here, never cleared.
        For n = 1 To 3
            Koption(n) = 1
        Next
        Call OptFileIn()
        If Koption(1) > 0 Then MenuOpt1.Checked = True
        If Koption(2) > 0 Then MenuOpt2.Checked = True
        If Koption(3) > 0 Then MenuOpt3.Checked = True
        ' The recent-file list is read and then the menu items are built from it.
        Call UseFileBIn()
        UFileBtreat()
    End Sub
    Private Sub MenuCal0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal0.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            Dim Elma2DCal As New ElMa2DCalc
            Elma2DCal.Show()
        End If
    End Sub
    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        ' End stops the program at once, without closing the other forms one by one.
        If kcheck <> 7 Then
            End
        End If
    End Sub

    Private Sub MenuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContour.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            ' KindPost must be set before Show, because it chooses the result ElMa2DPost presents:
            ' 1 contour, 2 vector, 3 from MenuPostM, 4 from MenuPostKD.
            KindPost = 1
            Dim Elma2DPost As New ElMa2DPost
            Elma2DPost.Show()
        End If
    End Sub

    Private Sub MenuVector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVector.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            KindPost = 2
            Dim Elma2DPost As New ElMa2DPost
            Elma2DPost.Show()
        End If
    End Sub

    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            KindPost = 3
            Dim Elma2DPost As New ElMa2DPost
            Elma2DPost.Show()
        End If
    End Sub

    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            KindPost = 4
            Dim Elma2DPost As New ElMa2DPost
            Elma2DPost.Show()
        End If
    End Sub


    Private Sub UseFileB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB1.Click
        Call UFileBOpen(1)
    End Sub

    Private Sub UseFileB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB2.Click
        Call UFileBOpen(2)
    End Sub

    Private Sub UseFileB3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB3.Click
        Call UFileBOpen(3)
    End Sub

    Private Sub UseFileB4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB4.Click
        Call UFileBOpen(4)
    End Sub

    Private Sub UseFileB5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB5.Click
        Call UFileBOpen(5)
    End Sub

    Private Sub UseFileB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB6.Click
        Call UFileBOpen(6)
    End Sub

    Private Sub UseFileB_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseFileB.Popup
        ' The menu is rebuilt only when the recent-file list has changed since the last rebuild.
        If KnewUFileB > 0 Then
            Call UFileBtreat()
        End If
    End Sub

    Private Sub MenuVolume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVolume.Click
        Dim kcheck As Integer
        DataStoreCheck(kcheck)
        If kcheck <> 7 Then
            Dim ElMa2DVol As New ElMa2DVol
            ElMa2DVol.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each option item toggles its check mark and the matching Koption entry together. OptFileOut
    ''' then saves the options straight away, so the choice lasts across runs.
    ''' </summary>
    Private Sub MenuOpt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt1.Click
        If MenuOpt1.Checked Then
            MenuOpt1.Checked = False : Koption(1) = 0
        Else
            MenuOpt1.Checked = True : Koption(1) = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuOpt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt2.Click
        If MenuOpt2.Checked Then
            MenuOpt2.Checked = False : Koption(2) = 0
        Else
            MenuOpt2.Checked = True : Koption(2) = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuOpt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt3.Click
        If MenuOpt3.Checked Then
            MenuOpt3.Checked = False : Koption(3) = 0
        Else
            MenuOpt3.Checked = True : Koption(3) = 1
        End If
        OptFileOut()
    End Sub
End Class
