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
        ' Clamped for display only; Settings keep negative values.
        If cropLeft < 0 Then cropLeft = 0

        OriginalImageLabel.Text = "元の画像 (" + CStr(_sourceImage.Width) + "," + CStr(_sourceImage.Height) + ")"
        ' MaskRadiusX 128 gives 128 / 256 * 200 = 100%; Int rounds down.
        CutImageLabel.Text = "切り抜く画像  中心(" + CStr(Settings.MaskCenterX) + "," + CStr(Settings.MaskCenterY) + ")  角" + CStr(Settings.MaskAngle) + "°比(" + CStr(Int(Settings.MaskRadiusX / 256 * 200)) + "% ," + CStr(Int(Settings.MaskRadiusY / 256 * 200)) + "%)"
        ' This reads (CropLeft, CropTop). CropRight and CropBottom are
        ' exclusive edges, hence the - 1.
        CroppedImageLabel.Text = "切抜後の画像 (" + CStr(cropLeft) + "," + CStr(cropTop) + ")-(" + CStr(Settings.CropRight - 1) + "," + CStr(Settings.CropBottom - 1) + ")"
        ' RangeRight and RangeBottom are exclusive, hence the - 1.
        RangeImageLabel.Text = "範囲内の画像 (" + CStr(RangeLeft) + "," + CStr(RangeTop) + ")-(" + CStr(RangeRight - 1) + "," + CStr(RangeBottom - 1) + ") サイズ(" + CStr(RegionImage.Width) + "," + CStr(RegionImage.Height) + ")"


        ' Skips only the font fitting; the texts above are already updated.
        If SkipFontFit Then Exit Sub

        'フォントサイズ
        'ラベル幅内に表示されている文字列の長さに応じてフォントサイズを設定する

        Dim bitmap1 As New System.Drawing.Bitmap(10, 10)
        ' The 10 by 10 bitmap only supplies a Graphics for MeasureString.
        Dim graphics1 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap1)

        'フォントを大きくしていって、表示している文字列が
        '１ドットでもラベルからはみ出すようなら、
        'すこし小さくする

        Dim rStatusSize As Single
        Dim font_1, Fonthenkan As System.Drawing.Font
        Dim radio_ As Single

        CutImageLabel.Font = BaseFont  'ラベルコントロールにFrmのLABELに設定されているフォントに設定
        CutImageLabel.Refresh()


        Dim sizeF1 As System.Drawing.SizeF
        Dim Label3Lmar3 As Single
        Dim Label1_2_width As Single
        Dim StatusStr3_width As Single
        Dim Label3Lmar2 As Single

        sizeF1 = graphics1.MeasureString(CutImageLabel.Text + "", BaseFont)
        font_1 = BaseFont
        rStatusSize = 9
        ' The Width * 0 term drops out, leaving the measured text width.
        Label3Lmar3 = CutImageLabel.Width * 0 + sizeF1.Width * 1
        Label1_2_width = MaskOverlayBox.Width
        Label3Lmar2 = CutImageLabel.Width
        StatusStr3_width = sizeF1.Width


        ' Text too wide for the box shrinks from size 9 toward 1 in steps of 0.1; otherwise it
        ' grows toward 30. Sizes are multiplied by LayoutScale and FontScale, whose product must be
        ' positive or the Font constructor throws.
        If Label3Lmar3 + 0 >= Label1_2_width Then
            For radio_ = rStatusSize To 1 Step -0.1
                Fonthenkan = New System.Drawing.Font(BaseFont.Name, radio_ * Settings.LayoutScale * Settings.FontScale)
                sizeF1 = graphics1.MeasureString(CutImageLabel.Text + "", Fonthenkan)
                Label3Lmar3 = sizeF1.Width
                CutImageLabel.Font = Fonthenkan
                Label3Lmar2 = CutImageLabel.Width
                StatusStr3_width = sizeF1.Width
                ' This tests the label's Width after the font change, not the measured text.
                ' Setting radio_ to 0 ends the loop at the first size whose label fits.
                If Label3Lmar2 + 0 > Label1_2_width Then
                Else
                    Me.NoOpHandler("-", BaseFont, Fonthenkan, radio_, Label3Lmar3, Label3Lmar2, StatusStr3_width, Label1_2_width)
                    radio_ = 0
                End If
                If font_1 IsNot BaseFont And font_1 IsNot CutImageLabel.Font Then font_1.Dispose()
                font_1 = Fonthenkan
            Next
        Else
            For radio_ = rStatusSize To 30 Step 0.1
                Fonthenkan = New System.Drawing.Font(BaseFont.Name, radio_ * Settings.LayoutScale * Settings.FontScale)
                sizeF1 = graphics1.MeasureString(CutImageLabel.Text + "", Fonthenkan)
                Label3Lmar3 = sizeF1.Width
                CutImageLabel.Font = Fonthenkan
                Label3Lmar2 = CutImageLabel.Width
                StatusStr3_width = sizeF1.Width
                ' At the first size whose label is too wide, the previous font in font_1 is
                ' restored, and 10000 ends the loop.
                If Label3Lmar2 + 0 > Label1_2_width Then
                    Me.NoOpHandler("xxt +", BaseFont, Fonthenkan, radio_, Label3Lmar3, Label3Lmar2, StatusStr3_width, Label1_2_width)
                    radio_ = 10000   'ループ抜け
                    CutImageLabel.Font = font_1
                Else
                End If
                If font_1 IsNot BaseFont And font_1 IsNot CutImageLabel.Font Then font_1.Dispose()
                font_1 = Fonthenkan
            Next
        End If

        CutImageLabel.Refresh()
        CutImageLabel.Refresh()


        '@【3】範囲内画像の表示範囲
        With RangeImageLabel

            .Font = BaseFont
            .Refresh()

            Dim sizeF2 As System.Drawing.SizeF
            Dim Label4Lmar3 As Single
            Dim Label4_width As Integer
            Dim StatusStr4_width As Single
            Dim Label4Lmar2 As Single

            sizeF2 = graphics1.MeasureString(.Text + "", BaseFont)
            Label4Lmar3 = .Width * 0 + sizeF2.Width * 1
            Label4_width = MaskOverlayBox.Width
            Label4Lmar2 = .Width
            StatusStr4_width = sizeF2.Width

            ' This only shrinks, in steps of 0.3, until both the label and the text fit with one
            ' pixel to spare. If nothing fits, the last size tried, about 1.2 times the scales,
            ' stays.
            If Label4Lmar3 + 1 > Label4_width Then
                Dim radio2 As Single = rStatusSize
                Dim Fonthenkan2 As System.Drawing.Font
                While radio2 >= 1
                    Fonthenkan2 = New System.Drawing.Font(BaseFont.Name, radio2 * Settings.LayoutScale * Settings.FontScale)
                    sizeF2 = graphics1.MeasureString(.Text + "", Fonthenkan2)

                    Label4Lmar3 = sizeF2.Width
                    .Font = Fonthenkan2
                    .Refresh()
                    Label4Lmar2 = .Width
                    StatusStr4_width = sizeF2.Width
                    If Label4Lmar2 + 1 > Label4_width Then
                    Else
                        If StatusStr4_width + 1 > Label4_width Then
                            radio2 = radio2 + -0.3F
                            Continue While
                        End If
                        Exit While
                    End If

                    radio2 = radio2 + -0.3F
                End While
            End If
            .Refresh()
        End With
        graphics1.Dispose()
        bitmap1.Dispose()

    End Sub

    Private Sub OnMaskOverlayPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MaskOverlayBox.Paint

        ' bb scales the 256-pixel preview to the box width; a 512-wide box gives bb = 2.
        Dim bb As Single
        bb = MaskOverlayBox.Width / 256

        If Not IsOverlayVisible Then Exit Sub

        ' When ExactFit or TextWatermark is set, only a caption is shown and the overlay is skipped.
        If Settings.ExactFit Or Settings.TextWatermark Then

            '18-07-31厳密チェック
            Dim vaFontSize As Single = 16
            Dim vaFont As New Font(Control.DefaultFont.Name, vaFontSize, FontStyle.Bold)
            Dim vaS As String
            vaS = "□ 完全一致"
            If Settings.TextWatermark Then vaS = "□ 文字透かし"
            Dim vaTextSize As SizeF = e.Graphics.MeasureString(vaS, vaFont)
            ' Scales the font so the caption spans 80% of the box. Example: 16 pt measuring 200 px
            ' in a 300 px box gives 16 / 200 * 0.8 * 300 = 19.2 pt.
            vaFontSize = (vaFontSize / vaTextSize.Width) * 0.8 * MaskOverlayBox.Width


            '大きな文字
            vaFont.Dispose()
            vaFont = New Font(Control.DefaultFont.Name, vaFontSize, FontStyle.Bold)
            vaTextSize = e.Graphics.MeasureString(vaS, vaFont)
            Dim vaX As Integer = (MaskOverlayBox.Width - vaTextSize.Width) / 2
            Dim vaY As Integer = (MaskOverlayBox.Height - vaTextSize.Height) / 2
            Dim vaBrush1 As Brush = Brushes.Yellow
            Dim vaBrush2 As Brush = Brushes.Red
            If Settings.TextWatermark Then
                vaBrush2 = Brushes.DarkBlue
            End If
            ' Yellow copies offset by ±1 and ±2 pixels form an outline. The coloured text is drawn
            ' last so it sits on top.
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 1, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX + 1, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY - 1)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY + 1)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 2, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX + 2, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY - 2)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY + 2)
            e.Graphics.DrawString(vaS, vaFont, vaBrush2, vaX, vaY)

            '小さなチェック
            vaFont.Dispose()
            vaFont = New Font(Control.DefaultFont.Name, vaFontSize)
            vaBrush1 = Brushes.Red
            vaS = "✔"
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 1, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX + 1, vaY - 0)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY - 1)
            e.Graphics.DrawString(vaS, vaFont, vaBrush1, vaX - 0, vaY + 1)
            e.Graphics.DrawString(vaS, vaFont, System.Drawing.Brushes.White, vaX, vaY)
            vaFont.Dispose()

            Return
        End If

        ' PreviewImage must already be built by RenderOverlays.
        If _needsRedraw Or IsAlphaMode Then

            '背景色の透過度
            OverlayAlpha = 100
            If _guideTicksLeft > 0 Then OverlayAlpha = 200

            Dim IA2 As ImageAttributes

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
            IA2 = New ImageAttributes
            IA2.SetColorMatrix(CM)


            Dim RectDestination2, RectOrigin2 As System.Drawing.Rectangle
            Dim nLeft, nTop, l, t As Single
            Dim DestWidth, DestHeight As Single

            Dim SourceWidth As Single
            Dim SourceHeight As Single

            Dim RectView As System.Drawing.Rectangle

            Dim OriginX As Single
            Dim OriginY As Single

            Dim ExtentX As Single
            Dim ExtentY As Single

            '元画像のサイズ
            OriginX = _sourceImage.Width
            OriginY = _sourceImage.Height

            '描画先のサイズ
            RectView = New System.Drawing.Rectangle(0, 0, OriginX, OriginY)

            '左上隅はマウスを押した場所
            nLeft = _originX * 0 - RadiusX
            nTop = _originY * 0 - RadiusY

            '移動距離に合わせた幅
            DestWidth = RadiusX * 2
            DestHeight = RadiusY * 2

            RectDestination2 = New System.Drawing.Rectangle(nLeft, nTop, DestWidth, DestHeight)


            RectView = New System.Drawing.Rectangle(0, 0, OriginX, OriginY)

            ExtentX = PreviewImage.Width
            ExtentY = PreviewImage.Height

            l = 0
            t = 0


            '描画位置の座標を取得
            RectOrigin2 = New System.Drawing.Rectangle(l, t, ExtentX, ExtentY)

            SourceWidth = _sourceImage.Width
            SourceHeight = _sourceImage.Height

            SourceWidth = PreviewImage.Width
            SourceHeight = PreviewImage.Height

            DestWidth = PreviewImage.Width * bb
            DestHeight = PreviewImage.Height * bb


            RectDestination2 = New System.Drawing.Rectangle(0, 0, DestWidth, DestHeight)

            ' Draws the whole preview at the top-left, scaled by bb. A 256 by 256 preview in a
            ' 400-wide box becomes 400 by 400.
            e.Graphics.DrawImage(PreviewImage, RectDestination2, 0, 0, SourceWidth, SourceHeight, GraphicsUnit.Pixel, IA2)
            IA2.Dispose()

            RectDestination2 = New System.Drawing.Rectangle(0, 0, DestWidth, DestHeight)
        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseLeave: it hides the overlay and rebuilds the preview from the mask without the
    ''' guide.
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
        _needsRedraw = False
        Me.RenderOverlays()
        MaskOverlayBox.Refresh()
        MaskOverlayBox.Focus()
    End Sub

    ''' <summary>
    ''' Builds the guide ring, the rotated overlay and PreviewImage, then recomputes the crop box.
    ''' OnMaskOverlayPaint draws the PreviewImage made here.
    ''' </summary>
    Private Sub RenderOverlays()

        Dim B As Single
        Dim A As Single

        Dim bitmap5 As System.Drawing.Bitmap
        Dim graphics5 As System.Drawing.Graphics

        Dim Jiten As Single
        Dim Shiten As Single
        Dim Kokaji As Single
        Dim Yokoji As Single

        Dim SA, SB, SKA, SYA, SJA, SKB, SYB, SJB As Single
        Dim PA, PB, PC, PD As System.Drawing.Point
        Dim DA As System.Drawing.Point()

        graphics5 = System.Drawing.Graphics.FromImage(GuideImage)

        A = GuideImage.Width / 2 '内側の大きい円
        B = GuideImage.Width / 2 '内側の小さい円

        '1内側の太い青色の枠
        Dim ringPen As New System.Drawing.Pen(System.Drawing.Color.Blue, 2)
        For i As Integer = A To Sqrt(2) * A
            graphics5.DrawEllipse(ringPen, A - i, B - i, i + i, i + i)
        Next
        ringPen.Dispose()

        '2内側に赤色の枠
        Using redPen As New System.Drawing.Pen(System.Drawing.Color.Red, 6)
            graphics5.DrawEllipse(redPen, 4, 4, A * 2 - 8, B * 2 - 8)
        End Using

        '3内側にもう一回り小さい赤色の枠を描く
        Using redPen As New System.Drawing.Pen(System.Drawing.Color.Red, 12)
            graphics5.DrawEllipse(redPen, 10, 10, A * 2 - 8 - 12, B * 2 - 8 - 12)
        End Using
        graphics5.Dispose()

        '※各変数を初期化            
        If OverlayImage IsNot Nothing Then OverlayImage.Dispose()
        OverlayImage = New System.Drawing.Bitmap(256, 256)
        graphics5 = System.Drawing.Graphics.FromImage(OverlayImage)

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


        ' A and B are reused from here on as the overlay centre.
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

        ' Point takes whole numbers, so each Single corner is rounded to a pixel here.
        PA = New System.Drawing.Point(SKA + A, SKB + B)
        PB = New System.Drawing.Point(SYA + A, SYB + B)
        PC = New System.Drawing.Point(SJA + A, SJB + B)
        PD = New System.Drawing.Point(SA + A, SB + B)

        '軸に１８０度足す
        DA = New System.Drawing.Point() {PA, PB, PC}
        ' DrawImage maps the three points to the upper-left, upper-right and lower-left corners.
        ' The order {PB, PA, PD} mirrors the image left to right inside the same rotated
        ' rectangle.
        If Settings.FlipHorizontal Then
            DA = New System.Drawing.Point() {PB, PA, PD}
        End If

        graphics5.DrawString(CStr(Settings.MaskAngle) + " " + CStr(Settings.MaskRadiusX) + " " + CStr(Settings.MaskRadiusY), Control.DefaultFont, Brushes.Black, 0, 0)

        graphics5.DrawImage(GuideImage, DA)

        'テクスチャ合成
        If PreviewImage IsNot Nothing Then PreviewImage.Dispose()
        PreviewImage = OverlayImage.Clone

        'テクスチャの描画先を設定
        graphics5.Dispose()
        graphics5 = System.Drawing.Graphics.FromImage(PreviewImage)

        ' The white fill covers everything cloned from OverlayImage. PreviewImage ends up holding
        ' only the mask, plus the guide when _needsRedraw is False and _guideTicksLeft is above 0.
        If _needsRedraw Then
            graphics5.FillRectangle(System.Drawing.Brushes.White, 0, 0, PreviewImage.Width, PreviewImage.Height)
            graphics5.DrawImage(MaskImage, DA)
        Else
            graphics5.FillRectangle(System.Drawing.Brushes.White, 0, 0, PreviewImage.Width, PreviewImage.Height)
            graphics5.DrawImage(MaskImage, DA)

            If _guideTicksLeft > 0 Then
                graphics5.DrawImage(GuideImage, DA)
            End If
        End If
        graphics5.Dispose()

        ' The bitmap is filled white first so DetectContentBounds sees only the mask as content.
        ' The clone shown in ContentBoundsBox already carries the bound lines.
        If Settings.MinimalCrop Then
            bitmap5 = New System.Drawing.Bitmap(256, 256)

            graphics5 = System.Drawing.Graphics.FromImage(bitmap5)
            graphics5.FillRectangle(System.Drawing.Brushes.White, 0, 0, 300, 300)
            graphics5.DrawImage(MaskImage, DA)
            Call DetectContentBounds(bitmap5)
            graphics5.Dispose()
            If ContentBoundsBox.Image IsNot Nothing Then ContentBoundsBox.Image.Dispose()
            ContentBoundsBox.Image = bitmap5.Clone
            bitmap5.Dispose()
            ContentBoundsBox.Refresh()
        End If

        ' This runs in every mode; under MinimalCrop, ComputeCropBounds replaces these corners with
        ' the trim bounds.
        Call ComputeCropBounds(SKA + A, SKB + B, SYA + A, SYB + B, SJA + A, SJB + B, SA + A, SB + B)
    End Sub

    ''' <summary>
    ''' Finds the first and last non-white rows and columns and stores them in TrimTop, TrimBottom,
    ''' TrimLeft and TrimRight. It also draws them onto the given bitmap in place.
    ''' </summary>
    Private Sub DetectContentBounds(ByVal bitmap As System.Drawing.Bitmap)

        Dim bottom, right As Integer
        Dim top, left As Integer
        Dim x, y, i As Integer

        Dim pixel As System.Drawing.Color

        For y = 0 To bitmap.Height - 1
            For x = 0 To bitmap.Width - 1
                pixel = bitmap.GetPixel(x, y)
                ' Only the red channel is tested. Any pixel with R below 255 counts as content, so
                ' a pure red pixel is treated as background.
                If pixel.R <= 254 Then
                    top = y
                    ' Setting both counters to 10000 ends both loops at once. This relies on the
                    ' bitmap being under 10000 pixels on each side.
                    y = 10000
                    x = 10000
                End If
            Next
        Next

        ' The upward scan stops at top, so bottom is never above top.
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

        ' With no content, top and bottom both stay 0. A single content row also gives top =
        ' bottom. Either way the whole height is used, and columns are handled the same way below.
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
        gr.DrawLine(Pens.Blue, 0, top, 300, top)
        gr.DrawLine(Pens.Blue, 0, bottom, 300, bottom)

        gr.DrawLine(Pens.Blue, right, 0, right, 300)
        gr.DrawLine(Pens.Blue, left, 0, left, 300)

        ' Red fills the margins outside the bounds, including the boundary lines, and assumes a
        ' 256-pixel bitmap. The blue lines are drawn again afterwards so the bounds stay visible.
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
    ''' The corners arrive as Object, so the comparisons and the assignments to the Integer fields
    ''' are converted at run time, and fractions are rounded.
    ''' </summary>
    Private Sub ComputeCropBounds(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object, ByVal x3 As Object, ByVal y3 As Object, ByVal x4 As Object, ByVal y4 As Object)

        ' The smallest and largest of the four corners give the axis-aligned box around the
        ' rotated rectangle. MaxX and MaxY start at 0, so they never end up negative. MinX and
        ' MinY start at 100000, so only smaller coordinates replace them.
        MaxX = 0
        MaxY = 0
        MinX = 100000
        MinY = 100000

        ' In MinimalCrop mode the rotated corners are ignored, and the box comes from the bounds found
        ' by DetectContentBounds, in the 256-pixel preview's coordinates.
        If Settings.MinimalCrop Then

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

        ' Widens the box by one pixel on every side.
        MinX = MinX - 1
        MinY = MinY - 1
        MaxX = MaxX + 1
        MaxY = MaxY + 1
        '８の倍数
        If Settings.CoarseDrag Then
            ' Integer division truncates toward zero, and each bound always moves at least one
            ' full block outward. Example: MinX 37 becomes 36 and then (4 - 1) * 8 = 24; MaxX 150
            ' becomes 151 and then (18 + 1) * 8 = 152.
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
