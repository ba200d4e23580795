Imports System.Windows.Forms
Imports ClockApp

''' <summary>
''' Each test gets its own instance, so the constructor and Dispose bracket every test: the profile
''' is set up, the shared list is emptied and a fresh MainForm is built, and afterwards that form is
''' disposed.
''' </summary>
Public Class ClockAppTests
    Implements IDisposable

    ''' <summary>
    ''' Built before each test but not shown, so a test can write a saved list first and then call
    ''' Show itself.
    ''' </summary>
    Private ReadOnly Form As MainForm

    Public Sub New()
        ' This must run before anything touches AppSettings. EmptyListForm exists for that reason.
        Profile.UseForThisProcess()
        Form = EmptyListForm()
    End Sub

    ' Mono runs AppSettings' initializers when it compiles a method that uses the module, so that
    ' happens here, after the profile is in place.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function EmptyListForm() As MainForm
        ' The list is left as one slot holding an empty string, and the saved list file is
        ' deleted. A form built next therefore starts with nothing, unless a test writes the file
        ' before showing it.
        ReDim AppSettings.Entries(0)
        AppSettings.Entries(0) = ""
        If File.Exists(AppSettings.DateListPath) Then File.Delete(AppSettings.DateListPath)
        Return New MainForm
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the layout the form reads back: the settings banner, the highest index (count minus
    ''' one), each entry, then "end". With two entries that is five lines, which is why other tests
    ''' subtract 3 from a line count to get the number of entries.
    ''' </summary>
    Private Shared Sub WriteList(ParamArray entries As String())
        ' The data folder is created first, since WriteAllLines does not create missing
        ' directories.
        Directory.CreateDirectory(AppSettings.DataFolder)
        File.WriteAllLines(AppSettings.DateListPath, {AppSettings.SettingsBanner, CStr(entries.Length - 1)}.Concat(entries).Concat({"end"}))
    End Sub

    ''' <summary>
    ''' Puts the time into AppSettings.NewEntryTime and clicks the insert button. The tests below
    ''' rely on the button adding that time, so they never have to drive the pickers.
    ''' </summary>
    Private Sub Insert(time As Date)
        AppSettings.NewEntryTime = time
        Form.InsertButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Setting Value alone raises no Scroll event. OnScroll is therefore invoked with an EndScroll
    ''' argument, so the form's scroll handling runs as it would after a user drag.
    ''' </summary>
    Private Sub Scroll(bar As HScrollBar, value As Integer)
        bar.Value = value
        Raise(bar, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, value))
    End Sub

    <Fact>
    Public Sub StartShowsTodayTheSavedListAndTheClock()
        ' The entries are written later year first. The first line is expected to show that entry,
        ' so the form keeps the file's order.
        WriteList("2021/07/07(水) 10:00:00", "2020/01/01(水) 06:00:00")
        Form.Show()

        Assert.Equal(Today, Form.DatePicker1.Value.Date)
        Assert.Equal(Today.Year & "年", Form.TitleLabel.Text)
        Assert.Equal(2, Form.PathTextBox.Lines.Count(Function(l) l <> ""))
        Assert.StartsWith("2021/07/07(", Form.PathTextBox.Lines(0))
        ' Showing the form is expected to leave the second settings file in the data folder.
        Assert.True(File.Exists(AppSettings.DataFolder & "\日付変更保存設定2.dat"))
        ' Drawing the picture box into a bitmap runs its paint code. The test only needs that not
        ' to throw.
        Using picture As New Drawing.Bitmap(Form.DropPictureBox.Width, Form.DropPictureBox.Height)
            Form.DropPictureBox.DrawToBitmap(picture, New Drawing.Rectangle(Drawing.Point.Empty, picture.Size))
        End Using
    End Sub

    <Fact>
    Public Sub ListButtonsChangeTheListAndSaveIt()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.SettingsTab
        ' The same time is inserted twice, so three inserts are expected to leave two entries.
        Insert(#7/7/2021 10:00:00 AM#)
        Insert(#7/7/2021 10:00:00 AM#)
        Insert(#1/1/2020 6:00:00 AM#)
        Assert.Equal(2, AppSettings.Entries.Length)

        ' The first click puts the earlier-year entry first and the second click reverses that, so
        ' the button toggles the direction.
        Form.SortButton.PerformClick()
        Assert.StartsWith("2020", AppSettings.Entries(0))
        Form.SortButton.PerformClick()
        Assert.StartsWith("2021", AppSettings.Entries(0))

        ' One question is expected. Pressing OK leaves only the entry from the later year.
        Assert.Equal(1, Answering(Sub(d) Press(d, "OK"), Sub() Form.DeleteButton.PerformClick()))
        Assert.Equal({"2021"}, AppSettings.Entries.Select(Function(a) a.Substring(0, 4)))
        Insert(#1/1/2020 6:00:00 AM#)

        ' The shared list is cut to one empty slot before a second form is built. What that form
        ' shows can then only come from the saved file, which proves each click was saved.
        ReDim AppSettings.Entries(0)
        Using again As New MainForm
            again.Show()
            Assert.Equal(2, again.PathTextBox.Lines.Count(Function(l) l <> ""))
            Assert.StartsWith("2021/07/07(", again.PathTextBox.Lines(0))
        End Using

        ' A list of one entry, then an empty one, read back as saved.
        Answering(Sub(d) Press(d, "OK"), Sub() Form.DeleteButton.PerformClick())
        ' Each reload starts from a cleared list, so the counts come from the file alone: one
        ' entry after the first delete, none after the second.
        ReDim AppSettings.Entries(0)
        Using again As New MainForm
            again.Show()
            Assert.Equal(1, again.PathTextBox.Lines.Count(Function(l) l <> ""))
            again.ModeTabs.SelectedTab = again.SettingsTab
            Answering(Sub(d) Press(d, "OK"), Sub() again.DeleteButton.PerformClick())
        End Using
        ReDim AppSettings.Entries(0)
        Using again As New MainForm
            again.Show()
            Assert.Equal("", again.PathTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EvenSecondModeKeepsOneEntryForTimesInTheSameTwoSeconds()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.SettingsTab
        ' EvenSecondMode is shared state, so it is switched off in Finally and later tests are not
        ' affected.
        AppSettings.EvenSecondMode = True
        Try
            Insert(#7/7/2021 10:00:06 AM#)
            Insert(#7/7/2021 10:00:07 AM#)
        Finally
            AppSettings.EvenSecondMode = False
        End Try

        ' Seconds 06 and 07 fall in the same two-second step, which starts at an even second. The
        ' second insert counts as a duplicate, so only the 06 entry stays.
        Assert.Equal({"2021/07/07(水) 10:00:06"}, AppSettings.Entries)
    End Sub

    <Fact>
    Public Sub SavedEntriesReadBackUnderACultureWithLongerWeekdayNamesAndMondayFirst()
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        ' This culture uses three-letter weekday names and starts the week on Monday. The entry
        ' must still be read back exactly as written.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            WriteList("2021/07/07(Wed) 10:00:00")
            Form.Show()

            Assert.Equal({"2021/07/07(Wed) 10:00:00"}, AppSettings.Entries)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub ResetAsksAndFillsTheSampleList()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.SettingsTab
        ' Eleven inserts one day apart, so the list is full before the reset.
        For i = 0 To 10
            Insert(#7/7/2021 10:00:00 AM#.AddDays(i))
        Next

        ' Answering No is expected to leave the list empty. Answering Yes fills it with ten sample
        ' entries, both in memory and in the file, whose line count minus the banner, count and
        ' "end" lines is 10.
        Assert.Equal(1, Answering(Sub(d) Press(d, "No"), Sub() Form.ResetButton.PerformClick()))
        Assert.Equal("", Form.PathTextBox.Text)
        Answering(Sub(d) Press(d, "Yes"), Sub() Form.ResetButton.PerformClick())
        Assert.Equal(10, AppSettings.Entries.Length)
        Assert.Equal(10, File.ReadAllLines(AppSettings.DateListPath).Length - 3)
        Form.SortButton.PerformClick()
        ' Sorting is expected to give the same order as a plain string sort of the entry texts.
        Assert.Equal(AppSettings.Entries.OrderBy(Function(a) a), AppSettings.Entries)
    End Sub

    <Fact>
    Public Sub ListKeepsTheLatest21Entries()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.SettingsTab
        ' Twenty-two inserts one day apart. The list keeps 21 and drops the earliest, so the first
        ' entry left is the one from the second pass.
        For i = 0 To 21
            Insert(#1/1/2020#.AddDays(i))
        Next

        Assert.Equal(21, AppSettings.Entries.Length)
        Assert.StartsWith("2020/01/02(", AppSettings.Entries(0))
    End Sub

    <Fact>
    Public Sub UnreadableSavedEntryBecomesTheFallbackTime()
        ' The first saved entry cannot be parsed as a time. Its slot is expected to hold the
        ' fallback time, checked by prefix and ending below.
        WriteList("not a date", "2021/07/07(水) 10:00:00")
        Form.Show()

        Assert.StartsWith("2020/01/01(", AppSettings.Entries(0))
        Assert.EndsWith(") 10:00:00", AppSettings.Entries(0))
    End Sub

    <Fact>
    Public Sub DroppedFileAddsItsTime()
        ' The profile call the constructor already made. Here its Home gives a place for the file
        ' to drop.
        Dim dropped = Path.Combine(Profile.UseForThisProcess().Home, "dropped.txt")
        File.WriteAllText(dropped, "x")
        ' This last write time is the value the drop is expected to add.
        File.SetLastWriteTime(dropped, #7/7/2021 10:00:00 AM#)
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.SettingsTab

        ' A plain-text drag is refused (the effect stays None). A FileDrop payload gets Copy, and
        ' dropping it puts the file's time on the first line.
        Dim text As New DragEventArgs(New DataObject(DataFormats.Text, "plain"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        Raise(Form.PathTextBox, "OnDragEnter", text)
        Assert.Equal(DragDropEffects.None, text.Effect)

        Dim data As New DataObject(DataFormats.FileDrop, New String() {dropped})
        Dim entering As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        Raise(Form.PathTextBox, "OnDragEnter", entering)
        Assert.Equal(DragDropEffects.Copy, entering.Effect)
        Raise(Form.PathTextBox, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))

        Assert.StartsWith("2021/07/07(", Form.PathTextBox.Lines(0))
        Assert.EndsWith(") 10:00:00", Form.PathTextBox.Lines(0))
    End Sub

    <Fact>
    Public Sub ClockButtonsSetTheShownTime()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.TimeTab

        Form.PlusFiveMinutesButton.PerformClick()
        ' Plus five minutes is expected to show the current minute plus five, wrapping past 59 as
        ' AddMinutes does.
        Assert.Equal(Now.AddMinutes(5).Minute, Form.Minute)
        Form.NowButton.PerformClick()
        ' Hour12 plus 12 when IsPm rebuilds the 24-hour value. Hours run 0 to 11, so 3 PM is 3 +
        ' 12 = 15 and noon is 0 + 12 = 12.
        Assert.Equal(Now.Hour, Form.Hour12 + If(Form.IsPm, 12, 0))
        Assert.Equal(Now.Minute, Form.Minute)
        ' The clock button is expected to copy the shown minute into ChangedDate and into the
        ' second date picker.
        Form.ClockButton.PerformClick()
        Assert.Equal(Form.Minute, AppSettings.ChangedDate.Minute)
        Assert.Equal(Form.Minute, Form.DatePicker2.Value.Minute)
    End Sub

    <Fact>
    Public Sub DateBarsKeepTheDayValid()
        Form.Show()
        ' The bars are set in the order year, month, day. Each later change keeps the day inside
        ' its month: day 31 becomes 30 in month 4, 29 in month 2 of a leap year, and 28 once the
        ' year moves to a common year.
        Scroll(Form.YearScrollBar, 2024)
        Scroll(Form.MonthScrollBar, 1)
        Scroll(Form.DayScrollBar, 31)
        Assert.Equal(#1/31/2024#, Form.DatePicker1.Value.Date)
        Scroll(Form.MonthScrollBar, 4)
        Assert.Equal(#4/30/2024#, Form.DatePicker1.Value.Date)
        Scroll(Form.MonthScrollBar, 2)
        Assert.Equal(#2/29/2024#, Form.DatePicker1.Value.Date)
        Scroll(Form.YearScrollBar, 2023)
        Assert.Equal(#2/28/2023#, Form.DatePicker1.Value.Date)
        ' The hint label shows the day that was kept, followed by 日. Moving the day bar to 31
        ' afterwards still leaves day 28.
        Assert.Equal("28日", Form.HintLabel.Text)
        Scroll(Form.DayScrollBar, 31)
        Assert.Equal(#2/28/2023#, Form.DatePicker1.Value.Date)

        Form.TodayButton.PerformClick()
        Assert.Equal(Today, Form.DatePicker1.Value.Date)
    End Sub

    <Fact>
    Public Sub TimeTabEnlargesTheWindowFromItsMinimumWidth()
        Form.Show()
        Dim clockWidth = Form.DropPictureBox.Width
        ' The window opens at its minimum width. The time tab is expected to widen it to one pixel
        ' less than the maximum width and to enlarge the clock picture.
        Assert.Equal(Form.MinimumSize.Width, Form.Width)

        Form.ModeTabs.SelectedTab = Form.TimeTab

        Assert.Equal(Form.MaximumSize.Width - 1, Form.Width)
        Assert.True(Form.DropPictureBox.Width > clockWidth)
    End Sub

    <Fact>
    Public Sub ToolButtonAsksOnlyWhenTheProgramIsThere()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.FileTimeTab
        ' ManualEditExePath is shared, so it is restored in Finally.
        Dim saved = AppSettings.ManualEditExePath
        Try
            ' With no file at this path, no question is expected. Once an empty file exists there,
            ' one question appears, and answering No keeps the form open.
            AppSettings.ManualEditExePath = Path.Combine(Profile.UseForThisProcess().Home, "absent.exe")
            Assert.Equal(0, Answering(Sub(d) Press(d, "No"), Sub() Form.SecondToolButton.PerformClick()))
            File.WriteAllText(AppSettings.ManualEditExePath, "")
            Assert.Equal(1, Answering(Sub(d) Press(d, "No"), Sub() Form.SecondToolButton.PerformClick()))
            Assert.True(Form.Visible)
        Finally
            AppSettings.ManualEditExePath = saved
        End Try
    End Sub

    <Fact>
    Public Sub ClockPopupHandsItsTimeBack()
        Form.Show()
        Form.ModeTabs.SelectedTab = Form.TimeTab
        ' The popup is handled as it appears: it is set to 7:42 in the afternoon and closed. Those
        ' values are expected back on the main form as Hour12, Minute and IsPm.
        Dim shown = Answering(Sub(d)
                                  Dim clock = DirectCast(d, ClockForm)
                                  clock.Hour = 7
                                  clock.Minute = 42
                                  clock.IsAfternoon = True
                                  clock.Close()
                              End Sub, Sub() Raise(Form.DropPictureBox, "OnClick", EventArgs.Empty))

        Assert.Equal(1, shown)
        Assert.Equal(7, Form.Hour12)
        Assert.Equal(42, Form.Minute)
        Assert.True(Form.IsPm)
    End Sub

    <Fact>
    Public Sub ClockPopupDragsHandsAndClosesWhenIdle()
        Using clock As New ClockForm
            clock.Show()
            ' Positions are offsets from the picture's centre. As the assertions show, the
            ' distance picks the hand: half the half-width for hours, 0.7 for minutes, 0.9 for
            ' seconds.
            Dim center = clock.ClockPictureBox.Width \ 2
            Dim press = Sub(button As MouseButtons, x As Integer, y As Integer, method As String)
                            Raise(clock.ClockPictureBox, method, New MouseEventArgs(button, 1, center + x, center + y, 0))
                        End Sub
            ' A press exactly at the centre is expected to set the afternoon.
            press(MouseButtons.Left, 0, 0, "OnMouseDown")
            Assert.True(clock.IsAfternoon)

            Dim r = center * 0.7
            ' A press at the minutes radius toward three o'clock, then a move to straight below
            ' (screen y grows downward), sets the six o'clock position, 30 minutes.
            press(MouseButtons.Left, CInt(r), 0, "OnMouseDown")
            press(MouseButtons.Left, 0, CInt(r), "OnMouseMove")
            Assert.Equal(30, clock.Minute)
            r = center * 0.5
            ' At the hour radius, three o'clock gives hour 3.
            press(MouseButtons.Left, CInt(r), 0, "OnMouseDown")
            press(MouseButtons.Left, CInt(r), 0, "OnMouseMove")
            Assert.Equal(3, clock.Hour)
            ' An hour handed in, then moved straight across 12, switches the half of the day.
            clock.Hour = 11
            ' Straight up is twelve. Coming from 11 this crosses twelve, so the hour becomes 0 and
            ' the afternoon flag clears.
            press(MouseButtons.Left, 0, -CInt(r), "OnMouseDown")
            press(MouseButtons.Left, 0, -CInt(r), "OnMouseMove")
            Assert.Equal(0, clock.Hour)
            Assert.False(clock.IsAfternoon)
            r = center * 0.9
            ' Left of centre at the seconds radius is nine o'clock, 45 seconds.
            press(MouseButtons.Left, -CInt(r), 0, "OnMouseDown")
            press(MouseButtons.Left, -CInt(r), 0, "OnMouseMove")
            Assert.Equal(45, clock.Second)

            clock.SetFiveMinutesLaterMenuItem.PerformClick()
            Assert.Equal(Now.AddMinutes(5).Minute, clock.Minute)

            ' A 10 ms interval lets the idle close happen inside the bounded wait. DoEvents keeps
            ' the timer ticking.
            clock.ClockTimer.Interval = 10
            Dim until = Now.AddSeconds(10)
            While clock.Visible AndAlso Now < until
                Application.DoEvents()
            End While
            Assert.False(clock.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExitButtonClosesTheWindow()
        Form.Show()
        Form.ExitButton.PerformClick()
        ' Exit is expected to close the form, and closing a form shown non-modally disposes it.
        Assert.True(Form.IsDisposed)
    End Sub
End Class

Public Class DateSettingsFileTests

    Private Shared Function Initialized() As DateSettingsFile
        Profile.UseForThisProcess()
        Dim settings As New DateSettingsFile
        settings.Initialize()
        Return settings
    End Function

    <Fact>
    Public Sub KeepsAGoodFileAndRebuildsABadHeaderOrCount()
        Dim first = Initialized()
        Dim good = File.ReadAllLines(first.DataFileName)
        Assert.False(Initialized().NeedsRebuild)

        Dim badCount = good.ToArray()
        badCount(badCount.Length - 2) = "99"
        File.WriteAllLines(first.DataFileName, badCount)
        Assert.True(Initialized().NeedsRebuild)
        Assert.Equal(good.Skip(3), File.ReadAllLines(first.DataFileName).Skip(3))

        File.WriteAllLines(first.DataFileName, {"wrong header"}.Concat(good.Skip(1)))
        Assert.True(Initialized().NeedsRebuild)
        Assert.Equal(good(0), File.ReadAllLines(first.DataFileName)(0))
    End Sub
End Class
