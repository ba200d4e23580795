<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClockForm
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
        Me.components = New System.ComponentModel.Container()
        Me.ClockPictureBox = New System.Windows.Forms.PictureBox()
        Me.ClockContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetNowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetOneMinuteLaterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetFiveMinutesLaterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MidnightDisplayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.ClockPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClockContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClockPictureBox
        '
        Me.ClockPictureBox.BackColor = System.Drawing.Color.White
        Me.ClockPictureBox.ContextMenuStrip = Me.ClockContextMenu
        Me.ClockPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.ClockPictureBox.Name = "PictureBoxClock"
        Me.ClockPictureBox.Size = New System.Drawing.Size(300, 300)
        Me.ClockPictureBox.TabIndex = 0
        Me.ClockPictureBox.TabStop = False
        '
        'ClockContextMenu
        '
        Me.ClockContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetNowMenuItem, Me.SetOneMinuteLaterMenuItem, Me.SetFiveMinutesLaterMenuItem, Me.MidnightDisplayMenuItem, Me.CloseMenuItem})
        Me.ClockContextMenu.Name = "ContextMenuStrip_Clock"
        Me.ClockContextMenu.Size = New System.Drawing.Size(296, 136)
        '
        'SetNowMenuItem
        '
        Me.SetNowMenuItem.Name = "現在時刻に設定ToolStripMenuItem"
        Me.SetNowMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.SetNowMenuItem.Text = "現在時刻に設定"
        '
        'SetOneMinuteLaterMenuItem
        '
        Me.SetOneMinuteLaterMenuItem.Name = "現在時刻1分後に設定ToolStripMenuItem"
        Me.SetOneMinuteLaterMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.SetOneMinuteLaterMenuItem.Text = "現在時刻＋１分後に設定"
        '
        'SetFiveMinutesLaterMenuItem
        '
        Me.SetFiveMinutesLaterMenuItem.Name = "現在時刻５分後に設定ToolStripMenuItem"
        Me.SetFiveMinutesLaterMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.SetFiveMinutesLaterMenuItem.Text = "現在時刻＋５分後に設定"
        '
        'CloseMenuItem
        '
        Me.CloseMenuItem.Name = "閉じるToolStripMenuItem"
        Me.CloseMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.CloseMenuItem.Text = "閉じる"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(80, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'ClockTimer
        '
        Me.ClockTimer.Enabled = True
        Me.ClockTimer.Interval = 1000
        '
        'MidnightDisplayMenuItem
        '
        Me.MidnightDisplayMenuItem.CheckOnClick = True
        Me.MidnightDisplayMenuItem.Name = "C深夜表示ToolStripMenuItem"
        Me.MidnightDisplayMenuItem.Size = New System.Drawing.Size(295, 22)
        Me.MidnightDisplayMenuItem.Text = "深夜表示(0:00～5:00→24:00～29:00）"
        '
        'ClockForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 300)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ClockPictureBox)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(130, 150)
        Me.Name = "FormClock"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.ClockPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClockContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClockPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ClockContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetOneMinuteLaterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetNowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetFiveMinutesLaterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents MidnightDisplayMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
