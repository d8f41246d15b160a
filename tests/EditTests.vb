Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' Tests for the data-menu edit dialogs: moving the model, joining a second data file, and deleting
''' elements. RunOnCap drives each dialog the same way: it loads cap.dat, fills one or two text
''' boxes, and clicks the dialog's Button1 inside Boxes. MovedCap and Join build the join case.
''' MovedCap writes a shifted copy of cap.dat, and Join then reloads the original and merges the
''' copy into it. Every check reads the shared module state afterwards. KdataChange is 1 after an
''' accepted edit and stays 0 after a refused one.
''' </summary>
Public Class EditTests
    ''' <summary>Runs a dialog of the data menu on cap.dat: its text boxes get the texts, then 設定.</summary>
    Private Shared Function RunOnCap(ByVal f As Form, ByVal box1 As TextBox, ByVal text1 As String, ByVal box2 As TextBox, ByVal text2 As String) As List(Of String)
        ' Reloading cap.dat resets whatever earlier tests left in the shared arrays, and zeroing
        ' KdataChange lets the test see whether the dialog set it.
        DfileInputU(DataFile("cap.dat"))
        KdataChange = 0
        ' Showing the dialog and clicking Button1 happen inside Boxes, so any message box is
        ' answered and recorded instead of blocking the test.
        Return Boxes(Sub()
                         f.Show()
                         box1.Text = text1
                         ' box2 is Nothing for single-field dialogs such as the join dialog.
                         If box2 IsNot Nothing Then box2.Text = text2
                         ' The button is looked up by the name Button1 among the form's top-level
                         ' controls.
                         CType(f.Controls("Button1"), Button).PerformClick()
                     End Sub)
    End Function

    ''' <summary>Writes cap.dat moved by (2, 0), changed by change, to a file.</summary>
    Private Shared Function MovedCap(ByVal change As Action) As String
        ' MovedCap leaves the shifted model loaded; Join's call to RunOnCap reloads cap.dat before
        ' merging the written file into it.
        Dim dat As String = Path.Combine(TempDir(), "add.dat")
        DfileInputU(DataFile("cap.dat"))
        For n As Integer = 1 To Npoint
            X(n) = X(n) + 2
        Next
        ' change runs after the shift and before writing, so it affects only the written file.
        change()
        Boxes(Sub() DfileOutU(dat))
        Return dat
    End Function

    Private Shared Function Join(ByVal dat As String) As List(Of String)
        Dim f As New ElMa2DDat9
        Return RunOnCap(f, f.TextBox1, dat, Nothing, Nothing)
    End Function

    <Fact>
    Public Sub MoveShiftsTheModel()
        Dim f As New AnalDat8
        ' After a move by (10, 5), the test expects X(1) = 10 and Y(1) = 5, so the first point of
        ' cap.dat starts at (0, 0).
        RunOnCap(f, f.TextBox1, "10", f.TextBox2, "5")
        Assert.Equal(1, KdataChange)
        Assert.Equal(10.0F, X(1))
        Assert.Equal(5.0F, Y(1))
        Dim dat As String = Path.Combine(TempDir(), "moved.dat")
        Boxes(Sub() DfileOutU(dat))
        Assert.Contains(CalcTests.RunCalc(dat), Function(b) b.StartsWith("計算確認|計算が終了しました。"))
        Dim t As Dictionary(Of Integer, Double()) = CalcTests.NodeTable(Path.ChangeExtension(dat, ".rep"))
        For Each n As Integer In t.Keys
            ' The shift leaves the solution unchanged relative to the old positions, so a node
            ' with X 12 must report 1.0 to three decimals.
            Assert.Equal((X(n) - 10) / 2, t(n)(0), 3)
        Next
    End Sub

    <Fact>
    Public Sub JoinMergesTheSharedNodes()
        Join(MovedCap(Sub()
                      End Sub))
        Assert.Equal(1, KdataChange)
        ' Joining two elements to two gives 4, and 13 + 13 − 3 = 23 points, so the three shared
        ' points are merged.
        Assert.Equal(4, Nelem)
        Assert.Equal(23, Npoint)
        ' The −1 start proves DataCheck itself writes 0 errors.
        Dim nerr As Integer = -1
        Assert.Contains(Boxes(Sub() DataCheck(1, nerr)), Function(b) b.StartsWith("データＯＫ|"))
        Assert.Equal(0, nerr)
    End Sub

    <Fact>
    Public Sub JoinTakesTheNewMaterials()
        Join(MovedCap(Sub()
                          Nmat = 2
                          ReDim NMdiv(2), DataMat(2, 2)
                          DataMat(1, 1) = 5 : DataMat(2, 1) = 3
                          NumMat(2) = 2
                      End Sub))
        Assert.Equal(2, Nmat)
        ' Material 1 keeps the existing model's value 2, not the file's 5, and only material 2 is
        ' taken from the file.
        Assert.Equal(2.0F, DataMat(1, 1))
        Assert.Equal(3.0F, DataMat(2, 1))
        ' Skip(1) passes over index 0 of the 1-based array; elements 3 and 4 come from the file
        ' with materials 1 and 2.
        Assert.Equal({1, 1, 1, 2}, NumMat.Skip(1).Take(4))
    End Sub

    <Fact>
    Public Sub JoinRefusesAnotherKindAndKeepsTheModel()
        Dim boxes As List(Of String) = Join(MovedCap(Sub()
                                                         ' Setting KindField to 3, with DataMat widened to
                                                         ' match, marks the written file as a different kind.
                                                         KindField = 3
                                                         ReDim Preserve DataMat(Nmat, 3)
                                                     End Sub))
        Assert.Contains("ファイルエラー|問題のタイプまたは解析種類が異なります！", boxes)
        Assert.Equal(0, KdataChange)
        Assert.Equal(0, KindField)
        ' Refusal keeps the original model: 13 points and the unshifted X(5).
        Assert.Equal(13, Npoint)
        Assert.Equal(2.0F, X(5))
    End Sub

    <Fact>
    Public Sub DeleteRenumbersTheNodes()
        Dim f As New Elem2Del1
        ' The two boxes give a range of element numbers; 2 to 2 removes element 2 only.
        RunOnCap(f, f.TextBox1, "2", f.TextBox2, "2")
        Assert.Equal(1, KdataChange)
        Assert.Equal(1, Nelem)
        Assert.Equal(8, Npoint)
        ' The remaining element's eight node numbers must be renumbered into the range 1 to 8.
        Assert.Equal({1, 2, 3, 5, 8, 7, 6, 4}, Enumerable.Range(1, 8).Select(Function(j) NNelem(1, j)))
        Assert.Equal(1.0F, X(8))
        Assert.Equal(1.0F, Y(8))
    End Sub

    <Fact>
    Public Sub DeleteKeepsTheFixedNodesOnTheirPlaces()
        Dim f As New Elem2Del1
        RunOnCap(f, f.TextBox1, "1", f.TextBox2, "1")
        Assert.Equal(3, Nbound)
        Assert.Equal(3, Nboundb)
        For i As Integer = 1 To 3
            ' Each of the three restrained nodes keeps its X of 2 and its value 1 after
            ' renumbering.
            Assert.Equal(2.0F, X(Nrest(i)))
            Assert.Equal(1.0F, Vrest(i))
        Next
        Dim nerr As Integer = -1
        Assert.Contains(Boxes(Sub() DataCheck(1, nerr)), Function(b) b.StartsWith("データＯＫ|"))
        Assert.Equal(0, nerr)
    End Sub

    <Fact>
    Public Sub DeleteRefusesANumberPastTheLast()
        Dim f As New Elem2Del1
        ' A range ending at 3 exceeds the two elements, so nothing is deleted.
        Dim boxes As List(Of String) = RunOnCap(f, f.TextBox1, "2", f.TextBox2, "3")
        Assert.Contains("入力エラー|要素番号が間違っています！", boxes)
        Assert.Equal(2, Nelem)
    End Sub
End Class
