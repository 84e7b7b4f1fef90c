Imports System.Reflection

''' <summary>
''' What the tests do as the user: press the mouse on a control and type a file name
''' in Mono's file dialog.
''' </summary>
Public Module UserActions

    ''' <summary>
    ''' Presses the left button at (x1, y1) on the control, moves to (x2, y2) and releases there,
    ''' raising the control's real mouse events.
    ''' </summary>
    Public Sub Drag(control As Control, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        For Each [step] In {("OnMouseDown", x1, y1), ("OnMouseMove", x2, y2), ("OnMouseUp", x2, y2)}
            GetType(Control).GetMethod([step].Item1, BindingFlags.NonPublic Or BindingFlags.Instance).
                Invoke(control, {New MouseEventArgs(MouseButtons.Left, 1, [step].Item2, [step].Item3, 0)})
        Next
    End Sub

    ''' <summary>
    ''' Once the dialog shows, types the path as its file name and presses its Save/Open button.
    ''' Start it before the call that opens the dialog; dispose it afterwards.
    ''' </summary>
    Public Function TypeInFileDialog(dialog As FileDialog, path As String) As Timer
        Dim typing As New Timer With {.Interval = 300}
        AddHandler typing.Tick, Sub()
                                    Dim shown = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                                    If shown Is Nothing Then Return
                                    typing.Stop()
                                    Dim name = GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance)
                                    DirectCast(name.GetValue(dialog), ComboBox).Text = path
                                    shown.AcceptButton.PerformClick()
                                End Sub
        typing.Start()
        Return typing
    End Function
End Module
