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
    ''' failed there, and returns True. In that process it returns False, so the body runs.
    ''' </summary>
    Public Function RunsElsewhere(Optional ByVal prepare As Action(Of String) = Nothing) As Boolean
        If Home IsNot Nothing Then Return False
        Dim method = New StackFrame(1).GetMethod()
        Dim scratch = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ie-" & Guid.NewGuid().ToString("N"))).FullName
        prepare?.Invoke(scratch)
        Directory.CreateDirectory(Path.Combine(scratch, "Desktop"))
        ' The test is named in the environment, so the program's command line (Command()) stays empty.
        Dim info As New ProcessStartInfo("mono", """" & New Uri(GetType(ProgramHost).Assembly.CodeBase).LocalPath & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("HOME") = scratch
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables(Marker) = scratch
        info.EnvironmentVariables(TestName) = method.DeclaringType.FullName & " " & method.Name
        Using p = Process.Start(info)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            Assert.True(output.Result.Contains("TEST PASSED"), output.Result & errors.Result)
        End Using
        Return True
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
