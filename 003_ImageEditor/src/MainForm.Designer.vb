Namespace ImageEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents _originalImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents _maskOverlayBox As System.Windows.Forms.PictureBox
    Friend WithEvents _originalLabel As System.Windows.Forms.Label
    Friend WithEvents _displayLabel As System.Windows.Forms.Label
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _loadButton As System.Windows.Forms.Button
    Friend WithEvents _filePositionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _desktopRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _readWriteFrameLabel As System.Windows.Forms.Label
    Friend WithEvents _autoTimer As System.Windows.Forms.Timer
    Friend WithEvents _itimatuCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _tenmetuLabel As System.Windows.Forms.Label
    Friend WithEvents _cgThumbnail1 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail2 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail3 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail4 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail5 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail6 As System.Windows.Forms.PictureBox
    Friend WithEvents _chooseCgLabel As System.Windows.Forms.Label
    Friend WithEvents _cropButton As System.Windows.Forms.Button
    Friend WithEvents _croppedImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents _rangeButton As System.Windows.Forms.Button
    Friend WithEvents _fullSizeButton As System.Windows.Forms.Button
    Friend WithEvents _cgThumbnail7 As System.Windows.Forms.PictureBox
    Friend WithEvents _maskReadButton As System.Windows.Forms.Button
    Friend WithEvents _openMaskDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents _cgThumbnail8 As System.Windows.Forms.PictureBox
    Friend WithEvents _listPanel As System.Windows.Forms.Panel
    Friend WithEvents _cgThumbnail14 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail13 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail12 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail11 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail10 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail9 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail25 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail24 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail23 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail22 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail21 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail20 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail19 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail18 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail17 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail16 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail15 As System.Windows.Forms.PictureBox
    Friend WithEvents _textImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail26 As System.Windows.Forms.PictureBox
    Friend WithEvents _flipCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _basePreviewBox As System.Windows.Forms.PictureBox
    Friend WithEvents _messageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _fontButton As System.Windows.Forms.Button
    Friend WithEvents _fontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents _secondaryPanel As System.Windows.Forms.Panel
    Friend WithEvents _dedicatedFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _selectAllButton As System.Windows.Forms.Button
    Friend WithEvents _resultLabel As System.Windows.Forms.Label
    Friend WithEvents _lastLabel As System.Windows.Forms.Label
    Friend WithEvents _finalImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents _zoomInButton As System.Windows.Forms.Button
    Friend WithEvents _cgThumbnail28 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail27 As System.Windows.Forms.PictureBox
    Friend WithEvents _folderLabel As System.Windows.Forms.Label
    Friend WithEvents _mirrorCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _jyouzanRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _normalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _blackWhiteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _cgThumbnail31 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail30 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail29 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail34 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail33 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail32 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail37 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail36 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail35 As System.Windows.Forms.PictureBox
    Friend WithEvents _fileNameLabel As System.Windows.Forms.Label
    Friend WithEvents _roughCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _naviCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _shrinkButton As System.Windows.Forms.Button
    Friend WithEvents _actionButton1 As System.Windows.Forms.Button
    Friend WithEvents _textBlinkLabel As System.Windows.Forms.Label
    Friend WithEvents _perfectMatchCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _autoRunLabel As System.Windows.Forms.Label
    Friend WithEvents _actionButton2 As System.Windows.Forms.Button
    Friend WithEvents _actionButton3 As System.Windows.Forms.Button
    Friend WithEvents _actionButton4 As System.Windows.Forms.Button
    Friend WithEvents _actionButton5 As System.Windows.Forms.Button
    Friend WithEvents _actionButton6 As System.Windows.Forms.Button
    Friend WithEvents _actionButton7 As System.Windows.Forms.Button
    Friend WithEvents _infoLabel3 As System.Windows.Forms.Label
    Friend WithEvents _infoLabel4 As System.Windows.Forms.Label
    Friend WithEvents _infoLabel5 As System.Windows.Forms.Label
    Friend WithEvents _infoLabel6 As System.Windows.Forms.Label
    Friend WithEvents _infoLabel7 As System.Windows.Forms.Label
    Friend WithEvents _actionButton8 As System.Windows.Forms.Button
    Friend WithEvents _infoLabel8 As System.Windows.Forms.Label
    Friend WithEvents _spacerPanel As System.Windows.Forms.Panel
    Friend WithEvents _dummyLabel As System.Windows.Forms.Label
    Friend WithEvents _textButton As System.Windows.Forms.Button
    Friend WithEvents _actionButton9 As System.Windows.Forms.Button
    Friend WithEvents _textInsertCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _centerButton As System.Windows.Forms.Button
    Friend WithEvents _textFrameLabel As System.Windows.Forms.Label
    Friend WithEvents _cgThumbnail38 As System.Windows.Forms.PictureBox
    Friend WithEvents _infoLabel9 As System.Windows.Forms.Label
    Friend WithEvents _cgThumbnail46 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail45 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail44 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail43 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail42 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail41 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail40 As System.Windows.Forms.PictureBox
    Friend WithEvents _cgThumbnail39 As System.Windows.Forms.PictureBox
    Friend WithEvents _minimalCropCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _overwriteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _shrinkLoadCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _testLabel As System.Windows.Forms.Label
    Friend WithEvents _originalFlipCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _createMaskButton As System.Windows.Forms.Button
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _utilityBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents _utilityBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents _utilityBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents _utilityBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents _utilityBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents _utilityBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents _deleteDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents _opacityLabel As System.Windows.Forms.Label
    Friend WithEvents _measureRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _mainTabs As System.Windows.Forms.TabControl
    Friend WithEvents _maskTab As System.Windows.Forms.TabPage
    Friend WithEvents _settingsTab As System.Windows.Forms.TabPage
    Friend WithEvents _readWriteTab As System.Windows.Forms.TabPage
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _readWriteTabLabel As System.Windows.Forms.Label
    Friend WithEvents _openFolderButton As System.Windows.Forms.Button
    Friend WithEvents _manualButton As System.Windows.Forms.Button
    Friend WithEvents _topmostCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _smallButton As System.Windows.Forms.Button
    Friend WithEvents _mediumButton As System.Windows.Forms.Button
    Friend WithEvents _largeButton As System.Windows.Forms.Button
    Friend WithEvents _showImageButton As System.Windows.Forms.Button
    Friend WithEvents _loadContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _loadImageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _dragDropTrayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _loadPromptMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _maskContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _rightDragMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _blueDragMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _redDragScaleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _otherDragMoveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _cropContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _cropPositionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _dragCropMoveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _textContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _textMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _textSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _textCenterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _menuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _blueDragRotateMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _redDragZoomMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _otherDragShiftMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _menuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _maskRotateCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _textScaleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _textRotateCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _maskScaleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _cropFlipMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _horizontalFlipMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exactMatchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _tooltipCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _testBox47 As System.Windows.Forms.PictureBox
    Friend WithEvents _watermarkButton As System.Windows.Forms.Button
    Friend WithEvents _shrinkLoadMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _originalFlipMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _roughDragSpacedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _minimalCropMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _openAfterExitCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _insertTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _testLabel4 As System.Windows.Forms.Label
    Friend WithEvents _roughDragMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _roughDragAltMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _fontNameLabel As System.Windows.Forms.Label
    Friend WithEvents _infoLabel1 As System.Windows.Forms.Label
    Friend WithEvents _imageOpacityMaxScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents _watermarkBlendCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _infoLabel10 As System.Windows.Forms.Label
    Friend WithEvents _infoLabel11 As System.Windows.Forms.Label
    Friend WithEvents _oneLineNaviLabel As System.Windows.Forms.Label
    Friend WithEvents _darkenCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _touchPanelCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _imageOpacityMinScrollBar As System.Windows.Forms.HScrollBar

    Private _displayBitmap As System.Drawing.Bitmap
    Public _autoSaveEnabled As Boolean
    Private _sourceImage As System.Drawing.Bitmap
    Private _gridBitmap As System.Drawing.Bitmap
    Private _originX As Single
    Private _originY As Single
    Private RadiusX As Single
    Private RadiusY As Single
    Private OverlayAlpha As Integer
    Private _currentFilePath As String
    Private _isLoading As Boolean
    Private _activeToken As String
    Private _isInitializing As Boolean
    Private _outputPath As String
    Private _fontName As String
    Private _fontBold As Boolean
    Private _currentDirectory As String
    Public _engine As CutoutSettingsFile
    Public _previewView As LoadingForm
    Private _dragStartX As Integer
    Private _dragStartY As Integer
    Private _isDragging As Boolean
    Private _fileList As String()
    Public BatchListPath As String
    Public Aborted As Boolean
    Public _cgFolder As String
    Private _outputFolder As String
    Private _baseName As String
    Public ImageFolder As String
    Private _maskWidth As Integer
    Private _canvasWidth As Integer
    Private _canvasHeight As Integer
    Private _baseBitmap As System.Drawing.Bitmap
    Private _gradientImage As System.Drawing.Bitmap
    Private _cornerArcImage As System.Drawing.Bitmap
    Private _ringOfDotsImage As System.Drawing.Bitmap
    Private _orbitImage As System.Drawing.Bitmap
    Private _swirlImage As System.Drawing.Bitmap
    Private MaskImage As System.Drawing.Bitmap
    Private GuideImage As System.Drawing.Bitmap
    Private OverlayImage As System.Drawing.Bitmap
    Private PreviewImage As System.Drawing.Bitmap
    Private _backupImage As System.Drawing.Bitmap
    Private RegionImage As System.Drawing.Bitmap
    Private _backupBitmap As System.Drawing.Bitmap
    Private _previewClip As System.Drawing.Bitmap
    Private _dragMode As Integer
    Private IsAlphaMode As Boolean
    Private SkipFontFit As Boolean
    Private _startAngle As Single
    Private _currentAngle As Single
    Private _needsRedraw As Boolean
    Private _materialFiles As String()
    Private _isPaintEnabled As Boolean
    Private _thumbnailSize As Integer
    Private _columnCount As Integer
    Private _dragMode2 As Integer
    Private RangeRight As Integer
    Private RangeLeft As Integer
    Private RangeTop As Integer
    Private RangeBottom As Integer
    Private _baseWidth As Integer
    Private _baseHeight As Integer
    Private _isPreviewActive As Boolean
    Private _isBusy As Boolean
    Private _currentStep As Integer
    Private _fadeSteps As Integer
    Private _directoryPath As String
    Private _isBackupMode As Boolean
    Private _hasError As Boolean
    Private _fullPath As String
    Public BatchListFile As String
    Public _importPath As String
    Public _exportFiles As String()
    Public FilterLabel As Object
    Private _dragMode3 As Integer
    Private _exportBitmap As System.Drawing.Bitmap
    Private _exportPending As Boolean
    Private _pageFilePaths As String()
    Private _brushScale As Single
    Private _brushRotation As Single
    Private _anchorX As Single
    Private _anchorY As Single
    Private _handle1Y As Single
    Private _handle2Y As Single
    Private _glowRadius As Single
    Private _glowIntensity As Single
    Private _histogramBins As Integer
    Private _redThreshold As Integer
    Private _greenThreshold As Integer
    Private _blueThreshold As Integer
    Private MinX As Integer
    Private MaxX As Integer
    Private MinY As Integer
    Private MaxY As Integer
    Private IsSelecting As Boolean
    Private _mouseDownX As Integer
    Private _mouseDownY As Integer
    Private _lastMouseX As Integer
    Private _lastMouseY As Integer
    Private _isRightButton As Boolean
    Private _lastActionTime As Date
    Private _originalSize As System.Drawing.Size
    Private _baseClientSize As System.Drawing.Size
    Private _chromeWidth As Integer
    Private _chromeHeight As Integer
    Private _isPinnedBack As Boolean
    Private _autoScroll As Boolean
    Private _hasSourceImage As Boolean
    Private _cropFolderName As String
    Private _isLoading2 As Boolean
    Private IsOverlayVisible As Boolean
    Private TrimTop As Integer
    Private TrimBottom As Integer
    Private TrimLeft As Integer
    Private TrimRight As Integer
    Private _isRendering As Boolean
    Private _confirmOverwrite As Boolean
    Private _keepAspect As Boolean
    Private _invertMask As Boolean
    Private _isDisplayOnly As Boolean
    Private _closingAfterSave As Boolean
    Public BaseWidth As Integer
    Public BaseHeight As Integer
    Public _clientWidth As Integer
    Public _clientHeight As Integer
    Public _defaultFont As System.Drawing.Font
    Private _fontSize As Integer
    Private _lineSpacing As Integer
    Private _fontItalic As Boolean
    Private _lastActionTime2 As Date
    Private _hasPendingTextChange As Boolean
    Public SelectedViewerPath As String
    Public ViewerPaths As String()
    Private _batchSize As Integer
    Private _batchIndex As Integer
    Private _scrollOffsetX As Single
    Private _scrollOffsetY As Single
    Private BaseFont As System.Drawing.Font
    Private _inputMode As String
    Private _installPath As String
    Private _watermarkSize As System.Drawing.Size
End Class
End Namespace
