' Loads an image into the editor's bitmaps, either interactively through a file dialog or at
' startup from a command-line path, and saves the edited RegionImage through a save dialog or
' directly to a generated path. OnOpenClick hands the chosen file to LoadImage. LoadImage and
' ProcessCommandLineImage share the same pipeline: TryLoadBitmap, an optional shrink to 800
' pixels, a backup copy, ApplyFlip, a source copy, then the crop, overlay and preview calls.
' BuildOutputPath reads _sourcePath and writes _outputPath and _outputFileName, so callers set
' _sourcePath first. Settings.SaveFolderMode (0, 1 or 2) picks the folder in saving, path building
' and folder opening alike. The two batch readers accept the argument "/I", fill _batchFiles from
' a list file, run ProcessImageBatch and end the process.
Imports System.IO

Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

#Region "Dim"
#End Region
#Region "画像読み込み"
    ''' <summary>
    ''' The dialog opens in My Pictures with the last opened path preselected. When
    ''' _watermarkAfterOpen is set, the watermark step runs once right after the load.
    ''' </summary>
    Private Sub OnOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenImageMenuItem.Click, LoadImageButton.Click
        OpenImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        OpenImageDialog.FileName = _currentFilePath
        OpenImageDialog.Filter = "イメージ|" & ImageFilterPattern & "|JPEG形式|*.jpg;*.jpeg;*.jpe;*.jfif;|PNG形式|*.png;|BMP形式|*.bmp;*.dib;|TIFF形式|*.tiff;*.tif;|GIF形式|*.gif"
        ' The appended text begins with ";|", which closes the GIF pattern and starts a new name
        ' and pattern pair for Webp.
        If Settings.IsWebpSupported Then
            OpenImageDialog.Filter &= ";|Webp形式|*.webp"
        End If
        ' Both the cancel return and the normal end call RestoreTopMost, so any new exit path must
        ' restore it as well.
        SuspendTopMost()
        If OpenImageDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            RestoreTopMost()
            Return
        End If
        LoadImage(OpenImageDialog.FileName)
        If _watermarkAfterOpen Then
            ' _hasSourceImage is True only for the duration of OnWatermarkClick and is then
            ' cleared together with the request flag.
            _hasSourceImage = True
            OnWatermarkClick((sender), (e))
            _hasSourceImage = False
            _watermarkAfterOpen = False
        End If
        RestoreTopMost()
    End Sub
    ''' <summary>
    ''' The static flag makes LocateColumns run on the first load through this method only.
    ''' ProcessCommandLineImage has its own separate static flag.
    ''' </summary>
    Private Sub LoadImage(ByVal imagePath As Object)
        Static once As Boolean = False
        If Not once Then
            once = True
            Settings.PhotoInfo.LocateColumns(Application.ExecutablePath)
        End If
        ' The placeholder bitmap is handed to TryLoadBitmap. A False result returns before any
        ' editor state changes.
        Dim loadedBitmap As New Bitmap(10, 10)
        If Not TryLoadBitmap(CStr(imagePath), loadedBitmap) Then Return
        Dim imageWidth As Integer = loadedBitmap.Width
        Dim imageHeight As Integer = loadedBitmap.Height
        Const large_size_comfirm As String = "画像サイズが大きいので、メモリ不足により固まる可能性があります" & vbCrLf & "それでもこの画像を読み込みますか？"
        If Not Settings.ShrinkOnLoad Then
            ' The prompt appears only when the image is both wider than 3000 and taller than 2000.
            ' AndAlso keeps the message box from showing in any other case. ShrinkOnLoad skips the
            ' prompt because the image is shrunk anyway.
            If imageWidth > 3000 And imageHeight > 2000 AndAlso Settings.ShowDialogMessage(large_size_comfirm, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                loadedBitmap.Dispose()
                Return
            End If
        End If
        FindViewerInstallations()
        If Settings.ShrinkOnLoad Then
            ' With ShrinkOnLoad the longer side is capped at 800 and the other side follows the ratio.
            ' Example: 4000x3000 gives a ratio of 0.75, so the result is 800x600. A 2000x4000
            ' portrait gives a ratio of 2, so the result is 400x800. The Single result is rounded
            ' when it is stored back into the Integer.
            Dim ratio As Single = imageHeight / imageWidth
            ' A square image takes the width branch. Both sides are 800 or less afterward, and
            ' smaller images keep their size.
            If imageWidth >= imageHeight Then
                If imageWidth > 800 Then
                    imageWidth = 800
                    imageHeight = imageWidth * ratio
                End If
            Else
                If imageHeight > 800 Then
                    imageHeight = 800
                    imageWidth = imageHeight / ratio
                End If
            End If
            ' Drawing into a new bitmap copies the pixels, so the loaded bitmap can be disposed
            ' right after.
            _displayBitmap = New Bitmap(imageWidth, imageHeight)
            Dim g As Graphics = Graphics.FromImage(_displayBitmap)
            g.DrawImage(loadedBitmap, 0, 0, imageWidth, imageHeight)
            g.Dispose()
            loadedBitmap.Dispose()
        Else
            _displayBitmap = New Bitmap(loadedBitmap.Width, loadedBitmap.Height)
            Dim g As Graphics = Graphics.FromImage(_displayBitmap)
            g.DrawImage(loadedBitmap, 0, 0, loadedBitmap.Width, loadedBitmap.Height)
            g.Dispose()
            loadedBitmap.Dispose()
        End If
        ' _backupBitmap is cloned before ApplyFlip runs, and _sourceImage is cloned after it, so
        ' the two copies fall on either side of that step.
        _backupBitmap = DirectCast(_displayBitmap.Clone(), Bitmap)
        ApplyFlip()
        _currentFilePath = ""
        ' This walks back to the last backslash (or the platform's separator) and keeps what
        ' follows, which is the file name with its extension. Setting i to 1 ends the loop
        ' there.
        For i As Integer = Len(imagePath) To 1 Step -1
            Dim ch As String = Mid(CStr(imagePath), i, 1)
            If ch = "\" Or ch = IO.Path.DirectorySeparatorChar Then
                i = 1
            Else
                _currentFilePath = ch & _currentFilePath
            End If
        Next
        ' baseName stops at the first dot. For "a.b.jpg" it becomes "a", whereas BuildOutputPath
        ' cuts at the last dot and gives "a.b".
        Dim baseName As String
        For n As Integer = 1 To Len(_currentFilePath)
            Dim ch As String = Mid(_currentFilePath, n, 1)
            If ch = "." Then
                n = Len(_currentFilePath)
            Else
                baseName &= ch
            End If
        Next
        ' This is the path minus the file name and its separator. For "C:\pic\cat.jpg" (14
        ' characters, name 7), Mid keeps 14-7-1 = 6 characters, which gives "C:\pic".
        _currentDirectory = Mid(CStr(imagePath), 1, Len(imagePath) - Len(_currentFilePath) - 1)
        _currentFilePath = baseName & ".PNG"
        FileNameLabel.Text = "" & (imagePath)
        ' _currentFilePath ends up as the full opened path. OnOpenClick preselects it next time,
        ' and OnSaveAsClick copies it into _sourcePath.
        _currentFilePath = CStr(imagePath)
        _sourceImage = DirectCast(_displayBitmap.Clone(), Bitmap)
        RenderOverlays()
        UpdatePreview()
        ResizeImagePreviews()
        RedrawDisplayFromSource()
        _hasUnsavedImage = True
        UpdatePreview()
        ApplyCrop()
        RenderOverlays()
        UpdatePreview()
        RefreshLabels()
        ' After a load the guide moves to step 2, and UpdateStepInstructions below shows that
        ' step.
        _currentStep = 2
        If Settings.TextWatermark And _currentStep = 21 Then _currentStep = 20
        HideGuideHighlights()
        UpdateStepInstructions()
    End Sub
#End Region
#Region "画像名を設定"
    ''' <summary>
    ''' If no file has been opened by path (_currentDirectory is empty), the dialog starts in My
    ''' Pictures. Otherwise it proposes BuildOutputPath's file name in the folder chosen by
    ''' SaveFolderMode.
    ''' </summary>
    Private Sub OnSaveAsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveImageButton.Click
        SuspendTopMost()
        Dim cropFolder As String
        If _currentDirectory = "" Then
            SaveImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            SaveImageDialog.FileName = _currentFilePath
        Else
            ' BuildOutputPath reads the path from _sourcePath, so the current file is put there
            ' first. The generated file name comes back in _outputFileName.
            _sourcePath = _currentFilePath
            BuildOutputPath()
            SaveImageDialog.FileName = _outputFileName

            Select Case Settings.SaveFolderMode
                Case 0
                    Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    'フォルダ指定
                    cropFolder = desktop & "\切り抜き\" & _cropFolderName

                    If System.IO.Directory.Exists(cropFolder) Then
                        SaveImageDialog.InitialDirectory = cropFolder
                    Else
                        SaveImageDialog.InitialDirectory = desktop
                    End If
                Case 1
                    SaveImageDialog.InitialDirectory = _currentDirectory
                Case 2
                    ' Mode 2 creates the custom output folder before pointing the dialog at it.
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

        ' After an unrecognised extension the loop shows the dialog again. Only a cancel or a
        ' successful save leaves it.
        Do
            If SaveImageDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                RestoreTopMost()
                Return
            End If
            ' savedBitmap is RegionImage drawn over white, so transparent areas turn white in BMP,
            ' JPEG and GIF. The PNG and TIFF cases save RegionImage itself without the white
            ' backing.
            Dim savedBitmap As New Bitmap(RegionImage.Width, RegionImage.Height)
            Dim g As Graphics = Graphics.FromImage(savedBitmap)
            g.FillRectangle(Brushes.White, 0, 0, RegionImage.Width, RegionImage.Height)
            g.DrawImage(RegionImage, 0, 0, RegionImage.Width, RegionImage.Height)
            g.Dispose()
            Dim savePath As String = SaveImageDialog.FileName
            ' Only the last four characters are compared, so "photo.jpeg" gives "jpeg". That
            ' matches no case, the error message shows and the dialog reopens. "TIFF" covers
            ' ".tiff".
            Dim extension As String = Strings.Right(savePath, 4)
            ' An existing file goes to the Recycle Bin only under a name that is saved below.
            If Settings.OverwriteSave AndAlso IO.File.Exists(savePath) AndAlso Array.IndexOf({".BMP", ".bmp", ".Bmp", ".JPG", ".jpg", ".Jpg", ".PNG", ".png", ".Png", ".TIF", ".tif", ".Tif", "TIFF", "tiff", "Tiff", ".GIF", ".gif", ".Gif"}, extension) >= 0 Then
                My.Computer.FileSystem.DeleteFile(savePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
            Select Case extension
                Case ".BMP", ".bmp", ".Bmp"
                    savedBitmap.Save(savePath, Imaging.ImageFormat.Bmp)
                Case ".JPG", ".jpg", ".Jpg"
                    savedBitmap.Save(savePath, Imaging.ImageFormat.Jpeg)
                Case ".PNG", ".png", ".Png"
                    RegionImage.Save(savePath, Imaging.ImageFormat.Png)
                Case ".TIF", ".tif", ".Tif", "TIFF", "tiff", "Tiff"
                    RegionImage.Save(savePath, Imaging.ImageFormat.Tiff)
                Case ".GIF", ".gif", ".Gif"
                    savedBitmap.Save(savePath, Imaging.ImageFormat.Gif)
                Case Else
                    savedBitmap.Dispose()
                    Settings.ShowDialogMessage("ファイル名が異常です")
                    Continue Do
            End Select
            savedBitmap.Dispose()
            ' SetPathParts records the saved folder and the full path of the file that was just
            ' written.
            SetPathParts(savePath)
            Settings.ShowDialogMessage("変更後の画像を保存しました")
            _hasUnsavedImage = False
            RestoreTopMost()
            Exit Do
        Loop
        ' Saving in guide step 5 advances the guide to step 6. In any other step the guide is left
        ' alone.
        If _currentStep = 5 Then
            _currentStep = 6
            UpdateStepInstructions()
        End If
    End Sub
    ''' <summary>
    ''' The scan finds the last backslash. sepPos is one before it, so the folder comes out without
    ''' a trailing separator. "D:\out\a.png" gives "D:\out", and a path without a backslash gives an
    ''' empty folder. Only "\" is checked here.
    ''' </summary>
    Private Sub SetPathParts(ByVal savedPath As Object)
        _savedFolder = ""
        Dim sepPos As Integer
        Dim ch As String = ""
        sepPos = 0
        For i As Integer = Len(savedPath) To 1 Step -1
            ch = Mid(CStr(savedPath), i, 1)
            If ch = "\" Then
                sepPos = i - 1
                i = 1
            End If
        Next
        _savedFolder = Mid(CStr(savedPath), 1, sepPos)
        _savedFilePath = CStr(savedPath)
    End Sub
#End Region
#Region "起動"
    ''' <summary>
    ''' Command() returns the whole argument string. An empty string means a normal interactive
    ''' start, and the method returns at once.
    ''' </summary>
    Private Sub ProcessCommandLineImage(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim imagePath As String
        Dim isImage As Boolean
        Dim shortcutTarget As String
        Dim shortcutIcon As String
        Dim shortcutFlag As Boolean
        Dim myBitmap As Bitmap

        If Me.WindowState = FormWindowState.Maximized Then
            StartupPathLabel.Text = Application.StartupPath
        End If

        _sourcePath = Command()

        If _sourcePath = "" Then
            _isAutoProcessing = False
            Exit Sub
        End If
        Dim edgeChar As String
        edgeChar = Mid(_sourcePath, 1, 1)
        ' The leading and trailing quotes are stripped separately. A path that has only one quoted
        ' end still loses that quote.
        If (edgeChar = Chr(34)) Then
            _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)

        End If
        edgeChar = Microsoft.VisualBasic.Right(_sourcePath, 1)

        If (edgeChar = Chr(34)) Then
            _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
        End If
        Me._guideTicksLeft = 1

        ' A folder argument is refused: the message shows and End terminates the process.
        If IO.Directory.Exists(_sourcePath) Then
            Settings.ShowDialogMessage("このプログラムでは起動時にフォルダを直接指定することはできません" & vbCrLf & _
               "「フォルダ毎DragDrop.exe」や「DragDrop機能拡張ランチャ」などを介して行って下さい")
            End
        End If
        ' Cropping state carries over only when the same path as Settings.BeforeCutPath is passed
        ' again.
        If _sourcePath <> Settings.BeforeCutPath Then
            Settings.IsCropping = False
            _suspendCrop = False
        End If
        'ショートカットならリンク先のファイルを使う
        Dim extension As String
        extension = Microsoft.VisualBasic.Right(_sourcePath, 4)
        ' A shortcut is replaced by its target. A missing target shows a message and ends the
        ' process. The extension is then read again from the target.
        If extension.ToLower() = ".lnk" Then
            ResolveShortcut(_sourcePath, shortcutTarget, shortcutIcon, shortcutFlag)
            _sourcePath = shortcutTarget
            If Not IO.File.Exists(_sourcePath) Then
                ExitTimer.Enabled = True
                Settings.ShowDialogMessage("画像ファイルが見つかりません")
                End
            End If
            extension = Microsoft.VisualBasic.Right(_sourcePath, 4)
        End If
        ' The last four characters decide the format, and "TIFF" covers ".tiff". Anything else
        ' enables ExitTimer, whose Tick handler ends the process.
        Select Case extension
            Case ".BMP", ".bmp", ".Bmp"
                isImage = True
            Case ".JPG", ".jpg", ".Jpg"
                isImage = True
            Case ".PNG", ".png", ".Png"
                isImage = True
            Case "TIFF", "tiff", "Tiff"
                isImage = True
            Case ".TIF", ".tif", ".Tif"
                isImage = True
            Case ".GIF", ".gif", ".Gif"
                isImage = True
            Case Else
                ExitTimer.Enabled = True
                Settings.ShowDialogMessage("このﾌｧｲﾙは画像として認識できませんでした")
        End Select
        If isImage Then
            ' The caption colours are rebuilt from their stored red, green and blue parts before
            ' the caption form applies the text.
            Settings.CaptionFillColor = Color.FromArgb(Settings.CaptionFillRed, Settings.CaptionFillGreen, Settings.CaptionFillBlue)
            Settings.CaptionOutlineColor = Color.FromArgb(Settings.CaptionOutlineRed, Settings.CaptionOutlineGreen, Settings.CaptionOutlineBlue)
            My.Forms.CaptionForm.SetCaption(Settings.CaptionText)
            My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
            My.Forms.CaptionForm.ApplyCaption()
            _isAutoProcessing = True
            LoadMaterialImages()
            ' _isAutoProcessing is True when BuildOutputPath runs, which lets it create a missing
            ' crop folder.
            _isAutoProcessing = True
            imagePath = _sourcePath

            Static once As Boolean = False
            If Not once Then
                once = True
                Settings.PhotoInfo.LocateColumns(Application.ExecutablePath)
            End If
            ' A failed load enables ExitTimer, shows a message and calls ExitApplication.
            If Not TryLoadBitmap(imagePath, myBitmap) Then
                ExitTimer.Enabled = True
                Settings.ShowDialogMessage("画像読み込みに失敗しました")
                ExitApplication()
            End If

            ' Reopening BeforeCutPath sets the scroll bars to 3 and 255, which gives MinOpacity
            ' 3/255 ≈ 0.012 and MaxOpacity 1. It then returns without saving, so the form stays
            ' open for interactive cropping.
            If imagePath = Settings.BeforeCutPath Then
                ImageOpacityMinScrollBar.Value = 3
                ImageOpacityMaxScrollBar.Value = 255
                Settings.MinOpacity = ImageOpacityMinScrollBar.Value / 255
                Settings.MaxOpacity = ImageOpacityMaxScrollBar.Value / 255
                Settings.IsCropping = True
                _isAutoProcessing = False
                Exit Sub
            End If

            If Not Settings.IsCropping Then
                _suspendCrop = False
                Settings.MinimalCrop = False
            End If

            Dim imageWidth As Integer = myBitmap.Width
            Dim imageHeight As Integer = myBitmap.Height
            ' This is the same 800-pixel shrink rule as LoadImage. For example, 3000x4000 becomes
            ' 600x800.
            If Settings.ShrinkOnLoad Then
                Dim ratio As Single = imageHeight / imageWidth
                If imageWidth >= imageHeight Then
                    If imageWidth > 800 Then
                        imageWidth = 800
                        imageHeight = imageWidth * ratio
                    End If
                Else
                    If imageHeight > 800 Then
                        imageHeight = 800
                        imageWidth = imageHeight / ratio
                    End If
                End If
                _displayBitmap = New Bitmap(imageWidth, imageHeight)
                Dim g As Graphics = Graphics.FromImage(_displayBitmap)
                g.DrawImage(myBitmap, 0, 0, imageWidth, imageHeight)
                myBitmap.Dispose()
            Else
                _displayBitmap = New Bitmap(myBitmap.Width, myBitmap.Height)
                Dim g As Graphics = Graphics.FromImage(_displayBitmap)
                g.DrawImage(myBitmap, 0, 0, myBitmap.Width, myBitmap.Height)
                myBitmap.Dispose()
                g.Dispose()
            End If
            _backupBitmap = DirectCast(_displayBitmap.Clone(), Bitmap)
            ApplyFlip()
            _sourceImage = DirectCast(_displayBitmap.Clone(), Bitmap)
            UpdatePreview()
            ApplyCrop()
            RenderOverlays()
            UpdatePreview()
            RefreshLabels()
            FinalImageBox.Refresh()
            Settings.CoarseDrag = False
            LoadSelectedMask()
            UpdatePreview()
            ApplyCrop()
            ' The output name is built from _sourcePath, which holds the resolved shortcut target
            ' when one was given.
            BuildOutputPath()
            Dim saveFolder As String
            saveFolder = System.IO.Path.GetDirectoryName(_outputPath)

            If Not System.IO.Directory.Exists(saveFolder) Then
                System.IO.Directory.CreateDirectory(saveFolder)
            End If

            ' With OverwriteSave the name carries no number and may already exist. The old file
            ' then goes to the Recycle Bin before the new one is written.
            If System.IO.File.Exists(_outputPath) Then
                My.Computer.FileSystem.DeleteFile(_outputPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
            ' Backslashes are turned into the platform separator before saving.
            RegionImage.Save(_outputPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)

            ' In mode 2 the folder opens in the shell whenever the file count is a multiple of 10,
            ' for example after the 10th or 20th file. Every file in the folder counts, not just
            ' the images.
            If Settings.SaveFolderMode = 2 Then
                Dim files As String() = Directory.GetFiles(_outputFolder)
                If (files.Length Mod 10) = 0 Then
                    System.Diagnostics.Process.Start(_outputFolder)
                End If
            End If

            End
            _isAutoProcessing = False
        End If
    End Sub
#End Region
#Region "保存ファイル名を作る"
    ''' <summary>
    ''' The backward scan keeps the first dot it meets, which is the last dot in the name, and stops
    ''' at the last separator. For "C:\pic\cat.jpg" dotPos is 11 and sepPos is 7, so baseName is
    ''' Mid(s, 8, 3) = "cat" and folder is "C:\pic\". Mode 1 keeps that folder.
    ''' </summary>
    Private Sub BuildOutputPath()
        Dim sepPos As Integer
        Dim dotPos As Integer
        Dim baseName As String
        Dim folder As String
        Dim outPath As String
        For i As Integer = Len(_sourcePath) To 1 Step -1
            Dim ch As String = Mid(_sourcePath, i, 1)
            If ch = "\" Or ch = IO.Path.DirectorySeparatorChar Then
                sepPos = i
                i = 1
            ElseIf ch = "." And dotPos = 0 Then
                dotPos = i
            End If
        Next
        Me.Refresh()
        Application.DoEvents()
        baseName = Mid(_sourcePath, sepPos + 1, dotPos - sepPos - 1)
        folder = Mid(_sourcePath, 1, sepPos)
        If Settings.SaveFolderMode = 0 Then
            folder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
            Dim cropFolder As String = folder & "切り抜き\" & _cropFolderName
            ' An existing crop folder is always used. A missing one is created only during
            ' command-line startup, when _isAutoProcessing is True. When run interactively, the file
            ' goes straight onto the desktop instead.
            If Directory.Exists(cropFolder) Or _isAutoProcessing Then
                folder = cropFolder & "\"
                If Not Directory.Exists(cropFolder) Then
                    Directory.CreateDirectory(cropFolder)
                End If
            End If
        ElseIf Settings.SaveFolderMode = 2 Then
            folder = _outputFolder & "\"
        End If
        ' OverwriteSave uses the plain name. Otherwise numbering starts at 1 and skips taken
        ' names, so if cat_1.png and cat_2.png exist, the result is cat_3.png.
        If Settings.OverwriteSave Then
            outPath = folder & baseName & ".png"
            _outputPath = outPath
            _outputFileName = baseName & ".png"
        Else
            Dim number As Integer = 0
            Do
                number += 1
                outPath = folder & baseName & "_" & number & ".png"
            Loop While File.Exists(outPath)
            _outputPath = outPath
            _outputFileName = baseName & "_" & CStr(number) & ".png"
        End If
    End Sub
#End Region
#Region "データ保存フォルダ指定"
    ''' <summary>
    ''' CheckedChanged also fires when an item is unchecked, so SaveFolderMode holds whatever the last of
    ''' these handlers set. The modes are 0 for the desktop crop folder, 1 for the source folder and
    ''' 2 for the custom folder.
    ''' </summary>
    Private Sub SetSaveModeSource(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBesideOriginalRadio.CheckedChanged
        Settings.SaveToDesktop = False
        Settings.SaveFolderMode = 1
    End Sub
    Private Sub SetSaveModeDesktop(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDesktopRadio.CheckedChanged
        Settings.SaveToDesktop = True
        Settings.SaveFolderMode = 0
    End Sub
    Private Sub SetSaveModeCustom(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToFolderRadio.CheckedChanged
        Settings.SaveFolderMode = 2
    End Sub

    ''' <summary>
    ''' The default is My Pictures. Mode 0 prefers the crop folder, then its parent "切り抜き" folder,
    ''' then the desktop. Mode 1 selects the current file in Explorer and opens nothing if that file
    ''' is missing.
    ''' </summary>
    Private Sub OnOpenFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFolderButton.Click
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Select Case Settings.SaveFolderMode
            Case 0
                folder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                Dim cropFolder As String = folder & "\切り抜き\" & _cropFolderName
                If System.IO.Directory.Exists(cropFolder) Then
                    folder = cropFolder
                Else
                    cropFolder = System.IO.Path.GetDirectoryName(cropFolder)
                    If System.IO.Directory.Exists(cropFolder) Then
                        folder = cropFolder
                    End If
                End If
            Case 2
                folder = _outputFolder
            Case 1
                If System.IO.File.Exists(_currentFilePath) Then
                    folder = System.IO.Path.GetDirectoryName(_currentFilePath)
                    System.Diagnostics.Process.Start("explorer", "/Select,""" & _currentFilePath & """")
                End If
                Exit Sub
        End Select
        ' The final folder is opened only if it exists, so a missing custom folder in mode 2 does
        ' nothing.
        If System.IO.Directory.Exists(folder) Then System.Diagnostics.Process.Start(folder)
    End Sub
#End Region
#Region "終了"
    ''' <summary>
    ''' Any tick ends the process at once. The startup paths enable this timer when the image is
    ''' missing, unreadable or not recognised.
    ''' </summary>
    Private Sub OnExitTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitTimer.Tick
        End
    End Sub
#End Region
#Region "読み込むファイルのリストを作る"
    ''' <summary>
    ''' The argument gets the same quote stripping as in ProcessCommandLineImage. Only the exact
    ''' argument "/I" reads the list at BatchListPath, and any other argument leaves the batch state
    ''' unchanged.
    ''' </summary>
    Private Sub ReadBatchFromCommandLine()
        Dim fileNumber As Integer
        Dim edgeChar As String

        _sourcePath = Command()
        If _sourcePath = "" Then
            _isAutoProcessing = False
            Exit Sub
        End If
        edgeChar = Mid(_sourcePath, 1, 1)
        If edgeChar = Chr(34) Then
            _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
        End If

        edgeChar = Microsoft.VisualBasic.Right(_sourcePath, 1)
        If edgeChar = Chr(34) Then
            _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
        End If

        If _sourcePath = "/I" Then
            Me._guideTicksLeft = 1
            'リストファイルが存在しないとき
            If Not System.IO.File.Exists(BatchListPath) Then
                _isBatchRun = False
                Exit Sub
            End If
            _isBatchRun = True
            _batchCount = 0
            Dim entry As String
            entry = ""
            fileNumber = FreeFile()
            ' FreeFile supplies an unused file number for the legacy sequential Input reads.
            FileOpen(fileNumber, BatchListPath, OpenMode.Input)
            'ファイル読み込み 順次読み込み
Do_1:
            ' Input reads comma-delimited fields. Only paths that exist are kept. The list ends
            ' with "END", followed by BatchOffset.
            Input(fileNumber, entry)
            If System.IO.File.Exists(entry) Then
                _batchCount = _batchCount + 1
                ' _batchFiles is filled from index 1. Index 0 stays unused, and _batchCount holds
                ' the count.
                ReDim Preserve _batchFiles(_batchCount)
                _batchFiles(_batchCount) = entry
            End If

            ' The "END" entry is checked after the existence test. Reading continues until that
            ' entry appears.
            If entry <> "END" Then
                GoTo Do_1
            End If
            Input(fileNumber, Settings.BatchOffset)

            FileClose(fileNumber)
            ' If no listed path exists, batch mode is turned off and the method returns normally.
            If _batchCount = 0 Then
                _isBatchRun = False
            End If
            ' The batch runs, and End then terminates the process, so nothing after this point
            ' runs in batch mode.
            If _isBatchRun Then
                ProcessImageBatch()
                End
            End If
        End If

    End Sub
#End Region
#Region "複数ﾌｧｲﾙ選択から開いた場合 ファイルリストを読み込む"
    ''' <summary>
    ''' This is the same flow as ReadBatchFromCommandLine, but the list comes from BatchListFile and
    ''' is read line by line instead of with Input.
    ''' </summary>
    Private Sub ReadBatchFromFile()
        Dim edgeChar As String
        _sourcePath = Command()
        If _sourcePath = "" Then
            _isAutoProcessing = False
            Exit Sub
        End If
        edgeChar = Mid(_sourcePath, 1, 1)
        If edgeChar = Chr(34) Then
            _sourcePath = Mid(_sourcePath, 2, Len(_sourcePath) - 1)
        End If

        edgeChar = Microsoft.VisualBasic.Right(_sourcePath, 1)

        If edgeChar = Chr(34) Then
            _sourcePath = Microsoft.VisualBasic.Left(_sourcePath, Len(_sourcePath) - 1)
        End If


        If _sourcePath = "/I" Then
            'リストファイルが存在しないとき
            If Not System.IO.File.Exists(BatchListFile) Then
                _isBatchRun = False
                Exit Sub
            End If

            _isBatchRun = True
            _batchCount = 0
            Dim line As String
            line = ""
            Dim reader As System.IO.StreamReader
            ' The list is read as UTF-16 text with one path per line, then an "END" line, then a
            ' line holding BatchOffset.
            reader = My.Computer.FileSystem.OpenTextFileReader(BatchListFile, System.Text.Encoding.Unicode)
            'ファイル読み込み 順次読み込み
Do_1:
            line = reader.ReadLine
            If System.IO.File.Exists(line) Then
                _batchCount = _batchCount + 1
                ReDim Preserve _batchFiles(_batchCount)
                _batchFiles(_batchCount) = line
            End If
            If line <> "END" Then
                GoTo Do_1
            End If
            line = reader.ReadLine
            ' Val parses the leading number of the line. Text that is not a number gives 0.
            Settings.BatchOffset = Val(line)
            reader.Close()
            ' If no listed line named an existing file, batch mode is cleared, and the process is
            ' not ended here.
            If _batchCount = 0 Then
                _isBatchRun = False
            End If
            If _isBatchRun Then
                ProcessImageBatch()
                End
            End If

        End If
    End Sub
#End Region
End Class
End Namespace
