Namespace ImageEditor
''' <summary>
''' Form with no controls or logic of its own, used for measuring window frames.
''' </summary>
Public Class FrameSizeDummyForm

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
End Class
End Namespace
