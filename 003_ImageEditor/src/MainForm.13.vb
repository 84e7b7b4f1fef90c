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
        ' _fontItalic is the busy flag. Setting ClientSize and control bounds raises Resize and
        ' Layout events synchronously. A handler that calls back in here returns at once instead
        ' of starting a nested pass over the same controls.
        If _fontItalic Then Exit Sub
        ' Set before the first control is touched, so the guard already holds when the first
        ' Resize or Layout event fires.
        _fontItalic = True

        '画面の大きさを決める
        Me.ClientSize = New Size(1008 * Settings.LayoutScale, 595 * Settings.LayoutScale)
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
        MainImageBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        ' A family name that is not installed does not throw; the Font falls back to a default
        ' family. Item heights below scale by LayoutScale alone, while this font also scales by
        ' FontScale, so raising FontScale enlarges the text inside an item whose height does not
        ' change.
        TreeContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ViewMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        FileMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        EditMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        PreviewMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        GridMenuItem.Size = New Size(246 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        PreviewImageBox.Location = New Point(16 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        PreviewImageBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        ' Each item is one pixel narrower than its menu at base scale (386 inside 387).
        ' ToolsContextMenu follows the same rule (366 inside 367).
        ListContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ' The height of 310 is nine 34-pixel items plus 4. EditContextMenu's 140 is four items
        ' plus 4, and ToolsContextMenu's 310 is again nine items plus 4. Adding or removing items
        ' means changing the menu height to match.
        ListContextMenu.Size = New Size(387 * Settings.LayoutScale, 310 * Settings.LayoutScale)
        ZoomMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        StatusBarMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ToolBarMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        SideBarMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ClearMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        SortMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        OpenMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        SaveMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ExitMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        InfoLabel.Location = New Point(24 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        InfoLabel.Size = New Size(51 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        InfoLabel.Font = BaseFont
        TitleLabel.Location = New Point(16 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        TitleLabel.Size = New Size(87 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        TitleLabel.Font = BaseFont

        'コントロールの位置とサイズを決める
        DropButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DropButton.Location = New Point(32 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        DropButton.Size = New Size(168 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ' Every control built on this pattern passes GraphicsUnit.Point and the same GDI character
        ' set argument. The computed size is therefore in points, and only the base size differs
        ' between controls.
        ApplyButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton.Location = New Point(224 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        ApplyButton.Size = New Size(168 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ModeOneRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeOneRadio.Location = New Point(16 * Settings.LayoutScale, 32 * Settings.LayoutScale)
        ModeOneRadio.Size = New Size(205 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ModeTwoRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeTwoRadio.Location = New Point(16 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        ModeTwoRadio.Size = New Size(174 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        EnableCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox.Location = New Point(24 * Settings.LayoutScale, 248 * Settings.LayoutScale)
        EnableCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        PrimaryRadio.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        PrimaryRadio.Location = New Point(16 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        PrimaryRadio.Size = New Size(162 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ' Thumbnail cells sit 64 pixels apart: 56 wide plus an 8-pixel gap. Here that gives x 16,
        ' 80, 144; in the larger grid below it gives x 8, 72, 136.
        ThumbnailBox1.Location = New Point(16 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        ThumbnailBox1.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox2.Location = New Point(80 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        ThumbnailBox2.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox3.Location = New Point(144 * Settings.LayoutScale, 192 * Settings.LayoutScale)
        ThumbnailBox3.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox4.Location = New Point(144 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        ThumbnailBox4.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        HoverPictureBox.Location = New Point(288 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        HoverPictureBox.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        EditContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        EditContextMenu.Size = New Size(387 * Settings.LayoutScale, 140 * Settings.LayoutScale)
        CopyMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ShowRulerMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ShowToolbarMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        PasteMenuItem.Size = New Size(386 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        ResetButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetButton.Location = New Point(224 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        ResetButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ExportButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExportButton.Location = New Point(248 * Settings.LayoutScale, 184 * Settings.LayoutScale)
        ExportButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ScrollPanel.Location = New Point(8 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ScrollPanel.Size = New Size(216 * Settings.LayoutScale, 176 * Settings.LayoutScale)

        ' Locations are relative to each control's parent, not the form. This grid reaches y 983 +
        ' 56 = 1039, well past the 595-pixel base client height. These cells are only visible
        ' inside a parent at least that tall, or one that scrolls. The rows are assigned in no
        ' particular order; each control's bounds depend only on its own constants.
        ThumbnailOne.Location = New Point(136 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        ThumbnailOne.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailTwo.Location = New Point(72 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        ThumbnailTwo.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailThree.Location = New Point(8 * Settings.LayoutScale, 983 * Settings.LayoutScale)
        ThumbnailThree.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailFour.Location = New Point(136 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        ThumbnailFour.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailFive.Location = New Point(72 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        ThumbnailFive.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailSix.Location = New Point(8 * Settings.LayoutScale, 917 * Settings.LayoutScale)
        ThumbnailSix.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        TotalLabel.Location = New Point(104 * Settings.LayoutScale, 1054 * Settings.LayoutScale)
        TotalLabel.Size = New Size(100 * Settings.LayoutScale, 76 * Settings.LayoutScale)
        TotalLabel.Font = BaseFont
        IconPicture.Location = New Point(136 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        IconPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        BannerPicture.Location = New Point(72 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        BannerPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        LogoPicture.Location = New Point(8 * Settings.LayoutScale, 852 * Settings.LayoutScale)
        LogoPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        AvatarPicture.Location = New Point(136 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        AvatarPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        BadgePicture.Location = New Point(72 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        BadgePicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        CoverPicture.Location = New Point(8 * Settings.LayoutScale, 785 * Settings.LayoutScale)
        CoverPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        FramePicture.Location = New Point(136 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        FramePicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        EmblemPicture.Location = New Point(72 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        EmblemPicture.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailPicture.Location = New Point(8 * Settings.LayoutScale, 720 * Settings.LayoutScale)
        ThumbnailPicture.Size = New Size(56 * Settings.LayoutScale, 55 * Settings.LayoutScale)

        SwatchPictureNine.Location = New Point(136 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        SwatchPictureNine.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureTen.Location = New Point(72 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        SwatchPictureTen.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureEleven.Location = New Point(8 * Settings.LayoutScale, 653 * Settings.LayoutScale)
        SwatchPictureEleven.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureSix.Location = New Point(136 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        SwatchPictureSix.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureSeven.Location = New Point(72 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        SwatchPictureSeven.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureEight.Location = New Point(8 * Settings.LayoutScale, 591 * Settings.LayoutScale)
        SwatchPictureEight.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureThree.Location = New Point(136 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        SwatchPictureThree.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureFour.Location = New Point(72 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        SwatchPictureFour.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureFive.Location = New Point(8 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        SwatchPictureFive.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureOne.Location = New Point(136 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        SwatchPictureOne.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        SwatchPictureTwo.Location = New Point(72 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        SwatchPictureTwo.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox27.Location = New Point(8 * Settings.LayoutScale, 466 * Settings.LayoutScale)
        ThumbnailBox27.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox15.Location = New Point(136 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        ThumbnailBox15.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox16.Location = New Point(72 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        ThumbnailBox16.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox17.Location = New Point(8 * Settings.LayoutScale, 400 * Settings.LayoutScale)
        ThumbnailBox17.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox18.Location = New Point(136 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        ThumbnailBox18.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox19.Location = New Point(72 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        ThumbnailBox19.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox7.Location = New Point(136 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        ThumbnailBox7.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox20.Location = New Point(8 * Settings.LayoutScale, 332 * Settings.LayoutScale)
        ThumbnailBox20.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox21.Location = New Point(136 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        ThumbnailBox21.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox22.Location = New Point(72 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        ThumbnailBox22.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox23.Location = New Point(8 * Settings.LayoutScale, 268 * Settings.LayoutScale)
        ThumbnailBox23.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox24.Location = New Point(136 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        ThumbnailBox24.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox6.Location = New Point(72 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        ThumbnailBox6.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox25.Location = New Point(72 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        ThumbnailBox25.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox5.Location = New Point(8 * Settings.LayoutScale, 9 * Settings.LayoutScale)
        ThumbnailBox5.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox9.Location = New Point(8 * Settings.LayoutScale, 204 * Settings.LayoutScale)
        ThumbnailBox9.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox10.Location = New Point(136 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        ThumbnailBox10.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox11.Location = New Point(72 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        ThumbnailBox11.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox12.Location = New Point(8 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        ThumbnailBox12.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox13.Location = New Point(136 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        ThumbnailBox13.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox14.Location = New Point(72 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        ThumbnailBox14.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox8.Location = New Point(8 * Settings.LayoutScale, 73 * Settings.LayoutScale)
        ThumbnailBox8.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox28.Location = New Point(16 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        ThumbnailBox28.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        ThumbnailBox26.Location = New Point(80 * Settings.LayoutScale, 256 * Settings.LayoutScale)
        ThumbnailBox26.Size = New Size(56 * Settings.LayoutScale, 56 * Settings.LayoutScale)

        GrayscaleCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        GrayscaleCheckBox.Location = New Point(240 * Settings.LayoutScale, 56 * Settings.LayoutScale)
        GrayscaleCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        FilterTextBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FilterTextBox.Location = New Point(232 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        FilterTextBox.Size = New Size(168 * Settings.LayoutScale, 96 * Settings.LayoutScale)

        ClearButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ClearButton.Location = New Point(248 * Settings.LayoutScale, 280 * Settings.LayoutScale)
        ClearButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        EnableCheckBox2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox2.Location = New Point(240 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        EnableCheckBox2.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ApplyButton2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton2.Location = New Point(224 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        ApplyButton2.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        PreviewPicture.Location = New Point(288 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        PreviewPicture.Size = New Size(256 * Settings.LayoutScale, 256 * Settings.LayoutScale)

        ToolsContextMenu.Font = New Font("メイリオ", 20 * Settings.FontScale * Settings.LayoutScale)
        ToolsContextMenu.Size = New Size(367 * Settings.LayoutScale, 310 * Settings.LayoutScale)
        HelpMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        UndoMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        RedoMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        PrintMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ReloadMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        SelectAllMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        FindMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        ReplaceMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)
        GoToMenuItem.Size = New Size(366 * Settings.LayoutScale, 34 * Settings.LayoutScale)

        SecondaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SecondaryRadio.Location = New Point(32 * Settings.LayoutScale, 416 * Settings.LayoutScale)
        SecondaryRadio.Size = New Size(160 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        TertiaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TertiaryRadio.Location = New Point(32 * Settings.LayoutScale, 384 * Settings.LayoutScale)
        TertiaryRadio.Size = New Size(166 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        QuaternaryRadio.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        QuaternaryRadio.Location = New Point(32 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        QuaternaryRadio.Size = New Size(126 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        ShowHintCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHintCheckBox.Location = New Point(24 * Settings.LayoutScale, 280 * Settings.LayoutScale)
        ShowHintCheckBox.Size = New Size(148 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ShowGridCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' y 536 places this row below SettingsTabs, which ends at 8 + 512 = 520. The row's bottom,
        ' 536 + 31 = 567, stays inside the 595-pixel base client height.
        ShowGridCheckBox.Location = New Point(728 * Settings.LayoutScale, 536 * Settings.LayoutScale)
        ShowGridCheckBox.Size = New Size(126 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        LockCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LockCheckBox.Location = New Point(240 * Settings.LayoutScale, 136 * Settings.LayoutScale)
        LockCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        UndoButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        UndoButton.Location = New Point(248 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        UndoButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        AutoSaveCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoSaveCheckBox.Location = New Point(32 * Settings.LayoutScale, 304 * Settings.LayoutScale)
        AutoSaveCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        DeleteButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DeleteButton.Location = New Point(248 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        DeleteButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ConfirmCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ConfirmCheckBox.Location = New Point(24 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ConfirmCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        NotifyCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        NotifyCheckBox.Location = New Point(24 * Settings.LayoutScale, 128 * Settings.LayoutScale)
        NotifyCheckBox.Size = New Size(159 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ReminderCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ReminderCheckBox.Location = New Point(24 * Settings.LayoutScale, 48 * Settings.LayoutScale)
        ReminderCheckBox.Size = New Size(139 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ArchiveCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ArchiveCheckBox.Location = New Point(24 * Settings.LayoutScale, 88 * Settings.LayoutScale)
        ArchiveCheckBox.Size = New Size(166 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        SubmitButton.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SubmitButton.Location = New Point(248 * Settings.LayoutScale, 232 * Settings.LayoutScale)
        SubmitButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ApplyButton3.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ApplyButton3.Location = New Point(224 * Settings.LayoutScale, 120 * Settings.LayoutScale)
        ApplyButton3.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ZoomScrollBar.Location = New Point(32 * Settings.LayoutScale, 416 * Settings.LayoutScale)
        ZoomScrollBar.Size = New Size(176 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        CancelButton3.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CancelButton3.Location = New Point(568 * Settings.LayoutScale, 528 * Settings.LayoutScale)
        CancelButton3.Size = New Size(120 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        CloseButton2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        CloseButton2.Location = New Point(224 * Settings.LayoutScale, 168 * Settings.LayoutScale)
        CloseButton2.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        WordWrapCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        WordWrapCheckBox.Location = New Point(240 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        WordWrapCheckBox.Size = New Size(83 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        ShowHiddenCheckBox.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ShowHiddenCheckBox.Location = New Point(320 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        ShowHiddenCheckBox.Size = New Size(83 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        LineNumbersCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LineNumbersCheckBox.Location = New Point(128 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        LineNumbersCheckBox.Size = New Size(85 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        SpellCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SpellCheckBox.Location = New Point(32 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        SpellCheckBox.Size = New Size(85 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ConfirmCheckBox2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ConfirmCheckBox2.Location = New Point(24 * Settings.LayoutScale, 312 * Settings.LayoutScale)
        ConfirmCheckBox2.Size = New Size(152 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        LogoImage.Location = New Point(440 * Settings.LayoutScale, 24 * Settings.LayoutScale)
        LogoImage.Size = New Size(120 * Settings.LayoutScale, 120 * Settings.LayoutScale)

        VolumeScrollBar.Location = New Point(280 * Settings.LayoutScale, 88 * Settings.LayoutScale)
        VolumeScrollBar.Size = New Size(104 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        MuteCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        MuteCheckBox.Location = New Point(24 * Settings.LayoutScale, 168 * Settings.LayoutScale)
        MuteCheckBox.Size = New Size(154 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        OpacityScrollBar.Location = New Point(32 * Settings.LayoutScale, 90 * Settings.LayoutScale)
        OpacityScrollBar.Size = New Size(104 * Settings.LayoutScale, 32 * Settings.LayoutScale)

        TouchPanelCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TouchPanelCheckBox.Location = New Point(24 * Settings.LayoutScale, 216 * Settings.LayoutScale)
        TouchPanelCheckBox.Size = New Size(188 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ReadOnlyCheckBox.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ReadOnlyCheckBox.Location = New Point(24 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        ReadOnlyCheckBox.Size = New Size(153 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        HelpButton2.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        HelpButton2.Location = New Point(224 * Settings.LayoutScale, 224 * Settings.LayoutScale)
        HelpButton2.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        RefreshButton2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        RefreshButton2.Location = New Point(264 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        RefreshButton2.Size = New Size(104 * Settings.LayoutScale, 43 * Settings.LayoutScale)

        DeleteButton2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        DeleteButton2.Location = New Point(144 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        DeleteButton2.Size = New Size(104 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ExportButton3.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ExportButton3.Location = New Point(24 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        ExportButton3.Size = New Size(104 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        AutoSaveCheckBox2.Font = New Font("MS UI Gothic", 20.25F * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        AutoSaveCheckBox2.Location = New Point(864 * Settings.LayoutScale, 536 * Settings.LayoutScale)
        AutoSaveCheckBox2.Size = New Size(112 * Settings.LayoutScale, 31 * Settings.LayoutScale)

        ImportButton2.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ImportButton2.Location = New Point(232 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        ImportButton2.Size = New Size(144 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        ResetButton3.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ResetButton3.Location = New Point(232 * Settings.LayoutScale, 72 * Settings.LayoutScale)
        ResetButton3.Size = New Size(144 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        SearchTextBox.Font = New Font("MS UI Gothic", 14 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchTextBox.Location = New Point(232 * Settings.LayoutScale, 392 * Settings.LayoutScale)
        SearchTextBox.Size = New Size(160 * Settings.LayoutScale, 64 * Settings.LayoutScale)

        EnableCheckBox3.Font = New Font("MS UI Gothic", 19 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        EnableCheckBox3.Location = New Point(152 * Settings.LayoutScale, 352 * Settings.LayoutScale)
        EnableCheckBox3.Size = New Size(57 * Settings.LayoutScale, 30 * Settings.LayoutScale)

        LauncherSettingsButton.Font = New Font("MS UI Gothic", 12 * Settings.FontScale * Settings.LayoutScale, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        LauncherSettingsButton.Location = New Point(224 * Settings.LayoutScale, 272 * Settings.LayoutScale)
        LauncherSettingsButton.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        CaptionLabel.Location = New Point(16 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        CaptionLabel.Size = New Size(392 * Settings.LayoutScale, 120 * Settings.LayoutScale)
        DetailLabel.Location = New Point(48 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        DetailLabel.Size = New Size(272 * Settings.LayoutScale, 272 * Settings.LayoutScale)
        StatusLabel.Location = New Point(152 * Settings.LayoutScale, 264 * Settings.LayoutScale)
        StatusLabel.Size = New Size(72 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        ' x 1032 lies beyond the 1008-pixel base client width, as does ButtonPanel at 1104. These
        ' positions only show within a parent wider than the form's client area, or one that
        ' scrolls.
        SelectButton.Location = New Point(1032 * Settings.LayoutScale, 208 * Settings.LayoutScale)
        SelectButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        SelectButton.Font = BaseFont

        CancelButton.Location = New Point(1032 * Settings.LayoutScale, 160 * Settings.LayoutScale)
        CancelButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        CancelButton.Font = BaseFont

        ContentPanel.Location = New Point(12 * Settings.LayoutScale, 10 * Settings.LayoutScale)
        ContentPanel.Size = New Size(396 * Settings.LayoutScale, 446 * Settings.LayoutScale)

        BrowseButton2.Font = New Font("MS UI Gothic", 20.25F * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        BrowseButton2.Location = New Point(224 * Settings.LayoutScale, 328 * Settings.LayoutScale)
        BrowseButton2.Size = New Size(144 * Settings.LayoutScale, 40 * Settings.LayoutScale)

        ModeRadioButton.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ModeRadioButton.Location = New Point(24 * Settings.LayoutScale, 96 * Settings.LayoutScale)
        ModeRadioButton.Size = New Size(14 * Settings.LayoutScale, 13 * Settings.LayoutScale)

        ContentPanel2.Location = New Point(16 * Settings.LayoutScale, 144 * Settings.LayoutScale)
        ContentPanel2.Size = New Size(392 * Settings.LayoutScale, 136 * Settings.LayoutScale)

        ValueLabel.Font = New Font("MS UI Gothic", 18 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ValueLabel.Location = New Point(8 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ValueLabel.Size = New Size(216 * Settings.LayoutScale, 120 * Settings.LayoutScale)

        CaptionLabel2.Location = New Point(16 * Settings.LayoutScale, 344 * Settings.LayoutScale)
        CaptionLabel2.Size = New Size(192 * Settings.LayoutScale, 112 * Settings.LayoutScale)
        NoteLabel.Location = New Point(80 * Settings.LayoutScale, 248 * Settings.LayoutScale)
        NoteLabel.Size = New Size(72 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        CancelButton2.Location = New Point(1032 * Settings.LayoutScale, 112 * Settings.LayoutScale)
        CancelButton2.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        CancelButton2.Font = BaseFont

        TitleLabel2.Location = New Point(288 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        TitleLabel2.Size = New Size(87 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        TitleLabel2.Font = BaseFont

        SubtitleLabel.Location = New Point(288 * Settings.LayoutScale, 296 * Settings.LayoutScale)
        SubtitleLabel.Size = New Size(99 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        SubtitleLabel.Font = BaseFont

        HintLabel.Location = New Point(16 * Settings.LayoutScale, 576 * Settings.LayoutScale)
        HintLabel.Size = New Size(157 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        HintLabel.Font = BaseFont

        SaveButton.Location = New Point(1032 * Settings.LayoutScale, 64 * Settings.LayoutScale)
        SaveButton.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        SaveButton.Font = BaseFont

        ResetButton2.Location = New Point(1032 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        ResetButton2.Size = New Size(64 * Settings.LayoutScale, 40 * Settings.LayoutScale)
        ResetButton2.Font = BaseFont

        StatusLabel2.Font = New Font("MS UI Gothic", 30 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        StatusLabel2.Location = New Point(152 * Settings.LayoutScale, 264 * Settings.LayoutScale)
        StatusLabel2.Size = New Size(256 * Settings.LayoutScale, 64 * Settings.LayoutScale)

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

        InfoLabel2.Location = New Point(26 * Settings.LayoutScale, 418 * Settings.LayoutScale)
        InfoLabel2.Size = New Size(70 * Settings.LayoutScale, 48 * Settings.LayoutScale)
        InfoLabel2.Font = BaseFont

        ButtonPanel.Location = New Point(1104 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ButtonPanel.Size = New Size(112 * Settings.LayoutScale, 472 * Settings.LayoutScale)

        ErrorLabel.Location = New Point(16 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        ErrorLabel.Size = New Size(149 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        ErrorLabel.Font = BaseFont

        RedoButton.Location = New Point(272 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        RedoButton.Size = New Size(72 * Settings.LayoutScale, 32 * Settings.LayoutScale)
        RedoButton.Font = BaseFont

        CountLabel.Location = New Point(16 * Settings.LayoutScale, 288 * Settings.LayoutScale)
        CountLabel.Size = New Size(392 * Settings.LayoutScale, 176 * Settings.LayoutScale)

        ScoreLabel.Location = New Point(216 * Settings.LayoutScale, 704 * Settings.LayoutScale)
        ScoreLabel.Size = New Size(38 * Settings.LayoutScale, 12 * Settings.LayoutScale)
        ScoreLabel.Font = BaseFont

        TitleLabel3.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        TitleLabel3.Location = New Point(24 * Settings.LayoutScale, 384 * Settings.LayoutScale)
        TitleLabel3.Size = New Size(192 * Settings.LayoutScale, 72 * Settings.LayoutScale)

        SettingsTabs.Font = New Font("MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        ' 560 + 432 = 992, which leaves a 16-pixel right margin inside the 1008-pixel width. This
        ' matches the 16-pixel left margin of the picture boxes.
        SettingsTabs.Location = New Point(560 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        SettingsTabs.Size = New Size(432 * Settings.LayoutScale, 512 * Settings.LayoutScale)

        ' Each of the three tab pages is set to 424 x 471 at (4, 37). 4 + 424 + 4 = 432 and 37 +
        ' 471 + 4 = 512, the SettingsTabs size, leaving a 37-pixel strip for the tab headers.
        ' Change these numbers together with SettingsTabs and with each other.
        ThemeTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        ThemeTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        ThemeTab.Font = BaseFont

        StatusLabel3.Location = New Point(24 * Settings.LayoutScale, 16 * Settings.LayoutScale)
        StatusLabel3.Size = New Size(184 * Settings.LayoutScale, 64 * Settings.LayoutScale)

        HintLabel2.Font = New Font("MS UI Gothic", 15 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        HintLabel2.Location = New Point(24 * Settings.LayoutScale, 80 * Settings.LayoutScale)
        HintLabel2.Size = New Size(368 * Settings.LayoutScale, 48 * Settings.LayoutScale)

        GeneralTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        GeneralTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        GeneralTab.Font = BaseFont

        SearchLabel.Font = New Font("MS UI Gothic", 11 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        SearchLabel.Location = New Point(10 * Settings.LayoutScale, 324 * Settings.LayoutScale)
        SearchLabel.Size = New Size(48 * Settings.LayoutScale, 15 * Settings.LayoutScale)

        FooterLabel2.Font = New Font("MS UI Gothic", 11 * Settings.FontScale * Settings.LayoutScale, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        FooterLabel2.Location = New Point(248 * Settings.LayoutScale, 320 * Settings.LayoutScale)
        FooterLabel2.Size = New Size(50 * Settings.LayoutScale, 15 * Settings.LayoutScale)

        ValueLabel2.Location = New Point(232 * Settings.LayoutScale, 8 * Settings.LayoutScale)
        ValueLabel2.Size = New Size(176 * Settings.LayoutScale, 336 * Settings.LayoutScale)

        UnitLabel.Location = New Point(10 * Settings.LayoutScale, 184 * Settings.LayoutScale)
        UnitLabel.Size = New Size(212 * Settings.LayoutScale, 140 * Settings.LayoutScale)

        AdvancedTab.Location = New Point(4 * Settings.LayoutScale, 37 * Settings.LayoutScale)
        AdvancedTab.Size = New Size(424 * Settings.LayoutScale, 471 * Settings.LayoutScale)
        AdvancedTab.Font = BaseFont

        NoteLabel2.Location = New Point(16 * Settings.LayoutScale, 576 * Settings.LayoutScale)
        ' 976 = 1008 - 16 - 16, so this label spans the client width with 16-pixel margins at any
        ' scale, apart from rounding.
        NoteLabel2.Size = New Size(976 * Settings.LayoutScale, 23 * Settings.LayoutScale)
        NoteLabel2.Font = BaseFont

        ' The flag is only cleared on normal completion. There is no Try/Finally, so an exception
        ' anywhere above leaves it True, and every later call returns without doing anything.
        _fontItalic = False
    End Sub
End Class
End Namespace
