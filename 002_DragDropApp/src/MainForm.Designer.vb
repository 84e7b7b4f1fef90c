Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Friend WithEvents ScanTimer As System.Windows.Forms.Timer
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ExeLoadButton = New System.Windows.Forms.Button()
        Me.ExeRunButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ScanTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'ButtonExeLoad
        '
        Me.ExeLoadButton.Enabled = False
        Me.ExeLoadButton.Location = New System.Drawing.Point(16, 216)
        Me.ExeLoadButton.Name = "ButtonExeLoad"
        Me.ExeLoadButton.Size = New System.Drawing.Size(120, 40)
        Me.ExeLoadButton.TabIndex = 0
        Me.ExeLoadButton.Text = "EXEファイル読込"
        '
        'ButtonExeRun
        '
        Me.ExeRunButton.Location = New System.Drawing.Point(152, 216)
        Me.ExeRunButton.Name = "ButtonExeRun"
        Me.ExeRunButton.Size = New System.Drawing.Size(120, 40)
        Me.ExeRunButton.TabIndex = 1
        Me.ExeRunButton.Text = "EXEファイル実行"
        '
        'Label1
        '
        Me.StatusLabel.Location = New System.Drawing.Point(8, 48)
        Me.StatusLabel.Name = "Label1"
        Me.StatusLabel.Size = New System.Drawing.Size(272, 64)
        Me.StatusLabel.TabIndex = 2
        Me.StatusLabel.Text = "Label1"
        '
        'Label2
        '
        Me.FileNameLabel.Location = New System.Drawing.Point(8, 8)
        Me.FileNameLabel.Name = "Label2"
        Me.FileNameLabel.Size = New System.Drawing.Size(272, 32)
        Me.FileNameLabel.TabIndex = 3
        Me.FileNameLabel.Text = "Label2"
        '
        'Label3
        '
        Me.MessageLabel.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(8, 136)
        Me.MessageLabel.Name = "Label3"
        Me.MessageLabel.Size = New System.Drawing.Size(272, 64)
        Me.MessageLabel.TabIndex = 4
        Me.MessageLabel.Text = "　この画面上にフォルダを     ドラッグドロップして下さい"
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.FileNameLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ExeRunButton)
        Me.Controls.Add(Me.ExeLoadButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "ﾌｫﾙﾀﾞ内DragDrop"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents ExeLoadButton As System.Windows.Forms.Button
    Friend WithEvents ExeRunButton As System.Windows.Forms.Button
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog

End Class
