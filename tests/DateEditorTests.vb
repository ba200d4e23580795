Imports System.Windows.Forms
Imports App.DateStamp

''' <summary>
''' Drives the date editor as a user does, on a tree made in the test profile:
''' tree\a.txt, tree\b\c.txt, which list as rows 0 (tree), 1 (a.txt), 2 (b) and 3 (c.txt).
''' </summary>
Public Class DateEditorTests
    Implements IDisposable

    Private ReadOnly Tree As String
    Private ReadOnly FileA As String
    Private ReadOnly FileC As String
    Private ReadOnly Form As MainForm
    ''' <summary>
    ''' Both files get this last write time. Restore operations are expected to bring back exactly
    ''' this value.
    ''' </summary>
    Private Shared ReadOnly Old As Date = #7/7/2021 10:00:06 AM#

    Public Sub New()
        ' A new GUID folder under the profile home for each instance, so tests never see each
        ' other's trees.
        Tree = Path.Combine(Profile.UseForThisProcess().Home, Guid.NewGuid().ToString("N"), "tree")
        FileA = Path.Combine(Tree, "a.txt")
        FileC = Path.Combine(Tree, "b", "c.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(FileC))
        For Each f In {FileA, FileC}
            File.WriteAllText(f, "x")
            File.SetLastWriteTime(f, Old)
        Next
        Form = NewForm()
    End Sub

    ' Mono runs AppState's initializers when it compiles a method that uses the module, so the
    ' form is made here, after the profile is in place.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function NewForm() As MainForm
        Dim made As New MainForm
        made.Show()
        Return made
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Any dialog that appears while the form is disposed is closed, so teardown cannot block.
        Answering(Sub(d) d.Close(), Sub() Form.Dispose())
    End Sub

    ''' <summary>
    ''' Pumps messages until the file list is visible and the button panel is enabled again, or
    ''' until 30 seconds pass. The condition reads as (visible and enabled) or timed out, and the
    ''' assert reports the timeout.
    ''' </summary>
    Private Sub WaitForWorker()
        Dim until = Now.AddSeconds(30)
        Do
            Application.DoEvents()
        Loop Until Form.FileList.Visible AndAlso Form.ButtonPanel.Enabled OrElse Now > until
        Assert.True(Form.ButtonPanel.Enabled, "the worker did not finish")
    End Sub

    ''' <summary>
    ''' The dialog's folder is preset, so pressing OK accepts it. The load then runs in the
    ''' background, hence the wait.
    ''' </summary>
    Private Sub LoadFolder(folder As String)
        Form.FolderDialog.SelectedPath = folder
        Answering(Sub(d) Press(d, "OK"), Sub() Form.LoadFolderButton.PerformClick())
        WaitForWorker()
    End Sub

    Private Sub LoadRestoreFile(restoreFile As String)
        Form.OpenDialog.FileName = restoreFile
        Answering(Sub(d) Press(d, "Open"), Sub() Form.LoadRestoreInfoButton.PerformClick())
        WaitForWorker()
    End Sub

    Private Sub SetDates()
        ' The wait runs inside the answered action. Any dialog that appears while the dates are
        ' written is therefore also answered with OK.
        Answering(Sub(d) Press(d, "OK"), Sub()
                                             Form.SetDateButton.PerformClick()
                                             WaitForWorker()
                                         End Sub)
    End Sub

    Private ReadOnly Property RowHeight As Integer
        Get
            ' The list height divided by 22. For example, a 440-pixel list gives 20-pixel rows.
            Return CInt(Form.FileList.Height / 22)
        End Get
    End Property

    ''' <summary>Presses and releases the mouse on a visible row, in the name (0), created (1) or modified (2) column.</summary>
    Private Sub ClickRow(line As Integer, column As Integer)
        ' Name clicks land two row heights in. Date columns land at (2 + 12 × column) row heights
        ' plus 4 pixels, so with 20-pixel rows column 2 is at x = 524.
        Dim x = If(column = 0, RowHeight * 2, RowHeight * (2 + column * 12) + 4)
        Dim y = (line + 1) * RowHeight + RowHeight \ 2
        Raise(Form.FileList, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        Raise(Form.FileList, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        ' Down, up and click are raised in the order a real mouse click produces them.
        Raise(Form.FileList, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function FileRow(fullPath As String) As AppState.FileRecord
        ' Matches on full path and skips records whose _path is Nothing. First throws if no record
        ' matches.
        Return AppState._fileRecords.First(Function(r) r._path IsNot Nothing AndAlso Path.GetFullPath(r._path) = fullPath)
    End Function

    Private Sub OpenMenu()
        ' Raising Opening runs the menu's opening handler without showing the menu. The tests read
        ' item checks and enabled states afterwards.
        Raise(Form.FileContextMenu, "OnOpening", New System.ComponentModel.CancelEventArgs)
    End Sub

    <Fact>
    Public Sub LoadListsTheTreeAndLogsItsTimes()
        LoadFolder(Tree)

        Assert.Equal(4, AppState._rows.Length)
        Assert.Equal({True, False, True, False}, AppState._rows.Select(Function(s) s._isFolder))
        ' The expected text comes from _worker.FormatDate itself, so the test does not fix a
        ' display format.
        Assert.Equal(_worker.FormatDate(Old), FileRow(FileA)._modifiedText)
        ' Loading is expected to record the original times, with each file path, as UTF-16 text at
        ' _originalTimesPath.
        Assert.Contains(FileC, File.ReadAllText(AppState._originalTimesPath, Text.Encoding.Unicode))
        ' The pending restore file goes beside the tree and is named 日時情報_ plus the tree folder's
        ' name.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(Tree), "日時情報_tree.dat"), Path.GetFullPath(AppState._pendingFile))
    End Sub

    <Fact>
    Public Sub EditorChangesADateAndIgnoresAnImpossibleOne()
        LoadFolder(Tree)
        ' Two clicks on the same cell are needed before the editor panel is shown.
        ClickRow(1, 2)
        ClickRow(1, 2)
        Assert.True(Form.DateEditPanel.Visible)

        Form.YearUpDown.Value = 2020
        ' Index 30 is day 31. With the year also changed, the time of day is kept and the row is
        ' marked changed.
        Form.DayComboBox.SelectedIndex = 30
        Assert.Equal(#7/31/2020 10:00:06 AM#, FileRow(FileA)._modifiedDate)
        Assert.True(FileRow(FileA)._modifiedChanged)
        ' Index 1 is month 2, which has no day 31, so the date stays as it was.
        Form.MonthComboBox.SelectedIndex = 1
        Assert.Equal(#7/31/2020 10:00:06 AM#, FileRow(FileA)._modifiedDate)
    End Sub

    <Fact>
    Public Sub ClockDialogSetsTheRowsDate()
        LoadFolder(Tree)
        ClickRow(1, 1)
        ClickRow(1, 1)
        ' Inside the dialog: a centre press picks the afternoon, so the hour ends up 12 or later.
        ' A minutes-radius press at three o'clock dragged to six o'clock sets 30, and the today
        ' label sets the day to today.
        Dim shown = Answering(Sub(d)
                                  Dim clock = DirectCast(d, ClockForm)
                                  Dim center = clock.ClockBox.Width \ 2
                                  Raise(clock.ClockBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, center, center, 0))
                                  Dim r = CInt(center * 0.7)
                                  Raise(clock.ClockBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, center + r, center, 0))
                                  Raise(clock.ClockBox, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 1, center, center + r, 0))
                                  Raise(clock.TodayLabel, "OnClick", EventArgs.Empty)
                                  clock.Close()
                              End Sub, Sub() Raise(Form.ClockIcon, "OnClick", EventArgs.Empty))

        Assert.Equal(1, shown)
        Dim created = FileRow(FileA)._createdDate
        Assert.Equal(Today, created.Date)
        Assert.Equal(30, created.Minute)
        Assert.True(created.Hour >= 12)
        Assert.True(FileRow(FileA)._createdChanged)

        ' Row 3 is c.txt. The menu's modified-clock item opens the same dialog, whose plus-five
        ' item is expected to set the minute.
        ClickRow(3, 2)
        OpenMenu()
        Answering(Sub(d)
                      DirectCast(d, ClockForm).PlusFiveItem.PerformClick()
                      d.Close()
                  End Sub, Sub() Form.ModifiedClockMenuItem.PerformClick())
        Assert.Equal(Now.AddMinutes(5).Minute, FileRow(FileC)._modifiedDate.Minute)
    End Sub

    <Fact>
    Public Sub ClockDialogFlipsAmPmWhenTheFirstHourChangeCrossesTwelve()
        ' An 11 o'clock time, so the first hour change moves across twelve. The expected result is
        ' 12 PM with minutes and seconds kept.
        File.SetLastWriteTime(FileA, #7/7/2021 11:00:06 AM#)
        LoadFolder(Tree)
        ClickRow(1, 2)
        ClickRow(1, 2)
        Answering(Sub(d)
                      Dim clock = DirectCast(d, ClockForm)
                      Dim center = clock.ClockBox.Width \ 2
                      ' Half the radius, straight up: the hour position for twelve.
                      Dim twelve As New MouseEventArgs(MouseButtons.Left, 1, center, center - CInt(center * 0.5), 0)
                      Raise(clock.ClockBox, "OnMouseDown", twelve)
                      Raise(clock.ClockBox, "OnMouseMove", twelve)
                      clock.Close()
                  End Sub, Sub() Raise(Form.ClockIcon, "OnClick", EventArgs.Empty))

        Assert.Equal(#7/7/2021 12:00:06 PM#, FileRow(FileA)._modifiedDate)
    End Sub

    <Fact>
    Public Sub CopyPasteMarkersAndUndo()
        LoadFolder(Tree)
        ' The dialog sets the copied value's day. Pasting it on row 3 gives c.txt that day.
        Answering(Sub(d)
                      DirectCast(d, ClockForm).DatePicker.Value = #1/2/2020#
                      d.Close()
                  End Sub, Sub() Form.CopyCurrentModifiedMenuItem.PerformClick())
        ClickRow(3, 0)
        Form.PasteModifiedMenuItem.PerformClick()
        Assert.Equal(#1/2/2020#, FileRow(FileC)._modifiedDate.Date)

        ClickRow(1, 0)
        ' a.txt's date is copied, the marker is set from its folder, and the date is pasted over
        ' the range. This is expected to change a.txt and record 1 of _folderRecords, which is the
        ' tree folder as FoldersListInPathOrder shows, while c.txt keeps its earlier paste.
        Form.CopyModifiedMenuItem.PerformClick()
        Form.SetMarkerFromFolderMenuItem.PerformClick()
        Form.PasteModifiedRangeMenuItem.PerformClick()
        Assert.True(FileRow(FileA)._modifiedChanged)
        Assert.True(AppState._folderRecords(1)._modifiedChanged)
        Assert.Equal(#1/2/2020#, FileRow(FileC)._modifiedDate.Date)

        ClickRow(3, 0)
        ' Undoing the created date leaves the file's write time on disk at its original value and
        ' keeps the modified change marked.
        Form.PasteCreatedMenuItem.PerformClick()
        OpenMenu()
        Form.UndoCreatedMenuItem.PerformClick()
        Assert.Equal(Old, File.GetLastWriteTime(FileC))
        Assert.True(FileRow(FileC)._modifiedChanged)
        OpenMenu()
        Assert.True(Form.UndoModifiedMenuItem.Enabled)
        ' Undoing the modified date is expected to put the loaded value back and clear the change
        ' flag.
        Form.UndoModifiedMenuItem.PerformClick()
        Assert.Equal(Old, FileRow(FileC)._modifiedDate)
        Assert.False(FileRow(FileC)._modifiedChanged)

        ' Marking everything and undoing over the range clears the folder's flag and the file's
        ' flag.
        Form.MarkAllMenuItem.PerformClick()
        Form.UndoModifiedRangeMenuItem.PerformClick()
        Assert.False(AppState._folderRecords(1)._modifiedChanged)
        Assert.False(FileRow(FileA)._modifiedChanged)
    End Sub

    <Fact>
    Public Sub SetWritesTheDatesKeepsTheRestoreFileAndPutsThemBack()
        LoadFolder(Tree)
        ' Captured before Set, because the assertions read this file afterwards.
        Dim restoreFile = Path.GetFullPath(AppState._pendingFile)
        ClickRow(1, 0)
        Answering(Sub(d)
                      DirectCast(d, ClockForm).DatePicker.Value = #1/2/2020#
                      d.Close()
                  End Sub, Sub() Form.CopyCurrentModifiedMenuItem.PerformClick())
        Form.PasteModifiedMenuItem.PerformClick()
        Dim target = FileRow(FileA)._modifiedDate

        SetDates()

        Assert.Equal(target, File.GetLastWriteTime(FileA))
        ' The restore file keeps the original time in year/month/day hour:minute:second form.
        Assert.Contains("2021/07/07 10:00:06", File.ReadAllText(restoreFile, Text.Encoding.Unicode))
        Assert.True(File.Exists(AppState._originalTimesPath))

        ' Restore is expected to write the recorded times back to disk.
        Answering(Sub(d) Press(d, "OK"), Sub() Form.RestoreDateButton.PerformClick())
        WaitForWorker()
        Assert.Equal(Old, File.GetLastWriteTime(FileA))
    End Sub

    ''' <summary>Also for a tree directly under the root, whose parent path ends with the separator.</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub RestoreFileBecomesPendingDatesAlsoAfterTheFolderMoved(underTheRoot As Boolean)
        Dim tree = Me.Tree
        Dim moved = Path.Combine(Profile.UseForThisProcess().Home, Guid.NewGuid().ToString("N"))
        ' With underTheRoot, a new tree holding only a.txt is made directly in the drive root, and
        ' it and the moved folder are deleted in Finally. Otherwise the profile tree is used.
        If underTheRoot Then
            tree = Path.Combine(Path.GetPathRoot(moved), Guid.NewGuid().ToString("N"))
            moved = Path.Combine(Path.GetPathRoot(moved), Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(tree)
            File.WriteAllText(Path.Combine(tree, "a.txt"), "x")
            File.SetLastWriteTime(Path.Combine(tree, "a.txt"), Old)
        End If
        Dim name = Path.GetFileName(tree)
        Try
            LoadFolder(tree)
            Directory.CreateDirectory(moved)
            ' The original-times file is copied next to where the tree will go, under the
            ' restore-file name. Its recorded paths then point at a folder that no longer exists.
            File.Copy(AppState._originalTimesPath, Path.Combine(moved, "日時情報_" & name & ".dat"))
            Directory.Move(tree, Path.Combine(moved, name))
            Dim movedA = Path.Combine(moved, name, "a.txt")
            ' A different time on the moved file makes a restored value observable.
            File.SetLastWriteTime(movedA, #1/1/2022#)

            LoadRestoreFile(Path.Combine(moved, "日時情報_" & name & ".dat"))

            ' Loading the restore file is expected to map the recorded paths onto the moved folder
            ' and stage the old time as a pending change, which Set then writes.
            Assert.True(FileRow(movedA)._modifiedChanged)
            Assert.Equal(Old, FileRow(movedA)._modifiedDate)
            SetDates()
            Assert.Equal(Old, File.GetLastWriteTime(movedA))
        Finally
            For Each made In {tree, moved}
                ' Only the root-level folders are removed here. The others live under the profile
                ' home.
                If underTheRoot AndAlso Directory.Exists(made) Then Directory.Delete(made, True)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NameFormsSwitchFromTheListAndTheMenu()
        LoadFolder(Tree)
        OpenMenu()
        ' The middle-name form is expected by default. Clicking the root row switches to the
        ' shrink form, and the menu item switches to the front form.
        Assert.True(Form.MiddleNameMenuItem.Checked)
        ClickRow(0, 0)
        OpenMenu()
        Assert.True(Form.ShrinkNameMenuItem.Checked)
        Form.FrontNameMenuItem.PerformClick()
        OpenMenu()
        Assert.True(Form.FrontNameMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub ScrollingMovesByRowsAndByFolders()
        For i = 1 To 6
            File.WriteAllText(Path.Combine(Tree, "f" & i & ".txt"), "x")
            File.WriteAllText(Path.Combine(Tree, "b", "g" & i & ".txt"), "x")
        Next
        LoadFolder(Tree)

        Form.DownButton.PerformClick()
        ' The rows are tree (0), then a.txt and f1 to f6 (rows 1 to 7), then b at row 8, so Down
        ' jumps to the next folder row and Up returns to 0.
        Assert.Equal(8, Form.FileScrollBar.Value)
        Form.UpButton.PerformClick()
        Assert.Equal(0, Form.FileScrollBar.Value)

        Dim y = RowHeight * 5
        Raise(Form.FileList, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 4, y, 0))
        ' Dragging up by three row heights is expected to scroll the list down three rows.
        Raise(Form.FileList, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 1, 4, y - RowHeight * 3, 0))
        Assert.Equal(3, Form.FileScrollBar.Value)
    End Sub

    <Fact>
    Public Sub EvenSecondModeRoundsDatesDown()
        ' A shared flag, reset in Finally. A time one second past an even second is expected to be
        ' listed rounded down to it.
        AppState._evenSeconds = True
        Try
            File.SetLastWriteTime(FileA, Old.AddSeconds(1))
            LoadFolder(Tree)
            Assert.Equal(Old, FileRow(FileA)._modifiedDate)
        Finally
            AppState._evenSeconds = False
        End Try
    End Sub

    <Fact>
    Public Sub FoldersListInPathOrder()
        ' b gets a child z, so the expected order places each folder's children straight after it.
        For Each name In {"b\z", "A", "c"}
            Directory.CreateDirectory(Path.Combine(Tree, name))
        Next
        LoadFolder(Tree)

        ' Record 0 is skipped, and the names start with the tree folder itself.
        Dim folders = AppState._folderRecords.Skip(1).Select(Function(r) Path.GetFileName(r._path))
        Assert.Equal({"tree", "A", "b", "z", "c"}, folders)
    End Sub

    <Fact>
    Public Sub FoldersWithoutFilesListAndRestoreAfterALongerListHadARowSelected()
        LoadFolder(Tree)
        ' A row is selected in the four-row list. The next load has only two rows, and that
        ' selection must not break it.
        ClickRow(3, 0)
        Dim folder = Path.GetDirectoryName(FileC)
        File.Delete(FileC)
        Directory.CreateDirectory(Path.Combine(folder, "d"))

        ' With c.txt deleted and d added, loading b lists two folder rows and no files. The
        ' modified-clock item is then expected to be disabled.
        LoadFolder(folder)
        Assert.Equal({True, True}, AppState._rows.Select(Function(s) s._isFolder))
        OpenMenu()
        Assert.False(Form.ModifiedClockMenuItem.Enabled)

        ' Set, then load the restore file it used. The two folder rows are expected back.
        Dim restoreFile = Path.GetFullPath(AppState._pendingFile)
        SetDates()
        LoadRestoreFile(restoreFile)
        Assert.Equal({True, True}, AppState._rows.Select(Function(s) s._isFolder))
    End Sub

    <Fact>
    Public Sub ClosingWhileAFolderLoadsLeavesTheLoadRunning()
        ' A hundred extra files keep the load running long enough for the form to be closed during
        ' it.
        For i = 1 To 100
            File.WriteAllText(Path.Combine(Tree, "f" & i & ".txt"), "x")
        Next
        Form.FolderDialog.SelectedPath = Tree
        Dim busy As Boolean
        Dim thrown As Exception = Nothing
        ' Exceptions on the UI thread are recorded instead of shown, so the test can assert that
        ' none happened.
        Dim record As Threading.ThreadExceptionEventHandler = Sub(o, a) thrown = a.Exception
        AddHandler Application.ThreadException, record
        ' Two dialogs are expected: the folder dialog, answered OK, and the exit dialog on close.
        ' The exit dialog records that the worker is still busy and then presses its exit button.
        Dim shown = Answering(Sub(d)
                                  If TypeOf d Is ExitDialog Then
                                      busy = Form.BackgroundWorker1.IsBusy
                                      DirectCast(d, ExitDialog).ExitButton.PerformClick()
                                  Else
                                      Press(d, "OK")
                                  End If
                              End Sub, Sub()
                                           Form.LoadFolderButton.PerformClick()
                                           Form.Close()
                                           ' Stopped before the load ends, so the timer does not end the test run.
                                           Form.RefreshTimer.Enabled = False
                                       End Sub)
        RemoveHandler Application.ThreadException, record

        Assert.Equal(2, shown)
        Assert.True(busy)
        Assert.Null(thrown)
        ' Waits for the worker to finish so it does not run into the next test.
        While Form.BackgroundWorker1.IsBusy
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub ClosingAsksAndStaysOpenWhenNotConfirmed()
        LoadFolder(Tree)
        ' Closing after a load asks once. Closing that dialog without confirming keeps the form
        ' visible.
        Assert.Equal(1, Answering(Sub(d) d.Close(), Sub() Form.Close()))
        Assert.True(Form.Visible)
    End Sub
End Class

Public Class FolderRefusalTests

    <Fact>
    Public Sub ProfileFolderAndOtherUsersFoldersEndTheProgramAfterAMessage()
        Using p As New Profile
            Dim otherUser = Path.Combine(p.Home, "Users", "other")
            Directory.CreateDirectory(otherUser)

            ' Started on the profile home or on another user's folder, the program is expected to
            ' exit with code 0 within the limits passed to Run and to create no data folder.
            Assert.Equal(0, p.Run("手動日付編集.exe", 30000, 5000, p.Home))
            Assert.Equal(0, p.Run("手動日付編集.exe", 30000, 5000, otherUser))

            Assert.False(Directory.Exists(p.DataFolder))
        End Using
    End Sub
End Class
