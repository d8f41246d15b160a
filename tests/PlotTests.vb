Imports System.Linq
Imports System.Reflection

''' <summary>The mouse and screen buttons of both plots: 等高線図 (KindPost 1, ElMa2DPos1) and ベクトル図 (KindPost 2, ElMa2DPos6).</summary>
Public Class PlotTests
    ''' <summary>Calculates cap.dat and opens the plot of post job kind as the menu does.</summary>
    Private Shared Function Plot(ByVal kind As Integer) As Form
        MenuTests.Post(kind, Nothing)
        ' Last picks the newest form with that name, since forms from earlier tests may still be
        ' open.
        Return Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = If(kind = 1, "ElMa2DPos1", "ElMa2DPos6"))
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' Find also searches nested controls; a missing name makes index 0 throw.
        Return f.Controls.Find(name, True)(0)
    End Function

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub ZoomRectangleSpansFromThePressPoint(ByVal kind As Integer)
        Dim f As Form = Plot(kind)
        Dim pb As Control = Ctl(f, "PictureBox1")
        Mouse(pb, "MouseDown", 300, 300)
        Mouse(pb, "MouseMove", 250, 250)
        Mouse(pb, "MouseMove", 200, 220)
        ' A press at (300, 300) dragged to (200, 220) is stored as min/max pairs 200..300 and
        ' 220..300. The press point stays one corner whatever the direction.
        Assert.Equal({200.0F, 300.0F, 220.0F, 300.0F}, {Xmouse(1), Xmouse(2), Ymouse(1), Ymouse(2)})
        ' Release asks a question, answered No.
        Boxes(Sub() Mouse(pb, "MouseUp", 200, 220), DialogResult.No)
        f.Close()
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub MiddleClickWithoutMovingKeepsThePan(ByVal kind As Integer)
        Dim f As Form = Plot(kind)
        Dim pb As Control = Ctl(f, "PictureBox1")
        ' Two middle-button drags: the first moves 100 to 150 (+50), the second moves 300 to 300
        ' (0). The zero drag must leave the pan at 50.
        For Each p As Integer() In {New Integer() {100, 150}, New Integer() {300, 300}}
            Mouse(pb, "MouseDown", p(0), 100, MouseButtons.Middle)
            Mouse(pb, "MouseMove", p(1), 100, MouseButtons.Middle)
            Mouse(pb, "MouseUp", p(1), 100, MouseButtons.Middle)
        Next
        ' Xmove is a private field, so it is read by reflection.
        Assert.Equal(50.0F, CSng(f.GetType().GetField("Xmove", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
        f.Close()
    End Sub
End Class
