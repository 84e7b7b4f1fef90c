Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out every control from fixed base coordinates, not from its current bounds, so repeated
    ''' calls with the same Settings values give the same layout instead of compounding. Positions
    ''' and sizes scale by Settings.MinScale alone. Every font scales by Settings.MaxScale *
    ''' Settings.MinScale, so MaxScale changes text size without moving or resizing anything. For
    ''' example, MinScale 1.5 and MaxScale 0.8 turn a 168 x 48 button into 252 x 72, while its 20 pt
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
        Me.ClientSize = New Size(1008 * Settings.MinScale, 595 * Settings.MinScale)
        ' BaseFont takes the family of Control.DefaultFont at a base of 9 points; with both scales
        ' at 1.5 it becomes 20.25 pt. It must be built here, before the labels, buttons and tab
        ' pages below are given it. All of them share this one instance. A font size must be
        ' greater than zero, so a scale of zero or below makes this constructor throw
        ' ArgumentException after ClientSize has already changed.
        BaseFont = New Font(Control.DefaultFont.Name, 9 * Settings.MaxScale * Settings.MinScale)

        ' The four 256 x 256 picture boxes form a 2 x 2 grid at base scale. The columns sit at x
        ' 16 and 288 (16 + 256 + 16), and the rows at y 24 and 312. That leaves room for the
        ' 12-pixel-high captions at y 8 and y 296 above each row.
        MainImageBox.Location = New Point(16 * Settings.MinScale, 24 * Settings.MinScale)
        MainImageBox.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        ' A family name that is not installed does not throw; the Font falls back to a default
        ' family. Item heights below scale by MinScale alone, while this font also scales by
        ' MaxScale, so raising MaxScale enlarges the text inside an item whose height does not
        ' change.
        LoadContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        LoadPromptMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        OpenImageMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        DragDropWindowMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        ShrinkOnLoadMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        FlipOriginalMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)

        PreviewImageBox.Location = New Point(16 * Settings.MinScale, 312 * Settings.MinScale)
        PreviewImageBox.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        ' Each item is one pixel narrower than its menu at base scale (386 inside 387).
        ' TextContextMenu follows the same rule (366 inside 367).
        MaskContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        ' The height of 310 is nine 34-pixel items plus 4. CropContextMenu's 140 is four items
        ' plus 4, and TextContextMenu's 310 is again nine items plus 4. Adding or removing items
        ' means changing the menu height to match.
        MaskContextMenu.Size = New Size(387 * Settings.MinScale, 310 * Settings.MinScale)
        MaskMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        InvertMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MirrorMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ExactMatchMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MaskRoughDragMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MaskRightDragMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MaskRotateMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MaskScaleMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MaskMoveMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)

        OriginalImageLabel.Location = New Point(24 * Settings.MinScale, 8 * Settings.MinScale)
        OriginalImageLabel.Size = New Size(51 * Settings.MinScale, 12 * Settings.MinScale)
        OriginalImageLabel.Font = BaseFont
        CutImageLabel.Location = New Point(16 * Settings.MinScale, 296 * Settings.MinScale)
        CutImageLabel.Size = New Size(87 * Settings.MinScale, 12 * Settings.MinScale)
        CutImageLabel.Font = BaseFont

        'コントロールの位置とサイズを決める
        LoadImageButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LoadImageButton.Location = New Point(32 * Settings.MinScale, 24 * Settings.MinScale)
        LoadImageButton.Size = New Size(168 * Settings.MinScale, 48 * Settings.MinScale)

        ' Every control built on this pattern passes GraphicsUnit.Point and the same GDI character
        ' set argument. The computed size is therefore in points, and only the base size differs
        ' between controls.
        SaveImageButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveImageButton.Location = New Point(224 * Settings.MinScale, 24 * Settings.MinScale)
        SaveImageButton.Size = New Size(168 * Settings.MinScale, 48 * Settings.MinScale)

        SaveBesideOriginalRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveBesideOriginalRadio.Location = New Point(16 * Settings.MinScale, 32 * Settings.MinScale)
        SaveBesideOriginalRadio.Size = New Size(205 * Settings.MinScale, 31 * Settings.MinScale)

        SaveToDesktopRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveToDesktopRadio.Location = New Point(16 * Settings.MinScale, 64 * Settings.MinScale)
        SaveToDesktopRadio.Size = New Size(174 * Settings.MinScale, 31 * Settings.MinScale)

        CheckerboardCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CheckerboardCheckBox.Location = New Point(24 * Settings.MinScale, 248 * Settings.MinScale)
        CheckerboardCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        SaveToFolderRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SaveToFolderRadio.Location = New Point(16 * Settings.MinScale, 96 * Settings.MinScale)
        SaveToFolderRadio.Size = New Size(162 * Settings.MinScale, 31 * Settings.MinScale)

        ' Thumbnail cells sit 64 pixels apart: 56 wide plus an 8-pixel gap. Here that gives x 16,
        ' 80, 144; in the larger grid below it gives x 8, 72, 136.
        ThumbnailBox1.Location = New Point(16 * Settings.MinScale, 192 * Settings.MinScale)
        ThumbnailBox1.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox2.Location = New Point(80 * Settings.MinScale, 192 * Settings.MinScale)
        ThumbnailBox2.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox3.Location = New Point(144 * Settings.MinScale, 192 * Settings.MinScale)
        ThumbnailBox3.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox4.Location = New Point(144 * Settings.MinScale, 256 * Settings.MinScale)
        ThumbnailBox4.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        HoverPictureBox.Location = New Point(288 * Settings.MinScale, 24 * Settings.MinScale)
        HoverPictureBox.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        CropContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        CropContextMenu.Size = New Size(387 * Settings.MinScale, 140 * Settings.MinScale)
        CropFrameDragMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        CropRoughDragMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        MinimalCropMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        CropInnerDragMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)

        FullSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FullSizeButton.Location = New Point(224 * Settings.MinScale, 16 * Settings.MinScale)
        FullSizeButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        LoadMaskButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LoadMaskButton.Location = New Point(248 * Settings.MinScale, 184 * Settings.MinScale)
        LoadMaskButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ScrollPanel.Location = New Point(8 * Settings.MinScale, 8 * Settings.MinScale)
        ScrollPanel.Size = New Size(216 * Settings.MinScale, 176 * Settings.MinScale)

        ' Locations are relative to each control's parent, not the form. This grid reaches y 983 +
        ' 56 = 1039, well past the 595-pixel base client height. These cells are only visible
        ' inside a parent at least that tall, or one that scrolls. The rows are assigned in no
        ' particular order; each control's bounds depend only on its own constants.
        PageThumbnail6.Location = New Point(136 * Settings.MinScale, 983 * Settings.MinScale)
        PageThumbnail6.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        PageThumbnail5.Location = New Point(72 * Settings.MinScale, 983 * Settings.MinScale)
        PageThumbnail5.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        PageThumbnail4.Location = New Point(8 * Settings.MinScale, 983 * Settings.MinScale)
        PageThumbnail4.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        PageThumbnail3.Location = New Point(136 * Settings.MinScale, 917 * Settings.MinScale)
        PageThumbnail3.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        PageThumbnail2.Location = New Point(72 * Settings.MinScale, 917 * Settings.MinScale)
        PageThumbnail2.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        PageThumbnail1.Location = New Point(8 * Settings.MinScale, 917 * Settings.MinScale)
        PageThumbnail1.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        TotalLabel.Location = New Point(104 * Settings.MinScale, 1054 * Settings.MinScale)
        TotalLabel.Size = New Size(100 * Settings.MinScale, 76 * Settings.MinScale)
        TotalLabel.Font = BaseFont
        MaskThumbnail46.Location = New Point(136 * Settings.MinScale, 852 * Settings.MinScale)
        MaskThumbnail46.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail45.Location = New Point(72 * Settings.MinScale, 852 * Settings.MinScale)
        MaskThumbnail45.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail44.Location = New Point(8 * Settings.MinScale, 852 * Settings.MinScale)
        MaskThumbnail44.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail43.Location = New Point(136 * Settings.MinScale, 785 * Settings.MinScale)
        MaskThumbnail43.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail42.Location = New Point(72 * Settings.MinScale, 785 * Settings.MinScale)
        MaskThumbnail42.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail41.Location = New Point(8 * Settings.MinScale, 785 * Settings.MinScale)
        MaskThumbnail41.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail40.Location = New Point(136 * Settings.MinScale, 720 * Settings.MinScale)
        MaskThumbnail40.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail39.Location = New Point(72 * Settings.MinScale, 720 * Settings.MinScale)
        MaskThumbnail39.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail38.Location = New Point(8 * Settings.MinScale, 720 * Settings.MinScale)
        MaskThumbnail38.Size = New Size(56 * Settings.MinScale, 55 * Settings.MinScale)

        MaskThumbnail37.Location = New Point(136 * Settings.MinScale, 653 * Settings.MinScale)
        MaskThumbnail37.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail36.Location = New Point(72 * Settings.MinScale, 653 * Settings.MinScale)
        MaskThumbnail36.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail35.Location = New Point(8 * Settings.MinScale, 653 * Settings.MinScale)
        MaskThumbnail35.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail34.Location = New Point(136 * Settings.MinScale, 591 * Settings.MinScale)
        MaskThumbnail34.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail33.Location = New Point(72 * Settings.MinScale, 591 * Settings.MinScale)
        MaskThumbnail33.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail32.Location = New Point(8 * Settings.MinScale, 591 * Settings.MinScale)
        MaskThumbnail32.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail31.Location = New Point(136 * Settings.MinScale, 528 * Settings.MinScale)
        MaskThumbnail31.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail30.Location = New Point(72 * Settings.MinScale, 528 * Settings.MinScale)
        MaskThumbnail30.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail29.Location = New Point(8 * Settings.MinScale, 528 * Settings.MinScale)
        MaskThumbnail29.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail28.Location = New Point(136 * Settings.MinScale, 466 * Settings.MinScale)
        MaskThumbnail28.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        MaskThumbnail27.Location = New Point(72 * Settings.MinScale, 466 * Settings.MinScale)
        MaskThumbnail27.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox27.Location = New Point(8 * Settings.MinScale, 466 * Settings.MinScale)
        ThumbnailBox27.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox15.Location = New Point(136 * Settings.MinScale, 400 * Settings.MinScale)
        ThumbnailBox15.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox16.Location = New Point(72 * Settings.MinScale, 400 * Settings.MinScale)
        ThumbnailBox16.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox17.Location = New Point(8 * Settings.MinScale, 400 * Settings.MinScale)
        ThumbnailBox17.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox18.Location = New Point(136 * Settings.MinScale, 332 * Settings.MinScale)
        ThumbnailBox18.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox19.Location = New Point(72 * Settings.MinScale, 332 * Settings.MinScale)
        ThumbnailBox19.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox7.Location = New Point(136 * Settings.MinScale, 9 * Settings.MinScale)
        ThumbnailBox7.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox20.Location = New Point(8 * Settings.MinScale, 332 * Settings.MinScale)
        ThumbnailBox20.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox21.Location = New Point(136 * Settings.MinScale, 268 * Settings.MinScale)
        ThumbnailBox21.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox22.Location = New Point(72 * Settings.MinScale, 268 * Settings.MinScale)
        ThumbnailBox22.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox23.Location = New Point(8 * Settings.MinScale, 268 * Settings.MinScale)
        ThumbnailBox23.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox24.Location = New Point(136 * Settings.MinScale, 204 * Settings.MinScale)
        ThumbnailBox24.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox6.Location = New Point(72 * Settings.MinScale, 9 * Settings.MinScale)
        ThumbnailBox6.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox25.Location = New Point(72 * Settings.MinScale, 204 * Settings.MinScale)
        ThumbnailBox25.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox5.Location = New Point(8 * Settings.MinScale, 9 * Settings.MinScale)
        ThumbnailBox5.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox9.Location = New Point(8 * Settings.MinScale, 204 * Settings.MinScale)
        ThumbnailBox9.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox10.Location = New Point(136 * Settings.MinScale, 136 * Settings.MinScale)
        ThumbnailBox10.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox11.Location = New Point(72 * Settings.MinScale, 136 * Settings.MinScale)
        ThumbnailBox11.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox12.Location = New Point(8 * Settings.MinScale, 136 * Settings.MinScale)
        ThumbnailBox12.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox13.Location = New Point(136 * Settings.MinScale, 73 * Settings.MinScale)
        ThumbnailBox13.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox14.Location = New Point(72 * Settings.MinScale, 73 * Settings.MinScale)
        ThumbnailBox14.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox8.Location = New Point(8 * Settings.MinScale, 73 * Settings.MinScale)
        ThumbnailBox8.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        BaseMaskBox.Location = New Point(16 * Settings.MinScale, 256 * Settings.MinScale)
        BaseMaskBox.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        TextMaskBox.Location = New Point(80 * Settings.MinScale, 256 * Settings.MinScale)
        TextMaskBox.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        InvertCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InvertCheckBox.Location = New Point(240 * Settings.MinScale, 56 * Settings.MinScale)
        InvertCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        MaskTextBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskTextBox.Location = New Point(232 * Settings.MinScale, 352 * Settings.MinScale)
        MaskTextBox.Size = New Size(168 * Settings.MinScale, 96 * Settings.MinScale)

        FontButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontButton.Location = New Point(248 * Settings.MinScale, 280 * Settings.MinScale)
        FontButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        MirrorCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MirrorCheckBox.Location = New Point(240 * Settings.MinScale, 96 * Settings.MinScale)
        MirrorCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        SelectAllButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SelectAllButton.Location = New Point(224 * Settings.MinScale, 64 * Settings.MinScale)
        SelectAllButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        PreviewPicture.Location = New Point(288 * Settings.MinScale, 312 * Settings.MinScale)
        PreviewPicture.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        TextContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        TextContextMenu.Size = New Size(367 * Settings.MinScale, 310 * Settings.MinScale)
        InsertTextMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextSettingsMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        CenterTextMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        ShowInViewerMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextRoughDragMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextRightDragMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextRotateMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextScaleMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        TextMoveMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)

        MultiplyBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MultiplyBlendRadio.Location = New Point(32 * Settings.MinScale, 416 * Settings.MinScale)
        MultiplyBlendRadio.Size = New Size(160 * Settings.MinScale, 30 * Settings.MinScale)

        NormalBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        NormalBlendRadio.Location = New Point(32 * Settings.MinScale, 384 * Settings.MinScale)
        NormalBlendRadio.Size = New Size(166 * Settings.MinScale, 30 * Settings.MinScale)

        BlackWhiteBlendRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        BlackWhiteBlendRadio.Location = New Point(32 * Settings.MinScale, 352 * Settings.MinScale)
        BlackWhiteBlendRadio.Size = New Size(126 * Settings.MinScale, 30 * Settings.MinScale)

        RoughDragCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        RoughDragCheckBox.Location = New Point(24 * Settings.MinScale, 280 * Settings.MinScale)
        RoughDragCheckBox.Size = New Size(148 * Settings.MinScale, 31 * Settings.MinScale)

        GuideCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' y 536 places this row below MainTabs, which ends at 8 + 512 = 520. The row's bottom,
        ' 536 + 31 = 567, stays inside the 595-pixel base client height.
        GuideCheckBox.Location = New Point(728 * Settings.MinScale, 536 * Settings.MinScale)
        GuideCheckBox.Size = New Size(126 * Settings.MinScale, 31 * Settings.MinScale)

        ExactMatchCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExactMatchCheckBox.Location = New Point(240 * Settings.MinScale, 136 * Settings.MinScale)
        ExactMatchCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        InsertTextButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InsertTextButton.Location = New Point(248 * Settings.MinScale, 296 * Settings.MinScale)
        InsertTextButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        InsertTextCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InsertTextCheckBox.Location = New Point(32 * Settings.MinScale, 304 * Settings.MinScale)
        InsertTextCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        CenterTextButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CenterTextButton.Location = New Point(248 * Settings.MinScale, 344 * Settings.MinScale)
        CenterTextButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        MinimalCropCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MinimalCropCheckBox.Location = New Point(24 * Settings.MinScale, 8 * Settings.MinScale)
        MinimalCropCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        OverwriteCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        OverwriteCheckBox.Location = New Point(24 * Settings.MinScale, 128 * Settings.MinScale)
        OverwriteCheckBox.Size = New Size(159 * Settings.MinScale, 31 * Settings.MinScale)

        ShrinkOnLoadCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShrinkOnLoadCheckBox.Location = New Point(24 * Settings.MinScale, 48 * Settings.MinScale)
        ShrinkOnLoadCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        FlipOriginalCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FlipOriginalCheckBox.Location = New Point(24 * Settings.MinScale, 88 * Settings.MinScale)
        FlipOriginalCheckBox.Size = New Size(166 * Settings.MinScale, 31 * Settings.MinScale)

        CreateMaskButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CreateMaskButton.Location = New Point(248 * Settings.MinScale, 232 * Settings.MinScale)
        CreateMaskButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ShowHelpButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHelpButton.Location = New Point(224 * Settings.MinScale, 120 * Settings.MinScale)
        ShowHelpButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        TextOpacityScrollBar.Location = New Point(32 * Settings.MinScale, 416 * Settings.MinScale)
        TextOpacityScrollBar.Size = New Size(176 * Settings.MinScale, 32 * Settings.MinScale)

        NextButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        NextButton.Location = New Point(568 * Settings.MinScale, 528 * Settings.MinScale)
        NextButton.Size = New Size(120 * Settings.MinScale, 40 * Settings.MinScale)

        ManualButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ManualButton.Location = New Point(224 * Settings.MinScale, 168 * Settings.MinScale)
        ManualButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        MaskRotateCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskRotateCheckBox.Location = New Point(240 * Settings.MinScale, 16 * Settings.MinScale)
        MaskRotateCheckBox.Size = New Size(83 * Settings.MinScale, 30 * Settings.MinScale)

        MaskScaleCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MaskScaleCheckBox.Location = New Point(320 * Settings.MinScale, 16 * Settings.MinScale)
        MaskScaleCheckBox.Size = New Size(83 * Settings.MinScale, 30 * Settings.MinScale)

        TextScaleCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextScaleCheckBox.Location = New Point(128 * Settings.MinScale, 344 * Settings.MinScale)
        TextScaleCheckBox.Size = New Size(85 * Settings.MinScale, 31 * Settings.MinScale)

        TextRotateCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextRotateCheckBox.Location = New Point(32 * Settings.MinScale, 344 * Settings.MinScale)
        TextRotateCheckBox.Size = New Size(85 * Settings.MinScale, 31 * Settings.MinScale)

        ToolTipCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ToolTipCheckBox.Location = New Point(24 * Settings.MinScale, 312 * Settings.MinScale)
        ToolTipCheckBox.Size = New Size(152 * Settings.MinScale, 31 * Settings.MinScale)

        ContentBoundsBox.Location = New Point(440 * Settings.MinScale, 24 * Settings.MinScale)
        ContentBoundsBox.Size = New Size(120 * Settings.MinScale, 120 * Settings.MinScale)

        ImageOpacityMaxScrollBar.Location = New Point(280 * Settings.MinScale, 88 * Settings.MinScale)
        ImageOpacityMaxScrollBar.Size = New Size(104 * Settings.MinScale, 32 * Settings.MinScale)

        TextWatermarkCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextWatermarkCheckBox.Location = New Point(24 * Settings.MinScale, 168 * Settings.MinScale)
        TextWatermarkCheckBox.Size = New Size(154 * Settings.MinScale, 31 * Settings.MinScale)

        ImageOpacityMinScrollBar.Location = New Point(32 * Settings.MinScale, 90 * Settings.MinScale)
        ImageOpacityMinScrollBar.Size = New Size(104 * Settings.MinScale, 32 * Settings.MinScale)

        TouchPanelCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TouchPanelCheckBox.Location = New Point(24 * Settings.MinScale, 216 * Settings.MinScale)
        TouchPanelCheckBox.Size = New Size(188 * Settings.MinScale, 31 * Settings.MinScale)

        ShowOnExitCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowOnExitCheckBox.Location = New Point(24 * Settings.MinScale, 352 * Settings.MinScale)
        ShowOnExitCheckBox.Size = New Size(153 * Settings.MinScale, 31 * Settings.MinScale)

        WatermarkButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        WatermarkButton.Location = New Point(224 * Settings.MinScale, 224 * Settings.MinScale)
        WatermarkButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        SmallSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SmallSizeButton.Location = New Point(264 * Settings.MinScale, 392 * Settings.MinScale)
        SmallSizeButton.Size = New Size(104 * Settings.MinScale, 43 * Settings.MinScale)

        MediumSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MediumSizeButton.Location = New Point(144 * Settings.MinScale, 392 * Settings.MinScale)
        MediumSizeButton.Size = New Size(104 * Settings.MinScale, 40 * Settings.MinScale)

        LargeSizeButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LargeSizeButton.Location = New Point(24 * Settings.MinScale, 392 * Settings.MinScale)
        LargeSizeButton.Size = New Size(104 * Settings.MinScale, 40 * Settings.MinScale)

        TopMostCheckBox.Font = New Font("MS UI Gothic", 20.25F * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TopMostCheckBox.Location = New Point(864 * Settings.MinScale, 536 * Settings.MinScale)
        TopMostCheckBox.Size = New Size(112 * Settings.MinScale, 31 * Settings.MinScale)

        ShowInViewerButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowInViewerButton.Location = New Point(232 * Settings.MinScale, 16 * Settings.MinScale)
        ShowInViewerButton.Size = New Size(144 * Settings.MinScale, 48 * Settings.MinScale)

        OpenFolderButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        OpenFolderButton.Location = New Point(232 * Settings.MinScale, 72 * Settings.MinScale)
        OpenFolderButton.Size = New Size(144 * Settings.MinScale, 48 * Settings.MinScale)

        InsertTextBox.Font = New Font("MS UI Gothic", 14 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        InsertTextBox.Location = New Point(232 * Settings.MinScale, 392 * Settings.MinScale)
        InsertTextBox.Size = New Size(160 * Settings.MinScale, 64 * Settings.MinScale)

        DarkenCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DarkenCheckBox.Location = New Point(152 * Settings.MinScale, 352 * Settings.MinScale)
        DarkenCheckBox.Size = New Size(57 * Settings.MinScale, 30 * Settings.MinScale)

        LauncherSettingsButton.Font = New Font("MS UI Gothic", 12 * Settings.MaxScale * Settings.MinScale, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        LauncherSettingsButton.Location = New Point(224 * Settings.MinScale, 272 * Settings.MinScale)
        LauncherSettingsButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        LoadSaveFrameLabel.Location = New Point(16 * Settings.MinScale, 16 * Settings.MinScale)
        LoadSaveFrameLabel.Size = New Size(392 * Settings.MinScale, 120 * Settings.MinScale)
        HighlightLabel.Location = New Point(48 * Settings.MinScale, 40 * Settings.MinScale)
        HighlightLabel.Size = New Size(272 * Settings.MinScale, 272 * Settings.MinScale)
        StatusLabel.Location = New Point(152 * Settings.MinScale, 264 * Settings.MinScale)
        StatusLabel.Size = New Size(72 * Settings.MinScale, 72 * Settings.MinScale)

        ' x 1032 lies beyond the 1008-pixel base client width, as does ButtonPanel at 1104. These
        ' positions only show within a parent wider than the form's client area, or one that
        ' scrolls.
        CropButton.Location = New Point(1032 * Settings.MinScale, 208 * Settings.MinScale)
        CropButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        CropButton.Font = BaseFont

        RangeButton.Location = New Point(1032 * Settings.MinScale, 160 * Settings.MinScale)
        RangeButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        RangeButton.Font = BaseFont

        ContentPanel.Location = New Point(12 * Settings.MinScale, 10 * Settings.MinScale)
        ContentPanel.Size = New Size(396 * Settings.MinScale, 446 * Settings.MinScale)

        ResetSettingsButton.Font = New Font("MS UI Gothic", 20.25F * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetSettingsButton.Location = New Point(224 * Settings.MinScale, 328 * Settings.MinScale)
        ResetSettingsButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        MeasureRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MeasureRadio.Location = New Point(24 * Settings.MinScale, 96 * Settings.MinScale)
        MeasureRadio.Size = New Size(14 * Settings.MinScale, 13 * Settings.MinScale)

        ContentPanel2.Location = New Point(16 * Settings.MinScale, 144 * Settings.MinScale)
        ContentPanel2.Size = New Size(392 * Settings.MinScale, 136 * Settings.MinScale)

        SavePlaceLabel.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SavePlaceLabel.Location = New Point(8 * Settings.MinScale, 8 * Settings.MinScale)
        SavePlaceLabel.Size = New Size(216 * Settings.MinScale, 120 * Settings.MinScale)

        CaptionLabel2.Location = New Point(16 * Settings.MinScale, 344 * Settings.MinScale)
        CaptionLabel2.Size = New Size(192 * Settings.MinScale, 112 * Settings.MinScale)
        MaskTabHighlightLabel.Location = New Point(80 * Settings.MinScale, 248 * Settings.MinScale)
        MaskTabHighlightLabel.Size = New Size(72 * Settings.MinScale, 72 * Settings.MinScale)

        ZoomInButton.Location = New Point(1032 * Settings.MinScale, 112 * Settings.MinScale)
        ZoomInButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        ZoomInButton.Font = BaseFont

        CroppedImageLabel.Location = New Point(288 * Settings.MinScale, 8 * Settings.MinScale)
        CroppedImageLabel.Size = New Size(87 * Settings.MinScale, 12 * Settings.MinScale)
        CroppedImageLabel.Font = BaseFont

        RangeImageLabel.Location = New Point(288 * Settings.MinScale, 296 * Settings.MinScale)
        RangeImageLabel.Size = New Size(99 * Settings.MinScale, 12 * Settings.MinScale)
        RangeImageLabel.Font = BaseFont

        FileNameLabel.Location = New Point(16 * Settings.MinScale, 576 * Settings.MinScale)
        FileNameLabel.Size = New Size(157 * Settings.MinScale, 12 * Settings.MinScale)
        FileNameLabel.Font = BaseFont

        ShrinkButton.Location = New Point(1032 * Settings.MinScale, 64 * Settings.MinScale)
        ShrinkButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        ShrinkButton.Font = BaseFont

        VerifyButton.Location = New Point(1032 * Settings.MinScale, 16 * Settings.MinScale)
        VerifyButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        VerifyButton.Font = BaseFont

        AutoCutoutLabel.Font = New Font("MS UI Gothic", 30 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoCutoutLabel.Location = New Point(152 * Settings.MinScale, 264 * Settings.MinScale)
        AutoCutoutLabel.Size = New Size(256 * Settings.MinScale, 64 * Settings.MinScale)

        HelpButton.Location = New Point(16 * Settings.MinScale, 8 * Settings.MinScale)
        HelpButton.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        HelpButton.Font = BaseFont

        OkButton.Location = New Point(16 * Settings.MinScale, 72 * Settings.MinScale)
        OkButton.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        OkButton.Font = BaseFont

        BrowseButton.Location = New Point(16 * Settings.MinScale, 120 * Settings.MinScale)
        BrowseButton.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        BrowseButton.Font = BaseFont

        ExportButton2.Location = New Point(16 * Settings.MinScale, 176 * Settings.MinScale)
        ExportButton2.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        ExportButton2.Font = BaseFont

        ImportButton.Location = New Point(16 * Settings.MinScale, 240 * Settings.MinScale)
        ImportButton.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        ImportButton.Font = BaseFont

        RefreshButton.Location = New Point(16 * Settings.MinScale, 312 * Settings.MinScale)
        RefreshButton.Size = New Size(80 * Settings.MinScale, 40 * Settings.MinScale)
        RefreshButton.Font = BaseFont

        DetailLabel2.Location = New Point(24 * Settings.MinScale, 56 * Settings.MinScale)
        DetailLabel2.Size = New Size(37 * Settings.MinScale, 12 * Settings.MinScale)
        DetailLabel2.Font = BaseFont

        DescriptionLabel.Location = New Point(24 * Settings.MinScale, 160 * Settings.MinScale)
        DescriptionLabel.Size = New Size(41 * Settings.MinScale, 12 * Settings.MinScale)
        DescriptionLabel.Font = BaseFont

        FooterLabel.Location = New Point(24 * Settings.MinScale, 224 * Settings.MinScale)
        FooterLabel.Size = New Size(47 * Settings.MinScale, 12 * Settings.MinScale)
        FooterLabel.Font = BaseFont

        MessageLabel.Location = New Point(24 * Settings.MinScale, 288 * Settings.MinScale)
        MessageLabel.Size = New Size(53 * Settings.MinScale, 12 * Settings.MinScale)
        MessageLabel.Font = BaseFont

        WarningLabel.Location = New Point(24 * Settings.MinScale, 352 * Settings.MinScale)
        WarningLabel.Size = New Size(70 * Settings.MinScale, 12 * Settings.MinScale)
        WarningLabel.Font = BaseFont

        CloseButton.Location = New Point(16 * Settings.MinScale, 370 * Settings.MinScale)
        CloseButton.Size = New Size(82 * Settings.MinScale, 40 * Settings.MinScale)
        CloseButton.Font = BaseFont

        InfoLabel2.Location = New Point(26 * Settings.MinScale, 418 * Settings.MinScale)
        InfoLabel2.Size = New Size(70 * Settings.MinScale, 48 * Settings.MinScale)
        InfoLabel2.Font = BaseFont

        ButtonPanel.Location = New Point(1104 * Settings.MinScale, 8 * Settings.MinScale)
        ButtonPanel.Size = New Size(112 * Settings.MinScale, 472 * Settings.MinScale)

        StartupPathLabel.Location = New Point(16 * Settings.MinScale, 704 * Settings.MinScale)
        StartupPathLabel.Size = New Size(149 * Settings.MinScale, 12 * Settings.MinScale)
        StartupPathLabel.Font = BaseFont

        RedoButton.Location = New Point(272 * Settings.MinScale, 704 * Settings.MinScale)
        RedoButton.Size = New Size(72 * Settings.MinScale, 32 * Settings.MinScale)
        RedoButton.Font = BaseFont

        TextFrameLabel.Location = New Point(16 * Settings.MinScale, 288 * Settings.MinScale)
        TextFrameLabel.Size = New Size(392 * Settings.MinScale, 176 * Settings.MinScale)

        ScoreLabel.Location = New Point(216 * Settings.MinScale, 704 * Settings.MinScale)
        ScoreLabel.Size = New Size(38 * Settings.MinScale, 12 * Settings.MinScale)
        ScoreLabel.Font = BaseFont

        TextOpacityLabel.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TextOpacityLabel.Location = New Point(24 * Settings.MinScale, 384 * Settings.MinScale)
        TextOpacityLabel.Size = New Size(192 * Settings.MinScale, 72 * Settings.MinScale)

        MainTabs.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' 560 + 432 = 992, which leaves a 16-pixel right margin inside the 1008-pixel width. This
        ' matches the 16-pixel left margin of the picture boxes.
        MainTabs.Location = New Point(560 * Settings.MinScale, 8 * Settings.MinScale)
        MainTabs.Size = New Size(432 * Settings.MinScale, 512 * Settings.MinScale)

        ' Each of the three tab pages is set to 424 x 471 at (4, 37). 4 + 424 + 4 = 432 and 37 +
        ' 471 + 4 = 512, the MainTabs size, leaving a 37-pixel strip for the tab headers.
        ' Change these numbers together with MainTabs and with each other.
        LoadSaveTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        LoadSaveTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        LoadSaveTab.Font = BaseFont

        LoadSaveTabHighlightLabel.Location = New Point(24 * Settings.MinScale, 16 * Settings.MinScale)
        LoadSaveTabHighlightLabel.Size = New Size(184 * Settings.MinScale, 64 * Settings.MinScale)

        ImageOpacityLabel.Font = New Font("MS UI Gothic", 15 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ImageOpacityLabel.Location = New Point(24 * Settings.MinScale, 80 * Settings.MinScale)
        ImageOpacityLabel.Size = New Size(368 * Settings.MinScale, 48 * Settings.MinScale)

        MaskTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        MaskTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        MaskTab.Font = BaseFont

        SearchLabel.Font = New Font("MS UI Gothic", 11 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchLabel.Location = New Point(10 * Settings.MinScale, 324 * Settings.MinScale)
        SearchLabel.Size = New Size(48 * Settings.MinScale, 15 * Settings.MinScale)

        FontNameLabel.Font = New Font("MS UI Gothic", 11 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FontNameLabel.Location = New Point(248 * Settings.MinScale, 320 * Settings.MinScale)
        FontNameLabel.Size = New Size(50 * Settings.MinScale, 15 * Settings.MinScale)

        ValueLabel2.Location = New Point(232 * Settings.MinScale, 8 * Settings.MinScale)
        ValueLabel2.Size = New Size(176 * Settings.MinScale, 336 * Settings.MinScale)

        UnitLabel.Location = New Point(10 * Settings.MinScale, 184 * Settings.MinScale)
        UnitLabel.Size = New Size(212 * Settings.MinScale, 140 * Settings.MinScale)

        SettingsTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        SettingsTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        SettingsTab.Font = BaseFont

        GuideLabel.Location = New Point(16 * Settings.MinScale, 576 * Settings.MinScale)
        ' 976 = 1008 - 16 - 16, so this label spans the client width with 16-pixel margins at any
        ' scale, apart from rounding.
        GuideLabel.Size = New Size(976 * Settings.MinScale, 23 * Settings.MinScale)
        GuideLabel.Font = BaseFont

        ' The flag is only cleared on normal completion. There is no Try/Finally, so an exception
        ' anywhere above leaves it True, and every later call returns without doing anything.
        _isRescaling = False
    End Sub
End Class
End Namespace
