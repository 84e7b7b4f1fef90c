Imports System.Reflection
Imports Xunit

''' <summary>
''' Runs a test's body in a process of its own whose entry assembly lies beside App.exe, as the
''' program's does (not in xunit's shadow copy), so Application.StartupPath holds 切抜素材 and
''' 計測.jpg; HOME is a new scratch folder holding a Desktop, so AppData, Desktop and Pictures are
''' the test's own.
''' </summary>
Public Module ProgramHost
    Private Const Marker As String = "IMAGEEDITOR_TEST_HOME"
    Private Const TestName As String = "IMAGEEDITOR_TEST"

    ''' <summary>
    ''' The test's scratch HOME inside its own process.
    ''' </summary>
    Public ReadOnly Property Home As String
        Get
            Return Environment.GetEnvironmentVariable(Marker)
        End Get
    End Property

    ''' <summary>
    ''' In the test runner, runs the calling test method in its own process, fails when the body
    ''' failed there, hands check what the process wrote (its own and that of the programs it
    ''' started) and returns True. In that process it returns False, so the body runs.
    ''' </summary>
    Public Function RunsElsewhere(Optional ByVal prepare As Action(Of String) = Nothing, Optional ByVal check As Action(Of String) = Nothing) As Boolean
        If Home IsNot Nothing Then Return False
        Dim scratch = NewHome()
        prepare?.Invoke(scratch)
        Dim output = RunPassing(New StackFrame(1).GetMethod(), scratch)
        check?.Invoke(output)
        Return True
    End Function

    ''' <summary>
    ''' Like RunsElsewhere, for a body that ends with the program's End: the process gets the
    ''' command line that commandLine makes from the scratch HOME, and must end with exit code 0
    ''' before the body returns. Returns True with the scratch HOME in the test runner.
    ''' </summary>
    Public Function RunsToEnd(ByRef scratch As String, Optional commandLine As Func(Of String, String) = Nothing) As Boolean
        If Home IsNot Nothing Then Return False
        scratch = NewHome()
        ' Quoted, so Mono keeps the backslashes of a Windows-style path in it.
        Dim result = RunChild(New StackFrame(1).GetMethod(), scratch, If(commandLine Is Nothing, "", " """ & commandLine(scratch) & """"))
        Assert.True(result.ExitCode = 0 AndAlso Not result.Output.Contains("TEST PASSED"), "the program did not end: " & result.Output)
        Return True
    End Function

    ''' <summary>
    ''' Shows the program's main form, its default instance as the program starts it, and lets it load.
    ''' </summary>
    Public Function ShowMainForm() As ImageEditor.MainForm
        Dim form = My.MyProject.Forms.MainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Inside a test's process: runs the named method of the calling class as the program's next
    ''' start, in a process of its own with the same HOME, and fails when it failed there.
    ''' </summary>
    Public Sub StartsAgain(ByVal methodName As String)
        RunPassing(New StackFrame(1).GetMethod().DeclaringType.GetMethod(methodName), Home)
    End Sub

    ' Runs the method in its own process with the scratch HOME, fails unless it passed there, and
    ' returns what the process wrote.
    Private Function RunPassing(method As MethodBase, scratch As String) As String
        Dim result = RunChild(method, scratch, "")
        Assert.True(result.Output.Contains("TEST PASSED"), result.Output)
        Return result.Output
    End Function

    Private Function NewHome() As String
        Dim scratch = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ie-" & Guid.NewGuid().ToString("N"))).FullName
        Directory.CreateDirectory(Path.Combine(scratch, "Desktop"))
        Return scratch
    End Function

    ' The test is named in the environment, so the program's command line (Command()) is only the
    ' one given.
    Private Function RunChild(method As MethodBase, scratch As String, commandLine As String) As (Output As String, ExitCode As Integer)
        Dim info As New ProcessStartInfo("mono", """" & New Uri(GetType(ProgramHost).Assembly.CodeBase).LocalPath & """" & commandLine) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("HOME") = scratch
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables(Marker) = scratch
        info.EnvironmentVariables(TestName) = method.DeclaringType.FullName & " " & method.Name
        Using p = Process.Start(info)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            p.WaitForExit()
            Return (output.Result & errors.Result, p.ExitCode)
        End Using
    End Function

    Public Sub Main()
        Dim names = Environment.GetEnvironmentVariable(TestName).Split(" "c)
        Dim type = GetType(ProgramHost).Assembly.GetType(names(0))
        Try
            type.GetMethod(names(1)).Invoke(Activator.CreateInstance(type), Nothing)
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Environment.Exit(1)
        End Try
        Console.WriteLine("TEST PASSED")
        Environment.Exit(0)
    End Sub
End Module
