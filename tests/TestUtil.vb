Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>


''' <summary>Helpers shared by the tests: closing the program's message boxes, test files.</summary>
Friend Module TestUtil
    ''' <summary>Texts that Boxes types, in order, into the input boxes (InputBox) it meets; Nothing cancels one.</summary>
    Friend Inputs As New Queue(Of String)

    ''' <summary>Raises a mouse event (MouseDown, MouseMove, MouseUp) of button b at (x, y) on control c.</summary>
    Friend Sub Mouse(ByVal c As Control, ByVal ev As String, ByVal x As Single, ByVal y As Single, Optional ByVal b As MouseButtons = MouseButtons.Left)
        GetType(Control).GetMethod("On" & ev, BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(c, {New MouseEventArgs(b, 1, CInt(x), CInt(y), 0)})
    End Sub

    ''' <summary>Path of a file shipped under tests/data.</summary>
    Friend Function DataFile(ByVal name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    ''' <summary>A new empty folder for the files a test writes.</summary>
    Friend Function TempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "elma2d-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Runs act while a timer answers every message box it opens (the modal loop keeps the timer
    ''' firing). Each box is answered with the first of answers that it offers (OK, Yes, ...); a
    ''' file dialog is accepted with the name the program put in it. Returns "caption|text" of each
    ''' box in order.
    ''' </summary>
    Friend Function Boxes(ByVal act As Action, ParamArray answers() As DialogResult) As List(Of String)
        Dim seen As New List(Of String)
        If answers.Length = 0 Then answers = {DialogResult.OK, DialogResult.Yes}
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                ' A message box first: a file dialog may wait under one.
                                Dim open As Form() = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToArray()
                                Dim f As Form = open.FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                If f IsNot Nothing Then
                                    Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                    seen.Add(f.Text & "|" & If(fi Is Nothing, "", CStr(fi.GetValue(f))))
                                    For Each a As DialogResult In answers
                                        For Each b As Button In f.Controls.OfType(Of Button)()
                                            If b.Text.Replace("&", "") = a.ToString() Then
                                                f.BeginInvoke(New Action(AddressOf b.PerformClick))
                                                Return
                                            End If
                                        Next
                                    Next
                                    f.Close()
                                    Return
                                End If
                                ' An input box: a plain Form with one text box.
                                f = open.FirstOrDefault(Function(x) x.GetType() Is GetType(Form) AndAlso x.Controls.OfType(Of TextBox)().Any())
                                If f IsNot Nothing AndAlso Inputs.Count > 0 Then
                                    Dim t As String = Inputs.Dequeue()
                                    If t IsNot Nothing Then f.Controls.OfType(Of TextBox)().First().Text = t
                                    f.BeginInvoke(New Action(AddressOf CType(If(t Is Nothing, f.CancelButton, f.AcceptButton), Button).PerformClick))
                                    Return
                                End If
                                ' A file dialog: accept the name the program proposed.
                                f = open.FirstOrDefault(Function(x) x.GetType().Name = "DialogForm")
                                If f IsNot Nothing Then
                                    seen.Add(f.Text & "|")
                                    ' Clicked after this Tick returns: the click may open a box of its own.
                                    f.BeginInvoke(New Action(AddressOf CType(f.AcceptButton, Button).PerformClick))
                                End If
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return seen
    End Function
End Module
