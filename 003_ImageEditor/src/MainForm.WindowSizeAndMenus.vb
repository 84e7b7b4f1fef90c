' Handles the main form's secondary controls: the guided workflow steps behind the Next button,
' caption opacity, the window-size buttons, a temporary save-and-view round trip, shortcut
' reading, and the rotate and scale options. Many handlers write a Settings property and then copy
' it into the matching check box or menu item, so controls and Settings stay in step. A number in
' _currentStep drives the guide: handlers move it between values and then call
' UpdateStepInstructions to show the matching guidance. InitializeWorkspace rebuilds the UI from
' Settings and runs again after a settings reset. While it runs, _isLoading makes the resize
' handlers return at once.
Imports System.IO

Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

#Region "選"
    ''' <summary>
    ''' Tries three paths in turn and opens the first manual file that exists. FindDataFile's result
    ''' is converted with CStr, and the fixed path under the startup folder's 説明書 subfolder is tried
    ''' between its two calls. If none exists, a message dialog is shown instead.
    ''' </summary>
    Private Sub OpenManual(ByVal sender As Object, ByVal e As EventArgs) Handles ManualButton.Click
        Const manualName As String = "即切抜Win11.txt"
        Dim found As Boolean = False
        Dim manualPath As String = CStr(FindDataFile(manualName, found))
        ' Process.Start on a document path opens it with the program registered for its extension,
        ' and Return skips the remaining fallbacks.
        If File.Exists(manualPath) Then Process.Start(manualPath) : Return
        manualPath = Application.StartupPath + "\説明書\" + manualName
        If File.Exists(manualPath) Then Process.Start(manualPath) : Return
        manualPath = CStr(FindDataFile(manualName, found))
        If File.Exists(manualPath) Then Process.Start(manualPath) : Return
        Settings.ShowDialogMessage("説明書が見つかりません")
    End Sub
    ''' <summary>
    ''' Cuts fullPath in place at its last backslash, keeping the folder part without the trailing
    ''' separator. For example, C:\a\b.txt becomes C:\a.
    ''' </summary>
    Private Sub StripFileName(ByRef fullPath As Object)
        'ドライブ、ファイル、フォルダを区切る
        Dim cutPos As Integer
        Dim index As Integer
        Dim ch As String
        cutPos = Len(fullPath)
        ' Scans backward from the end. Setting index to 1 makes this the last pass, so only the
        ' rightmost backslash counts.
        For index = Len(fullPath) To 1 Step -1
            ch = Mid(fullPath, index, 1)
            If ch = "\" Then
                cutPos = index
                index = 1
            End If
        Next
        fullPath = Mid(fullPath, 1, cutPos - 1)
    End Sub
#End Region
#Region "図形"
    ''' <summary>
    ''' Each preset pairs its own ShapeIndex code, 81 to 86, with page 1 to 6.
    ''' </summary>
    Private Sub OnPageThumbnail1Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail1.MouseDown
        Settings.ShapeIndex = 81
        SelectPage(1)
    End Sub
    Private Sub OnPageThumbnail2Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail2.MouseDown
        Settings.ShapeIndex = 82
        SelectPage(2)
    End Sub
    Private Sub OnPageThumbnail3Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail3.MouseDown
        Settings.ShapeIndex = 83
        SelectPage(3)
    End Sub
    Private Sub OnPageThumbnail4Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail4.MouseDown
        Settings.ShapeIndex = 84
        SelectPage(4)
    End Sub
    Private Sub OnPageThumbnail5Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail5.MouseDown
        Settings.ShapeIndex = 85
        SelectPage(5)
    End Sub
    Private Sub OnPageThumbnail6Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageThumbnail6.MouseDown
        Settings.ShapeIndex = 86
        SelectPage(6)
    End Sub
    ''' <summary>
    ''' Copies the scroll value into both caption alpha settings, rebuilds the caption overlay at
    ''' that alpha, and redraws the overlays, preview, crop and labels in that order.
    ''' </summary>
    Private Sub OnOpacityScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles TextOpacityScrollBar.Scroll
        Settings.CaptionAlpha = TextOpacityScrollBar.Value
        Settings.CaptionOutlineAlpha = TextOpacityScrollBar.Value
        ' CaptionOverlay is a fresh Clone of CaptionImage, so drawing on the thumbnail leaves
        ' CaptionImage unchanged. The old thumbnail is held by that field alone and is disposed.
        Dim oldThumbnail As Bitmap = Settings.CaptionOverlay
        Settings.CaptionOverlay = DirectCast(Settings.CaptionImage.Clone, Bitmap)
        oldThumbnail.Dispose()
        My.Forms.CaptionForm.ApplyAlpha(Settings.CaptionOverlay)
        _needsRedraw = True
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        RefreshLabels()
        ' Moving the slider on step 11 or 27 sends the guide back to step 5 and clears the
        ' highlights. On any other step, the step is left as it is.
        If _currentStep = 11 Or _currentStep = 27 Then
            _currentStep = 5
            HideGuideHighlights()
        End If
        ' The insert-text box is ticked only when caption insertion is off, so adjusting the
        ' opacity also ticks it.
        If Not Settings.InsertCaption Then InsertTextCheckBox.Checked = True
    End Sub
    ''' <summary>
    ''' Pressing Shift while MaskOverlayBox has focus sets IsSelecting. This handler only ever sets
    ''' it to True.
    ''' </summary>
    Private Sub TrackMaskOverlayShiftKey(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles MaskOverlayBox.PreviewKeyDown
        If e.KeyCode = Keys.ShiftKey Then IsSelecting = True
    End Sub
    ''' <summary>
    ''' Does the same as the MaskOverlayBox handler, for FinalImageBox.
    ''' </summary>
    Private Sub TrackFinalImageShiftKey(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles FinalImageBox.PreviewKeyDown
        If e.KeyCode = Keys.ShiftKey Then IsSelecting = True
    End Sub
#End Region
#Region "キャプチャ"
    ''' <summary>
    ''' Stores the result in Settings.SavePlaceFont, using the radio's own font family. If even size
    ''' 5 is too wide, the starting value 50 is kept.
    ''' </summary>
    Private Sub FitCaptionFont()
        ' The 300 by 300 bitmap exists only to give MeasureString a Graphics to measure with; its
        ' pixels are not read.
        Dim scratch As Bitmap = New Bitmap(300, 300)  'ごみ
        Dim gr As Graphics = Graphics.FromImage(scratch)
        Dim textSize As SizeF
        Dim bestSize As Integer = 50
        Dim textWidth As Integer
        Dim caption As String = SaveBesideOriginalRadio.Text
        ' Tries sizes from 40 down to 5 and keeps the first one where the caption width plus
        ' MeasureRadio's width fits inside SavePlaceLabel. Setting fontSize to 1 ends the loop
        ' there.
        For fontSize As Integer = 40 To 5 Step -1
            Dim trialFont As New Font(SaveBesideOriginalRadio.Font.Name, fontSize)
            textSize = gr.MeasureString(caption + "", trialFont)
            trialFont.Dispose()
            ' Example: SavePlaceLabel is 300 px wide and MeasureRadio is 80 px. A caption
            ' measuring 230 px at size 24 gives 310, which fails. If it measures 215 px at size
            ' 23, 295 is below 300 and bestSize becomes 23.
            textWidth = CInt(textSize.Width)
            If textWidth + MeasureRadio.Width < SavePlaceLabel.Width - 0 Then bestSize = fontSize : fontSize = 1
        Next
        gr.Dispose()
        scratch.Dispose()
        Settings.SavePlaceFont = New Font(SaveBesideOriginalRadio.Font.Name, bestSize)
    End Sub
#End Region
    ''' <summary>
    ''' Runs on NextButton clicks and moves the workflow on from the current step.
    ''' </summary>
    Private Sub OnNextClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Step 6 either quits, or saves and quits when the button reads 終了. Steps 8, 9 and 27 fall
        ' back to step 5, and an edit step advances to 27. On every path that does not end the
        ' process, UpdateStepInstructions then refreshes the guidance.
        If _currentStep = 6 Then '終変更後
            If Not Settings.IsCropping Then
                ' Close is followed by End, which stops the whole process at once, so nothing
                ' after it in this handler runs.
                Close()
                End
            End If
            If NextButton.Text = "終了" Then
                ' Each save step has its own Try, so a failure in one still lets the next one run
                ' before End. On Windows the separator is already a backslash, so the Replace
                ' leaves the path unchanged.
                Try
                    _backupImage.Save(Settings.AfterCutOnlyPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
                Catch ex As Exception
                End Try
                Try
                    SaveSettings()
                Catch ex As Exception
                End Try
                Try
                    _settingsFile.RewriteSettings()
                Catch ex As Exception
                End Try
                End
            End If
        ElseIf _currentStep = 8 Or _currentStep = 9 Then
            ' Steps 8 and 9 go back to step 5 only when _closingAfterSave is set. Otherwise the
            ' step stays and only its instructions are redrawn.
            If _closingAfterSave Then _currentStep = 5
        ElseIf _currentStep = 27 Then
            _currentStep = 5
        Else
            Dim isEditStep As Boolean = False
            ' With TouchPanel set, only step 26 counts as an edit step; without it, steps 21 to 25
            ' do. An edit step moves on to 27.
            If Settings.TouchPanel Then
                If _currentStep = 26 Then
                    isEditStep = True
                End If
            Else
                If _currentStep = 21 Then isEditStep = True
                If _currentStep = 22 Then isEditStep = True
                If _currentStep = 24 Then isEditStep = True
                If _currentStep = 23 Then isEditStep = True
                If _currentStep = 25 Then isEditStep = True
            End If
            If isEditStep Then
                _currentStep = 27
            End If
        End If
        UpdateStepInstructions()
    End Sub
    Private Sub OnResetSettingsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetSettingsButton.Click
        ' ResetDefaults restores the stored settings. InitializeWorkspace then reloads every
        ' control from them and restarts the guide at step 1.
        _settingsFile.ResetDefaults()
        InitializeWorkspace()
    End Sub
    ''' <summary>
    ''' Sets up a watermark job: shape 1, the widest opacity range, caption alpha 255, multiply
    ''' blending, desktop output, and the flip, invert, mirror and exact-fit options cleared. It
    ''' then asks for an image if none is loaded and opens the text settings, ending on a
    ''' text-editing step.
    ''' </summary>
    Private Sub OnWatermarkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WatermarkButton.Click
        Settings.ShapeIndex = 1
        LoadSelectedMask()
        ' MaxOpacity 1 and MinOpacity 0 give the widest range; the scroll bars are set from them
        ' right below.
        Settings.MaxOpacity = 1
        Settings.MinOpacity = 0
        ' The scroll bars hold 0 to 255 while MaxOpacity and MinOpacity are fractions, so 1 maps to
        ' 255 and 0 maps to 0.
        ImageOpacityMaxScrollBar.Value = Settings.MaxOpacity * 255
        ImageOpacityMinScrollBar.Value = Settings.MinOpacity * 255
        ' Makes the caption fully opaque. 255 goes into both alpha settings, and a fresh clone of
        ' CaptionImage gets that alpha after ApplyCaption rebuilds the caption.
        TextOpacityScrollBar.Value = 255
        Settings.CaptionAlpha = TextOpacityScrollBar.Value
        Settings.CaptionOutlineAlpha = TextOpacityScrollBar.Value
        Settings.CaptionOverlay = DirectCast(Settings.CaptionImage.Clone, Bitmap)
        My.Forms.CaptionForm.ApplyCaption()
        My.Forms.CaptionForm.ApplyAlpha(Settings.CaptionOverlay)
        Settings.TextWatermark = True
        ' The text-watermark box is ticked here, and again after the open dialog, only when no
        ' source image had been loaded.
        If Not _hasSourceImage Then
            TextWatermarkCheckBox.Checked = True
        End If
        MultiplyBlendRadio.Checked = True
        SaveToDesktopRadio.Checked = True
        ExactMatchCheckBox.Checked = False
        InvertCheckBox.Checked = False
        MirrorCheckBox.Checked = False
        FlipOriginalCheckBox.Checked = False
        Settings.TextWatermark = True
        Settings.ShapeIndex = 1
        LoadSelectedMask()
        InsertTextCheckBox.Checked = True
        MainTabs.SelectedTab = LoadSaveTab
        FinalImageBox.Refresh()
        ' Step 21 is set before the first UpdateStepInstructions call. It is set again at the end,
        ' after the text settings have opened.
        _currentStep = 21
        HideGuideHighlights()
        UpdateStepInstructions()
        HighlightLabel.Visible = False
        ' With no image loaded, the user is asked to pick one, and OnOpenClick runs directly with
        ' this handler's own sender and arguments. Afterwards _hasSourceImage and
        ' _watermarkAfterOpen are both set to False, and the text-watermark box is ticked.
        If Not _hasSourceImage Then
            Settings.ShowDialogMessage("透かしを入れたい画像を読み込んで下さい")
            OnOpenClick(sender, e)
            _hasSourceImage = False
            _watermarkAfterOpen = False
            TextWatermarkCheckBox.Checked = True
        End If
        ExactMatchCheckBox.Checked = False
        ' The canvas layout and selection rectangle are recomputed after any image load above and
        ' before the text settings open.
        ComputeCanvasLayout()
        ComputeSelectionRect()
        OnInsertTextClick(sender, e)
        If Settings.TouchPanel Then
            ' The reset ends at step 22 when TouchPanel is set, otherwise at 21.
            _currentStep = 22
        Else
            _currentStep = 21
        End If
        UpdateStepInstructions()
    End Sub
#Region "開始"
    ''' <summary>
    ''' Rebuilds the workspace from Settings: caption colours and text, working folders, material
    ''' images and overlay bitmaps, every option control, the frame labels, and finally step 1 of
    ''' the guide. AnimationTimer stays off for the whole rebuild. _isLoading keeps
    ''' CaptureClientSize and OnFormResized from reacting until the controls are filled in.
    ''' </summary>
    Private Sub InitializeWorkspace()
        AnimationTimer.Enabled = False
        _isLoading = True
        ' FromArgb with three components builds opaque colours from the stored red, green and blue
        ' values. Each value must be 0 to 255, or FromArgb throws.
        Settings.CaptionFillColor = Color.FromArgb(Settings.CaptionFillRed, Settings.CaptionFillGreen, Settings.CaptionFillBlue)
        Settings.CaptionOutlineColor = Color.FromArgb(Settings.CaptionOutlineRed, Settings.CaptionOutlineGreen, Settings.CaptionOutlineBlue)
        ' Both working folders are created if missing; CreateDirectory also builds any missing
        ' parent folders.
        If Not Directory.Exists(MaskImageFolder) Then Directory.CreateDirectory(MaskImageFolder)
        If Not Directory.Exists(_outputFolder) Then Directory.CreateDirectory(_outputFolder)
        ' The caption is rebuilt once with the placeholder text and again after MaskTextBox
        ' receives Settings.Word.
        Settings.CaptionText = "*メッセージ*"
        My.Forms.CaptionForm.ApplyCaption()
        MaskTextBox.Text = Settings.Word
        My.Forms.CaptionForm.ApplyCaption()
        ' When the form starts maximised, the button panel, the startup-path label and the form
        ' are painted first. The thread then blocks for one second.
        If Me.WindowState = FormWindowState.Maximized Then
            ButtonPanel.Refresh()
            StartupPathLabel.Text = Application.StartupPath
            StartupPathLabel.Refresh()
            Me.Refresh()
            System.Threading.Thread.Sleep(1000)
        End If
        LoadMaterialImages()
        RenderOverlays()
        OverlayImage = New Bitmap(MaskOverlayBox.Width, MaskOverlayBox.Height)
        PreviewImage = New Bitmap(MaskOverlayBox.Width, MaskOverlayBox.Height)
        ' MaskImage takes its size from _baseBitmap, which must be set by this point. The two
        ' bitmaps above match MaskOverlayBox.
        MaskImage = New Bitmap(_baseBitmap.Width, _baseBitmap.Height)
        ' _baseWidth and _baseHeight record FinalImageBox's size at this moment, after the bitmaps
        ' above are created.
        _baseWidth = FinalImageBox.Width
        _baseHeight = FinalImageBox.Height
        MaskTabHighlightLabel.Visible = False
        HighlightLabel.Visible = False
        HighlightLabel.BackColor = Control.DefaultBackColor
        ReservedHook()
        ' The picture boxes get clones, so drawing on or disposing a box's image does not touch
        ' _sourceImage or _displayBitmap.
        MainImageBox.Image = DirectCast(_sourceImage.Clone, Bitmap)
        MaskOverlayBox.Image = DirectCast(_displayBitmap.Clone, Bitmap)
        ' SaveFolderMode 0, 1 and 2 each select a mode radio; any other value leaves the radios as they
        ' are. BlendMode below follows the same pattern.
        If Settings.SaveFolderMode = 0 Then
            SaveToDesktopRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 1 Then
            SaveBesideOriginalRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 2 Then
            SaveToFolderRadio.Checked = True
        End If
        If Settings.BlendMode = 1 Then
            BlackWhiteBlendRadio.Checked = True
        ElseIf Settings.BlendMode = 0 Then
            NormalBlendRadio.Checked = True
        ElseIf Settings.BlendMode = 2 Then
            MultiplyBlendRadio.Checked = True
        End If
        ' These check boxes are set while _isLoading is still True. _isLoading is cleared before
        ' LoadSelectedMask and the opacity scroll bars.
        GuideCheckBox.Checked = Settings.BlinkGuide
        CheckerboardCheckBox.Checked = True
        InsertTextCheckBox.Checked = Settings.InsertCaption
        OverwriteCheckBox.Checked = Settings.OverwriteSave
        ShrinkOnLoadCheckBox.Checked = Settings.ShrinkOnLoad
        MinimalCropCheckBox.Checked = Settings.MinimalCrop
        FlipOriginalCheckBox.Checked = Settings.FlipSource
        TextOpacityScrollBar.Value = Settings.CaptionAlpha
        _isLoading = False
        MainImageBox.AllowDrop = True
        LoadSelectedMask()
        ' Int truncates: a MaxOpacity of 0.5 gives 127.5, and the bar is set to 127.
        ImageOpacityMaxScrollBar.Value = Int(Settings.MaxOpacity * 255)
        ImageOpacityMinScrollBar.Value = Int(Settings.MinOpacity * 255)
        IsAlphaMode = False
        _needsRedraw = True
        RoughDragCheckBox.Checked = Settings.CoarseDrag
        InvertCheckBox.Checked = Settings.InvertBlackWhite
        MirrorCheckBox.Checked = Settings.FlipHorizontal
        ExactMatchCheckBox.Checked = Settings.ExactFit
        MaskTextBox.Text = Settings.Word
        RenderOverlays()
        ' DoEvents processes queued window messages before the previews are resized.
        Application.DoEvents()
        ResizeImagePreviews()
        RefreshLabels()
        _fadeSteps = 0
        MaskTabHighlightLabel.Visible = False
        ' Each label is 4 px taller and 2 px higher than its scaled layout, so its centre stays
        ' put. Set from the layout, a repeated call (OnResetSettingsClick) leaves the labels where they are.
        With TextFrameLabel
            ' Example: with LayoutScale 1.5, TextFrameLabel gets Top 432 - 2 = 430 and Height 264
            ' + 4 = 268.
            .Top = CInt(288 * Settings.LayoutScale) - 2
            .Height = CInt(176 * Settings.LayoutScale) + 4
        End With
        With LoadSaveFrameLabel
            .Top = CInt(16 * Settings.LayoutScale) - 2
            .Height = CInt(120 * Settings.LayoutScale) + 4
        End With
        ' The guide restarts at step 1, and only then is AnimationTimer switched back on.
        _currentStep = 1
        UpdateStepInstructions()
        AnimationTimer.Enabled = True
    End Sub
#End Region
#Region "長方形フォーム"
    ''' <summary>
    ''' Grows the form to the screen's working area at _baseClientSize's aspect ratio, then centres
    ''' it. The width is fitted first. If that makes the height exceed the working area, the height
    ''' is fitted instead.
    ''' </summary>
    Private Sub FitToScreenSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles LargeSizeButton.Click
        'キャプチャ
        CaptureScrollOffset()
        Dim workArea As Rectangle = My.Computer.Screen.WorkingArea
        ' The / operator yields a Double, which is rounded on assignment to Integer. Example: base
        ' client 800 by 600, chrome 16 by 39, working area 1920 by 1040. The width pass gives 1920
        ' by 1467, which is too tall, so the height pass gives 1351 by 1040.
        Dim newWidth As Integer = _baseClientSize.Width * (workArea.Width - _chromeWidth) / _baseClientSize.Width + _chromeWidth
        Dim newHeight As Integer = _baseClientSize.Height * (workArea.Width - _chromeWidth) / _baseClientSize.Width + _chromeHeight
        If newHeight > workArea.Height Then
            newWidth = _baseClientSize.Width * (workArea.Height - _chromeHeight) / _baseClientSize.Height + _chromeWidth
            newHeight = _baseClientSize.Height * (workArea.Height - _chromeHeight) / _baseClientSize.Height + _chromeHeight
        End If
        ' ClientSize is set first, then Size twice. The second Size is one pixel larger in each
        ' direction, so the form ends at newWidth + 1 by newHeight + 1 after one more size change.
        Me.ClientSize = New Size(newWidth - _chromeWidth, newHeight - _chromeHeight)
        Me.Size = New Size(newWidth, newHeight)
        Me.Size = New Size(newWidth + 1, newHeight + 1)
        ' Location is set one pixel low and then to the centre, so the form moves even if it was
        ' already centred.
        Me.Location = New Point((workArea.Width - newWidth) / 2, (workArea.Height - newHeight) / 2 + 1)
        Me.Location = New Point((workArea.Width - newWidth) / 2, (workArea.Height - newHeight) / 2)
        Me.Refresh()
        ' _isDisplayOnly is True only while UpdateStepInstructions runs and is cleared straight
        ' after. The other size handlers and OnFormResized do the same.
        _isDisplayOnly = True
        UpdateStepInstructions()
        _isDisplayOnly = False
        Me.Refresh()
    End Sub
#End Region
#Region "フォームサイズ"
    ''' <summary>
    ''' Returns to the design size: _baseClientSize plus the chrome, with no scaling. The second
    ''' Location call leaves the form one pixel below centre.
    ''' </summary>
    Private Sub SetDefaultSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediumSizeButton.Click
        CaptureScrollOffset()
        Dim workArea As Rectangle = My.Computer.Screen.WorkingArea
        Dim newWidth As Integer = _baseClientSize.Width + _chromeWidth
        Dim newHeight As Integer = _baseClientSize.Height + _chromeHeight
        Me.Size = New Size(newWidth, newHeight)
        Me.Location = New Point((workArea.Width - newWidth) / 2, (workArea.Height - newHeight) / 2)
        Me.Location = New Point((workArea.Width - newWidth) / 2, (workArea.Height - newHeight) / 2 + 1)
        Me.Refresh()
        _isDisplayOnly = True
        UpdateStepInstructions()
        _isDisplayOnly = False
    End Sub
#End Region
#Region "800"
    ''' <summary>
    ''' Fits the form, at _baseClientSize's aspect ratio, inside 560 by 420, then centres it in the
    ''' working area. Example: base client 800 by 600 with chrome 16 by 39 gives 560 by 447 on the
    ''' width pass. That is taller than 420, so the height pass yields 524 by 420.
    ''' </summary>
    Private Sub ResizeToSeventyPercent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SmallSizeButton.Click
        CaptureScrollOffset()
        Dim workArea As Rectangle = My.Computer.Screen.WorkingArea
        Dim ratio As Single = 0.7
        ' 0.7 as a Single times 800 and 600 is rounded to whole pixels when passed to Size, giving
        ' 560 and 420.
        Dim target As Size = New Size(800 * ratio, 600 * ratio)
        Dim newWidth As Integer = _baseClientSize.Width * (target.Width - _chromeWidth) / _baseClientSize.Width + _chromeWidth
        Dim newHeight As Integer = _baseClientSize.Height * (target.Width - _chromeWidth) / _baseClientSize.Width + _chromeHeight
        If newHeight > target.Height Then
            newWidth = _baseClientSize.Width * (target.Height - _chromeHeight) / _baseClientSize.Height + _chromeWidth
            newHeight = _baseClientSize.Height * (target.Height - _chromeHeight) / _baseClientSize.Height + _chromeHeight
        End If
        ' Size and position are each applied twice with the same values, the second time through
        ' Left and Top.
        Me.Size = New Size(newWidth, newHeight)
        Me.Location = New Point((workArea.Width - newWidth) / 2, (workArea.Height - newHeight) / 2)
        Me.Size = New Size(newWidth, newHeight)
        Me.Left = (workArea.Width - newWidth) / 2
        Me.Top = (workArea.Height - newHeight) / 2
        Me.Refresh()
        _isDisplayOnly = True
        UpdateStepInstructions()
        _isDisplayOnly = False
    End Sub
#End Region
#Region "仮保存"
    ''' <summary>
    ''' Saves RegionImage as a numbered PNG in a temporary subfolder of _outputFolder and hides this
    ''' form while the image is viewed. It then shows the form again and deletes the folder's files
    ''' and the folder.
    ''' </summary>
    Private Sub SaveAndOpenPreview(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowInViewerButton.Click, ShowInViewerMenuItem.Click
        FindViewerInstallations()
        Dim filePath As String
        Dim tempFolder, baseName As String
        baseName = "仮保存画像"
        tempFolder = _outputFolder + "\" + baseName
        If Not Directory.Exists(tempFolder) Then Directory.CreateDirectory(tempFolder)
        ' The first index whose file does not exist is used: 仮保存画像0.png, then 1, and so on. Files
        ' left from an earlier run push the index up.
        Dim index As Integer = 0
        Do
            filePath = tempFolder + "\" + baseName + CStr(index) + ".png"
            If Not File.Exists(filePath) Then Exit Do
            index += 1
        Loop
        RegionImage.Save(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Png)
        Me.Hide()
        ' With no viewer path, or one that does not exist, the file opens in its default program
        ' and this call does not wait. With a viewer, this thread waits until that viewer process
        ' exits.
        If SelectedViewerPath = "" Then
            Process.Start(filePath)
        ElseIf Not File.Exists(SelectedViewerPath) Then
            Process.Start(filePath)
        Else
            Using viewer As Process = Process.Start(SelectedViewerPath, """" + filePath + """")
                If viewer IsNot Nothing Then viewer.WaitForExit()
            End Using
        End If
        ' These sleeps block the UI thread. In the default-program case, the 4 seconds are all the
        ' time the other program gets before the file is deleted.
        System.Threading.Thread.Sleep(4000)
        Me.Show()
        System.Threading.Thread.Sleep(500)
        Dim files As String() = Directory.GetFiles(tempFolder)
        Dim fileIndex As Integer
        ' Each delete is tried on its own and failures are ignored. A file still open elsewhere
        ' stays behind, and Directory.Delete then fails quietly because the folder is not empty.
        For fileIndex = 0 To files.Length - 1
            Try
                File.Delete(files(fileIndex))
            Catch ex As Exception
            End Try
        Next
        Try
            Directory.Delete(tempFolder)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub OnTopMostChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopMostCheckBox.CheckedChanged
        _keepOnTop = TopMostCheckBox.Checked
        Me.TopMost = _keepOnTop
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Hides this form while DragDropForm is shown modally. If Settings.CurrentFile then names an
    ''' existing file, it is loaded before the form reappears.
    ''' </summary>
    Private Sub OnDragDropWindowClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DragDropWindowMenuItem.Click
        Me.Hide()
        Dim dialog As DragDropForm = New DragDropForm
        dialog.ShowDialog()
        dialog.Dispose()
        If Settings.CurrentFile <> "" Then
            If File.Exists(Settings.CurrentFile) Then LoadImage(Settings.CurrentFile)
        End If
        Me.Show()
    End Sub
#End Region
    ''' <summary>
    ''' The menu item writes the setting and then mirrors it into the matching check box. The
    ''' shrink, invert, mirror and exact-fit menu handlers below follow the same pattern.
    ''' </summary>
    Private Sub OnFlipOriginalMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlipOriginalMenuItem.CheckedChanged
        Settings.FlipSource = FlipOriginalMenuItem.Checked
        FlipOriginalCheckBox.Checked = Settings.FlipSource
    End Sub
    Private Sub OnShrinkOnLoadMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShrinkOnLoadMenuItem.CheckedChanged
        Settings.ShrinkOnLoad = ShrinkOnLoadMenuItem.Checked
        ShrinkOnLoadCheckBox.Checked = Settings.ShrinkOnLoad
    End Sub
    ''' <summary>
    ''' Reads a shortcut through the WScript.Shell COM object by late binding. targetPath receives
    ''' the link target, and exists tells whether it names an existing file or folder. iconPath
    ''' receives the icon location without its trailing comma-and-index part.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal shortcutPath As String, ByRef targetPath As String, ByRef iconPath As String, ByRef exists As Boolean)
        Dim iconSpec As String
        Dim cutPos As Integer
        Dim wshShell, shortcut, target As Object
        Dim linkPath As String
        Dim index As Integer
        'リンク先ファイルパス取得
        wshShell = CreateObject("WScript.Shell")
        linkPath = shortcutPath
        shortcut = wshShell.createshortcut(linkPath)
        target = shortcut.targetpath
        targetPath = CStr(target)
        If File.Exists(targetPath) Then
            exists = True
        ElseIf Directory.Exists(targetPath) Then
            exists = True
        Else
            exists = False
        End If
        ' IconLocation has the form path,index; the backward scan finds the last comma and keeps
        ' what precedes it. Example: C:\App\app.exe,0 becomes C:\App\app.exe. With no comma, the
        ' whole string is kept.
        iconPath = shortcut.Iconlocation.ToString
        iconSpec = shortcut.Iconlocation.ToString
        cutPos = Len(iconSpec)
        For index = Len(iconSpec) To 1 Step -1
            Dim ch As String
            ch = Mid(iconSpec, index, 1)
            If ch = "," Then
                cutPos = index - 1
                index = 1
            End If
        Next
        iconSpec = Mid(iconSpec, 1, cutPos)
        'アイコンファイルのパス
        iconPath = iconSpec
    End Sub
    Private Sub OnTextSettingsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextSettingsMenuItem.Click
        MainTabs.SelectedTab = LoadSaveTab
        InsertTextCheckBox.Checked = True
        OnInsertTextClick(sender, e)
    End Sub
    ''' <summary>
    ''' Works with the MouseMove and MouseUp handlers so LoadContextMenu appears only for a right
    ''' click that is released where the last MouseMove left the pointer. A drag, or any other
    ''' button, hides it.
    ''' </summary>
    Private Sub OnCanvasMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImageBox.MouseDown
        _mouseDownX = e.X
        _mouseDownY = e.Y
        LoadContextMenu.Visible = False
        If e.Button = Windows.Forms.MouseButtons.Right Then
            _isRightButton = True
        Else
            _isRightButton = False
        End If
    End Sub
    Private Sub OnCanvasMouseTrack(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImageBox.MouseMove
        _lastMouseX = e.X
        _lastMouseY = e.Y
    End Sub
    Private Sub OnCanvasClickCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainImageBox.MouseUp
        ' _lastMouseX and _lastMouseY come from the most recent MouseMove. A press and release
        ' with no movement in between therefore compare the press point with the point the pointer
        ' arrived at.
        If _mouseDownX = _lastMouseX And _mouseDownY = _lastMouseY And _isRightButton Then
            LoadContextMenu.Visible = True
        Else
            LoadContextMenu.Visible = False
        End If
    End Sub
    Private Sub OnInvertMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InvertMenuItem.CheckedChanged
        Settings.InvertBlackWhite = InvertMenuItem.Checked
        InvertCheckBox.Checked = Settings.InvertBlackWhite
    End Sub
    Private Sub OnMirrorMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MirrorMenuItem.CheckedChanged
        Settings.FlipHorizontal = MirrorMenuItem.Checked
        MirrorCheckBox.Checked = Settings.FlipHorizontal
    End Sub
    Private Sub OnExactMatchMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExactMatchMenuItem.CheckedChanged
        Settings.ExactFit = ExactMatchMenuItem.Checked
        ExactMatchCheckBox.Checked = Settings.ExactFit
    End Sub
    ''' <summary>
    ''' Keeps AllowRotate in sync across both rotate boxes and the menu items, and advances the
    ''' guide from step 12 to 13 when rotation is switched on. When it is switched off, both boxes'
    ''' back colours are reset.
    ''' </summary>
    Private Sub OnMaskRotateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskRotateCheckBox.CheckedChanged
        Settings.AllowRotate = MaskRotateCheckBox.Checked
        ' MaskRotateCheckBox and TextRotateCheckBox both mirror AllowRotate. Assigning Checked the value
        ' it already has raises no CheckedChanged, so this cross-update stops after one round.
        If Settings.AllowRotate <> TextRotateCheckBox.Checked Then TextRotateCheckBox.Checked = Settings.AllowRotate
        If Settings.AllowRotate Then
            ' _lastActionTime is refreshed only when the option turns on, here and in the three
            ' handlers below.
            _lastActionTime = Now
            If _currentStep = 12 Then
                _currentStep = 13
                UpdateStepInstructions()
                HideGuideHighlights()
                HighlightLabel.Visible = True
                _blinkNextButton = False
            End If
        Else
            MaskRotateCheckBox.BackColor = Control.DefaultBackColor
            TextRotateCheckBox.BackColor = Control.DefaultBackColor
        End If
        ' AllowRotate and AllowScale are kept exclusive. Switching one on while the other is on
        ' unchecks the other box, and that box's handler clears its flag.
        If Settings.AllowRotate And Settings.AllowScale Then MaskScaleCheckBox.Checked = False
        ' The menu items and the text-side boxes are re-synced from Settings last, after any
        ' unchecking above.
        MaskRotateMenuItem.Checked = Settings.AllowRotate
        MaskScaleMenuItem.Checked = Settings.AllowScale
        TextRotateCheckBox.Checked = Settings.AllowRotate
        TextScaleCheckBox.Checked = Settings.AllowScale
    End Sub
    ''' <summary>
    ''' Mask-side counterpart for scaling. Unlike the rotate handler, it syncs only the mask menu
    ''' items at the end.
    ''' </summary>
    Private Sub OnMaskScaleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskScaleCheckBox.CheckedChanged
        Settings.AllowScale = MaskScaleCheckBox.Checked
        ' MaskScaleCheckBox and TextScaleCheckBox both mirror AllowScale. Step 14 advances to 15
        ' only when it is switched on.
        If Settings.AllowScale <> TextScaleCheckBox.Checked Then TextScaleCheckBox.Checked = Settings.AllowScale
        If Settings.AllowScale Then
            _lastActionTime = Now
            If _currentStep = 14 Then
                _currentStep = 15
                UpdateStepInstructions()
                HideGuideHighlights()
                _blinkNextButton = False
                HighlightLabel.Visible = True
            End If
        Else
            MaskScaleCheckBox.BackColor = Control.DefaultBackColor
            TextScaleCheckBox.BackColor = Control.DefaultBackColor
        End If
        If Settings.AllowRotate And Settings.AllowScale Then MaskRotateCheckBox.Checked = False
        MaskRotateMenuItem.Checked = Settings.AllowRotate
        MaskScaleMenuItem.Checked = Settings.AllowScale
    End Sub
    ''' <summary>
    ''' Text-side counterpart of OnMaskRotateChanged. At the end it updates the text menu items and
    ''' both mask boxes.
    ''' </summary>
    Private Sub OnTextRotateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextRotateCheckBox.CheckedChanged
        Settings.AllowRotate = TextRotateCheckBox.Checked
        If Settings.AllowRotate <> MaskRotateCheckBox.Checked Then MaskRotateCheckBox.Checked = Settings.AllowRotate
        If Settings.AllowRotate Then
            _lastActionTime = Now
            ' Steps 16 and 23 advance to 17 and 24 only when AllowRotate is switched on.
            If _currentStep = 16 Then
                _currentStep = 17
                UpdateStepInstructions()
                HideGuideHighlights()
                HighlightLabel.Visible = True
                _blinkNextButton = False
            ElseIf _currentStep = 23 Then
                _currentStep = 24
                UpdateStepInstructions()
                HideGuideHighlights()
                HighlightLabel.Visible = True
                _blinkNextButton = False
            End If
        Else
            MaskRotateCheckBox.BackColor = Control.DefaultBackColor
            TextRotateCheckBox.BackColor = Control.DefaultBackColor
        End If
        If Settings.AllowRotate And Settings.AllowScale Then MaskScaleCheckBox.Checked = False
        TextRotateMenuItem.Checked = Settings.AllowRotate
        TextScaleMenuItem.Checked = Settings.AllowScale
        MaskRotateCheckBox.Checked = Settings.AllowRotate
        MaskScaleCheckBox.Checked = Settings.AllowScale
    End Sub
    ''' <summary>
    ''' Text-side counterpart of OnMaskScaleChanged, ending with the same syncing as
    ''' OnTextRotateChanged.
    ''' </summary>
    Private Sub OnTextScaleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextScaleCheckBox.CheckedChanged
        Settings.AllowScale = TextScaleCheckBox.Checked
        If Settings.AllowScale <> MaskScaleCheckBox.Checked Then MaskScaleCheckBox.Checked = Settings.AllowScale
        If Settings.AllowScale Then
            _lastActionTime = Now
            ' Steps 18 and 25 advance to 19 and 26 only when AllowScale is switched on.
            If _currentStep = 18 Then
                _currentStep = 19
                UpdateStepInstructions()
                HideGuideHighlights()
                _blinkNextButton = False
                HighlightLabel.Visible = True
            ElseIf _currentStep = 25 Then
                _currentStep = 26
                UpdateStepInstructions()
                HideGuideHighlights()
                _blinkNextButton = False
                HighlightLabel.Visible = True
            End If
        Else
            MaskScaleCheckBox.BackColor = Control.DefaultBackColor
            TextScaleCheckBox.BackColor = Control.DefaultBackColor
        End If
        If Settings.AllowRotate And Settings.AllowScale Then MaskRotateCheckBox.Checked = False
        TextRotateMenuItem.Checked = Settings.AllowRotate
        TextScaleMenuItem.Checked = Settings.AllowScale
        MaskRotateCheckBox.Checked = Settings.AllowRotate
        MaskScaleCheckBox.Checked = Settings.AllowScale
    End Sub
    ''' <summary>
    ''' The Static flag survives between calls, so TouchProbeWorker is started at most once. It
    ''' starts only on a call made while the window is Normal; calls made in other window states
    ''' leave it pending.
    ''' </summary>
    Private Sub StartBackgroundWorker()
        '全画面ボタン
        Static pendingStart As Boolean = True
        If Me.WindowState = FormWindowState.Normal AndAlso pendingStart Then
            pendingStart = False
            TouchProbeWorker.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' Records the client size at the start of a resize and whenever the size changes, except while
    ''' InitializeWorkspace runs.
    ''' </summary>
    Private Sub CaptureClientSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin, MyBase.SizeChanged
        If _isLoading Then Return
        _clientWidth = Me.ClientSize.Width
        _clientHeight = Me.ClientSize.Height
        CaptureScrollOffset()
    End Sub
    Private Sub OnFormResized(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If _isLoading Then Return
        ' lastWidth and lastHeight persist between calls, starting at 100 by 100. Repeated Resize
        ' events at an unchanged outer size therefore skip the relayout.
        Static lastWidth As Integer = 100
        Static lastHeight As Integer = 100
        If lastWidth <> Me.Width Or lastHeight <> Me.Height Then
            lastWidth = Me.Width
            lastHeight = Me.Height
            ' The scale is recomputed before the layout is applied, and the step instructions are
            ' then redrawn with _isDisplayOnly set.
            UpdateScale()
            ApplyScaledLayout()
            _isDisplayOnly = True
            UpdateStepInstructions()
            _isDisplayOnly = False
            Me.Refresh()
            Dim clientW As Integer = Me.ClientSize.Width
            Dim clientH As Integer = Me.ClientSize.Height
            ' If the client area is wider or taller than MaximumSize, the form is nudged one pixel
            ' left and back, then given a 1280 by 800 client area.
            Dim tooLarge As Boolean = False
            If clientW > Me.MaximumSize.Width Then tooLarge = True
            If clientH > Me.MaximumSize.Height Then tooLarge = True
            If tooLarge Then
                Dim pos As Point = Me.Location
                Me.Location = New Point(pos.X - 1, pos.Y)
                Me.Refresh()
                Me.Location = New Point(pos.X, pos.Y)
                Me.Refresh()
                Me.ClientSize = New Size(1280, 800)
                Me.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Measures ■ at size 80 on a throwaway bitmap to derive Settings.FontScale. It then builds
    ''' _defaultFont as the system default font enlarged by that factor.
    ''' </summary>
    Private Sub CreateDefaultFont()
        Dim image As Bitmap = New Bitmap(96, 96)
        Dim gra As Graphics = Graphics.FromImage(image)
        Dim moji As String = "■"
        Dim measureFont As New Font(" ", 80)
        Dim measured As SizeF = gra.MeasureString(moji, measureFont)
        ' The font, Graphics and bitmap are disposed right after the one measurement, since only
        ' the measured width is kept.
        measureFont.Dispose()
        gra.Dispose()
        image.Dispose()
        Dim gMojiW As Single = 156.35416F
        Dim gmojiTempW As Single = measured.Width
        ' FontScale is 156.35416 divided by the measured width of "■" at size 80. A measured width
        ' of 125.08 gives 1.25, which turns a 9 pt default font into 11.25 pt.
        Settings.FontScale = gMojiW / gmojiTempW
        Dim gFontSize As Single = System.Windows.Forms.Control.DefaultFont.Size * Settings.FontScale
        _defaultFont = New Font(System.Windows.Forms.Control.DefaultFont.Name, gFontSize)
    End Sub

End Class
End Namespace
