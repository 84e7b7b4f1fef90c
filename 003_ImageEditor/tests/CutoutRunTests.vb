Imports ImageEditor
Imports Xunit

' Starts that end with End (an image argument, the "/I" batch, 002 running this program) run the
' built App.exe as its own process under the test's X display and check what it left behind.
Public Class CutoutRunTests

    Private Shared ReadOnly AppFolder As String = Path.GetDirectoryName(New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath)

    Private Shared Function NewHome() As String
        Dim home = Path.Combine(Path.GetTempPath(), "ie-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(home, "Desktop"))
        Return home
    End Function

    ' A red picture, JPEG, TIFF or else PNG by its extension.
    Private Shared Function Picture(ByVal file As String, Optional ByVal width As Integer = 90, Optional ByVal height As Integer = 60) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using bmp As New Bitmap(width, height)
            Graphics.FromImage(bmp).Clear(Color.Red)
            bmp.Save(file, If(file.EndsWith("peg") OrElse file.EndsWith("jpg"), Imaging.ImageFormat.Jpeg, If(file.EndsWith("tiff"), Imaging.ImageFormat.Tiff, Imaging.ImageFormat.Png)))
        End Using
        Return file
    End Function

    ' The saved cut-out: the default X shape leaves the corner transparent and the middle opaque.
    Private Shared Sub AssertCutOut(ByVal file As String)
        Using saved As New Bitmap(file)
            Assert.Equal(0, saved.GetPixel(0, 0).A)
            Dim middle = saved.GetPixel(saved.Width \ 2, saved.Height \ 2)
            Assert.True(middle.A = 255 AndAlso middle.R > 240 AndAlso middle.G < 16, file & " " & middle.ToString())
        End Using
    End Sub

    Private Shared Function Start(ByVal exe As String, ByVal home As String, ByVal argument As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & exe & """ """ & argument & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ' Runs App.exe with the argument and tells whether it ended in time; with a box expected,
    ' whether a box came up and held the program (it is then ended here: another test's box may
    ' share its title, so no key is sent).
    Private Shared Function Run(ByVal home As String, ByVal argument As String, Optional ByVal box As Boolean = False) As Boolean
        Using p = Start(Path.Combine(AppFolder, "App.exe"), home, argument)
            If box Then
                Using search = Process.Start(New ProcessStartInfo("xdotool", "search --sync --onlyvisible --name ^App$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Dim held = search.WaitForExit(30000) AndAlso Not p.WaitForExit(3000)
                    If Not search.HasExited Then search.Kill()
                    If Not p.HasExited Then p.Kill()
                    Return held
                End Using
            End If
            If p.WaitForExit(60000) Then Return True
            p.Kill()
            Return False
        End Using
    End Function

    <Fact>
    Public Sub AnImageArgumentSavesItsCutOutInTheSavedPlaceAndEnds()
        If RunsElsewhere() Then Return
        Dim photo = Picture(Path.Combine(Home, "in", "photo.png"))
        Dim day = Date.Now.ToString("yy-MM-dd")
        Dim places = {Path.Combine(Home, "Desktop", "切り抜き", day), Path.Combine(Home, "in"), Path.Combine(Home, "Pictures", "切り抜き", "素材", day)}
        For mode As Integer = 0 To 2
            Dim engine As New CutoutSettingsFile()
            engine.Initialize()
            Settings.SaveFolderMode = mode
            engine.RewriteSettings()
            Assert.True(Run(Home, photo))
            AssertCutOut(Path.Combine(places(mode), "photo_1.png"))
        Next
    End Sub

    ' A folder is refused with a box that holds the program; a file is taken by the last four
    ' characters of its name in the listed casings (".PNG", ".png", ".Png", "tiff", ...), others
    ' end the program with a message.
    <Fact>
    Public Sub AFolderOrAnUnlistedExtensionEndsWithoutACutOutAndTiffIsTaken()
        Dim home = NewHome()
        Dim folder = Path.Combine(home, "in")
        Assert.True(Run(home, Path.GetDirectoryName(Picture(Path.Combine(folder, "a.pNg"))), True))
        Assert.True(Run(home, Path.Combine(folder, "a.pNg")))
        Assert.True(Run(home, Picture(Path.Combine(folder, "b.tiff"))))
        Assert.Equal({Path.Combine(folder, "b_1.png")}, Directory.GetFiles(home, "*_1.png", SearchOption.AllDirectories))
    End Sub

    ' The list (UTF-16, one path a line, "END", then the count done before) keeps the paths that
    ' exist; those with an image extension are cut out, and the progress adds the count.
    <Fact>
    Public Sub TheBatchListCutsOutEachListedImageShowingItsProgress()
        Dim home = NewHome()
        Dim folder = Path.Combine(home, "in")
        Dim list = {Picture(Path.Combine(folder, "a.png"), 900, 600), Path.Combine(folder, "gone.png"), Path.Combine(folder, "t.txt"), Picture(Path.Combine(folder, "b.jpeg"), 900, 600)}
        File.WriteAllText(list(2), "x")
        Dim data = Directory.CreateDirectory(Path.Combine(home, ".config", "Galrero", "DragDrop")).FullName
        File.WriteAllLines(Path.Combine(data, "ファイル一覧.dat"), list.Concat({"END", "3"}), Text.Encoding.Unicode)
        Dim titles As New HashSet(Of String)
        Using p = Start(Path.Combine(AppFolder, "App.exe"), home, "/I")
            Do
                Using names = Process.Start(New ProcessStartInfo("xdotool", "search --name . getwindowname %@") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
                    titles.UnionWith(names.StandardOutput.ReadToEnd().Split(ChrW(10)).Where(Function(n) n.StartsWith("画像切抜中")))
                End Using
            Loop Until p.WaitForExit(50)
        End Using
        AssertCutOut(Path.Combine(folder, "a_1.png"))
        AssertCutOut(Path.Combine(folder, "b_1.png"))
        Assert.Equal(2, Directory.GetFiles(folder, "*_1.png").Length)
        Assert.NotEmpty(titles)
        Assert.Subset(New HashSet(Of String) From {"画像切抜中 4/6", "画像切抜中 5/6", "画像切抜中 6/6"}, titles)
    End Sub

    ' 002 runs this program through Shell(folder & "\" & "App.exe" ...) on each file of a folder
    ' and its subfolders; each run finds its shapes beside App.exe and saves beside the image.
    <Fact>
    Public Sub DragDropAppCutsOutEveryImageOfAFolderWithThisProgram()
        Dim home = NewHome()
        Dim runner = Directory.CreateDirectory(Path.Combine(home, "runner")).FullName
        File.Copy(New Uri(GetType(DragDropApp.MainForm).Assembly.CodeBase).LocalPath, Path.Combine(runner, "DragDropApp.exe"))
        File.WriteAllLines(Path.Combine(runner, "ファイルDragDrop.dat"), {AppFolder, "App.exe"})
        Dim folder = Path.Combine(home, "in")
        Picture(Path.Combine(folder, "a.png"))
        Picture(Path.Combine(folder, "sub", "b.jpg"))
        Using p = Start(Path.Combine(runner, "DragDropApp.exe"), home, folder)
            Assert.True(p.WaitForExit(90000))
        End Using
        AssertCutOut(Path.Combine(folder, "a_1.png"))
        AssertCutOut(Path.Combine(folder, "sub", "b_1.png"))
    End Sub
End Class
