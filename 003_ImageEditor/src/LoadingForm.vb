Namespace ImageEditor
Public Class LoadingForm

    Private _isScaling As Boolean = False

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Scales the window first, then pins it top-most at the upper-left corner of the screen.
    ''' </summary>
    Private Sub LoadingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AdjustControls()

        TopMost = True
        Top = 0
        Left = 0

    End Sub

    ''' <summary>
    ''' Refresh repaints the title at once instead of waiting for the message loop.
    ''' </summary>
    Public Sub UpdateProgressTitle()
        Me.Text = "画像切抜中 " & (Settings.BatchIndex + Settings.BatchOffset) & "/" & (Settings.BatchCount + Settings.BatchOffset)
        ShowInTaskbar = False
        Refresh()
    End Sub

    ''' <summary>
    ''' フォームの大きさを倍率に合わせて調節する
    ''' </summary>
    Private Sub AdjustControls()
        If _isScaling = True Then Exit Sub
        ' The flag only blocks a nested call while resizing. It is cleared at the end, so a later
        ' call runs again. For example, LayoutScale 1.5 gives a 398 by 32 client area.
        _isScaling = True

        '初期のクライアント領域の大きさに倍率を掛ける
        ClientSize = New Size( _
            CInt(265 * Settings.LayoutScale), _
            CInt(21 * Settings.LayoutScale))

        ' Font のサイズ調整
        Font = New Font(DefaultFont.Name, 9 * Settings.FontScale * Settings.LayoutScale)

        _isScaling = False
    End Sub

End Class
End Namespace
