Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Each test runs the chosen program (Recorder's rec.sh) through DragDropApp. Runs that end with End
' start the copied exe as its own process under the test's X display; one class, so no two of them
' show a "DragDropApp" message box at once.
Public Class DragDropAppTests

    ' Presses Return on a "DragDropApp" message box once one shows, and tells whether one did. The
    ' key is a call of its own: xdotool pressing it on the box it found dies once the key has
    ' closed the box, before the key's release, and the key then stays down.
    Private Shared Function AnswerBox() As Boolean
        Return XDoTool("search --sync --onlyvisible --name ^DragDropApp$ windowfocus --sync") AndAlso XDoTool("key Return")
    End Function

    ' Starts the copied program, with the path as its argument when one is given.
    Private Shared Function Launch(app As String, Optional arg As String = Nothing) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(app, "DragDropApp.exe") & """" & If(arg Is Nothing, "", " """ & arg & """")) With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = app
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ' Starts the program with the path as its argument, presses Return on each message box it
    ' shows, and waits for it to end (a crash at its end still leaves the runs it made behind).
    Private Shared Function Start(app As String, arg As String, Optional boxes As Integer = 0) As Boolean
        Using p = Launch(app, arg)
            For i = 1 To boxes
                AnswerBox()
            Next
            If p.WaitForExit(30000) Then Return True
            p.Kill()
            Return False
        End Using
    End Function

    ' Runs xdotool with the arguments and tells whether it ended well within 30 s.
    Private Shared Function XDoTool(arguments As String) As Boolean
        Using tool = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False})
            If tool.WaitForExit(30000) Then Return tool.ExitCode = 0
            tool.Kill()
            Return False
        End Using
    End Function

    ' Waits for a window named so (a form's title or a label's text; xdotool's --name matches
    ' ASCII names only, so all names are listed).
    Private Shared Function WindowNamed(name As String) As Boolean
        For i = 1 To 60
            Using list = Process.Start(New ProcessStartInfo("xdotool", "search --name . getwindowname %@") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
                If list.StandardOutput.ReadToEnd().Split(ChrW(10)).Contains(name) Then Return True
            End Using
            Threading.Thread.Sleep(250)
        Next
        Return False
    End Function

    <Fact>
    Public Sub AFileArgumentRunsTheProgramOnceOnIt()
        Dim app = PrepareApp()
        Dim given = Path.Combine(MakeFolder(app, "a b.jpg", "c.jpg"), "a b.jpg")
        Start(app, given)
        Assert.Equal(New String() {given}, Recorded(app))
    End Sub

    <Fact>
    Public Sub AFolderArgumentRunsTheProgramOnEachFile()
        Dim app = PrepareApp()
        Dim folder = MakeFolder(app, "a.jpg", "b.txt")
        Start(app, folder)
        Assert.Equal(New String() {Path.Combine(folder, "a.jpg"), Path.Combine(folder, "b.txt")}, Recorded(app))
    End Sub

    <Fact>
    Public Sub AFolderWithSubfoldersRunsTheListedExtensionsOfAllOfThem()
        Dim app = PrepareApp()
        File.WriteAllText(Path.Combine(app, "使用拡張子一覧.dat"), ".jpg" & vbCrLf & ".png" & vbCrLf)
        Dim folder = MakeFolder(app, "a.jpg", "b.txt", "sub/c.PNG", "sub/deep/d.jpg", "sub/deep/e.bmp")
        Start(app, folder)
        Assert.Equal(New String() {Path.Combine(folder, "a.jpg"), Path.Combine(folder, "sub/c.PNG"), Path.Combine(folder, "sub/deep/d.jpg")}, Recorded(app))
    End Sub

    <Fact>
    Public Sub AProgramInTheDataFolderIsRunFromThere()
        Dim app = PrepareApp("data")
        Dim given = Path.Combine(MakeFolder(app, "a.jpg"), "a.jpg")
        Start(app, given)
        Assert.Equal(New String() {given}, Recorded(Path.Combine(app, "data")))
    End Sub

    ' Its "ファイルでもフォルダでもありません" box is answered; the program then ends, running nothing.
    <Fact>
    Public Sub APathThatIsNeitherFileNorFolderIsRefused()
        Dim app = PrepareApp()
        Assert.True(Start(app, Path.Combine(app, "none"), 1))
        Assert.Empty(Recorded(app))
    End Sub

    <Fact>
    Public Sub AFolderWithoutAMatchingFileEndsSayingSo()
        Dim app = PrepareApp()
        File.WriteAllText(Path.Combine(app, "使用拡張子一覧.dat"), ".jpg" & vbCrLf)
        Dim folder = MakeFolder(app, "b.txt")
        Dim shown = False
        Dim t = Threading.Tasks.Task.Run(Sub() shown = WindowNamed("フォルダに該当ファイルなし"))
        Start(app, folder)
        t.Wait()
        Assert.True(shown)
        Assert.Empty(Recorded(app))
    End Sub

    ' Types the name in the program chooser (Mono's "Open" dialog, in DragDropApp's folder) over
    ' what it holds, and presses Return until the dialog has gone (the first Return may only close
    ' the list of matching names).
    Private Shared Function Choose(name As String) As Boolean
        If Not (XDoTool("search --sync --onlyvisible --name ^Open$ windowfocus --sync") AndAlso XDoTool("key ctrl+a BackSpace") AndAlso XDoTool("type --delay 20 " & name)) Then Return False
        Return PressUntil("Return", Function()
                                        Threading.Thread.Sleep(1000)
                                        Return Not XDoTool("search --onlyvisible --name ^Open$")
                                    End Function)
    End Function

    ' Presses the key up to three times, until gone (which waits a little) tells that the dialog
    ' has gone, and tells whether it went.
    Private Shared Function PressUntil(key As String, gone As Func(Of Boolean)) As Boolean
        For i = 1 To 3
            XDoTool("key " & key)
            If gone() Then Return True
        Next
        Return False
    End Function

    ' Without ファイルDragDrop.dat the first start asks for the program: DragDropApp.exe itself is
    ' refused with a message box and the dialog comes again; a program in DragDropApp's own folder
    ' is kept as Same.
    <Fact>
    Public Sub TheFirstStartAsksForTheProgramRefusesItselfAndKeepsTheChoice()
        Dim app = PrepareApp()
        Dim data = Path.Combine(app, "ファイルDragDrop.dat")
        File.Delete(data)
        File.WriteAllText(Path.Combine(app, "tool.exe"), "")
        Using p = Launch(app)
            Dim chosen = Choose("DragDropApp.exe")
            Dim refused = AnswerBox()
            Dim chosenAgain = Choose("tool.exe")
            Dim shown = WindowNamed("ファイル名　　:　tool.exe")
            p.Kill()
            Assert.True(chosen And refused And chosenAgain And shown, String.Join(" ", chosen, refused, chosenAgain, shown))
        End Using
        Assert.Equal({"Same", "tool.exe"}, File.ReadAllLines(data))
    End Sub

    ' The form is not shown, so its Load (which would read this test host's command line) does not
    ' run; the program Load would read is set instead.
    <Fact>
    Public Sub DroppingAFileOnTheWindowRunsTheProgramOnIt()
        Dim app = PrepareApp()
        Dim dropped = Path.Combine(MakeFolder(app, "a b.jpg"), "a b.jpg")
        Dim form As New DragDropApp.MainForm()
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(DragDropApp.MainForm).GetField("StoreFolder", flags).SetValue(form, app)
        GetType(DragDropApp.MainForm).GetField("mySettei", flags).SetValue(form, "rec.sh")
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {dropped}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(DragDropApp.MainForm).GetMethod("MainForm_DragDrop", flags).Invoke(form, New Object() {form, e})

        ' The worker ends with its "全て終了しました" box, closed here on its own thread; the timer
        ' that would end the process never ticks, as this thread runs no message loop.
        Dim waited = 0
        Do While Application.OpenForms.Count = 0 AndAlso waited < 30000
            Threading.Thread.Sleep(100)
            waited += 100
        Loop
        Assert.Equal(New String() {dropped}, Recorded(app))
        For Each box In Application.OpenForms.Cast(Of Form)().ToArray()
            box.Invoke(New MethodInvoker(AddressOf box.Close))
        Next
        form.Dispose()
    End Sub

    ' Dragged text brings no file list: the window refuses it, and still takes dropped files.
    <Fact>
    Public Sub TheWindowTakesOnlyDroppedFiles()
        Dim form As New DragDropApp.MainForm()
        Dim enter = GetType(DragDropApp.MainForm).GetMethod("MainForm_DragEnter", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim text As New DragEventArgs(New DataObject(DataFormats.Text, "a b.jpg"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        Dim files As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"a b.jpg"}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        enter.Invoke(form, New Object() {form, text})
        enter.Invoke(form, New Object() {form, files})
        form.Dispose()
        Assert.Equal(DragDropEffects.None, text.Effect)
        Assert.Equal(DragDropEffects.Copy, files.Effect)
    End Sub

    ' The "EXEファイル読込" button's handler (the designer leaves the button disabled) with its
    ' dialog cancelled keeps the program set before, which "EXEファイル実行" then runs with no argument.
    <Fact>
    Public Sub CancellingTheProgramChooserKeepsTheProgram()
        Dim app = PrepareApp()
        Dim form As New DragDropApp.MainForm()
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(DragDropApp.MainForm).GetField("StoreFolder", flags).SetValue(form, app)
        GetType(DragDropApp.MainForm).GetField("mySettei", flags).SetValue(form, "rec.sh")
        ' Escape is pressed until the dialog has gone (a key may come before the dialog takes keys);
        ' one still open after that is closed on its own thread, so the test fails and does not wait
        ' for ever.
        Dim closed As New Threading.ManualResetEventSlim()
        Dim cancelled = Threading.Tasks.Task.Run(Function()
                                                     If Not XDoTool("search --sync --onlyvisible --name ^Open$ windowfocus --sync") Then Return False
                                                     If PressUntil("Escape", Function() closed.Wait(1000)) Then Return True
                                                     For Each dialog In Application.OpenForms.Cast(Of Form)().ToArray()
                                                         dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.Close))
                                                     Next
                                                     Return False
                                                 End Function)
        GetType(DragDropApp.MainForm).GetMethod("ExeLoadButton_Click", flags).Invoke(form, New Object() {form, EventArgs.Empty})
        closed.Set()
        Assert.True(cancelled.Result)
        GetType(DragDropApp.MainForm).GetMethod("ExeRunButton_Click", flags).Invoke(form, New Object() {form, EventArgs.Empty})
        form.Dispose()
        Assert.Equal(New String() {""}, Recorded(app))
    End Sub
End Class
