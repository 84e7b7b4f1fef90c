' Handles the main window's startup, shutdown and timed UI work. HandleFormLoad keeps the form at
' 0.01 opacity while it reads settings, creates folders, draws the startup pattern through
' DrawRadialPattern and fills controls from Settings. Only after that does it start the background
' worker, enable AnimationTimer and raise opacity to 1. HandleTick then runs every 500 ms after
' its first tick: it pushes delayed caption edits to the viewers, applies the input mode once and
' blinks the guide highlights for _currentStep. HandleFormClosed writes the settings back, saves
' the cropped image in cropping mode and can reveal the saved file. Static locals inside
' HandleTick carry state from one tick to the next.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.ComponentModel

Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TouchProbeWorker As BackgroundWorker
    ''' <summary>
    ''' HandleTick checks this once, together with Settings.TouchPanel, as soon as _inputMode reads
    ''' TOUCH or MOUSE.
    ''' </summary>
    Friend WithEvents TouchPanelCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Set on load to Settings.MinOpacity multiplied by 255.
    ''' </summary>
    Friend WithEvents ImageOpacityMinScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents LauncherSettingsButton As System.Windows.Forms.Button
    ''' <summary>
    ''' AnimationTimer ticks left during which the drag guide shows (drawn, and the overlay alpha
    ''' changed): mouse enter sets 100, a press 1, and each tick takes 1 off down to 0.
    ''' </summary>
    Private _guideTicksLeft As Integer

    ''' <summary>
    ''' _autoSaveEnabled is cleared before any saving here. The order after that is the settings
    ''' rewrite, the sound, the cropping-mode saves, then hiding the window and optionally revealing
    ''' the saved file.
    ''' </summary>
    Private Sub HandleFormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        _autoSaveEnabled = False  'アプリケーション終了
        ReservedCloseHook()
        _settingsFile.RewriteSettings()

        'サウンドでタスクの完了を明示します
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)

        ' In cropping mode the image and the settings are saved in separate Try blocks, so a
        ' failed image save is reported and still lets the settings save. End then stops the
        ' process, so none of the hide or reveal steps below run.
        If Settings.IsCropping = True Then
            Try
                ' Backslashes in the configured path are turned into the platform separator before
                ' saving; on Windows both are the same character.
                _backupImage.Save(Settings.AfterCutOnlyPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            Catch ex As Exception
                Settings.ShowDialogMessage("切り抜いた画像を保存できませんでした" & vbCrLf & ex.Message)
            End Try
            Try
                ' Any failure of SaveSettings is swallowed, so the End below still runs.
                SaveSettings()
            Catch ex As Exception

            End Try
            End
        End If

        ' Only a normal window is hidden; a minimized or maximized one stays as it is while
        ' explorer and the viewer start.
        If WindowState = FormWindowState.Normal Then
            Me.Hide()
        End If

        ' While Settings reports a dialog open, the process ends here, so ShowOnExit has no effect
        ' in that case.
        If Settings.IsShowingDialog = True Then
            End
        End If

        If Settings.ShowOnExit = True Then
            ' True when _savedFilePath is not empty. VB string comparison treats Nothing as equal to
            ' "", so a null path is skipped as well.
            If _savedFilePath = "" = False Then
                If System.IO.File.Exists(_savedFilePath) Then
                    ' explorer's /Select switch opens the containing folder with the file
                    ' selected. The file itself is then opened through its shell association when
                    ' SelectedViewerPath is empty, or else passed in quotes to the chosen viewer.
                    Process.Start("explorer", "/Select,""" & _savedFilePath & """")
                    If SelectedViewerPath = "" Then
                        Process.Start(_savedFilePath)
                    Else
                        Process.Start(SelectedViewerPath, " /j7 """ & _savedFilePath & """")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the whole form before it is really shown. Steps are ordered so that folders and
    ''' settings exist before controls are filled from them. The timer and the background worker
    ''' start only after the form has been shown, and opacity reaches 1 at the very end.
    ''' </summary>
    Private Sub HandleFormLoad(sender As Object, e As System.EventArgs) Handles MyBase.Load
        MyBase.Opacity = 0.01
        GetWindowsVersionName()
        BuildDateFolder()
        ' Command() returns the command-line arguments as one string; a non-empty string clears
        ' _suspendCrop right away.
        Dim commandLine As String = Command()
        If commandLine = "" = False Then
            _suspendCrop = False
        End If
        Settings.DetectWebpSupport()
        ' When WebP is supported, it joins both the dialog filter pattern and the accepted
        ' extension list.
        If Settings.IsWebpSupported = True Then
            ImageFilterPattern &= "*.Webp;"
            Dim length As Integer = _imageExtensions.Length
            ' ReDim Preserve with the old length as upper bound adds exactly one slot: 3 entries
            ' become 4, and ".webp" goes in index 3. _imageExtensions must already be assigned, or
            ' .Length throws.
            ReDim Preserve Me._imageExtensions(length)
            _imageExtensions(length) = ".webp"
        End If

        ' Forced back to Normal before _originalSize and _baseClientSize are taken, so both record
        ' the normal-window size.
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal    'ウィンドウを最大化しないように
        End If
        _originalSize = Size
        _baseClientSize = ClientSize
        FitCaptionFont()
        ' _settingsFile is initialized before ReadSettings, and the caption colour channels used
        ' next come from that read.
        _settingsFile.Initialize()
        _settingsFile.ReadSettings()
        ' Color.FromArgb with three values sets alpha to 255 and throws if any stored channel lies
        ' outside 0 to 255.
        Settings.CaptionFillColor = Color.FromArgb(Settings.CaptionFillRed, Settings.CaptionFillGreen, Settings.CaptionFillBlue)
        Settings.CaptionOutlineColor = Color.FromArgb(Settings.CaptionOutlineRed, Settings.CaptionOutlineGreen, Settings.CaptionOutlineBlue)
        ' CreateDirectory also creates any missing parent folders.
        If Directory.Exists(MaskImageFolder) = False Then
            Directory.CreateDirectory(MaskImageFolder)
        End If
        If Directory.Exists(_outputBaseFolder) = False Then
            Directory.CreateDirectory(_outputBaseFolder)
        End If

        CreateDefaultFont()
        Settings.LayoutScale = 1

        ReadBatchFromFile()

        ' The command-line image is processed with the load event's own sender and arguments. The
        ' crop flag is then cleared unless Settings is in cropping mode.
        ProcessCommandLineImage(sender, e)

        If Settings.IsCropping = False Then
            _suspendCrop = False
        End If

        AnimationTimer.Enabled = False


        ' Paints the startup pattern into _displayBitmap, which must already exist, and copies the
        ' result into _sourceImage and _backupBitmap.
        DrawRadialPattern()
        MaskTextBox.Text = Settings.Word
        If _sourcePath = "" = False Then

            If System.IO.File.Exists(_sourcePath) Then
                ' Only a path equal to Settings.BeforeCutPath is loaded here, with the load and
                ' save buttons hidden; a load failure shows a message and calls ExitApplication.
                If _sourcePath = Settings.BeforeCutPath Then
                    Try
                        LoadImage(_sourcePath)
                        LoadImageButton.Enabled = False
                        SaveImageButton.Enabled = False
                        LoadImageButton.Visible = False
                        SaveImageButton.Visible = False
                    Catch ex As Exception
                        Settings.ShowDialogMessage("読み込みに失敗しました")
                        ExitApplication()
                    End Try
                End If
            End If
        End If

        My.Forms.CaptionForm.SetCaption(Settings.CaptionText)
        My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
        InsertTextBox.Text = Settings.CaptionText


        ' Cleared after the restored title is written into InsertTextBox, so the tick handler does
        ' not push that loaded text to the viewers as if it were typed.
        _hasPendingTextChange = False
        ' An opacity of 0.5 becomes CInt(127.5) = 128, because CInt rounds halves to even. A value
        ' outside the bar's Minimum to Maximum throws.
        ImageOpacityMaxScrollBar.Value = CInt(Settings.MaxOpacity * 255)
        ImageOpacityMinScrollBar.Value = CInt(Settings.MinOpacity * 255)

        My.Forms.CaptionForm.ApplyCaption()

        ' Runs only if the window is maximized again by this point. It then paints the button
        ' panel and the startup path and waits one second.
        If WindowState = FormWindowState.Maximized Then
            ButtonPanel.Refresh()
            StartupPathLabel.Text = Application.StartupPath
            StartupPathLabel.Refresh()
            Me.Refresh()
            System.Threading.Thread.Sleep(1000)
        End If
        LoadMaterialImages()

        RenderOverlays()

        ' OverlayImage and PreviewImage take MaskOverlayBox's current size, while MaskImage takes
        ' _baseBitmap's size, so _baseBitmap must be assigned by now or .Width throws.
        OverlayImage = New Bitmap(MaskOverlayBox.Width, MaskOverlayBox.Height)
        PreviewImage = New Bitmap(MaskOverlayBox.Width, MaskOverlayBox.Height)
        MaskImage = New Bitmap(_baseBitmap.Width, _baseBitmap.Height)

        _baseWidth = FinalImageBox.Width
        _baseHeight = FinalImageBox.Height

        MaskTabHighlightLabel.Visible = False
        HighlightLabel.Visible = False

        HighlightLabel.BackColor = System.Windows.Forms.Control.DefaultBackColor

        ' Called after the highlight labels are reset and before the picture boxes receive their
        ' images.
        ReservedHook()

        ' The picture boxes get clones, so they do not share the Bitmap instances held in
        ' _sourceImage and _displayBitmap.
        MainImageBox.Image = CType(_sourceImage.Clone(), Image)
        MaskOverlayBox.Image = CType(_displayBitmap.Clone(), Image)

        ' SaveFolderMode 0, 1 and 2 pick the desktop, the original's folder and a chosen folder.
        ' Any other value leaves all three radios as the designer set them.
        If Settings.SaveFolderMode = 0 Then
            SaveToDesktopRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 1 Then
            SaveBesideOriginalRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 2 Then
            SaveToFolderRadio.Checked = True
        End If

        ' Values 1 and 3 share BlackWhiteBlendRadio and differ only in DarkenCheckBox. Values 0 and 2
        ' disable that checkbox.
        If Settings.BlendMode = 1 Then
            BlackWhiteBlendRadio.Checked = True
            DarkenCheckBox.Checked = True
        ElseIf Settings.BlendMode = 3 Then
            BlackWhiteBlendRadio.Checked = True
            DarkenCheckBox.Checked = False
        ElseIf Settings.BlendMode = 0 Then
            NormalBlendRadio.Checked = True
            DarkenCheckBox.Enabled = False
        ElseIf Settings.BlendMode = 2 Then
            MultiplyBlendRadio.Checked = True
            DarkenCheckBox.Enabled = False
        End If
        GuideCheckBox.Checked = Settings.BlinkGuide

        CheckerboardCheckBox.Checked = True

        InsertTextCheckBox.Checked = Settings.InsertCaption
        TextWatermarkCheckBox.Checked = Settings.TextWatermark
        ' The checkbox is enabled only when the saved setting is on, so with the setting off the
        ' user cannot turn it on here.
        TextWatermarkCheckBox.Enabled = Settings.TextWatermark

        _watermarkAfterOpen = Settings.TextWatermark
        OverwriteCheckBox.Checked = Settings.OverwriteSave
        ShrinkOnLoadCheckBox.Checked = Settings.ShrinkOnLoad
        MinimalCropCheckBox.Checked = Settings.MinimalCrop
        FlipOriginalCheckBox.Checked = Settings.FlipSource
        TextOpacityScrollBar.Value = Settings.CaptionAlpha
        ShowOnExitCheckBox.Checked = Settings.ShowOnExit
        ToolTipCheckBox.Checked = Settings.ShowHint
        TopMostCheckBox.Checked = _keepOnTop

        MainImageBox.AllowDrop = True
        LoadSelectedMask()
        IsAlphaMode = False
        _needsRedraw = True
        RoughDragCheckBox.Checked = Settings.CoarseDrag
        InvertCheckBox.Checked = Settings.InvertBlackWhite
        MirrorCheckBox.Checked = Settings.FlipHorizontal
        ExactMatchCheckBox.Checked = Settings.ExactFit
        MaskTextBox.Text = Settings.Word
        FontNameLabel.Text = Settings.WordFontName

        ' Centres the form using the working area's width and height. The Integer conversion
        ' rounds halves to even: (1920 - 1001) / 2 = 459.5 becomes 460.
        If WindowState = FormWindowState.Normal Then
            '次のFormStartPositionと同じ意味。    CenterScreen
            Dim workArea As System.Drawing.Rectangle
            workArea = My.Computer.Screen.WorkingArea
            Dim formSize As Size = Me.Size  'フォームのサイズの取得
            Dim x As Integer = (workArea.Width - formSize.Width) / 2
            Dim y As Integer = (workArea.Height - formSize.Height) / 2
            Me.Location = New Point(x, y)
        End If

        ' The Show, Hide, DoEvents, Show sequence runs while the form is at 0.01 opacity, so
        ' pending window messages are processed while the window is nearly invisible.
        RenderOverlays()
        MyBase.Opacity = 0.01
        Show()
        MyBase.Opacity = 0.01
        Hide()
        Application.DoEvents()
        MyBase.Opacity = 0.01
        Show()

        ResizeImagePreviews()
        RefreshLabels()
        _fadeSteps = 0
        MaskTabHighlightLabel.Visible = False

        InitInstallCheck()

        CreateDefaultFont()
        ' The client size is captured before FitWindowToScreen, UpdateScale and ApplyScaledLayout
        ' run in that order.
        _clientWidth = ClientSize.Width
        _clientHeight = ClientSize.Height
        FitWindowToScreen()
        UpdateScale()
        ApplyScaledLayout()
        If Settings.IsFirstRun Then
            CreateDesktopShortcut()
        End If


        _currentStep = 1
        ' Each frame label moves up 2 pixels and grows by 4, so it extends 2 pixels past its old
        ' top and bottom. The change is relative, so running it again would grow the labels
        ' further.
        TextFrameLabel.Top = TextFrameLabel.Top - 2
        TextFrameLabel.Height = TextFrameLabel.Height + 4
        LoadSaveFrameLabel.Top = LoadSaveFrameLabel.Top - 2
        LoadSaveFrameLabel.Height = LoadSaveFrameLabel.Height + 4

        _currentStep = 1
        _suspendCrop = False
        ' When started on the before-cut file, the image is loaded again and OnNextClick moves the
        ' guide on from step 1. Otherwise the preview and the crop are built for the current
        ' image.
        If _sourcePath = Settings.BeforeCutPath Then
            LoadImage(Settings.BeforeCutPath)
            UpdateStepInstructions()
            OnNextClick(sender, e)
        Else
            UpdatePreview()
            ApplyCrop()
            RefreshLabels()
            UpdateStepInstructions()
        End If

        ' Clearing _isLoading lets HandleTick start reacting to BlinkGuide changes.
        _isLoading = False
        MyBase.Show()
        Application.DoEvents()

        If _keepOnTop Then
            Me.SendToBack()     '背面に移動
        End If

        ' The half-second sleep comes before the background worker and AnimationTimer start; the
        ' form is re-enabled at the same point.
        System.Threading.Thread.Sleep(500)              'ガタツキ防止
        StartBackgroundWorker()
        Me.Enabled = True
        AnimationTimer.Enabled = True


        MyBase.Opacity = 1 'ガタツキ防止


        ' _startupDone is set only after opacity has reached 1.
        _startupDone = True

        ' Settings are read a second time here, so values changed during loading are replaced from
        ' the file before the checkbox is refreshed. Cropping mode then forces InsertCaption off and
        ' locks its controls.
        If Settings.IsCropping Then
            _sourcePath = ""
            _settingsFile.ReadSettings()
            RoughDragCheckBox.Checked = Settings.CoarseDrag
            Settings.InsertCaption = False
            InsertTextCheckBox.Checked = Settings.InsertCaption
            InsertTextCheckBox.Enabled = False
            TextOpacityScrollBar.Enabled = False
            SavePlacePanel.Visible = False
            TextFrameLabel.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Appends a two-digit year-month-day folder name for today to _outputFolder.
    ''' Strings.Right("00" &amp; n, 2) keeps the last two characters, so month 3 becomes "003" and
    ''' then "03". Each call appends again, so a second call nests another dated folder.
    ''' </summary>
    Private Sub BuildDateFolder()

        'フォルダ関連の設定
        Dim currentDate As System.DateTime = DateAndTime.Now
        _cropFolderName = Strings.Right("00" & CStr(currentDate.Year), 2) _
        & "-" & Strings.Right("00" & CStr(currentDate.Month), 2) _
        & "-" & Strings.Right("00" & CStr(currentDate.Day), 2)

        _outputFolder = _outputFolder & "\" & _cropFolderName

    End Sub

    ''' <summary>
    ''' Comparisons bind tighter than Or, so this reads (not minimized) Or (not auto-processing).
    ''' The previews are resized and repainted unless the window is minimized during auto
    ''' processing.
    ''' </summary>
    Public Sub RefreshIfVisible()

        If WindowState = FormWindowState.Minimized = False Or _isAutoProcessing = False Then
            ResizeImagePreviews()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Drives all timed UI work. The interval is reset to 500 ms on every tick, so the blink
    ''' colours alternate each half second and the second-based checks below advance about twice per
    ''' second.
    ''' </summary>
    Private Sub HandleTick(sender As Object, e As EventArgs) Handles AnimationTimer.Tick

        ' _guideTicksLeft drops by one per tick and
        ' stops at 0.
        If _guideTicksLeft > 0 Then
            _guideTicksLeft = _guideTicksLeft - 1
        End If
        Dim secondsSinceEdit As Long
        ' A pending caption edit is pushed only once it is 2 to 4 seconds old; at 500 ms ticks
        ' that window spans several ticks. InsertTextBox is read-only for the duration of
        ' ApplyTextToViewers.
        If _hasPendingTextChange Then
            secondsSinceEdit = DateAndTime.DateDiff(DateInterval.Second, _lastTextChangeTime, Now())
            If 2 <= secondsSinceEdit And secondsSinceEdit <= 4 Then
                InsertTextBox.ReadOnly = True
                ApplyTextToViewers()
                InsertTextBox.ReadOnly = False
                _hasPendingTextChange = False
            End If
        End If

        'touch制御
        Static _modePending As Boolean = True
        If _modePending = True Then
            If _inputMode = "TOUCH" Then
                Settings.TouchPanel = True
                TouchPanelCheckBox.Checked = True
                _modePending = False
            ElseIf _inputMode = "MOUSE" Then
                Settings.TouchPanel = False
                TouchPanelCheckBox.Checked = False
                _modePending = False
            End If
        End If

        If Settings.IsShowingDialog Then Settings.HideIfInactive()
        AnimationTimer.Interval = 500

        Static _lastAnimateState As Boolean = False
        ' Parsed as (_lastAnimateState = BlinkGuide) = False, so this runs once each time
        ' BlinkGuide changes while not loading. The static starts False, so the first tick with
        ' BlinkGuide on also runs it.
        If _lastAnimateState = Settings.BlinkGuide = False And _isLoading = False Then

            _lastAnimateState = Settings.BlinkGuide
            UpdateStepInstructions()
            If Settings.BlinkGuide = False Then
                _blinkNextButton = False
                HighlightLabel.Visible = False
                LoadSaveTabHighlightLabel.Visible = False
                MaskTabHighlightLabel.Visible = False
                NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
                ScrollPanel.BackColor = System.Windows.Forms.Control.DefaultBackColor
                GoTo outerM
            End If
        End If
        Dim checkBoxBlinking As Boolean = False
        Static _blinkToggle As Boolean
        If Settings.BlinkGuide = False Then
        Else
            ' Assigns the result of the comparison, so the toggle flips on each tick: False
            ' becomes True and True becomes False.
            _blinkToggle = _blinkToggle = False
            If _blinkNextButton Then
                ' BlinkGuide is already on in this branch, so only an open text dialog leads to
                ' the default colours.
                If _isTextDialogOpen Or Settings.BlinkGuide = False Then
                    HighlightLabel.BackColor = System.Windows.Forms.Control.DefaultBackColor
                    NextButton.ForeColor = System.Windows.Forms.Control.DefaultForeColor
                Else
                    NextButton.ForeColor = Color.Yellow
                    If _blinkToggle Then
                        NextButton.BackColor = Color.Red
                    Else
                        NextButton.BackColor = Color.Blue
                    End If
                End If
            Else
                If _isTextDialogOpen Or Settings.BlinkGuide = False Then
                    HighlightLabel.BackColor = System.Windows.Forms.Control.DefaultBackColor
                    LoadSaveTabHighlightLabel.BackColor = System.Windows.Forms.Control.DefaultBackColor
                    NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
                Else
                    ' These guided steps blink one specific checkbox. target is late-bound, so
                    ' backcolor is resolved at run time on whichever control was picked. Setting
                    ' checkBoxBlinking skips the resize and move highlighting after outerM.
                    If _currentStep = 12 Or _currentStep = 14 Or _currentStep = 16 Or _currentStep = 18 Or _currentStep = 23 Or _currentStep = 25 Then
                        checkBoxBlinking = True
                        Dim target As Object
                        If _currentStep = 12 Then
                            target = MaskRotateCheckBox
                        ElseIf _currentStep = 14 Then
                            target = MaskScaleCheckBox
                        ElseIf _currentStep = 16 Then
                            target = TextRotateCheckBox
                        ElseIf _currentStep = 18 Then
                            target = TextScaleCheckBox
                        ElseIf _currentStep = 23 Then
                            target = TextRotateCheckBox
                        ElseIf _currentStep = 25 Then
                            target = TextScaleCheckBox
                        End If
                        If _blinkToggle Then
                            target.backcolor = Color.Red
                        Else
                            target.backcolor = Color.Blue
                        End If
                    Else
                        If _blinkToggle Then
                            LoadSaveTabHighlightLabel.BackColor = Color.Red
                            HighlightLabel.BackColor = Color.Red
                            MaskTabHighlightLabel.BackColor = Color.Red
                        Else
                            LoadSaveTabHighlightLabel.BackColor = Color.Blue
                            HighlightLabel.BackColor = Color.Blue
                            MaskTabHighlightLabel.BackColor = Color.Blue
                        End If
                        ' ScrollPanel blinks only after something has set its colour away from the
                        ' default. The BlinkGuide-off reset above returns it to the default, which
                        ' stops the blinking.
                        If ScrollPanel.BackColor = System.Windows.Forms.Control.DefaultBackColor Then
                        ElseIf _blinkToggle Then
                            ScrollPanel.BackColor = Color.Red
                        Else
                            ScrollPanel.BackColor = Color.Blue
                        End If

                        ' Step 2 leaves MaskTabHighlightLabel and AutoCutoutLabel untouched.
                        If _currentStep <> 2 Then

                            ' _fadeSteps is the number of further ticks MaskTabHighlightLabel stays shown in
                            ' the blink colour. At 0 the label is hidden.
                            If _fadeSteps > 0 Then
                                _fadeSteps = _fadeSteps - 1
                                MaskTabHighlightLabel.BackColor = HighlightLabel.BackColor
                                MaskTabHighlightLabel.Visible = True
                            Else
                                MaskTabHighlightLabel.Visible = False
                            End If

                            If AutoCutoutLabel.Visible Then
                                AutoCutoutLabel.BackColor = HighlightLabel.BackColor
                            End If

                        End If
                    End If
                End If
            End If
        End If
outerM:
        ' Rotate and scale highlighting. When both AllowRotate and AllowScale are set, the scale
        ' block runs second and wins: the scale boxes end up yellow and the rotate boxes default.
        If checkBoxBlinking Then
        ElseIf Settings.AllowRotate Or Settings.AllowScale Then
            Dim bj As Color = System.Windows.Forms.Control.DefaultBackColor
            If _blinkToggle Then bj = Color.Yellow
            ' Math.Abs makes the age positive whatever the DateDiff argument order.
            Dim 経過秒数 As Long = Math.Abs(DateDiff(DateInterval.Second, Now, _lastActionTime))
            Dim isRepeatStep As Boolean = False
            If _currentStep = 15 Or _currentStep = 13 Or _currentStep = 17 Or _currentStep = 19 Then
                isRepeatStep = True
            End If
            ' Timeline from _lastActionTime: under 10 seconds, or whenever TouchPanel is set, the
            ' pair stays solid yellow. From 10 to 14 seconds it blinks. At 15 seconds or more all
            ' four boxes are unchecked and reset. Steps 13, 15, 17 and 19 renew the time once 10
            ' seconds pass, so they never reach the blink or reset phase.
            If 経過秒数 < 10 Or Settings.TouchPanel Then   'ループ開始後10秒間は下に続く
                If Settings.AllowRotate Then
                    MaskRotateCheckBox.BackColor = Color.Yellow
                    TextRotateCheckBox.BackColor = Color.Yellow
                    bj = System.Windows.Forms.Control.DefaultBackColor
                    MaskScaleCheckBox.BackColor = bj
                    TextScaleCheckBox.BackColor = bj
                End If
                If Settings.AllowScale Then
                    MaskScaleCheckBox.BackColor = Color.Yellow
                    TextScaleCheckBox.BackColor = Color.Yellow
                    bj = System.Windows.Forms.Control.DefaultBackColor
                    MaskRotateCheckBox.BackColor = bj
                    TextRotateCheckBox.BackColor = bj
                End If
            ElseIf isRepeatStep Then
                _lastActionTime = Now()
            ElseIf 経過秒数 < 15 Then
                If Settings.AllowRotate Then
                    MaskRotateCheckBox.BackColor = bj
                    TextRotateCheckBox.BackColor = bj
                    bj = System.Windows.Forms.Control.DefaultBackColor
                    MaskScaleCheckBox.BackColor = bj
                    TextScaleCheckBox.BackColor = bj
                End If
                If Settings.AllowScale Then
                    MaskScaleCheckBox.BackColor = bj
                    TextScaleCheckBox.BackColor = bj
                    bj = System.Windows.Forms.Control.DefaultBackColor
                    MaskRotateCheckBox.BackColor = bj
                    TextRotateCheckBox.BackColor = bj
                End If
            Else
                bj = System.Windows.Forms.Control.DefaultBackColor
                MaskRotateCheckBox.Checked = False
                TextRotateCheckBox.Checked = False
                MaskScaleCheckBox.Checked = False
                TextScaleCheckBox.Checked = False
                MaskRotateCheckBox.BackColor = bj
                TextRotateCheckBox.BackColor = bj
                MaskScaleCheckBox.BackColor = bj
                TextScaleCheckBox.BackColor = bj
            End If
        Else
            ' With neither rotate nor scale allowed, steps 12, 14, 16 and 18 jump past the colour
            ' reset, so their checkbox keeps its last blink colour. Otherwise only unchecked boxes
            ' are reset to the default.
            Select Case _currentStep
                Case 12, 14, 16, 18
                    GoTo limitCheck
            End Select
            If MaskRotateCheckBox.Checked = False Then MaskRotateCheckBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
            If MaskScaleCheckBox.Checked = False Then MaskScaleCheckBox.BackColor =
            System.Windows.Forms.Control.DefaultBackColor
            If TextRotateCheckBox.Checked = False Then TextRotateCheckBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
            If TextScaleCheckBox.Checked = False Then TextScaleCheckBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
        End If

limitCheck:
        ' Counts the ticks on which Aborted is set and is never reset. The process therefore ends
        ' on the sixth such tick, about three seconds at 500 ms.
        Static _limitTicks As Integer = 0

        If Aborted Then
            _limitTicks = _limitTicks + 1
            If _limitTicks > 5 Then
                End
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no body; HandleFormLoad calls it after the highlight labels are reset and before the
    ''' picture boxes get their images.
    ''' </summary>
    Private Sub ReservedHook()
    End Sub

    ''' <summary>
    ''' Re-runs the view resize handling, then repaints through RefreshIfVisible.
    ''' </summary>
    Private Sub HandleRefreshTick(sender As Object, e As EventArgs)
        OnViewResized()
        RefreshIfVisible()
    End Sub

    ''' <summary>
    ''' Frames LoadImageButton with HighlightLabel until there is an unsaved image, then
    ''' SaveImageButton. The frame is 6 pixels larger on every side: a 100 x 30 button at (10, 20)
    ''' gives a label at (4, 14) sized 112 x 42.
    ''' </summary>
    Private Sub PositionHighlightFrame()
        Dim dx As Integer = 6
        Dim dy As Integer = 6
        If _hasUnsavedImage = False Then
            HighlightLabel.Visible = True
            HighlightLabel.Top = LoadImageButton.Top - dy
            HighlightLabel.Left = LoadImageButton.Left - dx
            HighlightLabel.Width = LoadImageButton.Width + dx * 2
            HighlightLabel.Height = LoadImageButton.Height + dy * 2
        Else
            HighlightLabel.Visible = True
            HighlightLabel.Top = SaveImageButton.Top - dy
            HighlightLabel.Left = SaveImageButton.Left - dx
            HighlightLabel.Width = SaveImageButton.Width + dx * 2
            HighlightLabel.Height = SaveImageButton.Height + dy * 2
        End If
    End Sub

    ''' <summary>
    ''' Public entry that only calls RedrawView.
    ''' </summary>
    Public Sub RunDeferredUpdate()
        RedrawView()
    End Sub

    ''' <summary>
    ''' Has no body; HandleFormClosed calls it after auto-save is disabled and before the settings
    ''' are rewritten.
    ''' </summary>
    Private Sub ReservedCloseHook()
    End Sub

    ''' <summary>
    ''' Rebuilds _displayBitmap as a same-sized, pixel-for-pixel copy of _sourceImage drawn with
    ''' default ImageAttributes, then repaints the previews.
    ''' </summary>
    Private Sub RedrawDisplayFromSource()
        If _isAutoProcessing = False Then
            _displayBitmap = New Bitmap(_sourceImage.Width, _sourceImage.Height)
        End If
        ' Whatever _displayBitmap holds at this point is disposed before the final replacement, so
        ' no other reference to that instance may be drawn afterwards.
        _displayBitmap.Dispose()
        _displayBitmap = New Bitmap(_sourceImage.Width, _sourceImage.Height)
        Dim gr As Graphics = Graphics.FromImage(_displayBitmap)
        Dim ia As New ImageAttributes()
        Dim nr As Rectangle
        Dim nw As Single = _sourceImage.Width
        Dim nh As Single = _sourceImage.Height

        ' The Single sizes convert to Integer for the Rectangle, and the source rectangle uses the
        ' same sizes, so the copy is 1:1.
        nr = New Rectangle(0, 0, nw, nh)

        gr.DrawImage(_sourceImage, nr, 0, 0, nw, nh, GraphicsUnit.Pixel, ia)
        If WindowState = FormWindowState.Minimized = False Or _isAutoProcessing = False Then
            ResizeImagePreviews()
            Me.Refresh()
        End If

        gr.Dispose()
        RefreshIfVisible()
    End Sub

    ''' <summary>
    ''' Draws nine clusters of three soft red, green and blue spots on black into _displayBitmap.
    ''' The result is copied into _sourceImage and _backupBitmap, and _gridBitmap is built as a
    ''' white image with light-gray diagonal checks.
    ''' </summary>
    Private Sub DrawRadialPattern()
        Dim gr As Graphics = Graphics.FromImage(_displayBitmap)
        ' The black fill covers at most 1000 x 1000 pixels from the top-left corner.
        gr.FillRectangle(Brushes.Black, 0, 0, 1000, 1000)

        Dim i, j, px, py, bmpHeight, bmpWidth, d, dx1, dy1, dx2, dy2, dx3, dy3 As Integer
        Dim centerX As Integer = CInt(_displayBitmap.Width / 2)
        Dim centerY As Integer = CInt(_displayBitmap.Height / 2)

        d = 70
        Dim r As Integer = 35

        ' The three spot centres sit 35 pixels from the cluster centre at 30, 150 and 270 degrees,
        ' giving offsets (30, 18), (-30, 18) and (0, -35). Image y grows downward, so the
        ' 270-degree spot lies above the centre.
        dx1 = CInt(r * Math.Cos((30) * Math.PI * 2 / 360))
        dy1 = CInt(r * Math.Sin((30) * Math.PI * 2 / 360))
        dx2 = CInt(r * Math.Cos((150) * Math.PI * 2 / 360))
        dy2 = CInt(r * Math.Sin((150) * Math.PI * 2 / 360))
        dx3 = CInt(r * Math.Cos((270) * Math.PI * 2 / 360))
        dy3 = CInt(r * Math.Sin((270) * Math.PI * 2 / 360))

        Dim c As Color
        Dim dd As Single
        bmpWidth = _displayBitmap.Width
        bmpHeight = _displayBitmap.Height

        d = d * 1

        ' i takes -140, 0 and 140, and each column's j range is shifted by -i / 2. So i = 0 gives
        ' j = -140, 0, 140; i = 140 gives -210, -70, 70; and i = -140 gives -70, 70, 210, an
        ' offset lattice of nine clusters.
        For i = (-d * 2) - d * 0 To d * 2 - d * 0 Step d * 2
            For j = (-d * 2) - i / 2 To d * 2 - i / 2 Step d * 2
                For x = 0 To d * 2
                    For y = 0 To d * 2

                        ' dd is the distance from the spot centre scaled by 285 / 70, minus 30,
                        ' then clamped and inverted. Distance 0 gives 255; distance 35 gives 255 -
                        ' 112.5, stored as 142. Beyond distance 70 the pixel is skipped.
                        dd = CSng(Math.Sqrt((x - d) ^ 2 + (y - d) ^ 2) / d * 285 - 30)
                        If dd <= 255 Then
                            If dd < 0 Then dd = 0
                            dd = 255 - dd
                            px = dx1 + centerX + x - d + i
                            py = dy1 + centerY + y - d + j
                            If px >= 0 And px < bmpWidth And py >= 0 And py < bmpHeight Then
                                c = _displayBitmap.GetPixel(px, py)
                                ' Each spot writes only its own channel and keeps the other two,
                                ' so overlapping red, green and blue spots combine channel by
                                ' channel.
                                c = Color.FromArgb(CInt(dd), c.G, c.B)
                                _displayBitmap.SetPixel(px, py, c)
                            End If
                            px = dx2 + centerX + x - d + i
                            py = dy2 + centerY + y - d + j
                            If px >= 0 And px < bmpWidth And py >= 0 And py < bmpHeight Then
                                c = _displayBitmap.GetPixel(px, py)
                                c = Color.FromArgb(c.R, CInt(dd), c.B)
                                _displayBitmap.SetPixel(px, py, c)
                            End If
                            px = dx3 + centerX + x - d + i
                            py = dy3 + centerY + y - d + j
                            If px >= 0 And px < bmpWidth And py >= 0 And py < bmpHeight Then
                                c = _displayBitmap.GetPixel(px, py)
                                c = Color.FromArgb(c.R, c.G, CInt(dd))
                                _displayBitmap.SetPixel(px, py, c)
                            End If

                        End If
                    Next
                Next
            Next
        Next

        ' The pattern becomes both the working source image and its backup, as separate clones.
        _sourceImage = CType(_displayBitmap.Clone, Bitmap)
        _backupBitmap = CType(_displayBitmap.Clone, Bitmap)



        _gridBitmap = New Bitmap(_displayBitmap.Width, _displayBitmap.Height)
        gr.Dispose()
        gr = Graphics.FromImage(_gridBitmap)
        gr.FillRectangle(Brushes.White, 0, 0, _displayBitmap.Width, _displayBitmap.Height)
        gr.Dispose()


        For i = 0 To _displayBitmap.Width - 1
            For j = 0 To _displayBitmap.Height - 1
                ' Both diagonal coordinates are taken modulo 40, and adding _gridBitmap.Width
                ' keeps the second one non-negative. A pixel is gray when both values are above 20
                ' or both below 20, so a 20 on either stays white. For example, i = 5 and j = 10
                ' on a width of 100 give px = 15 and py = 105 mod 40 = 25, and that pixel stays
                ' white.
                px = (i + j) Mod 40
                py = (_gridBitmap.Width + -i + j) Mod 40

                If (py > 20 And px > 20) Or (py < 20 And px < 20) Then

                    _gridBitmap.SetPixel(i, j, Color.LightGray)

                End If
            Next
        Next
    End Sub
End Class
End Namespace
