Namespace App.DateStamp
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LoadFolderButton = New System.Windows.Forms.Button()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.DateTextBox = New System.Windows.Forms.TextBox()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.FileList = New System.Windows.Forms.PictureBox()
        Me.FileContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerStartMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerEndMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetStartHereMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetEndHereMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetMarkerFromFolderMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkAllMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyCurrentCreatedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteCreatedRangeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoCreatedRangeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyCurrentModifiedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteModifiedRangeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoModifiedRangeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThirdSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.CreatedClockMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyCreatedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteCreatedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoCreatedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirstSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ModifiedClockMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyModifiedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteModifiedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoModifiedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ShrinkNameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrontNameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MiddleNameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateEditPanel = New System.Windows.Forms.Panel()
        Me.ClockIcon = New System.Windows.Forms.PictureBox()
        Me.WeekdayLabel = New System.Windows.Forms.Label()
        Me.SecondComboBox = New System.Windows.Forms.ComboBox()
        Me.MinuteComboBox = New System.Windows.Forms.ComboBox()
        Me.HourComboBox = New System.Windows.Forms.ComboBox()
        Me.DayComboBox = New System.Windows.Forms.ComboBox()
        Me.MonthComboBox = New System.Windows.Forms.ComboBox()
        Me.YearUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ChangeLabel = New System.Windows.Forms.Label()
        Me.StatusGroup = New System.Windows.Forms.GroupBox()
        Me.ContentLabel2 = New System.Windows.Forms.Label()
        Me.ProcessLabel = New System.Windows.Forms.Label()
        Me.ContentLabel1 = New System.Windows.Forms.Label()
        Me.FileScrollBar = New System.Windows.Forms.VScrollBar()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.AppPathTestButton = New System.Windows.Forms.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.LoadRestoreInfoButton = New System.Windows.Forms.Button()
        Me.RestoreDateButton = New System.Windows.Forms.Button()
        Me.SetDateButton = New System.Windows.Forms.Button()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        CType(Me.FileList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileContextMenu.SuspendLayout()
        Me.DateEditPanel.SuspendLayout()
        CType(Me.ClockIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LoadFolderButton
        '
        Me.LoadFolderButton.AllowDrop = True
        Me.LoadFolderButton.Location = New System.Drawing.Point(16, 8)
        Me.LoadFolderButton.Name = "Buttonフォルダ読み込み"
        Me.LoadFolderButton.Size = New System.Drawing.Size(152, 32)
        Me.LoadFolderButton.TabIndex = 0
        Me.LoadFolderButton.Text = "フォルダ読み込み"
        Me.LoadFolderButton.UseVisualStyleBackColor = True
        '
        'DateTextBox
        '
        Me.DateTextBox.Location = New System.Drawing.Point(8, 48)
        Me.DateTextBox.Multiline = True
        Me.DateTextBox.Name = "TextBox1"
        Me.DateTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DateTextBox.Size = New System.Drawing.Size(760, 144)
        Me.DateTextBox.TabIndex = 1
        Me.DateTextBox.Visible = False
        Me.DateTextBox.WordWrap = False
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 1000
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(8, 248)
        Me.NameTextBox.Multiline = True
        Me.NameTextBox.Name = "TextBox2"
        Me.NameTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.NameTextBox.Size = New System.Drawing.Size(752, 192)
        Me.NameTextBox.TabIndex = 2
        Me.NameTextBox.Visible = False
        '
        'FileList
        '
        Me.FileList.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FileList.ContextMenuStrip = Me.FileContextMenu
        Me.FileList.Location = New System.Drawing.Point(8, 48)
        Me.FileList.Name = "PictureBox一覧"
        Me.FileList.Size = New System.Drawing.Size(760, 440)
        Me.FileList.TabIndex = 3
        Me.FileList.TabStop = False
        '
        'FileContextMenu
        '
        Me.FileContextMenu.Font = New System.Drawing.Font("メイリオ", 9.0!)
        Me.FileContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NameMenuItem, Me.MarkerMenuItem, Me.ThirdSeparator, Me.CreatedClockMenuItem, Me.CopyCreatedMenuItem, Me.PasteCreatedMenuItem, Me.UndoCreatedMenuItem, Me.FirstSeparator, Me.ModifiedClockMenuItem, Me.CopyModifiedMenuItem, Me.PasteModifiedMenuItem, Me.UndoModifiedMenuItem, Me.SecondSeparator, Me.ShrinkNameMenuItem, Me.FrontNameMenuItem, Me.MiddleNameMenuItem})
        Me.FileContextMenu.Name = "ContextMenuStrip操作"
        Me.FileContextMenu.Size = New System.Drawing.Size(197, 308)
        '
        'NameMenuItem
        '
        Me.NameMenuItem.Enabled = False
        Me.NameMenuItem.Name = "_ファイルの名前ToolStripMenuItem"
        Me.NameMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.NameMenuItem.Text = "名前"
        '
        'MarkerMenuItem
        '
        Me.MarkerMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarkerStartMenuItem, Me.MarkerEndMenuItem, Me.SetStartHereMenuItem, Me.SetEndHereMenuItem, Me.SetMarkerFromFolderMenuItem, Me.MarkAllMenuItem, Me.MarkerSeparator, Me.CopyCurrentCreatedMenuItem, Me.PasteCreatedRangeMenuItem, Me.UndoCreatedRangeMenuItem, Me.MarkerSeparator2, Me.CopyCurrentModifiedMenuItem, Me.PasteModifiedRangeMenuItem, Me.UndoModifiedRangeMenuItem})
        Me.MarkerMenuItem.Name = "マーカーToolStripMenuItem"
        Me.MarkerMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.MarkerMenuItem.Text = "マーカー"
        '
        'MarkerStartMenuItem
        '
        Me.MarkerStartMenuItem.Enabled = False
        Me.MarkerStartMenuItem.Name = "マーカー始点ToolStripMenuItem"
        Me.MarkerStartMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.MarkerStartMenuItem.Text = "マーカー始点"
        '
        'MarkerEndMenuItem
        '
        Me.MarkerEndMenuItem.Enabled = False
        Me.MarkerEndMenuItem.Name = "マーカー終点ToolStripMenuItem"
        Me.MarkerEndMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.MarkerEndMenuItem.Text = "マーカー終点"
        '
        'SetStartHereMenuItem
        '
        Me.SetStartHereMenuItem.Name = "ここをマーカー始点にするToolStripMenuItem"
        Me.SetStartHereMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.SetStartHereMenuItem.Text = "ここをマーカー始点にする"
        '
        'SetEndHereMenuItem
        '
        Me.SetEndHereMenuItem.Name = "ここをマーカー終点にするToolStripMenuItem"
        Me.SetEndHereMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.SetEndHereMenuItem.Text = "ここをマーカー終点にする"
        '
        'SetMarkerFromFolderMenuItem
        '
        Me.SetMarkerFromFolderMenuItem.Name = "選択ファイルのあるフォルダ内をマーカーにセットToolStripMenuItem"
        Me.SetMarkerFromFolderMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.SetMarkerFromFolderMenuItem.Text = "選択フォルダ内をマーカーにセット"
        '
        'MarkAllMenuItem
        '
        Me.MarkAllMenuItem.Name = "マーカーを読み込み全体にするToolStripMenuItem"
        Me.MarkAllMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.MarkAllMenuItem.Text = "マーカーを読み込み全体にする"
        '
        'MarkerSeparator
        '
        Me.MarkerSeparator.Name = "ToolStripSeparator4"
        Me.MarkerSeparator.Size = New System.Drawing.Size(265, 6)
        '
        'CopyCurrentCreatedMenuItem
        '
        Me.CopyCurrentCreatedMenuItem.Name = "コピー作成日時ToolStripMenuItem"
        Me.CopyCurrentCreatedMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.CopyCurrentCreatedMenuItem.Text = "コピー作成日時"
        '
        'PasteCreatedRangeMenuItem
        '
        Me.PasteCreatedRangeMenuItem.Name = "範囲に作成日時を貼り付けToolStripMenuItem"
        Me.PasteCreatedRangeMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.PasteCreatedRangeMenuItem.Text = "マーカー範囲に作成日時を貼り付け"
        '
        'UndoCreatedRangeMenuItem
        '
        Me.UndoCreatedRangeMenuItem.Name = "範囲の作成日時を元に戻すToolStripMenuItem"
        Me.UndoCreatedRangeMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.UndoCreatedRangeMenuItem.Text = "マーカー範囲の作成日時を元に戻す"
        '
        'MarkerSeparator2
        '
        Me.MarkerSeparator2.Name = "ToolStripSeparator5"
        Me.MarkerSeparator2.Size = New System.Drawing.Size(265, 6)
        '
        'CopyCurrentModifiedMenuItem
        '
        Me.CopyCurrentModifiedMenuItem.Name = "コピー更新日時ToolStripMenuItem"
        Me.CopyCurrentModifiedMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.CopyCurrentModifiedMenuItem.Text = "コピー更新日時"
        '
        'PasteModifiedRangeMenuItem
        '
        Me.PasteModifiedRangeMenuItem.Name = "範囲に更新日時を貼り付けToolStripMenuItem"
        Me.PasteModifiedRangeMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.PasteModifiedRangeMenuItem.Text = "マーカー範囲に更新日時を貼り付け"
        '
        'UndoModifiedRangeMenuItem
        '
        Me.UndoModifiedRangeMenuItem.Name = "範囲の更新日時を元に戻すToolStripMenuItem"
        Me.UndoModifiedRangeMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.UndoModifiedRangeMenuItem.Text = "マーカー範囲の更新日時を元に戻す"
        '
        'ThirdSeparator
        '
        Me.ThirdSeparator.Name = "ToolStripSeparator3"
        Me.ThirdSeparator.Size = New System.Drawing.Size(193, 6)
        '
        'CreatedClockMenuItem
        '
        Me.CreatedClockMenuItem.Name = "作成日時を時計で変更ToolStripMenuItem"
        Me.CreatedClockMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.CreatedClockMenuItem.Text = "作成日時を時計で変更"
        '
        'CopyCreatedMenuItem
        '
        Me.CopyCreatedMenuItem.Name = "作成日時をコピーToolStripMenuItem"
        Me.CopyCreatedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.CopyCreatedMenuItem.Text = "作成日時をコピー"
        '
        'PasteCreatedMenuItem
        '
        Me.PasteCreatedMenuItem.Name = "作成日時を貼り付けToolStripMenuItem"
        Me.PasteCreatedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.PasteCreatedMenuItem.Text = "作成日時を貼り付け"
        '
        'UndoCreatedMenuItem
        '
        Me.UndoCreatedMenuItem.Name = "作成日時を元に戻すToolStripMenuItem"
        Me.UndoCreatedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.UndoCreatedMenuItem.Text = "作成日時を元に戻す"
        '
        'FirstSeparator
        '
        Me.FirstSeparator.Name = "ToolStripSeparator1"
        Me.FirstSeparator.Size = New System.Drawing.Size(193, 6)
        '
        'ModifiedClockMenuItem
        '
        Me.ModifiedClockMenuItem.Name = "更新日時を時計で変更ToolStripMenuItem"
        Me.ModifiedClockMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ModifiedClockMenuItem.Text = "更新日時を時計で変更"
        '
        'CopyModifiedMenuItem
        '
        Me.CopyModifiedMenuItem.Name = "更新日時をコピーToolStripMenuItem"
        Me.CopyModifiedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.CopyModifiedMenuItem.Text = "更新日時をコピー"
        '
        'PasteModifiedMenuItem
        '
        Me.PasteModifiedMenuItem.Name = "更新日時を貼り付けToolStripMenuItem"
        Me.PasteModifiedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.PasteModifiedMenuItem.Text = "更新日時を貼り付け"
        '
        'UndoModifiedMenuItem
        '
        Me.UndoModifiedMenuItem.Name = "更新日時を元に戻すToolStripMenuItem"
        Me.UndoModifiedMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.UndoModifiedMenuItem.Text = "更新日時を元に戻す"
        '
        'SecondSeparator
        '
        Me.SecondSeparator.Name = "ToolStripSeparator2"
        Me.SecondSeparator.Size = New System.Drawing.Size(193, 6)
        '
        'ShrinkNameMenuItem
        '
        Me.ShrinkNameMenuItem.Name = "ファイル名を小さくToolStripMenuItem"
        Me.ShrinkNameMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ShrinkNameMenuItem.Text = "ファイル名を小さく"
        '
        'FrontNameMenuItem
        '
        Me.FrontNameMenuItem.Name = "ファイル名を前のみToolStripMenuItem"
        Me.FrontNameMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.FrontNameMenuItem.Text = "ファイル名を前のみ"
        '
        'MiddleNameMenuItem
        '
        Me.MiddleNameMenuItem.Name = "ファイル名を中抜きToolStripMenuItem"
        Me.MiddleNameMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.MiddleNameMenuItem.Text = "ファイル名を中抜き"
        '
        'DateEditPanel
        '
        Me.DateEditPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DateEditPanel.Controls.Add(Me.ClockIcon)
        Me.DateEditPanel.Controls.Add(Me.WeekdayLabel)
        Me.DateEditPanel.Controls.Add(Me.SecondComboBox)
        Me.DateEditPanel.Controls.Add(Me.MinuteComboBox)
        Me.DateEditPanel.Controls.Add(Me.HourComboBox)
        Me.DateEditPanel.Controls.Add(Me.DayComboBox)
        Me.DateEditPanel.Controls.Add(Me.MonthComboBox)
        Me.DateEditPanel.Controls.Add(Me.YearUpDown)
        Me.DateEditPanel.Location = New System.Drawing.Point(280, 56)
        Me.DateEditPanel.Name = "Panel日時"
        Me.DateEditPanel.Size = New System.Drawing.Size(232, 26)
        Me.DateEditPanel.TabIndex = 4
        '
        'ClockIcon
        '
        Me.ClockIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClockIcon.Location = New System.Drawing.Point(0, 0)
        Me.ClockIcon.Name = "PictureBox短時"
        Me.ClockIcon.Size = New System.Drawing.Size(24, 24)
        Me.ClockIcon.TabIndex = 5
        Me.ClockIcon.TabStop = False
        '
        'WeekdayLabel
        '
        Me.WeekdayLabel.BackColor = System.Drawing.Color.White
        Me.WeekdayLabel.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WeekdayLabel.Location = New System.Drawing.Point(136, 0)
        Me.WeekdayLabel.Name = "LabelP曜日"
        Me.WeekdayLabel.Size = New System.Drawing.Size(24, 24)
        Me.WeekdayLabel.TabIndex = 10
        Me.WeekdayLabel.Text = "月"
        Me.WeekdayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SecondComboBox
        '
        Me.SecondComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondComboBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SecondComboBox.FormattingEnabled = True
        Me.SecondComboBox.Items.AddRange(New Object() {"01", "02"})
        Me.SecondComboBox.Location = New System.Drawing.Point(208, 0)
        Me.SecondComboBox.Name = "ComboBoxP秒"
        Me.SecondComboBox.Size = New System.Drawing.Size(40, 24)
        Me.SecondComboBox.TabIndex = 9
        '
        'MinuteComboBox
        '
        Me.MinuteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MinuteComboBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinuteComboBox.FormattingEnabled = True
        Me.MinuteComboBox.Items.AddRange(New Object() {"01", "02"})
        Me.MinuteComboBox.Location = New System.Drawing.Point(184, 0)
        Me.MinuteComboBox.Name = "ComboBoxP分"
        Me.MinuteComboBox.Size = New System.Drawing.Size(40, 24)
        Me.MinuteComboBox.TabIndex = 8
        '
        'HourComboBox
        '
        Me.HourComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HourComboBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HourComboBox.FormattingEnabled = True
        Me.HourComboBox.Items.AddRange(New Object() {"01", "02"})
        Me.HourComboBox.Location = New System.Drawing.Point(160, 0)
        Me.HourComboBox.Name = "ComboBoxP時"
        Me.HourComboBox.Size = New System.Drawing.Size(40, 24)
        Me.HourComboBox.TabIndex = 7
        '
        'DayComboBox
        '
        Me.DayComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DayComboBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DayComboBox.FormattingEnabled = True
        Me.DayComboBox.Items.AddRange(New Object() {"01", "02"})
        Me.DayComboBox.Location = New System.Drawing.Point(112, 0)
        Me.DayComboBox.Name = "ComboBoxP日"
        Me.DayComboBox.Size = New System.Drawing.Size(40, 24)
        Me.DayComboBox.TabIndex = 6
        '
        'MonthComboBox
        '
        Me.MonthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MonthComboBox.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MonthComboBox.FormattingEnabled = True
        Me.MonthComboBox.Items.AddRange(New Object() {"01", "02"})
        Me.MonthComboBox.Location = New System.Drawing.Point(88, 0)
        Me.MonthComboBox.Name = "ComboBoxP月"
        Me.MonthComboBox.Size = New System.Drawing.Size(40, 24)
        Me.MonthComboBox.TabIndex = 5
        '
        'YearUpDown
        '
        Me.YearUpDown.Font = New System.Drawing.Font("MS UI Gothic", 13.3!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YearUpDown.Location = New System.Drawing.Point(25, 0)
        Me.YearUpDown.Maximum = New Decimal(New Integer() {2030, 0, 0, 0})
        Me.YearUpDown.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.YearUpDown.Name = "NumericUpDown1年"
        Me.YearUpDown.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.YearUpDown.Size = New System.Drawing.Size(56, 25)
        Me.YearUpDown.TabIndex = 0
        Me.YearUpDown.Value = New Decimal(New Integer() {2021, 0, 0, 0})
        '
        'ChangeLabel
        '
        Me.ChangeLabel.AutoSize = True
        Me.ChangeLabel.Font = New System.Drawing.Font("MS UI Gothic", 13.3!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChangeLabel.Location = New System.Drawing.Point(288, 32)
        Me.ChangeLabel.Name = "Label1"
        Me.ChangeLabel.Size = New System.Drawing.Size(221, 18)
        Me.ChangeLabel.TabIndex = 1
        Me.ChangeLabel.Text = "まだ 2021/07/07(月)00:00:00"
        Me.ChangeLabel.Visible = False
        '
        'StatusGroup
        '
        Me.StatusGroup.Controls.Add(Me.ContentLabel2)
        Me.StatusGroup.Controls.Add(Me.ProcessLabel)
        Me.StatusGroup.Controls.Add(Me.ContentLabel1)
        Me.StatusGroup.Location = New System.Drawing.Point(8, 112)
        Me.StatusGroup.Name = "GroupBox3"
        Me.StatusGroup.Size = New System.Drawing.Size(552, 152)
        Me.StatusGroup.TabIndex = 35
        Me.StatusGroup.TabStop = False
        Me.StatusGroup.Text = "処理状況"
        Me.StatusGroup.Visible = False
        '
        'ContentLabel2
        '
        Me.ContentLabel2.Location = New System.Drawing.Point(16, 96)
        Me.ContentLabel2.Name = "Label内容2"
        Me.ContentLabel2.Size = New System.Drawing.Size(528, 48)
        Me.ContentLabel2.TabIndex = 36
        Me.ContentLabel2.Text = "Label2"
        '
        'ProcessLabel
        '
        Me.ProcessLabel.AutoSize = True
        Me.ProcessLabel.Location = New System.Drawing.Point(8, 16)
        Me.ProcessLabel.Name = "Label処理"
        Me.ProcessLabel.Size = New System.Drawing.Size(38, 12)
        Me.ProcessLabel.TabIndex = 31
        Me.ProcessLabel.Text = "Label5"
        '
        'ContentLabel1
        '
        Me.ContentLabel1.Location = New System.Drawing.Point(8, 32)
        Me.ContentLabel1.Name = "Label内容1"
        Me.ContentLabel1.Size = New System.Drawing.Size(536, 32)
        Me.ContentLabel1.TabIndex = 32
        Me.ContentLabel1.Text = "Label6" & vbCrLf & "＊" & vbCrLf & "＊" & vbCrLf & "＊" & vbCrLf & "＊" & vbCrLf & "＊"
        '
        'FileScrollBar
        '
        Me.FileScrollBar.Location = New System.Drawing.Point(768, 96)
        Me.FileScrollBar.Name = "VScrollBar1"
        Me.FileScrollBar.Size = New System.Drawing.Size(32, 360)
        Me.FileScrollBar.TabIndex = 36
        '
        'DownButton
        '
        Me.DownButton.Location = New System.Drawing.Point(768, 456)
        Me.DownButton.Name = "Button下へ"
        Me.DownButton.Size = New System.Drawing.Size(32, 32)
        Me.DownButton.TabIndex = 37
        Me.DownButton.Text = "▼▼"
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.Location = New System.Drawing.Point(768, 64)
        Me.UpButton.Name = "Button上へ"
        Me.UpButton.Size = New System.Drawing.Size(32, 32)
        Me.UpButton.TabIndex = 38
        Me.UpButton.Text = "▲▲"
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'AppPathTestButton
        '
        Me.AppPathTestButton.Location = New System.Drawing.Point(720, 8)
        Me.AppPathTestButton.Name = "ButtonAppPathTest"
        Me.AppPathTestButton.Size = New System.Drawing.Size(40, 32)
        Me.AppPathTestButton.TabIndex = 39
        Me.AppPathTestButton.Text = "App"
        Me.AppPathTestButton.UseVisualStyleBackColor = True
        Me.AppPathTestButton.Visible = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ChangeLabel)
        Me.ButtonPanel.Controls.Add(Me.LoadRestoreInfoButton)
        Me.ButtonPanel.Controls.Add(Me.RestoreDateButton)
        Me.ButtonPanel.Controls.Add(Me.SetDateButton)
        Me.ButtonPanel.Controls.Add(Me.LoadFolderButton)
        Me.ButtonPanel.Controls.Add(Me.AppPathTestButton)
        Me.ButtonPanel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me.ButtonPanel.Name = "Panelボタン類"
        Me.ButtonPanel.Size = New System.Drawing.Size(768, 48)
        Me.ButtonPanel.TabIndex = 40
        '
        'LoadRestoreInfoButton
        '
        Me.LoadRestoreInfoButton.Location = New System.Drawing.Point(176, 8)
        Me.LoadRestoreInfoButton.Name = "Button復元情報読み込み"
        Me.LoadRestoreInfoButton.Size = New System.Drawing.Size(152, 32)
        Me.LoadRestoreInfoButton.TabIndex = 42
        Me.LoadRestoreInfoButton.Text = "復元情報読み込み"
        Me.LoadRestoreInfoButton.UseVisualStyleBackColor = True
        '
        'RestoreDateButton
        '
        Me.RestoreDateButton.Location = New System.Drawing.Point(536, 8)
        Me.RestoreDateButton.Name = "Button日付実行前に戻す"
        Me.RestoreDateButton.Size = New System.Drawing.Size(152, 32)
        Me.RestoreDateButton.TabIndex = 41
        Me.RestoreDateButton.Text = "日付実行前に戻す"
        Me.RestoreDateButton.UseVisualStyleBackColor = True
        Me.RestoreDateButton.Visible = False
        '
        'SetDateButton
        '
        Me.SetDateButton.Location = New System.Drawing.Point(376, 8)
        Me.SetDateButton.Name = "Button日付セット"
        Me.SetDateButton.Size = New System.Drawing.Size(152, 32)
        Me.SetDateButton.TabIndex = 40
        Me.SetDateButton.Text = "日付セット"
        Me.SetDateButton.UseVisualStyleBackColor = True
        Me.SetDateButton.Visible = False
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "OpenFileDialog1"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(798, 492)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.FileScrollBar)
        Me.Controls.Add(Me.StatusGroup)
        Me.Controls.Add(Me.DateEditPanel)
        Me.Controls.Add(Me.DateTextBox)
        Me.Controls.Add(Me.FileList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "手動日付編集"
        CType(Me.FileList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileContextMenu.ResumeLayout(False)
        Me.DateEditPanel.ResumeLayout(False)
        CType(Me.ClockIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusGroup.ResumeLayout(False)
        Me.StatusGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LoadFolderButton As System.Windows.Forms.Button
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents DateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileList As System.Windows.Forms.PictureBox
    Friend WithEvents DateEditPanel As System.Windows.Forms.Panel
    Friend WithEvents YearUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChangeLabel As System.Windows.Forms.Label
    Friend WithEvents DayComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MonthComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SecondComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MinuteComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HourComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WeekdayLabel As System.Windows.Forms.Label
    Friend WithEvents ClockIcon As System.Windows.Forms.PictureBox
    Friend WithEvents StatusGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ProcessLabel As System.Windows.Forms.Label
    Friend WithEvents ContentLabel1 As System.Windows.Forms.Label
    Friend WithEvents ContentLabel2 As System.Windows.Forms.Label
    Friend WithEvents FileScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents AppPathTestButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents SetDateButton As System.Windows.Forms.Button
    Friend WithEvents RestoreDateButton As System.Windows.Forms.Button
    Friend WithEvents FileContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CreatedClockMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifiedClockMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoCreatedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoModifiedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShrinkNameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrontNameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MiddleNameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirstSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SecondSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadRestoreInfoButton As System.Windows.Forms.Button
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CopyCreatedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteCreatedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyModifiedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteModifiedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerStartMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerEndMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetStartHereMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetEndHereMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteCreatedRangeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteModifiedRangeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoCreatedRangeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoModifiedRangeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirdSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyCurrentCreatedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyCurrentModifiedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetMarkerFromFolderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAllMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MarkerSeparator2 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
