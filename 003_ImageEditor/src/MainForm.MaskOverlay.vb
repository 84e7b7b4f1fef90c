' Draws and measures the mask overlay panel of MainForm. It fits the fonts of the status labels,
' paints a translucent preview of the rotated mask (or a caption when ExactFit or TextWatermark is
' on), and rebuilds the guide and preview bitmaps on mouse enter and leave. RenderOverlays turns
' the mask centre, radii and angle in Settings into three destination corners, stretches MaskImage
' and GuideImage into that rotated rectangle on PreviewImage, and passes the four corners to
' ComputeCropBounds. Under MinimalCrop, DetectContentBounds first scans a white-backed copy of the
' mask for trim bounds, which ComputeCropBounds turns into the crop edges in Settings. The mouse
' handlers set IsOverlayVisible, IsAlphaMode, _needsRedraw and _guideTicksLeft before calling
' RenderOverlays and Refresh, and the paint handler reads the same flags to choose the alpha and
' what to draw.
Imports System.Drawing.Imaging 'ImageAttributes クラス、ColorMatrix クラスを使用するために必要
Imports System.Math

Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites the four labels. Unless SkipFontFit is set, it then resizes the fonts of CutImageLabel
    ''' and RangeImageLabel to fit the width of MaskOverlayBox. BaseFont, _sourceImage and
    ''' RegionImage must be set first.
    ''' </summary>
    Private Sub RefreshLabels()

        Dim cropTop, cropLeft As Single

        '位置を記録する
        cropTop = Settings.CropTop
        cropLeft = Settings.CropLeft

        '位置などの表示
        If cropTop < 0 Then cropTop = 0
        If cropLeft < 0 Then cropLeft = 0

        OriginalImageLabel.Text = "元の画像 (" + CStr(_sourceImage.Width) + "," + CStr(_sourceImage.Height) + ")"
        ' MaskRadiusX 128 gives 128 / 256 * 200 = 100%; Int rounds down.
        CutImageLabel.Text = "切り抜く画像  中心(" + CStr(Settings.MaskCenterX) + "," + CStr(Settings.MaskCenterY) + ")  角" + CStr(Settings.MaskAngle) + "°比(" + CStr(Int(Settings.MaskRadiusX / 256 * 200)) + "% ," + CStr(Int(Settings.MaskRadiusY / 256 * 200)) + "%)"
        ' This reads (CropLeft, CropTop). CropRight and CropBottom are
        ' exclusive edges, hence the - 1.
        CroppedImageLabel.Text = "切抜後の画像 (" + CStr(cropLeft) + "," + CStr(cropTop) + ")-(" + CStr(Settings.CropRight - 1) + "," + CStr(Settings.CropBottom - 1) + ")"
        ' The range edges are shown the same way as the crop edges, with the right and bottom
        ' values reduced by 1.
        RangeImageLabel.Text = "範囲内の画像 (" + CStr(RangeLeft) + "," + CStr(RangeTop) + ")-(" + CStr(RangeRight - 1) + "," + CStr(RangeBottom - 1) + ") サイズ(" + CStr(RegionImage.Width) + "," + CStr(RegionImage.Height) + ")"


        ' With SkipFontFit set, both labels keep whatever fonts they already had.
        If SkipFontFit Then Exit Sub

        'フォントサイズ
        'ラベル幅内に表示されている文字列の長さに応じてフォントサイズを設定する

        Dim measureBitmap As New System.Drawing.Bitmap(10, 10)
        ' measureGraphics comes from a throwaway 10 by 10 bitmap and serves only MeasureString, so
        ' text is measured apart from the label. It and the bitmap are disposed at the end of the
        ' method.
        Dim measureGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(measureBitmap)

        'フォントを大きくしていって、表示している文字列が
        '１ドットでもラベルからはみ出すようなら、
        'すこし小さくする

        Dim startFontSize As Single
        Dim previousFont, trialFont As System.Drawing.Font
        Dim trialSize As Single

        ' Resetting to BaseFont first means each call judges the fit from the same base, not from
        ' the font left by the previous call.
        CutImageLabel.Font = BaseFont  'ラベルコントロールにFrmのLABELに設定されているフォントに設定
        CutImageLabel.Refresh()


        Dim cutTextSize As System.Drawing.SizeF
        Dim measuredWidth As Single
        Dim boxWidth As Single
        Dim textWidth As Single
        Dim labelWidth As Single

        cutTextSize = measureGraphics.MeasureString(CutImageLabel.Text + "", BaseFont)
        previousFont = BaseFont
        startFontSize = 9
        ' The Width * 0 and * 1 terms leave measuredWidth equal to the text's width in BaseFont,
        ' and that width decides whether to shrink or grow.
        measuredWidth = CutImageLabel.Width * 0 + cutTextSize.Width * 1
        boxWidth = MaskOverlayBox.Width
        labelWidth = CutImageLabel.Width
        textWidth = cutTextSize.Width


        ' Text too wide for the box shrinks from size 9 toward 1 in steps of 0.1; otherwise it
        ' grows toward 30. Sizes are multiplied by LayoutScale and FontScale, whose product must be
        ' positive or the Font constructor throws.
        If measuredWidth + 0 >= boxWidth Then
            ' Each step builds a new Font of trialSize times both scales, so trialSize 8.5 with
            ' LayoutScale 1 and FontScale 1.2 asks for 10.2 points. If no size down to 1 fits, the
            ' label keeps the smallest font tried.
            For trialSize = startFontSize To 1 Step -0.1
                trialFont = New System.Drawing.Font(BaseFont.Name, trialSize * Settings.LayoutScale * Settings.FontScale)
                cutTextSize = measureGraphics.MeasureString(CutImageLabel.Text + "", trialFont)
                measuredWidth = cutTextSize.Width
                CutImageLabel.Font = trialFont
                labelWidth = CutImageLabel.Width
                textWidth = cutTextSize.Width
                ' This tests the label's Width after the font change, not the measured text.
                ' Setting trialSize to 0 ends the loop at the first size whose label fits.
                If labelWidth + 0 > boxWidth Then
                Else
                    Me.NoOpHandler("-", BaseFont, trialFont, trialSize, measuredWidth, labelWidth, textWidth, boxWidth)
                    trialSize = 0
                End If
                ' The outgoing font is disposed only when it is neither BaseFont nor the font on
                ' the label, so neither of those is disposed here.
                If previousFont IsNot BaseFont And previousFont IsNot CutImageLabel.Font Then previousFont.Dispose()
                previousFont = trialFont
            Next
        Else
            ' Growing starts at 9 whatever BaseFont's own size is. If the label never becomes too
            ' wide, it ends with the font near size 30.
            For trialSize = startFontSize To 30 Step 0.1
                trialFont = New System.Drawing.Font(BaseFont.Name, trialSize * Settings.LayoutScale * Settings.FontScale)
                cutTextSize = measureGraphics.MeasureString(CutImageLabel.Text + "", trialFont)
                measuredWidth = cutTextSize.Width
                CutImageLabel.Font = trialFont
                labelWidth = CutImageLabel.Width
                textWidth = cutTextSize.Width
                ' At the first size whose label is too wide, the previous font in previousFont is
                ' restored, and 10000 ends the loop.
                If labelWidth + 0 > boxWidth Then
                    Me.NoOpHandler("xxt +", BaseFont, trialFont, trialSize, measuredWidth, labelWidth, textWidth, boxWidth)
                    trialSize = 10000   'ループ抜け
                    CutImageLabel.Font = previousFont
                Else
                End If
                ' After a restore, previousFont is the label's font, so this check keeps it
                ' instead of disposing the font now on display.
                If previousFont IsNot BaseFont And previousFont IsNot CutImageLabel.Font Then previousFont.Dispose()
                previousFont = trialFont
            Next
        End If

        CutImageLabel.Refresh()
        CutImageLabel.Refresh()


        '@【3】範囲内画像の表示範囲
        With RangeImageLabel

            ' RangeImageLabel is only ever shrunk. It starts from BaseFont and keeps it unless the
            ' text plus a one-pixel margin is wider than the box.
            .Font = BaseFont
            .Refresh()

            Dim rangeTextSize As System.Drawing.SizeF
            Dim rangeMeasuredWidth As Single
            Dim rangeBoxWidth As Integer
            Dim rangeTextWidth As Single
            Dim rangeLabelWidth As Single

            rangeTextSize = measureGraphics.MeasureString(.Text + "", BaseFont)
            rangeMeasuredWidth = .Width * 0 + rangeTextSize.Width * 1
            rangeBoxWidth = MaskOverlayBox.Width
            rangeLabelWidth = .Width
            rangeTextWidth = rangeTextSize.Width

            ' rangeBoxWidth is an Integer copy of the box width. The + 1 demands at least one
            ' spare pixel, so text exactly as wide as the box still shrinks.
            If rangeMeasuredWidth + 1 > rangeBoxWidth Then
                Dim rangeTrialSize As Single = startFontSize
                Dim rangeTrialFont As System.Drawing.Font
                ' Sizes go 9, 8.7, 8.4 and so on. A size is kept only when both the label width
                ' and the measured text width, plus 1, fit within the box. If none fits, the loop
                ' stops after about 1.2 with that font left on the label.
                While rangeTrialSize >= 1
                    rangeTrialFont = New System.Drawing.Font(BaseFont.Name, rangeTrialSize * Settings.LayoutScale * Settings.FontScale)
                    rangeTextSize = measureGraphics.MeasureString(.Text + "", rangeTrialFont)

                    rangeMeasuredWidth = rangeTextSize.Width
                    .Font = rangeTrialFont
                    .Refresh()
                    rangeLabelWidth = .Width
                    rangeTextWidth = rangeTextSize.Width
                    If rangeLabelWidth + 1 > rangeBoxWidth Then
                    Else
                        If rangeTextWidth + 1 > rangeBoxWidth Then
                            ' Continue While skips the shared decrement below, so every failing
                            ' pass lowers the size by exactly 0.3.
                            rangeTrialSize = rangeTrialSize + -0.3F
                            Continue While
                        End If
                        Exit While
                    End If

                    rangeTrialSize = rangeTrialSize + -0.3F
                End While
            End If
            .Refresh()
        End With
        measureGraphics.Dispose()
        measureBitmap.Dispose()

    End Sub

    ''' <summary>
    ''' Paints on each Paint event. It draws nothing when the overlay is hidden and a centred
    ''' caption when ExactFit or TextWatermark is set. Otherwise it draws PreviewImage at reduced
    ''' alpha when _needsRedraw or IsAlphaMode is set; with neither flag it draws nothing over the
    ''' box's background.
    ''' </summary>
    Private Sub OnMaskOverlayPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MaskOverlayBox.Paint

        ' previewScale scales the 256-pixel preview to the box width; a 512-wide box gives previewScale = 2.
        Dim previewScale As Single
        previewScale = MaskOverlayBox.Width / 256

        If Not IsOverlayVisible Then Exit Sub

        ' When ExactFit or TextWatermark is set, only a caption is shown and the overlay is skipped.
        If Settings.ExactFit Or Settings.TextWatermark Then

            '18-07-31厳密チェック
            Dim bannerFontSize As Single = 16
            Dim bannerFont As New Font(Control.DefaultFont.Name, bannerFontSize, FontStyle.Bold)
            Dim bannerText As String
            bannerText = "□ 完全一致"
            If Settings.TextWatermark Then bannerText = "□ 文字透かし"
            Dim bannerSize As SizeF = e.Graphics.MeasureString(bannerText, bannerFont)
            ' Text width grows in proportion to font size, so this size makes the caption about
            ' 80% of the box width. A 160-pixel caption at 16 in a 400-pixel box gives 16 / 160 *
            ' 0.8 * 400 = 32.
            bannerFontSize = (bannerFontSize / bannerSize.Width) * 0.8 * MaskOverlayBox.Width


            '大きな文字
            bannerFont.Dispose()
            bannerFont = New Font(Control.DefaultFont.Name, bannerFontSize, FontStyle.Bold)
            bannerSize = e.Graphics.MeasureString(bannerText, bannerFont)
            ' The caption is centred both ways, and the check mark below reuses this same origin.
            Dim textX As Integer = (MaskOverlayBox.Width - bannerSize.Width) / 2
            Dim textY As Integer = (MaskOverlayBox.Height - bannerSize.Height) / 2
            Dim outlineBrush As Brush = Brushes.Yellow
            Dim fillBrush As Brush = Brushes.Red
            If Settings.TextWatermark Then
                fillBrush = Brushes.DarkBlue
            End If
            ' Eight copies offset by 1 and 2 pixels horizontally and vertically form a yellow
            ' outline. The fill is drawn last so it sits on top: red for ExactFit and dark blue
            ' for TextWatermark.
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 1, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX + 1, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY - 1)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY + 1)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 2, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX + 2, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY - 2)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY + 2)
            e.Graphics.DrawString(bannerText, bannerFont, fillBrush, textX, textY)

            '小さなチェック
            bannerFont.Dispose()
            ' The check mark keeps the same size without bold and is drawn at the caption's origin
            ' with a four-copy red outline and a white fill, so it lands at the start of the
            ' caption over its leading box character.
            bannerFont = New Font(Control.DefaultFont.Name, bannerFontSize)
            outlineBrush = Brushes.Red
            bannerText = "✔"
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 1, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX + 1, textY - 0)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY - 1)
            e.Graphics.DrawString(bannerText, bannerFont, outlineBrush, textX - 0, textY + 1)
            e.Graphics.DrawString(bannerText, bannerFont, System.Drawing.Brushes.White, textX, textY)
            bannerFont.Dispose()

            ' Returning here skips the preview in both caption modes.
            Return
        End If

        If _needsRedraw Or IsAlphaMode Then

            '背景色の透過度
            OverlayAlpha = 100
            ' While guide ticks remain, alpha 200 makes the preview more opaque than the usual
            ' 100.
            If _guideTicksLeft > 0 Then OverlayAlpha = 200

            Dim alphaAttributes As ImageAttributes

            Dim CM As ColorMatrix
            CM = New ColorMatrix
            'ColorMatrixオブジェクトの行列の対角成分を設定
            CM.Matrix00 = 1
            CM.Matrix11 = 1
            CM.Matrix22 = 1
            CM.Matrix44 = 1

            '画像の色全体を指定した割合で透過する
            CM.Matrix33 = OverlayAlpha / 255

            'ImageAttributesオブジェクトにColorMatrixを設定
            alphaAttributes = New ImageAttributes
            alphaAttributes.SetColorMatrix(CM)


            Dim destRect, sourceRect As System.Drawing.Rectangle
            Dim nLeft, nTop, l, t As Single
            Dim DestWidth, DestHeight As Single

            Dim SourceWidth As Single
            Dim SourceHeight As Single

            Dim RectView As System.Drawing.Rectangle

            Dim sourceImageWidth As Single
            Dim sourceImageHeight As Single

            Dim ExtentX As Single
            Dim ExtentY As Single

            '元画像のサイズ
            sourceImageWidth = _sourceImage.Width
            sourceImageHeight = _sourceImage.Height

            '描画先のサイズ
            RectView = New System.Drawing.Rectangle(0, 0, sourceImageWidth, sourceImageHeight)

            '左上隅はマウスを押した場所
            nLeft = _originX * 0 - RadiusX
            nTop = _originY * 0 - RadiusY

            '移動距離に合わせた幅
            DestWidth = RadiusX * 2
            DestHeight = RadiusY * 2

            destRect = New System.Drawing.Rectangle(nLeft, nTop, DestWidth, DestHeight)


            RectView = New System.Drawing.Rectangle(0, 0, sourceImageWidth, sourceImageHeight)

            ExtentX = PreviewImage.Width
            ExtentY = PreviewImage.Height

            l = 0
            t = 0


            '描画位置の座標を取得
            sourceRect = New System.Drawing.Rectangle(l, t, ExtentX, ExtentY)

            SourceWidth = _sourceImage.Width
            SourceHeight = _sourceImage.Height

            ' The source rectangle given to DrawImage is the whole PreviewImage, taken from these
            ' two values.
            SourceWidth = PreviewImage.Width
            SourceHeight = PreviewImage.Height

            DestWidth = PreviewImage.Width * previewScale
            DestHeight = PreviewImage.Height * previewScale


            destRect = New System.Drawing.Rectangle(0, 0, DestWidth, DestHeight)

            ' Draws the whole preview at the top-left, scaled by previewScale. A 256 by 256 preview in a
            ' 400-wide box becomes 400 by 400.
            e.Graphics.DrawImage(PreviewImage, destRect, 0, 0, SourceWidth, SourceHeight, GraphicsUnit.Pixel, alphaAttributes)
            ' A new ImageAttributes is built on every pass, so each one is disposed right after
            ' drawing.
            alphaAttributes.Dispose()

            destRect = New System.Drawing.Rectangle(0, 0, DestWidth, DestHeight)
        End If
    End Sub
    ''' <summary>
    ''' On leaving, the overlay is hidden and PreviewImage is rebuilt with _needsRedraw True, which
    ''' leaves out the guide. Refresh repaints at once, and the paint exits early because
    ''' IsOverlayVisible is False.
    ''' </summary>
    Private Sub OnMaskOverlayMouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskOverlayBox.MouseLeave

        IsOverlayVisible = False
        IsAlphaMode = False
        _needsRedraw = True
        Me.RenderOverlays()
        MaskOverlayBox.Refresh()
    End Sub

    ''' <summary>
    ''' Runs on MouseEnter and is ignored while loading. _guideTicksLeft = 100 makes the paint use alpha 200
    ''' and draw the guide over the mask.
    ''' </summary>
    Private Sub OnMaskOverlayMouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskOverlayBox.MouseEnter

        If _isLoading Then Exit Sub
        IsOverlayVisible = True
        IsSelecting = False
        _guideTicksLeft = 100
        IsAlphaMode = True
        ' _needsRedraw False lets RenderOverlays add the guide, since _guideTicksLeft was just set
        ' above 0.
        _needsRedraw = False
        Me.RenderOverlays()
        MaskOverlayBox.Refresh()
        ' Focus sends keyboard input to the box while the pointer is over it.
        MaskOverlayBox.Focus()
    End Sub

    ''' <summary>
    ''' Builds the guide ring, the rotated overlay and PreviewImage, then recomputes the crop box.
    ''' OnMaskOverlayPaint draws the PreviewImage made here.
    ''' </summary>
    Private Sub RenderOverlays()

        Dim B As Single
        Dim A As Single

        Dim boundsBitmap As System.Drawing.Bitmap
        Dim g As System.Drawing.Graphics

        Dim Jiten As Single
        Dim Shiten As Single
        Dim Kokaji As Single
        Dim Yokoji As Single

        Dim SA, SB, SKA, SYA, SJA, SKB, SYB, SJB As Single
        Dim PA, PB, PC, PD As System.Drawing.Point
        Dim destPoints As System.Drawing.Point()

        g = System.Drawing.Graphics.FromImage(GuideImage)

        ' B also reads Width, so the rings are centred at half the width on both axes and are true
        ' circles only when GuideImage is square.
        A = GuideImage.Width / 2 '内側の大きい円
        B = GuideImage.Width / 2 '内側の小さい円

        '1内側の太い青色の枠
        Dim ringPen As New System.Drawing.Pen(System.Drawing.Color.Blue, 2)
        ' Rings from radius A to Sqrt(2) * A, one pixel apart with a 2-pixel pen, fill in blue the
        ' area between the inscribed circle and the square's corners. For a 256-wide guide these
        ' are radii 128 to 181.
        For i As Integer = A To Sqrt(2) * A
            g.DrawEllipse(ringPen, A - i, B - i, i + i, i + i)
        Next
        ringPen.Dispose()

        '2内側に赤色の枠
        Using redPen As New System.Drawing.Pen(System.Drawing.Color.Red, 6)
            ' Both red rings stay centred. The first has inset 4 and size 2A - 8, the second inset
            ' 10 and size 2A - 20, so for A = 128 both centres sit at 128.
            g.DrawEllipse(redPen, 4, 4, A * 2 - 8, B * 2 - 8)
        End Using

        '3内側にもう一回り小さい赤色の枠を描く
        Using redPen As New System.Drawing.Pen(System.Drawing.Color.Red, 12)
            g.DrawEllipse(redPen, 10, 10, A * 2 - 8 - 12, B * 2 - 8 - 12)
        End Using
        g.Dispose()

        '※各変数を初期化            
        If OverlayImage IsNot Nothing Then OverlayImage.Dispose()
        ' OverlayImage is always 256 by 256, the preview size that the paint handler scales by
        ' MaskOverlayBox.Width / 256.
        OverlayImage = New System.Drawing.Bitmap(256, 256)
        g = System.Drawing.Graphics.FromImage(OverlayImage)

        _originX = Settings.MaskCenterX                'X
        _originY = Settings.MaskCenterY                'Y
        RadiusX = Settings.MaskRadiusX            'Width
        RadiusY = Settings.MaskRadiusY            'Height

        ' Subtracting 2π does not change sine or cosine. The four corners are the centre plus
        ' (±RadiusX, ±RadiusY), turned by MaskAngle degrees, clockwise on screen because y grows
        ' downward. Example: MaskAngle 0, centre (128,128) and radius (64,32) give PA (64,96), PB
        ' (192,96), PC (64,160) and PD (192,160).
        Jiten = -Settings.MaskAngle / 360 * PI * 2 - PI * 2
        Kokaji = Jiten + PI / 2
        Yokoji = Jiten + PI * 3 / 2
        Shiten = Jiten + PI


        ' From here on, A and B hold the mask centre, which is added to each rotated offset below.
        A = _originX + 0
        B = _originY + 0

        SKA = -Cos(Jiten) * RadiusX - Sin(Jiten) * RadiusY
        SKB = -(-Sin(Jiten)) * 1 * RadiusX - Cos(Jiten) * 1 * RadiusY

        SYA = +Cos(Kokaji) * 1 * RadiusY - -Sin(Kokaji) * 1 * RadiusX
        SYB = -Sin(Kokaji) * 1 * RadiusY - -Cos(Kokaji) * 1 * RadiusX

        SJA = +Cos(Yokoji) * 1 * RadiusY - -Sin(Yokoji) * 1 * RadiusX
        SJB = -Sin(Yokoji) * 1 * RadiusY - -Cos(Yokoji) * 1 * RadiusX

        SA = -(-Cos(Jiten)) * 1 * RadiusX - -Sin(Jiten) * 1 * RadiusY
        SB = -(-(-Sin(Jiten))) * 1 * RadiusX - -Cos(Jiten) * 1 * RadiusY

        ' Converting Single to Point rounds each coordinate to the nearest integer.
        PA = New System.Drawing.Point(SKA + A, SKB + B)
        PB = New System.Drawing.Point(SYA + A, SYB + B)
        PC = New System.Drawing.Point(SJA + A, SJB + B)
        PD = New System.Drawing.Point(SA + A, SB + B)

        '軸に１８０度足す
        destPoints = New System.Drawing.Point() {PA, PB, PC}
        ' DrawImage with three points maps the image's top-left, top-right and bottom-left corners
        ' to them, so {PA, PB, PC} stretches a picture into the rotated rectangle. {PB, PA, PD}
        ' swaps left and right, mirroring the picture while covering the same area.
        If Settings.FlipHorizontal Then
            destPoints = New System.Drawing.Point() {PB, PA, PD}
        End If

        g.DrawString(CStr(Settings.MaskAngle) + " " + CStr(Settings.MaskRadiusX) + " " + CStr(Settings.MaskRadiusY), Control.DefaultFont, Brushes.Black, 0, 0)

        g.DrawImage(GuideImage, destPoints)

        'テクスチャ合成
        If PreviewImage IsNot Nothing Then PreviewImage.Dispose()
        PreviewImage = OverlayImage.Clone

        'テクスチャの描画先を設定
        g.Dispose()
        g = System.Drawing.Graphics.FromImage(PreviewImage)

        ' The white fill covers everything cloned from OverlayImage. PreviewImage ends up holding
        ' only the mask, plus the guide when _needsRedraw is False and _guideTicksLeft is above 0.
        If _needsRedraw Then
            g.FillRectangle(System.Drawing.Brushes.White, 0, 0, PreviewImage.Width, PreviewImage.Height)
            g.DrawImage(MaskImage, destPoints)
        Else
            g.FillRectangle(System.Drawing.Brushes.White, 0, 0, PreviewImage.Width, PreviewImage.Height)
            g.DrawImage(MaskImage, destPoints)

            If _guideTicksLeft > 0 Then
                g.DrawImage(GuideImage, destPoints)
            End If
        End If
        g.Dispose()

        ' The bitmap is filled white first so DetectContentBounds sees only the mask as content.
        ' The clone shown in ContentBoundsBox already carries the bound lines.
        If Settings.MinimalCrop Then
            ' The bitmap matches the 256 by 256 preview, so the trim bounds share its coordinates.
            ' The 300 by 300 fill simply reaches past the edges.
            boundsBitmap = New System.Drawing.Bitmap(256, 256)

            g = System.Drawing.Graphics.FromImage(boundsBitmap)
            g.FillRectangle(System.Drawing.Brushes.White, 0, 0, 300, 300)
            g.DrawImage(MaskImage, destPoints)
            ' DetectContentBounds stores the Trim fields and draws the bound lines into
            ' boundsBitmap. It must therefore run before the clone and before ComputeCropBounds
            ' below.
            Call DetectContentBounds(boundsBitmap)
            g.Dispose()
            ' The previous image is disposed before it is replaced. The box then holds the clone,
            ' and boundsBitmap itself is freed.
            If ContentBoundsBox.Image IsNot Nothing Then ContentBoundsBox.Image.Dispose()
            ContentBoundsBox.Image = boundsBitmap.Clone
            boundsBitmap.Dispose()
            ContentBoundsBox.Refresh()
        End If

        ' This runs in every mode; under MinimalCrop, ComputeCropBounds replaces these corners with
        ' the trim bounds.
        Call ComputeCropBounds(SKA + A, SKB + B, SYA + A, SYB + B, SJA + A, SJB + B, SA + A, SB + B)
    End Sub

    ''' <summary>
    ''' Finds the smallest box holding every pixel whose red channel is below 255, so white and any
    ''' colour with full red count as background. Four scans run top-down, bottom-up, left-to-right
    ''' and right-to-left. Each stops at its first hit by pushing the loop counters past their
    ''' limits.
    ''' </summary>
    Private Sub DetectContentBounds(ByVal bitmap As System.Drawing.Bitmap)

        Dim bottom, right As Integer
        Dim top, left As Integer
        Dim x, y, i As Integer

        Dim pixel As System.Drawing.Color

        For y = 0 To bitmap.Height - 1
            For x = 0 To bitmap.Width - 1
                pixel = bitmap.GetPixel(x, y)
                If pixel.R <= 254 Then
                    top = y
                    ' Setting both counters to 10000 ends the inner and outer loops at once. top
                    ' stays 0 when no pixel qualifies.
                    y = 10000
                    x = 10000
                End If
            Next
        Next

        ' This scan stops at top, so bottom is never above it. Setting y to 0 ends the downward
        ' loop because the next step makes y negative.
        For y = bitmap.Height - 1 To top Step -1
            For x = 0 To bitmap.Width - 1
                pixel = bitmap.GetPixel(x, y)
                If pixel.R <= 254 Then
                    bottom = y
                    y = 0
                    x = 10000
                End If
            Next
        Next

        'X方向
        For x = 0 To bitmap.Width - 1
            For y = 0 To bitmap.Height - 1
                pixel = bitmap.GetPixel(x, y)
                If pixel.R <= 254 Then
                    left = x
                    x = 10000
                    y = 10000
                End If
            Next
        Next

        ' Setting x to 0 ends this leftward scan, in the same way as the bottom scan.
        For x = bitmap.Width - 1 To 0 Step -1
            For y = 0 To bitmap.Height - 1
                pixel = bitmap.GetPixel(x, y)
                If pixel.R <= 254 Then
                    right = x
                    x = 0
                    y = 10000
                End If
            Next
        Next

        ' With no content, both ends stay 0 and the range widens to the whole bitmap, 0 to 255 for
        ' 256 pixels. Content only one row high also gives top = bottom and is widened the same
        ' way.
        If top = bottom Then

            top = 0
            bottom = bitmap.Height - 1

        End If

        If left = right Then

            left = 0
            right = bitmap.Width - 1

        End If

        TrimTop = top
        TrimBottom = bottom
        TrimLeft = left
        TrimRight = right

        'グリッド線を入れる

        Dim gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap)
        ' Blue lines mark the bounds, and red lines then paint every row and column outside them.
        ' The red loops start and end on the bound lines and cover them, so the blue lines are
        ' drawn again afterwards. The fixed 300 and 255 cover a 256-pixel bitmap.
        gr.DrawLine(Pens.Blue, 0, top, 300, top)
        gr.DrawLine(Pens.Blue, 0, bottom, 300, bottom)

        gr.DrawLine(Pens.Blue, right, 0, right, 300)
        gr.DrawLine(Pens.Blue, left, 0, left, 300)

        For i = 0 To left
            gr.DrawLine(Pens.Red, i, 0, i, 300)
        Next
        For i = right To 255
            gr.DrawLine(Pens.Red, i, 0, i, 300)
        Next

        For i = 0 To top
            gr.DrawLine(Pens.Red, 0, i, 300, i)
        Next
        For i = bottom To 255
            gr.DrawLine(Pens.Red, 0, i, 300, i)
        Next

        gr.DrawLine(Pens.Blue, 0, top, 300, top)
        gr.DrawLine(Pens.Blue, 0, bottom, 300, bottom)

        gr.DrawLine(Pens.Blue, right, 0, right, 300)
        gr.DrawLine(Pens.Blue, left, 0, left, 300)
        gr.Dispose()

    End Sub
    ''' <summary>
    ''' Stores in MinX, MinY, MaxX and MaxY the bounding box of four corner points, or of the trim
    ''' box under MinimalCrop, widened by one pixel on each side. The parameters are Object, so the
    ''' comparisons below are late-bound on whatever numbers are passed.
    ''' </summary>
    Private Sub ComputeCropBounds(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object, ByVal x3 As Object, ByVal y3 As Object, ByVal x4 As Object, ByVal y4 As Object)

        ' The starting values let the first point inside that range replace them. If every x is
        ' negative, MaxX stays 0, and the same holds for MaxY with y.
        MaxX = 0
        MaxY = 0
        MinX = 100000
        MinY = 100000

        ' In MinimalCrop mode the rotated corners are ignored, and the box comes from the bounds found
        ' by DetectContentBounds, in the 256-pixel preview's coordinates.
        If Settings.MinimalCrop Then

            ' The corners collapse to (TrimLeft, TrimTop) twice and (TrimRight, TrimBottom) twice.
            ' That is enough, since only their minima and maxima are used.
            x1 = TrimLeft
            x2 = TrimLeft

            x3 = TrimRight
            x4 = TrimRight

            y1 = TrimTop
            y2 = TrimTop
            y3 = TrimBottom
            y4 = TrimBottom

        End If


        '小さいほうのX
        If MinX > x1 Then
            MinX = x1
        End If
        If MinX > x2 Then
            MinX = x2
        End If
        If MinX > x3 Then
            MinX = x3
        End If
        If MinX > x4 Then
            MinX = x4
        End If

        '大きい方のX
        If MaxX < x1 Then
            MaxX = x1
        End If
        If MaxX < x2 Then
            MaxX = x2
        End If
        If MaxX < x3 Then
            MaxX = x3
        End If
        If MaxX < x4 Then
            MaxX = x4
        End If


        '小さいほうのY

        If MinY > y1 Then
            MinY = y1
        End If
        If MinY > y2 Then
            MinY = y2
        End If
        If MinY > y3 Then
            MinY = y3
        End If
        If MinY > y4 Then
            MinY = y4
        End If

        '大きいほうのY
        If MaxY < y1 Then
            MaxY = y1
        End If
        If MaxY < y2 Then
            MaxY = y2
        End If
        If MaxY < y3 Then
            MaxY = y3
        End If
        If MaxY < y4 Then
            MaxY = y4
        End If

        ' Corners spanning x 64 to 192 give MinX 63 and MaxX 193.
        MinX = MinX - 1
        MinY = MinY - 1
        MaxX = MaxX + 1
        MaxY = MaxY + 1
        '８の倍数
        If Settings.CoarseDrag Then
            ' \ divides as whole numbers, and each side then moves out one more 8-pixel block.
            ' MinX 63 gives (7 - 1) * 8 = 48 and MaxX 193 gives (24 + 1) * 8 = 200. A MinX of 5
            ' gives -8.
            MinX = ((MinX \ 8) - 1) * 8
            MinY = ((MinY \ 8) - 1) * 8
            MaxX = ((MaxX \ 8) + 1) * 8
            MaxY = ((MaxY \ 8) + 1) * 8
        End If


        If Settings.MinimalCrop Then

            ' These receive the edges one past the content, not sizes, and RefreshLabels shows
            ' CropRight - 1 and CropBottom - 1 as the last column and row. Settings change only in
            ' MinimalCrop mode; otherwise only the Min and Max fields change.
            Settings.CropRight = MaxX
            Settings.CropBottom = MaxY
            Settings.CropLeft = MinX
            Settings.CropTop = MinY
        End If

    End Sub


End Class
End Namespace
