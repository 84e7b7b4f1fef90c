' Runs the image list through mask and crop processing one file at a time, loads a single dropped
' image, and lets the user pick a mask and move, resize or rotate it with the mouse on the overlay
' preview. The batch loop and the drop handler follow the same path: decode the file, optionally
' shrink it, copy it into _displayBitmap, take _backupBitmap and _sourceImage clones around
' ApplyFlip, then refresh the previews and crop. Mask choice always goes through LoadSelectedMask,
' which rebuilds MaskImage from Settings.ShapeIndex and draws overlays only when _isAutoProcessing
' is False. Mouse editing depends on call order: MouseDown records the press point and sets
' _dragMode and _startAngle, and each MouseMove then applies that mode in a 256-unit coordinate
' space and writes the result into Settings.
Imports System.IO

Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form
#Region "変数"

#End Region

    '変数初期化
    Private Sub ProcessImageBatch()

        ' Each image entry of _batchFiles is loaded, optionally shrunk, masked with the current
        ' settings, and saved to _outputPath. Input controls are disabled first.
        _skipDisplayUpdates = True

        '文字描画中か判定する
        Settings.BlinkGuide = False
        ' Guide blinking is switched off for the whole run, and the checkbox and highlight label
        ' are set to match it.
        GuideCheckBox.Checked = Settings.BlinkGuide
        HighlightLabel.Visible = Settings.BlinkGuide   '仮レイヤー上に描き込み中か


        ' The label is shown for the run; nothing in this method hides it again.
        AutoCutoutLabel.Visible = True


        ' With these disabled, the save-place, mask, text and preview controls cannot be used
        ' while the loop runs; this method re-enables none of them.
        SaveBesideOriginalRadio.Enabled = False
        SaveToFolderRadio.Enabled = False
        SaveToDesktopRadio.Enabled = False
        MaskTextBox.Enabled = False
        FontButton.Enabled = False
        LoadMaskButton.Enabled = False
        FullSizeButton.Enabled = False
        SelectAllButton.Enabled = False
        LoadImageButton.Enabled = False
        SaveImageButton.Enabled = False
        InsertTextButton.Enabled = False
        CenterTextButton.Enabled = False
        GuideCheckBox.Enabled = False
        RoughDragCheckBox.Enabled = False
        CheckerboardCheckBox.Enabled = False
        ExactMatchCheckBox.Enabled = False
        InsertTextCheckBox.Enabled = False
        SavePlaceLabel.Enabled = False
        MainImageBox.Enabled = False
        MaskOverlayBox.Enabled = False
        CroppedImageBox.Enabled = False
        FinalImageBox.Enabled = False

        MainTabs.Enabled = False
        NextButton.Enabled = False


        ' Called once before the loop and again for each accepted file.
        LoadMaterialImages()

        '前回サイズに戻す
        Dim isImage As Boolean
        ' The crop margins are copied once here and written back at the start of every iteration,
        ' so each file starts from the same margins whatever the previous file left in Settings.
        Dim cropRight As Integer
        Dim cropLeft As Integer
        Dim cropTop As Integer
        Dim cropBottom As Integer
        cropRight = Settings.CropRight
        cropLeft = Settings.CropLeft
        cropTop = Settings.CropTop
        cropBottom = Settings.CropBottom

        ' The Case Else branch for a rejected extension clears this flag, and each accepted file
        ' sets it again before loading and clears it after saving.
        _isAutoProcessing = True

        ' Coarse dragging is forced off for the run; the checkbox below is then set from this
        ' value.
        Settings.CoarseDrag = False


        '上下反転。左右反転。回転。
        If Settings.SaveFolderMode = 0 Then
            ' SaveFolderMode 0, 1 and 2 pick the desktop, beside-original and folder radios; any
            ' other value leaves the radios as they were.
            SaveToDesktopRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 1 Then
            SaveBesideOriginalRadio.Checked = True
        ElseIf Settings.SaveFolderMode = 2 Then
            SaveToFolderRadio.Checked = True
        End If

        ' BlendMode 1, 0 and 2 pick black-white, normal and multiply; any other value leaves the
        ' radios untouched.
        If Settings.BlendMode = 1 Then
            BlackWhiteBlendRadio.Checked = True
        ElseIf Settings.BlendMode = 0 Then
            NormalBlendRadio.Checked = True
        ElseIf Settings.BlendMode = 2 Then
            MultiplyBlendRadio.Checked = True
        End If

        '8の倍数
        RoughDragCheckBox.Checked = Settings.CoarseDrag
        InvertCheckBox.Checked = Settings.InvertBlackWhite

        '重ねる
        MirrorCheckBox.Checked = Settings.FlipHorizontal
        ExactMatchCheckBox.Checked = Settings.ExactFit
        InsertTextCheckBox.Checked = Settings.InsertCaption
        ' The progress form is shown once; each iteration sets Settings.BatchIndex and BatchCount
        ' before calling UpdateProgressTitle.
        _progressForm.Show()

        ' savedCount counts files written; rejectedCount counts files whose extension is not
        ' recognized. A file whose decode throws is counted in neither.
        Dim savedCount, rejectedCount As Integer

        savedCount = 0
        rejectedCount = 0
        ' Color.FromArgb with three components gives an opaque color and throws ArgumentException
        ' if any component is outside 0 to 255.
        Settings.CaptionFillColor = Color.FromArgb(Settings.CaptionFillRed, Settings.CaptionFillGreen, Settings.CaptionFillBlue)

        Settings.CaptionOutlineColor = Color.FromArgb(Settings.CaptionOutlineRed, Settings.CaptionOutlineGreen, Settings.CaptionOutlineBlue)
        ' The caption text is passed both through SetCaption and into the caption box before
        ' ApplyCaption runs, so ApplyCaption sees the saved text.
        My.Forms.CaptionForm.SetCaption(Settings.CaptionText)
        My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
        My.Forms.CaptionForm.ApplyCaption()

        Dim i As Integer
        Dim extension As String
        Dim bm1 As Bitmap

        ' Entries 1 through _batchCount of _batchFiles are processed; index 0 is not read here.
        For i = 1 To _batchCount


            ' _skipDisplayUpdates becomes False the first time the window is found not minimized and stays
            ' False for the rest of the run. Until then, preview resizing here and the refresh in
            ' LoadSelectedMask are skipped.
            If WindowState <> FormWindowState.Minimized Then
                _skipDisplayUpdates = False
            End If


            Settings.CropRight = cropRight
            Settings.CropLeft = cropLeft
            Settings.CropTop = cropTop
            Settings.CropBottom = cropBottom


            ' _sourcePath must be set before VerifyRequiredFiles, which checks that this path
            ' still exists.
            _sourcePath = _batchFiles(i)
            Settings.BatchIndex = i
            Settings.BatchCount = _batchCount
            _progressForm.UpdateProgressTitle()
            ' Running the checks on every file means an abort flag or a missing list or source
            ' file ends the process between files.
            VerifyRequiredFiles()

            '不正拡張子を間引く
            extension = Microsoft.VisualBasic.Right(_sourcePath, 4)
            Select Case extension.ToLower()
                Case ".bmp"
                    isImage = True
                Case ".jpg"
                    isImage = True

                Case ".png"
                    isImage = True

                Case "tiff"
                    isImage = True

                Case ".tif"
                    isImage = True

                Case ".gif"
                    isImage = True

                Case "jpeg"
                    isImage = True

                Case ".jpe"
                    isImage = True

                Case "jfif"
                    isImage = True

                Case ".dib"
                    isImage = True

                Case Else
                    ' A rejected file clears _isAutoProcessing and is counted, then the loop moves
                    ' on.
                    _isAutoProcessing = False
                    isImage = False
                    rejectedCount = rejectedCount + 1
            End Select

            If isImage = True Then

                _isAutoProcessing = True
                LoadMaterialImages()

                Try
                    ' If decoding throws, the file is skipped with no message and no count, and
                    ' _isAutoProcessing stays True for the next iteration.
                    bm1 = Settings.ConvertToBitmap(_sourcePath)
                Catch ex As Exception
                    Continue For
                End Try

                Dim w, h As Integer
                w = bm1.Width
                h = bm1.Height

                ' The longer side is capped at 800 and the other side keeps the aspect ratio r = h
                ' / w. Example: 1600x1200 gives r 0.75, so 800x600; 1000x2000 gives r 2, so h 800
                ' and w 400. Images whose longer side is 800 or less keep their size.
                If Settings.ShrinkOnLoad Then
                    '大きい画像は、800 にする。
                    Dim r As Single
                    r = CSng(CDbl(h) / CDbl(w))
                    If w >= h Then
                        If w > 800 Then
                            w = 800
                            h = CInt(w * r)
                        End If
                    Else
                        If h > 800 Then
                            h = 800
                            w = CInt(h / r)
                        End If
                    End If

                    ' _displayBitmap must already hold a bitmap on entry, since Dispose is called
                    ' on it without a null check.
                    _displayBitmap.Dispose()
                    _displayBitmap = New Bitmap(w, h)
                    Dim g3 As Graphics
                    g3 = Graphics.FromImage(_displayBitmap)
                    ' Drawing into a fresh bitmap gives _displayBitmap its own pixels, so bm1 can
                    ' be disposed right after.
                    g3.DrawImage(bm1, 0, 0, w, h)
                    g3.Dispose()
                    bm1.Dispose()
                Else
                    _displayBitmap.Dispose()
                    _displayBitmap = New Bitmap(bm1.Width, bm1.Height)
                    Dim gr As Graphics
                    gr = Graphics.FromImage(_displayBitmap)
                    gr.DrawImage(bm1, 0, 0, bm1.Width, bm1.Height)
                    bm1.Dispose()
                    gr.Dispose()
                End If


                ' Cloned before ApplyFlip, so the backup does not include what ApplyFlip changes.
                ' The previous file's bitmaps are held only by these fields, so they are released.
                If _backupBitmap IsNot Nothing Then _backupBitmap.Dispose()
                _backupBitmap = CType(_displayBitmap.Clone, Bitmap)

                ApplyFlip()


                FileNameLabel.Text = "" + _sourcePath

                If _sourceImage IsNot Nothing Then _sourceImage.Dispose()
                ' _sourceImage is cloned after ApplyFlip, so unlike _backupBitmap it holds the
                ' flipped result.
                _sourceImage = CType(_displayBitmap.Clone, Bitmap)
                ' _isAutoProcessing is True here, so LoadSelectedMask only rebuilds MaskImage and
                ' returns before drawing overlays.
                LoadSelectedMask()
                UpdatePreview()
                ApplyCrop()
                ' BuildOutputPath sets _outputPath, which the existence check and Save below use;
                ' UpdatePreview and ApplyCrop run first so RegionImage is current when it is
                ' saved.
                BuildOutputPath()

                If File.Exists(_outputPath) = True Then
                    ' An existing output file is sent to the recycle bin rather than overwritten
                    ' in place; dialogs appear only if the delete fails.
                    My.Computer.FileSystem.DeleteFile(_outputPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                End If


                ' Backslashes are turned into the platform directory separator; on Windows this
                ' leaves the path unchanged.
                RegionImage.Save(_outputPath.Replace("\"c, IO.Path.DirectorySeparatorChar))

                Dim w2, h2, size As Integer
                w2 = _displayBitmap.Width
                h2 = _displayBitmap.Height
                size = CInt(w2 * h2 * 4 / 1000)
                savedCount = savedCount + 1

                _isAutoProcessing = False
            End If
        Next

        ' Nothing saved with at least one rejection gives a beep, and any saved file gives the
        ' exclamation sound. With nothing saved and nothing rejected, for example when every
        ' decode failed or _batchCount is 0, no sound plays.
        If savedCount = 0 And rejectedCount > 0 Then
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Beep)
        End If
        If savedCount > 0 Then
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
        End If
    End Sub
    'ファイル存在確認
    Private Sub VerifyRequiredFiles()

        ' Each check sets Aborted, shows its message and then End stops the application at once,
        ' so later checks and the rest of the batch do not run. The abort-flag file is checked
        ' first, so it ends the run even when the list and source file are intact.
        If System.IO.File.Exists(_abortFlagFile) = True Then
            Aborted = True
            Settings.ShowDialogMessage("強制終了します")
            End
        End If

        ' The list file named by BatchListFile has to stay in place for the whole run.
        If System.IO.File.Exists(BatchListFile) = False Then
            Aborted = True
            Settings.ShowDialogMessage("ファイル一覧を見失ったので強制終了します")
            End
        End If


        If System.IO.File.Exists(_sourcePath) = False Then
            Aborted = True
            Settings.ShowDialogMessage("ファイルが消去された形跡があるので強制終了します")
            End
        End If

    End Sub

    'ドラッグ
    Private Sub HandleDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MainImageBox.DragEnter, LoadImageButton.DragEnter
        ' Only file drops are accepted, so HandleDragDrop is reached with file-drop data.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    'ドロップ時　ファイル指定
    Private Sub HandleDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MainImageBox.DragDrop, LoadImageButton.DragDrop

        Dim isValid As Boolean
        Dim st As String
        Dim ss As String

        Dim s1() As String
        ' Only the first dropped path is used; any others are ignored.
        s1 = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Appending CRLF and then cutting two characters returns the path unchanged: "C:\a.png"
        ' plus CRLF is 10 characters, and Mid(st, 1, 8) gives "C:\a.png" again.
        st = s1(0) + vbCrLf
        Dim s2 As String
        s2 = Mid(st, 1, Len(st) - 2)
        ss = s2
        isValid = False

        ' A dropped folder is refused with a message before any file check.
        If Directory.Exists(ss) = True Then
            Settings.ShowDialogMessage("フォルダは指定できません")
            Exit Sub
        End If

        Dim strLnkPath As String = Nothing
        Dim lnkFlag As Boolean = False

        ' If ss is neither a folder nor an existing file, isValid stays False and the drop does
        ' nothing, with no message.
        If System.IO.File.Exists(ss) = True Then

            Dim ext As String
            ext = Path.GetExtension(ss)
            ' ResolveShortcut receives s2 and ss, and the extension is read again from ss
            ' afterwards, so the image check below applies to whatever ss holds after the call.
            If ext.ToLower = ".lnk" Then
                ResolveShortcut(s2, ss, strLnkPath, lnkFlag)
                ext = Path.GetExtension(ss)
            End If

            ' The value passed is an extension such as ".png", which starts with "." and is
            ' compared as given by IsImageFile.
            If IsImageFile(ext) = True Then
                isValid = True
            Else
                Settings.ShowDialogMessage("このﾌｧｲﾙは画像として認識できませんでした")
                Exit Sub
            End If
        End If

        If isValid = True Then


            Dim img_tmp As Bitmap
            img_tmp = Settings.ConvertToBitmap(ss)

            Dim w, h As Integer
            w = img_tmp.Width
            h = img_tmp.Height

            '640*480（30MB確保）で後固まる可能性（600*500はOK）
            If Settings.ShrinkOnLoad = False Then
                ' The warning appears only when ShrinkOnLoad is off and both sides are large:
                ' 4000x2500 prompts, while 4000x1500 does not. Answering No disposes the decoded
                ' image and keeps the current one.
                If w > 3000 And h > 2000 Then
                    Dim ret As Integer
                    ret = Settings.ShowDialogMessage("画像サイズが大きいので、メモリ不足により固まる可能性があります" + vbCrLf + "それでもこの画像を読み込みますか？", MsgBoxStyle.YesNo)
                    If ret = MsgBoxResult.No Then

                        img_tmp.Dispose()

                        Exit Sub
                    End If
                End If
            End If

            ' Same 800-pixel cap and aspect rule as in the batch loop.
            If Settings.ShrinkOnLoad Then
                '大きい画像は、800 にする。
                Dim r As Single
                r = CSng(CDbl(h) / CDbl(w))
                If w >= h Then
                    If w > 800 Then
                        w = 800
                        h = CInt(w * r)
                    End If
                Else
                    If h > 800 Then
                        h = 800
                        w = CInt(h / r)
                    End If
                End If

                _displayBitmap = New Bitmap(w, h)
                Dim g3 As Graphics
                g3 = Graphics.FromImage(_displayBitmap)
                g3.DrawImage(img_tmp, 0, 0, w, h)
                g3.Dispose()
                img_tmp.Dispose()
            Else
                _displayBitmap = New Bitmap(img_tmp.Width, img_tmp.Height)
                Dim gr As Graphics
                gr = Graphics.FromImage(_displayBitmap)
                gr.DrawImage(img_tmp, 0, 0, img_tmp.Width, img_tmp.Height)
                img_tmp.Dispose()
                gr.Dispose()
            End If

            _backupBitmap = CType(_displayBitmap.Clone, Bitmap)
            ApplyFlip()

            ' The directory and file path come from ss after any shortcut step.
            _currentDirectory = System.IO.Path.GetDirectoryName(ss)
            _currentFilePath = ss


            FileNameLabel.Text = "" + ss

            _sourceImage = CType(_displayBitmap.Clone, Bitmap)

            ResizeImagePreviews()

            _hasUnsavedImage = True


            ' The layout is recomputed here only while ExactFit is set.
            If Settings.ExactFit = True Then
                ComputeCanvasLayout()
                ComputeSelectionRect()
                UpdatePreview()
                ApplyCrop()
                CalculateMaskBounds()
            End If

            ' After this sequence _needsRedraw and IsAlphaMode are both True when RenderOverlays
            ' runs.
            _needsRedraw = True
            IsAlphaMode = True
            IsAlphaMode = True
            _needsRedraw = False
            _needsRedraw = True
            RenderOverlays()

            ResizeImagePreviews()


            UpdatePreview()

            ApplyCrop()
            RenderOverlays()
            RefreshLabels()
            MaskOverlayBox.Refresh()


            ' Step 2 marks a loaded image; LoadSelectedMask moves it to 3 on the next mask pick.
            _currentStep = 2
            HideGuideHighlights()


        End If

    End Sub
    'ファイル名から正常チェック
    Public Function IsImageFile(ByVal fileName) As Boolean

        '拡張子が入っているか確認し、なければ取り出し
        If Mid(fileName, 1, 1) <> "." Then
            ' A value without a leading dot is cut to its extension only when characters 2 and 3
            ' are ":\", as in a drive path like "C:\x\a.png". Any other value, such as "a.png", is
            ' compared whole and matches only if it equals an entry.
            If Mid(fileName, 2, 2) = ":\" Then
                fileName = Path.GetExtension(fileName)
            End If
        End If

        Dim i As Integer
        ' The loop starts at 1, so _imageExtensions(0) is never matched. The comparison ignores case.
        For i = 1 To _imageExtensions.Length - 1
            ' ToLower is called on fileName, so a null value would throw here.
            If _imageExtensions(i).ToLower() = fileName.tolower() Then
                Return True
            End If
        Next
        Return False
    End Function
    '「背景白」チェックボックスクリック時
    Private Sub OnCheckerboardChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckerboardCheckBox.CheckedChanged
        ' When checked, each of the four boxes gets its own clone of _gridBitmap; when unchecked,
        ' all four share one new 5x5 bitmap, which starts fully transparent.
        If CheckerboardCheckBox.Checked = True Then
            MainImageBox.BackgroundImage = CType(_gridBitmap.Clone, Bitmap)
            MaskOverlayBox.BackgroundImage = CType(_gridBitmap.Clone, Bitmap)
            CroppedImageBox.BackgroundImage = CType(_gridBitmap.Clone, Bitmap)
            FinalImageBox.BackgroundImage = CType(_gridBitmap.Clone, Bitmap)
        Else
            Dim bm As Bitmap
            bm = New Bitmap(5, 5)
            MainImageBox.BackgroundImage = bm
            MaskOverlayBox.BackgroundImage = bm
            CroppedImageBox.BackgroundImage = bm
            FinalImageBox.BackgroundImage = bm
        End If
    End Sub

#Region "32枚（A2）"

    ''' <summary>
    ''' Presets 0 to 4 react on MouseDown, and presets 5 and above on MouseUp. ShapeIndex n from 1
    ''' upward loads _materialFiles(n - 1).
    ''' </summary>
    Private Sub SelectPreset0(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BaseMaskBox.MouseDown

        ' Index 0 takes the mask from the file named in Settings.MaskFile, or a black square when
        ' that file is missing.
        Settings.ShapeIndex = 0
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail1.MouseDown
        Settings.ShapeIndex = 1
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail2.MouseDown
        Settings.ShapeIndex = 2
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset3(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail3.MouseDown
        Settings.ShapeIndex = 3
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset4(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail4.MouseDown
        Settings.ShapeIndex = 4
        LoadSelectedMask()

    End Sub
    ''' <summary>
    ''' From this preset on, selection fires on MouseUp rather than MouseDown.
    ''' </summary>
    Private Sub SelectPreset5(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail5.MouseUp
        Settings.ShapeIndex = 5
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset6(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail6.MouseUp
        Settings.ShapeIndex = 6
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset7(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail7.MouseUp
        Settings.ShapeIndex = 7
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset8(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail8.MouseUp
        Settings.ShapeIndex = 8
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset9(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail9.MouseUp
        Settings.ShapeIndex = 9
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset10(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail10.MouseUp
        Settings.ShapeIndex = 10
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset11(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail11.MouseUp
        Settings.ShapeIndex = 11
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset12(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail12.MouseUp
        Settings.ShapeIndex = 12
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset13(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail13.MouseUp
        Settings.ShapeIndex = 13
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset14(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail14.MouseUp
        Settings.ShapeIndex = 14
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset15(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail15.MouseUp
        Settings.ShapeIndex = 15
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset16(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail16.MouseUp
        Settings.ShapeIndex = 16
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset17(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail17.MouseUp
        Settings.ShapeIndex = 17
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset18(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail18.MouseUp
        Settings.ShapeIndex = 18
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset19(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail19.MouseUp
        Settings.ShapeIndex = 19
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset20(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail20.MouseUp
        Settings.ShapeIndex = 20
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset21(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail21.MouseUp
        Settings.ShapeIndex = 21
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset22(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail22.MouseUp
        Settings.ShapeIndex = 22
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset23(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail23.MouseUp
        Settings.ShapeIndex = 23
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset24(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail24.MouseUp
        Settings.ShapeIndex = 24
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset25(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail25.MouseUp
        Settings.ShapeIndex = 25
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset26(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail26.MouseUp
        Settings.ShapeIndex = 26
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset27(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail27.MouseUp
        Settings.ShapeIndex = 27
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset28(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail28.MouseUp
        Settings.ShapeIndex = 28
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset29(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail29.MouseUp
        Settings.ShapeIndex = 29
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset30(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail30.MouseUp
        Settings.ShapeIndex = 30
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset31(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail31.MouseUp
        Settings.ShapeIndex = 31
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset32(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail32.MouseUp
        Settings.ShapeIndex = 32
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset33(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail33.MouseUp
        Settings.ShapeIndex = 33
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset34(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail34.MouseUp
        Settings.ShapeIndex = 34
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset35(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail35.MouseUp
        Settings.ShapeIndex = 35
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset36(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail36.MouseUp
        Settings.ShapeIndex = 36
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset37(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail37.MouseUp
        Settings.ShapeIndex = 37
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset38(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail38.MouseUp
        Settings.ShapeIndex = 38
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset39(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail39.MouseUp
        Settings.ShapeIndex = 39
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset40(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail40.MouseUp
        Settings.ShapeIndex = 40
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset41(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail41.MouseUp
        Settings.ShapeIndex = 41
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset42(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail42.MouseUp
        Settings.ShapeIndex = 42
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset43(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail43.MouseUp
        Settings.ShapeIndex = 43
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset44(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail44.MouseUp
        Settings.ShapeIndex = 44
        LoadSelectedMask()

    End Sub
    Private Sub SelectPreset45(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail45.MouseUp
        Settings.ShapeIndex = 45
        LoadSelectedMask()

    End Sub
    ''' <summary>
    ''' The highest preset, 46, loads _materialFiles(45), so that array needs at least 46 entries.
    ''' </summary>
    Private Sub SelectPreset46(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskThumbnail46.MouseUp
        Settings.ShapeIndex = 46
        LoadSelectedMask()

    End Sub
    Private Sub SelectTextMask(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextMaskBox.MouseDown
        _fadeSteps = 0
        ' 100 makes the TextMaskBox image the mask.
        Settings.ShapeIndex = 100
        LoadSelectedMask()

    End Sub

    Private Sub LoadSelectedMask()
        ' While TextWatermark is set, any chosen preset is replaced by 1.
        If Settings.TextWatermark = True Then
            Settings.ShapeIndex = 1
        End If


        If Settings.ShapeIndex = 0 Then
            If System.IO.File.Exists(Settings.MaskFile) = True Then
                Dim bm As Bitmap
                ' Copying into a new bitmap and disposing bm releases the file, which
                ' Image.FromFile keeps locked until its image is disposed.
                bm = CType(Image.FromFile(Settings.MaskFile.Replace("\"c, IO.Path.DirectorySeparatorChar)), Bitmap)
                MaskImage.Dispose()
                MaskImage = New Bitmap(bm.Width, bm.Height)
                Dim g As Graphics
                g = Graphics.FromImage(MaskImage)
                g.DrawImage(bm, 0, 0, bm.Width, bm.Height)
                g.Dispose()
                bm.Dispose()
            Else

                MaskImage.Dispose()
                ' With no mask file, the mask is a solid black 200x200 square.
                MaskImage = New Bitmap(200, 200)
                Dim g As Graphics
                g = Graphics.FromImage(MaskImage)
                g.FillRectangle(Brushes.Black, 0, 0, 300, 300)
                g.Dispose()
            End If
        ElseIf Settings.ShapeIndex >= 81 And Settings.ShapeIndex <= 89 Then
            ' Values 81 to 89 call SelectPage with 1 to 9, and MaskImage is not rebuilt in this
            ' branch.
            SelectPage(Settings.ShapeIndex - 80)
        ElseIf Settings.ShapeIndex = 100 Then

            MaskImage = CType(TextMaskBox.Image.Clone, Bitmap)
        Else
            ' Any other value indexes _materialFiles at ShapeIndex minus 1; for example, 5 loads
            ' _materialFiles(4). Values between 47 and 80 or between 90 and 99 also reach this
            ' branch.
            Dim bm As Bitmap
            bm = CType(Image.FromFile(_materialFiles(Settings.ShapeIndex - 1).Replace("\"c, IO.Path.DirectorySeparatorChar)), Bitmap)

            MaskImage.Dispose()
            MaskImage = New Bitmap(bm.Width, bm.Height)

            Dim g As Graphics
            g = Graphics.FromImage(MaskImage)
            g.DrawImage(bm, 0, 0, bm.Width, bm.Height)
            g.Dispose()
            bm.Dispose()
        End If
        ' During batch processing only MaskImage is rebuilt; overlays, previews, crop and labels
        ' are left to the caller.
        If _isAutoProcessing = True Then Exit Sub

        IsAlphaMode = False
        _needsRedraw = True
        RenderOverlays()
        If _skipDisplayUpdates = False Then
            MaskOverlayBox.Refresh()
        End If
        UpdatePreview()

        ApplyCrop()
        RefreshLabels()
        ' Only the first mask pick after loading an image advances the step; later picks leave
        ' _currentStep alone.
        If _currentStep = 2 Then
            _currentStep = 3
            HideGuideHighlights()
        End If

    End Sub
    Private Sub OnMaskOverlayMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskOverlayBox.MouseMove
        ' The last pointer position is stored before any early exit, so it stays current even when
        ' no drag happens.
        _lastMouseX = e.X
        _lastMouseY = e.Y
        '偶然中央の場合は無視(Clickイベントが同時Fireする為）
        If _mouseDownX = _lastMouseX And _mouseDownY = _lastMouseY Then Exit Sub

        ' No dragging while ExactFit is set.
        If Settings.ExactFit Then
            Exit Sub
        End If

        ' Moving with no button pressed only tracks the pointer.
        If e.Button() = MouseButtons.None Then
            Exit Sub
        End If


        '右ボタン
        If e.Button() = MouseButtons.Right Then
            ' Dragging with the right button switches to resize unless TouchPanel is set.
            If Settings.TouchPanel = False Then    'パレットが上に無いなら
                _dragMode = 1
            End If
        End If

        SkipFontFit = True
        Dim rt As Single
        Dim ix, iy As Integer
        ' Pointer pixels are mapped into a 256-unit space using the box width for both axes, and
        ' the Single result is rounded on assignment. Example: width 512 gives rt 0.5, so pointer
        ' (200, 90) becomes (100, 45).
        rt = 256 / MaskOverlayBox.Width
        ix = e.X * rt
        iy = e.Y * rt
        Select Case _dragMode
            Case 0
                Settings.MaskCenterX = ix
                Settings.MaskCenterY = iy

                If Settings.CoarseDrag Then
                    ' Coarse dragging snaps the center down to a multiple of 8, so 37 becomes 32.
                    Settings.MaskCenterX = Int(Settings.MaskCenterX / 8) * 8
                    Settings.MaskCenterY = Int(Settings.MaskCenterY / 8) * 8
                End If
            Case 1
                ' Static locals keep their values between calls. _resizeStartPending is never set
                ' back to True, so the capture with the 8-unit floor happens only on the first
                ' resize; after that the base radii follow the current radii whenever IsSelecting
                ' is False.
                Static _resizeStartPending As Boolean = True
                Static _baseRadiusX As Single = 0
                Static _baseRadiusY As Single = 0
                If _resizeStartPending Then

                    _baseRadiusX = Settings.MaskRadiusX
                    _baseRadiusY = Settings.MaskRadiusY
                    If _baseRadiusX < 8 Then _baseRadiusX = 8
                    If _baseRadiusY < 8 Then _baseRadiusY = 8

                    _resizeStartPending = False
                End If
                If IsSelecting = False Then
                    _baseRadiusX = Settings.MaskRadiusX
                    _baseRadiusY = Settings.MaskRadiusY
                End If
                ' Each radius is the pointer's distance from the center times 1.41421356, with a
                ' floor of 8. Example: center X 128 and pointer X 178 give 50, then about 70.7.
                Settings.MaskRadiusX = Math.Abs(Settings.MaskCenterX - ix)
                Settings.MaskRadiusY = Math.Abs(Settings.MaskCenterY - iy)

                Settings.MaskRadiusX = CSng(Settings.MaskRadiusX * 1.41421356)
                Settings.MaskRadiusY = CSng(Settings.MaskRadiusY * 1.41421356)
                If Settings.MaskRadiusX < 8 Then Settings.MaskRadiusX = 8
                If Settings.MaskRadiusY < 8 Then Settings.MaskRadiusY = 8

                If Settings.CoarseDrag Then
                    Settings.MaskRadiusX = Int(Settings.MaskRadiusX / 8) * 8
                    Settings.MaskRadiusY = Int(Settings.MaskRadiusY / 8) * 8
                End If

                ' While IsSelecting is set, the base aspect ratio is kept and only the diagonal
                ' follows the pointer. Example: base 40x20 (diagonal 44.72) and raw 60x60
                ' (diagonal 84.85) give a ratio of 1.897, so about 75.9x37.9. This runs after the
                ' coarse snap, so the result need not be a multiple of 8.
                If IsSelecting Then

                    Dim oldDiag, newDiag As Single
                    '対角線の比率を保ったまま compact化
                    oldDiag = CSng(Math.Sqrt(Math.Pow(_baseRadiusX, 2) + Math.Pow(_baseRadiusY, 2)))
                    newDiag = CSng(Math.Sqrt(Math.Pow(Settings.MaskRadiusX, 2) + Math.Pow(Settings.MaskRadiusY, 2)))
                    Settings.MaskRadiusX = newDiag / oldDiag * _baseRadiusX
                    Settings.MaskRadiusY = newDiag / oldDiag * _baseRadiusY
                    If Settings.MaskRadiusX < 8 Then Settings.MaskRadiusX = 8
                    If Settings.MaskRadiusY < 8 Then Settings.MaskRadiusY = 8

                End If
            Case 2
                _currentAngle = ComputeAngle(ix, iy, Settings.MaskCenterX, Settings.MaskCenterY)
                ' Adding 720 keeps the left side of Mod positive: pointer angle 10 with start 350
                ' gives (10 - 350 + 720) Mod 360 = 20. With coarse dragging, 47 snaps down to 40.
                Settings.MaskAngle = CInt((_currentAngle - _startAngle + 720) Mod 360)

                If Settings.CoarseDrag Then
                    Settings.MaskAngle = CInt(Int(Settings.MaskAngle / 10) * 10)
                End If

        End Select

        ' Overlays, the overlay box and the labels are redrawn on every move that reaches here.
        RenderOverlays()
        MaskOverlayBox.Refresh()
        RefreshLabels()

    End Sub
    Private Sub OnMaskOverlayMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskOverlayBox.MouseDown
        ' The press point is kept so MouseMove can ignore a move event at the same spot.
        _mouseDownX = e.X
        _mouseDownY = e.Y

        MaskContextMenu.Visible = False


        If e.Button() = MouseButtons.Right Then
            _isRightButton = True
        Else
            _isRightButton = False
        End If

        ' A left click while ExactFit is set only asks whether to release it. Yes switches to
        ' MaskTab, pauses one second on the UI thread, clears ExactFit and TextWatermark in both
        ' Settings and the checkboxes, and returns. No ends the handler as well, so no drag mode
        ' is set in either case.
        If Settings.ExactFit AndAlso e.Button() = MouseButtons.Left Then
            Dim st As String
            st = "完全一致状態を解除しますか"
            Dim ret As Integer
            ret = Settings.ShowDialogMessage(st, MsgBoxStyle.YesNo)
            If ret = MsgBoxResult.Yes Then
                MainTabs.SelectedTab = MaskTab
                MaskTab.Refresh()
                Threading.Thread.Sleep(1000)


                Settings.ExactFit = False
                ExactMatchCheckBox.Checked = False
                TextWatermarkCheckBox.Checked = False
                Settings.TextWatermark = False

                Exit Sub
            End If
        ElseIf Settings.TextWatermark AndAlso e.Button() = MouseButtons.Left Then
            Dim st As String
            st = "透かし合成状態を解除しますか"
            Dim ret As Integer
            ret = Settings.ShowDialogMessage(st, MsgBoxStyle.YesNo)
            If ret = MsgBoxResult.Yes Then
                MainTabs.SelectedTab = SettingsTab
                SettingsTab.Refresh()
                Threading.Thread.Sleep(1000)

                TextWatermarkCheckBox.Checked = False

                Exit Sub
            End If

        Else


            SkipFontFit = True
            Dim rt As Single
            Dim ix, iy As Integer
            rt = 256 / MaskOverlayBox.Width
            ix = e.X * rt
            iy = e.Y * rt

            ' Presses that map outside OverlayImage are ignored and leave _dragMode as it was.
            If ix < 0 Then Exit Sub
            If iy < 0 Then Exit Sub
            If ix >= OverlayImage.Width Then Exit Sub
            If iy >= OverlayImage.Height Then Exit Sub
            '選択されたモードにより動作が異なる

            If Settings.AllowRotate Then
                _dragMode = 2
                ' Stores pointer angle minus current rotation, so the first move leaves MaskAngle
                ' unchanged and rotation then follows the pointer. Example: MaskAngle 30 and pointer at
                ' 100 give start 70; moving to 110 gives MaskAngle 40.
                _startAngle = CSng(((ComputeAngle(ix, iy, Settings.MaskCenterX, Settings.MaskCenterY) - Settings.MaskAngle + 720) Mod 360))
            ElseIf Settings.AllowScale Then
                _dragMode = 1
            ElseIf Settings.TouchPanel Then
                _dragMode = 0
            Else
                Dim c As Color
                c = OverlayImage.GetPixel(ix, iy)

                ' Red 255 means resize, otherwise blue 255 means rotate, otherwise move. Red is
                ' tested first, so a white pixel (255, 255, 255) gives resize.
                If c.R = 255 Then
                    _dragMode = 1
                ElseIf c.B = 255 Then
                    _dragMode = 2
                    _startAngle = CSng(((ComputeAngle(ix, iy, Settings.MaskCenterX, Settings.MaskCenterY) - Settings.MaskAngle + 720) Mod 360))
                Else
                    _dragMode = 0
                End If
            End If

            ' _needsRedraw is cleared before this RenderOverlays call, unlike the True value set
            ' before the calls in LoadSelectedMask.
            _needsRedraw = False

            RenderOverlays()
            MaskOverlayBox.Refresh()
            _guideTicksLeft = 1
            RefreshLabels()

        End If

    End Sub


#End Region


    ''' <summary>
    ''' The body is empty, so calling it has no effect on any state.
    ''' </summary>
    Private Sub NoOpHandler(ByVal value1 As System.Object, ByVal value2 As System.Object, ByVal value3 As System.Object, ByVal value4 As System.Object, ByVal value5 As System.Object, ByVal value6 As System.Object, ByVal value7 As System.Object, ByVal value8 As System.Object)
    End Sub




End Class
End Namespace
