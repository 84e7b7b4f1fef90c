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
        TreeContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        ViewMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        FileMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        EditMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        PreviewMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)
        GridMenuItem.Size = New Size(246 * Settings.MinScale, 34 * Settings.MinScale)

        PreviewImageBox.Location = New Point(16 * Settings.MinScale, 312 * Settings.MinScale)
        PreviewImageBox.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        ' Each item is one pixel narrower than its menu at base scale (386 inside 387).
        ' ToolsContextMenu follows the same rule (366 inside 367).
        ListContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        ' The height of 310 is nine 34-pixel items plus 4. EditContextMenu's 140 is four items
        ' plus 4, and ToolsContextMenu's 310 is again nine items plus 4. Adding or removing items
        ' means changing the menu height to match.
        ListContextMenu.Size = New Size(387 * Settings.MinScale, 310 * Settings.MinScale)
        ZoomMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        StatusBarMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ToolBarMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        SideBarMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ClearMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        SortMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        OpenMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        SaveMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ExitMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)

        InfoLabel.Location = New Point(24 * Settings.MinScale, 8 * Settings.MinScale)
        InfoLabel.Size = New Size(51 * Settings.MinScale, 12 * Settings.MinScale)
        InfoLabel.Font = BaseFont
        TitleLabel.Location = New Point(16 * Settings.MinScale, 296 * Settings.MinScale)
        TitleLabel.Size = New Size(87 * Settings.MinScale, 12 * Settings.MinScale)
        TitleLabel.Font = BaseFont

        'コントロールの位置とサイズを決める
        DropButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DropButton.Location = New Point(32 * Settings.MinScale, 24 * Settings.MinScale)
        DropButton.Size = New Size(168 * Settings.MinScale, 48 * Settings.MinScale)

        ' Every control built on this pattern passes GraphicsUnit.Point and the same GDI character
        ' set argument. The computed size is therefore in points, and only the base size differs
        ' between controls.
        ApplyButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton.Location = New Point(224 * Settings.MinScale, 24 * Settings.MinScale)
        ApplyButton.Size = New Size(168 * Settings.MinScale, 48 * Settings.MinScale)

        ModeOneRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeOneRadio.Location = New Point(16 * Settings.MinScale, 32 * Settings.MinScale)
        ModeOneRadio.Size = New Size(205 * Settings.MinScale, 31 * Settings.MinScale)

        ModeTwoRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeTwoRadio.Location = New Point(16 * Settings.MinScale, 64 * Settings.MinScale)
        ModeTwoRadio.Size = New Size(174 * Settings.MinScale, 31 * Settings.MinScale)

        EnableCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox.Location = New Point(24 * Settings.MinScale, 248 * Settings.MinScale)
        EnableCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        PrimaryRadio.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        PrimaryRadio.Location = New Point(16 * Settings.MinScale, 96 * Settings.MinScale)
        PrimaryRadio.Size = New Size(162 * Settings.MinScale, 31 * Settings.MinScale)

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

        EditContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        EditContextMenu.Size = New Size(387 * Settings.MinScale, 140 * Settings.MinScale)
        CopyMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ShowRulerMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        ShowToolbarMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)
        PasteMenuItem.Size = New Size(386 * Settings.MinScale, 34 * Settings.MinScale)

        ResetButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetButton.Location = New Point(224 * Settings.MinScale, 16 * Settings.MinScale)
        ResetButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ExportButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExportButton.Location = New Point(248 * Settings.MinScale, 184 * Settings.MinScale)
        ExportButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ScrollPanel.Location = New Point(8 * Settings.MinScale, 8 * Settings.MinScale)
        ScrollPanel.Size = New Size(216 * Settings.MinScale, 176 * Settings.MinScale)

        ' Locations are relative to each control's parent, not the form. This grid reaches y 983 +
        ' 56 = 1039, well past the 595-pixel base client height. These cells are only visible
        ' inside a parent at least that tall, or one that scrolls. The rows are assigned in no
        ' particular order; each control's bounds depend only on its own constants.
        ThumbnailOne.Location = New Point(136 * Settings.MinScale, 983 * Settings.MinScale)
        ThumbnailOne.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailTwo.Location = New Point(72 * Settings.MinScale, 983 * Settings.MinScale)
        ThumbnailTwo.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailThree.Location = New Point(8 * Settings.MinScale, 983 * Settings.MinScale)
        ThumbnailThree.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailFour.Location = New Point(136 * Settings.MinScale, 917 * Settings.MinScale)
        ThumbnailFour.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailFive.Location = New Point(72 * Settings.MinScale, 917 * Settings.MinScale)
        ThumbnailFive.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailSix.Location = New Point(8 * Settings.MinScale, 917 * Settings.MinScale)
        ThumbnailSix.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        TotalLabel.Location = New Point(104 * Settings.MinScale, 1054 * Settings.MinScale)
        TotalLabel.Size = New Size(100 * Settings.MinScale, 76 * Settings.MinScale)
        TotalLabel.Font = BaseFont
        IconPicture.Location = New Point(136 * Settings.MinScale, 852 * Settings.MinScale)
        IconPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        BannerPicture.Location = New Point(72 * Settings.MinScale, 852 * Settings.MinScale)
        BannerPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        LogoPicture.Location = New Point(8 * Settings.MinScale, 852 * Settings.MinScale)
        LogoPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        AvatarPicture.Location = New Point(136 * Settings.MinScale, 785 * Settings.MinScale)
        AvatarPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        BadgePicture.Location = New Point(72 * Settings.MinScale, 785 * Settings.MinScale)
        BadgePicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        CoverPicture.Location = New Point(8 * Settings.MinScale, 785 * Settings.MinScale)
        CoverPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        FramePicture.Location = New Point(136 * Settings.MinScale, 720 * Settings.MinScale)
        FramePicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        EmblemPicture.Location = New Point(72 * Settings.MinScale, 720 * Settings.MinScale)
        EmblemPicture.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailPicture.Location = New Point(8 * Settings.MinScale, 720 * Settings.MinScale)
        ThumbnailPicture.Size = New Size(56 * Settings.MinScale, 55 * Settings.MinScale)

        SwatchPictureNine.Location = New Point(136 * Settings.MinScale, 653 * Settings.MinScale)
        SwatchPictureNine.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureTen.Location = New Point(72 * Settings.MinScale, 653 * Settings.MinScale)
        SwatchPictureTen.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureEleven.Location = New Point(8 * Settings.MinScale, 653 * Settings.MinScale)
        SwatchPictureEleven.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureSix.Location = New Point(136 * Settings.MinScale, 591 * Settings.MinScale)
        SwatchPictureSix.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureSeven.Location = New Point(72 * Settings.MinScale, 591 * Settings.MinScale)
        SwatchPictureSeven.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureEight.Location = New Point(8 * Settings.MinScale, 591 * Settings.MinScale)
        SwatchPictureEight.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureThree.Location = New Point(136 * Settings.MinScale, 528 * Settings.MinScale)
        SwatchPictureThree.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureFour.Location = New Point(72 * Settings.MinScale, 528 * Settings.MinScale)
        SwatchPictureFour.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureFive.Location = New Point(8 * Settings.MinScale, 528 * Settings.MinScale)
        SwatchPictureFive.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureOne.Location = New Point(136 * Settings.MinScale, 466 * Settings.MinScale)
        SwatchPictureOne.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        SwatchPictureTwo.Location = New Point(72 * Settings.MinScale, 466 * Settings.MinScale)
        SwatchPictureTwo.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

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

        ThumbnailBox28.Location = New Point(16 * Settings.MinScale, 256 * Settings.MinScale)
        ThumbnailBox28.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        ThumbnailBox26.Location = New Point(80 * Settings.MinScale, 256 * Settings.MinScale)
        ThumbnailBox26.Size = New Size(56 * Settings.MinScale, 56 * Settings.MinScale)

        GrayscaleCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        GrayscaleCheckBox.Location = New Point(240 * Settings.MinScale, 56 * Settings.MinScale)
        GrayscaleCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        FilterTextBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FilterTextBox.Location = New Point(232 * Settings.MinScale, 352 * Settings.MinScale)
        FilterTextBox.Size = New Size(168 * Settings.MinScale, 96 * Settings.MinScale)

        ClearButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ClearButton.Location = New Point(248 * Settings.MinScale, 280 * Settings.MinScale)
        ClearButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        EnableCheckBox2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox2.Location = New Point(240 * Settings.MinScale, 96 * Settings.MinScale)
        EnableCheckBox2.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        ApplyButton2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton2.Location = New Point(224 * Settings.MinScale, 64 * Settings.MinScale)
        ApplyButton2.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        PreviewPicture.Location = New Point(288 * Settings.MinScale, 312 * Settings.MinScale)
        PreviewPicture.Size = New Size(256 * Settings.MinScale, 256 * Settings.MinScale)

        ToolsContextMenu.Font = New Font("メイリオ", 20 * Settings.MaxScale * Settings.MinScale)
        ToolsContextMenu.Size = New Size(367 * Settings.MinScale, 310 * Settings.MinScale)
        HelpMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        UndoMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        RedoMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        PrintMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        ReloadMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        SelectAllMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        FindMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        ReplaceMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)
        GoToMenuItem.Size = New Size(366 * Settings.MinScale, 34 * Settings.MinScale)

        SecondaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SecondaryRadio.Location = New Point(32 * Settings.MinScale, 416 * Settings.MinScale)
        SecondaryRadio.Size = New Size(160 * Settings.MinScale, 30 * Settings.MinScale)

        TertiaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TertiaryRadio.Location = New Point(32 * Settings.MinScale, 384 * Settings.MinScale)
        TertiaryRadio.Size = New Size(166 * Settings.MinScale, 30 * Settings.MinScale)

        QuaternaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        QuaternaryRadio.Location = New Point(32 * Settings.MinScale, 352 * Settings.MinScale)
        QuaternaryRadio.Size = New Size(126 * Settings.MinScale, 30 * Settings.MinScale)

        ShowHintCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHintCheckBox.Location = New Point(24 * Settings.MinScale, 280 * Settings.MinScale)
        ShowHintCheckBox.Size = New Size(148 * Settings.MinScale, 31 * Settings.MinScale)

        ShowGridCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' y 536 places this row below SettingsTabs, which ends at 8 + 512 = 520. The row's bottom,
        ' 536 + 31 = 567, stays inside the 595-pixel base client height.
        ShowGridCheckBox.Location = New Point(728 * Settings.MinScale, 536 * Settings.MinScale)
        ShowGridCheckBox.Size = New Size(126 * Settings.MinScale, 31 * Settings.MinScale)

        LockCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LockCheckBox.Location = New Point(240 * Settings.MinScale, 136 * Settings.MinScale)
        LockCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        UndoButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        UndoButton.Location = New Point(248 * Settings.MinScale, 296 * Settings.MinScale)
        UndoButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        AutoSaveCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoSaveCheckBox.Location = New Point(32 * Settings.MinScale, 304 * Settings.MinScale)
        AutoSaveCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        DeleteButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DeleteButton.Location = New Point(248 * Settings.MinScale, 344 * Settings.MinScale)
        DeleteButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ConfirmCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ConfirmCheckBox.Location = New Point(24 * Settings.MinScale, 8 * Settings.MinScale)
        ConfirmCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        NotifyCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        NotifyCheckBox.Location = New Point(24 * Settings.MinScale, 128 * Settings.MinScale)
        NotifyCheckBox.Size = New Size(159 * Settings.MinScale, 31 * Settings.MinScale)

        ReminderCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ReminderCheckBox.Location = New Point(24 * Settings.MinScale, 48 * Settings.MinScale)
        ReminderCheckBox.Size = New Size(139 * Settings.MinScale, 31 * Settings.MinScale)

        ArchiveCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ArchiveCheckBox.Location = New Point(24 * Settings.MinScale, 88 * Settings.MinScale)
        ArchiveCheckBox.Size = New Size(166 * Settings.MinScale, 31 * Settings.MinScale)

        SubmitButton.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SubmitButton.Location = New Point(248 * Settings.MinScale, 232 * Settings.MinScale)
        SubmitButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ApplyButton3.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton3.Location = New Point(224 * Settings.MinScale, 120 * Settings.MinScale)
        ApplyButton3.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ZoomScrollBar.Location = New Point(32 * Settings.MinScale, 416 * Settings.MinScale)
        ZoomScrollBar.Size = New Size(176 * Settings.MinScale, 32 * Settings.MinScale)

        CancelButton3.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CancelButton3.Location = New Point(568 * Settings.MinScale, 528 * Settings.MinScale)
        CancelButton3.Size = New Size(120 * Settings.MinScale, 40 * Settings.MinScale)

        CloseButton2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CloseButton2.Location = New Point(224 * Settings.MinScale, 168 * Settings.MinScale)
        CloseButton2.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        WordWrapCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        WordWrapCheckBox.Location = New Point(240 * Settings.MinScale, 16 * Settings.MinScale)
        WordWrapCheckBox.Size = New Size(83 * Settings.MinScale, 30 * Settings.MinScale)

        ShowHiddenCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHiddenCheckBox.Location = New Point(320 * Settings.MinScale, 16 * Settings.MinScale)
        ShowHiddenCheckBox.Size = New Size(83 * Settings.MinScale, 30 * Settings.MinScale)

        LineNumbersCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LineNumbersCheckBox.Location = New Point(128 * Settings.MinScale, 344 * Settings.MinScale)
        LineNumbersCheckBox.Size = New Size(85 * Settings.MinScale, 31 * Settings.MinScale)

        SpellCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SpellCheckBox.Location = New Point(32 * Settings.MinScale, 344 * Settings.MinScale)
        SpellCheckBox.Size = New Size(85 * Settings.MinScale, 31 * Settings.MinScale)

        ConfirmCheckBox2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ConfirmCheckBox2.Location = New Point(24 * Settings.MinScale, 312 * Settings.MinScale)
        ConfirmCheckBox2.Size = New Size(152 * Settings.MinScale, 31 * Settings.MinScale)

        LogoImage.Location = New Point(440 * Settings.MinScale, 24 * Settings.MinScale)
        LogoImage.Size = New Size(120 * Settings.MinScale, 120 * Settings.MinScale)

        VolumeScrollBar.Location = New Point(280 * Settings.MinScale, 88 * Settings.MinScale)
        VolumeScrollBar.Size = New Size(104 * Settings.MinScale, 32 * Settings.MinScale)

        MuteCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MuteCheckBox.Location = New Point(24 * Settings.MinScale, 168 * Settings.MinScale)
        MuteCheckBox.Size = New Size(154 * Settings.MinScale, 31 * Settings.MinScale)

        OpacityScrollBar.Location = New Point(32 * Settings.MinScale, 90 * Settings.MinScale)
        OpacityScrollBar.Size = New Size(104 * Settings.MinScale, 32 * Settings.MinScale)

        TouchPanelCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TouchPanelCheckBox.Location = New Point(24 * Settings.MinScale, 216 * Settings.MinScale)
        TouchPanelCheckBox.Size = New Size(188 * Settings.MinScale, 31 * Settings.MinScale)

        ReadOnlyCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ReadOnlyCheckBox.Location = New Point(24 * Settings.MinScale, 352 * Settings.MinScale)
        ReadOnlyCheckBox.Size = New Size(153 * Settings.MinScale, 31 * Settings.MinScale)

        HelpButton2.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        HelpButton2.Location = New Point(224 * Settings.MinScale, 224 * Settings.MinScale)
        HelpButton2.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        RefreshButton2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        RefreshButton2.Location = New Point(264 * Settings.MinScale, 392 * Settings.MinScale)
        RefreshButton2.Size = New Size(104 * Settings.MinScale, 43 * Settings.MinScale)

        DeleteButton2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DeleteButton2.Location = New Point(144 * Settings.MinScale, 392 * Settings.MinScale)
        DeleteButton2.Size = New Size(104 * Settings.MinScale, 40 * Settings.MinScale)

        ExportButton3.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExportButton3.Location = New Point(24 * Settings.MinScale, 392 * Settings.MinScale)
        ExportButton3.Size = New Size(104 * Settings.MinScale, 40 * Settings.MinScale)

        AutoSaveCheckBox2.Font = New Font("MS UI Gothic", 20.25F * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoSaveCheckBox2.Location = New Point(864 * Settings.MinScale, 536 * Settings.MinScale)
        AutoSaveCheckBox2.Size = New Size(112 * Settings.MinScale, 31 * Settings.MinScale)

        ImportButton2.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ImportButton2.Location = New Point(232 * Settings.MinScale, 16 * Settings.MinScale)
        ImportButton2.Size = New Size(144 * Settings.MinScale, 48 * Settings.MinScale)

        ResetButton3.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetButton3.Location = New Point(232 * Settings.MinScale, 72 * Settings.MinScale)
        ResetButton3.Size = New Size(144 * Settings.MinScale, 48 * Settings.MinScale)

        SearchTextBox.Font = New Font("MS UI Gothic", 14 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchTextBox.Location = New Point(232 * Settings.MinScale, 392 * Settings.MinScale)
        SearchTextBox.Size = New Size(160 * Settings.MinScale, 64 * Settings.MinScale)

        EnableCheckBox3.Font = New Font("MS UI Gothic", 19 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox3.Location = New Point(152 * Settings.MinScale, 352 * Settings.MinScale)
        EnableCheckBox3.Size = New Size(57 * Settings.MinScale, 30 * Settings.MinScale)

        LauncherSettingsButton.Font = New Font("MS UI Gothic", 12 * Settings.MaxScale * Settings.MinScale, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        LauncherSettingsButton.Location = New Point(224 * Settings.MinScale, 272 * Settings.MinScale)
        LauncherSettingsButton.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        CaptionLabel.Location = New Point(16 * Settings.MinScale, 16 * Settings.MinScale)
        CaptionLabel.Size = New Size(392 * Settings.MinScale, 120 * Settings.MinScale)
        DetailLabel.Location = New Point(48 * Settings.MinScale, 40 * Settings.MinScale)
        DetailLabel.Size = New Size(272 * Settings.MinScale, 272 * Settings.MinScale)
        StatusLabel.Location = New Point(152 * Settings.MinScale, 264 * Settings.MinScale)
        StatusLabel.Size = New Size(72 * Settings.MinScale, 72 * Settings.MinScale)

        ' x 1032 lies beyond the 1008-pixel base client width, as does ButtonPanel at 1104. These
        ' positions only show within a parent wider than the form's client area, or one that
        ' scrolls.
        SelectButton.Location = New Point(1032 * Settings.MinScale, 208 * Settings.MinScale)
        SelectButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        SelectButton.Font = BaseFont

        CancelButton.Location = New Point(1032 * Settings.MinScale, 160 * Settings.MinScale)
        CancelButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        CancelButton.Font = BaseFont

        ContentPanel.Location = New Point(12 * Settings.MinScale, 10 * Settings.MinScale)
        ContentPanel.Size = New Size(396 * Settings.MinScale, 446 * Settings.MinScale)

        BrowseButton2.Font = New Font("MS UI Gothic", 20.25F * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        BrowseButton2.Location = New Point(224 * Settings.MinScale, 328 * Settings.MinScale)
        BrowseButton2.Size = New Size(144 * Settings.MinScale, 40 * Settings.MinScale)

        ModeRadioButton.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeRadioButton.Location = New Point(24 * Settings.MinScale, 96 * Settings.MinScale)
        ModeRadioButton.Size = New Size(14 * Settings.MinScale, 13 * Settings.MinScale)

        ContentPanel2.Location = New Point(16 * Settings.MinScale, 144 * Settings.MinScale)
        ContentPanel2.Size = New Size(392 * Settings.MinScale, 136 * Settings.MinScale)

        ValueLabel.Font = New Font("MS UI Gothic", 18 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ValueLabel.Location = New Point(8 * Settings.MinScale, 8 * Settings.MinScale)
        ValueLabel.Size = New Size(216 * Settings.MinScale, 120 * Settings.MinScale)

        CaptionLabel2.Location = New Point(16 * Settings.MinScale, 344 * Settings.MinScale)
        CaptionLabel2.Size = New Size(192 * Settings.MinScale, 112 * Settings.MinScale)
        NoteLabel.Location = New Point(80 * Settings.MinScale, 248 * Settings.MinScale)
        NoteLabel.Size = New Size(72 * Settings.MinScale, 72 * Settings.MinScale)

        CancelButton2.Location = New Point(1032 * Settings.MinScale, 112 * Settings.MinScale)
        CancelButton2.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        CancelButton2.Font = BaseFont

        TitleLabel2.Location = New Point(288 * Settings.MinScale, 8 * Settings.MinScale)
        TitleLabel2.Size = New Size(87 * Settings.MinScale, 12 * Settings.MinScale)
        TitleLabel2.Font = BaseFont

        SubtitleLabel.Location = New Point(288 * Settings.MinScale, 296 * Settings.MinScale)
        SubtitleLabel.Size = New Size(99 * Settings.MinScale, 12 * Settings.MinScale)
        SubtitleLabel.Font = BaseFont

        HintLabel.Location = New Point(16 * Settings.MinScale, 576 * Settings.MinScale)
        HintLabel.Size = New Size(157 * Settings.MinScale, 12 * Settings.MinScale)
        HintLabel.Font = BaseFont

        SaveButton.Location = New Point(1032 * Settings.MinScale, 64 * Settings.MinScale)
        SaveButton.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        SaveButton.Font = BaseFont

        ResetButton2.Location = New Point(1032 * Settings.MinScale, 16 * Settings.MinScale)
        ResetButton2.Size = New Size(64 * Settings.MinScale, 40 * Settings.MinScale)
        ResetButton2.Font = BaseFont

        StatusLabel2.Font = New Font("MS UI Gothic", 30 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        StatusLabel2.Location = New Point(152 * Settings.MinScale, 264 * Settings.MinScale)
        StatusLabel2.Size = New Size(256 * Settings.MinScale, 64 * Settings.MinScale)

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

        ErrorLabel.Location = New Point(16 * Settings.MinScale, 704 * Settings.MinScale)
        ErrorLabel.Size = New Size(149 * Settings.MinScale, 12 * Settings.MinScale)
        ErrorLabel.Font = BaseFont

        RedoButton.Location = New Point(272 * Settings.MinScale, 704 * Settings.MinScale)
        RedoButton.Size = New Size(72 * Settings.MinScale, 32 * Settings.MinScale)
        RedoButton.Font = BaseFont

        CountLabel.Location = New Point(16 * Settings.MinScale, 288 * Settings.MinScale)
        CountLabel.Size = New Size(392 * Settings.MinScale, 176 * Settings.MinScale)

        ScoreLabel.Location = New Point(216 * Settings.MinScale, 704 * Settings.MinScale)
        ScoreLabel.Size = New Size(38 * Settings.MinScale, 12 * Settings.MinScale)
        ScoreLabel.Font = BaseFont

        TitleLabel3.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TitleLabel3.Location = New Point(24 * Settings.MinScale, 384 * Settings.MinScale)
        TitleLabel3.Size = New Size(192 * Settings.MinScale, 72 * Settings.MinScale)

        SettingsTabs.Font = New Font("MS UI Gothic", 20 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' 560 + 432 = 992, which leaves a 16-pixel right margin inside the 1008-pixel width. This
        ' matches the 16-pixel left margin of the picture boxes.
        SettingsTabs.Location = New Point(560 * Settings.MinScale, 8 * Settings.MinScale)
        SettingsTabs.Size = New Size(432 * Settings.MinScale, 512 * Settings.MinScale)

        ' Each of the three tab pages is set to 424 x 471 at (4, 37). 4 + 424 + 4 = 432 and 37 +
        ' 471 + 4 = 512, the SettingsTabs size, leaving a 37-pixel strip for the tab headers.
        ' Change these numbers together with SettingsTabs and with each other.
        ThemeTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        ThemeTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        ThemeTab.Font = BaseFont

        StatusLabel3.Location = New Point(24 * Settings.MinScale, 16 * Settings.MinScale)
        StatusLabel3.Size = New Size(184 * Settings.MinScale, 64 * Settings.MinScale)

        HintLabel2.Font = New Font("MS UI Gothic", 15 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        HintLabel2.Location = New Point(24 * Settings.MinScale, 80 * Settings.MinScale)
        HintLabel2.Size = New Size(368 * Settings.MinScale, 48 * Settings.MinScale)

        GeneralTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        GeneralTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        GeneralTab.Font = BaseFont

        SearchLabel.Font = New Font("MS UI Gothic", 11 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchLabel.Location = New Point(10 * Settings.MinScale, 324 * Settings.MinScale)
        SearchLabel.Size = New Size(48 * Settings.MinScale, 15 * Settings.MinScale)

        FooterLabel2.Font = New Font("MS UI Gothic", 11 * Settings.MaxScale * Settings.MinScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FooterLabel2.Location = New Point(248 * Settings.MinScale, 320 * Settings.MinScale)
        FooterLabel2.Size = New Size(50 * Settings.MinScale, 15 * Settings.MinScale)

        ValueLabel2.Location = New Point(232 * Settings.MinScale, 8 * Settings.MinScale)
        ValueLabel2.Size = New Size(176 * Settings.MinScale, 336 * Settings.MinScale)

        UnitLabel.Location = New Point(10 * Settings.MinScale, 184 * Settings.MinScale)
        UnitLabel.Size = New Size(212 * Settings.MinScale, 140 * Settings.MinScale)

        AdvancedTab.Location = New Point(4 * Settings.MinScale, 37 * Settings.MinScale)
        AdvancedTab.Size = New Size(424 * Settings.MinScale, 471 * Settings.MinScale)
        AdvancedTab.Font = BaseFont

        NoteLabel2.Location = New Point(16 * Settings.MinScale, 576 * Settings.MinScale)
        ' 976 = 1008 - 16 - 16, so this label spans the client width with 16-pixel margins at any
        ' scale, apart from rounding.
        NoteLabel2.Size = New Size(976 * Settings.MinScale, 23 * Settings.MinScale)
        NoteLabel2.Font = BaseFont

        ' The flag is only cleared on normal completion. There is no Try/Finally, so an exception
        ' anywhere above leaves it True, and every later call returns without doing anything.
        _isRescaling = False
    End Sub
End Class
End Namespace
