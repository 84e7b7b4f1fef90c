' Runs a small window that takes one dropped file, checks that it decodes as an image and, if it
' does, records its path in Settings.CurrentFile and closes. Otherwise it swaps the drag prompt
' for an error label, beeps and stays open for another try. Load scales the controls through
' ApplyScale before caching the form and working-area sizes. The mouse handlers use those sizes to
' drag the window while keeping it inside the working area. The error label is hidden again when
' the pointer enters, or once MessageTimer counts down after _pendingReset has been set.
Option Explicit On
Option Strict On

Imports System.Threading

Namespace ImageEditor
Public Class DragDropForm

    ''' <summary>ドロップされても、切抜処理を継続</summary>
    Public _isLoading As Boolean = False
    ''' <summary>フォルダ指定の場合、フォームを閉じない</summary>
    Public _isDropping As Boolean = False
    ''' <summary>タイマーによるエラーメッセージの非表示要求あり</summary>
    Public _pendingReset As Boolean = False

    ''' <summary>ドラッグ開始時のマウス座標</summary>
    Private _mouseDownX As Integer, _mouseDownY As Integer
    ''' <summary>ドラッグ開始時のフォームの右方、下方座標</summary>
    Private _formRight As Integer, _formBottom As Integer
    ''' <summary>フォームの幅</summary>
    Private _formWidth As Integer
    ''' <summary>フォームの高さ</summary>
    Private _formHeight As Integer
    ''' <summary>デスクトップ幅dpi</summary>
    Public _screenWidth As Integer
    ''' <summary>デスクトップ高dpi</summary>
    Public _screenHeight As Integer
    ''' <summary>フォーム座標</summary>
    Private _formX As Integer, _formY As Integer

    '''<summary>マウス非移動（停止）</summary>
    Private _isMouseStill As Boolean
    Private _mouseFlag1 As Boolean
    Private _mouseFlag2 As Boolean
    Private _mouseFlag3 As Boolean
    Private _isDragged As Boolean = False
    Private _formLeft As Integer
    Private _formTop As Integer
    ''' <summary>マージンサイズ</summary>
    Private _marginSize As Integer = 20
    Private _marginCount As Integer = 0
    Private _isIdle As Boolean = True
    ''' <summary>
    ''' Set while ApplyScale runs, so a call made during resizing returns at once instead of
    ''' re-entering.
    ''' </summary>
    Private _isScaling As Boolean

    Sub DragDropForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
                                Handles MyBase.Load
        ' Cleared first, so it stays empty unless a dropped file decodes as an image in DragDrop.
        Settings.CurrentFile = ""
        ApplyScale()

        ' Read after ApplyScale, so the clamping in MouseMove uses the scaled size.
        _formWidth = Me.Width
        _formHeight = Me.Height + _marginSize * 0

        'デスクトップ幅dpi,高dpi
        With My.Computer.Screen.WorkingArea
            ' WorkingArea excludes the taskbar, so dragging stops at its edge rather than at the
            ' full screen bounds.
            _screenWidth = .Width
            _screenHeight = .Height
        End With

    End Sub

    ''' <summary>ドラッグドロップ</summary>
    Private Sub DragDropForm_DragDrop(ByVal sender As Object, _
                    ByVal e As DragEventArgs) Handles Me.DragDrop

        Dim pathLine As String, fi As String
        ' When several files are dropped, only the first entry is used.
        Dim droppedPaths() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        fi = "" : pathLine = droppedPaths(0) & vbNewLine

        ' vbNewLine adds two characters and Mid drops the last two, so droppedPath equals the first
        ' dropped path. For example, "C:\a.png" becomes 10 characters and is cut back to 8.
        Dim droppedPath As String = Mid(pathLine, 1, Len(pathLine) - 2)
        Dim fn As String = droppedPath
        Dim ex As String = IO.Path.GetExtension(droppedPath)
        Dim fname As String = IO.Path.GetFileName(droppedPath)

        'リンク(ショートカット)ファイルの場合
        If ex.ToLower = ".lnk" Then
            Dim iconPath As String
            Dim targetExists As Boolean
            ' fn is handed to MainForm.ResolveShortcut, and the extension and name are read from
            ' it again afterwards, so the folder and image checks below test fn as it stands after
            ' that call.
            My.Forms.MainForm.ResolveShortcut(droppedPath, fn, iconPath, targetExists)
            ex = IO.Path.GetExtension(fn)
            fname = IO.Path.GetFileName(fn)
        End If

        'フォルダは指定できない
        If IO.Directory.Exists(fn) Then

            LabelErrMsg.Text = "*　 フォルダは 　*" & vbNewLine & "*指定できません*"
            LabelDragMsg.Visible = False
            LabelErrMsg.Visible = True
            LabelDragMsg.Refresh()
            LabelErrMsg.Refresh()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            ' Sleeping on the UI thread keeps the error on screen for a second, and the form stays
            ' open for another drop.
            Thread.Sleep(1000)
            Exit Sub

            '決定したファイルが有効なら
        ElseIf My.Forms.MainForm.IsImageFile(ex) Then

            '画像の読込
            Dim bmpD As Bitmap
            Try
                ' Decoding serves only as a validity test: a file with an image extension that
                ' fails to load goes to the shared error display.
                bmpD = Settings.ConvertToBitmap(fn)
            Catch ex1 As Exception
                LabelErrMsg.Text = "<画像読込失敗>"
                GoTo ErrRtn
            End Try
            ' The bitmap is not kept; only the path is handed on through Settings.CurrentFile.
            bmpD.Dispose()

            Settings.CurrentFile = fn

            'フォームを閉じる
            Me.Close()
            Exit Sub
        Else
            LabelErrMsg.Text = "＊　画像では　＊" & vbNewLine & "＊　ありません　＊"
' Reached both from the non-image branch and by GoTo from a failed load, each having set its own
' message text first.
ErrRtn:
            LabelDragMsg.Visible = False
            LabelErrMsg.Visible = True
            LabelDragMsg.Refresh() : LabelErrMsg.Refresh()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            Thread.Sleep(1000)
            Exit Sub
        End If
    End Sub

    ''' <summary>ドラッグ＆ドロップ可能データ判定</summary>
    Private Sub DragDropForm_DragEnter(ByVal sender As Object, _
                    ByVal e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Copy shows that a drop is allowed and lets DragDrop fire; any data that is not a
            ' file list is refused.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>メッセージタイマー</summary>
    Private Sub MessageTimer_Tick(ByVal sender As Object, _
                    ByVal e As EventArgs) Handles MessageTimer.Tick

        ' Static, so the countdown survives between ticks.
        Static remaining As Integer = 0

        '非表示要求があれば、カウント開始
        If _pendingReset = True Then
            _pendingReset = False
            '表示3秒
            remaining = 3
        End If

        'タイマーが終了していれば抜ける
        If remaining <= 0 Then Exit Sub

        'タイマーが放置されていれば、エラーメッセージを非表示に
        remaining -= 1
        ' Example: the tick that sees the request sets 3 and drops it to 2, the next tick drops it
        ' to 1, and the third reaches 0 and restores the drag prompt; later ticks exit early.
        If remaining <= 0 Then
            LabelDragMsg.Visible = True
            LabelErrMsg.Visible = False
        End If
    End Sub

    '//============================================================================
    'MouseEventArgs変数の内容
    '　Button       マウスボタンを固有の値の形式で表し、押されたボタンを示す
    '　Clicks       クリックされた回数
    '　X            マウス ポインタの x 座標
    '　Y            マウス ポインタのy座標
    '　Location     マウス ポインタ位置を表すPoint構造体
    '//============================================================================

    ''' <summary>マウスダウン（メニュー表示開始）</summary>
    Private Sub LabelDragMsg_MouseDown(ByVal sender As Object, _
                    ByVal e As MouseEventArgs) Handles _
                                    LabelDragMsg.MouseDown, Me.MouseDown

        ' The press point is kept in client coordinates of the pressed control, and MouseMove
        ' measures against it.
        _mouseDownX = e.X : _mouseDownY = e.Y
        _formRight = Me.Left * 0 + Me.Width : _formBottom = Me.Top * 0 + Me.Height
        ' The drag starts from where the form stands (centred when it opens).
        _formLeft = Me.Left : _formTop = Me.Top

        ' Each press starts with every state flag cleared, so nothing carries over from an earlier
        ' drag.
        _isMouseStill = False : _mouseFlag1 = False : _mouseFlag2 = False : _mouseFlag3 = False
        _isDragged = False

    End Sub

    ''' <summary>マウスムーブ</summary>
    Private Sub LabelDragMsg_MouseMove(ByVal sender As Object,
                  ByVal e As MouseEventArgs) Handles _
               LabelDragMsg.MouseMove, Me.MouseMove

        'マウスが押されていなければ抜ける
        If e.Button = MouseButtons.None Then Exit Sub

        Static dx As Integer = e.X
        Static dy As Integer = e.Y

        ' e.X is relative to the control, which moves with the form, so after each repositioning
        ' the pointer sits back over the press point and dx, dy give the movement since the last
        ' move event. Example: press at X=50 and move 10 right; e.X=60 gives dx=10 and the form
        ' shifts 10.
        dx = e.X - _mouseDownX
        dy = e.Y - _mouseDownY

        If e.Button = MouseButtons.Left Then
            If Not (dx = _mouseDownX) Or Not (dy = _mouseDownY) Then
                _isDragged = True
            End If
            If Not (dx = 0) Or Not (dy = 0) Then
                ' Each axis is clamped to the working area. Example: with a width of 1920, a form
                ' of 225, _formLeft 1690 and dx 10, the sum is 1925, which is not below 1920, so
                ' _formLeft becomes 1695 and the right edge rests on the screen edge.
                If _formLeft + dx > 0 And _formLeft + dx + _formWidth < _screenWidth Then
                    _formLeft += dx
                ElseIf _formLeft + dx <= 0 Then
                    _formLeft = 0
                ElseIf _formLeft + dx + _formWidth >= _screenWidth Then
                    _formLeft = _screenWidth - _formWidth
                End If

                If _formTop + dy > 0 And _formTop + dy + _formHeight < _screenHeight Then
                    _formTop += dy
                ElseIf _formTop + dy <= 0 Then
                    _formTop = 0
                ElseIf _formTop + dy + _formHeight >= _screenHeight Then
                    _formTop = _screenHeight - _formHeight
                End If

                ' The form moves only from the tracked values, so the clamping holds even when the
                ' pointer runs past the edge.
                Me.Left = _formLeft : Me.Top = _formTop
            End If
        ElseIf e.Button = MouseButtons.Right Then

        End If
    End Sub

    Private Sub ApplyScale()

        ' Guards against re-entry while the sizes below are being changed.
        If _isScaling Then Exit Sub
        _isScaling = True

        ' Designer sizes are multiplied by LayoutScale, and CInt rounds halves to even. At 1.5,
        ' 225×113 becomes 338×170.
        Me.ClientSize = New Size( _
            CInt(225 * Settings.LayoutScale), _
            CInt(113 * Settings.LayoutScale))

        ' The point size grows with both FontScale and LayoutScale, so text keeps pace with the
        ' scaled layout.
        LabelDragMsg.Font = New Font( _
            "MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, _
            System.Drawing.FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        LabelDragMsg.Location = New Point( _
            CInt(8 * Settings.LayoutScale), CInt(8 * Settings.LayoutScale))
        LabelDragMsg.Size = New Size( _
            CInt(208 * Settings.LayoutScale), _
            CInt(96 * Settings.LayoutScale))

        LabelErrMsg.Font = New Font( _
            "MS UI Gothic", 20 * Settings.FontScale * Settings.LayoutScale, _
            System.Drawing.FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
        ' The error label sits at the origin and covers almost the whole client area, over the
        ' drag prompt.
        LabelErrMsg.Location = New Point( _
            CInt(0 * Settings.LayoutScale), CInt(0 * Settings.LayoutScale))
        LabelErrMsg.Size = New Size( _
            CInt(224 * Settings.LayoutScale), _
            CInt(112 * Settings.LayoutScale))

        _isScaling = False

    End Sub

    ''' <summary>マウスエンター（正常メッセージに戻す）</summary>
    Private Sub LabelErrMsg_MouseEnter(ByVal sender As Object, _
                    ByVal e As EventArgs) Handles _
                LabelErrMsg.MouseEnter, Me.MouseEnter

        ' Entering the form or the error label restores the drag prompt at once, without waiting
        ' for the timer.
        LabelDragMsg.Visible = True
        LabelErrMsg.Visible = False
        LabelErrMsg.Refresh() : LabelDragMsg.Refresh()

    End Sub

End Class
End Namespace
