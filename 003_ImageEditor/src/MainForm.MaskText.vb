' Handles the mask and text-mask side of the editor form: trimming transparent borders from
' RegionImage, resetting the mask geometry, loading a mask image scaled to _baseBitmap, rendering
' Settings.Word with the stored font style, and choosing and dragging crop handles on
' CroppedImageBox. Several handlers run the same sequence: RenderOverlays and UpdatePreview, then
' ApplyCrop, then those two again, then ResizeImagePreviews. Settings carries the shared state.
' Its word and font flags feed ApplyFontStyle, which RenderTextPreview, MeasureTextSize and
' BuildMaskTextImage each call after dividing a base point size by line count plus longest line.
' Its Crop fields are reset by ComputeSelectionRect and moved by mouse drags, while
' _isAutoProcessing makes some handlers skip their redraws.
Imports System.IO

Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Crops RegionImage in place to the box bounded by the first row or column with a nonzero
    ''' alpha pixel found from each edge. Only the alpha channel is tested, through GetPixel, and
    ''' the result replaces RegionImage as a 32bpp ARGB clone of that rectangle.
    ''' </summary>
    Private Sub TrimTransparentBorder()

        ' These starting values are placeholders; all four are reset to the full image bounds
        ' before any scan runs.
        Dim y1 As Integer = -10
        Dim y2 As Integer = 100000
        Dim x1 As Integer = -10
        Dim x2 As Integer = 100000
        Dim col As System.Drawing.Color
        Dim w As Integer = RegionImage.Width - 1
        Dim h As Integer = RegionImage.Height - 1
        ' Only a band of bandDepth + 1 rows or columns is searched at each edge. Example: width 1000
        ' gives w = 999, and bandDepth = 999 / 256 = 3.9 rounds to 4, so rows 0..4 are checked.
        Dim bandDepth As Integer = w / 256
        If bandDepth <= 1 Then bandDepth = 1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer


        ' Images whose last column or row index is under 5 (width or height below 6 pixels) are
        ' left unchanged.
        If w < 5 Or h < 5 Then Exit Sub

        y1 = 0
        y2 = h
        x1 = 0
        x2 = w
        ' If the whole band is transparent, y1 is left at bandDepth, so the top trim never exceeds bandDepth
        ' rows. The other three edges behave the same way.
        For j = 0 To bandDepth
            y1 = j
            For i = 0 To w
                col = RegionImage.GetPixel(i, j)
                If col.A <> 0 Then
                    y1 = j
                    ' Assigning 10000 to both counters ends the inner and outer loops after this
                    ' pixel, since each Next then finds its counter past the upper bound.
                    i = 10000
                    j = 10000
                End If
            Next
        Next
        For j = h To h - bandDepth Step -1
            y2 = j
            For i = 0 To w
                col = RegionImage.GetPixel(i, j)
                If col.A <> 0 Then
                    y2 = j
                    i = 10000
                    ' In the descending loop, j = -1 makes the outer Next step below h -
                    ' bandDepth, which ends the bottom scan.
                    j = -1
                End If
            Next
        Next

        For k = 0 To bandDepth
            x1 = k
            For l = 0 To h
                ' The column scans index pixels as (k, l), with k the column and l the row, the
                ' reverse of the row scans above.
                col = RegionImage.GetPixel(k, l)
                If col.A <> 0 Then
                    x1 = k
                    l = 10000
                    k = 10000
                End If
            Next
        Next
        For k = w To w - bandDepth Step -1
            x2 = k
            For l = 0 To h
                col = RegionImage.GetPixel(k, l)
                If col.A <> 0 Then
                    x2 = k
                    k = -1
                    l = 10000
                End If
            Next
        Next
        ' Edges are inclusive, hence the + 1. Example: width 1000 with opaque pixels from column 2
        ' to column 997 gives x1 = 2, x2 = 997 and a rectangle width of 996.
        Dim rc As New System.Drawing.Rectangle(x1, y1, x2 - x1 + 1, y2 - y1 + 1)
        RegionImage = RegionImage.Clone(rc, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

    End Sub

    ''' <summary>
    ''' Rebuilds the mask layout from defaults. ComputeCanvasLayout resets the mask centre, radii
    ''' and angle, and LoadSelectedMask runs next. The overlays and preview are redrawn both before
    ''' and after ApplyCrop, so the second pass reflects anything ApplyCrop changed.
    ''' </summary>
    Private Sub OnFullSizeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullSizeButton.Click

        ' _isRebuildingLayout stays True for the whole rebuild and is cleared before the labels are
        ' refreshed.
        _isRebuildingLayout = True
        RenderOverlays()

        ComputeCanvasLayout()

        LoadSelectedMask()

        RenderOverlays()
        UpdatePreview()

        ApplyCrop()

        RenderOverlays()
        UpdatePreview()

        ResizeImagePreviews()

        _isRebuildingLayout = False
        RefreshLabels()

    End Sub

    ''' <summary>
    ''' _sourceImage must be loaded, since its Width and Height are divisors below. The factor
    ''' unitScale makes the longer preview side 128 units whatever the box size.
    ''' </summary>
    Public Sub ComputeCanvasLayout()

        Dim unitScale As Single

        ' Width / 2 * unitScale comes to 128 for any nonzero box width, up to Single rounding.
        ' Example: a 400-pixel box gives unitScale 0.64 and 200 * 0.64 = 128.
        unitScale = (256 / MaskOverlayBox.Width)
        Settings.MaskCenterX = (MaskOverlayBox.Width / 2) * unitScale
        Settings.MaskCenterY = (MaskOverlayBox.Height / 2) * unitScale
        Settings.MaskRadiusX = Settings.MaskCenterX
        Settings.MaskRadiusY = Settings.MaskCenterY
        ' MaskAngle = 0 is the only assignment in this block that neither branch below overwrites.
        Settings.MaskAngle = 0

        ' Frame values keep the source aspect, while the shorter Preview side is raised to match
        ' the longer one. Example: box 512 x 512 and source 800 x 400 give unitScale = 0.5, Frame
        ' 128 x 64 and Preview 128 x 128.
        If _sourceImage.Width >= _sourceImage.Height Then
            Settings.MaskCenterX = (MaskOverlayBox.Width / 2) * unitScale
            Settings.MaskCenterY = (MaskOverlayBox.Height / 2) * (_sourceImage.Height / _sourceImage.Width) * unitScale
            ' The radii are copied before the centre is adjusted, so they keep the aspect-scaled
            ' values while the centre does not.
            Settings.MaskRadiusX = Settings.MaskCenterX
            Settings.MaskRadiusY = Settings.MaskCenterY
            ' (a - b) / 2 * 2 equals a - b under floating division, so MaskCenterY ends equal to
            ' MaskCenterX.
            Settings.MaskCenterY += (Settings.MaskCenterX - Settings.MaskCenterY) / 2 * 2
        Else
            ' Portrait example: box 512 x 512 and source 300 x 600 give MaskCenterX = 256 * 0.5 *
            ' 0.5 = 64 and MaskCenterY = 128. That makes RadiusX 64 and RadiusY 128, and
            ' MaskCenterX is then raised to 128.
            Settings.MaskCenterX = (MaskOverlayBox.Height / 2) * (_sourceImage.Width / _sourceImage.Height) * unitScale
            Settings.MaskCenterY = (MaskOverlayBox.Width / 2) * unitScale
            Settings.MaskRadiusX = Settings.MaskCenterX
            Settings.MaskRadiusY = Settings.MaskCenterY
            Settings.MaskCenterX += (Settings.MaskCenterY - Settings.MaskCenterX) / 2 * 2
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick an image file, checks it with _settingsFile.VerifyRoundTrip, stretches it
    ''' to the size of _baseBitmap and shows it in BaseMaskBox. It then applies preset 0 and reruns
    ''' the render, crop and resize sequence. Each of the three return paths calls RestoreTopMost to
    ''' pair the SuspendTopMost at the start.
    ''' </summary>
    Private Sub OpenMaskImage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadMaskButton.Click

        Dim maskSource As Bitmap
        Dim stretched As Bitmap
        Dim usable As Boolean
        Dim maskPath As String
        Dim g As Graphics

        SuspendTopMost()

        ' Creating the folder first means GetFiles below always has a directory to list.
        If System.IO.Directory.Exists(MaskImageFolder) = False Then
            System.IO.Directory.CreateDirectory(MaskImageFolder)
        End If

        Dim files() = System.IO.Directory.GetFiles(MaskImageFolder)
        ' An empty mask folder opens the dialog in the user's Pictures folder instead.
        If files.Length = 0 Then
            OpenMaskDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Else
            OpenMaskDialog.InitialDirectory = MaskImageFolder
        End If

        OpenMaskDialog.Filter = "イメージ|" & ImageFilterPattern & "|JPEG形式|*.jpg;*.jpeg;*.jpe;*.jfif;|PNG形式|*.png;|BMP形式|*.bmp;*.dib;|TIFF形式|*.tiff;*.tif;|GIF形式|*.gif"
        ' The appended text starts with ";|", which closes the GIF pattern list before the Webp
        ' description and pattern pair.
        If Settings.IsWebpSupported = True Then OpenMaskDialog.Filter += ";|Webp形式|*.webp"

        If OpenMaskDialog.ShowDialog() = DialogResult.Cancel Then
            RestoreTopMost()
            Exit Sub
        End If

        maskPath = OpenMaskDialog.FileName

        ' usable starts False, so the file is rejected unless the VerifyRoundTrip call leaves it
        ' True.
        usable = False
        _settingsFile.VerifyRoundTrip(maskPath, usable)
        If usable = False Then
            Settings.ShowDialogMessage("このファイルはマスク画像には使えません")
            RestoreTopMost()
            Exit Sub
        End If
        ' MaskFile is stored only after the check passes, so a rejected file never replaces the
        ' previous setting.
        Settings.MaskFile = maskPath

        ' Image.FromFile keeps the file open until the image is disposed; maskSource is disposed
        ' once its pixels have been drawn into stretched.
        maskSource = CType(Bitmap.FromFile(maskPath), Bitmap)
        stretched = New Bitmap(_baseBitmap.Width, _baseBitmap.Height)
        g = System.Drawing.Graphics.FromImage(stretched)
        ' DrawImage with an explicit width and height scales the mask to exactly the size of
        ' _baseBitmap, whatever its own aspect ratio. Example: a 100 x 100 mask over an 800 x 600
        ' base becomes 800 x 600.
        g.DrawImage(maskSource, 0, 0, stretched.Width, stretched.Height)
        g.Dispose()
        ' A clone goes to the picture box, so disposing stretched does not affect what it shows.
        BaseMaskBox.Image = CType(stretched.Clone, Image)
        maskSource.Dispose()
        stretched.Dispose()

        ' ShapeIndex is reset to 0 so that preset 0 is applied for the new mask.
        Settings.ShapeIndex = 0
        If Settings.ShapeIndex = 0 Then SelectPreset0(sender, Nothing)

        RenderOverlays()
        UpdatePreview()

        ApplyCrop()

        RenderOverlays()
        UpdatePreview()

        ResizeImagePreviews()
        RestoreTopMost()

    End Sub

    ''' <summary>
    ''' Stores the check box state and mirrors it onto InvertMenuItem. Unless _isAutoProcessing is
    ''' set, it then redraws the preview, applies the crop and refreshes labels and overlays.
    ''' </summary>
    Private Sub OnInvertChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InvertCheckBox.CheckedChanged

        Settings.InvertBlackWhite = InvertCheckBox.Checked
        If Settings.InvertBlackWhite <> InvertMenuItem.Checked Then
            InvertMenuItem.Checked = Settings.InvertBlackWhite
        End If

        ' During automatic processing the setting and menu item are still updated; only the redraw
        ' steps are skipped.
        If _isAutoProcessing = True Then Exit Sub

        UpdatePreview()

        ApplyCrop()

        RefreshLabels()
        RenderOverlays()

        UpdatePreview()

    End Sub

    ''' <summary>
    ''' Validates each edit of MaskTextBox. Accepted text is normalised to CRLF line breaks, saved
    ''' in Settings.Word and rendered.
    ''' </summary>
    Private Sub OnMaskTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskTextBox.TextChanged

        Dim typedText As String
        Dim usable As Boolean

        typedText = MaskTextBox.Text

        usable = False
        _settingsFile.VerifyRoundTrip(typedText, usable)
        If usable = False Then
            Settings.ShowDialogMessage("この文字は使えません")
            ' Putting Settings.Word back raises TextChanged again. That run checks the earlier
            ' word, which this handler stored only after it passed the same check.
            MaskTextBox.Text = Settings.Word
            Exit Sub
        End If

        ' Mono's text box breaks lines with LF alone; the line count (WordLineCount) counts CR, so LF becomes
        ' CRLF (no-op on Windows).
        Settings.Word = Replace(Replace(MaskTextBox.Text, vbCrLf, vbLf), vbLf, vbCrLf)

        RenderTextPreview()
        ' _fadeSteps is set to 10 after the preview is rendered, as ChooseFont does after a font
        ' change.
        _fadeSteps = 10

    End Sub

    ''' <summary>
    ''' Draws Settings.Word in black on white at a point size chosen from its line count and longest
    ''' line, and puts a copy in TextMaskBox. It reloads the mask when shape 100 is selected and
    ''' frames the thumbnail with MaskTabHighlightLabel. The bitmap size comes from MeasureTextSize,
    ''' which repeats the same size rule.
    ''' </summary>
    Private Sub RenderTextPreview()

        Dim textBitmap As Bitmap
        Dim lineBreaks As Integer
        Dim textFont As System.Drawing.Font
        Dim longestLine As Integer
        Dim sizeDivisor As Integer
        Dim g As System.Drawing.Graphics
        Dim temp2 As Integer
        Dim temp3 As Integer
        Dim measuredWidth As Integer
        Dim wordText As String
        Dim i As Integer
        Dim pointSize As Integer
        Dim thumbLeft As Integer
        Dim thumbTop As Integer
        Dim thumbWidth As Integer
        Dim thumbHeight As Integer
        Dim measuredHeight As Integer

        ' Skipped only while initialising and busy, unless ShapeIndex is 100.
        If _isAutoProcessing = True Then
            If _skipDisplayUpdates = True Then
                If Settings.ShapeIndex <> 100 Then Exit Sub
            End If
        End If

        wordText = Settings.Word
        ' An empty word is drawn as a single space, so the counts below give one line of length 1.
        ' MeasureTextSize measures Settings.Word itself, not this substitute.
        If wordText = "" Then wordText = " "

        lineBreaks = 0
        longestLine = 0
        temp2 = 0

        ' A line break is counted on CR only; LF is skipped, so CRLF counts once. lineBreaks ends as
        ' the number of breaks and longestLine as the longest line length.
        For i = 1 To Len(wordText)
            If Mid(wordText, i, 1) = vbCr Then
                lineBreaks += 1
                temp2 = 0
            Else
                If Mid(wordText, i, 1) = vbLf Then
                Else
                    temp2 += 1
                    If temp2 >= longestLine Then
                        longestLine = temp2
                    End If
                End If
            End If
        Next

        ' WordLineCount is breaks plus one. For the text AB, CRLF, CDE the loop gives lineBreaks 1
        ' and longestLine 3, so WordLineCount is 2.
        Settings.WordLineCount = lineBreaks + 1

        pointSize = 1024
        textFont = New Font(Settings.WordFontName, pointSize)

        sizeDivisor = longestLine + lineBreaks + 1
        ' The size starts at 1024 points and is divided only when longestLine + lineBreaks + 1
        ' exceeds 6. Example: HELLO WORLD (11 characters, no breaks) gives divisor 12 and 1024 /
        ' 12 = 85.33, stored as 85. A 100-character line gives 10.24, stored as 10 and then raised
        ' to 12 by the floor.
        If sizeDivisor > 6 Then pointSize = pointSize / sizeDivisor
        If pointSize < 12 Then pointSize = 12

        ' ApplyFontStyle only replaces the font it is given, so the first one is done with here.
        textFont.Dispose()
        ApplyFontStyle(pointSize, textFont)

        temp2 = pointSize * longestLine * 1.7
        temp3 = pointSize * (lineBreaks + 1) * 2 * 0.7

        ' The ByRef Object arguments come back holding Single sizes and are converted to the
        ' Integer variables on return, rounding to the nearest whole pixel. The bitmap then adds 2
        ' pixels of width and 1 of height.
        Call MeasureTextSize(measuredWidth, measuredHeight)
        textBitmap = New Bitmap(measuredWidth + 2, measuredHeight + 1)
        g = Graphics.FromImage(textBitmap)

        g.FillRectangle(Brushes.White, 0, 0, textBitmap.Width, textBitmap.Height)
        ' The text is drawn at the bitmap origin with the styled font that ApplyFontStyle
        ' returned.
        g.DrawString(wordText, textFont, System.Drawing.Brushes.Black, 0, 0)
        g.Dispose()
        textFont.Dispose()
        ' A clone goes to TextMaskBox, so disposing textBitmap leaves the preview intact. The
        ' image it replaces is read nowhere else (LoadSelectedMask clones it), so it is disposed.
        Dim oldThumbnail As Image = TextMaskBox.Image
        TextMaskBox.Image = CType(textBitmap.Clone, Image)
        If oldThumbnail IsNot Nothing Then oldThumbnail.Dispose()

        textBitmap.Dispose()

        ' Shape 100 is also the one case the guard at the top lets through during automatic
        ' processing. Only for that shape is the new text image loaded as the mask straight away.
        If Settings.ShapeIndex = 100 Then LoadSelectedMask()

        thumbLeft = TextMaskBox.Left
        thumbTop = TextMaskBox.Top
        thumbWidth = TextMaskBox.Width
        thumbHeight = TextMaskBox.Height

        ' MaskTabHighlightLabel sits 4 pixels outside TextMaskBox on every side, framing it.
        MaskTabHighlightLabel.Left = thumbLeft - 4
        MaskTabHighlightLabel.Top = thumbTop - 4
        MaskTabHighlightLabel.Width = thumbWidth + 8
        MaskTabHighlightLabel.Height = thumbHeight + 8

        ' Refresh repaints StatusLabel immediately rather than waiting for the next paint message.
        StatusLabel.Refresh()

    End Sub

    ''' <summary>
    ''' Repeats the sizing rule of RenderTextPreview, with its floor of 12.
    ''' </summary>
    Private Sub MeasureTextSize(ByRef textWidth As Object, ByRef textHeight As Object)

        Dim measureBitmap As Bitmap
        Dim temp As Integer
        Dim textFont As System.Drawing.Font
        Dim longestLine As Integer
        Dim sizeDivisor As Integer
        Dim g As System.Drawing.Graphics
        Dim lineLength As Integer
        Dim wordText As String
        Dim i As Integer

        Dim siz As SizeF

        wordText = Settings.Word
        If wordText = "" Then wordText = " "

        temp = 0
        longestLine = 0
        lineLength = 0


        ' temp holds the break count during this loop and is reused as the point size afterwards.
        For i = 1 To Len(wordText)
            If Mid(wordText, i, 1) = vbCr Then
                temp += 1
                lineLength = 0
            Else
                If Mid(wordText, i, 1) = vbLf Then
                Else
                    lineLength += 1
                    If lineLength >= longestLine Then
                        longestLine = lineLength
                    End If
                End If
            End If
        Next

        sizeDivisor = longestLine + temp + 1
        temp = 1024
        ' CType rounds the quotient to the nearest Integer, giving the same size as the implicit
        ' conversion in RenderTextPreview.
        If sizeDivisor > 6 Then temp = CType(temp / sizeDivisor, Integer)
        If temp < 12 Then temp = 12

        textFont = New Font(Settings.WordFontName, temp)

        textFont.Dispose()
        Call ApplyFontStyle(temp, textFont)


        ' The 300 x 300 bitmap only supplies a Graphics for MeasureString; its size does not bound
        ' the measured result.
        measureBitmap = New Bitmap(300, 300)
        g = Graphics.FromImage(measureBitmap)

        ' An empty word is measured as it is, without the space substituted for the counts.
        siz = g.MeasureString(Settings.Word, textFont)
        textWidth = siz.Width
        textHeight = siz.Height
        g.Dispose()
        measureBitmap.Dispose()
        textFont.Dispose()

    End Sub

    ''' <summary>
    ''' Measures where the rendered Settings.Word ends by drawing calibration glyphs. A small cell
    ''' bitmap gives the character and line pitch, and a layout bitmap sampled line by line gives
    ''' the right-most red edge and the start of the trailing run of red-marked lines. Results come
    ''' back through textWidth and textHeight, along with Settings.WordLineCount. Every bitmap drawn
    ''' here is disposed before return.
    ''' </summary>
    Private Sub BuildMaskTextImage(ByRef textWidth As Object, ByRef textHeight As Object)

        Dim wordText As String
        Dim i As Integer
        Dim lineBreaks As Integer
        Dim lineLength As Integer
        Dim longestLine As Integer
        Dim textFont As System.Drawing.Font
        Dim sizeDivisor As Integer
        Dim pointSize As Integer
        Dim tempbmp As Bitmap
        Dim layoutGraphics As System.Drawing.Graphics
        Dim markerText As String
        Dim cellBitmap As Bitmap
        Dim cellGraphics As System.Drawing.Graphics
        Dim layoutBitmap As Bitmap
        Dim probeColor As Color
        Dim tempe As Integer
        Dim tempf As Integer
        Dim currentChar As String
        Dim sawRed As Integer
        Dim redStart As Integer
        Dim limeStartX As Integer
        Dim redResumeX As Integer
        Dim redStartY As Integer
        Dim redResumeY As Integer
        Dim lineEnds() As Integer
        Dim tempt() As Integer
        Dim isMarkedLine() As Object
        Dim cellWidth As Integer
        Dim cellLeft As Integer
        Dim lineHeight As Integer
        Dim cellTop As Integer
        Dim bitmapHeight As Integer
        Dim bitmapWidth As Integer
        Dim x As Integer
        Dim y As Integer
        Dim markedRunStart As Integer

        wordText = Settings.Word
        If wordText = "" Then wordText = " "

        lineBreaks = 0
        lineLength = 0
        longestLine = 0

        For i = 1 To Len(wordText)
            If Mid(wordText, i, 1) = vbCr Then
                lineBreaks += 1
                lineLength = 0
            Else
                If Mid(wordText, i, 1) = vbLf Then
                Else
                    lineLength += 1
                    If lineLength >= longestLine Then
                        longestLine = lineLength
                    End If
                End If
            End If
        Next

        Settings.WordLineCount = lineBreaks + 1
        sizeDivisor = longestLine + lineBreaks + 1
        pointSize = 256
        ' The base size here is 256 points rather than 1024, with the same divisor rule and floor
        ' of 12. Example: 11 characters on one line give 256 / 12 = 21.33, rounded to 21.
        If sizeDivisor > 6 Then pointSize = CType(pointSize / sizeDivisor, Integer)
        If pointSize < 12 Then pointSize = 12
        textFont = New Font(Settings.WordFontName, pointSize)
        textFont.Dispose()
        Call ApplyFontStyle(pointSize, textFont)

        bitmapWidth = pointSize * longestLine * 1.7 + 1
        bitmapHeight = pointSize * (lineBreaks + 1) * 2 * 0.7

        markerText = ""

        tempbmp = New Bitmap(bitmapWidth, bitmapHeight)
        ' The cell bitmap is pointSize * 3 pixels on each side, and every scan below stays within
        ' that range.
        cellBitmap = New Bitmap(pointSize * 3, pointSize * 3)
        cellGraphics = Graphics.FromImage(cellBitmap)
        ' Two rows of two squares are drawn in red, then the same rows with only their first
        ' square are drawn in lime at the same origin. The scans below look for the lime-to-red
        ' changes between them.
        cellGraphics.DrawString("■■" & vbNewLine & "■■", textFont, Brushes.Red, 0, 0)
        cellGraphics.DrawString("■  " & vbNewLine & "■  ", textFont, Brushes.Lime, 0, 0)
        cellGraphics.Dispose()

        redStart = 0
        ' redStart is the first t on the diagonal (t, t) whose red channel exceeds 100. Both scans
        ' in the next loop run along row redStart and column redStart. Setting tempf to pointSize
        ' * 3 ends this loop at the first hit.
        For tempf = 0 To (pointSize * 3) - 1
            probeColor = cellBitmap.GetPixel(tempf, tempf)
            If probeColor.R > 100 Then
                redStart = tempf
                tempf = pointSize * 3
            End If
        Next
        ' In the row scan, limeStartX is where lime starts. redResumeX goes to -1 once lime ends, then takes
        ' the column where red resumes. The column scan does the same with red only.
        For tempf = 0 To (pointSize * 3) - 1
            probeColor = cellBitmap.GetPixel(tempf, redStart)
            If limeStartX > 0 And redResumeX = 0 Then
                If probeColor.G = 0 Then
                    redResumeX = -1
                End If
            End If

            If limeStartX > 0 And redResumeX = -1 Then
                If probeColor.R > 100 Then
                    redResumeX = tempf
                End If
            End If

            If limeStartX = 0 Then
                If probeColor.G > 100 Then
                    limeStartX = tempf
                End If
            End If

            probeColor = cellBitmap.GetPixel(redStart, tempf)
            If redStartY > 0 And redResumeY = 0 Then
                If probeColor.R = 0 Then
                    redResumeY = -1
                End If
            End If

            If redStartY > 0 And redResumeY = -1 Then
                If probeColor.R > 100 Then
                    redResumeY = tempf
                End If
            End If

            If redStartY = 0 Then
                If probeColor.R > 100 Then
                    redStartY = tempf
                End If
            End If
        Next

        ' cellWidth is the horizontal cell pitch and lineHeight the line pitch. cellLeft and cellTop
        ' are the left and top offsets of the first cell. Example: lime starting at column 3 and
        ' red resuming at 35 gives cellWidth = 32.
        cellWidth = redResumeX - limeStartX
        cellLeft = limeStartX

        lineHeight = redResumeY - redStartY
        cellTop = redStartY

        bitmapWidth = pointSize * (longestLine + 1) * 2.5
        bitmapHeight = pointSize * (lineBreaks + 1) * 2.5
        layoutBitmap = New Bitmap(bitmapWidth, bitmapHeight)
        layoutGraphics = Graphics.FromImage(layoutBitmap)

        currentChar = ""
        For tempe = 1 To Len(wordText)
            currentChar = Mid(wordText, tempe, 1)
            If currentChar = vbCr Then
                ' Each CR in the word is followed by an extra square and another CR, and the
                ' marker text ends with two more squares on separate lines.
                markerText = markerText & currentChar & "■" & vbCr
            Else
                markerText = markerText & currentChar
            End If
        Next
        markerText = markerText & "■" & vbNewLine & "■"

        layoutGraphics.DrawString(markerText, textFont, Brushes.Red, 0, 0)
        ' The red marker text is drawn first and the word in blue over it, so a sample reads red
        ' only where no blue glyph covers the marker.
        layoutGraphics.DrawString(wordText, textFont, Brushes.Blue, 0, 0)

        ' lineEnds gets lineBreaks + 3 slots and isMarkedLine lineBreaks + 2. The loops below use
        ' indices 0 to lineBreaks + 1, one line beyond WordLineCount.
        ReDim lineEnds(lineBreaks + 1 + 1)
        ReDim tempt(lineBreaks + 1 + 1)
        ReDim isMarkedLine(lineBreaks + 1)

        ' isMarkedLine(n) records whether the centre of the first cell on line n shows red. The
        ' bitmap must contain every sample point, or GetPixel throws ArgumentOutOfRangeException.
        For tempe = 0 To lineBreaks + 1
            ' cellTop * 0 removes the top offset, so the sample row is tempe * lineHeight +
            ' lineHeight / 2, the middle of line tempe, at column cellWidth / 2. Example:
            ' lineHeight 30 samples rows 15, 45, 75 and so on.
            tempf = cellTop * 0 + tempe * lineHeight + lineHeight / 2
            probeColor = layoutBitmap.GetPixel(cellWidth / 2, tempf)

            If probeColor.R > 100.0 Then
                isMarkedLine(tempe) = True
            Else
                isMarkedLine(tempe) = False
            End If
        Next
        markedRunStart = lineBreaks + 1

        ' markedRunStart becomes the first index of the run of True entries that ends at the last line. If
        ' the last line is not red, it stays lineBreaks + 1. Example: F, F, T, T gives markedRunStart = 2,
        ' so textHeight = cellTop + 2 * lineHeight.
        For tempe = lineBreaks + 1 To 1 Step -1
            If isMarkedLine(tempe) = True Then
                For tempf = tempe To 0 Step -1
                    If isMarkedLine(tempf) = True Then
                        markedRunStart = tempf
                    Else
                        tempf = 0
                    End If
                Next
            Else
                tempe = 0
            End If
        Next
        textHeight = cellTop + lineHeight * markedRunStart

        ' A black 24-pixel line is drawn across the first cell at the computed height, on the
        ' layout bitmap only.
        Dim markPen As New Pen(System.Drawing.Color.Black, 24)
        layoutGraphics.DrawLine(markPen, 0, textHeight, cellWidth + cellLeft, textHeight)
        markPen.Dispose()
        For tempe = 0 To lineBreaks + 1
            sawRed = 0
            ' Scans each line leftwards from longestLine * cellWidth + pointSize for the first pixel
            ' with no red after one with red above 150. GoTo leaves the scan at the first hit. The
            ' largest hit over all lines becomes textWidth.
            For tempf = longestLine * cellWidth + 1 * pointSize To 0 Step -1
                x = tempf
                ' The * 0 drops the half-line term, so each line is probed 3 pixels below cellTop
                ' + tempe * lineHeight.
                y = cellTop + 3 + tempe * lineHeight + lineHeight / 2 * 0
                probeColor = layoutBitmap.GetPixel(x, y)
                If probeColor.R > 150 And sawRed = 0 Then
                    sawRed = 1
                End If

                If probeColor.R = 0 And sawRed = 1 Then
                    lineEnds(tempe) = x
                    tempf = longestLine + 2
                    layoutGraphics.FillRectangle(Brushes.Lime, x, y, pointSize, pointSize)
                    GoTo here1
                End If
            Next
            ' This is reached only when the scan finds no red-then-clear edge. lineEnds(tempe)
            ' keeps its initial 0, and a gray square is drawn at that column on the row of the
            ' scan's final step.
            layoutGraphics.FillRectangle(Brushes.Gray, lineEnds(tempe), y, pointSize, pointSize)
here1:
        Next

        x = 0
        y = 0

        ' textWidth is the largest lineEnds entry, and ties keep the earlier line. x and y end at
        ' that line's edge, where a # is drawn. Example: line ends 120, 180 and 0 give textWidth
        ' 180.
        For tempe = 0 To lineBreaks + 1
            If x < lineEnds(tempe) Then
                x = lineEnds(tempe)
                y = cellTop + 3 + tempe * lineHeight + lineHeight / 2 * 0
            End If
        Next
        textWidth = x

        layoutGraphics.DrawString("#", textFont, Brushes.Black, x, y)

        Dim shade As New SolidBrush(System.Drawing.Color.FromArgb(100, 255, 0, 0))
        ' The translucent red fill marks the measured width and height on the layout bitmap.
        layoutGraphics.FillRectangle(shade, 0, 0, textWidth, textHeight)
        shade.Dispose()
        layoutGraphics.Dispose()
        textFont.Dispose()

        tempbmp.Dispose()
        tempbmp = CType(layoutBitmap.Clone, Bitmap)

        cellBitmap.Dispose()

        layoutBitmap.Dispose()
        tempbmp.Dispose()

    End Sub

    ''' <summary>
    ''' Bold comes from WordBold, italic from WordItalic and underline from WordUnderline, as ChooseFont
    ''' stores them; strikeout is never applied. Settings.WordFontName holds the font family name.
    ''' </summary>
    Private Sub ApplyFontStyle(ByVal fontSize As Integer, ByRef targetFont As Font)
        Dim bold As Boolean
        Dim italic As Boolean, underline As Boolean
        Dim fontName As String
        bold = Settings.WordBold
        italic = Settings.WordItalic
        underline = Settings.WordUnderline

        fontName = Settings.WordFontName

        ' The eight branches cover every combination of the three flags, with sizes in points.
        ' Each builds a new Font and assigns it through targetFont, so any Font passed in is
        ' replaced without being disposed; the three measuring methods dispose theirs before
        ' calling.
        If bold = True Then
            If italic = True Then
                If underline = True Then
                    targetFont = New Font(fontName, fontSize, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
                Else
                    targetFont = New Font(fontName, fontSize, FontStyle.Bold Or FontStyle.Italic)
                End If
            Else
                If underline = True Then
                    targetFont = New Font(fontName, fontSize, FontStyle.Bold Or FontStyle.Underline)
                Else
                    targetFont = New Font(fontName, fontSize, FontStyle.Bold)
                End If
            End If
        Else
            If italic = True Then
                If underline = True Then
                    targetFont = New Font(fontName, fontSize, FontStyle.Italic Or FontStyle.Underline)
                Else
                    targetFont = New Font(fontName, fontSize, FontStyle.Italic)
                End If
            Else
                If underline = True Then
                    targetFont = New Font(fontName, fontSize, FontStyle.Underline)
                Else
                    targetFont = New Font(fontName, fontSize)
                End If
            End If
        End If

    End Sub

    Private Sub ChooseFont(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontButton.Click

        Dim currentFont As Font
        Dim boxStyle As FontStyle

        SuspendTopMost()

        ' currentFont starts as Nothing and is filled by ApplyFontStyle with the stored family and
        ' style at 12 points, which seeds the dialog.
        Call ApplyFontStyle(12, currentFont)
        FontChooser.Font = currentFont

        If FontChooser.ShowDialog() = DialogResult.Cancel Then
            RestoreTopMost()
            Exit Sub
        End If

        Settings.WordFontName = FontChooser.Font.Name
        FontNameLabel.Text = Settings.WordFontName
        ' Strikeout is masked off for MaskTextBox, which keeps its own size. The size chosen in
        ' the dialog is not stored anywhere.
        boxStyle = FontChooser.Font.Style And Not FontStyle.Strikeout
        MaskTextBox.Font = New Font(Settings.WordFontName, MaskTextBox.Font.Size, boxStyle)

        ' The three style flags must be stored before RenderTextPreview, because it rebuilds the
        ' font through ApplyFontStyle, which reads them.
        Settings.WordBold = FontChooser.Font.Bold
        Settings.WordItalic = FontChooser.Font.Italic
        Settings.WordUnderline = FontChooser.Font.Underline

        RenderTextPreview()
        _fadeSteps = 10

        RenderOverlays()
        UpdatePreview()

        ApplyCrop()

        RenderOverlays()
        UpdatePreview()

        ResizeImagePreviews()

        RestoreTopMost()

    End Sub

    ''' <summary>
    ''' Resets the crop box to the full preview and copies _sourceImage into _backupImage while
    ''' _isBackupMode is True. This flag is cleared only after RefreshLabels, unlike
    ''' OnFullSizeClick, which clears its flag before that call.
    ''' </summary>
    Private Sub OnSelectAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllButton.Click

        _isBackupMode = True
        ComputeSelectionRect()
        ' The backup is taken before UpdatePreview and ApplyCrop, so both run with it already set.
        _backupImage = CType(_sourceImage.Clone, Bitmap)

        UpdatePreview()

        ApplyCrop()
        RenderOverlays()

        UpdatePreview()
        ResizeImagePreviews()


        RefreshLabels()

        _isBackupMode = False

    End Sub

    ''' <summary>
    ''' CropRight and CropBottom are the right and bottom edge coordinates, not sizes, and the drag
    ''' code moves them as edges. Example: a preview 512 wide and a hover box of 512 x 384 give a
    ''' box from 0,0 to 256,192.
    ''' </summary>
    Private Sub ComputeSelectionRect()
        Dim unitScale As Single

        unitScale = (256 / MaskOverlayBox.Width)
        Settings.CropRight = CroppedImageBox.Width * unitScale
        Settings.CropLeft = 0
        Settings.CropTop = 0
        Settings.CropBottom = CroppedImageBox.Height * unitScale
    End Sub

    ''' <summary>
    ''' On entry the overlays are rendered and MaskOverlayBox repainted before _isPaintEnabled is
    ''' set. Leaving clears the flag, and both handlers run ResizeImagePreviews after changing it.
    ''' </summary>
    Private Sub OnCroppedImageMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CroppedImageBox.MouseEnter

        If _isLoading = True Then Exit Sub
        RenderOverlays()

        MaskOverlayBox.Refresh()

        _isPaintEnabled = True
        ResizeImagePreviews()

    End Sub

    Private Sub OnCroppedImageMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CroppedImageBox.MouseLeave

        _isPaintEnabled = False
        ResizeImagePreviews()

    End Sub

    ''' <summary>
    ''' With no button pressed it only picks _cropHandle from the pointer's position relative to the
    ''' crop centre. With the left button down it moves the edges that handle names, in 256-unit
    ''' coordinates, between ClampSelection calls.
    ''' </summary>
    Private Sub OnCroppedImageMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CroppedImageBox.MouseMove

        Dim pointerY As Integer
        Dim unitScale As Single
        Dim pointerX As Integer

        If Settings.MinimalCrop = True Then Exit Sub

        ' The last position is recorded before any button test, so it updates on every move unless
        ' MinimalCrop is set.
        _lastMouseX = e.X
        _lastMouseY = e.Y

        If e.Button = MouseButtons.None Then

            pointerX = e.X : pointerY = e.Y

            Dim dirX As Integer
            Dim dirY As Integer
            ' dirX and dirY are +1 when the pointer is right of or below the centre and -1 when it
            ' is left or above. They are 0 when centre minus pointer falls in [0, 1), since Int
            ' floors. Dividing by 8 and multiplying by 8 returns the same value under floating
            ' division.
            dirX = -Math.Sign(Int(((Settings.CropRight + Settings.CropLeft) / 2 - pointerX) / 8 * 8))
            dirY = -Math.Sign(Int(((Settings.CropTop + Settings.CropBottom) / 2 - pointerY) / 8 * 8))

            Dim distX As Integer
            Dim distY As Integer

            distX = Math.Abs(Int(((Settings.CropRight + Settings.CropLeft) / 2 - pointerX) / 8 * 8))
            distY = Math.Abs(Int(((Settings.CropTop + Settings.CropBottom) / 2 - pointerY) / 8 * 8))

            ' Handle codes: 0 is the centre. When either distance is below 20, the edges are 5
            ' top, 6 bottom, 7 left and 8 right; otherwise the corners are 1 top-left, 2
            ' top-right, 3 bottom-left and 4 bottom-right. These match the edges each case moves
            ' when dragging. Example: centre (128, 96) and pointer (200, 100) give distX 72, distY
            ' 4 and dirX 1, so handle 8.
            If (dirX = 0) And (dirY = 0) Then
                _cropHandle = 0
            ElseIf (distX < 20) Or (distY < 20) Then
                ' Equal distances fall to the else branch and pick the top or bottom edge.
                If distX > distY Then
                    If dirX > 0 Then
                        _cropHandle = 8
                    Else
                        _cropHandle = 7
                    End If
                Else
                    If dirY > 0 Then
                        _cropHandle = 6
                    Else
                        _cropHandle = 5
                    End If
                End If
            ElseIf dirX >= 0 Then
                If dirY >= 0 Then
                    _cropHandle = 4
                Else
                    _cropHandle = 2
                End If
            ElseIf dirY >= 0 Then
                _cropHandle = 3
            Else
                _cropHandle = 1
            End If

            CroppedImageBox.Refresh()
            Exit Sub
        End If

        If e.Button <> MouseButtons.Left Then Exit Sub

        unitScale = 256 / CroppedImageBox.Width

        ' Drag positions are scaled by 256 / CroppedImageBox.Width and then clamped to the scaled
        ' box size.
        pointerX = e.X * unitScale : pointerY = e.Y * unitScale
        If pointerX < 0 Then pointerX = 0
        If pointerX > CroppedImageBox.Width * unitScale Then pointerX = CroppedImageBox.Width * unitScale
        If pointerY < 0 Then pointerY = 0
        If pointerY > CroppedImageBox.Height * unitScale Then pointerY = CroppedImageBox.Height * unitScale

        ClampSelection()

        ' Each edge moves only while the opposite edge stays 4 or more units away (more than 4 for
        ' the left and bottom edges); otherwise that edge keeps its value. Example: with CropLeft
        ' 10, a right-edge drag to 12 fails 10 <= 8, so CropRight stays.
        Select Case _cropHandle
            Case 0
                ' Handle 0 ends the drag handling without moving any edge or refreshing.
                Exit Sub
            Case 1
                If Settings.CropRight > pointerX + 4 Then Settings.CropLeft = pointerX
                If Settings.CropBottom >= pointerY + 4 Then Settings.CropTop = pointerY
            Case 2
                If Settings.CropBottom >= pointerY + 4 Then Settings.CropTop = pointerY
                If Settings.CropLeft <= pointerX - 4 Then Settings.CropRight = pointerX
            Case 3
                If Settings.CropRight > pointerX + 4 Then Settings.CropLeft = pointerX
                If Settings.CropTop < pointerY - 4 Then Settings.CropBottom = pointerY
            Case 4
                If Settings.CropLeft <= pointerX - 4 Then Settings.CropRight = pointerX
                If Settings.CropTop < pointerY - 4 Then Settings.CropBottom = pointerY
            Case 5
                If Settings.CropBottom >= pointerY + 4 Then Settings.CropTop = pointerY
            Case 6
                If Settings.CropTop < pointerY - 4 Then Settings.CropBottom = pointerY
            Case 7
                If Settings.CropRight > pointerX + 4 Then Settings.CropLeft = pointerX
            Case 8
                If Settings.CropLeft <= pointerX - 4 Then Settings.CropRight = pointerX
        End Select

        ClampSelection()

        ClampSelection()

        ' The labels and the cropped box are repainted at once, so the new selection shows during
        ' the drag.
        RefreshLabels()
        CroppedImageLabel.Refresh()

        CroppedImageBox.Refresh()

    End Sub

End Class
End Namespace
