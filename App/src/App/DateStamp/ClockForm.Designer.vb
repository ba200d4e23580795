Namespace App.DateStamp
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
        Me.components = New System.ComponentModel.Container
        Me.ClockBox = New System.Windows.Forms.PictureBox
        Me.ClockMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetNowItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlusOneItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlusFiveItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MidnightItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Ticker = New System.Windows.Forms.Timer(Me.components)
        Me.DatePicker = New System.Windows.Forms.DateTimePicker
        Me.TimeLabel = New System.Windows.Forms.Label
        Me.YearScroll = New System.Windows.Forms.HScrollBar
        Me.YearLabel = New System.Windows.Forms.Label
        Me.DayLabel = New System.Windows.Forms.Label
        Me.DayScroll = New System.Windows.Forms.HScrollBar
        Me.MonthLabel = New System.Windows.Forms.Label
        Me.MonthScroll = New System.Windows.Forms.HScrollBar
        Me.TodayLabel = New System.Windows.Forms.Label
        Me.NowLabel = New System.Windows.Forms.Label
        CType(Me.ClockBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClockMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClockBox
        '
        Me.ClockBox.BackColor = System.Drawing.Color.White
        Me.ClockBox.ContextMenuStrip = Me.ClockMenu
        Me.ClockBox.Location = New System.Drawing.Point(0, 104)
        Me.ClockBox.Name = "PictureBoxClock"
        Me.ClockBox.Size = New System.Drawing.Size(224, 224)
        Me.ClockBox.TabIndex = 0
        Me.ClockBox.TabStop = False
        '
        'ClockMenu
        '
        Me.ClockMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetNowItem, Me.PlusOneItem, Me.PlusFiveItem, Me.MidnightItem, Me.CloseItem})
        Me.ClockMenu.Name = "ContextMenuStrip_Clock"
        Me.ClockMenu.Size = New System.Drawing.Size(296, 114)
        '
        'SetNowItem
        '
        Me.SetNowItem.Name = "現在時刻に設定ToolStripMenuItem"
        Me.SetNowItem.Size = New System.Drawing.Size(295, 22)
        Me.SetNowItem.Text = "現在時刻に設定"
        '
        'PlusOneItem
        '
        Me.PlusOneItem.Name = "現在時刻1分後に設定ToolStripMenuItem"
        Me.PlusOneItem.Size = New System.Drawing.Size(295, 22)
        Me.PlusOneItem.Text = "現在時刻＋１分後に設定"
        '
        'PlusFiveItem
        '
        Me.PlusFiveItem.Name = "現在時刻５分後に設定ToolStripMenuItem"
        Me.PlusFiveItem.Size = New System.Drawing.Size(295, 22)
        Me.PlusFiveItem.Text = "現在時刻＋５分後に設定"
        '
        'MidnightItem
        '
        Me.MidnightItem.CheckOnClick = True
        Me.MidnightItem.Name = "C深夜表示ToolStripMenuItem"
        Me.MidnightItem.Size = New System.Drawing.Size(295, 22)
        Me.MidnightItem.Text = "深夜表示(0:00～5:00→24:00～29:00）"
        '
        'CloseItem
        '
        Me.CloseItem.Name = "閉じるToolStripMenuItem"
        Me.CloseItem.Size = New System.Drawing.Size(295, 22)
        Me.CloseItem.Text = "閉じる"
        '
        'Ticker
        '
        Me.Ticker.Enabled = True
        Me.Ticker.Interval = 1000
        '
        'DatePicker
        '
        Me.DatePicker.CalendarFont = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DatePicker.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DatePicker.Location = New System.Drawing.Point(8, 0)
        Me.DatePicker.Name = "DateTimePicker1"
        Me.DatePicker.Size = New System.Drawing.Size(184, 27)
        Me.DatePicker.TabIndex = 4
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.3!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(0, 336)
        Me.TimeLabel.Name = "Label表示"
        Me.TimeLabel.Size = New System.Drawing.Size(221, 18)
        Me.TimeLabel.TabIndex = 5
        Me.TimeLabel.Text = "まだ 2021/07/07(月)00:00:00"
        '
        'YearScroll
        '
        Me.YearScroll.Location = New System.Drawing.Point(8, 32)
        Me.YearScroll.Maximum = 2109
        Me.YearScroll.Minimum = 1900
        Me.YearScroll.Name = "HScrollBar年"
        Me.YearScroll.Size = New System.Drawing.Size(144, 24)
        Me.YearScroll.TabIndex = 6
        Me.YearScroll.Value = 1900
        '
        'YearLabel
        '
        Me.YearLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YearLabel.Location = New System.Drawing.Point(152, 32)
        Me.YearLabel.Name = "Label年"
        Me.YearLabel.Size = New System.Drawing.Size(64, 23)
        Me.YearLabel.TabIndex = 7
        Me.YearLabel.Text = "2000"
        Me.YearLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DayLabel
        '
        Me.DayLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DayLabel.Location = New System.Drawing.Point(152, 80)
        Me.DayLabel.Name = "Label日"
        Me.DayLabel.Size = New System.Drawing.Size(64, 23)
        Me.DayLabel.TabIndex = 9
        Me.DayLabel.Text = "2000"
        Me.DayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DayScroll
        '
        Me.DayScroll.LargeChange = 1
        Me.DayScroll.Location = New System.Drawing.Point(8, 80)
        Me.DayScroll.Maximum = 31
        Me.DayScroll.Minimum = 1
        Me.DayScroll.Name = "HScrollBar日"
        Me.DayScroll.Size = New System.Drawing.Size(144, 24)
        Me.DayScroll.TabIndex = 8
        Me.DayScroll.Value = 1
        '
        'MonthLabel
        '
        Me.MonthLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MonthLabel.Location = New System.Drawing.Point(152, 56)
        Me.MonthLabel.Name = "Label月"
        Me.MonthLabel.Size = New System.Drawing.Size(64, 23)
        Me.MonthLabel.TabIndex = 11
        Me.MonthLabel.Text = "2000"
        Me.MonthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MonthScroll
        '
        Me.MonthScroll.LargeChange = 1
        Me.MonthScroll.Location = New System.Drawing.Point(8, 56)
        Me.MonthScroll.Maximum = 12
        Me.MonthScroll.Minimum = 1
        Me.MonthScroll.Name = "HScrollBar月"
        Me.MonthScroll.Size = New System.Drawing.Size(144, 24)
        Me.MonthScroll.TabIndex = 10
        Me.MonthScroll.Value = 1
        '
        'TodayLabel
        '
        Me.TodayLabel.AutoSize = True
        Me.TodayLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TodayLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TodayLabel.Location = New System.Drawing.Point(176, 104)
        Me.TodayLabel.Name = "Label今日"
        Me.TodayLabel.Size = New System.Drawing.Size(49, 20)
        Me.TodayLabel.TabIndex = 12
        Me.TodayLabel.Text = "今日"
        '
        'NowLabel
        '
        Me.NowLabel.AutoSize = True
        Me.NowLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NowLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NowLabel.Location = New System.Drawing.Point(0, 104)
        Me.NowLabel.Name = "Label今"
        Me.NowLabel.Size = New System.Drawing.Size(29, 20)
        Me.NowLabel.TabIndex = 13
        Me.NowLabel.Text = "今"
        '
        'ClockForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 330)
        Me.Controls.Add(Me.NowLabel)
        Me.Controls.Add(Me.TodayLabel)
        Me.Controls.Add(Me.MonthLabel)
        Me.Controls.Add(Me.MonthScroll)
        Me.Controls.Add(Me.DayLabel)
        Me.Controls.Add(Me.DayScroll)
        Me.Controls.Add(Me.YearLabel)
        Me.Controls.Add(Me.YearScroll)
        Me.Controls.Add(Me.DatePicker)
        Me.Controls.Add(Me.ClockBox)
        Me.Controls.Add(Me.TimeLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(130, 150)
        Me.Name = "FormClock"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.ClockBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClockMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClockBox As System.Windows.Forms.PictureBox
    Friend WithEvents ClockMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PlusOneItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetNowItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlusFiveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ticker As System.Windows.Forms.Timer
    Friend WithEvents MidnightItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents YearScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents YearLabel As System.Windows.Forms.Label
    Friend WithEvents DayLabel As System.Windows.Forms.Label
    Friend WithEvents DayScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents MonthLabel As System.Windows.Forms.Label
    Friend WithEvents MonthScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents TodayLabel As System.Windows.Forms.Label
    Friend WithEvents NowLabel As System.Windows.Forms.Label
End Class
End Namespace
