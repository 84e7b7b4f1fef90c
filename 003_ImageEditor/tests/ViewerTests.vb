Imports ImageEditor
Imports Xunit

' The companion viewer (半透明Viewer; stubs/Viewer stands in for it).
Public Class ViewerTests

    ' The command line of the process when it is the viewer started by this test's program, else "".
    Private Shared Function ViewerCommandLine(ByVal p As Process) As String
        Dim line = ""
        Try
            line = File.ReadAllText("/proc/" & p.Id & "/cmdline")
        Catch ex As IOException
        End Try
        Return If(line.Contains("半透明Viewer2.exe") AndAlso line.Contains(Home), line, "")
    End Function

    ' Opens a photo through the load button's file dialog and returns its path.
    Private Shared Function OpenPhoto(ByVal form As MainForm) As String
        Dim photo = LoadSaveTests.Picture("photo.png", 40, 30)
        Using typing = TypeInFileDialog(form.OpenImageDialog, photo)
            form.LoadImageButton.PerformClick()
        End Using
        Return photo
    End Function

    <Fact>
    Public Sub TheViewerButtonShowsTheCutOutInTheViewerAndThenRemovesTheTemporaryFile()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        ' SaveAndOpenPreview waits for the viewer; the user closes it once it shows the file.
        Dim shown As String = Nothing, corner As Color
        Dim user = Task.Run(Sub()
                                Do While shown Is Nothing
                                    For Each p In Process.GetProcesses()
                                        Dim line = ViewerCommandLine(p)
                                        If line = "" Then Continue For
                                        Dim saved = line.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries).Last().Replace("\"c, "/"c)
                                        Using picture As New Bitmap(saved)
                                            corner = picture.GetPixel(0, 0)
                                        End Using
                                        shown = saved
                                        p.Kill()
                                    Next
                                    Threading.Thread.Sleep(500)
                                Loop
                            End Sub)
        form.ShowInViewerButton.PerformClick()
        Assert.True(user.Wait(0))
        Assert.StartsWith(Path.Combine(Home, "Pictures"), shown)
        Assert.Equal(0, corner.A)
        Assert.False(Directory.Exists(Path.GetDirectoryName(shown)))
    End Sub

    <Fact>
    Public Sub OnExitWithShowOnExitCheckedTheSavedCutOutIsRevealedAndShownInTheViewer()
        If RunsElsewhere(check:=Sub(output) Assert.Matches("explorer: opens /\S+ selecting /\S+/cut\.png", output)) Then Return
        Dim form = ShowMainForm()
        Assert.True(form.ShowOnExitCheckBox.Checked)
        OpenPhoto(form)
        Dim saved = Path.Combine(Home, "cut.png")
        Using typing = TypeInFileDialog(form.SaveImageDialog, saved), boxes As New MessageBoxes()
            form.MainTabs.SelectedTab = form.LoadSaveTab
            form.SaveImageButton.PerformClick()
        End Using
        Assert.True(File.Exists(saved))

        Dim thrown As Exception = Nothing
        AddHandler Application.ThreadException, Sub(s, e) thrown = e.Exception
        form.Close()
        Assert.Null(thrown)
        ' HandleFormClosed reveals the file (stubs/shell/explorer) and starts the viewer on it. A
        ' process just started may not show its own command line yet: look again for a while.
        Dim viewer As Process = Nothing
        For tries = 1 To 50
            viewer = Process.GetProcesses().FirstOrDefault(Function(p) ViewerCommandLine(p) <> "")
            If viewer IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(viewer)
        viewer.Kill()
    End Sub

    <Fact>
    Public Sub StartedByTheViewerItCutsAndLeavesTheCutAndItsPlaceOnClosing()
        Dim scratch As String = Nothing
        If RunsToEnd(scratch, Function(h)
                                  Dim folder = Directory.CreateDirectory(Path.Combine(h, ".config", "Galrero", "半透明Viewer_")).FullName
                                  Using picture As New Bitmap(400, 300)
                                      Graphics.FromImage(picture).Clear(Color.Blue)
                                      picture.Save(Path.Combine(folder, "切抜前CG.png"))
                                  End Using
                                  ' The viewer names the file as Settings.BeforeCutPath does.
                                  Return h & "/.config\Galrero\半透明Viewer_\切抜前CG.png"
                              End Function) Then
            Dim folder = Path.Combine(scratch, ".config", "Galrero", "半透明Viewer_")
            Assert.Equal("0,400,0,300", File.ReadAllText(Path.Combine(folder, "貼付位置.dat")).Trim())
            Using cut As New Bitmap(Path.Combine(folder, "切抜後のみCG.png"))
                Assert.Equal(New Size(400, 300), cut.Size)
                Assert.Equal(0, cut.GetPixel(0, 0).A)
                Assert.Equal(Color.Blue.ToArgb(), cut.GetPixel(200, 150).ToArgb())
            End Using
            Return
        End If
        Dim form = ShowMainForm()
        Assert.False(form.LoadImageButton.Visible)
        Assert.False(form.SaveImageButton.Visible)
        form.Close()
    End Sub

    ' Opening an image reaches the viewer search: installed without the viewer beside it, the program opens an
    ' image and chooses no viewer.
    <Fact>
    Public Sub WithNoViewerBesideTheProgramAnImageOpensAndNoViewerIsChosen()
        If RunsElsewhere() Then Return
        Dim viewer = Path.Combine(Application.StartupPath, "半透明Viewer2.exe")
        File.Move(viewer, viewer & ".away")
        Try
            Dim form = ShowMainForm()
            Assert.Equal(OpenPhoto(form), form.FileNameLabel.Text)
            Assert.Equal("", form.SelectedViewerPath)
        Finally
            File.Move(viewer & ".away", viewer)
        End Try
    End Sub

    ' Another Galrero program's folder in AppData without its list of files: the viewer search
    ' passes over it, the image opens and the viewer beside the program is chosen.
    <Fact>
    Public Sub AnAppDataFolderWithoutItsFileListLeavesTheViewerBesideTheProgramChosen()
        If RunsElsewhere() Then Return
        Directory.CreateDirectory(Path.Combine(Home, ".config", "Galrero", "起動時刻管理_"))
        Dim form = ShowMainForm()
        Assert.Equal(OpenPhoto(form), form.FileNameLabel.Text)
        Assert.EndsWith("半透明Viewer2.exe", form.SelectedViewerPath)
    End Sub
End Class
