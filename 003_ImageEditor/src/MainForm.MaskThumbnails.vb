' Builds black-and-white mask patterns in code, shows each one in a thumbnail box and the overlay
' box, and writes them as numbered PNG files. It also fills thumbnail boxes from two image folders
' and swaps the active mask when a page slot is chosen. DrawPatternImages reuses one Graphics
' variable, disposing it and pointing it at each new bitmap in turn, and leaves _displayBitmap and
' _sourceImage holding the last pattern it copies there. LoadMaterialImages fills the material
' boxes and resolves the mask file from Settings. It then calls LoadFolderThumbnails, which passes
' each file to AddPageThumbnail with a shared running count, and AddPageThumbnail records up to
' six paths that SelectPage later loads into MaskImage. When _isAutoProcessing is set, box loading
' and redraw steps are skipped, but paths are still recorded and masks still swapped.
Namespace ImageEditor
Partial Public Class MainForm
    Inherits Form

    '特殊PNG作成操作

    Private Sub DrawPatternImages()

        '素材を作成する

        _baseBitmap = New Bitmap(_canvasWidth, _canvasHeight)
        ' Every bitmap below is _canvasWidth by _canvasHeight. The worked numbers assume a 200 by
        ' 200 canvas, so centerX is 100.
        Dim g As Graphics = Graphics.FromImage(_baseBitmap)

        't1
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        ' The one-pixel inset leaves a white border around the black disk, so on a 200 wide canvas
        ' the disk spans x from 1 to 199.
        g.FillEllipse(Brushes.Black, 1, 1, _canvasWidth - 2, _canvasHeight - 2)
        ' Each box gets a Clone, which is a separate bitmap, so later drawing on _baseBitmap does
        ' not change what the box shows. Clone returns Object, so the assignment is late-bound.
        MaskThumbnail1.Image = _baseBitmap.Clone

        'Onion枠用
        MaskThumbnail7.Image = _baseBitmap.Clone

        'Onion円（ぼかし円）
        _gradientImage = New Bitmap(_canvasWidth, _canvasHeight)
        ' The gradient starts from a copy of the disk, so the rings are drawn over the black disk
        ' and the white corners outside it stay white.
        _gradientImage = _baseBitmap.Clone
        ' Dividing with / gives a Double, which is rounded into the Integer. An odd width of 201
        ' gives 100, because the .5 goes to the even neighbour.
        Dim centerX As Integer = _canvasWidth / 2
        Dim centerY As Integer = _canvasHeight / 2
        g.Dispose()
        ' Each pattern gets a fresh Graphics. The previous one is disposed first because it is
        ' bound to the previous bitmap.
        g = Graphics.FromImage(_gradientImage)
        ' The lower bound is 0, so rings run from radius centerX-1 down to 0 in half-pixel steps. With
        ' centerX=100: i=99 gives shade 249 and i=50 gives -1, clamped to 0. The inner half is solid
        ' black and the outer half fades to near white. Starting above about centerX would push the
        ' shade past 255, and Color.FromArgb would throw.
        For i As Single = centerX - 1 To centerX / 3 * (0) Step -0.5
            Dim c As Integer = CInt(i * 2 / centerX * 255 - 256)
            If c < 0 Then c = 0
            Dim col As Color = Color.FromArgb(255, c, c, c)
            Dim pn As New Pen(col)
            ' Each ring is a one-pixel ellipse outline of radius i centred on (centerX, centerY).
            ' The half-pixel step makes neighbouring outlines overlap.
            g.DrawEllipse(pn, centerX - i, centerY - i, i + i, i + i)
            pn.Dispose()
        Next
        MaskThumbnail2.Image = _gradientImage.Clone

        'Onion四角（ぼかし四角）
        _cornerArcImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(_cornerArcImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        g.FillEllipse(Brushes.Black, centerX - 20, centerY - 20, 40, 40)
        ' The lower bound is 1 here, so the innermost ring has radius 1 rather than 0.
        For i As Single = centerX - 1 To centerX / 3 * (0) + 1 Step -0.5
            Dim c As Integer = CInt(i * 2 / centerX * 255 - 256)
            If c < 0 Then c = 0
            Dim col As Color = Color.FromArgb(255, c, c, c)
            Dim ii, jj As Single
            ii = centerX - i
            jj = centerY - i
            ii = i * 2 / 2
            jj = i * 2 / 2
            Dim pn As New Pen(col)
            ' DrawRectangle with side 2i traces a square ring of half-width i. With i=99 it runs
            ' from 1 to 199 in shade 249.
            g.DrawRectangle(pn, centerX - i, centerY - i, i + i, i + i)
            pn.Dispose()
        Next

        ' With centerX=100, each corner block is 50x50. The corners are cleared to white, and the arcs
        ' below fill them back in.
        Dim cornerWidth, cornerHeight As Single
        cornerWidth = centerX / 2
        cornerHeight = centerY / 2
        g.FillRectangle(Brushes.White, 0, 0, cornerWidth, cornerHeight)
        g.FillRectangle(Brushes.White, centerX + cornerWidth, centerY + cornerHeight, cornerWidth, cornerHeight)
        g.FillRectangle(Brushes.White, 0, centerY + cornerHeight, cornerWidth, cornerHeight)
        g.FillRectangle(Brushes.White, centerX + cornerWidth, 0, cornerWidth, cornerHeight)

        'Onion丸四角（ぼかし丸四角）
        For i As Single = centerX - 1 To centerX / 3 * (0) + 1 Step -0.5
            Dim c As Integer = CInt(i * 2 / centerX * 255 - 256)
            If c < 0 Then c = 0
            Dim col As Color = Color.FromArgb(255, c, c, c)
            Dim ii, jj As Single
            ii = centerX - i
            jj = centerY - i
            ii = i * 2 / 2
            jj = i * 2 / 2
            Dim pn As New Pen(col)
            ' ii and jj both equal i, so each arc's box is i by i and the corner radius is i/2.
            ' With i=99 the top-left arc runs from (1, 50.5) to (50.5, 1), across the cleared
            ' corner.
            g.DrawArc(pn, centerX - i, centerY - i, ii, jj, 180, 90)
            ' The other three arcs sit in boxes that touch (centerX, centerY) from the other
            ' sides. Their start angles of 0, 270 and 90 pick the quarter that faces away from the
            ' centre.
            g.DrawArc(pn, ii + centerX - i, jj + centerY - i, ii, jj, 0, 90)
            g.DrawArc(pn, ii + centerX - i, centerY - i, ii, jj, 270, 90)
            g.DrawArc(pn, centerX - i, jj + centerY - i, ii, jj, 90, 90)
            pn.Dispose()
        Next
        MaskThumbnail3.Image = _cornerArcImage.Clone

        ' MaskOverlayBox is overwritten after each pattern, so only the last one assigned stays
        ' visible.
        MaskOverlayBox.Image = _cornerArcImage.Clone

        'Blur円（白四角ベース）
        _ringOfDotsImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(_ringOfDotsImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        Dim j As Integer
        '回転
        For j = 0 To 5
            ' With centerX=100, cr0 is 25, so six dots of radius 25 sit 50 px from the centre at
            ' 60 degree steps. Each one touches its neighbours and the centre dot, whose radius is
            ' also 25.
            Dim cr0 As Integer = centerX / 3 - 8
            Dim rx As Single = centerX + Math.Cos(j / 6 * Math.PI * 2) * cr0 * 2
            Dim ry As Single = centerY + Math.Sin(j / 6 * Math.PI * 2) * cr0 * 2
            g.FillEllipse(Brushes.Black, rx - cr0, ry - cr0, cr0 * 2, cr0 * 2)
            ' The centre dot is the same on every pass, so drawing it inside the loop repaints one
            ' circle six times.
            g.FillEllipse(Brushes.Black, centerX - cr0, centerY - cr0, cr0 * 2, cr0 * 2)
        Next
        MaskThumbnail4.Image = _ringOfDotsImage.Clone

        MaskOverlayBox.Image = _ringOfDotsImage.Clone

        'Onion円（白四角ベース）
        _orbitImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(_orbitImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        '回転
        For j = 0 To 7
            ' With centerX=100, cr0=22, cr1=29 and cr2=35. Eight dots of radius 22 sit 58 px out,
            ' turned by 22.5 degrees, around a centre disk of radius 35. That leaves about a
            ' one-pixel gap inward and about 0.4 px between neighbours.
            Dim cr0 As Integer = centerX / 3 * 0.894 - 8
            Dim cr1 As Integer = cr0 * 1.3
            Dim cr2 As Integer = cr0 * 1.6
            Dim rx As Single = centerX + Math.Cos(j / 8 * Math.PI * 2 + Math.PI / 8) * cr1 * 2
            Dim ry As Single = centerY + Math.Sin(j / 8 * Math.PI * 2 + Math.PI / 8) * cr1 * 2
            g.FillEllipse(Brushes.Black, rx - cr0, ry - cr0, cr0 * 2, cr0 * 2)
            g.FillEllipse(Brushes.Black, centerX - cr2, centerY - cr2, cr2 * 2, cr2 * 2)
        Next
        ' Me.Show() makes the form visible while the remaining patterns are drawn.
        Me.Show()
        MaskThumbnail5.Image = _orbitImage.Clone

        MaskOverlayBox.Image = _orbitImage.Clone

        'Onion中心筋（白四角ベース）
        _swirlImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(_swirlImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        '回転
        For j = 0 To 4
            Dim cr0 As Integer
            Dim cr1, cr2, cr3, cr4 As Integer
            ' With centerX=100, cr0=40, cr1=52 and cr3=8. Spoke j turns 72 degrees further
            ' clockwise on each pass, starting straight up, with its tip 104 px from the centre.
            cr0 = centerX / 2.1 - 8
            cr1 = cr0 * 1.3
            cr2 = cr0 * 1.6
            cr3 = cr0 / 5
            Dim rx As Single = centerX + Math.Sin(j / 5 * Math.PI * 2) * cr1 * 2
            Dim ry As Single = centerY - Math.Cos(j / 5 * Math.PI * 2) * cr1 * 2
            ' The loop variable is Integer, so the bound 0.8*cr1 is rounded. With centerX=100, cr1=52
            ' and the loop ends at 42.
            For i As Integer = 1 To cr1 * 0.8

                ' This interpolates linearly from the centre (i=0) toward rx,ry (i=cr1). With
                ' centerX=100, i=42 lies 84 px out along a 104 px spoke.
                Dim nx As Integer = (rx * i + (centerX - rx * 0) * (cr1 - i)) / cr1
                Dim ny As Integer = (ry * i + (centerY - ry * 0) * (cr1 - i)) / cr1
                ' The dot radius is a bump in i that peaks at i=cr1/2. With cr1=52 it is about
                ' 0.13 at i=1, 22.75 at i=26 and 8.8 at i=42, so each spoke swells in the middle
                ' and tapers at both ends.
                Dim w As Single = (-((cr1 / 2 - i) ^ 2) + (cr1 ^ 2) / 4) ^ 2 / (cr1 ^ 3) * 7 + 0
                g.FillEllipse(Brushes.Black, nx - w, ny - w, w + w, w + w)
            Next
            ' ct1 is 44, so a white dot of radius 8 is punched 88 px out along each spoke, near
            ' its tapering end.
            Dim ct1 As Integer = cr1 * 0.85
            Dim nx2 As Integer = (rx * ct1 + (centerX - rx * 0) * (cr1 - ct1)) / cr1
            Dim ny2 As Integer = (ry * ct1 + (centerY - ry * 0) * (cr1 - ct1)) / cr1
            cr4 = cr3 * 2.5
            g.FillEllipse(Brushes.White, nx2 - cr3, ny2 - cr3, cr3 * 2, cr3 * 2)
            ' cr4 is cr3 times 2.5, which is 20, so a black centre disk of radius 20 joins the
            ' five spokes.
            g.FillEllipse(Brushes.Black, centerX - cr4, centerY - cr4, cr4 * 2, cr4 * 2)
        Next
        MaskThumbnail6.Image = _swirlImage.Clone

        MaskOverlayBox.Image = _swirlImage.Clone

        'ズレ線（白四角ベース）
        Dim patternImage As New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        Dim i0 As Integer
        ' The bound includes the width, so the lines from the top-centre to every point of the
        ' middle row fill a black triangle. Its apex is at (centerX, 0) and its base spans the
        ' canvas at y=centerY.
        For i0 = 0 To patternImage.Width
            g.DrawLine(Pens.Black, centerX, 0, i0, centerY)
        Next
        Dim l As Integer = centerX / 2
        ' The black block covers x from centerX/2 to 3*centerX/2, from the middle row down. The height
        ' past the bottom edge is clipped.
        g.FillRectangle(Brushes.Black, centerX - l, centerY, centerX, centerY * 2)
        Me.Show()
        MaskOverlayBox.Image = patternImage.Clone

        MaskThumbnail7.Image = patternImage.Clone

        ' _displayBitmap and _sourceImage also take a copy of each later pattern, so when this
        ' method ends they hold the orbit pattern.
        _displayBitmap = patternImage.Clone
        _sourceImage = patternImage.Clone

        patternImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        ' Nested triangle outlines, half a pixel apart, fill a solid triangle centred at y =
        ' centerX/sin(120). With centerX=100 the centre y is 115.47 and the last t0 is 114. The apex lands
        ' at y=1 and the base corners at (1,172) and (199,172). Vertical placement uses centerX, so
        ' the layout fits a square canvas.
        For t0 As Single = 0 To centerX / Math.Sin(2 * Math.PI / 3) - 1 Step 0.5

            Dim vertex As Integer
            Dim x0, y0 As Integer
            Dim x1, y1 As Integer
            Dim x2, y2 As Integer

            vertex = 0
            ' The vertices sit at 0, 120 and 240 degrees clockwise from straight up around the
            ' centre. The Integer variables round each coordinate.
            x0 = Math.Sin(Math.PI * 2 / 3 * vertex) * t0 + centerX
            y0 = -Math.Cos(Math.PI * 2 / 3 * vertex) * t0 + centerX / Math.Sin(2 * Math.PI / 3)
            vertex = 1
            x1 = Math.Sin(Math.PI * 2 / 3 * vertex) * t0 + centerX
            y1 = -Math.Cos(Math.PI * 2 / 3 * vertex) * t0 + centerX / Math.Sin(2 * Math.PI / 3)
            vertex = 2
            x2 = Math.Sin(Math.PI * 2 / 3 * vertex) * t0 + centerX
            y2 = -Math.Cos(Math.PI * 2 / 3 * vertex) * t0 + centerX / Math.Sin(2 * Math.PI / 3)
            g.DrawLine(Pens.Black, x0, y0, x1, y1)
            g.DrawLine(Pens.Black, x1, y1, x2, y2)
            g.DrawLine(Pens.Black, x2, y2, x0, y0)

        Next
        Me.Show()
        MaskOverlayBox.Image = patternImage.Clone

        MaskThumbnail8.Image = patternImage.Clone

        _displayBitmap = patternImage.Clone
        _sourceImage = patternImage.Clone

        patternImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        For t0 As Single = 0 To centerX / Math.Sin(2 * Math.PI / 5) - 1 Step 0.5

            Dim x0, y0 As Integer
            Dim x1, y1 As Integer

            ' Joining vertex k to k+2 draws a five-point star, not a pentagon. With centerX=100 the
            ' centre y is 105.15, so the top point lands near y=1.
            For vertex = 0 To 4
                x0 = Math.Sin(Math.PI * 2 * vertex / 5) * t0 + centerX
                y0 = -Math.Cos(Math.PI * 2 * vertex / 5) * t0 + centerX / Math.Sin(2 * Math.PI / 5)
                x1 = Math.Sin(Math.PI * 2 * (vertex + 2) / 5) * t0 + centerX
                y1 = -Math.Cos(Math.PI * 2 * (vertex + 2) / 5) * t0 + centerX / Math.Sin(2 * Math.PI / 5)

                g.DrawLine(Pens.Black, x0, y0, x1, y1)

            Next
        Next
        Me.Show()
        MaskOverlayBox.Image = patternImage.Clone

        MaskThumbnail9.Image = patternImage.Clone

        _displayBitmap = patternImage.Clone
        _sourceImage = patternImage.Clone

        patternImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)
        ' The black fill covers the white fill at once, so the honeycomb lines are drawn on black.
        g.FillRectangle(Brushes.Black, 0, 0, _canvasWidth, _canvasHeight)

        ' tg=4/3 makes each hexagon's corner radius 40. Columns 60 apart, rows 69.28 apart and odd
        ' columns raised by 34.64 give the spacing of a flat-topped honeycomb of that size. The
        ' Integer loop rounds the row step to 69 and the raised start to -35.
        For i0 = 0 To _canvasWidth Step 60
            For j0 As Integer = 0 - (Int(i0 / 60) Mod 2) * 30 / Math.Sqrt(3) * 2 To _canvasHeight Step (60 / Math.Sqrt(3)) * 2
                For i2 = 0 To 5

                    Dim vertex, nextVertex As Integer
                    Dim x0, y0 As Integer
                    Dim x1, y1 As Integer

                    vertex = i2
                    nextVertex = i2 + 1

                    Dim tg As Single = 4 / 3
                    x0 = i0 + Math.Cos(vertex / 6 * Math.PI * 2) * 30 * tg
                    y0 = j0 + Math.Sin(vertex / 6 * Math.PI * 2) * 30 * tg
                    x1 = i0 + Math.Cos(nextVertex / 6 * Math.PI * 2) * 30 * tg
                    y1 = j0 + Math.Sin(nextVertex / 6 * Math.PI * 2) * 30 * tg
                    ' The six-pixel white pen gives every edge a thick line. A new Pen is made and
                    ' disposed for each edge.
                    Dim pn As New Pen(Color.White, 6)
                    g.DrawLine(pn, x0, y0, x1, y1)
                    pn.Dispose()
                Next
            Next
        Next

        Me.Show()
        MaskOverlayBox.Image = patternImage.Clone

        MaskThumbnail10.Image = patternImage.Clone

        _displayBitmap = patternImage.Clone
        _sourceImage = patternImage.Clone

        patternImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        g.FillRectangle(Brushes.White, 0, 0, _canvasWidth, _canvasHeight)

        '円

        Dim diskLeft, diskTop, diskRight, diskBottom As Integer
        ' On a 200 wide canvas, diskLeft is 62 and diskRight is 138, because 62.5 and 137.5 round
        ' to even. The black centre disk therefore spans 62 to 138 on both axes, since the width
        ' is used for both.
        diskLeft = _canvasWidth / 8 * 2.5
        diskRight = _canvasWidth / 8 * 5.5
        diskTop = diskLeft
        diskBottom = diskRight

        g.FillEllipse(Brushes.Black, diskLeft, diskTop, diskRight - diskLeft, diskBottom - diskTop)
        Dim r As Single
        ' The angle r runs from 0 to 360 degrees in half-degree steps, which gives 721 positions
        ' per orbit.
        For r = 0 To 360 Step 0.5
            Dim rx As Single = Math.Cos(Math.PI * 2 * r / 360) / 2 * centerX + centerX
            Dim ry As Single = Math.Sin(Math.PI * 2 * r / 360) * 1 * centerX + centerX
            ' jf takes the values 0, 1 and 2, because the default step is 1 and the bound is about
            ' 2.09. The tilt is therefore -0.7, 0.3 and 1.3 radians, and three orbits are drawn.
            For jf As Single = 0 To (Math.PI * 2) / 3
                Dim tilt As Single = -0.7 + jf
                'ナナメ
                rx = Math.Cos(Math.PI * 2 * r / 360) * 0.4
                ry = Math.Sin(Math.PI * 2 * r / 360) * 1
                ' Each orbit is an ellipse with half-axes 0.4 and 1, rotated by tilt. Scaled by
                ' centerX=100, its long half-axis reaches 100 px, out to the canvas edge, and
                ' subtracting 4 centres each 8 px dot on the path.
                Dim nx As Single = Math.Cos(tilt) * rx + Math.Sin(tilt) * ry
                Dim ny As Single = Math.Sin(tilt) * rx - Math.Cos(tilt) * ry
                nx = nx * centerX + centerX - 4
                ny = ny * centerX + centerX - 4
                Dim dotSize As Integer = 8
                g.FillEllipse(Brushes.Black, nx, ny, dotSize, dotSize)
            Next
        Next

        Me.Show()
        MaskOverlayBox.Image = patternImage.Clone

        MaskThumbnail11.Image = patternImage.Clone

        _displayBitmap = patternImage.Clone
        _sourceImage = patternImage.Clone

        patternImage = New Bitmap(_canvasWidth, _canvasHeight)
        g.Dispose()
        g = Graphics.FromImage(patternImage)
        ' The last pattern is an all-black bitmap, which is saved as index 0. g is not used after
        ' this.
        g.FillRectangle(Brushes.Black, 0, 0, _canvasWidth, _canvasHeight)
        g.Dispose()

        Dim pathPrefix, fileExtension As String
        ' Files are named 000 plus the index, so the names run 0000.png to 0009.png, then
        ' 00010.png and 00011.png. The 1111 folder is created when it does not exist.
        pathPrefix = (Application.StartupPath & "\1111\000").Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' Each save below takes a thumbnail's current image. Indices 1 to 11 hold, in order, the
        ' disk, round gradient, rounded-square gradient, six dots, eight dots, spokes, arrow,
        ' triangle, star, honeycomb and orbits.
        fileExtension = ".png"
        System.IO.Directory.CreateDirectory(Application.StartupPath & "\1111")

        '抜
        patternImage.Save(pathPrefix & "0" & fileExtension)

        '中円
        MaskThumbnail1.Image.Save(pathPrefix & "1" & fileExtension)

        'Onion円
        MaskThumbnail2.Image.Save(pathPrefix & "2" & fileExtension)

        'Onion四角
        MaskThumbnail3.Image.Save(pathPrefix & "3" & fileExtension)

        'Onion丸四角
        MaskThumbnail4.Image.Save(pathPrefix & "4" & fileExtension)

        'Blur円（白四角ベース）
        MaskThumbnail5.Image.Save(pathPrefix & "5" & fileExtension)

        'Onion中心筋（白四角ベース）
        MaskThumbnail6.Image.Save(pathPrefix & "6" & fileExtension)

        '水平縦横均等８方向線
        MaskThumbnail7.Image.Save(pathPrefix & "7" & fileExtension)

        'ズレ線（白四角ベース）
        MaskThumbnail8.Image.Save(pathPrefix & "8" & fileExtension)

        MaskThumbnail9.Image.Save(pathPrefix & "9" & fileExtension)

        MaskThumbnail10.Image.Save(pathPrefix & "10" & fileExtension)

        MaskThumbnail11.Image.Save(pathPrefix & "11" & fileExtension)

    End Sub

    ''' <summary>
    ''' Loads materials in name order (case-insensitive ordinal, as Windows lists them). Files past
    ''' the 46th get no box, and a non-image file makes Image.FromFile throw.
    ''' </summary>
    Private Sub LoadMaterialImages()
        Dim materialFolder As String
        Dim maskPath As String
        materialFolder = Application.StartupPath & "\切抜素材"
        ' GetFiles throws when the folder is missing. The list is sorted so that the box order and
        ' the fallback mask index below do not depend on the order the file system returns.
        _materialFiles = System.IO.Directory.GetFiles(materialFolder)
        Array.Sort(_materialFiles, StringComparer.OrdinalIgnoreCase)

        Dim i As Integer
        Dim f As String
        Dim loadedImage As Bitmap
        Dim thumbImage As Bitmap
        ' With _isAutoProcessing set, the material boxes and _baseBitmap are left as they are, and
        ' only the mask box is reloaded.
        If _isAutoProcessing Then GoTo jp1

        For i = 0 To _materialFiles.Length - 1
            f = _materialFiles(i)

            loadedImage = Image.FromFile(f.Replace("\"c, IO.Path.DirectorySeparatorChar))
            ' Each file is scaled to MaskThumbnail1's size, whatever its aspect ratio, before it
            ' is put in a box.
            thumbImage = New Bitmap(MaskThumbnail1.Width, MaskThumbnail1.Height)
            Dim g As Graphics = Graphics.FromImage(thumbImage)
            g.DrawImage(loadedImage, 0, 0, thumbImage.Width, thumbImage.Height)
            g.Dispose()

            Select Case i + 1
                Case 1
                    MaskThumbnail1.Image = thumbImage.Clone
                    ' The first file also becomes _baseBitmap and, at full size,
                    ' BaseMaskBox.Image. BaseMaskBox is replaced by the mask thumbnail further
                    ' down.
                    _baseBitmap = loadedImage.Clone
                    BaseMaskBox.Image = loadedImage.Clone
                Case 2
                    MaskThumbnail2.Image = thumbImage.Clone
                Case 3
                    MaskThumbnail3.Image = thumbImage.Clone
                Case 4
                    MaskThumbnail4.Image = thumbImage.Clone
                Case 5
                    MaskThumbnail5.Image = thumbImage.Clone
                Case 6
                    MaskThumbnail6.Image = thumbImage.Clone
                Case 7
                    MaskThumbnail7.Image = thumbImage.Clone
                Case 8
                    MaskThumbnail8.Image = thumbImage.Clone
                Case 9
                    MaskThumbnail9.Image = thumbImage.Clone
                Case 10
                    MaskThumbnail10.Image = thumbImage.Clone
                Case 11
                    MaskThumbnail11.Image = thumbImage.Clone
                Case 12
                    MaskThumbnail12.Image = thumbImage.Clone
                Case 13
                    MaskThumbnail13.Image = thumbImage.Clone
                Case 14
                    MaskThumbnail14.Image = thumbImage.Clone
                Case 15
                    MaskThumbnail15.Image = thumbImage.Clone
                Case 16
                    MaskThumbnail16.Image = thumbImage.Clone
                Case 17
                    MaskThumbnail17.Image = thumbImage.Clone
                Case 18
                    MaskThumbnail18.Image = thumbImage.Clone
                Case 19
                    MaskThumbnail19.Image = thumbImage.Clone
                Case 20
                    MaskThumbnail20.Image = thumbImage.Clone
                Case 21
                    MaskThumbnail21.Image = thumbImage.Clone
                Case 22
                    MaskThumbnail22.Image = thumbImage.Clone
                Case 23
                    MaskThumbnail23.Image = thumbImage.Clone
                Case 24
                    MaskThumbnail24.Image = thumbImage.Clone
                Case 25
                    MaskThumbnail25.Image = thumbImage.Clone
                Case 26
                    MaskThumbnail26.Image = thumbImage.Clone
                Case 27
                    MaskThumbnail27.Image = thumbImage.Clone
                Case 28
                    MaskThumbnail28.Image = thumbImage.Clone
                Case 29
                    MaskThumbnail29.Image = thumbImage.Clone
                Case 30
                    MaskThumbnail30.Image = thumbImage.Clone
                Case 31
                    MaskThumbnail31.Image = thumbImage.Clone
                Case 32
                    MaskThumbnail32.Image = thumbImage.Clone
                Case 33
                    MaskThumbnail33.Image = thumbImage.Clone
                Case 34
                    MaskThumbnail34.Image = thumbImage.Clone
                Case 35
                    MaskThumbnail35.Image = thumbImage.Clone
                Case 36
                    MaskThumbnail36.Image = thumbImage.Clone
                Case 37
                    MaskThumbnail37.Image = thumbImage.Clone
                Case 38
                    MaskThumbnail38.Image = thumbImage.Clone
                Case 39
                    MaskThumbnail39.Image = thumbImage.Clone
                Case 40
                    MaskThumbnail40.Image = thumbImage.Clone
                Case 41
                    MaskThumbnail41.Image = thumbImage.Clone
                Case 42
                    MaskThumbnail42.Image = thumbImage.Clone
                Case 43
                    MaskThumbnail43.Image = thumbImage.Clone
                Case 44
                    MaskThumbnail44.Image = thumbImage.Clone
                Case 45
                    MaskThumbnail45.Image = thumbImage.Clone
                Case 46
                    MaskThumbnail46.Image = thumbImage.Clone
            End Select
            ' The boxes and _baseBitmap hold clones, so the loaded file is released here.
            loadedImage.Dispose()
            thumbImage.Dispose()
        Next
jp1:

        ' When the saved mask path no longer exists, the third sorted material file is used and
        ' written back to Settings, so this step needs at least three files in the folder.
        maskPath = Settings.MaskFile
        If Not System.IO.File.Exists(maskPath) Then
            maskPath = _materialFiles(2)
            Settings.MaskFile = maskPath
        End If
        ' The mask is loaded, scaled to thumbnail size and released before its copy goes to
        ' BaseMaskBox.
        loadedImage = Image.FromFile(maskPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        thumbImage = New Bitmap(MaskThumbnail1.Width, MaskThumbnail1.Height)
        Dim maskGraphics As Graphics = Graphics.FromImage(thumbImage)
        maskGraphics.DrawImage(loadedImage, 0, 0, thumbImage.Width, thumbImage.Height)
        maskGraphics.Dispose()
        loadedImage.Dispose()
        BaseMaskBox.Image = thumbImage.Clone
        thumbImage.Dispose()

        ' Page thumbnails are filled after the mask, and the text preview is rendered last.
        LoadFolderThumbnails()

        RenderTextPreview()
    End Sub

    Private Sub LoadFolderThumbnails()

        Dim filePath As String

        ' In auto mode pmf stays an 8x8 blank. Otherwise it becomes the placeholder, and
        ' AddPageThumbnail replaces it through ByRef with each accepted file's thumbnail.
        Dim pmf As New Bitmap(8, 8)
        Dim acceptedCount As Integer
        Dim g As Graphics

        If _isAutoProcessing Then GoTo jp1

        ' Every page slot starts with the same placeholder and is disabled. AddPageThumbnail
        ' enables only the slots it fills, so unused slots stay disabled.
        pmf = New Bitmap(56, 56)
        g = Graphics.FromImage(pmf)
        g.DrawString("未定義", New Font(" ", 11, FontStyle.Bold), Brushes.Gray, 0, 20)
        PageThumbnail1.Image = pmf.Clone
        PageThumbnail2.Image = pmf.Clone
        PageThumbnail3.Image = pmf.Clone
        PageThumbnail4.Image = pmf.Clone
        PageThumbnail5.Image = pmf.Clone
        PageThumbnail6.Image = pmf.Clone
        PageThumbnail1.Enabled = False
        PageThumbnail2.Enabled = False
        PageThumbnail3.Enabled = False
        PageThumbnail4.Enabled = False
        PageThumbnail5.Enabled = False
        PageThumbnail6.Enabled = False
jp1:


        ' acceptedCount starts at 0 and is shared ByRef with AddPageThumbnail, so it numbers the
        ' accepted files across the whole folder.
        acceptedCount = 0
        ' A missing or empty folder leaves the placeholders in place and records no paths.
        If Not System.IO.Directory.Exists(MaskImageFolder) Then Exit Sub

        Dim files As String()
        files = System.IO.Directory.GetFiles(MaskImageFolder)
        Array.Sort(files, StringComparer.OrdinalIgnoreCase)
        If files.Length = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To files.Length - 1

            filePath = files(i)

            AddPageThumbnail(filePath, pmf, acceptedCount)

        Next

    End Sub

    ''' <summary>
    ''' acceptedCount counts only accepted files, and the slots fill in reverse, so file 1 goes to
    ''' PageThumbnail1. When _isAutoProcessing is set, paths are recorded without loading images.
    ''' _pageFilePaths is indexed 1 to 6, so it needs at least seven elements.
    ''' </summary>
    Private Sub AddPageThumbnail(ByRef source As String, ByRef thumb As Bitmap, ByRef acceptedCount As Integer)

        Dim filePath As String = source

        Dim loadedImage As Bitmap

        Dim extension As String

        ' The last four characters are compared in lowercase, so ".PNG" passes, while ".jpeg" and
        ' ".bmp" are skipped without being counted.
        extension = Mid(filePath, Len(filePath) - 3, 4).ToLower

        If extension <> ".png" And extension <> ".jpg" Then
            Exit Sub
        End If

        ' The count rises before the auto check, so slot numbers come out the same in both modes.
        acceptedCount += 1

        If _isAutoProcessing Then GoTo jp1

        loadedImage = Image.FromFile(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        ' thumb is ByRef, so the caller's bitmap is replaced by this thumbnail.
        thumb = New Bitmap(MaskThumbnail1.Width, MaskThumbnail1.Height)
        Dim g As Graphics = Graphics.FromImage(thumb)
        g.DrawImage(loadedImage, 0, 0, thumb.Width, thumb.Height)
        g.Dispose()
        loadedImage.Dispose()

        Select Case acceptedCount
            Case 1
                PageThumbnail1.Image = thumb.Clone
                PageThumbnail1.Enabled = True
            Case 2
                PageThumbnail2.Image = thumb.Clone
                PageThumbnail2.Enabled = True
            Case 3
                PageThumbnail3.Image = thumb.Clone
                PageThumbnail3.Enabled = True
            Case 4
                PageThumbnail4.Image = thumb.Clone
                PageThumbnail4.Enabled = True
            Case 5
                PageThumbnail5.Image = thumb.Clone
                PageThumbnail5.Enabled = True
            Case 6
                PageThumbnail6.Image = thumb.Clone
                PageThumbnail6.Enabled = True

        End Select
jp1:

        ' From the seventh accepted file on, nothing is recorded. Outside auto mode such a file is
        ' still loaded and scaled first.
        If acceptedCount > 6 Then Exit Sub

        _pageFilePaths(acceptedCount) = filePath

    End Sub

    Private Sub SelectPage(ByVal slotNumber As Object)

        Dim slot As Integer
        ' slotNumber is converted late-bound to the slot number used by AddPageThumbnail, where 1
        ' means PageThumbnail1. A value that cannot convert throws.
        slot = slotNumber

        Dim loadedImage As Bitmap
        Dim maskCopy As Bitmap

        ' A slot with no recorded path, or whose file is gone, falls back to shape index 2 through
        ' LoadSelectedMask instead of loading a page.
        If Not System.IO.File.Exists(_pageFilePaths(slot)) Then
            Settings.ShapeIndex = 2
            LoadSelectedMask()
            Exit Sub
        End If

        loadedImage = Image.FromFile(_pageFilePaths(slot).Replace("\"c, IO.Path.DirectorySeparatorChar))
        ' Drawing into a new bitmap makes an in-memory copy, so the file can be released at once.
        ' Image.FromFile keeps the file locked until its image is disposed.
        maskCopy = New Bitmap(loadedImage.Width, loadedImage.Height)
        Dim g As Graphics = Graphics.FromImage(maskCopy)
        g.DrawImage(loadedImage, 0, 0, loadedImage.Width, loadedImage.Height)
        g.Dispose()
        loadedImage.Dispose()

        ' MaskImage must already hold a bitmap, because the old one is disposed before the copy
        ' replaces it.
        MaskImage.Dispose()
        MaskImage = maskCopy.Clone
        maskCopy.Dispose()

        ' In auto mode only the mask is swapped. The flags, redraws and step change below are
        ' skipped.
        If _isAutoProcessing Then GoTo jp1
        IsAlphaMode = False
        _needsRedraw = True

        ' Overlays are rendered before the box refresh, and the preview, crop and labels are
        ' updated after it. The refresh is skipped while _skipDisplayUpdates is set.
        RenderOverlays()

        If Not _skipDisplayUpdates Then MaskOverlayBox.Refresh()


        UpdatePreview()
        ApplyCrop()
        RefreshLabels()
        ' Choosing a page at step 2 moves the guide to step 3 and hides its highlights. At any
        ' other step the step is left unchanged.
        If _currentStep = 2 Then
            _currentStep = 3
            HideGuideHighlights()
        End If
jp1:

    End Sub
    ''' <summary>
    ''' Each view event below routes to this one redraw from the source image.
    ''' </summary>
    Public Sub RedrawView()
        RedrawDisplayFromSource()
    End Sub
    Public Sub OnViewActivated()
        RedrawView()
    End Sub
    Public Sub OnViewResized()
        RedrawView()
    End Sub
    Public Sub OnViewRefreshRequested()
        RedrawView()
    End Sub
    ''' <summary>
    ''' Handles MouseDown on ContentBoundsBox. Only the right button is forwarded to
    ''' OnDragDropWindowClick, with the same sender and arguments.
    ''' </summary>
    Private Sub HandleThumbnailRightClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ContentBoundsBox.MouseDown
        If e.Button = MouseButtons.Right Then
            OnDragDropWindowClick(sender, e)
        End If
    End Sub

End Class
End Namespace
