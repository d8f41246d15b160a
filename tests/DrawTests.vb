Imports System.Collections.Generic

Public Class DrawTests
    <Fact>
    Public Sub RectangleOverLeftEdgeAddsFixedNodes()
        DfileInputU(DataFile("cap.dat"))
        ' No fixed nodes are kept, so every constraint found afterwards comes from the drag.
        Nbound = 0
        KdataChange = 0
        ' Elem2DPrep runs before the drawing form is shown.
        Elem2DPrep()
        Dim f As New ElMa2DDraw
        f.Show()
        f.RadioButton3.PerformClick()
        f.RadioButton7.PerformClick()
        ' Screen points of nodes 1 (0, 0) and 9 (0, 1).
        Dim x1 As Single = 0, y1 As Single = 0, x9 As Single = 0, y9 As Single = 1
        ' XYCalc2 rewrites its coordinate arguments in place as screen points.
        XYCalc2(Kaxis, x1, y1)
        XYCalc2(Kaxis, x9, y9)
        ' ElMa2DDraw2 opens modally: a timer fixes the selected nodes at 0.5 there.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each d As Form In Application.OpenForms
                                    Dim d2 As ElMa2DDraw2 = TryCast(d, ElMa2DDraw2)
                                    If d2 IsNot Nothing AndAlso d2.Visible Then
                                        tm.Stop()
                                        Dim t As System.Data.DataTable = d2.DataGrid1.DataSource
                                        t.Rows(0)(0) = "1"
                                        t.Rows(0)(1) = "0.5"
                                        d2.Button1.PerformClick()
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
        Dim seen As List(Of String) = Boxes(Sub()
                                                ' The drag goes 10 pixels past nodes 9 and 1 on
                                                ' screen, so the rectangle encloses nodes 1, 6 and 9
                                                ' on the edge x = 0.
                                                Mouse(f.PictureBox1, "MouseDown", x9 - 10, y9 - 10)
                                                Mouse(f.PictureBox1, "MouseMove", x1 + 10, y1 + 10)
                                                Mouse(f.PictureBox1, "MouseUp", x1 + 10, y1 + 10)
                                            End Sub)
        tm.Dispose()
        f.Close()
        Assert.Equal({"処理終了|データ変更を終了しました。"}, seen)
        ' The three enclosed nodes each become fixed at 0.5, and the model is marked as changed.
        Assert.Equal(3, Nbound)
        Assert.Equal({0, 1, 6, 9}, Nrest)
        Assert.Equal({0, 1, 1, 1}, Jrest)
        Assert.Equal({0, 0.5F, 0.5F, 0.5F}, Vrest)
        Assert.Equal(1, KdataChange)
    End Sub
End Class
