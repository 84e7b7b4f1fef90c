Imports System.IO

Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

#Region "Dim"
#End Region
#Region "画像読み込み"
    Private Sub OnOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileMenuItem.Click, DropButton.Click
        OpenImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        OpenImageDialog.FileName = _currentFilePath
        OpenImageDialog.Filter = "イメージ|" & FilterLabel & "|JPEG形式|*.jpg;*.jpeg;*.jpe;*.jfif;|PNG形式|*.png;|BMP形式|*.bmp;*.dib;|TIFF形式|*.tiff;*.tif;|GIF形式|*.gif"
        If Settings.IsWebpSupported Then
            OpenImageDialog.Filter &= ";|Webp形式|*.webp"
        End If
        SuspendTopMost()
        If OpenImageDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            RestoreTopMost()
            Return
        End If
        Dim filerr As String = OpenImageDialog.FileName
        LoadImage((filerr))
        If _autoScroll Then
            _hasSourceImage = True
            OnResetClick((sender), (e))
            _hasSourceImage = False
            _autoScroll = False
        End If
        RestoreTopMost()
    End Sub
    Private Sub LoadImage(ByVal File_f As Object)
        ' The static flag makes the registration run once per process, however many images are
        ' opened.
        Static once As Boolean = False
        If Not once Then
            once = True
            Settings.PhotoInfo.LocateColumns(Application.ExecutablePath)
        End If
        Dim crappyBitmap As New Bitmap(10, 10)
        If Not TryLoadBitmap(CStr(File_f), crappyBitmap) Then Return
        Dim File_v As Integer = crappyBitmap.Width
        Dim File_w As Integer = crappyBitmap.Height
        Const large_size_comfirm As String = "画像サイズが大きいので、メモリ不足により固まる可能性があります" & vbCrLf & "それでもこの画像を読み込みますか？"
        If Not Settings.ShrinkOnLoad Then
            ' The prompt appears only when the image is both wider than 3000 and taller than 2000.
            ' AndAlso keeps the message box from showing in any other case. ShrinkOnLoad skips the
            ' prompt because the image is shrunk anyway.
            If File_v > 3000 And File_w > 2000 AndAlso Settings.ShowDialogMessage(large_size_comfirm, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                crappyBitmap.Dispose()
                Return
            End If
        End If
        FindViewerInstallations()
        If Settings.ShrinkOnLoad Then
            ' With ShrinkOnLoad the longer side is capped at 800 and the other side follows the ratio.
            ' Example: 4000x3000 gives a ratio of 0.75, so the result is 800x600. A 2000x4000
            ' portrait gives a ratio of 2, so the result is 400x800. The Single result is rounded
            ' when it is stored back into the Integer.
            Dim File_x As Single = File_w / File_v
            If File_v >= File_w Then
                If File_v > 800 Then
                    File_v = 800
                    File_w = File_v * File_x
                End If
            Else
                If File_w > 800 Then
                    File_w = 800
                    File_v = File_w / File_x
                End If
            End If
            _displayBitmap = New Bitmap(File_v, File_w)
            Dim File_y As Graphics = Graphics.FromImage(_displayBitmap)
            File_y.DrawImage(crappyBitmap, 0, 0, File_v, File_w)
            File_y.Dispose()
            crappyBitmap.Dispose()
        Else
            _displayBitmap = New Bitmap(crappyBitmap.Width, crappyBitmap.Height)
            Dim File_z As Graphics = Graphics.FromImage(_displayBitmap)
            File_z.DrawImage(crappyBitmap, 0, 0, crappyBitmap.Width, crappyBitmap.Height)
            File_z.Dispose()
            crappyBitmap.Dispose()
        End If
        ' This clone is taken before ApplyFlip runs.
        _backupBitmap = DirectCast(_displayBitmap.Clone(), Bitmap)
        ApplyFlip()
        _currentFilePath = ""
        ' This walks back to the last backslash (or the platform's separator) and keeps what
        ' follows, which is the file name with its extension. Setting File_B to 1 ends the loop
        ' there.
        For File_B As Integer = Len(File_f) To 1 Step -1
            Dim File_C As String = Mid(CStr(File_f), File_B, 1)
            If File_C = "\" Or File_C = IO.Path.DirectorySeparatorChar Then
                File_B = 1
            Else
                _currentFilePath = File_C & _currentFilePath
            End If
        Next
        Dim hal As String
        ' This keeps the characters before the first dot, so "photo.v2.jpg" gives "photo".
        For n As Integer = 1 To Len(_currentFilePath)
            Dim str As String = Mid(_currentFilePath, n, 1)
            If str = "." Then
                n = Len(_currentFilePath)
            Else
                hal &= str
            End If
        Next
        ' This is the directory without a trailing backslash. "C:\pics\a.jpg" minus "a.jpg" and
        ' one separator gives "C:\pics".
        _currentDirectory = Mid(CStr(File_f), 1, Len(File_f) - Len(_currentFilePath) - 1)
        _currentFilePath = hal & ".PNG"
        HintLabel.Text = "" & (File_f)
        _currentFilePath = CStr(File_f)
        _sourceImage = DirectCast(_displayBitmap.Clone(), Bitmap)
        RenderOverlays()
        UpdatePreview()
        ResizeImagePreviews()
        RenderSourceWithOverlay()
        _fontBold = True
        UpdatePreview()
        ApplyCrop()
        RenderOverlays()
        UpdatePreview()
        RefreshLabels()
        _currentStep = 2
        If Settings.TextWatermark And _currentStep = 21 Then _currentStep = 20
        HideResultPanels()
        UpdateStepInstructions()
    End Sub
#End Region
#Region "画像名を設定"
    Private Sub OnSaveAsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        SuspendTopMost()
        Dim SaveName_a As String
        If _currentDirectory = "" Then
            SaveImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            SaveImageDialog.FileName = _currentFilePath
        Else
            ' BuildOutputPath reads the path from _activeToken, so the current file is put there
            ' first. The generated file name comes back in _fontName.
            _activeToken = _currentFilePath
            BuildOutputPath()
            SaveImageDialog.FileName = _fontName

            Select Case Settings.SaveFolderMode
                Case 0
                    Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    'フォルダ指定
                    SaveName_a = desktop & "\切り抜き\" & _cropFolderName

                    If System.IO.Directory.Exists(SaveName_a) Then
                        SaveImageDialog.InitialDirectory = SaveName_a
                    Else
                        SaveImageDialog.InitialDirectory = desktop
                    End If
                Case 1
                    SaveImageDialog.InitialDirectory = _currentDirectory
                Case 2
                    ' Custom-folder mode creates the folder first so the dialog can open in it.
                    If Not System.IO.Directory.Exists(_outputFolder) Then
                        System.IO.Directory.CreateDirectory(_outputFolder)
                    End If
                    SaveImageDialog.InitialDirectory = _outputFolder
            End Select
        End If

        SaveImageDialog.Filter =
            "PNG形式|*.png;" &
          "|JPEG形式|*.jpg;" &
          "|BMP形式|*.bmp;" &
          "|TIFF形式|*.tif;*.tiff;" &
          "|GIF形式|*.gif" &
          "|イメージ|*.png;*.jpg;*.bmp;*.tif;*.tiff;*.gif"

        Do
            ' Cancel is the only way out of this loop apart from a completed save.
            If SaveImageDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                RestoreTopMost()
                Return
            End If
            ' BMP, JPEG and GIF are written from this copy with white behind the image. PNG and
            ' TIFF are written straight from RegionImage and keep its alpha.
            Dim savedBitmap As New Bitmap(RegionImage.Width, RegionImage.Height)
            Dim SaveName_o As Graphics = Graphics.FromImage(savedBitmap)
            SaveName_o.FillRectangle(Brushes.White, 0, 0, RegionImage.Width, RegionImage.Height)
            SaveName_o.DrawImage(RegionImage, 0, 0, RegionImage.Width, RegionImage.Height)
            SaveName_o.Dispose()
            Dim SaveName_p As String = SaveImageDialog.FileName
            ' Only the last four characters are compared, so ".tiff" matches as "tiff". Other
            ' casings such as ".JpG", and ".jpeg", fall to Case Else, and the dialog opens again.
            Dim SaveName_q As String = Strings.Right(SaveName_p, 4)
            ' An existing file goes to the Recycle Bin only under a name that is saved below.
            If Settings.OverwriteSave AndAlso IO.File.Exists(SaveName_p) AndAlso Array.IndexOf({".BMP", ".bmp", ".Bmp", ".JPG", ".jpg", ".Jpg", ".PNG", ".png", ".Png", ".TIF", ".tif", ".Tif", "TIFF", "tiff", "Tiff", ".GIF", ".gif", ".Gif"}, SaveName_q) >= 0 Then
                My.Computer.FileSystem.DeleteFile(SaveName_p, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
            Select Case SaveName_q
                Case ".BMP", ".bmp", ".Bmp"
                    savedBitmap.Save(SaveName_p, Imaging.ImageFormat.Bmp)
                Case ".JPG", ".jpg", ".Jpg"
                    savedBitmap.Save(SaveName_p, Imaging.ImageFormat.Jpeg)
                Case ".PNG", ".png", ".Png"
                    RegionImage.Save(SaveName_p, Imaging.ImageFormat.Png)
                Case ".TIF", ".tif", ".Tif", "TIFF", "tiff", "Tiff"
                    RegionImage.Save(SaveName_p, Imaging.ImageFormat.Tiff)
                Case ".GIF", ".gif", ".Gif"
                    savedBitmap.Save(SaveName_p, Imaging.ImageFormat.Gif)
                Case Else
                    savedBitmap.Dispose()
                    Settings.ShowDialogMessage("ファイル名が異常です")
                    Continue Do
            End Select
            savedBitmap.Dispose()
            SetPathParts(SaveName_p)
            Settings.ShowDialogMessage("変更後の画像を保存しました")
            _fontBold = False
            RestoreTopMost()
            Exit Do
        Loop
        ' The step instructions move on only after a completed save, because Cancel returns before
        ' this point.
        If _currentStep = 5 Then
            _currentStep = 6
            UpdateStepInstructions()
        End If
    End Sub
    ''' <summary>
    ''' This keeps the directory without its trailing backslash. A name with no backslash gives an
    ''' empty directory.
    ''' </summary>
    Private Sub SetPathParts(ByVal f1Name As Object)
        _directoryPath = ""
        Dim File_f As Integer
        Dim File_g As String = ""
        File_f = 0
        For File_h As Integer = Len(f1Name) To 1 Step -1
            File_g = Mid(CStr(f1Name), File_h, 1)
            If File_g = "\" Then
                File_f = File_h - 1
                File_h = 1
            End If
        Next
        _directoryPath = Mid(CStr(f1Name), 1, File_f)
        _fullPath = CStr(f1Name)
    End Sub
#End Region
#Region "起動"
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim KariSaveName As String
        Dim kariio As Boolean
        Dim fro As String
        Dim frofol As String
        Dim shortcutFlag As Boolean
        Dim myBitmap As Bitmap

        If Me.WindowState = FormWindowState.Maximized Then
            ErrorLabel.Text = Application.StartupPath
        End If

        ' Command() returns the whole argument string. One leading and one trailing quote are
        ' removed, so a quoted path with spaces compares as a plain path.
        _activeToken = Command()

        If _activeToken = "" Then
            _isInitializing = False
            Exit Sub
        End If
        Dim filepath6 As String
        filepath6 = Mid(_activeToken, 1, 1)
        If (filepath6 = Chr(34)) Then
            _activeToken = Mid(_activeToken, 2, Len(_activeToken) - 1)

        End If
        filepath6 = Microsoft.VisualBasic.Right(_activeToken, 1)

        If (filepath6 = Chr(34)) Then
            _activeToken = Microsoft.VisualBasic.Left(_activeToken, Len(_activeToken) - 1)
        End If
        Me.Opacity = 1

        ' A folder argument ends the process after the message.
        If IO.Directory.Exists(_activeToken) Then
            Settings.ShowDialogMessage("このプログラムでは起動時にフォルダを直接指定することはできません" & vbCrLf & _
               "「フォルダ毎DragDrop.exe」や「DragDrop機能拡張ランチャ」などを介して行って下さい")
            End
        End If
        If _activeToken <> Settings.BeforeCutPath Then
            Settings.IsCropping = False
            _isLoading2 = False
        End If
        'ショートカットならリンク先のファイルを使う
        Dim Fileext As String
        Fileext = Microsoft.VisualBasic.Right(_activeToken, 4)
        ' A shortcut is replaced by its target, and the extension test is repeated on the target.
        If Fileext.ToLower() = ".lnk" Then
            ResolveShortcut(_activeToken, fro, frofol, shortcutFlag)
            _activeToken = fro
            If Not IO.File.Exists(_activeToken) Then
                RefreshTimer.Enabled = True
                Settings.ShowDialogMessage("画像ファイルが見つかりません")
                End
            End If
            Fileext = Microsoft.VisualBasic.Right(_activeToken, 4)
        End If
        ' The last four characters decide the format, and "TIFF" covers ".tiff". Anything else
        ' enables RefreshTimer, whose Tick handler ends the process.
        Select Case Fileext
            Case ".BMP", ".bmp", ".Bmp"
                kariio = True
            Case ".JPG", ".jpg", ".Jpg"
                kariio = True
            Case ".PNG", ".png", ".Png"
                kariio = True
            Case "TIFF", "tiff", "Tiff"
                kariio = True
            Case ".TIF", ".tif", ".Tif"
                kariio = True
            Case ".GIF", ".gif", ".Gif"
                kariio = True
            Case Else
                RefreshTimer.Enabled = True
                Settings.ShowDialogMessage("このﾌｧｲﾙは画像として認識できませんでした")
        End Select
        If kariio Then
            Settings.CaptionFillColor = Color.FromArgb(Settings.CaptionFillRed, Settings.CaptionFillGreen, Settings.CaptionFillBlue)
            Settings.CaptionOutlineColor = Color.FromArgb(Settings.CaptionOutlineRed, Settings.CaptionOutlineGreen, Settings.CaptionOutlineBlue)
            My.Forms.CaptionForm.SetCaption(Settings.CaptionText)
            My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
            My.Forms.CaptionForm.ApplyCaption()
            _isInitializing = True
            LoadMaterialImages()
            _isInitializing = True
            KariSaveName = _activeToken

            ' This Static is separate from the one in LoadImage, so each of the two methods
            ' registers at most once.
            Static once As Boolean = False
            If Not once Then
                once = True
                Settings.PhotoInfo.LocateColumns(Application.ExecutablePath)
            End If
            If Not TryLoadBitmap(KariSaveName, myBitmap) Then
                RefreshTimer.Enabled = True
                Settings.ShowDialogMessage("画像読み込みに失敗しました")
                ExitApplication()
            End If

            ' When the argument equals Settings.BeforeCutPath, only the sliders and zoom values
            ' are set and nothing is saved. Here 3/255 is about 0.012 and 255/255 is 1.
            If KariSaveName = Settings.BeforeCutPath Then
                OpacityScrollBar.Value = 3
                VolumeScrollBar.Value = 255
                Settings.MinOpacity = OpacityScrollBar.Value / 255
                Settings.MaxOpacity = VolumeScrollBar.Value / 255
                Settings.IsCropping = True
                _isInitializing = False
                Exit Sub
            End If

            If Not Settings.IsCropping Then
                _isLoading2 = False
                Settings.MinimalCrop = False
            End If

            Dim File_v As Integer = myBitmap.Width
            Dim File_w As Integer = myBitmap.Height
            If Settings.ShrinkOnLoad Then
                ' This is the same 800-pixel cap as in LoadImage. A 1200x900 image becomes
                ' 800x600, and images already within 800 keep their size.
                Dim File_x As Single = File_w / File_v
                If File_v >= File_w Then
                    If File_v > 800 Then
                        File_v = 800
                        File_w = File_v * File_x
                    End If
                Else
                    If File_w > 800 Then
                        File_w = 800
                        File_v = File_w / File_x
                    End If
                End If
                _displayBitmap = New Bitmap(File_v, File_w)
                Dim File_y As Graphics = Graphics.FromImage(_displayBitmap)
                File_y.DrawImage(myBitmap, 0, 0, File_v, File_w)
                myBitmap.Dispose()
            Else
                _displayBitmap = New Bitmap(myBitmap.Width, myBitmap.Height)
                Dim File_z As Graphics = Graphics.FromImage(_displayBitmap)
                File_z.DrawImage(myBitmap, 0, 0, myBitmap.Width, myBitmap.Height)
                myBitmap.Dispose()
                File_z.Dispose()
            End If
            _backupBitmap = DirectCast(_displayBitmap.Clone(), Bitmap)
            ApplyFlip()
            _sourceImage = DirectCast(_displayBitmap.Clone(), Bitmap)
            UpdatePreview()
            ApplyCrop()
            RenderOverlays()
            UpdatePreview()
            RefreshLabels()
            PreviewPicture.Refresh()
            Settings.CoarseDrag = False
            RefreshPreview()
            UpdatePreview()
            ApplyCrop()
            BuildOutputPath()
            Dim KariSaveName_folda As String
            KariSaveName_folda = System.IO.Path.GetDirectoryName(_outputPath)

            If Not System.IO.Directory.Exists(KariSaveName_folda) Then
                System.IO.Directory.CreateDirectory(KariSaveName_folda)
            End If

            ' A file already at the output path is sent to the Recycle Bin before the new one is
            ' written.
            If System.IO.File.Exists(_outputPath) Then
                My.Computer.FileSystem.DeleteFile(_outputPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
            RegionImage.Save(_outputPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)

            ' In custom-folder mode, Explorer opens the folder each time its file count is a
            ' multiple of 10. The count includes every file there, not only saved cut-outs.
            If Settings.SaveFolderMode = 2 Then
                Dim file5 As String() = Directory.GetFiles(_outputFolder)
                If (file5.Length Mod 10) = 0 Then
                    System.Diagnostics.Process.Start(_outputFolder)
                End If
            End If

            End
            _isInitializing = False
        End If
    End Sub
#End Region
#Region "保存ファイル名を作る"
    Private Sub BuildOutputPath()
        Dim sepPos As Integer
        Dim dotPos As Integer
        Dim baseName As String
        Dim folder As String
        Dim outPath As String
        ' Scanning from the end, the first dot met is the last one, so only the final extension is
        ' dropped. Setting i to 1 stops the scan at the last backslash, so dots in folder names
        ' are ignored.
        For i As Integer = Len(_activeToken) To 1 Step -1
            Dim ch As String = Mid(_activeToken, i, 1)
            If ch = "\" Or ch = IO.Path.DirectorySeparatorChar Then
                sepPos = i
                i = 1
            ElseIf ch = "." And dotPos = 0 Then
                dotPos = i
            End If
        Next
        ' This repaints and processes pending window messages before the scan, so other event
        ' handlers can run at this point.
        Me.Refresh()
        Application.DoEvents()
        ' Example: "C:\pics\a.b.jpg" gives sepPos 8 and dotPos 12, so baseName is "a.b" and folder
        ' is "C:\pics\" with its trailing backslash. The name needs an extension after the last
        ' backslash, because dotPos stays 0 without one.
        baseName = Mid(_activeToken, sepPos + 1, dotPos - sepPos - 1)
        folder = Mid(_activeToken, 1, sepPos)
        If Settings.SaveFolderMode = 0 Then
            folder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
            Dim cropFolder As String = folder & "切り抜き\" & _cropFolderName
            ' An existing crop folder is always used. A missing one is created only during
            ' command-line startup, when _isInitializing is True. When run interactively, the file
            ' goes straight onto the desktop instead.
            If Directory.Exists(cropFolder) Or _isInitializing Then
                folder = cropFolder & "\"
                If Not Directory.Exists(cropFolder) Then
                    Directory.CreateDirectory(cropFolder)
                End If
            End If
        ElseIf Settings.SaveFolderMode = 2 Then
            folder = _outputFolder & "\"
        End If
        ' Without numbering, the same name is reused on every save, and the callers send an
        ' existing file to the Recycle Bin before writing.
        If Settings.OverwriteSave Then
            outPath = folder & baseName & ".png"
            _outputPath = outPath
            _fontName = baseName & ".png"
        Else
            ' This counts up from 1 to the first unused name. For example, with a_1.png and
            ' a_2.png present, the output is a_3.png. The extension is always .png, whatever the
            ' source format.
            Dim number As Integer = 0
            Do
                number += 1
                outPath = folder & baseName & "_" & number & ".png"
            Loop While File.Exists(outPath)
            _outputPath = outPath
            _fontName = baseName & "_" & CStr(number) & ".png"
        End If
    End Sub
#End Region
#Region "データ保存フォルダ指定"
    ''' <summary>
    ''' CheckedChanged also fires when an item is unchecked, so SaveFolderMode holds whatever the last of
    ''' these handlers set. The modes are 0 for the desktop crop folder, 1 for the source folder and
    ''' 2 for the custom folder.
    ''' </summary>
    Private Sub SetSaveModeSource(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeOneRadio.CheckedChanged
        Settings.SaveToDesktop = False
        Settings.SaveFolderMode = 1
    End Sub
    Private Sub SetSaveModeDesktop(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeTwoRadio.CheckedChanged
        Settings.SaveToDesktop = True
        Settings.SaveFolderMode = 0
    End Sub
    Private Sub SetSaveModeCustom(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrimaryRadio.CheckedChanged
        Settings.SaveFolderMode = 2
    End Sub

    Private Sub OnOpenFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton3.Click
        Dim yjusrr As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Select Case Settings.SaveFolderMode
            Case 0
                yjusrr = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                Dim SaveName_a As String = yjusrr & "\切り抜き\" & _cropFolderName
                If System.IO.Directory.Exists(SaveName_a) Then
                    yjusrr = SaveName_a
                Else
                    ' This falls back to the desktop "切り抜き" folder itself, and then to Pictures if
                    ' that is missing too.
                    SaveName_a = System.IO.Path.GetDirectoryName(SaveName_a)
                    If System.IO.Directory.Exists(SaveName_a) Then
                        yjusrr = SaveName_a
                    End If
                End If
            Case 2
                yjusrr = _outputFolder
            Case 1
                ' Mode 1 selects the source file in Explorer, and the quotes keep a path with
                ' spaces in one argument. If the file is missing, nothing opens.
                If System.IO.File.Exists(_currentFilePath) Then
                    yjusrr = System.IO.Path.GetDirectoryName(_currentFilePath)
                    System.Diagnostics.Process.Start("explorer", "/Select,""" & _currentFilePath & """")
                End If
                Exit Sub
        End Select
        If System.IO.Directory.Exists(yjusrr) Then System.Diagnostics.Process.Start(yjusrr)
    End Sub
#End Region
#Region "終了"
    ''' <summary>
    ''' Any tick ends the process. The startup code enables the timer to quit after reporting a bad
    ''' argument.
    ''' </summary>
    Private Sub OnExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        End
    End Sub
#End Region
#Region "読み込むファイルのリストを作る"
    Private Sub ReadBatchFromCommandLine()
        Dim fileou As Integer
        Dim filepath3 As String

        _activeToken = Command()
        If _activeToken = "" Then
            _isInitializing = False
            Exit Sub
        End If
        filepath3 = Mid(_activeToken, 1, 1)
        If filepath3 = Chr(34) Then
            _activeToken = Mid(_activeToken, 2, Len(_activeToken) - 1)
        End If

        filepath3 = Microsoft.VisualBasic.Right(_activeToken, 1)
        If filepath3 = Chr(34) Then
            _activeToken = Microsoft.VisualBasic.Left(_activeToken, Len(_activeToken) - 1)
        End If

        ' "/I" means the file list comes from BatchListPath.
        If _activeToken = "/I" Then
            Me.Opacity = 1
            'リストファイルが存在しないとき
            If Not System.IO.File.Exists(BatchListPath) Then
                _isDragging = False
                Exit Sub
            End If
            _isDragging = True
            _dragStartX = 0
            Dim appsousai As String
            appsousai = ""
            fileou = FreeFile()
            FileOpen(fileou, BatchListPath, OpenMode.Input)
            'ファイル読み込み 順次読み込み
Do_1:
            ' Input reads comma-delimited fields. Only paths that exist are kept. The list ends
            ' with "END", followed by the pending count.
            Input(fileou, appsousai)
            If System.IO.File.Exists(appsousai) Then
                _dragStartX = _dragStartX + 1
                ' _fileList is filled from index 1. Index 0 stays unused, and _dragStartX holds
                ' the count.
                ReDim Preserve _fileList(_dragStartX)
                _fileList(_dragStartX) = appsousai
            End If

            If appsousai <> "END" Then
                GoTo Do_1
            End If
            Input(fileou, Settings.BatchOffset)

            FileClose(fileou)
            If _dragStartX = 0 Then
                _isDragging = False
            End If
            ' The process ends once the batch is done.
            If _isDragging Then
                ProcessImageBatch()
                End
            End If
        End If

    End Sub
#End Region
#Region "複数ﾌｧｲﾙ選択から開いた場合 ファイルリストを読み込む"
    Private Sub ReadBatchFromFile()
        Dim filepath4 As String
        _activeToken = Command()
        If _activeToken = "" Then
            _isInitializing = False
            Exit Sub
        End If
        filepath4 = Mid(_activeToken, 1, 1)
        If filepath4 = Chr(34) Then
            _activeToken = Mid(_activeToken, 2, Len(_activeToken) - 1)
        End If

        filepath4 = Microsoft.VisualBasic.Right(_activeToken, 1)

        If filepath4 = Chr(34) Then
            _activeToken = Microsoft.VisualBasic.Left(_activeToken, Len(_activeToken) - 1)
        End If


        If _activeToken = "/I" Then
            'リストファイルが存在しないとき
            If Not System.IO.File.Exists(BatchListFile) Then
                _isDragging = False
                Exit Sub
            End If

            _isDragging = True
            _dragStartX = 0
            Dim appsousai As String
            appsousai = ""
            Dim file As System.IO.StreamReader
            ' The list is read as UTF-16 text with one path per line, then an "END" line, then a
            ' line holding the pending count.
            file = My.Computer.FileSystem.OpenTextFileReader(BatchListFile, System.Text.Encoding.Unicode)
            'ファイル読み込み 順次読み込み
Do_1:
            appsousai = file.ReadLine
            If System.IO.File.Exists(appsousai) Then
                _dragStartX = _dragStartX + 1
                ReDim Preserve _fileList(_dragStartX)
                _fileList(_dragStartX) = appsousai
            End If
            If appsousai <> "END" Then
                GoTo Do_1
            End If
            appsousai = file.ReadLine
            ' Val takes the leading number of the line, and text without one gives 0.
            Settings.BatchOffset = Val(appsousai)
            file.Close()
            If _dragStartX = 0 Then
                _isDragging = False
            End If
            If _isDragging Then
                ProcessImageBatch()
                End
            End If

        End If
    End Sub
#End Region
End Class
End Namespace
