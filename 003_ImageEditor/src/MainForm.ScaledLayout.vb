Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out every control from fixed base coordinates, not from its current bounds, so repeated
    ''' calls with the same Settings values give the same layout instead of compounding. Positions
    ''' and sizes scale by Settings.LayoutScale alone. Every font scales by Settings.FontScale *
    ''' Settings.LayoutScale, so FontScale changes text size without moving or resizing anything. For
    ''' example, LayoutScale 1.5 and FontScale 0.8 turn a 168 x 48 button into 252 x 72, while its 20 pt
    ''' font becomes 20 * 0.8 * 1.5 = 24 pt.
    ''' </summary>
    Private Sub ApplyScaledLayout()
        ' _isRescaling is the busy flag. Setting ClientSize and control bounds raises Resize and
        ' Layout events synchronously. A handler that calls back in here returns at once instead
        ' of starting a nested pass over the same controls.
        If _isRescaling Then Exit Sub
        ' Set before the first control is touched, so the guard already holds when the first
        ' Resize or Layout event fires.
        _isRescaling = True

        '画面の大きさを決める
        Me.ClientSize = New Size(_designClientWidth * Settings.LayoutScale, _designClientHeight * Settings.LayoutScale)
        ' BaseFont takes the family of Control.DefaultFont at a base of 9 points; with both scales
        ' at 1.5 it becomes 20.25 pt. It must be built here, before the labels, buttons and tab
        ' pages below are given it. All of them share this one instance. A font size must be
        ' greater than zero, so a scale of zero or below makes this constructor throw
        ' ArgumentException after ClientSize has already changed.
        BaseFont = New Font(Control.DefaultFont.Name, 9 * Settings.FontScale * Settings.LayoutScale)

        ' The four 256 x 256 picture boxes form a 2 x 2 grid at base scale. The columns sit at x
        ' 16 and 288 (16 + 256 + 16), and the rows at y 24 and 312. That leaves room for the
        ' 12-pixel-high captions at y 8 and y 296 above each row.
        MainImageBox.Location = New Point(16 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        ' With LayoutScale 1.5 this box becomes 384 x 384 at (24, 36). The next grid column then
        ' starts at 288 * 1.5 = 432, so the gap between columns scales to 24 as well: 24 + 384 +
        ' 24 = 432.
        MainImageBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        ' A family name that is not installed does not throw; the Font falls back to a default
        ' family. Item heights below scale by LayoutScale alone, while this font also scales by
        ' FontScale, so raising FontScale enlarges the text inside an item whose height does not
        ' change.
        LoadContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ' All five load items share one 246 x 34 base size. With LayoutScale 1.5 each is 369 x 51,
        ' and with FontScale 1.2 on top of that the menu text is 20 * 1.2 * 1.5 = 36 pt.
        ' LoadContextMenu itself gets a font in this method but no size.
        LoadPromptMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        OpenImageMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        DragDropWindowMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ShrinkOnLoadMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        FlipOriginalMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        MaskOverlayBox.Location = New Point(16 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        ' Location and Size are assigned in two separate steps. Between them a control has its new
        ' position but its previous size, and each step can raise its own events. The _isRescaling
        ' guard keeps handlers that fire in that window from re-entering this method.
        MaskOverlayBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        ' Each item is one pixel narrower than its menu at base scale (386 inside 387).
        ' TextContextMenu follows the same rule (366 inside 367).
        MaskContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ' The height of 310 is nine 34-pixel items plus 4. CropContextMenu's 140 is four items
        ' plus 4, and TextContextMenu's 310 is again nine items plus 4. Adding or removing items
        ' means changing the menu height to match.
        MaskContextMenu.Size = New Size(387 * Settings.LayoutScale, 310 * Settings.LayoutScale)
        ' At LayoutScale 1.5 these items are 579 x 51. The menu is 465 tall, and 387 * 1.5 = 580.5
        ' is rounded to a whole pixel. Nine items take 9 * 51 = 459, so the 4-pixel allowance
        ' becomes 6.
        MaskMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        InvertMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MirrorMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ExactMatchMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MaskRoughDragMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MaskRightDragMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MaskRotateMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MaskScaleMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MaskMoveMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        ' Captions take the shared BaseFont, but their height only follows LayoutScale. At
        ' FontScale 2 and LayoutScale 1 the text is 18 pt, about 24 pixels at 96 DPI, which is
        ' twice the 12-pixel label height.
        OriginalImageLabel.Location = New Point(24 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        OriginalImageLabel.Size = New Size(51 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        OriginalImageLabel.Font = BaseFont
        ' CutImageLabel starts 16 pixels below MainImageBox's bottom edge (24 + 256 = 280). Its
        ' 12-pixel height ends at 308, which is 4 pixels above MaskOverlayBox at 312.
        CutImageLabel.Location = New Point(16 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        CutImageLabel.Size = New Size(87 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        CutImageLabel.Font = BaseFont

        'コントロールの位置とサイズを決める
        LoadImageButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' The font is assigned before the bounds here, the reverse of the caption labels above.
        ' The Location and Size that follow are plain constants and do not depend on the font just
        ' set.
        LoadImageButton.Location = New Point(32 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        LoadImageButton.Size = New Size(168 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ' Every control built on this pattern passes GraphicsUnit.Point and the same GDI character
        ' set argument. The computed size is therefore in points, and only the base size differs
        ' between controls.
        SaveImageButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' LoadImageButton spans x 32 to 200 and SaveImageButton spans x 224 to 392, a 24-pixel
        ' gap. Both are 168 x 48 at y 24, so they stay level and equal in size at any LayoutScale.
        SaveImageButton.Location = New Point(224 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        SaveImageButton.Size = New Size(168 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ' The three save-location radios share x 16 and sit on a 32-pixel pitch (y 32, 64, 96).
        ' Each is 31 tall, which leaves a 1-pixel gap. At LayoutScale 1.5 the pitch becomes 48 and
        ' the height 46.5, rounded to a whole pixel.
        SaveBesideOriginalRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveBesideOriginalRadio.Location = New Point(16 * Settings.LayoutScale, 32 * Settings.LayoutScale)
        SaveBesideOriginalRadio.Size = New Size(205 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        SaveToDesktopRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveToDesktopRadio.Location = New Point(16 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        SaveToDesktopRadio.Size = New Size(174 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ' This check box belongs to a column at x 24 with 31-pixel heights: MinimalCrop y 8,
        ' ShrinkOnLoad 48, FlipOriginal 88, Overwrite 128, TextWatermark 168, TouchPanel 216,
        ' Checkerboard 248, RoughDrag 280, ToolTip 312 and ShowOnExit 352. These lines are
        ' scattered through the method, so re-spacing the column means finding each one.
        CheckerboardCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CheckerboardCheckBox.Location = New Point(24 * Settings.LayoutScale, 248 * Settings.LayoutScale)
        CheckerboardCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        SaveToFolderRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveToFolderRadio.Location = New Point(16 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        SaveToFolderRadio.Size = New Size(162 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ' Thumbnail cells sit 64 pixels apart: 56 wide plus an 8-pixel gap. Here that gives x 16,
        ' 80, 144; in the larger grid below it gives x 8, 72, 136.
        MaskThumbnail1.Location = New Point(16 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        ' At LayoutScale 1.5 a 56-pixel cell becomes 84 and the 64-pixel pitch becomes 96. At 1.1
        ' the x positions are 17.6, 88 and 158.4 and the width is 61.6, each rounded on its own,
        ' so neighbouring gaps can differ by a pixel.
        MaskThumbnail1.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail2.Location = New Point(80 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        MaskThumbnail2.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail3.Location = New Point(144 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        MaskThumbnail3.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' MaskThumbnail4 completes the second row of this small grid with BaseMaskBox (x 16) and
        ' TextMaskBox (x 80). All three sit at y 256 = 192 + 56 + 8, the same 8-pixel gap that
        ' separates the columns.
        MaskThumbnail4.Location = New Point(144 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        MaskThumbnail4.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' The right edge of this upper-right cell is 288 + 256 = 544. That leaves 16 pixels before
        ' MainTabs starts at x 560, the same margin as on the left of the picture grid.
        CroppedImageBox.Location = New Point(288 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        CroppedImageBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        CropContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ' At LayoutScale 1.5 this menu is 210 tall and its four items are 51 each, 204 in all. The
        ' 4-pixel allowance therefore grows to 6, as in MaskContextMenu.
        CropContextMenu.Size = New Size(387 * Settings.LayoutScale, 140 * Settings.LayoutScale)
        CropFrameDragMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        CropRoughDragMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        MinimalCropMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        CropInnerDragMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        ' Buttons at x 224 sized 144 x 40 form one column ending at x 368: FullSize y 16,
        ' SelectAll 64, ShowHelp 120, Manual 168, Watermark 224, LauncherSettings 272 and
        ' ResetSettings 328. The y steps alternate between 48 and 56, so they do not come from a
        ' single pitch.
        FullSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FullSizeButton.Location = New Point(224 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        FullSizeButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' LoadMaskButton, FontButton, CreateMaskButton and WatermarkButton use an 18-point base.
        ' With both scales at 1.5 that gives 40.5 pt, against 45 pt for the 20-point buttons.
        ' LoadMaskButton at y 184 and CreateMaskButton at y 232 leave an 8-pixel gap at x 248.
        LoadMaskButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LoadMaskButton.Location = New Point(248 * Settings.LayoutScale, 184 * Settings.LayoutScale)
        LoadMaskButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ScrollPanel.Location = New Point(8 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ScrollPanel.Size = New Size(216 * Settings.LayoutScale, 176 * Settings.LayoutScale)

        ' Locations are relative to each control's parent, not the form. This grid reaches y 983 +
        ' 56 = 1039, well past the 595-pixel base client height. These cells are only visible
        ' inside a parent at least that tall, or one that scrolls. The rows are assigned in no
        ' particular order; each control's bounds depend only on its own constants.
        PageThumbnail6.Location = New Point(136 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        ' The page grid continues below the last mask-thumbnail row at 852. Its rows sit at 917
        ' and 983, 66 apart. The lower row ends at 983 + 56 = 1039, and TotalLabel starts 15
        ' pixels below it at 1054.
        PageThumbnail6.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        PageThumbnail5.Location = New Point(72 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        PageThumbnail5.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        PageThumbnail4.Location = New Point(8 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        PageThumbnail4.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        PageThumbnail3.Location = New Point(136 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        PageThumbnail3.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        PageThumbnail2.Location = New Point(72 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        PageThumbnail2.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        PageThumbnail1.Location = New Point(8 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        PageThumbnail1.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' TotalLabel's box and its BaseFont both grow with LayoutScale, so about the same number
        ' of text lines fits at any layout scale. Raising FontScale enlarges the text without
        ' growing the 76-pixel height, so fewer lines fit.
        TotalLabel.Location = New Point(104 * Settings.LayoutScale, 1054 * Settings.LayoutScale)
        TotalLabel.Size = New Size(100 * Settings.LayoutScale, 76 * Settings.LayoutScale)
        TotalLabel.Font = BaseFont
        ' Mask thumbnails 5 to 46 fill 14 rows of three. In each row the lowest number sits at x 8
        ' and the highest at x 136. The row tops are 9, 73, 136, 204, 268, 332, 400, 466, 528,
        ' 591, 653, 720, 785 and 852. The step varies from 62 to 68, so the rows cannot be
        ' regenerated from one fixed pitch without moving cells.
        MaskThumbnail46.Location = New Point(136 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        MaskThumbnail46.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail45.Location = New Point(72 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        MaskThumbnail45.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail44.Location = New Point(8 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        MaskThumbnail44.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail43.Location = New Point(136 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        MaskThumbnail43.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail42.Location = New Point(72 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        MaskThumbnail42.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail41.Location = New Point(8 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        MaskThumbnail41.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail40.Location = New Point(136 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        MaskThumbnail40.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail39.Location = New Point(72 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        MaskThumbnail39.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail38.Location = New Point(8 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        MaskThumbnail38.Size = New Size(56 * Settings.LayoutScale, 55 * Settings.LayoutScale)

        MaskThumbnail37.Location = New Point(136 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        MaskThumbnail37.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail36.Location = New Point(72 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        MaskThumbnail36.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail35.Location = New Point(8 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        MaskThumbnail35.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail34.Location = New Point(136 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        MaskThumbnail34.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail33.Location = New Point(72 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        MaskThumbnail33.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail32.Location = New Point(8 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        MaskThumbnail32.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail31.Location = New Point(136 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        MaskThumbnail31.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail30.Location = New Point(72 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        MaskThumbnail30.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail29.Location = New Point(8 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        MaskThumbnail29.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail28.Location = New Point(136 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        MaskThumbnail28.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail27.Location = New Point(72 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        MaskThumbnail27.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail26.Location = New Point(8 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        MaskThumbnail26.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail25.Location = New Point(136 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        MaskThumbnail25.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail24.Location = New Point(72 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        MaskThumbnail24.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail23.Location = New Point(8 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        MaskThumbnail23.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail22.Location = New Point(136 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        MaskThumbnail22.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail21.Location = New Point(72 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        MaskThumbnail21.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' MaskThumbnail7 shares the top row at y 9 with 5 and 6. At LayoutScale 1.5 that row moves
        ' to 13.5 before rounding, and the last row to 852 * 1.5 = 1278, so the grid's bottom
        ' reaches 1278 + 84 = 1362 pixels.
        MaskThumbnail7.Location = New Point(136 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        MaskThumbnail7.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail20.Location = New Point(8 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        MaskThumbnail20.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail19.Location = New Point(136 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        MaskThumbnail19.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail18.Location = New Point(72 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        MaskThumbnail18.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail17.Location = New Point(8 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        MaskThumbnail17.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail16.Location = New Point(136 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        MaskThumbnail16.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail6.Location = New Point(72 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        MaskThumbnail6.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail15.Location = New Point(72 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        MaskThumbnail15.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail5.Location = New Point(8 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        MaskThumbnail5.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail14.Location = New Point(8 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        MaskThumbnail14.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail13.Location = New Point(136 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        MaskThumbnail13.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail12.Location = New Point(72 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        MaskThumbnail12.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail11.Location = New Point(8 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        MaskThumbnail11.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail10.Location = New Point(136 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        MaskThumbnail10.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail9.Location = New Point(72 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        MaskThumbnail9.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        MaskThumbnail8.Location = New Point(8 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        MaskThumbnail8.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' BaseMaskBox and TextMaskBox use the same 56 x 56 cell size as the thumbnails. Their
        ' edges therefore line up with MaskThumbnail1 to 4 at every LayoutScale, apart from
        ' per-value rounding.
        BaseMaskBox.Location = New Point(16 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        BaseMaskBox.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        TextMaskBox.Location = New Point(80 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        TextMaskBox.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ' InvertCheckBox (y 56), MirrorCheckBox (y 96) and ExactMatchCheckBox (y 136) share x 240
        ' and a 40-pixel pitch. Their 31-pixel heights leave 9-pixel gaps.
        InvertCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InvertCheckBox.Location = New Point(240 * Settings.LayoutScale, 56 * Settings.LayoutScale)
        InvertCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ' The 96-pixel height applies as given only while the box sizes freely. A single-line
        ' Windows Forms TextBox with AutoSize on takes its height from its font, so in that mode
        ' the scaled font decides the height, not this constant.
        MaskTextBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskTextBox.Location = New Point(232 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        MaskTextBox.Size = New Size(168 * Settings.LayoutScale, 96 * Settings.LayoutScale)

        FontButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontButton.Location = New Point(248 * Settings.LayoutScale, 280 * Settings.LayoutScale)
        FontButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        MirrorCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MirrorCheckBox.Location = New Point(240 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        MirrorCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        SelectAllButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SelectAllButton.Location = New Point(224 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        SelectAllButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' FinalImageBox closes the 2 x 2 grid at (288, 312). Its bottom at 312 + 256 = 568 stays
        ' inside the 595-pixel base client height, leaving the strip at y 576 for the labels set
        ' near the end of this method.
        FinalImageBox.Location = New Point(288 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        FinalImageBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        TextContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        TextContextMenu.Size = New Size(367 * Settings.LayoutScale, 310 * Settings.LayoutScale)
        ' TextContextMenu's items are 366 wide, 20 pixels narrower than MaskContextMenu's 386.
        ' Each menu's width is set on its own, so changing one does not move the others.
        InsertTextMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextSettingsMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        CenterTextMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ShowInViewerMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextRoughDragMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextRightDragMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextRotateMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextScaleMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        TextMoveMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        ' The three blend radios use a 19-point base and share x 32 on a 32-pixel pitch:
        ' BlackWhite at 352, Normal at 384 and Multiply at 416. Each is 30 tall, leaving 2-pixel
        ' gaps. They are assigned from the bottom row up.
        MultiplyBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MultiplyBlendRadio.Location = New Point(32 * Settings.LayoutScale, 416 * Settings.LayoutScale)
        MultiplyBlendRadio.Size = New Size(160 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        NormalBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        NormalBlendRadio.Location = New Point(32 * Settings.LayoutScale, 384 * Settings.LayoutScale)
        NormalBlendRadio.Size = New Size(166 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        BlackWhiteBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        BlackWhiteBlendRadio.Location = New Point(32 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        BlackWhiteBlendRadio.Size = New Size(126 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        RoughDragCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        RoughDragCheckBox.Location = New Point(24 * Settings.LayoutScale, 280 * Settings.LayoutScale)
        RoughDragCheckBox.Size = New Size(148 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        GuideCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' y 536 places this row below MainTabs, which ends at 8 + 512 = 520. The row's bottom,
        ' 536 + 31 = 567, stays inside the 595-pixel base client height.
        GuideCheckBox.Location = New Point(728 * Settings.LayoutScale, 536 * Settings.LayoutScale)
        ' GuideCheckBox ends at x 728 + 126 = 854, and TopMostCheckBox starts at 864, a 10-pixel
        ' gap. TopMost ends at 864 + 112 = 976, inside MainTabs' right edge at 992.
        GuideCheckBox.Size = New Size(126 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ExactMatchCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExactMatchCheckBox.Location = New Point(240 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        ExactMatchCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        InsertTextButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' InsertTextButton at y 296 ends at 336. CenterTextButton follows at 344, an 8-pixel gap
        ' in the x 248 column.
        InsertTextButton.Location = New Point(248 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        InsertTextButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        InsertTextCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' InsertTextCheckBox at y 304 ends at 335, 9 pixels above the row at y 344 that holds
        ' TextRotateCheckBox and TextScaleCheckBox.
        InsertTextCheckBox.Location = New Point(32 * Settings.LayoutScale, 304 * Settings.LayoutScale)
        InsertTextCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        CenterTextButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CenterTextButton.Location = New Point(248 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        CenterTextButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        MinimalCropCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MinimalCropCheckBox.Location = New Point(24 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        MinimalCropCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        OverwriteCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        OverwriteCheckBox.Location = New Point(24 * Settings.LayoutScale, 128 * Settings.LayoutScale)
        OverwriteCheckBox.Size = New Size(159 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ShrinkOnLoadCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShrinkOnLoadCheckBox.Location = New Point(24 * Settings.LayoutScale, 48 * Settings.LayoutScale)
        ShrinkOnLoadCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        FlipOriginalCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FlipOriginalCheckBox.Location = New Point(24 * Settings.LayoutScale, 88 * Settings.LayoutScale)
        FlipOriginalCheckBox.Size = New Size(166 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        CreateMaskButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CreateMaskButton.Location = New Point(248 * Settings.LayoutScale, 232 * Settings.LayoutScale)
        CreateMaskButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ShowHelpButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHelpButton.Location = New Point(224 * Settings.LayoutScale, 120 * Settings.LayoutScale)
        ShowHelpButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' Scroll bars get bounds but no font here. At LayoutScale 1.5 this one becomes 264 x 48 at
        ' (48, 624).
        TextOpacityScrollBar.Location = New Point(32 * Settings.LayoutScale, 416 * Settings.LayoutScale)
        TextOpacityScrollBar.Size = New Size(176 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        NextButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' NextButton sits in the strip under MainTabs, 8 pixels to the right of MainTabs' left
        ' edge at 560. It spans x 568 to 688 and y 528 to 568.
        NextButton.Location = New Point(568 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        NextButton.Size = New Size(120 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ManualButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ManualButton.Location = New Point(224 * Settings.LayoutScale, 168 * Settings.LayoutScale)
        ManualButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' MaskRotateCheckBox and MaskScaleCheckBox use a 19-point base and share y 16 and an 83 x
        ' 30 size. They sit side by side at x 240 and x 320.
        MaskRotateCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskRotateCheckBox.Location = New Point(240 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        MaskRotateCheckBox.Size = New Size(83 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        MaskScaleCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskScaleCheckBox.Location = New Point(320 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        MaskScaleCheckBox.Size = New Size(83 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        TextScaleCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' TextRotateCheckBox (x 32) and TextScaleCheckBox (x 128) share y 344 and an 85 x 31 size.
        ' The first ends at 117, 11 pixels before the second begins.
        TextScaleCheckBox.Location = New Point(128 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        TextScaleCheckBox.Size = New Size(85 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        TextRotateCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextRotateCheckBox.Location = New Point(32 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        TextRotateCheckBox.Size = New Size(85 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ToolTipCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ToolTipCheckBox.Location = New Point(24 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        ToolTipCheckBox.Size = New Size(152 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ' Both sides of ContentBoundsBox use the same product, 120 * LayoutScale, so it stays
        ' square at any scale.
        ContentBoundsBox.Location = New Point(440 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        ContentBoundsBox.Size = New Size(120 * Settings.LayoutScale, 120 * Settings.LayoutScale)

        ' Both opacity-range scroll bars are 104 x 32. Min spans x 32 to 136 at y 90, and Max
        ' spans x 280 to 384 at y 88. Both ranges fall inside ImageOpacityLabel's span of x 24 to
        ' 392.
        ImageOpacityMaxScrollBar.Location = New Point(280 * Settings.LayoutScale, 88 * Settings.LayoutScale)
        ImageOpacityMaxScrollBar.Size = New Size(104 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        TextWatermarkCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextWatermarkCheckBox.Location = New Point(24 * Settings.LayoutScale, 168 * Settings.LayoutScale)
        TextWatermarkCheckBox.Size = New Size(154 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ImageOpacityMinScrollBar.Location = New Point(32 * Settings.LayoutScale, 90 * Settings.LayoutScale)
        ImageOpacityMinScrollBar.Size = New Size(104 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        TouchPanelCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TouchPanelCheckBox.Location = New Point(24 * Settings.LayoutScale, 216 * Settings.LayoutScale)
        TouchPanelCheckBox.Size = New Size(188 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ShowOnExitCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowOnExitCheckBox.Location = New Point(24 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        ShowOnExitCheckBox.Size = New Size(153 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        WatermarkButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        WatermarkButton.Location = New Point(224 * Settings.LayoutScale, 224 * Settings.LayoutScale)
        WatermarkButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' LargeSizeButton (x 24), MediumSizeButton (x 144) and SmallSizeButton (x 264) step by 120
        ' pixels. Their 104-pixel widths leave 16-pixel gaps. The lines assign them from right to
        ' left.
        SmallSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SmallSizeButton.Location = New Point(264 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        SmallSizeButton.Size = New Size(104 * Settings.LayoutScale, 43 * Settings.LayoutScale)

        MediumSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MediumSizeButton.Location = New Point(144 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        MediumSizeButton.Size = New Size(104 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        LargeSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LargeSizeButton.Location = New Point(24 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        LargeSizeButton.Size = New Size(104 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' TopMostCheckBox and ResetSettingsButton use a 20.25-point base, so at both scales 1 they
        ' are 20.25 pt rather than 20. With both scales at 1.5 the size is 20.25 * 2.25 = 45.5625
        ' pt. The F suffix makes the literal a Single.
        TopMostCheckBox.Font = New Font("MS UI Gothic", 20.25F * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TopMostCheckBox.Location = New Point(864 * Settings.LayoutScale, 536 * Settings.LayoutScale)
        TopMostCheckBox.Size = New Size(112 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ShowInViewerButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' ShowInViewerButton (y 16) and OpenFolderButton (y 72) share x 232 and a 144 x 48 size.
        ' The gap between them is 8 pixels (16 + 48 + 8 = 72).
        ShowInViewerButton.Location = New Point(232 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        ShowInViewerButton.Size = New Size(144 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        OpenFolderButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        OpenFolderButton.Location = New Point(232 * Settings.LayoutScale, 72 * Settings.LayoutScale)
        OpenFolderButton.Size = New Size(144 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ' InsertTextBox uses a 14-point base, so at FontScale 1 and LayoutScale 1.5 it gets 21 pt,
        ' while the 20-point controls get 30 pt.
        InsertTextBox.Font = New Font("MS UI Gothic", 14 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InsertTextBox.Location = New Point(232 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        InsertTextBox.Size = New Size(160 * Settings.LayoutScale, 64 * Settings.LayoutScale)

        DarkenCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DarkenCheckBox.Location = New Point(152 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        DarkenCheckBox.Size = New Size(57 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        ' LauncherSettingsButton is the only control here set to FontStyle.Bold, at a 12-point
        ' base. With both scales at 1.5 that is 27 pt.
        LauncherSettingsButton.Font = New Font("MS UI Gothic", 12 * Settings.FontScale * Settings.LayoutScale, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        LauncherSettingsButton.Location = New Point(224 * Settings.LayoutScale, 272 * Settings.LayoutScale)
        LauncherSettingsButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ' LoadSaveFrameLabel, SavePlacePanel and TextFrameLabel share x 16 and width 392, so each
        ' spans 16 to 408. Against the 424-pixel tab page width set below, that leaves 16 on each
        ' side. Vertically they stack with 8-pixel gaps: 16 to 136, 144 to 280 and 288 to 464.
        LoadSaveFrameLabel.Location = New Point(16 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        LoadSaveFrameLabel.Size = New Size(392 * Settings.LayoutScale, 120 * Settings.LayoutScale)
        HighlightLabel.Location = New Point(48 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        HighlightLabel.Size = New Size(272 * Settings.LayoutScale, 272 * Settings.LayoutScale)
        StatusLabel.Location = New Point(152 * Settings.LayoutScale, 264 * Settings.LayoutScale)
        StatusLabel.Size = New Size(72 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        ' x 1032 lies beyond the 1008-pixel base client width, as does ButtonPanel at 1104. These
        ' positions only show within a parent wider than the form's client area, or one that
        ' scrolls.
        CropButton.Location = New Point(1032 * Settings.LayoutScale, 208 * Settings.LayoutScale)
        ' The x 1032 column holds five 64 x 40 buttons: Verify at y 16, Shrink 64, ZoomIn 112,
        ' Range 160 and Crop 208. They use a 48-pixel pitch with 8-pixel gaps. Their lines run
        ' bottom to top and are spread through the method.
        CropButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        CropButton.Font = BaseFont

        RangeButton.Location = New Point(1032 * Settings.LayoutScale, 160 * Settings.LayoutScale)
        RangeButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        RangeButton.Font = BaseFont

        ' ContentPanel reaches 12 + 396 = 408 across and 10 + 446 = 456 down. Its right edge
        ' matches the 408 reached by the 392-wide frames at x 16.
        ContentPanel.Location = New Point(12 * Settings.LayoutScale, 10 * Settings.LayoutScale)
        ContentPanel.Size = New Size(396 * Settings.LayoutScale, 446 * Settings.LayoutScale)

        ResetSettingsButton.Font = New Font("MS UI Gothic", 20.25F * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetSettingsButton.Location = New Point(224 * Settings.LayoutScale, 328 * Settings.LayoutScale)
        ResetSettingsButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        MeasureRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MeasureRadio.Location = New Point(24 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        ' MeasureRadio's 14 x 13 box only grows with LayoutScale. Its font still follows 20 *
        ' FontScale * LayoutScale like the other radios.
        MeasureRadio.Size = New Size(14 * Settings.LayoutScale, 13 * Settings.LayoutScale)

        SavePlacePanel.Location = New Point(16 * Settings.LayoutScale, 144 * Settings.LayoutScale)
        SavePlacePanel.Size = New Size(392 * Settings.LayoutScale, 136 * Settings.LayoutScale)

        SavePlaceLabel.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SavePlaceLabel.Location = New Point(8 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        SavePlaceLabel.Size = New Size(216 * Settings.LayoutScale, 120 * Settings.LayoutScale)

        CaptionLabel2.Location = New Point(16 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        CaptionLabel2.Size = New Size(192 * Settings.LayoutScale, 112 * Settings.LayoutScale)
        MaskTabHighlightLabel.Location = New Point(80 * Settings.LayoutScale, 248 * Settings.LayoutScale)
        MaskTabHighlightLabel.Size = New Size(72 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        ZoomInButton.Location = New Point(1032 * Settings.LayoutScale, 112 * Settings.LayoutScale)
        ZoomInButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        ZoomInButton.Font = BaseFont

        ' CroppedImageLabel (288, 8) and RangeImageLabel (288, 296) caption the right grid column
        ' at the same heights as the left-column captions. On the left, OriginalImageLabel sits at
        ' x 24 and CutImageLabel at x 16.
        CroppedImageLabel.Location = New Point(288 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        CroppedImageLabel.Size = New Size(87 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        CroppedImageLabel.Font = BaseFont

        RangeImageLabel.Location = New Point(288 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        RangeImageLabel.Size = New Size(99 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        RangeImageLabel.Font = BaseFont

        ' FileNameLabel at y 576 starts 8 pixels below FinalImageBox's bottom edge at 568.
        FileNameLabel.Location = New Point(16 * Settings.LayoutScale, 576 * Settings.LayoutScale)
        FileNameLabel.Size = New Size(157 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        FileNameLabel.Font = BaseFont

        ShrinkButton.Location = New Point(1032 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        ShrinkButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        ShrinkButton.Font = BaseFont

        VerifyButton.Location = New Point(1032 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        VerifyButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        VerifyButton.Font = BaseFont

        ' AutoCutoutLabel has a 30-point base, the largest here. With both scales at 1.5 it is
        ' 67.5 pt, about 90 pixels at 96 DPI, inside a 384 x 96 box.
        AutoCutoutLabel.Font = New Font("MS UI Gothic", 30 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoCutoutLabel.Location = New Point(152 * Settings.LayoutScale, 264 * Settings.LayoutScale)
        AutoCutoutLabel.Size = New Size(256 * Settings.LayoutScale, 64 * Settings.LayoutScale)

        ' HelpButton, OkButton, BrowseButton, ExportButton2, ImportButton and RefreshButton share
        ' x 16 and an 80 x 40 size. 16 + 80 + 16 = 112, which is ButtonPanel's width. Their tops
        ' (8, 72, 120, 176, 240, 312) do not follow one pitch.
        HelpButton.Location = New Point(16 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        HelpButton.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        HelpButton.Font = BaseFont

        OkButton.Location = New Point(16 * Settings.LayoutScale, 72 * Settings.LayoutScale)
        OkButton.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        OkButton.Font = BaseFont

        BrowseButton.Location = New Point(16 * Settings.LayoutScale, 120 * Settings.LayoutScale)
        BrowseButton.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        BrowseButton.Font = BaseFont

        ExportButton2.Location = New Point(16 * Settings.LayoutScale, 176 * Settings.LayoutScale)
        ExportButton2.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        ExportButton2.Font = BaseFont

        ImportButton.Location = New Point(16 * Settings.LayoutScale, 240 * Settings.LayoutScale)
        ImportButton.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        ImportButton.Font = BaseFont

        RefreshButton.Location = New Point(16 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        RefreshButton.Size = New Size(80 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        RefreshButton.Font = BaseFont

        ' DetailLabel2, DescriptionLabel, FooterLabel, MessageLabel and WarningLabel share x 24
        ' and a 12-pixel height, with widths from 37 to 70. Each carries the 9-point BaseFont, so
        ' the FontScale limits noted for the captions apply here too.
        DetailLabel2.Location = New Point(24 * Settings.LayoutScale, 56 * Settings.LayoutScale)
        DetailLabel2.Size = New Size(37 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        DetailLabel2.Font = BaseFont

        DescriptionLabel.Location = New Point(24 * Settings.LayoutScale, 160 * Settings.LayoutScale)
        DescriptionLabel.Size = New Size(41 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        DescriptionLabel.Font = BaseFont

        FooterLabel.Location = New Point(24 * Settings.LayoutScale, 224 * Settings.LayoutScale)
        FooterLabel.Size = New Size(47 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        FooterLabel.Font = BaseFont

        MessageLabel.Location = New Point(24 * Settings.LayoutScale, 288 * Settings.LayoutScale)
        MessageLabel.Size = New Size(53 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        MessageLabel.Font = BaseFont

        WarningLabel.Location = New Point(24 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        WarningLabel.Size = New Size(70 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        WarningLabel.Font = BaseFont

        CloseButton.Location = New Point(16 * Settings.LayoutScale, 370 * Settings.LayoutScale)
        CloseButton.Size = New Size(82 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        CloseButton.Font = BaseFont

        ' InfoLabel2 starts at y 418, 8 pixels below CloseButton's bottom at 370 + 40 = 410, and
        ' ends at 466.
        InfoLabel2.Location = New Point(26 * Settings.LayoutScale, 418 * Settings.LayoutScale)
        InfoLabel2.Size = New Size(70 * Settings.LayoutScale, 48 * Settings.LayoutScale)
        InfoLabel2.Font = BaseFont

        ' ButtonPanel's x and the client width scale by the same factor. At LayoutScale 1.5 the
        ' panel starts at 1104 * 1.5 = 1656 while the client is 1008 * 1.5 = 1512 wide, so it
        ' stays past the right edge at every positive scale.
        ButtonPanel.Location = New Point(1104 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ButtonPanel.Size = New Size(112 * Settings.LayoutScale, 472 * Settings.LayoutScale)

        ' StartupPathLabel, ScoreLabel and RedoButton share y 704 and do not overlap: x 16 to 165,
        ' 216 to 254 and 272 to 344.
        StartupPathLabel.Location = New Point(16 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        StartupPathLabel.Size = New Size(149 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        StartupPathLabel.Font = BaseFont

        RedoButton.Location = New Point(272 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        RedoButton.Size = New Size(72 * Settings.LayoutScale, 32 * Settings.LayoutScale)
        RedoButton.Font = BaseFont

        TextFrameLabel.Location = New Point(16 * Settings.LayoutScale, 288 * Settings.LayoutScale)
        TextFrameLabel.Size = New Size(392 * Settings.LayoutScale, 176 * Settings.LayoutScale)

        ScoreLabel.Location = New Point(216 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        ScoreLabel.Size = New Size(38 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        ScoreLabel.Font = BaseFont

        ' TextOpacityLabel spans x 24 to 216 and y 384 to 456. TextOpacityScrollBar's bounds (32,
        ' 416, 176 x 32) fall inside that box.
        TextOpacityLabel.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextOpacityLabel.Location = New Point(24 * Settings.LayoutScale, 384 * Settings.LayoutScale)
        TextOpacityLabel.Size = New Size(192 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        ' MainTabs gets a 20-point font for its headers, and the pages below are given BaseFont.
        ' In Windows Forms a child control without its own font uses its parent's Font. Controls
        ' on a page that get no font line here therefore show 9-point text, not 20.
        MainTabs.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' 560 + 432 = 992, which leaves a 16-pixel right margin inside the 1008-pixel width. This
        ' matches the 16-pixel left margin of the picture boxes.
        MainTabs.Location = New Point(560 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ' MainTabs' bottom edge is 8 + 512 = 520. At LayoutScale 1.5 it becomes 648 x 768 at (840,
        ' 12).
        MainTabs.Size = New Size(432 * Settings.LayoutScale, 512 * Settings.LayoutScale)

        ' Each of the three tab pages is set to 424 x 471 at (4, 37). 4 + 424 + 4 = 432 and 37 +
        ' 471 + 4 = 512, the MainTabs size, leaving a 37-pixel strip for the tab headers.
        ' Change these numbers together with MainTabs and with each other.
        LoadSaveTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        LoadSaveTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        LoadSaveTab.Font = BaseFont

        LoadSaveTabHighlightLabel.Location = New Point(24 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        LoadSaveTabHighlightLabel.Size = New Size(184 * Settings.LayoutScale, 64 * Settings.LayoutScale)

        ImageOpacityLabel.Font = New Font("MS UI Gothic", 15 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ImageOpacityLabel.Location = New Point(24 * Settings.LayoutScale, 80 * Settings.LayoutScale)
        ImageOpacityLabel.Size = New Size(368 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        MaskTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        MaskTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        MaskTab.Font = BaseFont

        ' SearchLabel and FontNameLabel use an 11-point base, the smallest explicit font here, in
        ' 15-pixel-high boxes. SearchLabel's top at y 324 is where UnitLabel's box ends (184 +
        ' 140).
        SearchLabel.Font = New Font("MS UI Gothic", 11 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchLabel.Location = New Point(10 * Settings.LayoutScale, 324 * Settings.LayoutScale)
        SearchLabel.Size = New Size(48 * Settings.LayoutScale, 15 * Settings.LayoutScale)

        FontNameLabel.Font = New Font("MS UI Gothic", 11 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontNameLabel.Location = New Point(248 * Settings.LayoutScale, 320 * Settings.LayoutScale)
        FontNameLabel.Size = New Size(50 * Settings.LayoutScale, 15 * Settings.LayoutScale)

        ' ValueLabel2 spans x 232 to 408 and y 8 to 344. It ends at the same right edge, 408, as
        ' the 392-wide frames at x 16.
        ValueLabel2.Location = New Point(232 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ValueLabel2.Size = New Size(176 * Settings.LayoutScale, 336 * Settings.LayoutScale)

        UnitLabel.Location = New Point(10 * Settings.LayoutScale, 184 * Settings.LayoutScale)
        UnitLabel.Size = New Size(212 * Settings.LayoutScale, 140 * Settings.LayoutScale)

        SettingsTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        SettingsTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        SettingsTab.Font = BaseFont

        GuideLabel.Location = New Point(16 * Settings.LayoutScale, 576 * Settings.LayoutScale)
        ' 976 = 1008 - 16 - 16, so this label spans the client width with 16-pixel margins at any
        ' scale, apart from rounding.
        GuideLabel.Size = New Size(976 * Settings.LayoutScale, 23 * Settings.LayoutScale)
        ' This is the last BaseFont assignment in the pass. Every BaseFont user receives the
        ' instance created at the top of this call, so a later call replaces it for all of them
        ' together.
        GuideLabel.Font = BaseFont

        ' The flag is only cleared on normal completion. There is no Try/Finally, so an exception
        ' anywhere above leaves it True, and every later call returns without doing anything.
        _isRescaling = False
    End Sub
End Class
End Namespace
