' Runs a step-by-step guide for cutting an image out with a mask and laying caption text over it,
' along with the handlers for the related checkboxes and buttons. _currentStep is the shared
' state. The final-image mouse-up, the insert-text dialog and the insert-text checkbox advance it,
' and UpdateStepInstructions turns its value into a GuideLabel message and a frame drawn around
' the control to use next. Exact fit and minimal crop clear each other, and their handlers rerun
' render, preview and crop calls. The preview helpers scale _displayBitmap to MainImageBox's
' width. DrawMaskOverlay and CalculateMaskBounds map caption positions between a 256-unit space
' and RegionImage pixels.
Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders the guide for the current _currentStep. It first clears every highlight, then picks
    ''' one message and one highlight frame for the step, and ends at label 6, which writes the
    ''' message into GuideLabel. Numeric labels such as 2, 3, 4, 6, 7, 8 and 9 are GoTo targets
    ''' inside this method, not step numbers, although labels 8 and 9 sit inside the cases for steps
    ''' 8 and 9. Steps without a Case, such as 7 and 20, fall to Case Else and leave GuideLabel
    ''' empty.
    ''' </summary>
    Private Sub UpdateStepInstructions()
        ' Each highlight is a label sized to its target control, grown by margin on every side.
        ' With margin 8, a 100x30 button gets a 116x46 frame that starts 8 pixels up and to the
        ' left of the button.
        Dim margin As Integer = 8
        ' A repeat call for an unchanged step returns early, so the one-time dialogs and tab
        ' switches are not redone. The check is skipped while cropping at step 2 and in
        ' display-only mode. Step 21 always redraws and records itself, and step 1 always redraws
        ' without being recorded.
        If Settings.IsCropping = True And _currentStep = 2 Then
        Else
            If _isDisplayOnly = False Then
                ' Static local: it survives between calls for this form instance and starts at -1,
                ' which matches no step.
                Static _lastStep As Integer = -1
                If _currentStep = 21 Then
                    _lastStep = _currentStep
                ElseIf _currentStep = 1 Then
                Else
                    If _lastStep = _currentStep Then Exit Sub
                    _lastStep = _currentStep
                End If
            End If
        End If
        ' In display-only mode the tab switches made below are undone at the end by restoring this
        ' index, so only the message and the frames change.
        Dim savedTabIndex As Integer = MainTabs.SelectedIndex
        ' The Next button keeps its blink colors only in display-only mode while _blinkNextButton
        ' is set; otherwise the flag is cleared and the default colors come back.
        If _isDisplayOnly = True Then
            If _blinkNextButton = False Then
                NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
                NextButton.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            End If
        Else
            _blinkNextButton = False
            NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
            NextButton.ForeColor = System.Windows.Forms.Control.DefaultForeColor
        End If
        Dim message As String = ""
        ' Every call starts from a clean slate: all three highlight labels are hidden and the red
        ' step-2 background on ScrollPanel is removed, so only the frame chosen for this step
        ' stays visible.
        HighlightLabel.Visible = False
        LoadSaveTabHighlightLabel.Visible = False
        MaskTabHighlightLabel.Visible = False
        ScrollPanel.BackColor = System.Windows.Forms.Control.DefaultBackColor
        ' _closingAfterSave ends true for step 9 and for the step-8 branch that frames
        ' InsertTextCheckBox. Label 9 also sets it when another step jumps there, because the
        ' check just below has already cleared it in that case.
        _closingAfterSave = True
        If _currentStep <> 9 Then _closingAfterSave = False
        Select Case _currentStep
            Case 1
                With LoadSaveTabHighlightLabel
                    .Top = LoadImageButton.Top - margin
                    .Left = LoadImageButton.Left - margin
                    .Width = LoadImageButton.Width + margin * 2
                    .Height = LoadImageButton.Height + margin * 2
                    .Visible = True
                End With
                MainTabs.SelectedTab = LoadSaveTab
                message = "加工する画像を読み込みます"
                ' GoTo 6 jumps to the final label and skips every other highlight; most cases end
                ' this way.
                GoTo 6
            Case 3
                If _isDisplayOnly = True Then
                    message = "画像上の切り抜きマスク位置をドラッグして調整して下さい"
                Else
                    ' Static flag: the exact-fit question is asked at most once per form instance
                    ' for step 3, even if the step is shown again later.
                    Static _dragHintShown As Boolean = False
                    If _dragHintShown = False Then
                        _dragHintShown = True
                        If Settings.ExactFit = True Then
                            ' Yes clears ExactMatchCheckBox, which runs OnExactMatchChanged. No
                            ' jumps to label 8 and shows the text-insertion highlight and message
                            ' instead of the mask-drag hint.
                            If Settings.ShowDialogMessage("完全一致を解除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                ExactMatchCheckBox.Checked = False
                            Else
                                GoTo 8
                            End If
                        End If
                    End If
                    message = "画像上の切り抜きマスク位置をドラッグして調整して下さい"
                    If Settings.TouchPanel = True Then
                        message = "画像上の切り抜きマスク位置をドラッグしてマスクを移動して下さい"
                    End If
                End If
            Case 12
                ' Rotate and scale modes for the mask exclude each other: step 12 unchecks scale
                ' and step 14 unchecks rotate before the user ticks the other box.
                MainTabs.SelectedTab = MaskTab
                MaskScaleCheckBox.Checked = False
                message = "回転のチェックを入れて回転モードにして下さい"
                GoTo 6
            Case 13
                message = "画像上のマスク位置をドラッグしてマスクを回転して下さい"
            Case 14
                MainTabs.SelectedTab = MaskTab
                MaskRotateCheckBox.Checked = False
                message = "拡縮のチェックを入れて拡大縮小モードにして下さい"
                GoTo 6
            Case 15
                message = "画像上のマスク位置をドラッグしてマスクを拡大縮小して下さい"
            Case 4
                If _isDisplayOnly = True Then
                Else
                    ' The same once-only exact-fit question as step 3, with its own Static flag,
                    ' so answering it in step 3 does not suppress it here; No again jumps to label
                    ' 8.
                    Static _frameHintShown As Boolean = False
                    If _frameHintShown = False Then
                        _frameHintShown = True
                        If Settings.ExactFit = True Then
                            If Settings.ShowDialogMessage("完全一致を解除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                ExactMatchCheckBox.Checked = False
                            Else
                                GoTo 8
                            End If
                        End If
                    End If
                    ' Outside display-only mode, step 4 turns off both mask rotate and mask scale
                    ' before the range on CroppedImageBox is chosen.
                    MaskRotateCheckBox.Checked = False
                    MaskScaleCheckBox.Checked = False
                End If
                With HighlightLabel
                    .Top = CroppedImageBox.Top - margin
                    .Left = CroppedImageBox.Left - margin
                    .Width = CroppedImageBox.Width + margin * 2
                    .Height = CroppedImageBox.Height + margin * 2
                    .Visible = True
                End With
                message = "型で切り抜いた画像の使用する範囲をドラッグして選択して下さい"
                GoTo 6
            Case 5
                With LoadSaveTabHighlightLabel
                    .Top = SaveImageButton.Top - margin
                    .Left = SaveImageButton.Left - margin
                    .Width = SaveImageButton.Width + margin * 2
                    .Height = SaveImageButton.Height + margin * 2
                    .Visible = True
                End With
                MainTabs.SelectedTab = LoadSaveTab
                message = "完成した画像を名前を付けて保存します"
                GoTo 6
            Case 6
                With HighlightLabel
                    .Top = NextButton.Top - margin
                    .Left = NextButton.Left - margin
                    .Width = NextButton.Width + margin * 2
                    .Height = NextButton.Height + margin * 2
                    .Visible = True
                End With
                ' Step 6 is the last step: NextButton's caption is replaced and the frame points
                ' at it.
                NextButton.Text = "終了"
                message = "全工程完了しました　終了ボタンでプログラムを終了します　使い方が完全に理解できたなら、□✔ナビ点滅のチェックを外します"
                GoTo 6
            Case 2
                If _isDisplayOnly = True Then
                Else
                    ' The red ScrollPanel background is set only outside display-only mode and is
                    ' cleared at the start of every call.
                    ScrollPanel.BackColor = System.Drawing.Color.Red
                    MainTabs.SelectedTab = MaskTab
                End If
                With MaskTabHighlightLabel
                    .Top = MaskThumbnail1.Top - margin
                    .Left = MaskThumbnail1.Left - margin
                    ' The frame spans from MaskThumbnail1 to the far edge of MaskThumbnail4 plus
                    ' margins. Example: box 1 at 10, box 4 at 200 and 60 wide, margin 8 give a
                    ' width of 266.
                    .Width = MaskThumbnail4.Left - MaskThumbnail1.Left + MaskThumbnail4.Width + margin * 2
                    ' Height follows the same rule vertically. Thumbnails in one row (same Top)
                    ' give just MaskThumbnail4.Height plus 16.
                    .Height = MaskThumbnail4.Top - MaskThumbnail1.Top + MaskThumbnail4.Height + margin * 2
                    .Visible = True
                End With
                message = "切り抜きに使うマスクを選択して下さい"
                GoTo 6
            Case 8
8:              If _isDisplayOnly = True Then
                Else
                    ' With text insertion on, step 8 continues at label 9 and highlights
                    ' InsertTextButton instead of InsertTextCheckBox.
                    If Settings.InsertCaption = True Then GoTo 9
                End If
                With LoadSaveTabHighlightLabel
                    .Top = InsertTextCheckBox.Top - margin
                    .Left = InsertTextCheckBox.Left - margin
                    .Width = InsertTextCheckBox.Width + margin * 2
                    .Height = InsertTextCheckBox.Height + margin * 2
                    .Visible = True
                End With
                MainTabs.SelectedTab = LoadSaveTab
                ' This is set even in display-only mode, unlike at label 9.
                _closingAfterSave = True
                message = "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい"
                GoTo 6
            Case 9
9:              If _isDisplayOnly = True Then
                Else
                    _closingAfterSave = True
                End If
                With LoadSaveTabHighlightLabel
                    .Top = InsertTextButton.Top - margin
                    .Left = InsertTextButton.Left - margin
                    .Width = InsertTextButton.Width + margin * 2
                    .Height = InsertTextButton.Height + margin * 2
                    .Visible = True
                End With
                MainTabs.SelectedTab = LoadSaveTab
                message = "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい"
                GoTo 6
            Case 10
                ' Step 10 shares the text-drag hint at label 3 and then highlights FinalImageBox.
                GoTo 3
            Case 16
                ' Steps 16 and 23 show the rotate prompt and uncheck TextScaleCheckBox, while
                ' steps 18 and 25 uncheck TextRotateCheckBox, so text rotate and text scale stay
                ' exclusive.
                MainTabs.SelectedTab = LoadSaveTab
                TextScaleCheckBox.Checked = False
                message = "回転のチェックを入れて回転モードにして下さい"
                GoTo 6
            Case 17
                message = "画像上の位置をドラッグして挿入文字を回転して下さい"
                ' Steps 17, 19, 21, 22, 24 and 26 each set their own message and share label 4,
                ' which frames FinalImageBox.
                GoTo 4
            Case 18
                MainTabs.SelectedTab = LoadSaveTab
                TextRotateCheckBox.Checked = False
                message = "拡縮のチェックを入れて拡大縮小モードにして下さい"
                GoTo 6
            Case 19
                message = "画像上の位置をドラッグして挿入文字を拡大縮小して下さい"
                GoTo 4
            Case 11
                ' Steps 11 and 27 take the opacity hint at label 7, which falls through into the
                ' TextOpacityLabel highlight.
                GoTo 7
            Case 21
                message = "挿入する文字の位置ををドラッグして調整して下さい"
                GoTo 4
            Case 22
                message = "画像に重ねる文字の位置をドラッグして文字を移動して下さい"
                GoTo 4
            Case 23
                MainTabs.SelectedTab = LoadSaveTab
                TextScaleCheckBox.Checked = False
                message = "回転のチェックを入れて回転モードにして下さい"
                GoTo 6
            Case 24
                MainTabs.SelectedTab = LoadSaveTab
                TextScaleCheckBox.Checked = False
                message = "画像上の位置をドラッグして挿入文字を回転して下さい"
                GoTo 4
            Case 25
                MainTabs.SelectedTab = LoadSaveTab
                TextRotateCheckBox.Checked = False
                message = "拡縮のチェックを入れて拡大縮小モードにして下さい"
                GoTo 6
            Case 26
                message = "画像上の位置をドラッグして挿入文字を拡大縮小して下さい"
                GoTo 4
            Case 27
                message = "画像に重ねる挿入文字の透明度を調整して下さい"
                GoTo 7
            ' Unlisted steps reach label 6 with an empty message and no frame.
            Case Else
                GoTo 6
        End Select
        ' Reached only by steps 3, 13 and 15, which leave the Select without a GoTo; they
        ' highlight MaskOverlayBox.
        With HighlightLabel
            .Top = MaskOverlayBox.Top - margin
            .Left = MaskOverlayBox.Left - margin
            .Width = MaskOverlayBox.Width + margin * 2
            .Height = MaskOverlayBox.Height + margin * 2
            .Visible = True
        End With
        GoTo 6
3:      If _isDisplayOnly = True Then
        Else
            ' Only step 10 reaches here, and it has no message yet. If the exact-fit question is
            ' declined, label 2 is reached with the message still empty, so GuideLabel is cleared
            ' while TextOpacityLabel is framed.
            Static _textHintShown As Boolean = False
            If _textHintShown = False Then
                _textHintShown = True
                If Settings.ExactFit = True Then
                    If Settings.ShowDialogMessage("完全一致を解除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ExactMatchCheckBox.Checked = False
                    Else
                        ' Declining the exact-fit question skips the text hint and goes straight
                        ' to the TextOpacityLabel highlight.
                        GoTo 2
                    End If
                End If
            End If
            message = "画像に重ねる文字の位置をドラッグして調整して下さい"
            If Settings.TouchPanel = True Then
                message = "画像に重ねる文字の位置をドラッグして文字を移動して下さい"
            End If
        End If
4:      With HighlightLabel
            .Top = FinalImageBox.Top - margin
            .Left = FinalImageBox.Left - margin
            .Width = FinalImageBox.Width + margin * 2
            .Height = FinalImageBox.Height + margin * 2
            .Visible = True
        End With
        GoTo 6
7:      message = "画像に重ねる挿入文字の透明度を調整して下さい"
2:      With LoadSaveTabHighlightLabel
            .Top = TextOpacityLabel.Top - margin
            .Left = TextOpacityLabel.Left - margin
            .Width = TextOpacityLabel.Width + margin * 2
            .Height = TextOpacityLabel.Height + margin * 2
            .Visible = True
        End With
        ' TextOpacityLabel's frame is on LoadSaveTab, so that tab is selected; in display-only
        ' mode the end of the method switches back.
        MainTabs.SelectedTab = LoadSaveTab
6:      HighlightLabel.Refresh()
        ' The message is written even when empty, so steps that set no text blank the guide.
        GuideLabel.Text = message
        If _isDisplayOnly = True Then MainTabs.SelectedIndex = savedTabIndex
        If _isDisplayOnly = True Then
            ' In display-only mode with _blinkNextButton set, every highlight drawn above is
            ' hidden again and only the message is kept.
            If _blinkNextButton = True Then
                HighlightLabel.Visible = False
                LoadSaveTabHighlightLabel.Visible = False
                MaskTabHighlightLabel.Visible = False
                ScrollPanel.BackColor = System.Windows.Forms.Control.DefaultBackColor
            Else
                NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        Else
            _blinkNextButton = False
            NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
        End If
    End Sub
    ''' <summary>
    ''' Settings.BlinkGuide mirrors this checkbox and decides whether the guide label shows; turning
    ''' it off also removes every highlight and restores default colors.
    ''' </summary>
    Private Sub OnGuideToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuideCheckBox.CheckedChanged
        Settings.BlinkGuide = GuideCheckBox.Checked
        GuideLabel.Visible = Settings.BlinkGuide
        GuideLabel.BringToFront()                          '画像の手前のガイドラベル
        If Settings.BlinkGuide = False Then
            _blinkNextButton = False
            HighlightLabel.Visible = False
            LoadSaveTabHighlightLabel.Visible = False
            MaskTabHighlightLabel.Visible = False
            NextButton.BackColor = System.Windows.Forms.Control.DefaultBackColor
            NextButton.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            ScrollPanel.BackColor = System.Windows.Forms.Control.DefaultBackColor
        End If
    End Sub
    ''' <summary>
    ''' Scales _displayBitmap so its longer side equals MainImageBox.Width, then puts copies in
    ''' MainImageBox and MaskOverlayBox. _backupImage is scaled to the same size for
    ''' CroppedImageBox. The division yields a Double, which Visual Basic rounds to the nearest
    ''' Integer on assignment. With a 256 px box, a 1000x600 image gives 256x154 (153.6 rounded up)
    ''' and a 600x1000 image gives 154x256.
    ''' </summary>
    Private Sub ResizeImagePreviews()
        Dim imageWidth As Integer = _displayBitmap.Width
        Dim imageHeight As Integer = _displayBitmap.Height
        Dim boxSize As Integer = MainImageBox.Width
        Dim newWidth, newHeight As Integer
        If imageWidth >= imageHeight Then
            newWidth = boxSize
            newHeight = boxSize * imageHeight / imageWidth
        Else
            newWidth = boxSize * imageWidth / imageHeight
            newHeight = boxSize
        End If
        ' Each box receives its own Clone, so the working canvas can be disposed right after
        ' without affecting what is displayed.
        Dim canvas As Bitmap = New Bitmap(newWidth, newHeight)
        Dim g As System.Drawing.Graphics = Graphics.FromImage(canvas)
        g.DrawImage(_displayBitmap, 0, 0, newWidth, newHeight)
        MainImageBox.Image = canvas.Clone
        MaskOverlayBox.Image = canvas.Clone
        g.Dispose()
        canvas.Dispose()
        ' _backupImage is stretched to the size computed from _displayBitmap, so its aspect ratio
        ' is kept only when it matches that of _displayBitmap.
        canvas = New Bitmap(newWidth, newHeight)
        g = Graphics.FromImage(canvas)
        g.DrawImage(_backupImage, 0, 0, newWidth, newHeight)
        g.Dispose()
        CroppedImageBox.Image = canvas.Clone
        canvas.Dispose()
        MainImageBox.Refresh()
        MaskOverlayBox.Refresh()
        CroppedImageBox.Refresh()
    End Sub
    ''' <summary>
    ''' Uses the same scaling as ResizeImagePreviews, but CroppedImageBox shows overlay instead of
    ''' _backupImage. overlay must hold an Image at run time, since it reaches DrawImage through
    ''' late binding.
    ''' </summary>
    Private Sub ResizeImageDynamic(ByVal overlay As System.Object)
        Dim g As System.Drawing.Graphics
        Dim newWidth, newHeight As Integer
        Dim imageWidth As Integer = _displayBitmap.Width
        Dim imageHeight As Integer = _displayBitmap.Height
        Dim boxSize As Integer = MainImageBox.Width
        If imageWidth >= imageHeight Then
            newWidth = boxSize
            newHeight = boxSize * imageHeight / imageWidth
        Else
            newWidth = boxSize * imageWidth / imageHeight
            newHeight = boxSize
        End If
        Dim canvas As Bitmap = New Bitmap(newWidth, newHeight)
        g = Graphics.FromImage(canvas)
        g.DrawImage(_displayBitmap, 0, 0, newWidth, newHeight)
        MainImageBox.Image = canvas.Clone
        MaskOverlayBox.Image = canvas.Clone
        g.Dispose()
        canvas.Dispose()
        canvas = New Bitmap(newWidth, newHeight)
        g = Graphics.FromImage(canvas)
        g.DrawImage(overlay, 0, 0, newWidth, newHeight)
        g.Dispose()
        CroppedImageBox.Image = canvas.Clone
        canvas.Dispose()
        MainImageBox.Refresh()
        MaskOverlayBox.Refresh()
        CroppedImageBox.Refresh()
    End Sub
    Private Sub OnPreviewResized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShrinkButton.Click
        ResizeImagePreviews()
    End Sub
    ''' <summary>
    ''' Runs the settings-file round-trip check twice with one shared flag: first on a fixed
    ''' two-line sample, then on Settings.Word.
    ''' </summary>
    Private Sub OnVerifyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerifyButton.Click
        Dim verified As Boolean
        Dim sample As String = "########" & vbNewLine & "AAAAAA"
        _settingsFile.VerifyRoundTrip(sample, verified)
        _settingsFile.VerifyRoundTrip(Settings.Word, verified)
    End Sub
    ''' <summary>
    ''' Draws a one-pixel gray frame just outside each of the four picture boxes. DrawRectangle
    ''' covers width+1 pixels, so starting at Left-1 with width w+1 puts the right edge at Left+w. A
    ''' box at 10 that is 100 wide gets frame columns 9 and 110, both outside its pixels 10 to 109.
    ''' </summary>
    Private Sub OnFormPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim x, y, w, h As Integer
        x = MainImageBox.Left
        y = MainImageBox.Top
        w = MainImageBox.Width
        h = MainImageBox.Height
        e.Graphics.DrawRectangle(System.Drawing.Pens.Gray, x - 1, y - 1, w + 1, h + 1)
        x = MaskOverlayBox.Left
        y = MaskOverlayBox.Top
        w = MaskOverlayBox.Width
        h = MaskOverlayBox.Height
        e.Graphics.DrawRectangle(System.Drawing.Pens.Gray, x - 1, y - 1, w + 1, h + 1)
        x = CroppedImageBox.Left
        y = CroppedImageBox.Top
        w = CroppedImageBox.Width
        h = CroppedImageBox.Height
        e.Graphics.DrawRectangle(System.Drawing.Pens.Gray, x - 1, y - 1, w + 1, h + 1)
        x = FinalImageBox.Left
        y = FinalImageBox.Top
        w = FinalImageBox.Width
        h = FinalImageBox.Height
        e.Graphics.DrawRectangle(System.Drawing.Pens.Gray, x - 1, y - 1, w + 1, h + 1)
    End Sub
    ''' <summary>
    ''' Keeps the setting and the menu item in step; the menu item is written only when it differs.
    ''' </summary>
    Private Sub OnExactMatchChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExactMatchCheckBox.CheckedChanged
        Settings.ExactFit = ExactMatchCheckBox.Checked
        If Settings.ExactFit <> ExactMatchMenuItem.Checked Then ExactMatchMenuItem.Checked = Settings.ExactFit
        ' The notice and the reset of mask rotate and scale happen only for user changes, not
        ' while settings are being loaded.
        If _isLoading = False Then
            If Settings.ExactFit = True Then
                Settings.ShowDialogMessage("画像とマスクをぴったりに合わせるので回転拡大縮小をキャンセルします")
                MaskRotateCheckBox.Checked = False
                MaskScaleCheckBox.Checked = False
            End If
        End If
        ' During automatic processing only the setting, the menu item and the mask mode boxes
        ' change; nothing is recomputed or redrawn.
        If _isAutoProcessing = True Then Exit Sub
        ' Turning exact fit on recomputes layout, selection, preview and crop. CalculateMaskBounds
        ' then puts the caption back to angle 0 at its centered start position.
        If Settings.ExactFit = True Then
            Call ComputeCanvasLayout()
            Call ComputeSelectionRect()
            Call UpdatePreview()
            Call ApplyCrop()
            Call CalculateMaskBounds()
            ' Exact fit also turns off minimal crop (MinimalCropCheckBox); OnMinimalCropChanged clears
            ' this box the other way round, so the two never stay on together.
            If Settings.MinimalCrop = True Then MinimalCropCheckBox.Checked = False
            If Settings.TextWatermark = True Then TextWatermarkCheckBox.Checked = False
            ' Red text on yellow marks exact fit as active; turning it off restores the default
            ' colors.
            ExactMatchCheckBox.ForeColor = System.Drawing.Color.Red
            ExactMatchCheckBox.BackColor = System.Drawing.Color.Yellow
        Else
            ExactMatchCheckBox.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            ExactMatchCheckBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
        End If
        ' Both branches end by redrawing overlays, preview, labels and the scaled previews.
        Call RenderOverlays()
        Call UpdatePreview()
        Call RefreshLabels()
        ResizeImagePreviews()
    End Sub
    ''' <summary>
    ''' A right-button release with the same press and release coordinates opens TextContextMenu and
    ''' stops there. Any other release hides the menu and, when a caption is inserted, redraws and
    ''' advances the guide step.
    ''' </summary>
    Private Sub OnFinalImageMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FinalImageBox.MouseUp
        SkipFontFit = False
        If _mouseDownX = _lastMouseX And _mouseDownY = _lastMouseY And _isRightButton = True Then
            '動いていない
            TextContextMenu.Visible = True
            Exit Sub
        End If
        TextContextMenu.Visible = False
        ' Without caption insertion nothing is redrawn and the step does not change.
        If Settings.InsertCaption = False Then Exit Sub
        _lastActionTime = Now
        IsSelecting = False
        _needsRedraw = True
        _needsRedraw = True
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        Call RefreshLabels()
        ' Guide steps after a drag: 10 goes to 11, or 16 with TouchPanel set; 17 to 18; 19 to 11; 22 to
        ' 27, or 23 with TouchPanel set; 24 to 25; 26 stays.
        If Settings.InsertCaption = True Then
            If _currentStep = 10 Then
                If Settings.TouchPanel = False Then
                    _currentStep = 11
                Else
                    _currentStep = 16
                End If
            ElseIf _currentStep = 17 Then
                _currentStep = 18
            ElseIf _currentStep = 19 Then
                _currentStep = 11
            ElseIf _currentStep = 22 Then
                If Settings.TouchPanel = False Then
                    _currentStep = 27
                Else
                    _currentStep = 23
                End If
            ElseIf _currentStep = 24 Then
                _currentStep = 25
            ElseIf _currentStep = 26 Then
            End If
        Else
            _currentStep = 5
        End If
        Call HideGuideHighlights()
        Call RenderRotation()
        FinalImageBox.Refresh()
    End Sub
    ''' <summary>
    ''' Opens InsertTextForm modally to edit the caption text, then redraws. The guide step advances
    ''' only from steps 7, 8 or 9: to 10 when caption insertion is on, otherwise to 5. From any
    ''' other step, the guide text shown before the dialog is put back.
    ''' </summary>
    Private Sub OnInsertTextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertTextButton.Click
        Dim previousText As String = GuideLabel.Text
        GuideLabel.Text = "挿入文字の設定をします"
        ' TopMost is dropped while the dialog is open and restored by the RestoreTopMost call
        ' after it. The two calls must stay paired, because RestoreTopMost copies back what
        ' SuspendTopMost saved.
        Call SuspendTopMost()
        Settings.ShowMessage = False
        _isTextDialogOpen = True
        _closingAfterSave = False
        Dim textForm As InsertTextForm
        textForm = New InsertTextForm
        ' The text is copied into the dialog and back out after it closes; ShowDialog blocks, so
        ' _isTextDialogOpen is true only while the dialog is open.
        textForm.InsertTextBox.Text = InsertTextBox.Text.Clone
        ' The grid background is shown only when CheckerboardCheckBox is checked.
        If CheckerboardCheckBox.Checked = True Then textForm.PreviewBox.BackgroundImage = _gridBitmap.Clone
        Settings.CaptionFont = Settings.CaptionFont
        textForm.ShowDialog()
        InsertTextBox.Text = textForm.InsertTextBox.Text.Clone
        textForm.Dispose()
        _isTextDialogOpen = False
        _needsRedraw = True
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        Call RefreshLabels()
        FinalImageBox.Refresh()
        Settings.ShowMessage = False
        Call RestoreTopMost()
        ' The empty cases let steps 7, 8 and 9 fall through to the step change below.
        Select Case _currentStep
            Case 7
            Case 9
            Case 8
            Case Else
                GuideLabel.Text = previousText
                GuideLabel.Refresh()
                Exit Sub
        End Select
        If Settings.InsertCaption = True Then
            _currentStep = 10
        Else
            _currentStep = 5
        End If
        Call HideGuideHighlights()
    End Sub
    ''' <summary>
    ''' OnInsertTextClick and OnCreateMaskClick call this before opening their dialogs, each paired
    ''' with a later RestoreTopMost.
    ''' </summary>
    Public Sub SuspendTopMost()
        ' The pinned state is copied before the early exits, so RestoreTopMost copies back the
        ' same value even while loading. TopMost changes only when not loading and _startupDone is
        ' set.
        _savedKeepOnTop = _keepOnTop
        If _isLoading = True Then Exit Sub
        If _startupDone = False Then Exit Sub
        TopMost = False
    End Sub
    ''' <summary>
    ''' TopMost is restored from the saved copy, not from its own old value, so any change to
    ''' _keepOnTop made while suspended is undone here.
    ''' </summary>
    Public Sub RestoreTopMost()
        _keepOnTop = _savedKeepOnTop
        If _isLoading = True Then Exit Sub
        If _startupDone = False Then Exit Sub
        TopMost = _keepOnTop
    End Sub
    ''' <summary>
    ''' Draws Settings.CaptionOverlay straight into RegionImage, because Graphics.FromImage writes
    ''' into that bitmap itself. The mask corners are mapped from the 256-unit space into
    ''' RegionImage pixels first. Nothing happens while caption insertion is off.
    ''' </summary>
    Private Sub DrawMaskOverlay() '完全一致
        If Settings.InsertCaption = False Then Exit Sub
        Dim boxY As Integer = Settings.CropTop
        Dim bicubic As Boolean = True 'バイ三次補間 F False B True
        '三次補間時の補間領域
        Dim srcWidth As Integer
        Dim srcHeight As Integer
        Dim sizeX, sizeY As Single
        Dim sizeX2, sizeY2, maskX1, maskX2 As Single
        Dim maskX3, maskX4, maskY1, maskY2 As Single
        Dim maskY3, maskY4 As Single
        Dim wide As Boolean = False '長い辺を基準にする
        ' The longer side of RegionImage is the one fitted to the box; a square counts as wide.
        If RegionImage.Width >= RegionImage.Height Then wide = True
        Dim scale As Single
        ' scale maps FinalImageBox pixels onto a 256-unit space; a 256 px wide FinalImageBox
        ' gives 1.
        scale = 256 / FinalImageBox.Width
        '補間前の大きさ
        srcWidth = RegionImage.Width
        srcHeight = RegionImage.Height
        Dim typeX, typeY As Object
        typeX = MaskOverlayBox.Width / 2 * scale   '補間後の型の大きさx
        typeY = MaskOverlayBox.Height / 2 * scale  '補間後の型の大きさy
        Dim typeX2 As Object = typeX
        Dim typeY2 As Object = typeY
        If wide = True Then
            '幅が長い・正方形
            sizeX = typeX
            sizeY = typeY
            sizeX2 = typeX2
            sizeY2 = typeY2
            '拡大率を求める
            sizeX = sizeX * srcWidth / MaskOverlayBox.Width / scale
            sizeY = sizeY * srcWidth / MaskOverlayBox.Width / scale
            sizeX2 = sizeX2 * srcWidth / MaskOverlayBox.Width / scale
            sizeY2 = sizeY2 * srcWidth / MaskOverlayBox.Width / scale
            sizeY = sizeY - (srcWidth - srcHeight) / 2
            'マスク座標
            maskX1 = _cornerX1 * srcWidth / MaskOverlayBox.Width / scale
            maskX2 = _cornerX2 * srcWidth / MaskOverlayBox.Width / scale
            maskX3 = _cornerX3 * srcWidth / MaskOverlayBox.Width / scale
            maskX4 = _cornerX4 * srcWidth / MaskOverlayBox.Width / scale
            maskY1 = _cornerY1 * srcWidth / MaskOverlayBox.Width / scale - (srcWidth - srcHeight) / 2
            maskY2 = _cornerY2 * srcWidth / MaskOverlayBox.Width / scale - (srcWidth - srcHeight) / 2
            maskY3 = _cornerY3 * srcWidth / MaskOverlayBox.Width / scale - (srcWidth - srcHeight) / 2
            maskY4 = _cornerY4 * srcWidth / MaskOverlayBox.Width / scale - (srcWidth - srcHeight) / 2
        Else
            '長方形
            sizeX = typeX
            sizeY = typeY
            sizeX2 = typeX2
            sizeY2 = typeY2
            '拡大率を求める
            sizeX = sizeX * srcHeight / MaskOverlayBox.Height / scale
            sizeY = sizeY * srcHeight / MaskOverlayBox.Height / scale
            sizeX2 = sizeX2 * srcHeight / MaskOverlayBox.Height / scale
            sizeY2 = sizeY2 * srcHeight / MaskOverlayBox.Height / scale
            sizeX = sizeX - (srcHeight - srcWidth) / 2
            'マスク座標
            maskX1 = _cornerX1 * srcHeight / MaskOverlayBox.Height / scale - (srcHeight - srcWidth) / 2
            maskX2 = _cornerX2 * srcHeight / MaskOverlayBox.Height / scale - (srcHeight - srcWidth) / 2
            maskX3 = _cornerX3 * srcHeight / MaskOverlayBox.Height / scale - (srcHeight - srcWidth) / 2
            maskX4 = _cornerX4 * srcHeight / MaskOverlayBox.Height / scale - (srcHeight - srcWidth) / 2
            maskY1 = _cornerY1 * srcHeight / MaskOverlayBox.Height / scale
            maskY2 = _cornerY2 * srcHeight / MaskOverlayBox.Height / scale
            maskY3 = _cornerY3 * srcHeight / MaskOverlayBox.Height / scale
            maskY4 = _cornerY4 * srcHeight / MaskOverlayBox.Height / scale
        End If
        Dim g As Graphics = Graphics.FromImage(RegionImage)
        Dim point1, point2, point3, point4 As Point
        ' New Point rounds the Single coordinates to whole pixels.
        point1 = New Point(maskX1 - 0, maskY1 - 0)
        point2 = New Point(maskX2 - 0, maskY2 - 0)
        point3 = New Point(maskX3 - 0, maskY3 - 0)
        point4 = New Point(maskX4 - 0, maskY4 - 0)
        ' With three points, DrawImage takes them as the destination's upper-left, upper-right and
        ' lower-left corners. Corners 1 to 3 therefore set the parallelogram the caption is drawn
        ' into, including any rotation and scaling.
        Dim destPoints As Point() = {point1, point2, point3}
        g.DrawImage(Settings.CaptionOverlay, destPoints)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Redraws the caption into RegionImage and shows that same bitmap object in FinalImageBox, not
    ''' a copy.
    ''' </summary>
    Private Sub OnOverlayRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInButton.Click
        DrawMaskOverlay()
        FinalImageBox.Image = RegionImage
        FinalImageBox.Refresh()
    End Sub
    ''' <summary>
    ''' Turning caption insertion on moves the guide to step 9 and redraws it, unless the guide is
    ''' already at step 5. Turning it off leaves the step unchanged.
    ''' </summary>
    Private Sub OnInsertTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertTextCheckBox.CheckedChanged
        Settings.InsertCaption = InsertTextCheckBox.Checked
        _needsRedraw = True
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        Call RefreshLabels()
        FinalImageBox.Refresh()
        If Settings.InsertCaption = True Then
            If _currentStep = 5 Then
                Exit Sub
            End If
            _currentStep = 9
            Call HideGuideHighlights()
            Call UpdateStepInstructions()
        End If
    End Sub
    ''' <summary>
    ''' Recenters the caption by resetting its placement through CalculateMaskBounds, then redraws.
    ''' It is wired to both the button and the menu item.
    ''' </summary>
    Private Sub OnCenterTextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterTextButton.Click, CenterTextMenuItem.Click
        Call CalculateMaskBounds()
        _needsRedraw = True
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        Call RefreshLabels()
        FinalImageBox.Refresh()
    End Sub
    ''' <summary>
    ''' Resets the caption to angle 0 in the 256-unit space. Both centers end equal to half the box
    ''' on the longer side. The matching radius keeps the shorter side's half-extent after fitting
    ''' the image into the box.
    ''' </summary>
    Public Sub CalculateMaskBounds()
        Dim imageWidth, imageHeight As Integer
        imageWidth = RegionImage.Width
        imageHeight = RegionImage.Height
        Dim scale As Single
        ' scale comes from FinalImageBox.Width while the extents come from MaskOverlayBox, as in
        ' DrawMaskOverlay.
        scale = 256 / FinalImageBox.Width
        Settings.CaptionAngle = 0              '画像の回転
        Settings.CaptionCenterX = MaskOverlayBox.Width / 2 * scale      '型x
        Settings.CaptionCenterY = MaskOverlayBox.Height / 2 * scale     '型y
        Settings.CaptionRadiusX = MaskOverlayBox.Width / 2 * scale     'マスク初期位置x
        Settings.CaptionRadiusY = MaskOverlayBox.Height / 2 * scale     'マスク初期位置y
        ' The longer image side gets half the box times scale; the shorter side is shrunk by the
        ' aspect ratio and kept in CaptionRadiusX or CaptionRadiusY.
        If imageWidth >= imageHeight Then
            Settings.CaptionCenterX = MaskOverlayBox.Width / 2 * scale      '型x
            Settings.CaptionCenterY = MaskOverlayBox.Height / 2 * scale * (imageHeight / imageWidth)     '型y
            Settings.CaptionRadiusX = Settings.CaptionCenterX
            Settings.CaptionRadiusY = Settings.CaptionCenterY
            ' (CaptionCenterX - CaptionCenterY) / 2 * 2 adds back the whole gap, so CaptionCenterY ends equal to
            ' CaptionCenterX. Example: 256 px boxes and a 1000x600 image give CaptionCenterX 128 and CaptionCenterY
            ' 76.8; 76.8 is kept in CaptionRadiusY, then CaptionCenterY becomes 128.
            Settings.CaptionCenterY = Settings.CaptionCenterY + (Settings.CaptionCenterX - Settings.CaptionCenterY) / 2 * 2 'マスク初期位置y
        Else
            ' Tall images swap the roles. A 600x1000 image with 256 px boxes gives CaptionCenterX
            ' 76.8, which is kept in CaptionRadiusX; CaptionCenterX then rises to 128.
            Settings.CaptionCenterX = MaskOverlayBox.Height / 2 * scale * (imageWidth / imageHeight)      '型x
            Settings.CaptionCenterY = MaskOverlayBox.Width / 2 * scale     '型y
            Settings.CaptionRadiusX = Settings.CaptionCenterX
            Settings.CaptionRadiusY = Settings.CaptionCenterY
            Settings.CaptionCenterX = Settings.CaptionCenterX + (Settings.CaptionCenterY - Settings.CaptionCenterX) / 2 * 2 'マスク初期位置x
        End If
    End Sub
    '市松
    Private Sub OnOverwriteChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverwriteCheckBox.CheckedChanged
        Settings.OverwriteSave = OverwriteCheckBox.Checked
    End Sub
    Private Sub OnShrinkOnLoadChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShrinkOnLoadCheckBox.CheckedChanged
        Settings.ShrinkOnLoad = ShrinkOnLoadCheckBox.Checked
        ShrinkOnLoadMenuItem.Checked = Settings.ShrinkOnLoad
    End Sub
    ''' <summary>
    ''' Stores the setting and syncs the menu item. When the user turns minimal crop on while coarse
    ''' drag is on, it offers to clear RoughDragCheckBox.
    ''' </summary>
    Private Sub OnMinimalCropChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinimalCropCheckBox.CheckedChanged
        Settings.MinimalCrop = MinimalCropCheckBox.Checked
        MinimalCropMenuItem.Checked = Settings.MinimalCrop
        If _isLoading = False Then
            If Settings.MinimalCrop = True Then
                'おおまかドラッグチェックを外すと最小切抜きの時に精度が上がるから警告
                If Settings.CoarseDrag = True Then
                    If Settings.ShowDialogMessage("最小切抜の際に切抜精度が粗くて余白が大きくなるので" & vbNewLine & "「□ドラッグ粗く」 を解除しますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        RoughDragCheckBox.Checked = False
                    End If
                End If
            End If
        End If
        ' Turning minimal crop on clears exact fit, keeping the two modes exclusive.
        If Settings.MinimalCrop = True Then
            If Settings.ExactFit = True Then ExactMatchCheckBox.Checked = False
            ' Clamp and render run in this order twice, so the second clamp and the crop work from
            ' the overlay rendered after the first clamp.
            Call ClampSelection()
            Call RenderOverlays()
            Call ClampSelection()
            Call ApplyCrop()
            Call RenderOverlays()
            Call UpdatePreview()
            Call RefreshLabels()
            ResizeImagePreviews()
            ' A yellow background with blue text marks minimal crop as active.
            MinimalCropCheckBox.BackColor = Color.Yellow
            MinimalCropCheckBox.ForeColor = Color.Blue
        Else
            MinimalCropCheckBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
            MinimalCropCheckBox.ForeColor = System.Windows.Forms.Control.DefaultForeColor
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds _displayBitmap with or without the mirror and snapshots it into _sourceImage. It
    ''' then redraws twice and shows a full-size clone in MainImageBox, not the scaled preview that
    ''' ResizeImagePreviews makes.
    ''' </summary>
    Private Sub OnFlipOriginalChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlipOriginalCheckBox.CheckedChanged
        Settings.FlipSource = FlipOriginalCheckBox.Checked
        FlipOriginalMenuItem.Checked = Settings.FlipSource
        Call ApplyFlip()
        _sourceImage = _displayBitmap.Clone                  '画像の当て直しで使う
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        Call RenderOverlays()
        Call UpdatePreview()
        Call ApplyCrop()
        MainImageBox.Image = _displayBitmap.Clone
    End Sub
    Private Sub ApplyFlip()
        ' Always rebuilt from _backupBitmap, so turning the flip off returns the unflipped picture
        ' instead of flipping again. Every reader of the old _displayBitmap takes a clone of it, so
        ' it is disposed here.
        _displayBitmap.Dispose()
        _displayBitmap = New Bitmap(_backupBitmap.Width, _backupBitmap.Height)
        Dim g As System.Drawing.Graphics = Graphics.FromImage(_displayBitmap)
        If Settings.FlipSource = False Then
            g.DrawImage(_backupBitmap, 0, 0, _backupBitmap.Width, _backupBitmap.Height)
        Else
            ' The points are the destination's upper-left, upper-right and lower-left corners.
            ' Putting the right edge first mirrors the image left to right.
            Dim bottomRight, topRight, topLeft As System.Drawing.Point
            Dim flipWidth, flipHeight As Integer
            ' Assigning Width - 0.1 to an Integer rounds it back up, so a 640 px source gives a
            ' flipWidth of 640.
            flipWidth = _backupBitmap.Width - 0 - 0.1
            flipHeight = _backupBitmap.Height
            topRight = New Point(flipWidth, 0)
            topLeft = New Point(0, 0)
            bottomRight = New Point(flipWidth, flipHeight)
            Dim destPoints As Point() = {topRight, topLeft, bottomRight}
            g.DrawImage(_backupBitmap, destPoints)
        End If
        g.Dispose()
    End Sub
    ''' <summary>
    ''' If the mask folder holds 7 or more files of any kind, the user may delete files one at a
    ''' time before the mask editor opens. Cancel in the file dialog, or No to a deletion, goes
    ''' straight to the editor; each confirmed deletion returns to the file dialog.
    ''' </summary>
    Private Sub OnCreateMaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateMaskButton.Click
        Call SuspendTopMost()
        Dim files As String()
        files = System.IO.Directory.GetFiles(MaskImageFolder)  'MaskImageFolder=マスク画像のあるフォルダ
        If files.Length >= 7 Then
            Dim prompt As String
            prompt = "マスク画像をいくつか削除しますか"
            If Settings.ShowDialogMessage(prompt, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
SelectFile:     DeleteMaskDialog.InitialDirectory = MaskImageFolder
                If DeleteMaskDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then GoTo ShowEditor
                Dim fileName As String
                fileName = DeleteMaskDialog.FileName
                prompt = fileName & "を削除しますか"
                If Settings.ShowDialogMessage(prompt, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Kill deletes the file directly, without the recycle bin.
                    Kill(fileName)
                    GoTo SelectFile
                End If
            End If
        End If
' The editor runs with this form hidden; afterwards materials are reloaded, ShapeIndex is reset to 0
' and the guide checkbox is re-synced with Settings.BlinkGuide.
ShowEditor: Me.Hide()
        Dim editor As MaskEditorForm
        editor = New MaskEditorForm
        ' ShowDialog blocks, so the reload and reset below run only after the editor has closed.
        editor.ShowDialog()
        editor.Close()
        Me.Show()
        Call LoadMaterialImages()
        Settings.ShapeIndex = 0
        Call LoadSelectedMask()
        GuideCheckBox.Checked = Settings.BlinkGuide
        Call RestoreTopMost()
    End Sub
    ''' <summary>
    ''' Looks for the help file first through FindDataFile. If that path does not exist, it tries a
    ''' folder under Application.StartupPath, and if that is missing too, asks FindDataFile again.
    ''' The first path that exists is opened with its associated program, and a message is shown
    ''' when none exists.
    ''' </summary>
    Private Sub OnHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowHelpButton.Click
        Dim found As Boolean
        Dim helpPath As String
        Dim fileName As String
        fileName = "即切抜Win11.chm"
        helpPath = FindDataFile(fileName, found)
        If System.IO.File.Exists(helpPath) = True Then
            System.Diagnostics.Process.Start(helpPath)
        Else
            helpPath = Application.StartupPath & "\説明書\" & fileName
            If System.IO.File.Exists(helpPath) = False Then helpPath = FindDataFile(fileName, found)
            If System.IO.File.Exists(helpPath) = True Then
                System.Diagnostics.Process.Start(helpPath)
            Else
                Call Settings.ShowDialogMessage("ヘルプが見つかりません")
            End If
        End If
    End Sub
End Class
End Namespace
