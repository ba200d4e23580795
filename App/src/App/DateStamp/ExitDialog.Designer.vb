Namespace App.DateStamp
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExitDialog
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
        Me.QuestionLabel = New System.Windows.Forms.Label()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.StayButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'QuestionLabel
        '
        Me.QuestionLabel.Location = New System.Drawing.Point(16, 16)
        Me.QuestionLabel.Name = "QuestionLabel"
        Me.QuestionLabel.Size = New System.Drawing.Size(288, 40)
        Me.QuestionLabel.TabIndex = 0
        Me.QuestionLabel.Text = "変更した日付を書き込んで終了しますか"
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(128, 64)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(80, 24)
        Me.ExitButton.TabIndex = 1
        Me.ExitButton.Text = "終了"
        '
        'StayButton
        '
        Me.StayButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.StayButton.Location = New System.Drawing.Point(224, 64)
        Me.StayButton.Name = "StayButton"
        Me.StayButton.Size = New System.Drawing.Size(80, 24)
        Me.StayButton.TabIndex = 2
        Me.StayButton.Text = "キャンセル"
        '
        'ExitDialog
        '
        Me.AcceptButton = Me.ExitButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.StayButton
        Me.ClientSize = New System.Drawing.Size(320, 100)
        Me.Controls.Add(Me.StayButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.QuestionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExitDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "終了"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QuestionLabel As System.Windows.Forms.Label
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents StayButton As System.Windows.Forms.Button
End Class
End Namespace
