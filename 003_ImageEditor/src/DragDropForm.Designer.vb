Namespace ImageEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DragDropForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LabelDragMsg = New System.Windows.Forms.Label
        Me.LabelErrMsg = New System.Windows.Forms.Label
        Me.MessageTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LabelDragMsg
        '
        Me.LabelDragMsg.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelDragMsg.Location = New System.Drawing.Point(8, 8)
        Me.LabelDragMsg.Name = "LabelDragMsg"
        Me.LabelDragMsg.Size = New System.Drawing.Size(208, 96)
        Me.LabelDragMsg.TabIndex = 0
        Me.LabelDragMsg.Text = "ここに画像を" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ドラッグドロップ"
        Me.LabelDragMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelErrMsg
        '
        Me.LabelErrMsg.BackColor = System.Drawing.Color.Red
        Me.LabelErrMsg.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelErrMsg.ForeColor = System.Drawing.Color.Yellow
        Me.LabelErrMsg.Location = New System.Drawing.Point(0, 0)
        Me.LabelErrMsg.Name = "LabelErrMsg"
        Me.LabelErrMsg.Size = New System.Drawing.Size(224, 112)
        Me.LabelErrMsg.TabIndex = 1
        Me.LabelErrMsg.Text = "＊　画像では　＊" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "＊　ありません　＊" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*　 フォルダは 　*" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*指定できません*"
        Me.LabelErrMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelErrMsg.Visible = False
        '
        'MessageTimer
        '
        Me.MessageTimer.Enabled = True
        Me.MessageTimer.Interval = 1000
        '
        'FormDrag
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 113)
        Me.Controls.Add(Me.LabelDragMsg)
        Me.Controls.Add(Me.LabelErrMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDrag"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelDragMsg As System.Windows.Forms.Label
    Friend WithEvents LabelErrMsg As System.Windows.Forms.Label
    Friend WithEvents MessageTimer As System.Windows.Forms.Timer
End Class
End Namespace
