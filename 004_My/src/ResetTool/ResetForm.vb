' On load, asks whether to delete the saved settings and ends the process at once on No. On Yes,
' it deletes a fixed list of settings files from ApplicationData\Galrero\DragDrop, then removes
' that folder and its parent if they are empty. It then opens the clipping folders on the desktop
' and in Pictures where they exist, shows a message and ends, so the form is never shown.
Namespace ResetTool
Public Class ResetForm

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Public _basePath As String = ""
    Dim stpath() = {"形状切抜設定.dat", "形状切抜設定2.dat", "形状切抜設定3.dat", "形状切抜設定4.dat", "短切Folda作成後.dat", "切抜チェック.txt"}
    Dim fPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

    Private Sub ResetForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim mess1 As String = "即切抜の保存設定を削除しますか"
        Dim res As MsgBoxResult = MsgBox(mess1, MsgBoxStyle.YesNo)
        If res = MsgBoxResult.No Then
            End
        End If

        act02()

        '設定ファイル格納フォルダ名を生成する
        fPath &= "\Galrero\DragDrop"


        '設定ファイルが格納されているフォルダが存在するかどうかを調べる
        If (System.IO.Directory.Exists(fPath)) = False Then
            ' Creating a missing folder here keeps the enumeration below from failing; an empty,
            ' just-created folder is then deleted again.
            System.IO.Directory.CreateDirectory(fPath)
        End If

        Dim i As Integer
        For i = 0 To stpath.Length - 1
            ' stpath is declared without a type, so its elements are Object; each is concatenated
            ' as a string into a full file path.
            Dim fpath1 As String = fPath & "\" & stpath(i)
            If System.IO.File.Exists(fpath1) Then System.IO.File.Delete(fpath1)
        Next

        '        最後にもう一度、ファイルが残っていないか調べます。なんらかの理由でファイルが残っていれば…

        Dim rd2 As String() = System.IO.Directory.GetFileSystemEntries(fPath)
        'ファイルが残っていなければ、設定ファイルが入っていたフォルダを削除する
        If rd2.Length = 0 Then
            ' The non-recursive Delete runs only after the empty check, so nothing other than the
            ' listed files is removed.
            System.IO.Directory.Delete(fPath)


            ' fPath now becomes ApplicationData\Galrero, which is removed only if it too is empty.
            fPath = System.IO.Path.GetDirectoryName(fPath)
            rd2 = System.IO.Directory.GetFileSystemEntries(fPath)
            'ファイルが残っていなければ、設定ファイルが入っていたフォルダを削除する
            If rd2.Length = 0 Then
                System.IO.Directory.Delete(fPath)
            End If
        End If


        Dim dskPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        Dim toriPath As String = dskPath & "\切り抜き"

        Dim exist1 As Boolean = False

        If System.IO.Directory.Exists(toriPath) = True Then

            ' Opening a folder path through the shell shows it to the user; exist1 selects the
            ' longer closing message.
            Call System.Diagnostics.Process.Start(toriPath)
            exist1 = True

        End If


        Dim pPath0 As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
        Dim pPath As String = pPath0 & "\切り抜き\素材"

        If System.IO.Directory.Exists(pPath) = True Then

            Call System.Diagnostics.Process.Start(pPath)
            exist1 = True

        Else

            ' Falls back to Pictures\切り抜き when the 素材 subfolder is absent.
            pPath = System.IO.Path.GetDirectoryName(pPath)

            If System.IO.Directory.Exists(pPath) = True Then
                Call System.Diagnostics.Process.Start(pPath)
                exist1 = True
            End If

        End If

        If exist1 = True Then
            ' The message appears 2000 ms after the folders are opened.
            System.Threading.Thread.Sleep(2000)

            MsgBox("即切抜の設定をリセットしました" & vbCrLf & "切り抜き画像が保存されているフォルダを開いておくので" & vbCrLf & "フォルダ内の画像を整理して下さい")

        Else
            MsgBox("即切抜の設定をリセットしました")

        End If

        End

    End Sub

    ' Called before the reset and defined nowhere in the files: it does nothing, so the reset runs on.
    Private Sub act02()
    End Sub
End Class
End Namespace
