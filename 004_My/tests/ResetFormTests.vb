Imports System.IO
Imports Xunit

' ResetForm's Load handler ends with End, so the tests run the built program as its own process
' under the test's X display and answer its message box with xdotool.
Public Class ResetFormTests

    Private Shared ReadOnly Names As String() = {"形状切抜設定.dat", "形状切抜設定2.dat", "形状切抜設定3.dat", "形状切抜設定4.dat", "短切Folda作成後.dat", "切抜チェック.txt"}

    Private Shared Function PrepareHome() As String
        Dim home = Path.Combine(Path.GetTempPath(), "reset-" & Guid.NewGuid().ToString("N"))
        Dim folder = Path.Combine(home, ".config", "Galrero", "DragDrop")
        Directory.CreateDirectory(folder)
        For Each n In Names
            File.WriteAllText(Path.Combine(folder, n), "x")
        Next
        Return home
    End Function

    ' Starts the reset tool with the given HOME and presses the keys on each message box it shows
    ' until it ends.
    Private Shared Sub RunAnswering(home As String, ParamArray keys As String())
        Dim exe = GetType(ResetTool.ResetForm).Assembly.Location
        Dim info As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(info)
            For Each k In keys
                Dim search = Process.Start(New ProcessStartInfo("xdotool", "search --sync --onlyvisible --name ^App$ windowfocus --sync") With {.UseShellExecute = False})
                search.WaitForExit(30000)
                ' A call of its own: xdotool pressing keys on the box it found dies once the key has
                ' closed the box, before the key's release, and the key then stays down.
                Process.Start(New ProcessStartInfo("xdotool", "key " & k) With {.UseShellExecute = False}).WaitForExit(30000)
                Threading.Thread.Sleep(500)
            Next
            Assert.True(p.WaitForExit(30000), "the reset tool did not end")
        End Using
    End Sub

    <Fact>
    Public Sub YesDeletesTheSettingsAndTheEmptiedFolders()
        Dim home = PrepareHome()
        RunAnswering(home, "Return", "Return")
        Assert.False(Directory.Exists(Path.Combine(home, ".config", "Galrero")))
    End Sub

    <Fact>
    Public Sub NoLeavesEverything()
        Dim home = PrepareHome()
        RunAnswering(home, "Tab Return")
        For Each n In Names
            Assert.True(File.Exists(Path.Combine(home, ".config", "Galrero", "DragDrop", n)), n)
        Next
    End Sub

    <Fact>
    Public Sub AFolderHoldingOtherFilesIsKept()
        Dim home = PrepareHome()
        Dim other = Path.Combine(home, ".config", "Galrero", "DragDrop", "other.txt")
        File.WriteAllText(other, "keep")
        RunAnswering(home, "Return", "Return")
        Assert.True(File.Exists(other))
        Assert.Equal(1, Directory.GetFileSystemEntries(Path.GetDirectoryName(other)).Length)
    End Sub
End Class
