' Handles painting and mouse input for two preview boxes: the crop box, where a press picks one of
' eight crop handles from where it falls around the crop centre, and the final-image box, where
' the caption area is moved, resized or rotated by dragging. Both boxes convert between box pixels
' and a 256-unit space by the factor 256 over the box width. In the crop box, mouse-down records
' the press point and picks a handle, and mouse-up applies the crop and advances _currentStep. In
' the final box, mouse-down chooses a drag mode and mouse-move updates the caption settings.
' Checkbox, menu and radio handlers copy control state into Settings and then rerun overlay,
' preview and crop rendering unless _isAutoProcessing is set. While ExactFit, MinimalCrop or
' TextWatermark is on, the crop box paints only a mode caption and a left press there offers to
' cancel the mode.
Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

    Private Sub OnCroppedImagePaint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles CroppedImageBox.Paint
        '見切れ等描画
        Dim zoomscl As Single = 256 / CroppedImageBox.Width
        ' When painting is disabled the handler draws nothing, not even the frame or the crop
        ' rectangle.
        If _isPaintEnabled = False Then Exit Sub
        ' In any of the three modes the caption replaces all crop drawing and the handler returns
        ' early. If several flags are set, MinimalCrop's caption wins, then TextWatermark's, then
        ' ExactFit's.
        If Settings.ExactFit Or Settings.MinimalCrop Or Settings.TextWatermark Then
            Dim fontsize As Single = 16
            Dim sf As Font = New Font(Control.DefaultFont.Name, fontsize, FontStyle.Bold)
            Dim drawStr As String = "□ 完全一致"
            If Settings.MinimalCrop Then
                drawStr = "□ 最小切抜"
            ElseIf Settings.TextWatermark Then
                drawStr = "□ 文字透かし"
            End If
            Dim size As SizeF = e.Graphics.MeasureString(drawStr, sf)
            ' The font is rescaled so the caption spans 80% of MaskOverlayBox's width. Example: a
            ' caption 100 pixels wide at 16 points in a 300-pixel box gives 38.4 points.
            fontsize = fontsize / size.Width * 0.8 * MaskOverlayBox.Width
            sf.Dispose()
            sf = New Font(Control.DefaultFont.Name, fontsize, FontStyle.Bold)
            size = e.Graphics.MeasureString(drawStr, sf)
            ' x and y centre the rescaled caption within MaskOverlayBox's size, and the result is
            ' rounded into Integer.
            Dim x As Integer = (MaskOverlayBox.Width - size.Width) / 2
            Dim y As Integer = (MaskOverlayBox.Height - size.Height) / 2
            Dim outer_color As Brush = Brushes.Yellow
            Dim bodercolor As Brush = Brushes.Red
            If Settings.MinimalCrop Then
                bodercolor = Brushes.Blue
            ElseIf Settings.TextWatermark Then
                bodercolor = Brushes.DarkBlue
            End If
            ' The eight yellow copies, offset one and two pixels up, down, left and right, form a
            ' halo. The caption body is drawn last on top at the exact origin, red for ExactFit,
            ' blue for MinimalCrop and dark blue for TextWatermark.
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 2, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 2, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 2)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 2)
            e.Graphics.DrawString(drawStr, sf, bodercolor, x, y)
            sf.Dispose()

            ' The regular-weight tick is drawn at the same origin over the leading □, so the box
            ' shows as ticked. Its outline is blue for MinimalCrop and red otherwise.
            sf = New Font(Control.DefaultFont.Name, fontsize)
            outer_color = Brushes.Red
            If Settings.MinimalCrop Then
                outer_color = Brushes.Blue
            End If
            drawStr = "✔"
            ' The tick gets the same halo treatment at one-pixel offsets only, with the white tick
            ' drawn last on top.
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 1)
            e.Graphics.DrawString(drawStr, sf, Brushes.White, x, y)
            sf.Dispose()

            Exit Sub
        End If

        ' The frame shows where _displayBitmap sits when fitted, aspect kept, into a _baseWidth by
        ' _baseHeight area. The longer side fills the area and the shorter side is centred.
        ' Example with a 256 by 256 base: a 400 by 200 bitmap gives PoriY1 128 - 64 = 64 and
        ' PoriY2 128 + 64 - 1 = 191, across the full width 0 to 255.
        Dim oW As Integer = _displayBitmap.Width
        Dim oH As Integer = _displayBitmap.Height
        Dim PoriX1, PoriY1, drawW, PoriX2, PoriY2 As Integer
        If oW > oH Then '長方形(横)　縮小時
            PoriX1 = 0
            PoriX2 = _baseWidth - 1
            drawW = oW - oH
            PoriY1 = (_baseHeight / 2) - ((oH / 2) * _baseHeight / oW)
            PoriY2 = (_baseHeight / 2) + ((oH / 2) * _baseHeight / oW) - 1
        ElseIf oW < oH Then
            PoriX1 = (_baseWidth / 2) - ((oW / 2) * _baseWidth / oH)
            PoriX2 = (_baseWidth / 2) + ((oW / 2) * _baseWidth / oH) - 1
            drawW = oW - oH
            PoriY1 = 0
            PoriY2 = _baseHeight - 1
        ElseIf oW = oH Then
            PoriX1 = 0
            PoriX2 = _baseWidth - 1
            PoriY1 = 0
            PoriY2 = _baseHeight - 1
        End If
        ' The frame corners are then moved from base units to box pixels. With a 512-pixel box, 64
        ' and 191 become 128 and 382.
        PoriX1 = PoriX1 / zoomscl
        PoriX2 = PoriX2 / zoomscl
        PoriY1 = PoriY1 / zoomscl
        PoriY2 = PoriY2 / zoomscl
        e.Graphics.DrawRectangle(Pens.Black, PoriX1, PoriY1, PoriX2 - PoriX1, PoriY2 - PoriY1)

        Dim x1, x2, y1, y2 As Integer
        ' Crop edges go to box pixels the same way and are then clamped to the box, so a crop
        ' reaching past the box still draws a rectangle inside it.
        x2 = Settings.CropRight / zoomscl
        x1 = Settings.CropLeft / zoomscl
        y1 = Settings.CropTop / zoomscl
        y2 = Settings.CropBottom / zoomscl
        If x2 >= CroppedImageBox.Width Then x2 = CroppedImageBox.Width
        If x1 <= 0 Then x1 = 0
        If y1 <= 0 Then y1 = 0
        If y2 >= CroppedImageBox.Height Then y2 = CroppedImageBox.Height
        ' The black outline sits just inside the crop edges and the white one a pixel further out.
        e.Graphics.DrawRectangle(Pens.Black, x1, y1, x2 - x1 - 1, y2 - y1 - 1)
        e.Graphics.DrawRectangle(Pens.White, x1 - 1, y1 - 1, x2 - x1 + 2 - 1, y2 - y1 + 2 - 1)

        Dim dx, dy As Integer
        ' A _cropHandle of 0 means no handle, so no dot is drawn. Otherwise the dot marks the
        ' grabbed edge midpoint or corner, measured from the clamped crop edges.
        If _cropHandle <> 0 Then
            Dim cx As Integer = (x2 + x1) / 2
            Dim cy As Integer = (y1 + y2) / 2
            ' These handle numbers match OnCroppedImageMouseDown: 1 top-left, 2 top-right, 3
            ' bottom-left, 4 bottom-right, 5 top, 6 bottom, 7 left, 8 right.
            Select Case _cropHandle
                Case 5
                    dx = cx
                    dy = y1
                Case 6
                    dx = cx
                    dy = y2
                Case 7
                    dx = x1
                    dy = cy
                Case 8
                    dx = x2
                    dy = cy
                Case 1
                    dx = x1
                    dy = y1
                Case 3
                    dx = x1
                    dy = y2
                Case 2
                    dx = x2
                    dy = y1
                Case 4
                    dx = x2
                    dy = y2
            End Select
            ' A 3-pixel white ring with a 1-pixel black ring on top gives a two-tone dot of radius
            ' 3 around the handle point. The pen is created on each paint and disposed right
            ' after.
            Dim ring As New Pen(Color.White, 3)
            e.Graphics.DrawEllipse(ring, dx - 3, dy - 3, 6, 6)
            ring.Dispose()
            e.Graphics.DrawEllipse(Pens.Black, dx - 3, dy - 3, 6, 6)
        End If
    End Sub

    Private Sub OnCroppedImageMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CroppedImageBox.MouseDown
        ' Each mode branch handles only left presses, so a right press in any mode falls through
        ' to the Else branch and is treated as a normal crop press. Answering No to a dialog
        ' leaves the mode on and does nothing further.
        If Settings.ExactFit AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            '完全一致中なら解除
            Dim stringDialog As String = "完全一致状態を解除しますか"
            If Settings.ShowDialogMessage(stringDialog, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Refresh paints the tab switch at once, and the switch then stays in view for a
                ' second. Sleep blocks the UI thread, so the form does not respond during that
                ' pause.
                MainTabs.SelectedTab = MaskTab
                MaskTab.Refresh()
                Threading.Thread.Sleep(1000)
                ' The setting is cleared before the checkbox, so any CheckedChanged handler on the
                ' checkbox runs with ExactFit already False.
                Settings.ExactFit = False
                ExactMatchCheckBox.Checked = False
                TextWatermarkCheckBox.Checked = False
                Exit Sub
            End If
        ElseIf Settings.MinimalCrop AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            '最小切抜中なら確認
            Dim stringDialog As String = "_最小切抜状態を解除しますか"
            If Settings.ShowDialogMessage(stringDialog, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                MainTabs.SelectedTab = SettingsTab
                SettingsTab.Refresh()
                Threading.Thread.Sleep(1000)

                Settings.MinimalCrop = False
                MinimalCropCheckBox.Checked = False
                TextWatermarkCheckBox.Checked = False
                Exit Sub
            End If
        ElseIf Settings.TextWatermark AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Dim stringDialog As String = "透かし合成状態を解除しますか"
            If Settings.ShowDialogMessage(stringDialog, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                MainTabs.SelectedTab = SettingsTab
                SettingsTab.Refresh()
                Threading.Thread.Sleep(1000)
                ' Here the checkbox is cleared before the setting, the reverse of the order in the
                ' other two branches.
                TextWatermarkCheckBox.Checked = False
                Settings.TextWatermark = False
                Exit Sub
            End If
        Else

            ' SkipFontFit stays True until OnCroppedImageMouseUp clears it. In MinimalCrop mode
            ' that handler returns before clearing it.
            SkipFontFit = True
            ' On release, the press point is compared with _lastMouseX/_lastMouseY, which
            ' OnCroppedImageMouseMove records on every move over this box.
            _mouseDownX = e.X
            _mouseDownY = e.Y
            ' Any open crop menu is hidden on each new press. OnCroppedImageMouseUp shows it again
            ' only for a right click that did not move.
            CropContextMenu.Visible = False

            ' A right press chooses no handle, and _cropHandle keeps its previous value.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                _isRightButton = True
                Exit Sub
            Else
                _isRightButton = False
            End If

            ' The press point is moved into the 256-unit space so it can be compared directly with
            ' the Crop settings.
            Dim zoomscl As Single = 256 / CroppedImageBox.Width
            Dim mx As Integer = e.X * zoomscl
            Dim my As Integer = e.Y * zoomscl
            ' posi_x1 and posi_y1 give the side of the box centre the press is on (+1 right or
            ' below, -1 left or above, 0 on the centre). posi_x2 and posi_y2 give the distance
            ' from the centre in 256-space units. CropRight and CropBottom are averaged with CropLeft
            ' and CropTop, so the code treats them as the right and bottom edges.
            Dim posi_x1 As Integer = 0 - Math.Sign(Int(((Settings.CropRight + Settings.CropLeft) / 2 - mx) / 8 * 8))
            Dim posi_y1 As Integer = 0 - Math.Sign(Int(((Settings.CropTop + Settings.CropBottom) / 2 - my) / 8 * 8))
            Dim posi_x2 As Integer = Math.Abs(Int(((Settings.CropRight + Settings.CropLeft) / 2 - mx) / 8 * 8))
            Dim posi_y2 As Integer = Math.Abs(Int(((Settings.CropTop + Settings.CropBottom) / 2 - my) / 8 * 8))
            ' A press on the exact centre picks no handle, and mode 0 also hides the handle dot in
            ' OnCroppedImagePaint.
            If posi_x1 = 0 And posi_y1 = 0 Then
                _cropHandle = 0
            ElseIf posi_x2 < 20 Or posi_y2 < 20 Then
                If posi_x2 > posi_y2 Then
                    If posi_x1 > 0 Then
                        _cropHandle = 8
                    Else
                        _cropHandle = 7
                    End If
                Else
                    If posi_y1 > 0 Then
                        _cropHandle = 6
                    Else
                        _cropHandle = 5
                    End If
                End If
            Else
                ' Farther than 20 units out on both axes, the quadrant of the press picks a
                ' corner.
                If posi_x1 >= 0 Then
                    If posi_y1 >= 0 Then
                        _cropHandle = 4
                    Else
                        _cropHandle = 2
                    End If
                Else
                    If posi_y1 >= 0 Then
                        _cropHandle = 3
                    Else
                        _cropHandle = 1
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub OnCroppedImageMouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CroppedImageBox.MouseUp
        ' In MinimalCrop mode a release does nothing, including leaving SkipFontFit as it is.
        If Settings.MinimalCrop Then Exit Sub
        SkipFontFit = False

        ' A right press and release at the same point counts as a click. It only shows
        ' CropContextMenu and skips applying the crop. A left release, or a right release after
        ' moving, always goes on to apply the crop.
        If _mouseDownX = _lastMouseX And _mouseDownY = _lastMouseY And _isRightButton = True Then
            CropContextMenu.Visible = True
            Exit Sub
        Else
            CropContextMenu.Visible = False
        End If

        ' Each release that passes the click test reapplies the crop, then refreshes the labels,
        ' the crop box and the overlays, in that order.
        ApplyCrop()
        RefreshLabels()
        CroppedImageBox.Refresh()
        RenderOverlays()

        ' Because IsCropping forces ShowMessage off, the cropping case always takes the Else
        ' branch: step 4 then goes to 6, and without IsCropping it goes to 5. With ShowMessage
        ' set, the step jumps to 8, or to 9 when InsertTextCheckBox is checked, whatever its
        ' previous value.
        If Settings.IsCropping Then
            Settings.ShowMessage = False
        End If

        If Settings.ShowMessage Then
            If InsertTextCheckBox.Checked = False Then
                _currentStep = 8
            Else
                _currentStep = 9
            End If
        Else
            If _currentStep = 4 Then
                _currentStep = 5
                If Settings.IsCropping Then
                    _currentStep = 6
                End If
            End If
        End If
        ' The guide highlights are hidden after every release that gets this far, even when the
        ' step did not change.
        HideGuideHighlights()
    End Sub

    Private Sub OnRoughDragChanged(sender As System.Object, e As System.EventArgs) Handles RoughDragCheckBox.CheckedChanged
        ' The checkbox drives the setting and the three menu items only mirror it. Setting their
        ' Checked raises their own CheckedChanged handlers when the value changes.
        Settings.CoarseDrag = RoughDragCheckBox.Checked
        CropRoughDragMenuItem.Checked = Settings.CoarseDrag
        MaskRoughDragMenuItem.Checked = Settings.CoarseDrag
        TextRoughDragMenuItem.Checked = Settings.CoarseDrag
        ' While _isLoading is set, no prompt is shown and MinimalCrop is left as it is.
        If _isLoading = False Then
            If Settings.CoarseDrag Then
                If Settings.MinimalCrop = True Then
                    ' Answering No leaves both CoarseDrag and MinimalCrop on.
                    If Settings.ShowDialogMessage("動きが粗くなるので" & Chr(13) & Chr(10) & "最小切抜を解除しますか" _
                            , MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Only the checkbox is cleared here, and Settings.MinimalCrop is not
                        ' written directly in this method.
                        MinimalCropCheckBox.Checked = False
                    End If
                End If
            End If
        End If
        ' Overlays and preview are rendered both before and after ApplyCrop, so the second pass
        ' works from the state that ApplyCrop leaves.
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        RenderOverlays()
        UpdatePreview()
    End Sub

    Private Sub OnToolTipChanged(sender As System.Object, e As System.EventArgs) Handles ToolTipCheckBox.CheckedChanged
        Settings.ShowHint = ToolTipCheckBox.Checked
        ' Active switches every tip of HelpToolTip on or off at once without removing their texts.
        HelpToolTip.Active = Settings.ShowHint
    End Sub

    Private Sub OnCropRoughDragMenuChanged(sender As System.Object, e As System.EventArgs) Handles CropRoughDragMenuItem.CheckedChanged

    End Sub

    Private Sub HandleMinCropCheckedChanged(sender As System.Object, e As System.EventArgs) Handles MinimalCropMenuItem.CheckedChanged
        ' The menu item drives the setting and the checkbox follows. The checkbox's Checked
        ' changes, and so raises its handler, only when the value differs.
        Settings.MinimalCrop = MinimalCropMenuItem.Checked
        MinimalCropCheckBox.Checked = Settings.MinimalCrop
    End Sub

    Private Sub OnShowOnExitChanged(sender As Object, e As EventArgs) Handles ShowOnExitCheckBox.CheckedChanged
        Settings.ShowOnExit = ShowOnExitCheckBox.Checked

    End Sub

    Private Sub HandleUnusedEvent(sender As System.Object, e As System.EventArgs) Handles HelpButton.Click
    End Sub

    Private Sub OnMirrorChanged(sender As System.Object, e As System.EventArgs) Handles MirrorCheckBox.CheckedChanged
        Settings.FlipHorizontal = MirrorCheckBox.Checked
        ' The menu item is written only when it differs, so its CheckedChanged handler never sees
        ' a write of an unchanged value.
        If Settings.FlipHorizontal <> MirrorMenuItem.Checked Then
            MirrorMenuItem.Checked = Settings.FlipHorizontal
        End If
        ' During _isAutoProcessing the setting and the menu item change, but nothing is
        ' re-rendered.
        If _isAutoProcessing Then
            Exit Sub
        End If

        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        ' While _skipDisplayUpdates is set, the second render pass and ResizeImagePreviews are skipped.
        If _skipDisplayUpdates = False Then
            RenderOverlays()
            UpdatePreview()
            ResizeImagePreviews()
        End If
    End Sub

    Private Sub OnDarkenChanged(sender As System.Object, e As System.EventArgs) Handles DarkenCheckBox.CheckedChanged
        ' OnBlackWhiteBlendChanged enables this box only while BlackWhiteBlendRadio is checked, so
        ' BlendMode changes only in that mode: checked gives 1, unchecked gives 3.
        If DarkenCheckBox.Enabled = True Then
            If DarkenCheckBox.Checked = True Then
                Settings.BlendMode = 1
            Else
                Settings.BlendMode = 3
            End If
            ' BlendMode is stored before the _isAutoProcessing exit, so the new mode is in
            ' Settings even when rendering is skipped.
            If _isAutoProcessing Then
                Exit Sub
            End If
            RenderOverlays()
            UpdatePreview()
            ApplyCrop()
            If _skipDisplayUpdates = False Then
                RenderOverlays()
                UpdatePreview()
                ResizeImagePreviews()
            End If
        End If

    End Sub

    Private Sub OnBlackWhiteBlendChanged(sender As System.Object, e As System.EventArgs) Handles BlackWhiteBlendRadio.CheckedChanged
        ' This also runs when the radio is unchecked, so 1 is written then too. Each mode handler
        ' overwrites BlendMode.
        Settings.BlendMode = 1
        ' When this radio is checked, DarkenCheckBox picks between 1 and 3 exactly as
        ' OnDarkenChanged does. The opacity scroll bar is enabled here and in
        ' OnNormalBlendChanged, and disabled only in OnMultiplyBlendChanged.
        If BlackWhiteBlendRadio.Checked = True Then
            If DarkenCheckBox.Checked = True Then
                Settings.BlendMode = 1
            Else
                Settings.BlendMode = 3
            End If
            ImageOpacityMinScrollBar.Enabled = True
        End If
        ' Enabled follows the radio on either state change, so DarkenCheckBox is greyed out
        ' whenever this radio is unchecked. Changing Enabled does not raise CheckedChanged, so
        ' OnDarkenChanged does not run from here.
        DarkenCheckBox.Enabled = BlackWhiteBlendRadio.Checked
        If _isAutoProcessing Then
            Exit Sub
        End If

        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        If _skipDisplayUpdates = False Then
            RenderOverlays()
            UpdatePreview()
            ResizeImagePreviews()
        End If

    End Sub

    Private Sub OnMultiplyBlendChanged(sender As System.Object, e As System.EventArgs) Handles MultiplyBlendRadio.CheckedChanged
        ' BlendMode is written before the checks, so unchecking this radio also stores 2.
        Settings.BlendMode = 2
        ' _isAutoProcessing is tested before Checked, so during automatic runs neither the scroll
        ' bar nor the rendering changes.
        If _isAutoProcessing Then
            Exit Sub
        End If
        ' An uncheck stops here, after BlendMode was already written. Only the radio that became
        ' checked changes the scroll bar and re-renders.
        If MultiplyBlendRadio.Checked = False Then
            Exit Sub
        End If
        ImageOpacityMinScrollBar.Enabled = False
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        If _skipDisplayUpdates = False Then
            RenderOverlays()
            UpdatePreview()
            ResizeImagePreviews()
        End If
    End Sub

    Private Sub OnNormalBlendChanged(sender As System.Object, e As System.EventArgs) Handles NormalBlendRadio.CheckedChanged
        Settings.BlendMode = 0
        If _isAutoProcessing Then
            Exit Sub
        End If
        ' The order matches OnMultiplyBlendChanged: BlendMode 0 is stored first, and the auto and
        ' unchecked cases exit before the scroll bar is enabled.
        If NormalBlendRadio.Checked = False Then
            Exit Sub
        End If
        ImageOpacityMinScrollBar.Enabled = True
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        If _skipDisplayUpdates = False Then
            RenderOverlays()
            UpdatePreview()
            ResizeImagePreviews()
        End If
    End Sub

    Private Sub OnFinalImageMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FinalImageBox.MouseDown

        ' With caption insertion off, the box ignores presses entirely, so neither a drag mode nor
        ' a press point is recorded.
        If Settings.InsertCaption = False Then Exit Sub

        ' Only ExactFit is checked here, so in MinimalCrop or TextWatermark mode presses go
        ' straight to caption dragging. A right press skips the dialog even in ExactFit, and
        ' answering No leaves the mode on with nothing else done.
        If Settings.ExactFit AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            '完全一致中なら解除
            Dim stringDialog As String = "完全一致状態を解除しますか"
            If Settings.ShowDialogMessage(stringDialog, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                MainTabs.SelectedTab = MaskTab
                MaskTab.Refresh()
                ' This is the same one-second pause as in OnCroppedImageMouseDown, with the UI
                ' thread blocked.
                Threading.Thread.Sleep(1000)
                Settings.ExactFit = False
                ExactMatchCheckBox.Checked = False
                Exit Sub
            End If
        Else

            SkipFontFit = True
            _mouseDownX = e.X
            _mouseDownY = e.Y
            TextContextMenu.Visible = False
            ' Unlike in the crop box, a right press here carries on to choose a drag mode.
            ' OnFinalImageMouseMove then forces mode 1 while the right button is down, unless
            ' TouchPanel is set.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                _isRightButton = True
            Else
                _isRightButton = False
            End If

            Dim zoomscl As Single = 256 / FinalImageBox.Width
            Dim mx As Integer = e.X * zoomscl
            Dim my As Integer = e.Y * zoomscl
            ' A press outside OverlayImage in 256-space leaves without choosing a drag mode, so
            ' the previous _captionDragMode stays in force for any following move.
            If mx < 0 Then Exit Sub
            If my < 0 Then Exit Sub


            If mx >= OverlayImage.Width Then Exit Sub
            If my >= OverlayImage.Height Then Exit Sub

            Dim bm As Color
            ' The drag mode numbers match OnFinalImageMouseMove: 0 moves the caption centre, 1
            ' resizes the caption and 2 rotates it. AllowRotate, then AllowScale, then TouchPanel
            ' force a mode, and only when all three are off is the mode read from OverlayImage.
            If Settings.AllowRotate Then
                _captionDragMode = 2
                ' The grab offset is stored so the rotation carries on from the current CaptionAngle
                ' without a jump. Example: CaptionAngle 30 grabbed at 100 degrees stores 70, and moving
                ' to 130 degrees then gives CaptionAngle 60. Adding 720 keeps the dividend positive,
                ' since VB's Mod takes the sign of the dividend.
                _startAngle = (ComputeAngle(mx, my, Settings.CaptionCenterX, Settings.CaptionCenterY) - Settings.CaptionAngle + 720) Mod 360
            ElseIf Settings.AllowScale Then
                _captionDragMode = 1
            ElseIf Settings.TouchPanel Then
                _captionDragMode = 0
            Else
                RenderRotation()
                ' OverlayImage is read as a hit map after RenderRotation. A red channel of 255
                ' selects resizing, otherwise a blue channel of 255 selects rotation, and any
                ' other colour moves the caption. Red is tested first, so a pixel with both
                ' channels at 255 resizes.
                bm = OverlayImage.GetPixel(mx, my)
                If bm.R = 255 Then
                    _captionDragMode = 1
                ElseIf bm.B = 255 Then
                    _captionDragMode = 2
                    _startAngle = (ComputeAngle(mx, my, Settings.CaptionCenterX, Settings.CaptionCenterY) - Settings.CaptionAngle + 720) Mod 360
                Else
                    _captionDragMode = 0
                End If
            End If
            ' Any positive _guideTicksLeft makes OnFinalImagePaint draw the preview at alpha 140 of 255.
            _needsRedraw = False
            RenderRotation()
            FinalImageBox.Refresh()
            _guideTicksLeft = 1
            RefreshLabels()
        End If

    End Sub

    Private Sub OnFinalImageMouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FinalImageBox.MouseMove

        ' The position is recorded before the enabled check, so the click test in
        ' OnFinalImageMouseUp still sees the last position.
        _lastMouseX = e.X
        _lastMouseY = e.Y

        ' With caption insertion off, moves are only recorded, and with no button down nothing
        ' changes.
        If Settings.InsertCaption = False Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.None Then
            Exit Sub
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' Right-dragging always sizes the box unless TouchPanel is set.
            If Settings.TouchPanel = False Then _captionDragMode = 1
        End If
        ' The scaling is recomputed from the current box width on every move, so the caption
        ' values stay in 256-space whatever the box size.
        Dim zoomscl As Single = 256 / FinalImageBox.Width
        Dim mousex As Integer = e.X * zoomscl
        Dim mousey As Integer = e.Y * zoomscl
        ' Mode 0 puts the caption centre at the pointer, and CoarseDrag floors it to a multiple of
        ' 8, so 53 becomes 48.
        If _captionDragMode = 0 Then
            Settings.CaptionCenterX = mousex
            Settings.CaptionCenterY = mousey

            If Settings.CoarseDrag Then
                Settings.CaptionCenterX = Int(Settings.CaptionCenterX / 8) * 8
                Settings.CaptionCenterY = Int(Settings.CaptionCenterY / 8) * 8
            End If
        ElseIf _captionDragMode = 1 Then
            '範囲指定
            Dim srx, stry As Single
            ' These Static locals keep their values between calls on this form.
            ' _resetSizeOnNextDrag is set True only by its initialiser, so seeding from the
            ' current size, with its floor of 8, happens on the first resize drag alone.
            Static _resetSizeOnNextDrag As Boolean = True
            Static _previousWidth As Single = 0
            Static _previousHeight As Single = 0
            If _resetSizeOnNextDrag Then
                _previousWidth = Settings.CaptionRadiusX
                _previousHeight = Settings.CaptionRadiusY
                If _previousWidth < 8 Then _previousWidth = 8
                If _previousHeight < 8 Then _previousHeight = 8
                _resetSizeOnNextDrag = False
            End If
            ' Unless IsSelecting is set, the reference size follows the box on every move.
            ' OnFinalImageMouseEnter clears IsSelecting.
            If IsSelecting = False Then
                _previousWidth = Settings.CaptionRadiusX
                _previousHeight = Settings.CaptionRadiusY
            End If
            ' The pointer's offset from the point in CaptionCenterX/CaptionCenterY, times √2, becomes the
            ' size. Example: 50 right and 30 below gives 70.7 by 42.4, which snaps to 64 by 40.
            Settings.CaptionRadiusX = Math.Abs(Settings.CaptionCenterX - mousex)
            Settings.CaptionRadiusY = Math.Abs(Settings.CaptionCenterY - mousey)
            Settings.CaptionRadiusX = Settings.CaptionRadiusX * 1.41421356
            Settings.CaptionRadiusY = Settings.CaptionRadiusY * 1.41421356
            If Settings.CaptionRadiusX < 8 Then Settings.CaptionRadiusX = 8
            If Settings.CaptionRadiusY < 8 Then Settings.CaptionRadiusY = 8
            If Settings.CoarseDrag Then
                Settings.CaptionRadiusX = Int(Settings.CaptionRadiusX / 8) * 8
                Settings.CaptionRadiusY = Int(Settings.CaptionRadiusY / 8) * 8
            End If
            ' With IsSelecting set, the size keeps the reference aspect ratio and only the
            ' diagonal follows the pointer. Example: a reference of 64 by 32 (diagonal 71.6) and a
            ' pointer size of 80 by 80 (diagonal 113.1) scale by about 1.58, giving 101.2 by 50.6.
            ' The CoarseDrag snap above runs before this rescale, so the final size need not be a
            ' multiple of 8.
            If IsSelecting Then
                srx = Math.Sqrt((_previousWidth ^ 2) + (_previousHeight ^ 2))
                stry = Math.Sqrt((Settings.CaptionRadiusX ^ 2) + (Settings.CaptionRadiusY ^ 2))
                Settings.CaptionRadiusX = (stry / srx) * _previousWidth
                Settings.CaptionRadiusY = (stry / srx) * _previousHeight
                If Settings.CaptionRadiusX < 8 Then Settings.CaptionRadiusX = 8
                If Settings.CaptionRadiusY < 8 Then Settings.CaptionRadiusY = 8
            End If
        ElseIf _captionDragMode = 2 Then
            ' Mode 2 subtracts the grab offset stored at press time. CoarseDrag then floors the
            ' angle to tens, so 57 becomes 50.
            _currentAngle = ComputeAngle(mousex, mousey, Settings.CaptionCenterX, Settings.CaptionCenterY)
            Settings.CaptionAngle = (_currentAngle - _startAngle + 720) Mod 360
            If Settings.CoarseDrag Then
                Settings.CaptionAngle = Int(Settings.CaptionAngle / 10) * 10
            End If
        End If
        ' Every move that gets this far re-renders the rotation, repaints the box at once and
        ' refreshes the labels.
        RenderRotation()
        FinalImageBox.Refresh()
        RefreshLabels()
    End Sub

    Private Sub OnFinalImagePaint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles FinalImageBox.Paint
        '切抜き描画

        If _isPreviewActive = False Then Exit Sub

        ' OnFinalImageMouseEnter sets _isPreviewActive and OnFinalImageMouseLeave clears it, so
        ' the frame and preview appear only while the pointer is over the box. unzoomscl is the
        ' reverse factor, box pixels per 256-space unit.
        Dim zoomscl As Single = 256 / FinalImageBox.Width
        Dim unzoomscl As Single = FinalImageBox.Width / 256

        Dim PoriX1, PoriY1, drawW, PoriX2, PoriY2 As Integer

        ' Only ExactFit gets a caption here, while OnCroppedImagePaint also shows one for MinimalCrop and
        ' TextWatermark.
        If Settings.ExactFit Then
            Dim fontsize As Single = 16
            Dim sf As Font = New Font(Control.DefaultFont.Name, fontsize, FontStyle.Bold)
            Dim drawStr As String = "□ 完全一致"
            Dim size As SizeF = e.Graphics.MeasureString(drawStr, sf)
            fontsize = fontsize / size.Width * 0.8 * MaskOverlayBox.Width
            sf.Dispose()
            sf = New Font(Control.DefaultFont.Name, fontsize, FontStyle.Bold)
            size = e.Graphics.MeasureString(drawStr, sf)
            Dim x As Integer = (MaskOverlayBox.Width - size.Width) / 2
            Dim y As Integer = (MaskOverlayBox.Height - size.Height) / 2
            Dim outer_color As Brush = Brushes.Yellow
            Dim bodercolor As Brush = Brushes.Red
            ' The halo is drawn as in OnCroppedImagePaint, always with the red body and the red
            ' tick outline.
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 2, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 2, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 2)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 2)
            e.Graphics.DrawString(drawStr, sf, bodercolor, x, y)
            sf.Dispose()

            sf = New Font(Control.DefaultFont.Name, fontsize)
            outer_color = Brushes.Red
            drawStr = "✔"
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x + 1, y - 0)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y - 1)
            e.Graphics.DrawString(drawStr, sf, outer_color, x - 0, y + 1)
            e.Graphics.DrawString(drawStr, sf, Brushes.White, x, y)
            sf.Dispose()

            Exit Sub
        End If

        ' The frame is computed as in OnCroppedImagePaint, but from RegionImage's size instead of
        ' _displayBitmap's.
        Dim iW As Integer = RegionImage.Width
        Dim iH As Integer = RegionImage.Height
        If iW > iH Then '長方形(横)　縮小時
            PoriX1 = 0
            PoriX2 = _baseWidth - 1
            drawW = iW - iH
            PoriY1 = (_baseHeight / 2) - ((iH / 2) * _baseHeight / iW)
            PoriY2 = (_baseHeight / 2) + ((iH / 2) * _baseHeight / iW) - 1
        ElseIf iW < iH Then
            PoriX1 = (_baseWidth / 2) - ((iW / 2) * _baseWidth / iH)
            PoriX2 = (_baseWidth / 2) + ((iW / 2) * _baseWidth / iH) - 1
            drawW = iW - iH
            PoriY1 = 0
            PoriY2 = _baseHeight - 1
        ElseIf iW = iH Then
            PoriX1 = 0
            PoriX2 = _baseWidth - 1
            PoriY1 = 0
            PoriY2 = _baseHeight - 1
        End If
        PoriX1 = PoriX1 / zoomscl
        PoriX2 = PoriX2 / zoomscl
        PoriY1 = PoriY1 / zoomscl
        PoriY2 = PoriY2 / zoomscl
        e.Graphics.DrawRectangle(Pens.Black, PoriX1, PoriY1, PoriX2 - PoriX1, PoriY2 - PoriY1)

        ' The preview is drawn only when both flags allow it. OnFinalImageMouseEnter and
        ' OnFinalImageMouseDown clear _needsRedraw, and OnFinalImageMouseLeave sets it and clears
        ' IsAlphaMode.
        If _needsRedraw = False And IsAlphaMode = True Then
            OverlayAlpha = 255
            If _guideTicksLeft > 0 Then OverlayAlpha = 140
            ' The colour matrix keeps red, green and blue unchanged and scales only alpha, through
            ' Matrix33. At 140 / 255, about 0.55, the preview is roughly half transparent while
            ' _guideTicksLeft is positive; at 255 it is fully opaque.
            Dim cm As New System.Drawing.Imaging.ColorMatrix()
            cm.Matrix00 = 1
            cm.Matrix11 = 1
            cm.Matrix22 = 1
            cm.Matrix44 = 1
            cm.Matrix33 = OverlayAlpha / 255
            Dim ia As New System.Drawing.Imaging.ImageAttributes()
            ia.SetColorMatrix(cm)

            'draw
            Dim ol, ot, ow, oh As Single
            Dim desc As Rectangle
            Dim Bw As Single = _sourceImage.Width
            Dim bw1 As Single
            Dim Bh As Single = _sourceImage.Height
            desc = New Rectangle(0, 0, Bw, Bh)
            ol = _originX * 0 - RadiusX
            ot = _originY * 0 - RadiusY
            ow = RadiusX * 2
            oh = RadiusY * 2
            desc = New Rectangle(ol, ot, ow, oh)
            desc = New Rectangle(0, 0, Bw, Bh)
            ' The destination rectangle passed to DrawImage is PreviewImage's size times
            ' unzoomscl, and the source is the whole PreviewImage. With a 512-pixel box, a 256 by
            ' 256 preview is stretched to 512 by 512. The rectangles built from _sourceImage and
            ' the radius values above are replaced before the draw.
            Bw = PreviewImage.Width * unzoomscl
            Bh = PreviewImage.Height * unzoomscl
            desc = New Rectangle(0, 0, Bw, Bh)
            bw1 = _sourceImage.Width
            Dim bh1 As Single = _sourceImage.Height
            bw1 = PreviewImage.Width
            bh1 = PreviewImage.Height
            e.Graphics.DrawImage(PreviewImage, desc, 0, 0, bw1, bh1, GraphicsUnit.Pixel, ia)
            ia.Dispose()
            desc = New Rectangle(0, 0, Bw, Bh)
        End If
    End Sub

    Private Sub OnFinalImageMouseEnter(sender As Object, e As EventArgs) Handles FinalImageBox.MouseEnter
        ' Entry during loading does nothing, so no preview state is switched on.
        If _isLoading Then Exit Sub
        ' IsSelecting is cleared on each entry, so a resize drag then follows the pointer freely
        ' until something sets it again.
        IsSelecting = False
        _isPreviewActive = True
        FinalImageBox.Refresh()
        ' Focus lets the box take keyboard input while hovered. With _guideTicksLeft at 100, the
        ' preview is drawn at alpha 140 for as long as the count stays positive.
        FinalImageBox.Focus()
        _guideTicksLeft = 100
        IsAlphaMode = True
        _needsRedraw = False
        ' The box is refreshed once before and once after RenderRotation, so it is painted again
        ' after RenderRotation has run.
        RenderRotation()
        FinalImageBox.Refresh()
        RenderOverlays()
    End Sub

    Private Sub OnFinalImageMouseLeave(sender As Object, e As EventArgs) Handles FinalImageBox.MouseLeave
        ' _isPreviewActive is cleared before the refresh, so OnFinalImagePaint exits and the frame
        ' disappears.
        _isPreviewActive = False
        FinalImageBox.Refresh()
        ' With IsAlphaMode off and _needsRedraw on, OnFinalImagePaint also skips the preview on
        ' later paints. MaskOverlayBox is repainted after the overlays are rebuilt.
        IsAlphaMode = False
        _needsRedraw = True
        RenderOverlays()
        MaskOverlayBox.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the guide's highlight labels, resets the guide colours and sets _blinkNextButton.
    ''' </summary>
    Private Sub HideGuideHighlights()
        _blinkNextButton = True
        HighlightLabel.Visible = False
        LoadSaveTabHighlightLabel.Visible = False
        MaskTabHighlightLabel.Visible = False
        ' Both colours go back to Control.DefaultBackColor, whatever highlight colour they held
        ' before.
        NextButton.BackColor = Control.DefaultBackColor
        ScrollPanel.BackColor = Control.DefaultBackColor
    End Sub
End Class
End Namespace
