Namespace Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyErrorForm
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


    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SourceDetailLabel = New System.Windows.Forms.Label
        Me.DestinationDetailLabel = New System.Windows.Forms.Label
        Me.SourceCaptionLabel = New System.Windows.Forms.Label
        Me.DestinationCaptionLabel = New System.Windows.Forms.Label
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(8, 16)
        Me.HeaderLabel.Name = "Label1"
        Me.HeaderLabel.Size = New System.Drawing.Size(264, 16)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "ファイル日時のコピーに失敗しました"
        '
        'SourceDetailLabel
        '
        Me.SourceDetailLabel.Location = New System.Drawing.Point(24, 72)
        Me.SourceDetailLabel.Name = "Label元"
        Me.SourceDetailLabel.Size = New System.Drawing.Size(248, 48)
        Me.SourceDetailLabel.TabIndex = 1
        Me.SourceDetailLabel.Text = "Label1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ぁべｌ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ああああ" & Global.Microsoft.VisualBasic.ChrW(13) & _
            Global.Microsoft.VisualBasic.ChrW(10) & "いいい" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ううう"
        '
        'DestinationDetailLabel
        '
        Me.DestinationDetailLabel.Location = New System.Drawing.Point(24, 160)
        Me.DestinationDetailLabel.Name = "Label先"
        Me.DestinationDetailLabel.Size = New System.Drawing.Size(248, 48)
        Me.DestinationDetailLabel.TabIndex = 2
        Me.DestinationDetailLabel.Text = "Label1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ぁべｌ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ああああ" & Global.Microsoft.VisualBasic.ChrW(13) & _
            Global.Microsoft.VisualBasic.ChrW(10) & "いいい"
        '
        'SourceCaptionLabel
        '
        Me.SourceCaptionLabel.Location = New System.Drawing.Point(8, 48)
        Me.SourceCaptionLabel.Name = "Label2"
        Me.SourceCaptionLabel.Size = New System.Drawing.Size(264, 16)
        Me.SourceCaptionLabel.TabIndex = 3
        Me.SourceCaptionLabel.Text = "コピー元"
        '
        'DestinationCaptionLabel
        '
        Me.DestinationCaptionLabel.Location = New System.Drawing.Point(8, 136)
        Me.DestinationCaptionLabel.Name = "Label3"
        Me.DestinationCaptionLabel.Size = New System.Drawing.Size(264, 16)
        Me.DestinationCaptionLabel.TabIndex = 4
        Me.DestinationCaptionLabel.Text = "コピー先"
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 20000
        '
        'CopyErrorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 217)
        Me.Controls.Add(Me.DestinationCaptionLabel)
        Me.Controls.Add(Me.SourceCaptionLabel)
        Me.Controls.Add(Me.DestinationDetailLabel)
        Me.Controls.Add(Me.SourceDetailLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormErrPrint"
        Me.Text = "コピーエラー"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SourceDetailLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationDetailLabel As System.Windows.Forms.Label
    Friend WithEvents SourceCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer

End Class
End Namespace
