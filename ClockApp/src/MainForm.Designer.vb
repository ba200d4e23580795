<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.ModeTabs = New System.Windows.Forms.TabControl()
        Me.DateTab = New System.Windows.Forms.TabPage()
        Me.TimeTab = New System.Windows.Forms.TabPage()
        Me.FileTimeTab = New System.Windows.Forms.TabPage()
        Me.SettingsTab = New System.Windows.Forms.TabPage()
        Me.TodayButton = New System.Windows.Forms.Button()
        Me.DatePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.YearScrollBar = New System.Windows.Forms.HScrollBar()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.MonthScrollBar = New System.Windows.Forms.HScrollBar()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.DayScrollBar = New System.Windows.Forms.HScrollBar()
        Me.BackgroundPictureBox = New System.Windows.Forms.PictureBox()
        Me.DropPictureBox = New System.Windows.Forms.PictureBox()
        Me.NowButton = New System.Windows.Forms.Button()
        Me.PlusOneMinuteButton = New System.Windows.Forms.Button()
        Me.PlusFiveMinutesButton = New System.Windows.Forms.Button()
        Me.ClockButton = New System.Windows.Forms.Button()
        Me.DatePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.FirstToolButton = New System.Windows.Forms.Button()
        Me.SecondToolButton = New System.Windows.Forms.Button()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.InsertButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.SortButton = New System.Windows.Forms.Button()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        CType(Me.BackgroundPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DropPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ModeTabs.SuspendLayout()
        Me.DateTab.SuspendLayout()
        Me.TimeTab.SuspendLayout()
        Me.FileTimeTab.SuspendLayout()
        Me.SettingsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ModeTabs
        '
        Me.ModeTabs.Controls.Add(Me.DateTab)
        Me.ModeTabs.Controls.Add(Me.TimeTab)
        Me.ModeTabs.Controls.Add(Me.FileTimeTab)
        Me.ModeTabs.Controls.Add(Me.SettingsTab)
        Me.ModeTabs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModeTabs.Location = New System.Drawing.Point(4, 4)
        Me.ModeTabs.Size = New System.Drawing.Size(336, 252)
        Me.ModeTabs.Name = "ModeTabs"
        '
        'DateTab
        '
        Me.DateTab.Controls.Add(Me.TodayButton)
        Me.DateTab.Controls.Add(Me.DatePicker1)
        Me.DateTab.Controls.Add(Me.TitleLabel)
        Me.DateTab.Controls.Add(Me.YearScrollBar)
        Me.DateTab.Controls.Add(Me.FooterLabel)
        Me.DateTab.Controls.Add(Me.MonthScrollBar)
        Me.DateTab.Controls.Add(Me.HintLabel)
        Me.DateTab.Controls.Add(Me.DayScrollBar)
        Me.DateTab.Controls.Add(Me.BackgroundPictureBox)
        Me.DateTab.Text = "日付"
        Me.DateTab.Location = New System.Drawing.Point(4, 22)
        Me.DateTab.Name = "DateTab"
        Me.DateTab.Size = New System.Drawing.Size(328, 226)
        Me.DateTab.UseVisualStyleBackColor = True
        '
        'TimeTab
        '
        Me.TimeTab.Controls.Add(Me.DropPictureBox)
        Me.TimeTab.Controls.Add(Me.NowButton)
        Me.TimeTab.Controls.Add(Me.PlusOneMinuteButton)
        Me.TimeTab.Controls.Add(Me.PlusFiveMinutesButton)
        Me.TimeTab.Controls.Add(Me.ClockButton)
        Me.TimeTab.Controls.Add(Me.DatePicker2)
        Me.TimeTab.Text = "時刻"
        Me.TimeTab.Location = New System.Drawing.Point(4, 22)
        Me.TimeTab.Name = "TimeTab"
        Me.TimeTab.Size = New System.Drawing.Size(328, 226)
        Me.TimeTab.UseVisualStyleBackColor = True
        '
        'FileTimeTab
        '
        Me.FileTimeTab.Controls.Add(Me.FirstToolButton)
        Me.FileTimeTab.Controls.Add(Me.SecondToolButton)
        Me.FileTimeTab.Text = "ファイル日時"
        Me.FileTimeTab.Location = New System.Drawing.Point(4, 22)
        Me.FileTimeTab.Name = "FileTimeTab"
        Me.FileTimeTab.Size = New System.Drawing.Size(328, 226)
        Me.FileTimeTab.UseVisualStyleBackColor = True
        '
        'SettingsTab
        '
        Me.SettingsTab.Controls.Add(Me.PathTextBox)
        Me.SettingsTab.Controls.Add(Me.InsertButton)
        Me.SettingsTab.Controls.Add(Me.DeleteButton)
        Me.SettingsTab.Controls.Add(Me.SortButton)
        Me.SettingsTab.Controls.Add(Me.ResetButton)
        Me.SettingsTab.Text = "一覧"
        Me.SettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab.Name = "SettingsTab"
        Me.SettingsTab.Size = New System.Drawing.Size(328, 226)
        Me.SettingsTab.UseVisualStyleBackColor = True
        '
        'TodayButton
        '
        Me.TodayButton.Location = New System.Drawing.Point(8, 8)
        Me.TodayButton.Size = New System.Drawing.Size(75, 23)
        Me.TodayButton.Text = "今日"
        Me.TodayButton.Name = "TodayButton"
        '
        'DatePicker1
        '
        Me.DatePicker1.Location = New System.Drawing.Point(96, 9)
        Me.DatePicker1.Size = New System.Drawing.Size(200, 19)
        Me.DatePicker1.Name = "DatePicker1"
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(8, 48)
        Me.TitleLabel.Size = New System.Drawing.Size(64, 16)
        Me.TitleLabel.Text = "年"
        Me.TitleLabel.Name = "TitleLabel"
        '
        'YearScrollBar
        '
        Me.YearScrollBar.Location = New System.Drawing.Point(80, 46)
        Me.YearScrollBar.Maximum = 2100
        Me.YearScrollBar.Minimum = 1900
        Me.YearScrollBar.LargeChange = 1
        Me.YearScrollBar.Size = New System.Drawing.Size(216, 20)
        Me.YearScrollBar.Value = 2000
        Me.YearScrollBar.Name = "YearScrollBar"
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(8, 84)
        Me.FooterLabel.Size = New System.Drawing.Size(64, 16)
        Me.FooterLabel.Text = "月"
        Me.FooterLabel.Name = "FooterLabel"
        '
        'MonthScrollBar
        '
        Me.MonthScrollBar.Location = New System.Drawing.Point(80, 82)
        Me.MonthScrollBar.Maximum = 12
        Me.MonthScrollBar.Minimum = 1
        Me.MonthScrollBar.LargeChange = 1
        Me.MonthScrollBar.Size = New System.Drawing.Size(216, 20)
        Me.MonthScrollBar.Value = 1
        Me.MonthScrollBar.Name = "MonthScrollBar"
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(8, 120)
        Me.HintLabel.Size = New System.Drawing.Size(64, 16)
        Me.HintLabel.Text = "日"
        Me.HintLabel.Name = "HintLabel"
        '
        'DayScrollBar
        '
        Me.DayScrollBar.Location = New System.Drawing.Point(80, 118)
        Me.DayScrollBar.Maximum = 31
        Me.DayScrollBar.Minimum = 1
        Me.DayScrollBar.LargeChange = 1
        Me.DayScrollBar.Size = New System.Drawing.Size(216, 20)
        Me.DayScrollBar.Value = 1
        Me.DayScrollBar.Name = "DayScrollBar"
        '
        'BackgroundPictureBox
        '
        Me.BackgroundPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackgroundPictureBox.Name = "BackgroundPictureBox"
        '
        'DropPictureBox
        '
        Me.DropPictureBox.BackColor = System.Drawing.Color.White
        Me.DropPictureBox.Location = New System.Drawing.Point(4, 4)
        Me.DropPictureBox.Size = New System.Drawing.Size(176, 176)
        Me.DropPictureBox.Name = "DropPictureBox"
        '
        'NowButton
        '
        Me.NowButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NowButton.Location = New System.Drawing.Point(236, 8)
        Me.NowButton.Size = New System.Drawing.Size(84, 23)
        Me.NowButton.Text = "現在時刻"
        Me.NowButton.Name = "NowButton"
        '
        'PlusOneMinuteButton
        '
        Me.PlusOneMinuteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlusOneMinuteButton.Location = New System.Drawing.Point(236, 37)
        Me.PlusOneMinuteButton.Size = New System.Drawing.Size(84, 23)
        Me.PlusOneMinuteButton.Text = "＋１分"
        Me.PlusOneMinuteButton.Name = "PlusOneMinuteButton"
        '
        'PlusFiveMinutesButton
        '
        Me.PlusFiveMinutesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlusFiveMinutesButton.Location = New System.Drawing.Point(236, 66)
        Me.PlusFiveMinutesButton.Size = New System.Drawing.Size(84, 23)
        Me.PlusFiveMinutesButton.Text = "＋５分"
        Me.PlusFiveMinutesButton.Name = "PlusFiveMinutesButton"
        '
        'ClockButton
        '
        Me.ClockButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClockButton.Location = New System.Drawing.Point(236, 104)
        Me.ClockButton.Size = New System.Drawing.Size(84, 23)
        Me.ClockButton.Text = "時刻取得"
        Me.ClockButton.Name = "ClockButton"
        '
        'DatePicker2
        '
        Me.DatePicker2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DatePicker2.ShowUpDown = True
        Me.DatePicker2.Location = New System.Drawing.Point(236, 133)
        Me.DatePicker2.Size = New System.Drawing.Size(84, 19)
        Me.DatePicker2.Name = "DatePicker2"
        '
        'FirstToolButton
        '
        Me.FirstToolButton.Location = New System.Drawing.Point(8, 8)
        Me.FirstToolButton.Size = New System.Drawing.Size(150, 23)
        Me.FirstToolButton.Text = "日時をコピー"
        Me.FirstToolButton.Name = "FirstToolButton"
        '
        'SecondToolButton
        '
        Me.SecondToolButton.Location = New System.Drawing.Point(8, 37)
        Me.SecondToolButton.Size = New System.Drawing.Size(150, 23)
        Me.SecondToolButton.Text = "手動日付編集"
        Me.SecondToolButton.Name = "SecondToolButton"
        '
        'PathTextBox
        '
        Me.PathTextBox.AllowDrop = True
        Me.PathTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathTextBox.Location = New System.Drawing.Point(4, 4)
        Me.PathTextBox.Multiline = True
        Me.PathTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PathTextBox.Size = New System.Drawing.Size(228, 218)
        Me.PathTextBox.Name = "PathTextBox"
        '
        'InsertButton
        '
        Me.InsertButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsertButton.Location = New System.Drawing.Point(240, 8)
        Me.InsertButton.Size = New System.Drawing.Size(80, 23)
        Me.InsertButton.Text = "追加"
        Me.InsertButton.Name = "InsertButton"
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteButton.Location = New System.Drawing.Point(240, 37)
        Me.DeleteButton.Size = New System.Drawing.Size(80, 23)
        Me.DeleteButton.Text = "削除"
        Me.DeleteButton.Name = "DeleteButton"
        '
        'SortButton
        '
        Me.SortButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SortButton.Location = New System.Drawing.Point(240, 66)
        Me.SortButton.Size = New System.Drawing.Size(80, 23)
        Me.SortButton.Text = "並べ替え"
        Me.SortButton.Name = "SortButton"
        '
        'ResetButton
        '
        Me.ResetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetButton.Location = New System.Drawing.Point(240, 104)
        Me.ResetButton.Size = New System.Drawing.Size(80, 23)
        Me.ResetButton.Text = "リセット"
        Me.ResetButton.Name = "ResetButton"
        '
        'ExitButton
        '
        Me.ExitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExitButton.Location = New System.Drawing.Point(265, 262)
        Me.ExitButton.Size = New System.Drawing.Size(75, 23)
        Me.ExitButton.Text = "終了"
        Me.ExitButton.Name = "ExitButton"
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(344, 292)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.ModeTabs)
        Me.MaximumSize = New System.Drawing.Size(560, 560)
        Me.MinimumSize = New System.Drawing.Size(360, 330)
        Me.Name = "MainForm"
        Me.Text = "日付一覧"
        CType(Me.BackgroundPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DropPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsTab.ResumeLayout(False)
        Me.SettingsTab.PerformLayout()
        Me.FileTimeTab.ResumeLayout(False)
        Me.TimeTab.ResumeLayout(False)
        Me.DateTab.ResumeLayout(False)
        Me.ModeTabs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ModeTabs As System.Windows.Forms.TabControl
    Friend WithEvents DateTab As System.Windows.Forms.TabPage
    Friend WithEvents TimeTab As System.Windows.Forms.TabPage
    Friend WithEvents FileTimeTab As System.Windows.Forms.TabPage
    Friend WithEvents SettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents TodayButton As System.Windows.Forms.Button
    Friend WithEvents DatePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents YearScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents MonthScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents DayScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents BackgroundPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents DropPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents NowButton As System.Windows.Forms.Button
    Friend WithEvents PlusOneMinuteButton As System.Windows.Forms.Button
    Friend WithEvents PlusFiveMinutesButton As System.Windows.Forms.Button
    Friend WithEvents ClockButton As System.Windows.Forms.Button
    Friend WithEvents DatePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents FirstToolButton As System.Windows.Forms.Button
    Friend WithEvents SecondToolButton As System.Windows.Forms.Button
    Friend WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InsertButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents SortButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
End Class
