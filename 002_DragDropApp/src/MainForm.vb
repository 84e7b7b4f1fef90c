' Runs a chosen external program once for a dropped or command-line file, or once for each file
' with a listed extension inside a dropped folder. The program's folder and file name are stored
' in a two-line settings file: the folder, or "Same" for the startup folder, then the exe name.
' MainForm_Load reads that file, or asks for the program with a dialog, and must set StoreFolder
' and mySettei before StartWorker runs. Worker_DoWork launches the program on a background thread
' and writes LoopCounter, LoopMax, CurrentFile, AllDone and flags in LinkTrackerModule.
' ScanTimer_Tick reads these every 300 ms on the UI thread to update the captions and end the
' process.
Partial Public Class MainForm

    ''' <summary>
    ''' Every launch builds its path as StoreFolder &amp; "\" &amp; mySettei, so this field holds
    ''' only the file name and StoreFolder holds the folder.
    ''' </summary>
    Private mySettei As String = "aaa.exe"  '<--- EXEファイル名
    ''' <summary>
    ''' FolderLoad or ExeSentaku replaces this with a real path. Only myFolder keeps "Same" as a
    ''' marker.
    ''' </summary>
    Private StoreFolder As String = "Same" '<--- 格納フォルダ
    '----------------------------------------
    Private StoreFileName As String = Application.StartupPath & "\ファイルDragDrop.dat"
    '----------------------------------------
    Private myFolder As String = "Same"
    '----------------------------------------
    Private FolderGiven As Boolean = False
    '----------------------------------------
    Private LoopCounter As Integer
    ''' <summary>
    ''' LoopCounter first counts matches in FileListRun, then holds the 1-based index of the file
    ''' being run. ScanTimer_Tick shows it as LoopCounter/LoopMax.
    ''' </summary>
    Private LoopMax As Integer
    '----------------------------------------
    Private LoopFile As String
    ''' <summary>
    ''' CurrentFile is the path shown in StatusLabel. LoopFile is the dropped or passed path that
    ''' Worker_DoWork starts from.
    ''' </summary>
    Private CurrentFile As String
    '----------------------------------------
    Private AllDone As Boolean = False

    '<------------------------------------------------------------------------------------->

    '<---------- 初期化 --------->
    Public Sub New()
        InitializeComponent()
    End Sub

    '<------------------------------------------------------> イベント
    '<---------- DragDrop --------->
    Private Sub MainForm_DragDrop(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Dim IsFile As Boolean
        Dim IsFolder As Boolean
        Dim s As Object

        '----- ドロップされたファイル名を取得する
        Dim DragFile As String()
        ' FileDrop gives one path for each dropped item, and only the first one is used.
        DragFile = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        ' Adding vbCrLf and then cutting two characters returns the same path: "C:\a.txt" (8
        ' chars) becomes 10 chars, and Mid(s, 1, 8) gives back "C:\a.txt".
        s = DragFile(0) & vbCrLf
        LoopFile = Mid(s, 1, Len(s) - 2)

        If System.IO.File.Exists(LoopFile) = True Then
            IsFile = True
        End If

        If System.IO.Directory.Exists(LoopFile) = True Then
            IsFolder = True
        End If

        ' If the path is neither a file nor a folder, FolderGiven keeps its earlier value (False
        ' at first), and the worker treats the path as a file.
        If IsFile = True Then
            FolderGiven = False
        End If

        If IsFolder = True Then
            FolderGiven = True
        End If

        ' StartWorker already enables ScanTimer, so the next line changes nothing.
        StartWorker()
        ScanTimer.Enabled = True

    End Sub

    '<---------- DragEnter --------->
    Private Sub MainForm_DragEnter(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only file drops are accepted, so DragDrop is reached with a file list.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    '<--------- 元呼び出し・・・ 外部よりファイル・フォルダドロップで呼ばれる --------->
    Private Sub MainForm_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        Dim IsFile As Boolean
        Dim IsFolder As Boolean
        Dim MyCmd As String
        Dim s As String
        '----- Commandライン取得
        MyCmd = Command()

        ' Only one leading and one trailing double quote are removed: "C:\my dir\a.txt" in quotes
        ' becomes C:\my dir\a.txt. Quotes inside the string stay.
        s = Mid(MyCmd, 1, 1)
        If s = Chr(34) Then MyCmd = Mid(MyCmd, 2, Len(MyCmd) - 1)
        s = Microsoft.VisualBasic.Right(MyCmd, 1)
        If s = Chr(34) Then MyCmd = Microsoft.VisualBasic.Left(MyCmd, Len(MyCmd) - 1)

        '----- Dataディレクトリーのデータ格納ファイルの存在チェック
        Dim StoreData As String
        ' The settings file is looked for beside the exe first, then in the data subfolder. If
        ' neither exists, the exe dialog runs, and it writes the file through FolderSet.
        If System.IO.File.Exists(StoreFileName) = False Then
            StoreData = Application.StartupPath & "\data" & "\" & System.IO.Path.GetFileName(StoreFileName)
            If System.IO.File.Exists(StoreData) = False Then
                '----- 格納ファイルがないのでEXEファイル指定へ
                GoTo ExeSelect
            End If
            StoreFileName = StoreData
        End If

        '<---------- フオルダ設定(EXE情報をロードする)
        FolderLoad()

        '----- 処理するEXEがない場合ループ
LoopRestart:

        '----- 存在チェック(格納フオルダーになければ、その下のdataフオルダーで再チェックし、そこから実行)
        If System.IO.File.Exists(StoreFolder & "\" & mySettei) = True Then GoTo ExeFound
        ' A program found under data makes StoreFolder end in "\data" for this run only. The saved
        ' settings are not changed.
        If System.IO.File.Exists(StoreFolder & "\data\" & mySettei) = True Then StoreFolder = StoreFolder & "\data" : GoTo ExeFound

        ' Static keeps the count across the GoTo jumps. With a settings file whose exe is missing,
        ' two dialogs are offered before the third failed check ends the process. Without a
        ' settings file, there are three.
        Static Restart As Integer = 0

        Restart = Restart + 1
        If Restart >= 3 Then
            End
        End If

' This is reached directly when no settings file exists, so FolderLoad is skipped.
ExeSelect:
        '----- EXEファイル指定
        Call ExeSentaku()

        '----- やり直し
        GoTo LoopRestart

ExeFound:
        '----- 受け取ったフォルダ・ファイルを処理する
        If MyCmd <> "" Then
            ' Worker_DoWork reads this field once StartWorker starts it.
            LoopFile = MyCmd

            If System.IO.File.Exists(LoopFile) = True Then
                IsFile = True
            End If

            If System.IO.Directory.Exists(LoopFile) = True Then
                IsFolder = True
            End If

            ' End stops the process at once, so nothing below runs for an invalid path.
            If Not IsFile And Not IsFolder Then
                MsgBox("ファイルでもフォルダでもありません")
                End
            End If

            ' The command-line run stays minimized. ScanTimer_Tick checks this state to decide
            ' whether to add a message box when no file matches.
            Me.WindowState = FormWindowState.Minimized '<--- ウインドウを最小化
            Me.Show()                                  '<--- 最小化して表示

            If IsFile = True Then FolderGiven = False
            If IsFolder = True Then FolderGiven = True

            StartWorker()
        End If

        '----- 使用するフォルダ、ファイルを表示
        StatusLabel.Text = "格納フォルダ　:　" & StoreFolder
        FileNameLabel.Text = "ファイル名　　:　" & mySettei

        ' Drops are turned on only when no path was passed, because a command-line run has already
        ' started the worker.
        If MyCmd = "" Then Me.AllowDrop = True

    End Sub

    '<---------- フオルダ設定(EXE情報をセーブする)
    Private Sub FolderSet()

        '----- データフオルダーがあれば、そこに保存する
        Dim StoreData As String = Application.StartupPath & "\data"
        ' Saving moves to the data subfolder whenever that folder exists, even if the settings
        ' were read from beside the exe.
        If System.IO.Directory.Exists(StoreData) = True Then
            StoreFileName = StoreData & "\" & System.IO.Path.GetFileName(StoreFileName)
        End If

        '----- 実行ファイルが格納されているフオルダを記録する
        Dim BufNo As Integer = FreeFile()
        ' Output mode overwrites the file. The line order (folder, then exe name) must match the
        ' LineInput calls in FolderLoad.
        FileOpen(BufNo, StoreFileName, OpenMode.Output)
        PrintLine(BufNo, myFolder)
        PrintLine(BufNo, mySettei)
        FileClose(BufNo)

    End Sub

    '<---------- フオルダ設定(EXE情報をロードする)
    Private Sub FolderLoad()

        ' The file must have at least two lines, because LineInput raises an error at end of file.
        Dim BufNo As Integer = FreeFile()
        FileOpen(BufNo, StoreFileName, OpenMode.Input)

        ' Whole lines, as FolderSet writes them, so a comma in a path stays part of it.
        myFolder = LineInput(BufNo)
        mySettei = LineInput(BufNo)
        FileClose(BufNo)

        ' The "Same" marker maps to the current startup folder, so the saved settings stay valid
        ' if the whole application folder moves.
        If myFolder = "Same" Then
            StoreFolder = Application.StartupPath
        Else
            StoreFolder = myFolder
        End If

    End Sub

    '<---------- ExeLoadButton EXEファイル読込ボタン
    Private Sub ExeLoadButton_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ExeLoadButton.Click

        '----- EXEファイル指定
        Call ExeSentaku()

    End Sub

    '<---------- ExeRunButton EXEファイル実行ボタン
    Private Sub ExeRunButton_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ExeRunButton.Click

        '----- 指定したEXEファイルを実行
        Shell(StoreFolder & "\" & mySettei, AppWinStyle.NormalFocus, True)

    End Sub

    '<----------------- EXEファイル実行サブ ----------------->
    Private Sub ExeRun(ByVal LoopFile As String)

        '----- 存在チェック
        Dim Matched As Boolean
        Matched = ExtensionMatches(LoopFile)

        '----- なかった
        If Matched = False Then
            LinkTrackerModule.NoMatchMessage = "該当ファイルなし"
            LinkTrackerModule.NoMatchingFile = True
            ' The pause keeps the process alive for about ten 300 ms timer ticks so ScanTimer_Tick
            ' can show NoMatchMessage. This only works while IsLoaded is still False, because the timer
            ' checks NoMatchingFile only in that branch.
            System.Threading.Thread.Sleep(3000)
            End
        End If

        '----- ファイルを実行
        Dim MyCmd As String
        ' The file is passed as one quoted argument, so a path with spaces reaches the program as
        ' a single argument.
        MyCmd = StoreFolder & "\" & mySettei & " " & Chr(34) & LoopFile & Chr(34)

        ' Wait = True blocks the worker thread until the launched program exits.
        Shell(MyCmd, AppWinStyle.MinimizedFocus, True)

    End Sub

    '<---------------- フォルダ内の該当ファイルを順に実行するサブ ----------------->
    Private Sub RunFolder(ByVal LoopFile As Object)

        Dim FolderName As String()
        ' Only direct subfolders are checked here, to choose between a flat run and a whole-tree
        ' run.
        FolderName = System.IO.Directory.GetDirectories(LoopFile)

        ' If any subfolder exists, RunFolderTree takes over and the files directly in this folder are
        ' not run here.
        If FolderName.Length >= 1 Then
            RunFolderTree(LoopFile)
            Exit Sub
        End If

        Dim FileName As String()
        ' GetFiles without a search option lists only the files directly in this folder.
        FileName = System.IO.Directory.GetFiles(LoopFile)
        FileListRun(FileName)

    End Sub

    '<---------------- サブフォルダも含め、フォルダ内の該当ファイルを順に実行するサブ ----------------->
    Private Sub RunFolderTree(ByVal LoopFile As Object)

        ' AllDirectories returns the files of this folder and of every nested subfolder in one
        ' array.
        FileListRun(System.IO.Directory.GetFiles(LoopFile, "*", System.IO.SearchOption.AllDirectories))

    End Sub

    '<---------------- ファイル一覧の該当ファイルを順に実行するサブ ----------------->
    Private Sub FileListRun(ByVal FileName As String())

        Dim FileFlag() As Boolean
        ' FileFlag runs parallel to FileName. An empty folder gives ReDim(0 To -1), an empty
        ' array, so both loops are skipped and LoopCounter stays 0.
        ReDim FileFlag(0 To FileName.Length - 1)

        Dim MatchedFiles() As String
        ReDim MatchedFiles(0)

        Dim CheckFile As String
        Dim Loop1 As Integer
        ' IsLoaded is still False during this counting pass, so ScanTimer_Tick does not show the
        ' interim count.
        LoopCounter = 0
        For Loop1 = 0 To FileName.Length - 1
            CheckFile = FileName(Loop1)
            If ExtensionMatches(CheckFile) = True Then
                FileFlag(Loop1) = True
                LoopCounter = LoopCounter + 1
            End If
        Next Loop1

        '----- 該当ファイル一覧作成
        If LoopCounter >= 1 Then
            Dim Loop2 As Integer
            Loop2 = 0
            ' The first pass counts matches and the second fills an array of exactly that size;
            ' for example, 5 files with 2 matches give MatchedFiles a length of 2.
            ReDim MatchedFiles(0 To LoopCounter - 1)
            For Loop1 = 0 To FileName.Length - 1
                If FileFlag(Loop1) = True Then
                    MatchedFiles(Loop2) = FileName(Loop1)
                    Loop2 = Loop2 + 1
                End If
            Next Loop1
        End If

        '----- 該当ファイルなし
        If LoopCounter = 0 Then
            ' This ends the process the same way ExeRun does when nothing matches.
            LinkTrackerModule.NoMatchMessage = "フォルダに該当ファイルなし"
            LinkTrackerModule.NoMatchingFile = True
            System.Threading.Thread.Sleep(3000)
            End
        End If

        ' From here on, ScanTimer_Tick switches to its progress branch and shows
        ' LoopCounter/LoopMax and CurrentFile.
        LinkTrackerModule.IsLoaded = True

        LoopCounter = 0
        For Loop1 = 0 To MatchedFiles.Length - 1
            ' These are set before each launch, so while the third of five matches runs, the timer
            ' shows "3/5" and that file's path.
            LoopMax = MatchedFiles.Length
            LoopCounter = Loop1 + 1
            CurrentFile = MatchedFiles(Loop1)
            Dim MyCmd As String
            MyCmd = StoreFolder & "\" & mySettei & " " & Chr(34) & MatchedFiles(Loop1) & Chr(34)
            ' Wait = True runs the matched files one at a time, in GetFiles order.
            Shell(MyCmd, AppWinStyle.MinimizedFocus, True)
        Next Loop1

    End Sub

    '<----------------- EXEファイル設定サブ ----------------->
    Private Sub ExeSentaku()

        ' The dialog offers only .exe files and starts in the application folder.
        FileDialog.InitialDirectory = Application.StartupPath
        FileDialog.Filter = "実行ファイル (*.exe)|*.exe"

        '----- ダイアログを表示する
        ' The name is reset while the dialog is open. A cancelled dialog puts back the program set
        ' before it (also after a refused choice), so the run button keeps it; at the first start
        ' that is still a name that the caller's existence check counts as a failure.
        Dim OldSettei As String = mySettei
        Dim OldFolder As String = StoreFolder
TryNext:
        mySettei = "aaa.exe"
        If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            mySettei = OldSettei
            StoreFolder = OldFolder
            Exit Sub
        End If


        Dim ExePath As String
        ExePath = FileDialog.FileName
        Dim LastSeparator As Integer = 0
        Dim Letter As String = ""
        Dim i As Integer
        ' Scans back to the last backslash (or the platform's separator), and setting i to 1 stops
        ' the loop. For "C:\tools\x.exe", LastSeparator is 9, mySettei is "x.exe" and StoreFolder is
        ' "C:\tools".
        For i = Len(ExePath) To 1 Step -1
            Letter = Mid(ExePath, i, 1)
            If Letter = "\" Or Letter = IO.Path.DirectorySeparatorChar Then
                LastSeparator = i
                i = 1
            End If
        Next i

        mySettei = Mid(ExePath, LastSeparator + 1, Len(ExePath) - LastSeparator)
        StoreFolder = Mid(ExePath, 1, LastSeparator - 1)

        StatusLabel.Text = "格納フォルダ　:　" & StoreFolder
        FileNameLabel.Text = "ファイル名　　:　" & mySettei

        Dim OrgExe As String
        ' Picking this program itself is refused, here and again at 387. Both checks ignore case.
        OrgExe = Application.ExecutablePath.ToLower
        If ExePath.ToLower = OrgExe Then
            MsgBox("このファイルは指定できません")
            GoTo TryNext
        End If

        ' These two names are refused only in the startup folder, and the comparison is
        ' case-sensitive.
        If (StoreFolder = Application.StartupPath) And (mySettei = "DragDrop.exe") Then
            MsgBox("このファイルは指定できません")
            GoTo TryNext
        End If

        If (StoreFolder = Application.StartupPath) And (mySettei = "DragDropXP.exe") Then
            MsgBox("このファイルは指定できません")
            GoTo TryNext
        End If

        If ExePath.ToUpper = Application.ExecutablePath.ToUpper Then
            MsgBox("このファイルは指定できません")
            GoTo TryNext
        End If


        ' This is the reverse of the FolderLoad mapping, so a program in the startup folder is
        ' saved as "Same".
        If StoreFolder = Application.StartupPath Then
            myFolder = "Same"
        Else
            myFolder = StoreFolder
        End If

        '----- 実行ファイルが格納されているフオルダを記録する
        FolderSet()

    End Sub

    '<----------------- 拡張子チェック ----------------->
    Private Function ExtensionMatches(ByVal CheckFile As String) As Boolean

        ' GetExtension keeps the dot, and the result is lower-cased: "A.PNG" gives ".png", and a
        ' name without an extension gives "".
        Dim Ext As String = System.IO.Path.GetExtension(CheckFile).ToLower()
        Dim Catalog As ExtensionCatalog
        Dim i As Integer

        '----- 拡張子一覧を最初の1回だけ読み込む
        Static Loaded As Boolean = False
        ' Static Loaded makes LoadExtensions run only on the first call in this process. Catalog
        ' is not used after that call.
        If Not Loaded Then
            Loaded = True
            Catalog = New ExtensionCatalog()
            Catalog.LoadExtensions()
        End If

        ' When HasExtensionList is False, every file is accepted. Index 0 of ExtensionList is never
        ' compared.
        If LinkTrackerModule.HasExtensionList Then
            ' For a list {x, ".jpg", ".png"}, "a.PNG" matches at i = 2 and "b.gif" returns False.
            For i = 1 To LinkTrackerModule.ExtensionList.Length - 1
                If Ext = LinkTrackerModule.ExtensionList(i) Then
                    Return True
                End If
            Next i
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' RunWorkerAsync fails if Worker is already busy, so drops are switched off here until the
    ''' process ends.
    ''' </summary>
    Private Sub StartWorker()
        ' Each tick lets ScanTimer_Tick read the worker's shared fields on the UI thread.
        ScanTimer.Interval = 300
        ScanTimer.Enabled = True

        Me.AllowDrop = False
        ExeRunButton.Enabled = False
        MessageLabel.Text = "ドラッグドロップ処理" & vbCrLf & "実行中"

        '----- バックグラウンドで実行（スレッド開始）
        Worker.RunWorkerAsync()
    End Sub

    '<--------------------------- 検索・ドラッグドロップ BackgroundWorker --------------------------->
    Private Sub Worker_DoWork(ByVal sender As System.Object, _
            ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork

        ' These defaults make a single-file run show "1/1" with the dropped path.
        LoopMax = 1
        LoopCounter = 1
        CurrentFile = LoopFile

        '----- フオルダの場合は中のファイルを順に実行
        If FolderGiven = True Then
            RunFolder(LoopFile)
        Else
            '------ ファイルの場合は1回だけ実行
            ExeRun(LoopFile)
            ' ExeRun has returned only after the program exited, or it has already ended the
            ' process when nothing matched.
            LinkTrackerModule.IsLoaded = True
        End If

        ' Once AllDone is set, ScanTimer_Tick ends the process after ten ticks (about 3 s),
        ' whether or not this message box has been closed.
        AllDone = True

        MsgBox("全て終了しました")


    End Sub

    '<--------------------------------ステータス表示関連 タイマー処理 --------------------------->
    Private Sub ScanTimer_Tick(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles ScanTimer.Tick

        '----- ステータス取得、表示
        If LinkTrackerModule.IsLoaded <> True Then
            ' PendingCount 1 replaces this with " ソート中". For 3 or any other value, this count text
            ' stays.
            Me.Text = LinkTrackerModule.FileRecords.Length & "/" & LinkTrackerModule.QueueItems.Length & " 検索中"

            Select Case LinkTrackerModule.PendingCount
                Case 0
                    Me.Text = LinkTrackerModule.FileRecords.Length & "/" & LinkTrackerModule.QueueItems.Length & " 検索中"
                Case 1
                    Me.Text = " ソート中"
                Case 2
                    Me.Text = LinkTrackerModule.FileRecords.Length & "/" & LinkTrackerModule.QueueItems.Length & " 検索中"
                Case 3
            End Select

            '----- 該当ファイルなし
            If LinkTrackerModule.NoMatchingFile Then
                ' Refresh repaints the label now, because the Sleep below holds the UI thread for
                ' 5 s before End.
                MessageLabel.Text = LinkTrackerModule.NoMatchMessage
                MessageLabel.Refresh()
                Me.Text = "該当なし"

                ScanTimer.Enabled = False

                ' A message box is added only for the minimized command-line run, where the label
                ' would not be seen.
                If Me.WindowState = FormWindowState.Minimized Then
                    MsgBox("該当ファイルなし")
                End If

                System.Threading.Thread.Sleep(5000)
                End
            End If

        Else
            ' This branch runs once IsLoaded is True, set by FileListRun or after ExeRun.
            StatusLabel.Text = "使用ファイル : " & CurrentFile

            MessageLabel.Text = "ドラッグドロップ処理" & vbCrLf & "実行中 " & LoopCounter & "/" & LoopMax
            Me.Text = LoopCounter & "/" & LoopMax & " 実行"

            StatusLabel.Refresh()
            MessageLabel.Refresh()
        End If

        If AllDone = True Then
            MessageLabel.Text = "全て終了しました"
            ' Static keeps the count between ticks: at 300 ms a tick, the tenth tick ends the
            ' process about 3 s after AllDone.
            Static CloseCounter As Integer = 0

            CloseCounter = CloseCounter + 1
            If CloseCounter = 10 Then
                End
            End If
        End If

    End Sub

End Class
