' Keeps a list of timestamp entries in AppSettings.Entries, shows them one per line in
' PathTextBox, and saves them to a text file. A file dropped on the text box supplies its
' last-write time, which InsertCurrentEntry formats, appends unless already present, selects and
' saves. DeleteCurrentEntry and SortEntries rework the same array, rebuild the box text from it
' and reselect a line through _currentLine and _caretPosition before saving. LoadFromFile and
' SaveToFile share one layout: banner, last index, entries, then "end". The date scroll bars and
' the Today button keep _selectedYear, _selectedMonth and _selectedDay a valid date and mirror it
' into DatePicker1 and three labels.
Option Explicit On

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Path of the last file dropped on PathTextBox, read by LoadFileTimes.
    ''' </summary>
    Private _droppedPath As String
    ''' <summary>
    ''' The date chosen with the scroll bars; each handler adjusts the day so the three fields form
    ''' a valid date before a DateTime is built from them.
    ''' </summary>
    Private _selectedYear As Integer
    Private _selectedMonth As Integer
    Private _selectedDay As Integer
    ''' <summary>
    ''' Zero-based index into Entries of the selected line, which is also its line number in
    ''' PathTextBox. A value of -1 makes DeleteCurrentEntry take the line from _caretPosition
    ''' instead.
    ''' </summary>
    Private _currentLine As Integer
    ''' <summary>
    ''' Character offset of the selected line's start, restored when the mouse enters the text box.
    ''' </summary>
    Private _caretPosition As Integer
    ''' <summary>
    ''' Text of the selected entry, used by SortEntries to find the same entry after reordering.
    ''' </summary>
    Private _currentLineText As String
    ''' <summary>
    ''' Smallest and largest entry as of the last sort; SortEntries compares the array ends with
    ''' them to pick the next direction.
    ''' </summary>
    Private _firstEntry As String
    Private _lastEntry As String


    ''' <summary>
    ''' Adds the entry for NewEntryTime unless it is already listed, then shows the list, selects
    ''' the new line and saves. The list grows to at most 21 entries; past that, the entry at index
    ''' 0 is discarded to make room.
    ''' </summary>
    Private Sub InsertCurrentEntry()
        Dim lastIndex, shiftLast, lineIndex As Integer
        Dim entry As String
        Dim caretIndex, evenSecond As Integer
        Dim roundedTime As DateTime

        If AppSettings.EvenSecondMode Then
            evenSecond = AppSettings.NewEntryTime.Second
            ' This rounds down to an even second, e.g. 7 becomes Int(3.5) * 2 = 6. NewEntryTime
            ' is updated so it matches the stored entry.
            evenSecond = CInt(Int(evenSecond / 2) * 2)
            ' Rebuilding from components also drops any milliseconds, so the stored time matches
            ' the text exactly.
            roundedTime = New DateTime(AppSettings.NewEntryTime.Year, AppSettings.NewEntryTime.Month, AppSettings.NewEntryTime.Day, AppSettings.NewEntryTime.Hour, AppSettings.NewEntryTime.Minute, evenSecond)
            AppSettings.NewEntryTime = roundedTime
        End If
        ' ContainsCurrentEntry also sets _currentLine to the matching line. Duplicates are
        ' compared at one-second resolution through the formatted text, after the rounding.
        If ContainsCurrentEntry() Then Return

        entry = FormatEntry(AppSettings.NewEntryTime)
        lineIndex = 0

        ' A single empty string is the empty-list marker written by ResetEntries and
        ' DeleteCurrentEntry, so the first entry replaces it instead of following a blank line.
        If AppSettings.Entries.Length = 1 And AppSettings.Entries(0) = "" Then
            AppSettings.Entries(0) = entry
        Else
            If AppSettings.Entries.Length <= 20 Then
                lastIndex = CInt(AppSettings.Entries.Length) - 1
                ReDim Preserve AppSettings.Entries(lastIndex + 1)
                AppSettings.Entries(lastIndex + 1) = entry
                lineIndex = lastIndex + 1
            Else
                ' With 21 entries every entry moves down one index, overwriting index 0, and the
                ' new entry takes the last slot.
                shiftLast = CInt(AppSettings.Entries.Length) - 1
                For j As Integer = 0 To shiftLast - 1
                    AppSettings.Entries(j) = AppSettings.Entries(j + 1)
                Next

                AppSettings.Entries(shiftLast) = entry
                lineIndex = shiftLast
            End If
        End If
        ' Each entry is followed by CRLF, so line j of the box is always Entries(j) and array
        ' indexes can be used as line numbers.
        Dim listText As String = ""


        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            listText = listText & AppSettings.Entries(j) & vbCrLf
        Next
        Me.PathTextBox.Text = listText


        _currentLineText = entry

        _currentLine = lineIndex
        ' The selection covers the length of the sample entry, 22 characters, which is one whole
        ' entry when the weekday name is a single character.
        caretIndex = Me.PathTextBox.GetFirstCharIndexFromLine(lineIndex)
        Me.PathTextBox.SelectionStart = caretIndex
        Me.PathTextBox.SelectionLength = Len("2021/07/07(月) 10:00:00")

        Me.PathTextBox.Refresh()
        ' ScrollToCaret brings the new line into view; Focus keeps the selection highlighted.
        Me.PathTextBox.ScrollToCaret()
        Me.PathTextBox.Focus()
        Me.PathTextBox.Refresh()

        ' Remembered so RestoreCaretFocus can put the selection back.
        _caretPosition = caretIndex
        SaveToFile()
    End Sub

    ''' <summary>
    ''' Removes the entry at _currentLine from Entries, rebuilds the box, selects a remaining line
    ''' and saves.
    ''' </summary>
    Private Sub DeleteCurrentEntry()
        MsgBox("まだ")
        ' Called for its side effect: when the entry for NewEntryTime is in the list, _currentLine
        ' moves to it, so that entry is the one deleted.
        Dim isContained As Boolean = ContainsCurrentEntry()
        Dim lastIndex As Integer
        Dim listText As String
        Dim caretIndex, lineIndex As Integer

        ' Without a known line, the line under the last stored caret position is used.
        If _currentLine = -1 Then
            lineIndex = Me.PathTextBox.GetLineFromCharIndex(_caretPosition)
            If lineIndex < 0 Then Return
            _currentLine = lineIndex
        End If

        lastIndex = CInt(AppSettings.Entries.Length) - 1
        ' Removing the only entry leaves one empty slot, the empty-list marker, saves it and
        ' returns here.
        If lastIndex = 0 Then
            AppSettings.Entries(0) = ""
            Me.PathTextBox.Text = ""
            SaveToFile()
            Return
        End If

        ' The last entry is simply cut off; any other is overwritten by shifting the later entries
        ' down one. For example, deleting index 1 of five moves 2→1, 3→2, 4→3 and then trims to
        ' index 3.
        If _currentLine = lastIndex Then
            ReDim Preserve AppSettings.Entries(lastIndex - 1)
        Else
            For j As Integer = _currentLine To lastIndex - 1
                AppSettings.Entries(j) = AppSettings.Entries(j + 1)
            Next

            ReDim Preserve AppSettings.Entries(lastIndex - 1)
        End If

        listText = ""
        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            listText = listText & AppSettings.Entries(j) & vbCrLf
        Next

        Me.PathTextBox.Text = listText


        ' lastIndex still holds the old last index while the array now has lastIndex elements.
        ' With two entries before, the one left is selected; otherwise the test lastIndex - 1 =
        ' Length - 1 holds, so the new last entry is selected, e.g. deleting from five entries
        ' selects index 3.
        If lastIndex = 1 Then
            _currentLine = 0
            _currentLineText = AppSettings.Entries(0)
        ElseIf lastIndex = CInt(AppSettings.Entries.Length) - 1 Then
            _currentLine = lastIndex - 1
            _currentLineText = AppSettings.Entries(lastIndex - 1)
        ElseIf lastIndex - 1 = CInt(AppSettings.Entries.Length) - 1 Then
            _currentLine = lastIndex - 1
            _currentLineText = AppSettings.Entries(lastIndex - 1)
        ElseIf lastIndex >= 2 And lastIndex < CInt(AppSettings.Entries.Length) - 1 Then
            _currentLine = lastIndex
            _currentLineText = AppSettings.Entries(lastIndex)
        ElseIf lastIndex = _currentLine Then
            _currentLine = lastIndex - 1
            _currentLineText = AppSettings.Entries(lastIndex - 1)
            MsgBox("ここおかしいので後で見直す")
        End If


        ' The selection and caret are restored exactly as in InsertCurrentEntry.
        caretIndex = Me.PathTextBox.GetFirstCharIndexFromLine(_currentLine)

        Me.PathTextBox.SelectionStart = caretIndex
        Me.PathTextBox.SelectionLength = Len("2021/07/07(月) 10:00:00")

        Me.PathTextBox.Refresh()
        Me.PathTextBox.ScrollToCaret()
        Me.PathTextBox.Focus()

        _caretPosition = caretIndex
        Me.PathTextBox.Refresh()

        SaveToFile()
    End Sub


    ''' <summary>
    ''' Looks for the formatted NewEntryTime by exact string equality; the first match sets
    ''' _currentLine and returns True.
    ''' </summary>
    Private Function ContainsCurrentEntry() As Boolean
        Dim entry As String
        entry = FormatEntry(AppSettings.NewEntryTime)

        ' The empty-list marker never matches, because a formatted entry is never empty.
        If AppSettings.Entries.Length = 0 Then Return False

        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            If AppSettings.Entries(j) = entry Then
                _currentLine = j
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Builds "yyyy/MM/dd(weekday) HH:mm:ss" with a 24-hour clock. Each field is left-padded with
    ''' zeros and cut to width, e.g. month 7 gives "00007" and then "07".
    ''' </summary>
    Private Function FormatEntry(ByVal value As DateTime) As String
        Dim result As String
        Dim yearText As String
        Dim dayText As String
        Dim monthText As String
        Dim hourText As String
        Dim minuteText As String
        Dim secondText As String
        Dim weekdayNumber As String
        Dim weekdayIndex As Integer
        Dim weekdayText As String


        yearText = Microsoft.VisualBasic.Right("0000" & value.Year, 4)
        monthText = Microsoft.VisualBasic.Right("0000" & value.Month, 2)
        dayText = Microsoft.VisualBasic.Right("0000" & value.Day, 2)
        hourText = Microsoft.VisualBasic.Right("0000" & value.Hour, 2)
        minuteText = Microsoft.VisualBasic.Right("0000" & value.Minute, 2)
        secondText = Microsoft.VisualBasic.Right("0000" & value.Second, 2)

        ' Weekday with Sunday first gives 1 for Sunday up to 7 for Saturday; WeekdayName below
        ' uses the same first day so the number maps back to the right name.
        weekdayNumber = Weekday(value, FirstDayOfWeek.Sunday)

        weekdayIndex = CInt(weekdayNumber)
        ' The abbreviated name comes from the system culture, so the entry width depends on it;
        ' ParseEntry finds the time after the closing bracket.
        weekdayText = WeekdayName(weekdayIndex, True, FirstDayOfWeek.Sunday)

        ' Date fields sit at fixed positions 1, 6 and 9, which ParseEntry relies on.
        result = yearText & "/" & monthText & "/" & dayText & "(" & weekdayText & ") " & hourText & ":" & minuteText & ":" & secondText


        Return result

    End Function

    ''' <summary>
    ''' Only the first dropped file is used. The file time must be loaded before InsertCurrentEntry,
    ''' which reads NewEntryTime.
    ''' </summary>
    Private Sub HandleFileDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles PathTextBox.DragDrop
        Dim dropped As Object
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

        dropped = files(0) & vbCrLf
        ' Appending CRLF and then cutting the last two characters gives back the path unchanged.
        Dim droppedPath As String = Mid(dropped, 1, Len(dropped) - 2)
        _droppedPath = droppedPath

        LoadFileTimes()
        InsertCurrentEntry()
    End Sub

    Private Sub LoadFileTimes()
        ' GetLastWriteTime returns local time.
        AppSettings.NewEntryTime = System.IO.File.GetLastWriteTime(_droppedPath)
    End Sub

    Private Sub HandleDragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles PathTextBox.DragEnter
        ' Only file drops get the Copy effect; other data is refused, so HandleFileDrop sees only
        ' file lists.
        e.Effect = If(e.Data.GetDataPresent(DataFormats.FileDrop), DragDropEffects.Copy, DragDropEffects.None)
    End Sub

    ''' <summary>
    ''' Reselects the remembered line when the mouse enters the box; with fewer than two lines only
    ''' the caret is placed.
    ''' </summary>
    Private Sub RestoreCaretFocus(ByVal sender As Object, ByVal e As EventArgs) Handles PathTextBox.MouseEnter
        Me.PathTextBox.SelectionStart = _caretPosition
        If Me.PathTextBox.Lines.Length >= 2 Then
            Me.PathTextBox.SelectionLength = Len("2021/07/07(月) 10:00:00")
        End If
        Me.PathTextBox.Refresh()
        Me.PathTextBox.Focus()
    End Sub

    Private Sub HandlePathTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PathTextBox.TextChanged

    End Sub

    Private Sub HandleClockClick(ByVal sender As Object, ByVal e As EventArgs) Handles DropPictureBox.Click
        ' The clock dialog starts from the current time fields and scale; after it closes, its
        ' edited time is copied back and the picture box is repainted to show it. Using disposes
        ' the dialog.
        Using clock As New ClockForm
            clock.Hour = Hour12
            clock.Minute = Minute
            clock.Second = Second
            clock.IsAfternoon = IsPm
            clock.ScaleX = ScaleX
            clock.ScaleY = ScaleY
            clock.ShowDialog(Me)
            Hour12 = clock.Hour
            Minute = clock.Minute
            Second = clock.Second
            IsPm = clock.IsAfternoon
        End Using
        DropPictureBox.Refresh()
    End Sub

    Private Sub HandleTabSelected(ByVal sender As Object, ByVal e As EventArgs) Handles ModeTabs.SelectedIndexChanged
        If Me.ModeTabs.SelectedTab.Name = Me.DateTab.Name Then
            '何もしない
        ElseIf Me.ModeTabs.SelectedTab.Name = Me.TimeTab.Name Then
            ' On the time tab, DatePicker1 shows up-down buttons only when AutoSave is off.
            If AppSettings.AutoSave Then
                Me.DatePicker1.ShowUpDown = False
            Else
                Me.DatePicker1.ShowUpDown = True
            End If

            Dim maxSize As New Size(MaximumSize.Width, MaximumSize.Height)
            ' The window is enlarged only while it is at its minimum width; it becomes one pixel
            ' narrower than the maximum, and then the clock is laid out again.
            If Me.Width <> MinimumSize.Width Then Return
            Me.Size = New Size(maxSize.Width - 1, maxSize.Height)

            AdjustLayout()
        ElseIf Me.ModeTabs.SelectedTab.Name = Me.FileTimeTab.Name Then
        ElseIf Me.ModeTabs.SelectedTab.Name = Me.SettingsTab.Name Then
            Me.PathTextBox.ScrollToCaret()
            Me.PathTextBox.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Sorts the entries and flips direction on each click: if the array ends still hold the
    ''' smallest and largest from the last sort, the sort is descending; otherwise it is ascending.
    ''' The date comes first at fixed width and equal dates carry the same weekday, so string order
    ''' is time order.
    ''' </summary>
    Private Sub SortEntries(ByVal sender As Object, ByVal e As EventArgs) Handles SortButton.Click
        If AppSettings.Entries.Length <= 1 Then Return
        Dim ascending As Boolean
        Dim lastIndex As Integer = AppSettings.Entries.Length - 1
        ascending = True
        ' Captured before sorting so the selection can follow this entry to its new line.
        Dim selectedEntry As String = AppSettings.Entries(_currentLine)


        If AppSettings.Entries(0) = _firstEntry And AppSettings.Entries(lastIndex) = _lastEntry Then
            ascending = False
        ElseIf AppSettings.Entries(lastIndex) = _firstEntry And AppSettings.Entries(0) = _lastEntry Then
            ascending = True
        End If


        If ascending Then
            ' Bubble sort: one adjacent-swap pass per element, which is enough to finish any
            ' order.
            For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
                For k As Integer = 0 To CInt(AppSettings.Entries.Length) - 1 - 1
                    Dim l As Integer = k + 1
                    Dim leftEntry As String = AppSettings.Entries(k)
                    Dim rightEntry As String = AppSettings.Entries(l)
                    If leftEntry > rightEntry Then
                        AppSettings.Entries(k) = rightEntry
                        AppSettings.Entries(l) = leftEntry
                    End If
                Next
            Next
        Else
            For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
                For k As Integer = 0 To CInt(AppSettings.Entries.Length) - 1 - 1
                    Dim l As Integer = k + 1
                    Dim leftEntry As String = AppSettings.Entries(k)
                    Dim rightEntry As String = AppSettings.Entries(l)
                    If leftEntry < rightEntry Then
                        AppSettings.Entries(k) = rightEntry
                        AppSettings.Entries(l) = leftEntry
                    End If
                Next
            Next
        End If

        Dim listText As String = ""
        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            listText = listText & AppSettings.Entries(j) & vbCrLf
        Next
        Me.PathTextBox.Text = listText

        ' _firstEntry is always the smallest and _lastEntry the largest, whichever way the array
        ' now runs. After an ascending sort they equal Entries(0) and the last entry, so the next
        ' click sorts descending.
        If ascending Then
            _firstEntry = AppSettings.Entries(0)
            _lastEntry = AppSettings.Entries(lastIndex)
        Else
            _firstEntry = AppSettings.Entries(lastIndex)
            _lastEntry = AppSettings.Entries(0)
        End If


        ' Setting j to 10000 ends the loop at the first match; _currentLineText is preferred over
        ' the entry captured before the sort.
        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            If _currentLineText = AppSettings.Entries(j) Then
                _currentLine = j
                j = 10000
            ElseIf selectedEntry = AppSettings.Entries(j) Then
                _currentLine = j
                j = 10000
            End If
        Next

        ' Keeps _currentLine within the array when it pointed past the last line.
        If _currentLine >= CInt(AppSettings.Entries.Length) - 1 Then
            _currentLine = CInt(AppSettings.Entries.Length) - 1
        End If

        Dim caretIndex As Integer
        caretIndex = Me.PathTextBox.GetFirstCharIndexFromLine(_currentLine)

        Me.PathTextBox.SelectionStart = caretIndex
        Me.PathTextBox.SelectionLength = Len("2021/07/07(月) 10:00:00")

        Me.PathTextBox.Refresh()
        Me.PathTextBox.Focus()
        Me.PathTextBox.ScrollToCaret()


        _caretPosition = caretIndex
        Me.PathTextBox.Refresh()
        SaveToFile()
    End Sub

    ''' <summary>
    ''' Turns an entry back into a DateTime. Empty input gives the default DateTime; a text that
    ''' cannot form a valid date gives 2020-01-01 10:00:00.
    ''' </summary>
    Private Function ParseEntry(ByVal entry As String) As DateTime
        Dim emptyResult As DateTime
        Dim result As DateTime
        result = New DateTime(2020, 1, 1, 10, 0, 0)

        If entry = "" Then Return emptyResult


        Dim label As String
        Dim dayText As String
        Dim hourText As String

        Dim monthText As String
        Dim minuteText As String
        Dim secondText As String
        Dim yearText As String

        Dim evenSecond As Integer

        Try
            ' These offsets follow the FormatEntry layout. The time starts two past the ")" that
            ' closes the weekday, whatever its length, e.g. "2021/07/07(月) 10:00:00" has seconds at
            ' 21-22.
            Dim weekdayEnd As Integer = InStr(entry, ")")
            yearText = Mid(entry, 1, 4)
            monthText = Mid(entry, 6, 2)
            dayText = Mid(entry, 9, 2)

            hourText = Mid(entry, weekdayEnd + 2, 2)
            minuteText = Mid(entry, weekdayEnd + 5, 2)
            secondText = Mid(entry, weekdayEnd + 8, 2)

            ' The same even-second rounding as InsertCurrentEntry, e.g. "59" becomes "58".
            If AppSettings.EvenSecondMode Then
                evenSecond = CInt(Val(secondText))
                evenSecond = CInt(Int(evenSecond / 2) * 2)
                secondText = Microsoft.VisualBasic.Right("00" & evenSecond.ToString, 2)
            End If

            label = yearText & "/" & monthText & "/" & dayText & "(あ) " & hourText & ":" & minuteText & ":" & secondText

            ' Val reads a non-numeric field as 0, so for example a month of 0 makes the
            ' constructor throw and the fallback time is returned.
            result = New DateTime(CInt(Val(yearText)), CInt(Val(monthText)), CInt(Val(dayText)), CInt(Val(hourText)), CInt(Val(minuteText)), CInt(Val(secondText)))

        Catch ex As Exception
            result = New DateTime(2020, 1, 1, 10, 0, 0)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Fills the list with ten sample entries: five fixed times in this and last year, then now,
    ''' one hour, one day, seven days and one month earlier. Nothing is saved here; ResetEntries
    ''' saves afterwards.
    ''' </summary>
    Private Sub LoadSampleEntries()
        ' Makes room for 21 entries; the array is trimmed to the ones filled at the end.
        ReDim Preserve AppSettings.Entries(20)

        Dim dayNow, monthNow, lastYear, secondNow As Integer


        Dim index, thisYear As Integer
        thisYear = Now.Year
        lastYear = thisYear - 1
        monthNow = Now.Month
        dayNow = Now.Day
        Dim hourNow, minuteNow As Integer
        hourNow = Now.Hour
        minuteNow = Now.Minute
        secondNow = Now.Second

        Dim entryTime As DateTime
        Dim baseTime As DateTime
        baseTime = Now


        index = -1

        entryTime = New DateTime(thisYear, 1, 1, 6, 0, 0)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = New DateTime(thisYear, 4, 1, 10, 0, 0)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = New DateTime(thisYear, 8, 15, 12, 45, 0)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = New DateTime(lastYear, 12, 25, 20, 30, 0)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = New DateTime(lastYear, 12, 31, 23, 50, 30)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)



        entryTime = baseTime
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = DateAdd(DateInterval.Hour, -1, baseTime)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = DateAdd(DateInterval.Day, -1, baseTime)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = DateAdd(DateInterval.Day, -7, baseTime)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        entryTime = DateAdd(DateInterval.Month, -1, baseTime)
        index = index + 1
        AppSettings.Entries(index) = FormatEntry(entryTime)

        ' index is 9 here, so ten entries remain.
        ReDim Preserve AppSettings.Entries(index)

        Dim listText As String = ""
        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            listText = listText & AppSettings.Entries(j) & vbCrLf
        Next

        Me.PathTextBox.Text = listText
    End Sub

    ''' <summary>
    ''' Reads the saved list. A missing folder or file returns with Entries unchanged. The first
    ''' line must equal SettingsBanner; the second is the last index, capped at 20, so at most 21
    ''' entries are read.
    ''' </summary>
    Private Sub LoadFromFile()
        If Not (System.IO.Directory.Exists(AppSettings.DataFolder)) Then Return
        If Not (System.IO.File.Exists(AppSettings.DateListPath)) Then Return

        Dim count As Integer
        count = CInt(AppSettings.Entries.Length) - 1
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, AppSettings.DateListPath, OpenMode.Input)

        Dim fileLine As String = LineInput(fileNumber)
        If fileLine = AppSettings.SettingsBanner Then
            fileLine = LineInput(fileNumber)
            count = CInt(Val(fileLine))

            If count >= 0 Then
                If count >= 20 Then
                    count = 20
                End If

                Dim entryTime As DateTime
                For j As Integer = 0 To count
                    fileLine = LineInput(fileNumber)
                    ' An empty list is saved as one blank line, which leaves the list as it was.
                    If fileLine = "end" Or fileLine = "" Then
                        Exit For
                    End If
                    ' Each line is parsed and reformatted, so the weekday is recomputed and, with
                    ' EvenSecondMode, seconds are rounded down to even on load.
                    entryTime = ParseEntry(fileLine)
                    ' Resizing to index j on each line leaves the array holding exactly the lines
                    ' read, dropping any longer previous content.
                    ReDim Preserve AppSettings.Entries(j)
                    AppSettings.Entries(j) = FormatEntry(entryTime)
                Next
            End If
        End If

        FileClose(fileNumber)
        Dim listText As String = ""
        ' An empty array leaves the box as it was.
        If AppSettings.Entries.Length < 1 Then
            Return
        End If

        ' The empty-list marker is shown as an empty box with no blank line.
        If AppSettings.Entries(0) = "" Then
            Me.PathTextBox.Text = ""
            Return
        End If


        For j As Integer = 0 To CInt(AppSettings.Entries.Length) - 1
            listText = listText & AppSettings.Entries(j) & vbCrLf
        Next

        Me.PathTextBox.Text = listText

    End Sub

    ''' <summary>
    ''' Overwrites the list file in the layout LoadFromFile reads: banner, last index, each entry,
    ''' then "end". The empty-list marker is saved as index 0 followed by a blank line.
    ''' </summary>
    Private Sub SaveToFile()
        If Not (System.IO.Directory.Exists(AppSettings.DataFolder)) Then
            System.IO.Directory.CreateDirectory(AppSettings.DataFolder)
        End If

        Dim lastIndex As Integer
        lastIndex = CInt(AppSettings.Entries.Length) - 1
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, AppSettings.DateListPath, OpenMode.Output)
        PrintLine(fileNumber, AppSettings.SettingsBanner)
        PrintLine(fileNumber, lastIndex)
        For j As Integer = 0 To lastIndex
            PrintLine(fileNumber, AppSettings.Entries(j))
        Next

        PrintLine(fileNumber, "end")

        FileClose(fileNumber)
    End Sub


    ''' <summary>
    ''' Clears the list to the empty-list marker, optionally replaces it with the sample list, and
    ''' saves in both cases.
    ''' </summary>
    Private Sub ResetEntries(ByVal sender As Object, ByVal e As EventArgs) Handles ResetButton.Click
        ReDim AppSettings.Entries(0)
        AppSettings.Entries(0) = ""
        ' Index 0 exists in the empty list and in the sample list alike, as SortEntries needs.
        _currentLine = 0

        Me.PathTextBox.Text = ""

        If MsgBox("初期時刻一覧にしますか", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            LoadSampleEntries()
        End If
        SaveToFile()
    End Sub


    ''' <summary>
    ''' If the tool's executable exists and the user agrees, it is started and End stops this
    ''' program at once; if the file is missing the click does nothing.
    ''' </summary>
    Private Sub LaunchFirstTool(ByVal sender As Object, ByVal e As EventArgs) Handles FirstToolButton.Click
        Dim toolName As String = System.IO.Path.GetFileName(AppSettings.CopyTimeExePath)
        toolName = "「" & toolName & "」"
        If System.IO.File.Exists(AppSettings.CopyTimeExePath) Then
            If MsgBox("このプログラムを終了して" & toolName & "を実行しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Return
            End If

            System.Diagnostics.Process.Start(AppSettings.CopyTimeExePath)
            End
        End If
    End Sub

    ''' <summary>
    ''' Same as LaunchFirstTool, for the other executable path.
    ''' </summary>
    Private Sub LaunchSecondTool(ByVal sender As Object, ByVal e As EventArgs) Handles SecondToolButton.Click
        Dim toolName As String = System.IO.Path.GetFileName(AppSettings.ManualEditExePath)
        toolName = "「" & toolName & "」"
        If System.IO.File.Exists(AppSettings.ManualEditExePath) Then
            If MsgBox("このプログラムを終了して" & toolName & "を実行しますか", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Return
            End If

            System.Diagnostics.Process.Start(AppSettings.ManualEditExePath)
            End
        End If
    End Sub

    ''' <summary>
    ''' Splits the current hour into Hour12 from 0 to 11 plus IsPm, e.g. 15:04:09 gives Hour12 3 and
    ''' IsPm True, then rebuilds "15:04:09" for ChangedDate.
    ''' </summary>
    Private Sub UpdateClock(ByVal sender As Object, ByVal e As EventArgs) Handles ClockButton.Click
        Dim clockText As String
        Dim hourValue, minuteValue, hour24, secondValue As Integer
        Dim hourText, minuteText, secondText As String
        Dim currentTime As DateTime

        Dim afternoon As Boolean = False

        currentTime = Now
        hourValue = currentTime.Hour
        minuteValue = currentTime.Minute
        secondValue = currentTime.Second

        If hourValue >= 12 Then
            hourValue = hourValue - 12
            afternoon = True
        End If

        Hour12 = hourValue
        Minute = minuteValue
        Second = secondValue
        IsPm = afternoon

        hour24 = Hour12
        If IsPm Then hour24 = hour24 + 12

        hourText = Microsoft.VisualBasic.Right("0" & hour24.ToString, 2)
        minuteText = Microsoft.VisualBasic.Right("0" & Minute.ToString, 2)
        secondText = Microsoft.VisualBasic.Right("0" & Second.ToString, 2)


        clockText = hourText & ":" & minuteText & ":" & secondText

        ' CDate of a time-only string gives a Date with no date part of its own.
        AppSettings.ChangedDate = CDate(clockText)

        Me.DatePicker2.Text = CStr(AppSettings.ChangedDate)
        Me.DropPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the selected year, month and day into the three labels with their unit suffixes and
    ''' repaints them at once.
    ''' </summary>
    Private Sub RefreshDateLabels()
        Me.TitleLabel.Text = CStr(Me._selectedYear) & "年"
        Me.FooterLabel.Text = CStr(Me._selectedMonth) & "月"
        Me.HintLabel.Text = CStr(Me._selectedDay) & "日"

        Me.TitleLabel.Refresh()
        Me.FooterLabel.Refresh()
        Me.HintLabel.Refresh()
    End Sub


    Private Sub HandleYearScroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles YearScrollBar.Scroll
        _selectedYear = Me.YearScrollBar.Value
        ' Years are capped at 2099. The day is then pulled down to the month's length, e.g. 29
        ' February moving to a non-leap year becomes the 28th.
        If Me._selectedYear >= 2099 Then Me._selectedYear = 2099
        If _selectedDay > DateTime.DaysInMonth(_selectedYear, _selectedMonth) Then _selectedDay = DateTime.DaysInMonth(_selectedYear, _selectedMonth)

        Dim checkedDate As New DateTime(_selectedYear, _selectedMonth, _selectedDay)
        RepaintCounter = 0
        Dim pickedDate As New DateTime(_selectedYear, _selectedMonth, _selectedDay)
        Me.DatePicker1.Value = pickedDate

        RefreshDateLabels()
    End Sub

    Private Sub HandleMonthScroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles MonthScrollBar.Scroll
        _selectedMonth = Me.MonthScrollBar.Value

        Dim checkedDate As DateTime
        ' Retries until the date is valid: in February the day drops one at a time until it fits;
        ' in other months only day 31 can fail, and it becomes 30.
        While True
            Try
                checkedDate = New DateTime(_selectedYear, _selectedMonth, _selectedDay)
                Exit While
            Catch ex As Exception
                If Me._selectedMonth = 2 Then
                    If _selectedDay > 28 Then
                        _selectedDay = _selectedDay - 1
                    End If
                ElseIf Me._selectedDay = 31 Then
                    _selectedDay = 30
                End If
            End Try
        End While

        RepaintCounter = 0


        Dim pickedDate As New DateTime(_selectedYear, _selectedMonth, _selectedDay)
        Me.DatePicker1.Value = pickedDate
        RefreshDateLabels()
    End Sub

    Private Sub HandleDayScroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles DayScrollBar.Scroll

        _selectedDay = Me.DayScrollBar.Value

        Dim checkedDate As DateTime
        ' Lowers the day until it exists in the month, e.g. 31 in April becomes 30.
        While True
            Try
                checkedDate = New DateTime(_selectedYear, _selectedMonth, _selectedDay)
                Exit While
            Catch ex As Exception
                _selectedDay = _selectedDay - 1
            End Try
        End While
        RepaintCounter = 0

        Dim pickedDate As New DateTime(_selectedYear, _selectedMonth, _selectedDay)
        Me.DatePicker1.Value = pickedDate
        RefreshDateLabels()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Order matters: settings are initialized, the saved list is loaded, today's date is
        ' selected and then the clock is sized.
        Dim settingsFile As New DateSettingsFile
        settingsFile.Initialize()
        LoadFromFile()
        HandleTodayClick(sender, e)
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' Lays out the clock as ClockForm_Load and ClockForm_ResizeEnd do: a square box scaled
    ''' against 176 pixels, with its bands at 40%, 60% and 80% of the face radius.
    ''' </summary>
    Private Sub AdjustLayout()
        ' The side is the smaller of the width left of NowButton less 12 and the tab height less
        ' 8. For example, 300 and 250 give 242, ScaleX 242 / 176 = 1.375, and ring radii 48.4,
        ' 72.6 and 96.8.
        Dim side As Integer = Math.Min(Me.NowButton.Left - 12, Me.TimeTab.ClientSize.Height - 8)
        Me.DropPictureBox.Size = New Size(side, side)
        ScaleX = side / 176
        ScaleY = 1
        InnerRingRadius = side / 2 * 0.4
        MiddleRingRadius = side / 2 * 0.6
        OuterRingRadius = side / 2 * 0.8
        Me.DropPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Selects today's date; since today always exists, the retry loop ends on its first pass.
    ''' </summary>
    Private Sub HandleTodayClick(ByVal sender As Object, ByVal e As EventArgs) Handles TodayButton.Click
        _selectedYear = Now.Year
        _selectedMonth = Now.Month
        _selectedDay = Now.Day

        Dim checkedDate As DateTime
        While True
            Try
                checkedDate = New DateTime(_selectedYear, _selectedMonth, _selectedDay)
                Exit While
            Catch ex As Exception
                If Me._selectedMonth = 2 Then
                    If Me._selectedDay > 28 Then
                        _selectedDay = _selectedDay - 1
                    End If
                ElseIf Me._selectedDay = 31 Then
                    _selectedDay = 30
                End If
            End Try
        End While
        RepaintCounter = 0

        Dim pickedDate As New DateTime(_selectedYear, _selectedMonth, _selectedDay)
        Me.DatePicker1.Value = pickedDate
        RefreshDateLabels()

        ' Setting the scroll bar values in code does not raise their Scroll events, so the scroll
        ' handlers do not run again here.
        Me.YearScrollBar.Value = _selectedYear
        Me.MonthScrollBar.Value = _selectedMonth
        Me.DayScrollBar.Value = _selectedDay

        RefreshDateLabels()
    End Sub


End Class
