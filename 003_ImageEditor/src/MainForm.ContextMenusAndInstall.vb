' Handles the mode toggles on the mask and text context menus, keeps the two image-opacity scroll
' bars ordered while copying their values into Settings and redrawing, and loads bitmaps with an
' orientation applied. It also probes fixed folder lists for support files and for a helper
' executable, creates a desktop shortcut through the WScript.Shell COM object, and polls the mouse
' on a BackgroundWorker to choose a touch or mouse input mode. Other duties are writing the range
' values to a settings file and turning the OS full name into a short version label. FindDataFile
' (with showError) and GetWindowsVersionName (on XP) end the process: they start ExitTimer, show a
' message through Settings.ShowDialogMessage, then call ExitApplication, which closes the form and
' runs End. Shared state lives in form fields such as _inputMode, _installPath and _currentStep
' and in Settings.
Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

    Private Sub OnPanelScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScrollPanel.Scroll
        Dim scrollOffset As Point = Me.ScrollPanel.AutoScrollOffset
        Dim scrollPosition As Point = Me.ScrollPanel.AutoScrollPosition
    End Sub

    Private Sub OnLoadContextMenuOpening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LoadContextMenu.Opening
    End Sub

    ''' <summary>
    ''' Move mode is the state with both rotate and scale off, so this item selects it by clearing
    ''' both checkboxes; the menu is shown again so another item can be chosen straight away.
    ''' </summary>
    Private Sub OnMaskMoveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskMoveMenuItem.Click
        Me.MaskRotateCheckBox.Checked = False
        Me.MaskScaleCheckBox.Checked = False
        Me.MaskContextMenu.Show()
    End Sub

    ''' <summary>
    ''' Rotate and scale toggle independently, so both can be on at once; of the mask items, only
    ''' Move turns both off together.
    ''' </summary>
    Private Sub OnMaskRotateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskRotateMenuItem.Click
        Me.MaskRotateCheckBox.Checked = Not (Me.MaskRotateCheckBox.Checked)
        Me.MaskContextMenu.Show()
    End Sub

    Private Sub OnMaskScaleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskScaleMenuItem.Click
        Me.MaskScaleCheckBox.Checked = Not (Me.MaskScaleCheckBox.Checked)
        Me.MaskContextMenu.Show()
    End Sub

    ''' <summary>
    ''' The mask, crop and text rough-drag items all flip the same RoughDragCheckBox, so the setting
    ''' is shared by the three modes rather than kept per mode.
    ''' </summary>
    Private Sub OnMaskRoughDragClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskRoughDragMenuItem.Click
        Me.RoughDragCheckBox.Checked() = Not (Me.RoughDragCheckBox.Checked)
    End Sub

    Private Sub OnCropRoughDragClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CropRoughDragMenuItem.Click
        Me.RoughDragCheckBox.Checked() = Not (Me.RoughDragCheckBox.Checked)
    End Sub

    Private Sub OnTextRoughDragClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextRoughDragMenuItem.Click
        Me.RoughDragCheckBox.Checked() = Not (Me.RoughDragCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Same pattern as the mask pair: each item toggles its own checkbox and reopens
    ''' TextContextMenu, while the text Move item clears both.
    ''' </summary>
    Private Sub OnTextRotateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextRotateMenuItem.Click
        Me.TextRotateCheckBox.Checked = Not (Me.TextRotateCheckBox.Checked)
        Me.TextContextMenu.Show()
    End Sub

    Private Sub OnTextScaleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextScaleMenuItem.Click
        Me.TextScaleCheckBox.Checked = Not (Me.TextScaleCheckBox.Checked)
        Me.TextContextMenu.Show()
    End Sub

    Private Sub OnTextMoveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMoveMenuItem.Click
        Me.TextRotateCheckBox.Checked = False
        Me.TextScaleCheckBox.Checked = False
        Me.TextContextMenu.Show()
    End Sub

    ''' <summary>
    ''' Runs on MouseLeave, not while scrolling. If the lower bar ended at or above the upper one,
    ''' the upper bar is raised to match; for example, min 150 and max 120 leave both at 150.
    ''' Settings.MaxOpacity is not recomputed here.
    ''' </summary>
    Private Sub OnMaxValueSync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageOpacityMaxScrollBar.MouseLeave
        If Me.ImageOpacityMinScrollBar.Value() >= Me.ImageOpacityMaxScrollBar.Value() Then
            Me.ImageOpacityMaxScrollBar.Value() = Me.ImageOpacityMinScrollBar.Value
        End If
        Me.ImageOpacityMaxScrollBar.Refresh()
    End Sub

    ''' <summary>
    ''' ImageOpacityMaxScrollBar is the upper slider and ImageOpacityMinScrollBar the lower one. The upper is pushed up to the lower
    ''' before anything is drawn. "/" gives a Double, so 128 / 255 ≈ 0.502, and MaxOpacity is then
    ''' kept at or above MinOpacity.
    ''' </summary>
    Private Sub OnMaxValueScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ImageOpacityMaxScrollBar.Scroll
        If Me.ImageOpacityMinScrollBar.Value() >= Me.ImageOpacityMaxScrollBar.Value() Then
            Me.ImageOpacityMaxScrollBar.Value() = Me.ImageOpacityMinScrollBar.Value
        End If
        Settings.MaxOpacity = Me.ImageOpacityMaxScrollBar.Value() / 255
        ' The bar check above lets both bars be equal, so the opacities can match, e.g. both at
        ' 100 give MinOpacity = MaxOpacity ≈ 0.392; this line compares the stored Settings values,
        ' so MaxOpacity never stays below what MinOpacity holds.
        If Settings.MinOpacity >= Settings.MaxOpacity Then Settings.MaxOpacity = Settings.MinOpacity
        ' Both slider handlers set this flag and run the same four calls in the same order, so a
        ' change to one sequence should be copied to the other.
        Me._needsRedraw = True
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        RefreshLabels()
    End Sub

    ''' <summary>
    ''' MouseLeave counterpart for the lower bar. Here the lower bar is pulled down to the upper
    ''' one, so min 150 and max 120 both end at 120, the opposite of OnMaxValueSync.
    ''' </summary>
    Private Sub OnMinValueSync(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageOpacityMinScrollBar.MouseLeave
        If Me.ImageOpacityMinScrollBar.Value() >= Me.ImageOpacityMaxScrollBar.Value() Then
            Me.ImageOpacityMinScrollBar.Value() = Me.ImageOpacityMaxScrollBar.Value()
        End If
        Me.ImageOpacityMinScrollBar.Refresh()
    End Sub

    ''' <summary>
    ''' When the lower slider reaches or passes the upper one, it is snapped back and nothing is
    ''' redrawn. Otherwise MinOpacity = value / 255, kept at or below MaxOpacity, and the order is
    ''' checked again after redrawing.
    ''' </summary>
    Private Sub OnMinValueScrolled(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ImageOpacityMinScrollBar.Scroll
        If Me.ImageOpacityMinScrollBar.Value() >= Me.ImageOpacityMaxScrollBar.Value() Then
            Me.ImageOpacityMinScrollBar.Value() = Me.ImageOpacityMaxScrollBar.Value()
            Me.ImageOpacityMinScrollBar.Refresh()
            ' Leaving here also keeps Settings.MinOpacity at its previous value.
            Exit Sub
        End If
        Settings.MinOpacity = Me.ImageOpacityMinScrollBar.Value / 255
        If Settings.MinOpacity >= Settings.MaxOpacity Then Settings.MinOpacity = Settings.MaxOpacity
        Me._needsRedraw = True
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        RefreshLabels()
        If Me.ImageOpacityMinScrollBar.Value() >= Me.ImageOpacityMaxScrollBar.Value() Then
            Me.ImageOpacityMinScrollBar.Value() = Me.ImageOpacityMaxScrollBar.Value()
        End If
        Me.ImageOpacityMinScrollBar.Refresh()
    End Sub

    ''' <summary>
    ''' Unchecking also disables the box. While loading, clearing the pin leaves _watermarkAfterOpen and
    ''' _currentStep alone. Otherwise step 21 falls back to 1.
    ''' </summary>
    Private Sub OnTextWatermarkChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextWatermarkCheckBox.CheckedChanged
        Settings.TextWatermark = TextWatermarkCheckBox.Checked
        ' Any change to the watermark box, checked or unchecked, also turns rough drag off.
        Me.RoughDragCheckBox.Checked = False
        ' A disabled box can't be clicked, so once unchecked it can be checked again only by code
        ' that sets Checked.
        TextWatermarkCheckBox.Enabled = TextWatermarkCheckBox.Checked
        TextWatermarkCheckBox.Refresh()
        If Me._isLoading = False AndAlso Settings.TextWatermark = False Then
            Me._watermarkAfterOpen = False
            If Me._currentStep = 21 Then Me._currentStep = 1
        End If
    End Sub


    ''' <summary>
    ''' Returns False only when ConvertToBitmap throws, and then result is left untouched. On
    ''' success, result holds a new bitmap that the caller owns and should dispose.
    ''' </summary>
    Public Function TryLoadBitmap(ByVal path As String, ByRef result As Bitmap) As Boolean
        Dim source As Bitmap
        Try
            source = Settings.ConvertToBitmap(path)
        Catch ex As Exception
            Return False
        End Try
        ' The orientation is an Integer but ApplyRotation takes a String, so it is passed as text
        ' such as "270"; 0 skips rotation altogether.
        Dim rotation As Integer = Settings.PhotoInfo.GetOrientation(path)
        If rotation <> 0 Then
            Me.ApplyRotation(source, rotation)
        End If
        ' Drawing into a fresh bitmap makes result a separate object, so the source can be
        ' disposed right after. The explicit width and height draw at pixel size whatever the
        ' source DPI, and the new bitmap has the default 32-bit ARGB format.
        result = New Bitmap(source.Width, source.Height)
        Dim gr = Graphics.FromImage(result)
        gr.DrawImage(source, 0, 0, source.Width, source.Height)
        gr.Dispose()
        source.Dispose()
        Return True
    End Function


    ''' <summary>
    ''' Rotates or flips the bitmap in place; each code may be a numeric string or a one-character
    ''' alternative. The numbers are inverted: "270" rotates 90° clockwise and "90" rotates 270°,
    ''' "180" stays 180 and "-1" mirrors horizontally. Any other string leaves angle at 0 and the
    ''' bitmap unchanged.
    ''' </summary>
    Public Sub ApplyRotation(ByRef bmp As Bitmap, ByVal rotation As String)
        Dim angle As Integer = 0
        If rotation = "0" Or rotation = "標準" Then Exit Sub

        If rotation = "270" Or rotation = "右" Then angle = 90
        If rotation = "180" Or rotation = "下" Then angle = 180
        If rotation = "90" Or rotation = "左" Then angle = 270
        If rotation = "-1" Or rotation = "鏡" Then angle = -1
        Select Case angle
            Case 0
            Case 90
                bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Case -1
                bmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End Select
    End Sub

    ''' <summary>
    ''' Probes a fixed list of folders and returns the first existing path as a String inside an
    ''' Object. The order is StartupPath\data, StartupPath, its parent, parent\data,
    ''' parent\data\data, the grandparent, then the 説明書 and Exe subfolders under StartupPath and
    ''' under its parent.
    ''' </summary>
    Public Function FindDataFile(ByVal fileName As String, ByVal showError As Boolean) As Object
        Dim message As String
        Dim filePath As String

        Dim folder As String = Application.StartupPath + "\" + "data"
        filePath = folder + "\" + fileName
        If IO.File.Exists(filePath) Then Return filePath

        folder = Application.StartupPath()
        filePath = folder + "\" + fileName
        If IO.File.Exists(filePath) Then Return filePath

        ' GetDirectoryName of the startup folder gives its parent, and folder keeps that value, so
        ' the two data probes that follow build on the parent and not on StartupPath.
        folder = IO.Path.GetDirectoryName(folder)
        filePath = folder + "\" + fileName
        If IO.File.Exists(filePath) Then Return filePath

        folder = folder + "\" + "data"
        filePath = (folder + "\") + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        folder = folder + "\" + "data"
        filePath = (folder + "\") + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        ' folder ends as the grandparent of StartupPath; for example, C:\a\b\bin gives C:\a.
        folder = Application.StartupPath
        folder = IO.Path.GetDirectoryName(Application.StartupPath)
        folder = IO.Path.GetDirectoryName(folder)
        filePath = (folder + "\") + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = Application.StartupPath + "\" + "説明書\" + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = (System.IO.Path.GetDirectoryName(Application.StartupPath) + "\" + "説明書\") + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = Application.StartupPath + "\" + "Exe\" + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        filePath = (System.IO.Path.GetDirectoryName(Application.StartupPath) + "\" + "Exe\") + fileName
        If System.IO.File.Exists(filePath) Then Return filePath

        ' When nothing is found and showError is False, the last candidate (the Exe path under the
        ' parent) is returned even though it doesn't exist, so callers must check the file
        ' themselves.
        If showError = False Then Return filePath
        ' With showError set, ExitApplication ends the process with End, so the Return below is
        ' not reached on this path.
        Me.ExitTimer.Enabled = True
        message = "「" + fileName + "」 が見つかりません"
        Settings.ShowDialogMessage(message)
        ExitApplication()
        Return filePath
    End Function

    ''' <summary>
    ''' Any exception from Close is swallowed. End then terminates the process whether or not the
    ''' form closed, so code after a call to this method does not run.
    ''' </summary>
    Public Sub ExitApplication()
        Try
            TopMost = False
            Me.Close()

        Catch ex As Exception
        End Try
        End
    End Sub


    ''' <summary>
    ''' DoWork runs on a thread-pool thread. MonitorMouseActivity blocks it until one movement is
    ''' classified, and the worker completes when that call returns.
    ''' </summary>
    Private Sub OnBackgroundWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TouchProbeWorker.DoWork
        MonitorMouseActivity()
    End Sub

    ''' <summary>
    ''' Polls MousePosition every 10 ms and decides once between touch and mouse input: after the
    ''' pointer has rested at least a second, the next jump of 20 px or more on either axis means
    ''' TOUCH. Static locals keep their values between calls and are set only on the first run. The
    ''' last-move time starts 5 seconds back, so the first movement is classified at once.
    ''' </summary>
    Private Sub MonitorMouseActivity()
        Do
            Dim pos As Point = MousePosition
            Static _lastMouseX2 As Integer = pos.X
            Static _lastMouseY2 As Integer = pos.Y
            Static _lastTouchTime As System.DateTime = DateAdd(DateInterval.Second, -10, Now)
            Static _lastMoveTime As System.DateTime = DateAdd(DateInterval.Second, -5, Now)
            Dim x As Integer = pos.X
            Dim y As Integer = pos.Y
            ' An unmoved pointer skips the bookkeeping, so _lastMoveTime keeps the time of the
            ' last real movement and the idle gap keeps growing.
            If _lastMouseX2 = x And _lastMouseY2 = y Then GoTo hogehoge
            Dim secondsSinceMove As Int64 = DateDiff(DateInterval.Second, _lastMoveTime, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Dim threshold = 20
            If secondsSinceMove >= 1 Then
                Dim secondsSinceTouch As Int64 = DateDiff(DateInterval.Second, _lastTouchTime, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If secondsSinceTouch > 5 Then
                    Dim dx As Single = Math.Abs(_lastMouseX2 - x)
                    Dim dy As Single = Math.Abs(_lastMouseY2 - y)
                    ' Example: idle at (100,100) for 2 s, then seen at (130,105), gives dx = 30 ≥
                    ' 20 and so TOUCH; seen at (110,105) instead, it gives MOUSE. Either way the
                    ' method returns and polling stops.
                    If dx >= threshold Or dy >= threshold Then
                        ' _inputMode is written from the worker thread, not the UI thread.
                        Me._inputMode = "TOUCH"
                    Else
                        Me._inputMode = "MOUSE"
                    End If
                    Exit Sub
                End If
            End If
            ' Movements less than a second apart only update the stored position and time, so
            ' continuous dragging never leads to a classification until there is a pause of at
            ' least a second.
            _lastMoveTime = Now
            _lastMouseX2 = x
            _lastMouseY2 = y
hogehoge:
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub OnTouchPanelChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchPanelCheckBox.CheckedChanged
        Settings.TouchPanel = TouchPanelCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Sets three options (overwrite off, save beside the original on, rough drag off) before
    ''' telling the user the program was adjusted. The message names this executable's file name in
    ''' three places.
    ''' </summary>
    Private Sub ShowLauncherSetupMessage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LauncherSettingsButton.Click
        Me.OverwriteCheckBox.Checked = False
        Me.SaveBesideOriginalRadio.Checked = True
        Me.RoughDragCheckBox.Checked = False
        Dim message As String

        Dim exeName = IO.Path.GetFileName(Application.ExecutablePath)
        message = "「" + exeName + "」側の設定を変更して" + vbCrLf
        message = message + "D拡ランチャで使用できるように調整しました" + vbCrLf
        message = message + vbCrLf
        message = message + "この後でD拡ランチャにこのプログラムを登録してから" + vbCrLf
        message = message + "「D拡ランチャメニュー」－「" + exeName + "-アイコン右クリック」－" + vbCrLf
        message = message + "－「DragDrop設定」－「" + exeName + "のDragDrop設定」" + vbCrLf
        message = message + "で「D拡ランチャ」側の詳細設定を行って下さい" + vbCrLf
        message = message + vbCrLf
        message = message + "設定を完了するとサブフォルダにまたがった全ファイルの切り抜きを " + vbCrLf
        message = message + "D拡ランチャのアイコンにフォルダドラッグドロップだけで簡単に" + vbCrLf
        message = message + "まとめて実行できます"
        Settings.ShowDialogMessage(message)
    End Sub


    ''' <summary>
    ''' Looks for the helper executable under a fixed folder and base name, stores the path in
    ''' _installPath, and enables LauncherSettingsButton only when a path was found.
    ''' </summary>
    Public Function InitInstallCheck() As Object
        Dim folderName As String
        Dim exeName As String

        folderName = "Galrero\DragDrop機能拡張ランチャ"
        exeName = "DD拡張ランチャ"
        Me._installPath = Me.FindInstalledProgram(folderName, exeName)
        If Me._installPath = "" Then
            LauncherSettingsButton.Enabled = False
        Else
            LauncherSettingsButton.Enabled = True
        End If
    End Function

    ''' <summary>
    ''' Tries the ProgramFiles special folder first, then four literal base directories in the order
    ''' written, and returns the first executable TryFindExecutable finds; an empty string means
    ''' none matched. folderName is joined with &amp; and exeName is passed on as a String.
    ''' </summary>
    Public Function FindInstalledProgram(ByVal folderName As Object, ByVal exeName As Object) As String
        Dim folder As String
        Dim found As String = ""
        Dim baseDir As String

        baseDir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        folder = baseDir + "\" & folderName
        If IO.Directory.Exists(folder) Then
            If TryFindExecutable(folder, exeName, found) = True Then
                Return found
            End If
        End If

        baseDir = "C:\Program Files"
        folder = baseDir + "\" & folderName
        If IO.Directory.Exists(folder) Then
            If TryFindExecutable(folder, exeName, found) = True Then
                Return found
            End If
        End If

        baseDir = "C:\Program Files(86)"
        folder = baseDir + "\" & folderName
        If IO.Directory.Exists(folder) Then
            If TryFindExecutable(folder, exeName, found) = True Then
                Return found
            End If
        End If

        baseDir = "C:\Program Files(x86)"
        folder = baseDir + "\" & folderName
        If IO.Directory.Exists(folder) Then
            If TryFindExecutable(folder, exeName, found) = True Then
                Return found
            End If
        End If

        baseDir = "C:\Program Files (x86)"
        folder = baseDir + "\" & folderName
        If IO.Directory.Exists(folder) Then
            If TryFindExecutable(folder, exeName, found) = True Then
                Return found
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Checks 200 names in a fixed order: base.exe, base_.exe, base1.exe, base1_.exe, and so on up
    ''' to base99.exe and base99_.exe. After each pass, index is raised, and when it reaches 100 the
    ''' Until test stops the loop before "100" is tried.
    ''' </summary>
    Private Function TryFindExecutable(ByVal folder As String, ByVal baseName As String, ByRef result As String) As Boolean
        Dim candidate As String

        Dim extension = ".exe"
        Dim suffix As String = ""
        Dim index = 0
        Do
            candidate = folder + "\" + baseName + suffix + extension
            If System.IO.File.Exists(candidate) Then
                result = candidate
                Return True
            End If
            candidate = folder + "\" + baseName + suffix + "_" + extension
            If System.IO.File.Exists(candidate) Then
                result = candidate
                Return True
            End If
            index += 1
            suffix = index.ToString()
        Loop Until index > 99
        result = ""
        Return False
    End Function

    Private Sub OnUnusedClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim value = 0

    End Sub

    ''' <summary>
    ''' Creates a desktop shortcut to this executable unless the program runs from an install
    ''' location or a link with the fixed name already exists; an existing link is never
    ''' overwritten.
    ''' </summary>
    Sub CreateDesktopShortcut()
        Dim exePath As String = Application.ExecutablePath
        Dim baseName As String
        Dim linkPath As String
        Dim nameLength As Integer
        Dim shell, shortcut As Object

        Dim desktop As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' Only the first 10 characters are compared, ignoring case. The install prefix cuts to
        ' "c:\program", so any path that begins C:\Program, such as C:\Program Files (x86)\… or
        ' C:\ProgramData\…, skips the shortcut.
        Dim prefix = Mid(Application.ExecutablePath, 1, 10).ToLower
        Dim installPrefix As String = "C:\Program Files\Galrero"
        installPrefix = Mid(installPrefix, 1, 10).ToLower
        If prefix = installPrefix Then Exit Sub

        nameLength = Len(Application.ExecutablePath()) - Len(Application.StartupPath())
        baseName = Mid(Application.ExecutablePath, Len(Application.StartupPath()) + 2, nameLength - 1)
        ' baseName ends as the executable's file name without extension and feeds the description;
        ' for example, editor.exe gives "editor ShortCut".
        baseName = IO.Path.GetFileNameWithoutExtension(exePath)

        ' WScript.Shell is created late-bound through COM, so the shortcut members below are
        ' resolved at run time and their spelling is not checked when building.
        shell = CreateObject("WScript.Shell")
        linkPath = desktop + "\" + "即切の短切.lnk"
        If System.IO.File.Exists(linkPath) Then Exit Sub

        shortcut = shell.createshortcut(linkPath)
        shortcut.targetpath = exePath
        ' Window style 1 opens the target in a normal window.
        shortcut.windowstyle = 1
        shortcut.description = baseName + " ShortCut"
        shortcut.WorkingDirectory = desktop
        shortcut.save()
    End Sub

    ''' <summary>
    ''' Handles MouseMove. While the left button is held, each event adds 2 to the vertical position
    ''' when the pointer is above the middle and subtracts 2 when below. e.Y is in the sender's
    ''' coordinates but is compared with half of MaskThumbnail5's height.
    ''' </summary>
    Private Sub OnThumbnailDragScroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail5.MouseMove, MaskThumbnail6.MouseMove, MaskThumbnail7.MouseMove, MaskThumbnail8.MouseMove, MaskThumbnail9.MouseMove, MaskThumbnail10.MouseMove, MaskThumbnail11.MouseMove, MaskThumbnail12.MouseMove, MaskThumbnail13.MouseMove, MaskThumbnail14.MouseMove, MaskThumbnail15.MouseMove, MaskThumbnail16.MouseMove, MaskThumbnail17.MouseMove, MaskThumbnail18.MouseMove, MaskThumbnail19.MouseMove, MaskThumbnail20.MouseMove, MaskThumbnail21.MouseMove, MaskThumbnail22.MouseMove, MaskThumbnail23.MouseMove, MaskThumbnail24.MouseMove, MaskThumbnail25.MouseMove, MaskThumbnail26.MouseMove, MaskThumbnail27.MouseMove, MaskThumbnail28.MouseMove, MaskThumbnail29.MouseMove, MaskThumbnail30.MouseMove, MaskThumbnail31.MouseMove, MaskThumbnail32.MouseMove, MaskThumbnail33.MouseMove, MaskThumbnail34.MouseMove, MaskThumbnail35.MouseMove, MaskThumbnail36.MouseMove, MaskThumbnail37.MouseMove, MaskThumbnail38.MouseMove, MaskThumbnail39.MouseMove, MaskThumbnail40.MouseMove, MaskThumbnail41.MouseMove, MaskThumbnail42.MouseMove, MaskThumbnail43.MouseMove, MaskThumbnail44.MouseMove, MaskThumbnail45.MouseMove, MaskThumbnail46.MouseMove, PageThumbnail6.MouseMove, PageThumbnail5.MouseMove, PageThumbnail4.MouseMove, PageThumbnail3.MouseMove, PageThumbnail2.MouseMove, PageThumbnail1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim scrollX As Integer
            Dim scrollY As Integer
            ' Example: with MaskThumbnail5 100 px tall and e.Y = 30, delta = 30 − 50 = −20 and the
            ' vertical position grows by 2. Only the sign of delta matters, not its size.
            Dim delta As Integer = CInt(e.Y - Me.MaskThumbnail5.Height / 2)
            Dim asp As Point = Me.ScrollPanel.AutoScrollPosition
            ' AutoScrollPosition reads back negative coordinates but is set with positive ones, so
            ' Abs converts them before adding or subtracting.
            scrollX = Math.Abs(asp.X)
            scrollY = Math.Abs(asp.Y)
            If delta <> 0 Then
                If delta < 0 Then
                    scrollY = scrollY + 2
                Else
                    scrollY = scrollY - 2
                End If
            End If
            Me.ScrollPanel.AutoScrollPosition = New System.Drawing.Point(scrollX, scrollY)
        End If
    End Sub

    ''' <summary>
    ''' Writes one comma-separated line, left,right,top,bottom (e.g. 10,200,5,150). Output mode
    ''' replaces the file's previous content, and FreeFile supplies an unused number for the VB file
    ''' functions.
    ''' </summary>
    Private Sub SaveSettings()
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, Settings.PastePositionPath, OpenMode.Output)            'ファイルは必ず存在していると考える
        PrintLine(fileNumber, RangeLeft & "," & RangeRight & "," & RangeTop & "," & RangeBottom)    '全てを書く
        FileClose(fileNumber)
    End Sub

    Public Function GetWindowsVersionName() As String                             'OS 判定
        Dim major As Int32
        Dim minor As Integer

        Dim result As String
        Dim fullName As String
        Dim versionText As String
        Dim osVersion = My.Computer.Info.OSVersion    'バージョン
        major = Mid(osVersion, 1, 1)
        minor = Mid(osVersion, 3, 1)
        result = "不明"
        If major = 5 Then result = "XP"
        If major = 6 And minor = 0 Then result = "Vista"
        If major = 6 And minor = 1 Then result = "Windows7"
        If major = 6 And minor = 2 Then result = "Windows8"

        ' The label that is returned comes from parsing OSFullName below, which starts result
        ' again at the unknown value.
        versionText = ""
        fullName = My.Computer.Info.OSFullName   '細かいバージョン
        result = "不明"
        Dim startPos As Int32 = -1
        Dim endPos As Int32 = -1
        Dim i As Integer
        Dim ch As String
        Dim foundStart As Boolean
        Dim j As Int32
        Dim prevChar As String
        Dim current As String

        ' Stops at Len − 6 so the 7-character Mid never runs past the end. Setting i to 10000 ends
        ' the loop at the first "Windows", and startPos then points at its final "s".
        For i = 1 To Len(fullName) - 6        'まず一番目のWindouwsの入っている番地を指定
            ch = Mid(fullName, i, 1)
            If ch = "W" Then
                ch = Mid(fullName, i, 7)
                If ch = "Windows" Then
                    startPos = i + 6
                    i = 10000
                End If
            End If
        Next

        ' A space after the "s" starts the token on the next character, and a non-space right
        ' after the "s" (as in "Windows7") starts it there. The token ends at the next space; if
        ' none follows, endPos stays -1 and the result stays unknown. For example, "Microsoft
        ' Windows 10 Pro" gives the token "10".
        If startPos <> -1 Then
            foundStart = False
            For j = startPos To Len(fullName)
                current = Mid(fullName, j, 1)
                If foundStart = False Then
                    If current = " " Then
                        foundStart = True
                        startPos = j + 1
                    Else
                        prevChar = Mid(fullName, j - 1, 1)
                        If prevChar = "s" Then
                            foundStart = True
                            startPos = j + 1 - 1
                        End If
                    End If
                Else
                    If endPos = -1 Then
                        If current = " " Then
                            endPos = j - 1
                            j = 10000
                        End If
                    End If
                End If
            Next
            If startPos <> -1 And endPos <> -1 Then
                ' The two appended spaces give a one-character token such as "7" a length of 3, so
                ' it reaches the short-name branch and becomes Windows7.
                versionText = Mid(fullName, startPos, endPos - startPos + 1) + "  "
                Dim firstChar = Mid(fullName, startPos, 1)
                ' Tokens starting with 8, 1 or X are kept out of the long-name list, so "8.1  ",
                ' "10  " and "XP  " reach the short names, and "98  ", "95  " and "Me  " (4 chars)
                ' reach the long ones.
                If Len(versionText) >= 4 And firstChar <> "8" And firstChar <> "1" And firstChar.ToLower <> "x" Then
                    If Mid(versionText, 1, 5).ToLower = "vista" Then
                        versionText = "Vista"
                    ElseIf Mid(versionText, 1, 2).ToLower = "98" Then
                        versionText = "Windows98"
                    ElseIf Mid(versionText, 1, 2).ToLower = "95" Then
                        versionText = "Windows95"
                    ElseIf Mid(versionText, 1, 4).ToLower = "2000" Then
                        versionText = "Windows2000"
                    ElseIf Mid(versionText, 1, 2).ToLower = "me" Then
                        versionText = "WindowsMe"
                    Else
                        versionText = "不明"
                    End If
                ElseIf Len(versionText) >= 3 Then
                    ' Order matters for "8.1" and "8": the three-character test runs first, so 8.1
                    ' is not read as Windows8.0.
                    If Mid(versionText, 1, 2).ToLower = "xp" Then
                        versionText = "XP"
                    ElseIf Mid(versionText, 1, 2).ToLower = "11" Then
                        versionText = "Windows11"
                    ElseIf Mid(versionText, 1, 2).ToLower = "10" Then
                        versionText = "Windows10"
                    ElseIf Mid(versionText, 1, 3).ToLower = "8.1" Then
                        versionText = "Windows8.1"
                    ElseIf Mid(versionText, 1, 1).ToLower = "8" Then
                        versionText = "Windows8.0"
                    ElseIf Mid(versionText, 1, 1).ToLower = "7" Then
                        versionText = "Windows7"
                    Else
                        versionText = "不明"
                    End If
                End If
                result = versionText
            End If
        End If
        ' Settings.WindowsVersion gets the label, even the unknown value, before the XP check can
        ' end the program.
        Settings.WindowsVersion = result
        ' XP stops the program after the message. Vista and Windows 7 only set IsVistaOrWindows7.
        If result = "XP" Then
            Me.ExitTimer.Enabled = True
            Settings.StatusText = "このソフトはＸＰでは動きません"
            Settings.ShowDialogMessage(Settings.StatusText)
            ExitApplication()
        ElseIf result = "Vista" Then
            Settings.IsVistaOrWindows7 = True
        ElseIf result = "Windows7" Then
            Settings.IsVistaOrWindows7 = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Default is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    Public Enum ScrollMode As Integer
        [Default] = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    Public Enum SettingCategory As Integer
        Option0 = 0
        Option1 = 1
        Option2 = 2
        Option3 = 3
        Option4 = 4
        Unused5 = 5
        Option6 = 6
        Option7 = 7
        Option8 = 8
    End Enum

    Public Enum StartupStage As Integer
        Start = 0
        Loading = 1
        Ready = 2
        Complete = 3
    End Enum

    Public Enum DetailLevel As Integer
        Level0 = 0
        Level1 = 1
        Level2 = 2
        Level3 = 3
        Level4 = 4
        Level5 = 5
        Level6 = 6
        Level7 = 7
        Level8 = 8
        Level9 = 9
        Level10 = 10
        Level11 = 11
        Level12 = 12
        Level13 = 13
        Level14 = 14
        Level15 = 15
        Level16 = 16
        Level17 = 17
        Level18 = 18
        Level19 = 19
        Level20 = 20
        Level21 = 21
        Level22 = 22
        Level23 = 23
        Unused24 = 24
        Level25 = 25
        Level26 = 26
        Level27 = 27
    End Enum

End Class
End Namespace
