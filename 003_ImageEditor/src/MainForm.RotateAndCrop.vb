' Places a rotated, scaled copy of a guide, caption or mask image by turning a centre, two
' half-extents and an angle from Settings into three corner points for the parallelogram overload
' of Graphics.DrawImage, and uses that to cut and alpha-mask a source picture. On mouse-up and on
' the crop button, UpdatePreview draws the rotated mask over white, and ProcessPixels writes alpha
' into a fresh copy of the source kept in _backupImage, based on the mask's brightness. ApplyCrop
' then has ClampSelection turn the Crop box values into pixel Range edges, and clones that
' rectangle from _backupImage. UpdatePreview must run before ApplyCrop because the clone reads
' _backupImage. _originX, _originY, RadiusX and RadiusY are shared fields rewritten by both corner
' computations, so each pass leaves the last computation's values in them.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "ローカル変数"
    '格子状の片方の座標
    '格子状のもう片方の座標
    'マウス移動後、マウス移動後有効な位置で離れたか


#End Region
#Region "イベント"
    ''' <summary>
    ''' 頂点の座標を決定します
    ''' </summary>
    Private Sub RenderRotation()
        '縮小率
        Dim ratio As Single = 256 / FinalImageBox.Width
        ' ratio is 256 divided by the box width, so the overlay comes out 256 wide and keeps the
        ' box's aspect; a 320x240 box gives ratio 0.8 and a 256x192 overlay.
        Dim overlayWidth As Integer = CInt(FinalImageBox.Width * ratio)
        Dim overlayHeight As Integer = CInt(FinalImageBox.Height * ratio)
        ' Without a caption the overlay becomes a blank transparent bitmap and no corner is
        ' computed, so the _corner fields keep whatever values they held before.
        If Not Settings.InsertCaption Then
            OverlayImage = New System.Drawing.Bitmap(overlayWidth, overlayHeight)

            ' Clone gives PreviewImage its own bitmap, so drawing on one does not alter the other.
            PreviewImage = OverlayImage.Clone
            Exit Sub
        End If
        ' The rings below are drawn straight into GuideImage itself, not into a copy.
        Dim canvas As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(GuideImage)

        'この部分、円を描画するのに使ってください。
        '******************************************************************************************************************
        Dim centerX As Single = GuideImage.Width / 2
        Dim centerY As Single = GuideImage.Width / 2
        '描画する円の半径(円と重なる正方形の中で一番大きいやつを描画してくれるのでsqrt(2)で我慢)
        Dim ringPen As New System.Drawing.Pen(System.Drawing.Color.Blue, 2)
        ' Radii run from half the width up to half the square's diagonal, one pixel apart with a
        ' 2-pixel pen, so together they cover everything outside the inscribed circle and the
        ' guide's corners come out solid blue.
        For i As Integer = CInt(centerX) To CInt(centerX * Math.Sqrt(2))
            '線の色は青
            '描画する円と重なる正方形の中で一番大きい物を描画
            canvas.DrawEllipse(ringPen, centerX - i, centerY - i, i + i, i + i)
        Next
        ringPen.Dispose()
        '真ん中に赤い線で円を描画
        Using redPen As New System.Drawing.Pen(System.Drawing.Color.Red, 6)
            ' The inset of 4 on each side keeps the 6-pixel pen's stroke, which extends 3 pixels
            ' either side of the path, inside the bitmap.
            canvas.DrawEllipse(redPen, 4, 4, centerX * 2 - 8, centerY * 2 - 8)
        End Using
        'ちょっと上の奴をぬいぬいする為の関数なのでこういうふうになってます
        '******************************************************************************************************************

        '撮影した段階での画像上の座標から、縮小率で割る等して、画面表示上の座標を求める。
        'ちみつな数値が必要な為、浮動小数点を使用
        OverlayImage = New System.Drawing.Bitmap(overlayWidth, overlayHeight)
        'ビットマップの作成
        canvas.Dispose()
        canvas = System.Drawing.Graphics.FromImage(OverlayImage)


        '元データに書く場合は、ここの縮小率を無視すること！
        _originX = Settings.CaptionCenterX
        _originY = Settings.CaptionCenterY
        RadiusX = Settings.CaptionRadiusX
        RadiusY = Settings.CaptionRadiusY

        ' Subtracting a full turn leaves sine and cosine unchanged. CaptionAngle is taken in degrees and
        ' negated.
        Dim baseAngle As Single = -Settings.CaptionAngle / 360 * Math.PI * 2 - Math.PI * 2
        ' angle90 and angle270 are the same rotation turned a quarter turn either way, which lets
        ' x2/y2 and x3/y3 reuse the cosine and sine pattern for the other two corners.
        Dim angle90 As Single = baseAngle + Math.PI / 2
        Dim angle270 As Single = baseAngle + Math.PI * 3 / 2

        Dim angle180 As Single = baseAngle + Math.PI

        Dim originX As Single = _originX
        Dim originY As Single = _originY
        ' At angle 0 (baseAngle -2π, cosine 1, sine 0) the corners are the origin offset by
        ' (-RadiusX, -RadiusY), (RadiusX, -RadiusY), (-RadiusX, RadiusY) and (RadiusX, RadiusY):
        ' an upright box 2·RadiusX wide and 2·RadiusY high.
        Dim x1 As Single = (-Math.Cos(baseAngle)) * (RadiusX) + (-Math.Sin(baseAngle)) * (RadiusY)
        Dim y1 As Single = (-(-Math.Sin(baseAngle))) * 1 * (RadiusX) - (Math.Cos(baseAngle)) * 1 * (RadiusY)
        Dim x2 As Single = (Math.Cos(angle90)) * 1 * (RadiusY) - (-Math.Sin(angle90)) * 1 * (RadiusX)
        Dim y2 As Single = (-Math.Sin(angle90)) * 1 * (RadiusY) - (-Math.Cos(angle90)) * 1 * (RadiusX)
        Dim x3 As Single = (Math.Cos(angle270)) * 1 * (RadiusY) - (-Math.Sin(angle270)) * 1 * (RadiusX)
        Dim y3 As Single = (-Math.Sin(angle270)) * 1 * (RadiusY) - (-Math.Cos(angle270)) * 1 * (RadiusX)
        Dim x4 As Single = (-(-Math.Cos(baseAngle))) * 1 * (RadiusX) - (-Math.Sin(baseAngle)) * 1 * (RadiusY)
        Dim y4 As Single = (-(-(-Math.Sin(baseAngle)))) * 1 * (RadiusX) - (-Math.Cos(baseAngle)) * 1 * (RadiusY)

        ' At CaptionAngle 90, top-left lands at (RadiusY, -RadiusX) from the origin and top-right
        ' at (RadiusY, RadiusX), so the image's top edge runs down the right side: positive angles
        ' turn clockwise on screen, where y grows downward. Each Single is converted to Integer
        ' here, rounding to a whole pixel.
        Dim topLeft As New System.Drawing.Point((x1) + (originX), (y1) + (originY))
        Dim topRight As New System.Drawing.Point((x2) + (originX), (y2) + (originY))
        Dim bottomLeft As New System.Drawing.Point((x3) + (originX), (y3) + (originY))
        Dim bottomRight As New System.Drawing.Point((x4) + (originX), (y4) + (originY))

        ' DrawImage with three points maps the image's upper-left, upper-right and lower-left
        ' corners onto them and infers the fourth, so the result is always a parallelogram and
        ' bottomRight plays no part in the drawing.
        Dim points As System.Drawing.Point() = New System.Drawing.Point(2) {topLeft, topRight, bottomLeft}
        ' All four corners, including the one DrawImage infers, are stored in the _corner fields.
        _cornerX1 = (x1) + (originX)
        _cornerY1 = (y1) + (originY)
        _cornerX2 = (x2) + (originX)
        _cornerY2 = (y2) + (originY)
        _cornerX3 = (x3) + (originX)
        _cornerY3 = (y3) + (originY)
        _cornerX4 = (x4) + (originX)
        _cornerY4 = (y4) + (originY)

        canvas.DrawImage(GuideImage, points)

        PreviewImage = OverlayImage.Clone


        ' PreviewImage ends up as a fresh transparent bitmap of the overlay's size, with the
        ' caption image placed on the same three corners.
        PreviewImage = New System.Drawing.Bitmap(OverlayImage.Width, OverlayImage.Height)
        canvas.Dispose()
        canvas = Graphics.FromImage(PreviewImage)
        ' Both branches draw the caption; the guide image is drawn on top of it only when no
        ' redraw is pending and _guideTicksLeft is above 1.
        If _needsRedraw Then
            canvas.DrawImage(Settings.CaptionOverlay, points)
        Else
            canvas.DrawImage(Settings.CaptionOverlay, points)
            If _guideTicksLeft > 1 Then
                canvas.DrawImage(GuideImage, points)
            End If
        End If
        canvas.Dispose()

    End Sub


    ''' <summary>
    ''' Returns the direction from (x1, y1) to (x2, y2) in degrees, clockwise on screen from the
    ''' positive x axis, in the range above 0 up to 360. The arguments are late-bound Objects, so
    ''' any numeric type is accepted. A point to the right gives 360, below gives 90, to the left
    ''' gives 180 and above gives 270.
    ''' </summary>
    Private Function ComputeAngle(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object) As Object
        '傾き rad を -Π/2< <Π/2
        Dim radian As Single = Math.Atan(-(y1 - y2) / -(x1 - x2))
        'rad を -180°<<180°
        Dim degree As Single = radian * 180.0F / Math.PI
        ' Atan alone covers only -90 to 90, so the signs of the differences pick the half-plane: a
        ' target to the left adds 180, a target level or above on the right adds 360, and one
        ' below on the right keeps the value. For (0,0) to (10,-10), Atan gives -45 and adding 360
        ' yields 315.
        If y1 - y2 >= 0 Then
            If x1 - x2 > 0 Then
                degree += 180.0F
            Else
                degree += 360.0F
            End If
        Else
            If x1 - x2 > 0 Then
                degree += 180.0F
            Else
                degree += 0.0F
            End If
        End If
        ' Identical points make 0/0, which gives NaN from Atan; this resets that case to 0.
        If y1 = y2 And x1 = x2 Then
            degree = 0
        End If
        Return degree
    End Function

    ''' <summary>
    ''' クリックポイントの座標・角度を取得
    ''' </summary>
    Private Sub OnMaskOverlayMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MaskOverlayBox.MouseUp
        'drawerectangleを表示するか
        SkipFontFit = False

        ' A right-button release at the press point counts as a click: it only shows the context
        ' menu and skips all the rendering below. Any other release hides the menu.
        If _mouseDownX = _lastMouseX And _mouseDownY = _lastMouseY And _isRightButton = True Then
            MaskContextMenu.Visible = True
            Exit Sub
        Else
            MaskContextMenu.Visible = False
        End If

        ' With ExactFit on, a release changes nothing beyond SkipFontFit and the menu visibility.
        If Settings.ExactFit Then
            Exit Sub
        End If
        _lastActionTime = Now()
        IsSelecting = False
        _needsRedraw = True
        _isRendering = False
        ' UpdatePreview rebuilds _backupImage before ApplyCrop clones from it; in the other order
        ' the cut would take the previous mask result.
        RenderOverlays()
        UpdatePreview()
        ApplyCrop()
        RefreshLabels()
        ' Step moves 3 to 4 (or to 12 when TouchPanel is set), 13 to 14 and 15 to 4. Any other
        ' step is left as it is.
        If _currentStep = 3 Then
            If Not Settings.TouchPanel Then
                _currentStep = 4
            Else
                _currentStep = 12
            End If
        ElseIf _currentStep = 13 Then
            _currentStep = 14
        ElseIf _currentStep = 15 Then
            _currentStep = 4
        End If
        ' Overlays are rendered again after the step has moved and the highlights are hidden, so
        ' the refresh below paints that later state.
        HideGuideHighlights()
        RenderOverlays()
        MaskOverlayBox.Refresh()

    End Sub

    ''' <summary>
    ''' 切り抜き
    ''' </summary>
    Private Sub OnCropClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CropButton.Click
        ' Same order as on mouse-up: the alpha-masked copy is rebuilt first, then cut.
        UpdatePreview()
        ApplyCrop()
    End Sub
    ''' <summary>
    ''' 切り抜き処理
    ''' </summary>
    Private Sub UpdatePreview()


        ' While _suspendCrop is set nothing is recomputed and _backupImage keeps its last content.
        If _suspendCrop Then
            Exit Sub
        End If

        ' Box width times ratio is 256, so value * side / box width / ratio reduces to value *
        ' side / 256.
        Dim ratio As Single = 256 / MaskOverlayBox.Width
        ' In these modes ComputeCanvasLayout runs before the Mask settings are read below.
        If Settings.ExactFit Or Settings.TextWatermark Then
            ComputeCanvasLayout()
        End If

        Dim isWide As Boolean = False

        ' A square image counts as not wide, so its centring offset is 0 on both axes.
        If _sourceImage.Width > _sourceImage.Height Then isWide = True

        Dim maskBitmap As New System.Drawing.Bitmap(_sourceImage.Width, _sourceImage.Height)

        maskBitmap.Dispose()
        ' The mask bitmap is a same-size copy of the source. ProcessPixels needs this because it
        ' reads both byte arrays at the same index.
        maskBitmap = CType(_sourceImage.Clone(), System.Drawing.Bitmap)


        Dim maskGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(maskBitmap)
        '回転、反転、縮小すると撮影したときの座標では無くなる。（ホントはデータが重要ですが）
        '一般的に画像 描画を行う場合、披写体が画像座標系（添付資料の座標系の図、右側を参照ください）の原点を描画先に描画を行う。
        '画像座標系は、ディスプレイ座標系のY 方向を逆にした座標系と思うとよい。
        'おそらく、Bitmap クラスの DrawImage では、画像の回転中心として、フォームのX、Y座標に一致する。
        'とするため、座標を y 軸方向に -の大きさ平行移動しておく。 拡大・縮小も考慮すればこの移動量も変わる。
        '現在みつけている仕様
        '自動縮小による画像の縮小

        'If 元データに書く場合は、ここの拡大率を無視すること！
        If isWide Then
            ' For a 1024x768 image each box unit is 4 pixels, so MaskCenter (128, 128) becomes
            ' (512, 512), then (512, 384) once the 128-pixel padding above the image is removed,
            ' which is the image's own centre.
            _originX = Settings.MaskCenterX
            _originY = Settings.MaskCenterY
            RadiusX = Settings.MaskRadiusX
            RadiusY = Settings.MaskRadiusY

            '元データに書く場合、ここでデータを実サイズに変換!!

            _originX = _originX * _sourceImage.Width / MaskOverlayBox.Width / ratio
            _originY = _originY * _sourceImage.Width / MaskOverlayBox.Width / ratio
            RadiusX = RadiusX * _sourceImage.Width / MaskOverlayBox.Width / ratio
            RadiusY = RadiusY * _sourceImage.Width / MaskOverlayBox.Width / ratio
            _originY -= (_sourceImage.Width - _sourceImage.Height) / 2
        Else
            _originX = Settings.MaskCenterX
            _originY = Settings.MaskCenterY
            RadiusX = Settings.MaskRadiusX
            RadiusY = Settings.MaskRadiusY

            ' A tall image is padded left and right instead; for 768x1024, MaskCenterX 128 maps to
            ' 512 - 128 = 384.
            _originX = _originX * _sourceImage.Height / MaskOverlayBox.Height / ratio
            _originY = _originY * _sourceImage.Height / MaskOverlayBox.Height / ratio
            RadiusX = RadiusX * _sourceImage.Height / MaskOverlayBox.Height / ratio
            RadiusY = RadiusY * _sourceImage.Height / MaskOverlayBox.Height / ratio

            _originX -= (_sourceImage.Height - _sourceImage.Width) / 2

        End If


        'この部分、計算して座標を求め処理を行う。
        '******************************************************************************************************************
        Dim baseAngle As Single = -Settings.MaskAngle / 360 * Math.PI * 2 - Math.PI * 2
        Dim angle90 As Single = baseAngle + Math.PI / 2
        Dim angle270 As Single = baseAngle + Math.PI * 3 / 2

        Dim angle180 As Single = baseAngle + Math.PI
        Dim originX As Single
        Dim originY As Single
        originX = _originX
        originY = _originY
        Dim x1 As Single = (-Math.Cos(baseAngle)) * (RadiusX) + (-Math.Sin(baseAngle)) * (RadiusY)
        Dim y1 As Single = (-(-Math.Sin(baseAngle))) * 1 * (RadiusX) - (Math.Cos(baseAngle)) * (RadiusY)
        Dim x2 As Single = (Math.Cos(angle90)) * 1 * (RadiusY) - (-Math.Sin(angle90)) * 1 * (RadiusX)
        Dim y2 As Single = (-Math.Sin(angle90)) * 1 * (RadiusY) - (-Math.Cos(angle90)) * 1 * (RadiusX)
        Dim x3 As Single = (Math.Cos(angle270)) * 1 * (RadiusY) - (-Math.Sin(angle270)) * 1 * (RadiusX)
        Dim y3 As Single = (-Math.Sin(angle270)) * 1 * (RadiusY) - (-Math.Cos(angle270)) * 1 * (RadiusX)
        Dim x4 As Single = (-(-Math.Cos(baseAngle))) * 1 * (RadiusX) - (-Math.Sin(baseAngle)) * 1 * (RadiusY)
        Dim y4 As Single = (-(-(-Math.Sin(baseAngle)))) * 1 * (RadiusX) - (-Math.Cos(baseAngle)) * 1 * (RadiusY)
        Dim bottomRight As System.Drawing.Point = New System.Drawing.Point((x4) + (originX), (y4) + (originY))
        Dim topLeft As System.Drawing.Point = New System.Drawing.Point((x1) + (originX), (y1) + (originY))
        Dim topRight As System.Drawing.Point = New System.Drawing.Point((x2) + (originX), (y2) + (originY))
        Dim bottomLeft As System.Drawing.Point = New System.Drawing.Point((x3) + (originX), (y3) + (originY))

        Dim points As System.Drawing.Point()
        points = New System.Drawing.Point(2) {topLeft, topRight, bottomLeft}
        ' Flipping uses top-right, top-left and bottom-right as the targets for the image's
        ' upper-left, upper-right and lower-left corners, which mirrors the mask left to right
        ' inside the same quad.
        If Settings.FlipHorizontal Then
            points = New System.Drawing.Point(2) {topRight, topLeft, bottomRight}
        End If

        ' Each FillRectangle covers the whole bitmap, so what remains is the final white fill with
        ' MaskImage drawn over it once; wherever MaskImage is transparent or absent the mask stays
        ' white.
        maskGraphics.DrawImage(MaskImage, points)
        maskGraphics.FillRectangle(Brushes.Lime, 0, 0, _sourceImage.Width, _sourceImage.Height)
        maskGraphics.DrawImage(MaskImage, points)
        maskGraphics.FillRectangle(Brushes.White, 0, 0, _sourceImage.Width, _sourceImage.Height)
        maskGraphics.DrawImage(MaskImage, points)

        ' _backupImage is a fresh copy of the source on every pass, so alpha from earlier passes
        ' never builds up; ProcessPixels then rewrites only its alpha bytes.
        _backupImage = CType(_sourceImage.Clone(), System.Drawing.Bitmap)
        ProcessPixels(_backupImage, maskBitmap)
        maskGraphics.Dispose()
        maskBitmap.Dispose()

        ' With _skipDisplayUpdates set, the result is computed but the boxes are not refreshed or
        ' resized.
        If Not _skipDisplayUpdates Then
            CroppedImageBox.Refresh()
            MaskOverlayBox.Refresh()
            ResizeImagePreviews()
        End If
    End Sub

    ''' <summary>
    ''' 頂点座標から、小さいほうの座標を決める（マウスup）
    ''' </summary>
    Private Sub OnRangeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RangeButton.Click
        ' Only the cut is redone; the alpha in _backupImage stays as the last UpdatePreview left
        ' it.
        ApplyCrop()

    End Sub
    ''' <summary>
    ''' 頂点座標から、小さいほうの座標を決める処理（マウスup）
    ''' </summary>
    Private Sub ApplyCrop()


        ' Leaving here keeps _isRendering, RegionImage and the shown image as they were.
        If _suspendCrop Then
            Exit Sub
        End If

        _isRendering = False
        If Settings.ExactFit Or Settings.TextWatermark Then
            ComputeSelectionRect()

        End If


        ClampSelection()

        ' Only edges that are both exactly 0 are widened to one pixel, so that the Rectangle below
        ' is not zero-sized.
        If RangeRight = 0 And RangeLeft = 0 Then
            RangeRight = 1
            RangeLeft = 0
        End If

        If RangeBottom = 0 And RangeTop = 0 Then
            RangeBottom = 1
            RangeTop = 0
        End If


        ' Width and height are right minus left and bottom minus top, so the Range right and
        ' bottom edges are exclusive: 0 to 8 selects pixels 0 through 7.
        Dim cropRect As Rectangle = New Rectangle(RangeLeft, RangeTop, RangeRight - RangeLeft, RangeBottom - RangeTop)


        ' Both clones need the Range edges to lie inside the image. ClampSelection clamps them on
        ' the padded axis and snaps them to cells inside the image on the other.
        RegionImage = _backupImage.Clone(cropRect, PixelFormat.Format32bppArgb)
        _previewClip = _backupBitmap.Clone(cropRect, PixelFormat.Format32bppArgb)
        _previewClip = _sourceImage.Clone(cropRect, PixelFormat.Format32bppArgb)


        If Settings.MinimalCrop Then
            TrimTransparentBorder()
        End If

        If Settings.ExactFit Then
            CalculateMaskBounds()

        End If

        RenderRotation()
        DrawMaskOverlay()

        If Not _skipDisplayUpdates Then

            ' The box gets its own copy of RegionImage.
            FinalImageBox.Image = CType(RegionImage.Clone(), System.Drawing.Bitmap)
        End If

        ' _isRendering is False from the start of the body until this point.
        _isRendering = True


    End Sub

    ''' <summary>
    ''' 最終的な座標を決定します
    ''' </summary>
    Private Sub ClampSelection()
        ' The conversions below reduce to value * longer side / 256 when CroppedImageBox and
        ' MaskOverlayBox have the same width and MaskOverlayBox is square.
        Dim ratio As Single = 256 / CroppedImageBox.Width
        Dim initialBoxY As Integer = CType(Settings.CropTop, Integer)
        Dim newBoxWidth As Integer
        Dim selRight As Integer
        Dim newBoxX As Integer
        Dim selLeft As Integer
        Dim selTop As Integer
        Dim selBottom As Integer
        Dim newBoxY As Integer
        Dim newBoxHeight As Integer


        Dim applyResult As Boolean = True
        Dim isWide As Boolean = False

        If _sourceImage.Width > _sourceImage.Height Then
            isWide = True
        End If

        ' A non-empty _sourcePath switches snapping off in Settings itself, so it stays off for later
        ' calls too.
        If _sourcePath <> "" Then
            Settings.CoarseDrag = False
        End If
        ' Only the lower bounds of left and top and the upper bounds of right and bottom are
        ' clamped here, and the clamped values are written back into Settings.
        If Settings.CropLeft < 0 Then
            Settings.CropLeft = 0
        End If


        If Settings.CropRight > MaskOverlayBox.Width * ratio Then
            Settings.CropRight = MaskOverlayBox.Width * ratio
        End If

        If Settings.CropTop < 0 Then
            Settings.CropTop = 0

        End If

        If Settings.CropBottom > MaskOverlayBox.Height * ratio Then
            Settings.CropBottom = MaskOverlayBox.Height * ratio
        End If

        Dim trimSum As Integer = TrimRight + TrimLeft + TrimTop + TrimBottom


        If isWide Then
            ' CropRight and CropBottom hold the right and bottom edges, not sizes; the crop size is
            ' the difference of the edges. Box values live in a 256-unit square spanning the
            ' longer image side, so value * longer side / 256 gives pixels.
            selRight = CInt(Settings.CropRight * _sourceImage.Width / MaskOverlayBox.Width / ratio)
            selLeft = CInt(Settings.CropLeft * _sourceImage.Width / MaskOverlayBox.Width / ratio)
            selTop = CInt(Settings.CropTop * _sourceImage.Width / MaskOverlayBox.Height / ratio)
            selBottom = CInt(Settings.CropBottom * _sourceImage.Width / MaskOverlayBox.Height / ratio)
            ' A wide image sits vertically centred in that square. For 1024x768 the offset is
            ' (1024 - 768) / 2 = 128 pixels, so CropTop 0 maps to -128 and is clamped to 0 further
            ' down.
            selTop -= (_sourceImage.Width - _sourceImage.Height) / 2
            selBottom -= (_sourceImage.Width - _sourceImage.Height) / 2

            If Not (_isBackupMode Or _isRebuildingLayout Or Settings.ExactFit Or Settings.TextWatermark) Then
                If Settings.CoarseDrag Then
                    ' Snapping runs only when none of the blocking flags is set and CoarseDrag is
                    ' on. Int floors, so left 13 and right 70 become 8 and 64.
                    If Math.Abs(selRight - selLeft) >= 8 Then

                        selRight = CType(Int(selRight / 8) * 8, Integer)
                        selLeft = CType(Int(selLeft / 8) * 8, Integer)
                    Else
                        ' A span under 8 pixels becomes exactly one 8-pixel cell. It starts at the
                        ' snapped left edge, or is pinned to 0 or to the image's right edge when
                        ' the cell would pass them.
                        Dim lowLimitX, highLimitX As Integer
                        ' For left 100 and right 104 the span is 4, so snappedLeft is 96 and the
                        ' result is 96 to 104; a left edge of 3 snaps to 0 and gives 0 to 8.
                        Dim snappedLeft As Integer = CType(Int(selLeft / 8) * 8, Integer)
                        Dim snappedRight As Integer = CType(Int(selRight / 8) * 8, Integer)
                        lowLimitX = 0
                        highLimitX = Int(_sourceImage.Width - 0)
                        If snappedLeft > lowLimitX And snappedLeft + 8 <= highLimitX Then
                            selLeft = snappedLeft
                            selRight = snappedLeft + 8
                        ElseIf snappedLeft <= lowLimitX Then
                            selLeft = lowLimitX
                            selRight = lowLimitX + 8
                        ElseIf snappedLeft + 8 > highLimitX Then
                            selLeft = highLimitX - 8
                            selRight = highLimitX
                        End If
                    End If
                    If Math.Abs(selBottom - selTop) >= 8 Then

                        selBottom = CType(Int(selBottom / 8) * 8, Integer)
                        selTop = CType(Int(selTop / 8) * 8, Integer)
                    Else
                        Dim lowLimitY, highLimitY As Integer
                        ' The same rule applies vertically, with the image height as the upper
                        ' limit; on this padded axis a snapped top can be negative and is then
                        ' pinned to 0 to 8.
                        Dim snappedTop As Integer = CType(Int(selTop / 8) * 8, Integer)
                        Dim snappedBottom As Integer = CType(Int(selBottom / 8) * 8, Integer)
                        lowLimitY = 0
                        highLimitY = Int(_sourceImage.Height - 0)
                        If snappedTop > lowLimitY And snappedTop + 8 <= highLimitY Then
                            selTop = snappedTop
                            selBottom = snappedTop + 8
                        ElseIf snappedTop <= lowLimitY Then
                            selTop = lowLimitY
                            selBottom = lowLimitY + 8
                        ElseIf snappedTop + 8 > highLimitY Then
                            selTop = highLimitY - 8
                            selBottom = highLimitY
                        End If
                    End If
                End If
            End If
            ' Settings get the snapped edges back in box units, with the centring offset added
            ' back and the pixel scale divided out. This uses the values before the clamp below,
            ' so for 1024x768, CropBottom 256 maps to 896 pixels and stays 256 in Settings while
            ' RangeBottom is cut to 768.
            newBoxWidth = selRight
            newBoxX = selLeft

            newBoxY = CType(selTop + (_sourceImage.Width - _sourceImage.Height) / 2, Integer)
            newBoxHeight = CType(selBottom + (_sourceImage.Width - _sourceImage.Height) / 2, Integer)

            newBoxWidth = CInt(newBoxWidth / (_sourceImage.Width / MaskOverlayBox.Width / ratio))
            newBoxX = CInt(newBoxX / (_sourceImage.Width / MaskOverlayBox.Width / ratio))
            newBoxY = CInt(newBoxY / (_sourceImage.Width / MaskOverlayBox.Height / ratio))
            newBoxHeight = CInt(newBoxHeight / (_sourceImage.Width / MaskOverlayBox.Height / ratio))
            ' Top is kept within 0 to height - 1 and bottom within 1 to height; left and right are
            ' not clamped in this branch.
            If selTop < 0 Then selTop = 0
            If selBottom > _sourceImage.Height Then selBottom = _sourceImage.Height
            If selBottom < 1 Then selBottom = 1
            If selTop > _sourceImage.Height - 1 Then selTop = _sourceImage.Height - 1

            If applyResult Then
                Settings.CropRight = newBoxWidth
                Settings.CropLeft = newBoxX
                Settings.CropTop = newBoxY
                Settings.CropBottom = newBoxHeight


                RangeRight = selRight
                RangeLeft = selLeft
                RangeTop = selTop
                RangeBottom = selBottom
            End If
        Else
            ' For a tall or square image the height is the longer side and the horizontal axis
            ' carries the padding: for 768x1024, CropLeft 0 maps to 0 - 128 = -128 and is clamped
            ' to 0 further down.
            selRight = CInt(Settings.CropRight * _sourceImage.Height / MaskOverlayBox.Width / ratio)
            selLeft = CInt(Settings.CropLeft * _sourceImage.Height / MaskOverlayBox.Width / ratio)
            selTop = CInt(Settings.CropTop * _sourceImage.Height / MaskOverlayBox.Height / ratio)
            selBottom = CInt(Settings.CropBottom * _sourceImage.Height / MaskOverlayBox.Height / ratio)
            selRight -= (_sourceImage.Height - _sourceImage.Width) / 2
            selLeft -= (_sourceImage.Height - _sourceImage.Width) / 2


            If Not (_isBackupMode Or _isRebuildingLayout Or Settings.ExactFit Or Settings.TextWatermark) Then
                If Settings.CoarseDrag Then
                    If Math.Abs(selRight - selLeft) >= 8 Then

                        selRight = CType(Int(selRight / 8) * 8, Integer)
                        selLeft = CType(Int(selLeft / 8) * 8, Integer)
                    Else
                        Dim lowLimitX, highLimitX As Integer
                        Dim snappedLeft As Integer = CType(Int(selLeft / 8) * 8, Integer)
                        Dim snappedRight As Integer = CType(Int(selRight / 8) * 8, Integer)
                        lowLimitX = 0
                        highLimitX = Int(_sourceImage.Width - 0)
                        If snappedLeft > lowLimitX And snappedLeft + 8 <= highLimitX Then
                            selLeft = snappedLeft
                            selRight = snappedLeft + 8
                        ElseIf snappedLeft <= lowLimitX Then
                            selLeft = lowLimitX
                            selRight = lowLimitX + 8
                        ElseIf snappedLeft + 8 > highLimitX Then
                            selLeft = highLimitX - 8
                            selRight = highLimitX
                        End If
                    End If
                    If Math.Abs(selBottom - selTop) >= 8 Then

                        selBottom = CType(Int(selBottom / 8) * 8, Integer)
                        selTop = CType(Int(selTop / 8) * 8, Integer)
                    Else
                        Dim lowLimitY, highLimitY As Integer
                        Dim snappedTop As Integer = CType(Int(selTop / 8) * 8, Integer)
                        Dim snappedBottom As Integer = CType(Int(selBottom / 8) * 8, Integer)
                        lowLimitY = 0
                        highLimitY = Int(_sourceImage.Height - 0)
                        If snappedTop > lowLimitY And snappedTop + 8 <= highLimitY Then
                            selTop = snappedTop
                            selBottom = snappedTop + 8
                        ElseIf snappedTop <= lowLimitY Then
                            selTop = lowLimitY
                            selBottom = lowLimitY + 8
                        ElseIf snappedTop + 8 > highLimitY Then
                            selTop = highLimitY - 8
                            selBottom = highLimitY
                        End If
                    End If
                End If
            End If
            ' Width minus Height is negative here, so subtracting its half adds the centring
            ' offset back: selLeft -128 returns to box value 0.
            newBoxWidth = CInt(selRight - ((_sourceImage.Width - _sourceImage.Height) / 2))
            newBoxX = CInt(selLeft - ((_sourceImage.Width - _sourceImage.Height) / 2))
            newBoxY = selTop
            newBoxHeight = selBottom

            newBoxWidth = CInt(newBoxWidth / (_sourceImage.Height / MaskOverlayBox.Width / ratio))
            newBoxX = CInt(newBoxX / (_sourceImage.Height / MaskOverlayBox.Width / ratio))
            newBoxY = CInt(newBoxY / (_sourceImage.Height / MaskOverlayBox.Height / ratio))
            newBoxHeight = CInt(newBoxHeight / (_sourceImage.Height / MaskOverlayBox.Height / ratio))
            ' Here left and right, the padded axis, are held inside the image width; top and
            ' bottom are left as computed.
            If selLeft < 0 Then selLeft = 0
            If selRight > _sourceImage.Width Then selRight = _sourceImage.Width
            If selRight < 1 Then selRight = 1
            If selLeft > _sourceImage.Width - 1 Then selLeft = _sourceImage.Width - 1


            If applyResult Then
                Settings.CropRight = newBoxWidth
                Settings.CropLeft = newBoxX
                Settings.CropTop = newBoxY
                Settings.CropBottom = newBoxHeight
                RangeRight = selRight
                RangeLeft = selLeft
                RangeTop = selTop
                RangeBottom = selBottom
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a new alpha value into each pixel of target from the brightness of the pixel at the
    ''' same byte position in source, leaving target's colour bytes alone. Both bitmaps are read as
    ''' 4 bytes per pixel with no row padding, which holds for 32-bit formats, and source must hold
    ''' at least as many bytes as target.
    ''' </summary>
    Private Sub ProcessPixels(ByRef target As System.Drawing.Bitmap, ByVal source As System.Drawing.Bitmap)
        Dim alpha As Integer
        Dim spread As Single

        Dim h As Integer
        Dim s As Integer
        Dim v As Integer
        Dim memData1 As BitmapData
        Dim memData2 As BitmapData
        Dim dataPtr1 As IntPtr
        Dim dataPtr2 As IntPtr

        Dim rect As Rectangle
        Dim max1 As Integer

        Dim rect2 As Rectangle
        Dim max2 As Integer

        '今のシステムで使用可能な物理メモリ量を取得
        Dim freeMemory As System.UInt64 = My.Computer.Info.AvailablePhysicalMemory

        ' 使われるメモリ数と、マジックナンバー 10Mb(画像2枚保管と、消費がマイナス)足した数値を出す
        If Settings.WindowsVersion = "Vista" Then
            ' Runs only for the WindowsVersion value tested above. It requires 10 MB free plus
            ' both bitmaps at 4 bytes per pixel, so two 1000x1000 images need 18 MB; with less, it
            ' sets Aborted, shows a message and ends the whole program with End.
            If (freeMemory / 1000 / 1000) < 10 + (target.Width * target.Height * 4 + source.Width * source.Height * 4) / 1000 / 1000 Then
                Aborted = True
                Settings.ShowDialogMessage("メモリが不足しているので生成せずに強制終了します")

                End
            End If
        End If
        rect = New Rectangle(0, 0, target.Width, target.Height)

        'ビットマップをロック
        memData1 = target.LockBits(rect, ImageLockMode.ReadWrite, target.PixelFormat)

        'ロックしたメモリの先頭アドレス
        dataPtr1 = memData1.Scan0

        '最大データ数
        max1 = target.Width * target.Height * 4 ' バイトに直すために4かけて

        'ロックしたメモリの内容を格納する配列を用意
        Dim targetBytes(max1 - 1) As Byte


        'BitmapData配列にメモリの内容をコピー
        Marshal.Copy(dataPtr1, targetBytes, 0, max1)


        '2枚目もコピー
        rect2 = New Rectangle(0, 0, source.Width, source.Height)
        ' The mask is locked ReadWrite, but its bytes are only read and never copied back.
        memData2 = source.LockBits(rect2, ImageLockMode.ReadWrite, source.PixelFormat)
        dataPtr2 = memData2.Scan0

        max2 = source.Width * source.Height * 4 ' バイトに直すために4かけて

        'ロックしたメモリの内容を格納する配列を用意
        Dim sourceBytes(max2 - 1) As Byte

        Marshal.Copy(dataPtr2, sourceBytes, 0, max2)

        ' i steps through the alpha byte of each pixel (3, 7, 11 and so on); the three bytes
        ' before it are the colour channels, which the loops average or sum regardless of their
        ' order.
        Dim lastIndex As Integer = max1 - 1

        Dim baseAlpha As Integer
        ' With MinOpacity 0.2 and MaxOpacity 1.0, baseAlpha is 51 and spread is 0.8. Mode 0 then
        ' gives a black mask pixel 255 * 0.8 + 51 = 255 and a white one 51.
        baseAlpha = Int(Settings.MinOpacity * 255)
        spread = Settings.MaxOpacity - Settings.MinOpacity
        Dim a1 As Integer
        Dim s1 As Integer
        Dim scaled As Integer
        ' BlendMode 0 scales alpha smoothly, 2 scales the existing alpha, and 1 and 3 are
        ' two-level thresholds. Any other value matches no branch, so target's bytes are written
        ' back unchanged.
        If Settings.BlendMode = 0 Then

            If Settings.InvertBlackWhite = False Then
                'でかい
                For i As Integer = 3 To lastIndex Step 4
                    s = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    ' Keep MinOpacity and MaxOpacity within 0..1 so the result stays within 0..255.
                    ' Converting a larger or negative Integer to Byte raises OverflowException.
                    alpha = CInt((255 - ((s + h + v) / 3)) * spread + baseAlpha)
                    targetBytes(i) = CType(alpha, System.Byte)
                Next
            Else
                For i As Integer = 3 To lastIndex Step 4
                    s = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    ' The inverted case floors with Int before CInt, while the plain case rounds
                    ' with CInt alone, so a value of 127.5 becomes 127 here but 128 there.
                    alpha = CInt(Int((s + h + v) / 3 * spread + baseAlpha))
                    targetBytes(i) = CType(alpha, System.Byte)
                Next
            End If
        ElseIf Settings.BlendMode = 2 Then
            If Settings.InvertBlackWhite = False Then
                'でかい
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    ' Mode 2 scales the alpha already in target rather than replacing it. For an
                    ' opaque pixel under a black mask pixel the result is 255 * MaxOpacity.
                    a1 = CInt(255 - ((s1 + h + v) / 3))
                    scaled = CInt(Int(a1 * targetBytes(i) / 255 * Settings.MaxOpacity))

                    targetBytes(i) = CType(scaled, System.Byte)

                Next
            Else
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    ' Inverted, a white mask pixel keeps the target's alpha scaled by MaxOpacity,
                    ' and a black one sets it to 0.
                    a1 = CInt(Int(((s1 + h + v) / 3)))
                    scaled = CInt(Int(a1 * targetBytes(i) / 255 * Settings.MaxOpacity))

                    targetBytes(i) = CType(scaled, System.Byte)

                Next
            End If
        ElseIf Settings.BlendMode = 1 Then
            If Settings.InvertBlackWhite = False Then
                'でかい
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    a1 = s1 + h + v
                    ' The sum of three channels runs from 0 to 765, so above 750 means nearly
                    ' white (average over 250). Such pixels get MinOpacity alpha and all others
                    ' MaxOpacity; preview swaps the two.
                    If a1 > 750 Then
                        a1 = CType(255 * Settings.MinOpacity, Integer)
                    Else
                        a1 = CType(255 * Settings.MaxOpacity, Integer)
                    End If
                    targetBytes(i) = CType(a1, System.Byte)

                Next
            Else
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    a1 = s1 + h + v
                    If a1 > 750 Then
                        a1 = CType(255 * Settings.MaxOpacity, Integer)
                    Else
                        a1 = CType(255 * Settings.MinOpacity, Integer)
                    End If
                    targetBytes(i) = CType(a1, System.Byte)

                Next
            End If
        ElseIf Settings.BlendMode = 3 Then
            If Settings.InvertBlackWhite = False Then
                'でかい
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    a1 = s1 + h + v
                    ' A sum above 4 catches every pixel except near-black ones. As in mode 1,
                    ' preview swaps which side gets MinOpacity and which gets MaxOpacity.
                    If a1 > 4 Then
                        a1 = CType(255 * Settings.MinOpacity, Integer)
                    Else
                        a1 = CType(255 * Settings.MaxOpacity, Integer)
                    End If
                    targetBytes(i) = CType(a1, System.Byte)

                Next
            Else
                For i As Integer = 3 To lastIndex Step 4
                    s1 = sourceBytes(i - 3)

                    h = sourceBytes(i - 2)
                    v = sourceBytes(i - 1)
                    a1 = s1 + h + v
                    If a1 > 4 Then
                        a1 = CType(255 * Settings.MaxOpacity, Integer)
                    Else
                        a1 = CType(255 * Settings.MinOpacity, Integer)
                    End If
                    targetBytes(i) = CType(a1, System.Byte)

                Next
            End If
        End If

        ' Only target's bytes are copied back, so the alpha changes land in target before both
        ' bitmaps are unlocked.
        Marshal.Copy(targetBytes, 0, dataPtr1, max1)

        'ビットマップをアンロック

        target.UnlockBits(memData1)
        source.UnlockBits(memData2)

    End Sub

#End Region

End Class
End Namespace
