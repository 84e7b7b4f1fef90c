Imports System.Reflection
Imports Xunit

''' <summary>
''' What the tests of jobs 16-23 do as the user: press the mouse on a control, type a file name in
''' Mono's file dialog, and run a test whose body ends with the program's End in a process of its
''' own.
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

    ''' <summary>
    ''' Like ProgramHost.RunsElsewhere, for a body that ends with the program's End: in the test
    ''' runner, runs the calling test in a process of its own with a scratch HOME (given to
    ''' commandLine, whose result is the program's command line), fails unless that process ended
    ''' with exit code 0 before the body returned, and returns True with the scratch HOME. In that
    ''' process it returns False, so the body runs.
    ''' </summary>
    Public Function RunsToEnd(ByRef scratch As String, Optional commandLine As Func(Of String, String) = Nothing) As Boolean
        If Home IsNot Nothing Then Return False
        Dim method = New StackFrame(1).GetMethod()
        scratch = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ie-" & Guid.NewGuid().ToString("N"))).FullName
        Directory.CreateDirectory(Path.Combine(scratch, "Desktop"))
        Dim exe = New Uri(GetType(UserActions).Assembly.CodeBase).LocalPath
        ' Quoted, so Mono keeps the backslashes of a Windows-style path in it.
        Dim info As New ProcessStartInfo("mono", """" & exe & """" & If(commandLine Is Nothing, "", " """ & commandLine(scratch) & """")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        ' The same variables ProgramHost reads in the test's own process.
        info.EnvironmentVariables("HOME") = scratch
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("IMAGEEDITOR_TEST_HOME") = scratch
        info.EnvironmentVariables("IMAGEEDITOR_TEST") = method.DeclaringType.FullName & " " & method.Name
        Using p = Process.Start(info)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0 AndAlso Not output.Result.Contains("TEST PASSED"), "the program did not end: " & output.Result & errors.Result)
        End Using
        Return True
    End Function
End Module
