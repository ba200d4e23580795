Namespace App.DateStamp
''' <summary>
''' The fields below are shared between the mouse handlers and Paint: Paint writes rowHeight,
''' createdColumnX, modifiedColumnX, selectedTop and lastVisibleRow, and the handlers read them to
''' map pointer positions to rows and columns.
''' </summary>
Public Class MainForm

#Region "フォームの処理"

    ''' <summary>
    ''' Holds the folder to scan or, for a restore load, the chosen restore file's path; DoWork
    ''' hands it to _worker.Run or _worker.RestoreFromLog depending on which flag is set.
    ''' </summary>
    Public FolderPath As String = System.Windows.Forms.Application.StartupPath
    ''' <summary>
    ''' Filled by 用語設定 during ValidateFolder with the folder that holds the profile folders;
    ''' ValidateFolder uses it as a prefix test.
    ''' </summary>
    Public UserFolderName As String

    ''' <summary>
    ''' True until Form1_Load runs; Paint and the date-control change handlers return early while it
    ''' is set.
    ''' </summary>
    Private formLoading As Boolean = True
    ''' <summary>
    ''' True while the worker runs, and from startup until the first run ends, so Paint draws
    ''' nothing and MouseUp is ignored before any data exists; DoWork clears it when done.
    ''' </summary>
    Private isBusy As Boolean = True
    '---フォルダを読み込み中

    Private topRow As Integer = 0
    ''' <summary>
    ''' Hand-off from the worker to the UI thread: DoWork sets it False after finishing, and the
    ''' next RefreshTimer tick sets it back to True and runs the completion steps once. Starting
    ''' True keeps the timer from acting before any work.
    ''' </summary>
    Private completionHandled As Boolean = True
    ''' <summary>
    ''' Set by the timer after each completed load so the next Paint refits its static fonts to the
    ''' current rowHeight and root path.
    ''' </summary>
    Private resetFonts As Boolean = False

    ''' <summary>
    ''' Pointer position at the last MouseDown; MouseUp treats a release at exactly this point as a
    ''' click, and Click uses the X value to detect the left strip.
    ''' </summary>
    Private mouseDownX, mouseDownY As Integer
    ''' <summary>
    ''' topRow at the moment of the press; drag scrolling adds dragOffset to it, and dragging past
    ''' the list edges moves it by three rows.
    ''' </summary>
    Private dragStartRow As Integer = 1
    ''' <summary>
    ''' Row offset last applied by the drag; MouseMove recomputes topRow and repaints only when the
    ''' new offset differs.
    ''' </summary>
    Private dragOffset As Integer = 1
    ''' <summary>
    ''' Index into _rows of the highlighted row, set by MouseDown and the up/down buttons; the
    ''' editor, copy, paste and single-row undo actions act on it.
    ''' </summary>
    Private selectedRow As Integer = 0
    ''' <summary>
    ''' Written by Paint: the _rows index of the first row that no longer fits within the list's
    ''' height.
    ''' </summary>
    Private lastVisibleRow As Integer = 1
    Private selectedLine As Integer = 0
    ''' <summary>
    ''' Y pixel where Paint last drew the selected row; the date editor panel is placed at this
    ''' height.
    ''' </summary>
    Private selectedTop As Integer
    ''' <summary>
    ''' Row of the previous date-column click. A click on a different row only selects it and
    ''' updates this; a second click on the same row opens the editor.
    ''' </summary>
    Private previousRow As Integer = 0
    ''' <summary>
    ''' Pixel height of one list line, recomputed on every Paint as FileList.Height / 22; the 12
    ''' applies only before the first paint. Column positions, icon sizes and hit tests are
    ''' multiples of it.
    ''' </summary>
    Private rowHeight As Integer = 12
    ''' <summary>
    ''' Left edges of the created and modified columns as Paint last drew them, at 14 and 26 row
    ''' heights; MouseUp and MouseMove use them as column boundaries.
    ''' </summary>
    Private modifiedColumnX, createdColumnX As Integer
    ''' <summary>
    ''' 0 for nothing, 1 when the name area was clicked (Paint overlays the full path or name), 2
    ''' when editing the created date and 3 when editing the modified date.
    ''' </summary>
    Private editMode As Integer = 0
    ''' <summary>
    ''' 0 uses the per-entry font field, 1 the _middleCutName text and 2 the
    ''' _frontName text.
    ''' </summary>
    Private nameMode As Integer = 1
    ''' <summary>
    ''' Set while sub_theis loads values into the date controls so their change handlers do not
    ''' write those values back into the record.
    ''' </summary>
    Private suppressEvents As Boolean = False
    ''' <summary>
    ''' originalDate is the value the editor opened with, used to decide the changed flag;
    ''' closeStartTime is when a confirmed close began, checked by later close attempts.
    ''' </summary>
    Private originalDate, closeStartTime As DateTime

    ''' <summary>
    ''' Set once the user confirms closing; DoWork and the timer read it to take the exit path.
    ''' </summary>
    Private isClosing As Boolean = False
    ''' <summary>
    ''' The date components last accepted by 日付調整追加; a control change replaces one of them and
    ''' rebuilds the full date from the rest.
    ''' </summary>
    Private editYear, editMonth, editDay, editHour, editMinute, editSecond As Integer
    ''' <summary>
    ''' The date the editor currently shows; it is passed into the clock dialog and replaced by the
    ''' dialog's result.
    ''' </summary>
    Private currentDate As DateTime = Now
    ''' <summary>
    ''' True when the clock dialog's result is written into the selected row; the copy-current-date
    ''' menu items clear it so the dialog only fills a copy buffer.
    ''' </summary>
    Private applyClock As Boolean = False
    ''' <summary>
    ''' Buffers for copying and pasting a created or modified date between rows and over the marker
    ''' range.
    ''' </summary>
    Private copiedCreated As DateTime = Now
    Private copiedModified As DateTime = Now
    ''' <summary>
    ''' Inclusive row range into _rows, used by the range paste and undo items.
    ''' </summary>
    Private markerStart As Integer = 0
    Private markerEnd As Integer = 0
#End Region

    ''' <summary>
    ''' Lets the user pick a folder; Cancel changes nothing. Otherwise the list and date editor are
    ''' hidden and the buttons disabled before the load starts, so nothing can act on _rows while
    ''' the worker rebuilds it.
    ''' </summary>
    Private Sub フォルダ読み込み処理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadFolderButton.Click

        If FolderDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        DateEditPanel.Visible = False
        ButtonPanel.Enabled = False

        FileList.Visible = False
        FolderPath = FolderDialog.SelectedPath
        フォルダ読み込み開始()
    End Sub
    ''' <summary>
    ''' Starts a folder load. ValidateFolder ends the program for a refused folder, so the worker
    ''' starts only for an accepted one. _loadFolder must be set before RunWorkerAsync because
    ''' DoWork reads it, and the 100 ms timer interval makes the status labels update quickly during
    ''' the load.
    ''' </summary>
    Private Sub フォルダ読み込み開始()

        DateEditPanel.Enabled = False
        StatusGroup.Visible = True

        ValidateFolder(Me.FolderPath)

        _loadFolder = True
        isBusy = True
        ' ValidateFolder makes the form topmost; that is undone here before the worker runs.
        Me.TopMost = False
        ' Lets the status group paint before the work begins.
        Application.DoEvents()
        BackgroundWorker1.RunWorkerAsync()
        RefreshTimer.Interval = 100

    End Sub


    ''' <summary>
    ''' Checks a candidate folder against refused locations. A refusal shows a message box and stops
    ''' the whole program with End rather than returning a result, so when the method returns the
    ''' folder was accepted. Most tests are exact, case-sensitive string comparisons; the Windows,
    ''' Program Files and ProgramData checks also compare a lowercased copy.
    ''' </summary>
    Public Sub ValidateFolder(ByVal t As String)
        Dim X As Integer
        用語設定()
        Dim i As String = t
        Me.TopMost = True
        ' Exact matches against the user's special folders; a subfolder of one of them is not
        ' caught by these checks.
        If i = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("マイドキュメントフォルダ全部はおやめ下さい")
            End
        End If
        If i = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures) Then
            MsgBox("マイピクチャフォルダ全部はおやめ下さい")
            Me.WindowState = FormWindowState.Minimized : End
        End If
        If i = Environment.GetFolderPath(System.Environment.SpecialFolder.MyMusic) Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("マイミュージックフォルダ全部はおやめ下さい") : End
        End If
        If i = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("デスクトップフォルダ全部はおやめ下さい")
            End
        End If
        ' Only the literal C:\ is caught here; other drive roots are handled by the drive-type
        ' check further down.
        If i = "C:\" Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("HDD 全部はおやめ下さい")
            End
        End If
        ' The profile folder is the Desktop's parent, for example C:\Users\name.
        Dim UserAcountフォルダ As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        UserAcountフォルダ = System.IO.Path.GetDirectoryName(UserAcountフォルダ)
        If i = UserAcountフォルダ Then
            MsgBox("UserAcountフォルダ全部はおやめ下さい")
            End
        ElseIf (Mid(i, 1, Len(UserAcountフォルダ))) = UserAcountフォルダ Then
            Dim f As String = System.IO.Path.GetFileName(i)
            Select Case (f)
                Case "OneDrive"
                    MsgBox("OneDriveフォルダ全部はおやめ下さい")
                    End
                Case "Videos"
                    MsgBox("マイビデオフォルダ全部はおやめ下さい")
                    End
                Case "Downloads"
                    MsgBox("ダウンロードフォルダ全部はおやめ下さい")
                    End
            End Select
        End If


        ' Refuses a folder whose parent is named Users: for C:\Users\other, GetDirectoryName gives
        ' C:\Users and GetFileName of that gives Users.
        Dim UserAcountフォルダ上 As String = System.IO.Path.GetDirectoryName(i)
        UserAcountフォルダ上 = System.IO.Path.GetFileName(UserAcountフォルダ上)
        If UserAcountフォルダ上 = "Users" Then
            MsgBox("他のUserAcountフォルダ全部はおやめ下さい")
            End
        End If

        ' ds becomes the Desktop path with its last segment cut off, keeping the trailing
        ' separator: seven characters are removed when it ends in Desktop, otherwise six.
        ' C:\Users\name\Desktop gives C:\Users\name\, so the tests below compare against
        ' C:\Users\name\Videos and C:\Users\name\Downloads.
        Dim ds As String = My.Computer.FileSystem.SpecialDirectories.Desktop
        If Microsoft.VisualBasic.Right(ds, 7) = "Desktop" Then
            ds = Mid(ds, 1, Len(ds) - 7)
        Else
            ds = Mid(ds, 1, Len(ds) - 6)
        End If
        If i = ds + "Videos" Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("マイビデオフォルダ全部はおやめ下さい")
            End
        End If
        If i = ds + "Downloads" Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("ダウンロードフォルダ全部はおやめ下さい")
            End
        End If


        '.......フォルダ選択不可
        Dim folder As String = t
        ' Twenty spaces of padding give each fixed-length Mid prefix below its full length even
        ' for short paths.
        Dim padded As String = folder + "                    "
        Dim flg_ As Boolean = False
        ' Subfolders of C:\Windows pass only while _allowSystemSubfolders is set. The folder itself, compared
        ' lowercased, is always refused.
        If Mid(padded, 1, 10) = "C:\Windows" Then
            flg_ = True
            If _allowSystemSubfolders Then flg_ = False
            If folder.ToLower = "c:\windows" Then flg_ = True
        End If
        ' A prefix match, so C:\Program Files (x86) and its subfolders fall under this test too;
        ' the program-files folders themselves are refused even when subfolders are allowed.
        If Mid(padded, 1, 16) = "C:\Program Files" Then
            flg_ = True
            If _allowSystemSubfolders Then flg_ = False
            If folder.ToLower = "c:\program files" Then flg_ = True
            If folder.ToLower = "c:\program files(86)" Then flg_ = True
            If folder.ToLower = "c:\program files(x86)" Then flg_ = True
            If folder.ToLower = "c:\program files (x86)" Then flg_ = True
        End If
        ' Same pattern for C:\ProgramData: subfolders pass only with _allowSystemSubfolders, and
        ' the folder itself is refused.
        If Mid(padded, 1, 14) = "C:\ProgramData" Then
            flg_ = True
            If _allowSystemSubfolders Then flg_ = False
            If folder.ToLower = "c:\programdata" Then flg_ = True
        End If
        ' A three-character path ending in :\ is a drive root. Roots are refused unless the drive
        ' is removable or a RAM disk. The message starts with the drive letter in full-width form,
        ' so D:\ gives Ｄ followed by the text.
        If Mid(padded, 2, 2) = ":\" And Len(folder) = 3 Then
            flg_ = True
            Dim DT = My.Computer.FileSystem.GetDriveInfo(folder).DriveType
            If DT = IO.DriveType.Removable Then flg_ = False
            If DT = IO.DriveType.Ram Then flg_ = False
            If flg_ Then
                Dim m = "ドライブ 全部はおやめ下さい"
                m = StrConv(Mid(folder, 1, 1), VbStrConv.Wide) + m
                MsgBox(m)
                End
            End If
        End If
        ' For a path under UserFolderName on the same drive as Program Files, one or two
        ' backslashes means the Users folder or a profile folder itself, and both are refused.
        ' C:\Users has one and C:\Users\name has two; C:\Users\name\Pictures has three and passes
        ' this test.
        If Mid(folder, 1, Len(UserFolderName)) = UserFolderName Then
            CountSeparators(folder, X)
            Dim 現在のシステムドライブ As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
            現在のシステムドライブ = Mid(現在のシステムドライブ, 1, 3)
            Dim 選択されたドライブ As String = Mid(folder, 1, 3)
            If 現在のシステムドライブ = 選択されたドライブ Then
                If X = 2 Or X = 1 Then
                    flg_ = True
                End If
            End If
        End If
        ' Refuses a path containing AppData anywhere, matched case-sensitively; each A is checked
        ' for the seven-character word, with a bound so those seven characters fit in the string.
        For k = 1 To Len(folder)
            If Mid(folder, k, 1) = "A" Then
                If k + 6 <= Len(folder) Then
                    If Mid(folder, k, 7) = "AppData" Then flg_ = True
                End If
            End If
        Next
        '.......フォルダ選択不可
        If folder = "C:\" Or flg_ = True Then
            Me.WindowState = FormWindowState.Minimized
            MsgBox("システムに影響するフォルダか Userフォルダ全体か なので選択できません")
            End
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Counts backslashes in the path into gf, which is reset to 0 first; ValidateFolder uses the
    ''' count as the path's depth.
    ''' </summary>
    Private Sub CountSeparators(ByVal zenka As String, ByRef gf As Integer)
        gf = 0
        For i = 1 To Len(zenka)
            If Mid(zenka, i, 1) = "\" Then gf = gf + 1
        Next

    End Sub

    ''' <summary>
    ''' Stores the folder that holds the profile folders, the parent of Desktop's parent, such as
    ''' C:\Users.
    ''' </summary>
    Public Sub 用語設定()

        Dim UserAcountフォルダ As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        UserAcountフォルダ = System.IO.Path.GetDirectoryName(UserAcountフォルダ)
        UserAcountフォルダ = System.IO.Path.GetDirectoryName(UserAcountフォルダ)
        UserFolderName = UserAcountフォルダ
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each flag selects a job, checked in a fixed order: folder load,
    ''' restore-file load, applying dates, then restoring stored dates. All four flags are cleared
    ''' at the end, then isBusy is cleared and completionHandled set False for the timer on the UI
    ''' thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' On a confirmed close the worker is told to begin exiting before the date write below
        ' runs.
        If isClosing Then _worker.BeginExit()

        If _loadFolder Then
            _worker.Run(FolderPath)
            markerStart = 0
            ' After each load the marker spans every row, from 0 to the last _rows index.
            markerEnd = _rows.Length - 1
        End If
        If _loadRestoreFile Then
            _worker.RestoreFromLog(FolderPath)
            markerStart = 0
            markerEnd = _rows.Length - 1
        End If
        If _applyDates Then
            _worker.ApplyFolderTimes()
            _worker.ApplyFileTimes()
            ' The restore file is written after a normal apply but not on the exit path.
            If isClosing = False Then _worker.SaveRestoreFile()
        End If
        If _restoreDates Then _worker.SyncStoredTimes()
        _loadFolder = False
        _loadRestoreFile = False
        _applyDates = False
        _restoreDates = False

        ' The order matters: the timer acts on a cleared completionHandled only when isBusy is
        ' already False.
        isBusy = False
        completionHandled = False

    End Sub

    ''' <summary>
    ''' Builds two plain-text dumps. DateTextBox gets one line per folder record and then per file
    ''' record, with created date, modified date and path. NameTextBox gets each folder from index 1
    ''' followed by its files from _firstFile to _lastFile, indented by depth; a folder whose range
    ''' has a 0 bound lists no files.
    ''' </summary>
    Private Sub 表示()

        Dim s As String = ""
        Dim i As Integer
        For i = 0 To _folderRecords.Length - 1
            s = s & _folderRecords(i)._createdAt & "  " & _folderRecords(i)._modifiedAt & "  " & _folderRecords(i)._path & vbCrLf
        Next i

        For i = 0 To _fileRecords.Length - 1
            s = s & _fileRecords(i)._createdDate & "  " & _fileRecords(i)._modifiedDate & "  " & _fileRecords(i)._path & vbCrLf
        Next i
        DateTextBox.Text = s

        s = ""
        ' The indent base is the first file record's depth, or the second's when the first is 0,
        ' so _fileRecords needs two entries in that case. A file at depth 3 with base 2 gets three
        ' spaces plus one.
        Dim baseIndent As Integer = _fileRecords(0)._depth
        If baseIndent = 0 Then
            baseIndent = _fileRecords(1)._depth
        End If
        Dim firstIndex, lastIndex As Integer

        For i = 1 To _folderRecords.Length - 1
            s = s & _folderRecords(i)._path & "  " & _folderRecords(i)._firstFile & " " & _folderRecords(i)._lastFile & vbCrLf

            firstIndex = _folderRecords(i)._firstFile
            lastIndex = _folderRecords(i)._lastFile
            If firstIndex > 0 And lastIndex > 0 Then
                Dim k As Integer
                For k = firstIndex To lastIndex
                    s = s & Space(_fileRecords(k)._depth - baseIndent + 2) & " " & _fileRecords(k)._name & vbCrLf
                Next
            End If
        Next i


        NameTextBox.Text = s

    End Sub

    ''' <summary>
    ''' Polls the worker from the UI thread. When completionHandled has been cleared it is set back
    ''' first, so the completion steps run once; with the work finished, the exit path ends the
    ''' program, a date error is shown, and the list is reset to the top, shown over DateTextBox,
    ''' refitted and re-enabled, with polling slowed to one second. While work is still running and
    ''' the list is hidden, the status labels are copied in every 100 ms.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick

        If Not completionHandled = True Then
            completionHandled = True

            If isBusy = False Then
                If isClosing Then
                    End
                End If

                If _worker.DateErrorText <> "" Then
                    ' The timer is stopped while the modal dialog is open so its ticks do not run
                    ' this handler again meanwhile.
                    RefreshTimer.Enabled = False
                    Dim dlg As New MessageDialog
                    dlg.LabelG.Text = _worker.DateErrorText
                    dlg.ShowDialog()
                    _worker.DateErrorText = ""
                    RefreshTimer.Enabled = True
                End If
                topRow = 0
                FileScrollBar.Value = topRow
                FileList.Visible = True
                FileList.Enabled = True
                ' The list takes DateTextBox's place on the form, covering it.
                FileList.Location = DateTextBox.Location
                FileList.BringToFront()
                ' Makes the next Paint refit its fonts for the newly loaded root path.
                resetFonts = True

                Me.FileList.Refresh()
                SetDateButton.Visible = True
                RestoreDateButton.Visible = True


                SetDateButton.Enabled = True
                RestoreDateButton.Enabled = True
                ButtonPanel.Enabled = True
                DateEditPanel.Enabled = True
                RefreshTimer.Interval = 1000


                Me.Refresh()

                ' The scroll range is the folder count plus the file count minus 7, never below 0;
                ' 10 folders and 50 files give 9 + 49 − 5 = 53.
                Dim ic As Integer = _folderRecords.Length - 1 + _fileRecords.Length - 1 - 5
                If ic < 0 Then ic = 0
                FileScrollBar.Maximum = ic
            End If

        Else
            If isBusy = True Then
                If FileList.Visible = False Then
                    RefreshTimer.Interval = 100
                    ProcessLabel.Text = _standbyStatus
                    ContentLabel1.Text = _statusMessage
                    ContentLabel2.Text = _lastError

                    Me.ProcessLabel.Refresh()
                    Me.ContentLabel1.Refresh()
                    Me.ContentLabel2.Refresh()

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' A click within the leftmost three row heights cycles the name display 2, 1, 0, 2; clicks
    ''' further right are left to MouseUp.
    ''' </summary>
    Private Sub PictureBox一覧_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileList.Click
        If mouseDownX >= rowHeight * 3 Then
            Exit Sub
        End If
        Select Case nameMode
            Case 2
                nameMode = 1
            Case 1
                nameMode = 0
            Case 0
                nameMode = 2
        End Select
        Me.FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Maps the pointer to a _rows index: line number from the top, plus topRow, minus one for the
    ''' header line. With rowHeight 20, y 45 and topRow 10 that is 2 + 10 − 1 = 11. The header line
    ''' with topRow 0 gives −1 and is ignored; values past the end clamp to the last row. Rows whose
    ''' record has an empty path cannot be selected, and dragStartRow is recorded before these exits
    ''' so dragging still works.
    ''' </summary>
    Private Sub PictureBox一覧_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileList.MouseDown
        mouseDownX = e.X
        mouseDownY = e.Y
        dragStartRow = topRow

        Dim R As Integer = Int((e.Y - rowHeight * 0) / rowHeight) + topRow - 1
        If R < 0 Then Exit Sub
        If R > _rows.Length - 1 Then R = _rows.Length - 1

        If _rows(R)._isFolder = True Then
            Dim P As Integer = _rows(R)._folderIndex
            If _folderRecords(P)._path = "" Then Exit Sub

        Else
            Dim Q As Integer = _rows(R)._fileIndex
            If _fileRecords(Q)._path = "" Then Exit Sub

        End If


        selectedLine = Int((e.Y - rowHeight * 0) / rowHeight)
        selectedRow = R
        FileList.Refresh()

    End Sub

    ''' <summary>
    ''' Focus is taken on hover because the wheel handler scrolls only while FileList is focused.
    ''' </summary>
    Private Sub PictureBox一覧_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileList.MouseEnter
        FileList.Focus()
    End Sub

    Private Sub PictureBox一覧_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileList.MouseLeave

    End Sub

    Private Sub PictureBox一覧_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileList.DoubleClick

    End Sub

    ''' <summary>
    ''' With no button pressed, this closes the name overlay when the pointer moves more than a row
    ''' height from the press point or past the created column, and hides the date editor once the
    ''' pointer leaves a band of three row heights around its column. With a button held it
    ''' drag-scrolls.
    ''' </summary>
    Private Sub PictureBox一覧_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileList.MouseMove

        If e.Button = Windows.Forms.MouseButtons.None Then

            If editMode = 1 Then
                If Math.Abs(mouseDownY - e.Y) > rowHeight Or createdColumnX < e.X Then
                    editMode = 0
                    FileList.Refresh()

                End If
            End If
            If DateEditPanel.Visible Then

                If editMode = 2 Then
                    If e.X < createdColumnX - rowHeight * 3 Or modifiedColumnX + rowHeight * 3 < e.X Then
                        DateEditPanel.Visible = False
                    End If
                ElseIf editMode = 3 Then
                    If e.X < modifiedColumnX - rowHeight * 3 Then
                        DateEditPanel.Visible = False
                    End If
                End If

            End If
            Exit Sub
        End If
        Dim xa, txa As Integer
        txa = e.X
        Dim Ty As Integer = e.Y
        ' Rows dragged, negated so the content follows the pointer. Int floors, so dragging down
        ' 45 px at rowHeight 20 gives −2 and topRow moves two rows toward the top, while dragging
        ' up 25 px gives Int(−1.25) = −2, negated to 2.
        xa = -Int((e.Y - mouseDownY) / rowHeight)

        Dim iflg = False
        If dragOffset <> xa Then
            dragOffset = xa
            topRow = dragStartRow + dragOffset
            iflg = True
        End If

        ' Keeps scrolling while the pointer is outside the list: the static st grows by a row
        ' height per move and resets after passing it, so every second move outside shifts
        ' dragStartRow by three rows, toward the top when the pointer is below the list and toward
        ' the end when above it.
        Static st As Integer = 0
        If e.Y > FileList.Height Then
            st = st + 1 * rowHeight
            If st > rowHeight Then
                st = 0
                dragStartRow = dragStartRow - 3
                topRow = dragStartRow + dragOffset
                iflg = True
            End If
        ElseIf e.Y < 0 Then
            st = st + 1 * rowHeight
            If st > rowHeight Then
                st = 0
                dragStartRow = dragStartRow + 3
                topRow = dragStartRow + dragOffset
                iflg = True
            End If
        End If


        If iflg = True Then
            ' topRow is kept at most ten rows short of the last row and then at least 0; with
            ' fewer than eleven rows the first limit goes negative and the second makes it 0, so
            ' the order matters.
            If topRow > _rows.Length - 1 - 10 Then topRow = _rows.Length - 1 - 10
            If topRow < 0 Then topRow = 0
            DateEditPanel.Visible = False
            FileScrollBar.Value = topRow
            FileList.Refresh()
        End If



    End Sub

    ''' <summary>
    ''' Turns a press and release at the same pixel into a click; any movement makes it a drag and
    ''' nothing happens here. A right click only hides the date editor. The click's X picks the
    ''' column: up to createdColumnX is the name area (mode 1, overlay), up to modifiedColumnX the
    ''' created date (mode 2), beyond it the modified date (mode 3).
    ''' </summary>
    Private Sub PictureBox一覧_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileList.MouseUp
        If isBusy = True Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            DateEditPanel.Visible = False
            Exit Sub
        End If
        Dim xa = e.X
        Dim xb = e.Y
        If xa = mouseDownX And xb = mouseDownY Then

            Dim y As Integer = 0

            If xa <= createdColumnX Then
                editMode = 1
                DateEditPanel.Visible = False
                FileList.Refresh()
                Exit Sub
            Else
                If xa <= modifiedColumnX Then
                    y = createdColumnX
                    editMode = 2
                Else
                    y = modifiedColumnX
                    editMode = 3
                End If


            End If
            ' The editor opens only on a second click on the same row; a first click on another
            ' row just records it. Name-area clicks return before this, so they do not update
            ' previousRow.
            If previousRow <> selectedRow Then
                previousRow = selectedRow
                DateEditPanel.Visible = False
                FileList.Refresh()
                Exit Sub
            End If

            Me.FileList.Refresh()
            ' The controls are filled before the panel is shown, and the panel is placed at the
            ' column's left edge on the selected row, both offset by the list's position on the
            ' form.
            sub_theis()
            DateEditPanel.Visible = True
            DateEditPanel.Location = New Point(y + FileList.Left, selectedTop + FileList.Top)
            DateEditPanel.BringToFront()
            DateEditPanel.Focus()
        End If
    End Sub

    Private Sub PictureBox一覧_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FileList.Paint
        If Me.formLoading = True Then Exit Sub
        If isBusy = True Then Exit Sub

        Me.FileList.BackColor = System.Drawing.Color.White

        ' CInt rounds to the nearest integer, so a 450 px list gives 450 / 22 = 20.45 and rows of
        ' 20 px; 22 lines fill the height, one of them the header.
        rowHeight = CInt(FileList.Height / 22)

        ' Static locals keep the fitted fonts between paints; the 24-point values apply only until
        ' the first fit.
        Static listFont As Font = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 24)
        Static headerFont As Font = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 24)
        Static fontChecked As Boolean = False
        If resetFonts Then
            fontChecked = False
            resetFonts = False
        End If
        ' The fonts are static and fitted only once per load; resetFonts forces a refit. The list
        ' font is the largest size, from 40 down in steps of 0.1, whose "あ" is shorter than a row.
        ' The header font is then shrunk in whole points until _folderRecords(1)._path fits the
        ' width. Setting the loop variable to 0 or below ends each loop.
        If Not fontChecked Then
            fontChecked = True
            Dim fitSize As Single = 40
            Dim trySize As Single
            For trySize = 40 To 4 Step -0.1F
                Dim tryFont As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, trySize)
                Dim smallFont As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, trySize - 1)
                Dim szf As SizeF = e.Graphics.MeasureString("あ", tryFont)
                If szf.Height < rowHeight Then
                    listFont = tryFont
                    headerFont = smallFont
                    fitSize = trySize - 1
                    trySize = 0
                End If
            Next
            Dim topName As String = _folderRecords(1)._path
            For k As Integer = CInt(fitSize) To 4 Step -1
                Dim nameFont As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, k)
                Dim szn As SizeF = e.Graphics.MeasureString(topName, nameFont)
                If szn.Width <= FileList.Width - rowHeight * 0 Then
                    headerFont = nameFont
                    fitSize = k
                    k = 0
                End If
            Next
        End If

        Dim HH As Integer = 2
        If HH < _folderRecords.Length - 1 Then HH = _folderRecords.Length - 1
        ' Content starts one row height in, leaving the left column for the marker square and the
        ' row number.
        Dim xu As Integer = rowHeight
        Dim sx As Integer = 0
        Dim sy As Integer = 0

        Dim strks As String
        Dim Py As Single
        Dim szt As SizeF

        strks = _folderRecords(1)._path
        szt = e.Graphics.MeasureString(strks, headerFont)
        ' Centres the text vertically in the row: with a 20 px row and 14 px text the offset is 10
        ' − 7 = 3.
        Py = rowHeight / 2 - szt.Height / 2
        e.Graphics.DrawString(strks, headerFont, Brushes.Black, sx, sy + Py)

        Dim lb As New SolidBrush(System.Drawing.Color.Black)
        Dim lb2 As New SolidBrush(System.Drawing.Color.Blue)


        Dim lb6 As SolidBrush = lb

        ' Zebra pass: rows with an even _rows index get a faint dark band, one pixel taller than
        ' the row on each side.
        For i = 0 To 30
            Dim ix As Integer = i + topRow
            If ix < _rows.Length + 1 Then
                If ix Mod 2 = 0 Then

                    Dim b4 As New SolidBrush(System.Drawing.Color.FromArgb(20, 0, 0, 0))
                    sx = 0
                    sy = i * rowHeight + rowHeight
                    e.Graphics.FillRectangle(b4, sx, sy - 1, FileList.Width, rowHeight + 2)
                End If

            End If
        Next

        sx = 0
        sy = 0
        ' Content pass over the same 31 slots, skipping indices outside _rows.
        For i = 0 To 30
            Dim b4b As Integer = i + topRow
            If b4b >= 0 And b4b <= _rows.Length - 1 Then
                Dim b4 As New SolidBrush(System.Drawing.Color.FromArgb(30, 0, 255, 0))
                Dim b5 As New SolidBrush(System.Drawing.Color.FromArgb(50, 50, 255, 0))

                ' The marker range is inclusive at both ends and is shown as a square one row
                ' height wide in the left column.
                If markerStart <= b4b And b4b <= markerEnd Then
                    Dim b4b1 As New SolidBrush(System.Drawing.Color.FromArgb(50, 0, 255, 0))

                    sx = 0
                    sy = i * rowHeight + rowHeight
                    e.Graphics.FillRectangle(b4b1, sx, sy - 1, rowHeight, rowHeight + 2)
                End If
                ' The selected row gets a yellow band from the content column to the right edge;
                ' its top goes into selectedTop for the editor panel, and changed dates on it use
                ' the stronger b5 tint so they stay visible against yellow.
                If b4b = selectedRow Then
                    sx = 0 + xu
                    sy = i * rowHeight + rowHeight
                    Dim b4b1 As New SolidBrush(System.Drawing.Color.Yellow)
                    e.Graphics.FillRectangle(b4b1, sx, sy - 1, FileList.Width, rowHeight + 2)
                    selectedTop = sy
                    b4 = b5

                End If

                ' The first row whose bottom would pass the list's height ends the pass; its index
                ' is kept in lastVisibleRow and its text is not drawn.
                If sy + rowHeight > FileList.Height Then
                    lastVisibleRow = b4b
                    Exit For
                End If


                sx = 0 + xu
                sy = i * rowHeight + rowHeight
                ' A slot with _isFolder set is a folder row pointing at _folderRecords(_folderIndex).
                ' Otherwise it is a file row pointing at _fileRecords(_fileIndex).
                If _rows(b4b)._isFolder Then
                    Dim m As Integer = _rows(b4b)._folderIndex
                    '---------------------フォルダならアイコンを読み込む
                    e.Graphics.DrawImage(ResourceHolder.LocalizedStrings.FolderIcon, sx, sy, rowHeight, rowHeight)

                    ' Folder names start one row height right of the icon; file rows below are
                    ' indented one more row height.
                    sx = rowHeight * 1 + xu

                    Select Case nameMode
                        Case 0
                            strks = "\" & _folderRecords(m)._name
                            ' A negative _fontSize means the shared list font is used. Otherwise
                            ' _fontSize is that entry's own font size, and the text is centred in the
                            ' row.
                            If _folderRecords(m)._fontSize < 0 Then
                                e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                            Else
                                Dim lt As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, _folderRecords(m)._fontSize)

                                szt = e.Graphics.MeasureString(strks, lt)
                                Py = rowHeight / 2 - szt.Height / 2
                                e.Graphics.DrawString(strks, lt, Brushes.Black, sx, sy + Py)
                            End If
                        Case 1
                            strks = "\" & _folderRecords(m)._middleCutName
                            e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                        Case 2
                            strks = "\" & _folderRecords(m)._frontName
                            e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                    End Select
                    ' Column positions are fixed multiples of rowHeight: with rowHeight 20 the
                    ' created text starts at 280 and the modified text at 520. The position is
                    ' recorded on each drawn row for MouseUp and MouseMove.
                    sx = rowHeight * 13 + xu
                    strks = "作成 " & _folderRecords(m)._createdText
                    lb6 = lb
                    ' A changed created date is drawn in blue over a tinted box the size of the
                    ' text.
                    If _folderRecords(m)._createdChanged Then
                        lb6 = lb2
                        Dim sza As SizeF = e.Graphics.MeasureString(strks, listFont)
                        e.Graphics.FillRectangle(b4, sx, sy, sza.Width, sza.Height)
                    End If

                    e.Graphics.DrawString(strks, listFont, lb6, sx, sy)
                    createdColumnX = sx

                    sx = rowHeight * 25 + xu
                    strks = "更新 " & _folderRecords(m)._modifiedText
                    lb6 = lb
                    If _folderRecords(m)._modifiedChanged Then
                        lb6 = lb2
                        Dim szb As SizeF = e.Graphics.MeasureString(strks, listFont)
                        e.Graphics.FillRectangle(b4, sx, sy, szb.Width, szb.Height)
                    End If
                    e.Graphics.DrawString(strks, listFont, lb6, sx, sy)
                    modifiedColumnX = sx
                    ' In mode 1 the selected folder's path is drawn from the root folder's name
                    ' onward, prefixed with ～, on a white box over the columns. Mid starts at
                    ' Len(root path) − Len(root name): for root C:\Data\Photos (14 and 6) it
                    ' starts at 8, the separator before Photos, so C:\Data\Photos\Sub shows as
                    ' ～\Photos\Sub.
                    If b4b = selectedRow Then
                        If editMode = 1 Then
                            sx = rowHeight * 1 + xu

                            Dim kkkf As String = _folderRecords(m)._path
                            Dim la1 As Integer = Len(_folderRecords(1)._path)
                            Dim la2 As Integer = Len(_folderRecords(1)._name)
                            kkkf = "～" & Mid(kkkf, la1 + 1 - la2 + 2 - 2 - 1, Len(kkkf) - la1 + la2 + 1)
                            Dim lfz As Font = New System.Drawing.Font(listFont.Name, listFont.Size - 1)
                            Dim szc As SizeF = e.Graphics.MeasureString(kkkf, lfz)
                            ' A path wider than the list minus four row heights falls back to
                            ' headerFont, which was fitted to the root path's width.
                            If szc.Width > FileList.Width - rowHeight * 4 Then
                                lfz = headerFont
                                szc = e.Graphics.MeasureString(kkkf, lfz)
                            End If
                            Dim Pyh As Single = rowHeight / 2 - szc.Height / 2
                            e.Graphics.FillRectangle(Brushes.White, sx, sy + 1, szc.Width + rowHeight, rowHeight - 2)
                            e.Graphics.DrawString(kkkf, lfz, Brushes.Black, sx, sy + Pyh)

                        End If
                    End If
                Else
                    Dim m As Integer = _rows(b4b)._fileIndex
                    Dim Ico_bai = 1


                    ' Icon size is rowHeight − Ico_bai: the listed image and program types and
                    ' extensionless files are drawn one pixel smaller than the row, .txt one pixel
                    ' larger, other types at row height.
                    Dim fls As String = _fileRecords(m)._extension
                    If fls <> "" Then
                        Select Case fls.ToLower
                            Case ".exe", ".ico", ".lnk", ".png", ".jpg", ".bmp", ".gif", ".tif", ".tiff", ".jpeg"
                            Case ".txt"
                                Ico_bai = -1
                            Case Else
                                Ico_bai = 0
                        End Select
                    End If
                    sx = rowHeight * 1 + xu
                    sy = i * rowHeight + rowHeight
                    e.Graphics.DrawImage(_fileRecords(m)._icon, sx, sy, rowHeight - Ico_bai, rowHeight - Ico_bai)

                    sx = rowHeight * 1 * 2 + xu

                    Select Case nameMode
                        Case 0
                            strks = _fileRecords(m)._name
                            If _fileRecords(m)._fontSize < 0 Then
                                e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                            Else
                                Dim lt As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, _fileRecords(m)._fontSize)
                                szt = e.Graphics.MeasureString(strks, lt)
                                Py = rowHeight / 2 - szt.Height / 2
                                e.Graphics.DrawString(strks, lt, Brushes.Black, sx, sy + Py)
                            End If
                        Case 1
                            strks = _fileRecords(m)._middleCutName
                            e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                        Case 2
                            strks = _fileRecords(m)._frontName
                            e.Graphics.DrawString(strks, listFont, Brushes.Black, sx, sy)
                    End Select
                    sx = rowHeight * 13 + xu
                    strks = "作成 " & _fileRecords(m)._createdText
                    lb6 = lb
                    If _fileRecords(m)._createdChanged = True Then
                        lb6 = lb2
                        Dim sza As SizeF = e.Graphics.MeasureString(strks, listFont)
                        e.Graphics.FillRectangle(b4, sx, sy, sza.Width, sza.Height)
                    End If
                    e.Graphics.DrawString(strks, listFont, lb6, sx, sy)
                    createdColumnX = sx

                    sx = rowHeight * 25 + xu
                    strks = "更新 " & _fileRecords(m)._modifiedText
                    lb6 = lb
                    If _fileRecords(m)._modifiedChanged = True Then
                        lb6 = lb2
                        Dim szb As SizeF = e.Graphics.MeasureString(strks, listFont)
                        e.Graphics.FillRectangle(b4, sx, sy, szb.Width, szb.Height)
                    End If
                    e.Graphics.DrawString(strks, listFont, lb6, sx, sy)
                    modifiedColumnX = sx
                    ' For a file row in mode 1 the full name is drawn on white over the shortened
                    ' name.
                    If b4b = selectedRow Then
                        If editMode = 1 Then
                            sx = rowHeight * 2 + xu
                            Dim kkkf As String = _fileRecords(m)._name
                            Dim szk As SizeF = e.Graphics.MeasureString(kkkf, listFont)
                            e.Graphics.FillRectangle(Brushes.White, sx, sy + 1, szk.Width + rowHeight, szk.Height - 2)
                            e.Graphics.DrawString(kkkf, listFont, Brushes.Black, sx, sy)

                        End If
                    End If

                End If

                e.Graphics.DrawString(b4b, New Font(" ", 7), Brushes.Black, rowHeight * 0, sy)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads the selected row's date into the editor controls: the created date in mode 2, the
    ''' modified date in mode 3, otherwise the current time. suppressEvents stays set while filling
    ''' so the change handlers ignore these values, and originalDate, currentDate and the edit
    ''' fields all start from the same date. An index outside _rows leaves the controls untouched.
    ''' </summary>
    Private Sub sub_theis()

        currentDate = Now
        If selectedRow < 0 Or _rows.Length - 1 < selectedRow Then Exit Sub
        suppressEvents = True


        Dim t As DateTime = Now


        Dim d As Integer
        Dim y As String
        With _rows(selectedRow)
            If editMode = 2 Then
                If _rows(selectedRow)._isFolder Then
                    d = _rows(selectedRow)._folderIndex
                    t = _folderRecords(d)._createdAt
                Else
                    d = _rows(selectedRow)._fileIndex
                    t = _fileRecords(d)._createdDate
                End If
            ElseIf editMode = 3 Then
                If _rows(selectedRow)._isFolder Then
                    d = _rows(selectedRow)._folderIndex
                    t = _folderRecords(d)._modifiedAt
                Else
                    d = _rows(selectedRow)._fileIndex
                    t = _fileRecords(d)._modifiedDate
                End If
            End If
        End With

        With Me.YearUpDown
            .Minimum = 1900
            .Maximum = 2099
            .Value = t.Year
        End With
        editYear = t.Year

        y = ""
        With Me.MonthComboBox
            ' Fixed lists are built on the first call, when the combo box holds at most four
            ' items; later calls only move the selection.
            If .Items.Count <= 4 Then
                .Items.Clear()

                For i = 1 To 12
                    y = Microsoft.VisualBasic.Right("00" & i, 2)
                    .Items.Add(y)
                Next
            End If
            .SelectedIndex = t.Month - 1
            editMonth = t.Month

        End With
        With Me.DayComboBox
            Dim 時 As New DateTime

            ' The day list is rebuilt on each call for the month's length: stepping back t.Day
            ' days lands on the previous month's last day, and adding i days stays in the month
            ' only while i is within it, so a February in a non-leap year gets 01 to 28.
            .Items.Clear()
            For i = 1 To 31
                時 = t
                時 = DateAdd(DateInterval.Day, -t.Day, 時)

                時 = DateAdd(DateInterval.Day, i, 時)
                If t.Month = 時.Month Then
                    y = Microsoft.VisualBasic.Right("00" & i, 2)
                    .Items.Add(y)
                End If


            Next
            .SelectedIndex = t.Day - 1
            editDay = t.Day
        End With



        With Me.HourComboBox
            If .Items.Count <= 4 Then
                .Items.Clear()
                For i = 0 To 23
                    y = Microsoft.VisualBasic.Right("00" & i, 2)
                    .Items.Add(y)
                Next
            End If
            .SelectedIndex = t.Hour
            editHour = t.Hour
        End With
        With Me.MinuteComboBox
            If .Items.Count <= 4 Then
                .Items.Clear()
                For i = 0 To 59
                    y = Microsoft.VisualBasic.Right("00" & i, 2)
                    .Items.Add(y)
                Next
            End If


            .SelectedIndex = t.Minute
            editMinute = t.Minute


        End With
        With Me.SecondComboBox
            If .Items.Count <= 4 Then
                .Items.Clear()
                ' In even-second mode only 00, 02 … 58 are offered. This list is built only once,
                ' so _evenSeconds has to be settled before the editor first opens; Form1_Load calls
                ' GetWindowsVersion for that.
                If _evenSeconds Then
                    For i = 0 To 58 Step 2
                        y = Microsoft.VisualBasic.Right("00" & i, 2)
                        .Items.Add(y)
                    Next
                Else
                    For i = 0 To 59
                        y = Microsoft.VisualBasic.Right("00" & i, 2)
                        .Items.Add(y)
                    Next
                End If

            End If
            If _evenSeconds Then
                ' In even-second mode the index is half the second, rounded down: 37 seconds
                ' selects index 18, shown as 36, while editSecond keeps 37.
                .SelectedIndex = Int(t.Second / 2)

            Else
                .SelectedIndex = t.Second
            End If
            editSecond = t.Second


        End With

        ' DayOfWeek is 0 for Sunday, so Sunday takes the first character and the other days follow
        ' in order.
        Dim xw As Integer = t.DayOfWeek + 1
        Dim xww As String = "日月火水木金土"
        WeekdayLabel.Text = Mid(xww, xw, 1)
        originalDate = t
        currentDate = t


        suppressEvents = False

    End Sub

#Region "PictureBox一覧-マウスコントロール"
    Private Sub フォームMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub
    ''' <summary>
    ''' Closing is always cancelled here; the program ends through End in the timer or below. The
    ''' first attempt shows ExitDialog, and cancelling it resets the static flag so the next attempt
    ''' asks again. Confirming starts the apply-dates work with isClosing set, and later close
    ''' attempts only check the elapsed time, ending the program outright once more than 15 seconds
    ''' have passed since confirmation.
    ''' </summary>
    Private Sub フォームMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        e.Cancel = True

        Static btn_create_flg As Boolean = False

        If btn_create_flg Then
            Dim 経過秒 As Integer = CInt(DateDiff(DateInterval.Second, closeStartTime, Now))
            If Math.Abs(経過秒) > 15 Then
                MsgBox("書き換え途中ですが、強制終了します")
                End
            End If
        Else
            btn_create_flg = True
            Dim flst As New ExitDialog

            flst.ShowDialog()
            flst.Dispose()
            btn_create_flg = False

            If flst.Confirmed Then

                ' isClosing makes DoWork call _worker.BeginExit and skip SaveRestoreFile, and
                ' makes the timer call End when the work finishes. A load still running reads
                ' _applyDates when it is done, so the worker is started only when idle.
                isClosing = True
                closeStartTime = Now


                btn_create_flg = True
                ButtonPanel.Enabled = False
                StatusGroup.Visible = True
                StatusGroup.Enabled = True
                StatusGroup.BringToFront()
                FileList.Visible = False
                _applyDates = True
                isBusy = True
                If Not BackgroundWorker1.IsBusy Then BackgroundWorker1.RunWorkerAsync()
                RefreshTimer.Interval = 100

                Exit Sub
            End If
        End If


    End Sub


    ''' <summary>
    ''' Runs once at startup: clears formLoading, then GetWindowsVersion settles _evenSeconds before
    ''' the seconds list can be built. If RecentPaths.ReadPaths supplies a folder path that folder
    ''' is loaded; otherwise a supplied restore-file path starts a restore load.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        formLoading = False
        DateEditPanel.Visible = False
        FileList.Enabled = False
        _fontName = System.Windows.Forms.Control.DefaultFont.Name
        ' The status group sits where DateTextBox, and later the list, appear.
        StatusGroup.Location = DateTextBox.Location
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        GetWindowsVersion()
        Dim フルパスファイル名 As String = ""
        Dim 時々 As String = ""


        My.Forms.RecentPaths.ReadPaths(フルパスファイル名, 時々)

        If フルパスファイル名 <> "" Then
            FolderPath = フルパスファイル名
            フォルダ読み込み開始()
        ElseIf 時々 <> "" Then
            FolderPath = 時々
            復元情報処理()
        End If
        Me.FileContextMenu.Font = New System.Drawing.Font(Me.FileContextMenu.Font.Name, 15)
    End Sub

    ''' <summary>
    ''' Scrolls one row per wheel event while FileList has focus, downward only while topRow is
    ''' below _rows.Length − 5; with fewer than five rows the list stays at the top.
    ''' </summary>
    Private Sub PictureBox一覧_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If FileList.Focused = False Then Exit Sub
        DateEditPanel.Visible = False
        If e.Delta < 0 Then
            If topRow < _rows.Length - 5 Then topRow = topRow + 1
            If _rows.Length < 5 Then topRow = 0
        Else
            If topRow >= 1 Then topRow = topRow - 1
        End If
        If _rows.Length < 5 Then topRow = 0
        FileScrollBar.Value = topRow
        FileList.Refresh()
    End Sub


    ''' <summary>
    ''' Entering one of the date controls focuses it so the mouse wheel acts on it.
    ''' </summary>
    Private Sub ComboBoxP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles YearUpDown.MouseDown
        Me.YearUpDown.Focus()
    End Sub

    ''' <summary>
    ''' Each control handler passes its value in the argument slot matching its field; 日付調整追加 reads
    ''' only that slot.
    ''' </summary>
    Private Sub NumericUpDown年_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles YearUpDown.ValueChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub
        Dim tz = Convert.ToInt32(YearUpDown.Value)
        日付調整追加(DateField.Year, tz)
    End Sub

    Private Sub ComboBoxP月_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthComboBox.MouseEnter
        Me.MonthComboBox.Focus()
    End Sub

    ''' <summary>
    ''' SelectedIndex is zero-based, so one is added to get the month number.
    ''' </summary>
    Private Sub ComboBoxP月_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthComboBox.SelectedIndexChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub
        Dim tz = Me.MonthComboBox.SelectedIndex + 1
        日付調整追加(DateField.Month, 0, tz)
    End Sub

    Private Sub ComboBoxP日_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DayComboBox.MouseEnter
        Me.DayComboBox.Focus()
    End Sub

    Private Sub ComboBoxP日_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayComboBox.SelectedIndexChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub
        Dim tz = Me.DayComboBox.SelectedIndex + 1
        日付調整追加(DateField.Day, 0, 0, tz)
    End Sub

    Private Sub ComboBoxP時_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles HourComboBox.MouseEnter
        Me.HourComboBox.Focus()
    End Sub

    Private Sub ComboBoxP時_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HourComboBox.SelectedIndexChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub
        Dim tz = Me.HourComboBox.SelectedIndex

        日付調整追加(DateField.Hour, 0, 0, 0, tz)
    End Sub

    Private Sub ComboBoxP分_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinuteComboBox.MouseEnter
        Me.MinuteComboBox.Focus()
    End Sub

    Private Sub ComboBoxP分_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinuteComboBox.SelectedIndexChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub
        Dim tz = Me.MinuteComboBox.SelectedIndex
        日付調整追加(DateField.Minute, 0, 0, 0, 0, tz)
    End Sub

    Private Sub ComboBoxP秒_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondComboBox.MouseEnter
        Me.SecondComboBox.Focus()
    End Sub

    Private Sub ComboBoxP秒_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondComboBox.SelectedIndexChanged
        If suppressEvents Then Exit Sub
        If formLoading = True Then Exit Sub

        ' The selected item's text is used rather than its index, because in even-second mode
        ' index 18 stands for 36 seconds.
        Dim tz = Me.SecondComboBox.SelectedIndex

        Dim z03 As Object = Me.SecondComboBox.SelectedItem
        tz = Val(z03)

        日付調整追加(DateField.Second, 0, 0, 0, 0, 0, tz)
    End Sub


    ''' <summary>
    ''' Replaces one component of the edited date, or all six for DateField.All, or takes
    ''' currentDate for DateField.Now, and writes the result into the selected row's created (mode
    ''' 2) or modified (mode 3) fields. A combination that is not a real date, such as day 31 after
    ''' switching to a 30-day month, makes the constructor throw and the change is dropped with the
    ''' edit fields unchanged. Any other field value returns without change.
    ''' </summary>
    Private Sub 日付調整追加(ByVal y As Object, ByVal p1 As Object _
                     , Optional ByVal p2 As Object = 0 _
                     , Optional ByVal p3 As Object = 0 _
                     , Optional ByVal p4 As Object = 0 _
                     , Optional ByVal p5 As Object = 0 _
                     , Optional ByVal p6 As Object = 0)
        Dim nYear As Object = editYear
        Dim nMonth As Object = editMonth
        Dim nDay As Object = editDay
        Dim nHour As Object = editHour
        Dim nMinute As Object = editMinute
        Dim nSecond As Object = editSecond
        Dim tz2 As DateTime

        Select Case y
            Case DateField.Year
                nYear = p1
            Case DateField.Month
                nMonth = p2
            Case DateField.Day
                nDay = p3
            Case DateField.Hour
                nHour = p4
            Case DateField.Minute
                nMinute = p5
            Case DateField.Second
                nSecond = p6
            Case DateField.All
                nYear = p1
                nMonth = p2
                nDay = p3
                nHour = p4
                nMinute = p5
                nSecond = p6
            Case DateField.Now
                tz2 = currentDate
            Case Else
                Exit Sub
        End Select
        ' For DateField.Now tz2 already holds currentDate, so no date is built.
        If y <> DateField.Now Then
            Try
                tz2 = New DateTime(CInt(nYear), CInt(nMonth), CInt(nDay), CInt(nHour), CInt(nMinute), CInt(nSecond))
            Catch ex As Exception
                Exit Sub
            End Try
        End If
        ' The changed flag is False when the new date equals originalDate to the second, so
        ' editing back to the starting value clears the blue mark.
        Dim syes As Boolean = True

        If tz2 = originalDate Then syes = False

        If tz2.Year = originalDate.Year Then
            If tz2.Month = originalDate.Month Then
                If tz2.Day = originalDate.Day Then
                    If tz2.Hour = originalDate.Hour Then
                        If tz2.Minute = originalDate.Minute Then
                            If tz2.Second = originalDate.Second Then
                                syes = False
                            End If
                        End If
                    End If
                End If
            End If
        End If


        ' Only modes 2 (created) and 3 (modified) write back. The changed flags are _createdChanged
        ' and _modifiedChanged, on folder and file records alike. Paint
        ' and the undo menu read these same flags.
        Dim d As Integer
        ' Modes 0 and 1 write nothing to the record, though the edit fields and label below still
        ' update.
        With _rows(selectedRow)
            If editMode = 2 Then
                If _rows(selectedRow)._isFolder Then
                    d = _rows(selectedRow)._folderIndex
                    _folderRecords(d)._createdAt = tz2
                    _folderRecords(d)._createdText = _worker.FormatDate(tz2)
                    _folderRecords(d)._createdChanged = syes
                Else
                    d = _rows(selectedRow)._fileIndex
                    _fileRecords(d)._createdDate = tz2
                    _fileRecords(d)._createdText = _worker.FormatDate(tz2)
                    _fileRecords(d)._createdChanged = syes
                End If


            ElseIf editMode = 3 Then
                If _rows(selectedRow)._isFolder Then
                    d = _rows(selectedRow)._folderIndex
                    _folderRecords(d)._modifiedAt = tz2
                    _folderRecords(d)._modifiedText = _worker.FormatDate(tz2)
                    _folderRecords(d)._modifiedChanged = syes
                Else
                    d = _rows(selectedRow)._fileIndex
                    _fileRecords(d)._modifiedDate = tz2
                    _fileRecords(d)._modifiedText = _worker.FormatDate(tz2)
                    _fileRecords(d)._modifiedChanged = syes
                End If
            End If
        End With
        currentDate = tz2
        editYear = nYear
        editMonth = nMonth
        editDay = nDay
        editHour = nHour
        editMinute = nMinute
        editSecond = nSecond
        ' For DateField.Now the edit fields keep their previous values, so the first label line
        ' shows those and the second the clock's date; for the other fields both lines show the
        ' same moment.
        Dim xq As New DateTime(editYear, editMonth, editDay, editHour, editMinute, editSecond)
        Me.ChangeLabel.Text = "初期 " & _worker.FormatDate(xq) & vbCrLf
        Me.ChangeLabel.Text = Me.ChangeLabel.Text & "まだ " & _worker.FormatDate(tz2)
        Me.ChangeLabel.Refresh()
        Me.ChangeLabel.BringToFront()

    End Sub

#End Region

    ''' <summary>
    ''' Draws the clock button: a cyan disc on white, an hour hand at half the radius pointing to 10
    ''' and a minute hand at 0.7 of the radius pointing to 2. Angles are 30° per hour position, with
    ''' x from the sine and y from the negative cosine, so 0 points straight up and angles run
    ''' clockwise.
    ''' </summary>
    Private Sub PictureBox00_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ClockIcon.Paint
        Dim xxf1 As Integer = CInt(Me.ClockIcon.Width / 2)
        Dim xxf2 As Integer = CInt(Me.ClockIcon.Height / 2)
        e.Graphics.FillRectangle(Brushes.White, 0, 0, xxf1 + xxf1, xxf2 + xxf2)
        e.Graphics.FillEllipse(Brushes.Cyan, 0, 0, xxf1 + xxf1, xxf2 + xxf2)
        Dim x那 As Single
        Dim t那 As Single

        x那 = -Math.Cos(30 * Math.PI / 180 * 10) * xxf1 * 0.5
        t那 = Math.Sin(30 * Math.PI / 180 * 10) * xxf1 * 0.5
        e.Graphics.DrawLine(Pens.Black, xxf1 + t那, xxf2 + x那, xxf1, xxf2 + 1)
        x那 = -Math.Cos(30 * Math.PI / 180 * 2) * xxf1 * 0.7
        t那 = Math.Sin(30 * Math.PI / 180 * 2) * xxf1 * 0.7
        e.Graphics.DrawLine(Pens.Black, xxf1 + t那, xxf2 + x那, xxf1, xxf2 + 1)
        ' Twelve tick marks run from the rim inward to 0.8 of the radius, or 0.7 at the 12, 3, 6
        ' and 9 positions; each is drawn with the thin pen and again with a 1.5-pixel pen.
        For i = 0 To 11
            Dim ta As Single = 0.8
            If i Mod 3 = 0 Then ta = 0.7
            x那 = -Math.Cos(30 * Math.PI / 180 * i) * xxf1
            t那 = Math.Sin(30 * Math.PI / 180 * i) * xxf1
            Dim x那2, t那2 As Single
            x那2 = -Math.Cos(30 * Math.PI / 180 * i) * xxf1 * ta
            t那2 = Math.Sin(30 * Math.PI / 180 * i) * xxf1 * ta

            e.Graphics.DrawLine(Pens.Black, t那 + xxf1, x那 + xxf2, t那2 + xxf1, x那2 + xxf2)
            e.Graphics.DrawLine(New Pen(System.Drawing.Color.Black, 1.5), t那 + xxf1, x那 + xxf2, t那2 + xxf1, x那2 + xxf2)
        Next
    End Sub

    ''' <summary>
    ''' Opens the clock dialog with applyClock set, so the chosen time goes into the selected row.
    ''' </summary>
    Private Sub PictureBox短時_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockIcon.Click
        applyClock = True
        時計表示()
    End Sub

    ''' <summary>
    ''' Hands currentDate to ClockForm as a date plus hand positions and reads the chosen date back
    ''' from its _startDate. Hours above 12 become 1 to 11 with the afternoon flag, so 15 gives 3
    ''' and pm; 12 and 0 pass unchanged. The dialog sits at this form's lower right corner. With
    ''' applyClock set, the result goes through 日付調整追加 as DateField.Now and sub_theis reloads the
    ''' editor controls.
    ''' </summary>
    Private Sub 時計表示()
        Dim isPm As Boolean
        Dim h As Integer
        Dim f As New ClockForm
        Dim d As New DateTime(currentDate.Year, currentDate.Month, currentDate.Day)
        h = currentDate.Hour
        If h > 12 Then
            h = h - 12
            isPm = True
        End If
        With f
            ._isPm = isPm
            ._hourHand = h
            ._minuteHand = currentDate.Minute
            ._secondHand = currentDate.Second
            ._startDate = d
            .DatePicker.Value = d
            Dim lx As Integer = Me.Left + Me.Width - .Width
            Dim ly As Integer = Me.Top + Me.Height - .Height
            .Location = New Point(lx, ly)
            .ShowDialog()
            ' currentDate takes the dialog's result whether or not it is applied, which the
            ' copy-current-date items rely on.
            currentDate = ._startDate
            .Dispose()
            If Not applyClock Then Exit Sub
            日付調整追加(DateField.Now, 0, 0, 0, 0, 0, 0)
            sub_theis()
        End With
    End Sub

    Private Sub VScrollBar1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileScrollBar.MouseEnter
        DateEditPanel.Visible = False
    End Sub

    ''' <summary>
    ''' topRow follows the scroll bar, except with two rows or fewer, where it stays at 0.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles FileScrollBar.Scroll
        topRow = FileScrollBar.Value
        If _rows.Length <= 2 Then topRow = 0
        DateEditPanel.Visible = False
        FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Jumps to the nearest folder row above topRow, selects it and scrolls there one row at a time
    ''' with a repaint per step. Setting i to −1000 ends the search at the first folder found. If
    ''' topRow is 0 or no folder lies above, nothing changes.
    ''' </summary>
    Private Sub Button上へ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click
        Dim startRow As Integer = topRow
        Dim targetRow As Integer = topRow
        DateEditPanel.Visible = False
        For i = topRow - 1 To 0 Step -1
            If _rows(i)._isFolder Then
                targetRow = i
                i = -1000
            End If
        Next
        If startRow = targetRow Then Exit Sub
        selectedRow = targetRow
        FileList.Refresh()
        For i = startRow To targetRow Step -1
            topRow = i
            FileList.Refresh()
            FileScrollBar.Value = i
        Next
        selectedRow = targetRow
        FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Jumps to the next folder row below topRow and scrolls there one row at a time. When no
    ''' folder follows, targetRow stays at topRow and is replaced by the last file row, which is
    ''' then the last row of _rows. Setting the scroll bar past its Maximum throws; the catch steps
    ''' topRow back one row and stops.
    ''' </summary>
    Private Sub Button下へ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click
        Dim startRow As Integer = topRow
        Dim targetRow As Integer = topRow
        Dim lastFileRow As Integer = topRow
        DateEditPanel.Visible = False
        For i = topRow + 1 To _rows.Length - 1
            If _rows(i)._isFolder Then
                targetRow = i
                i = 100000
            Else
                lastFileRow = i
            End If
        Next
        If targetRow <= lastFileRow Then targetRow = lastFileRow
        If startRow = targetRow Then Exit Sub
        selectedRow = targetRow
        For i = startRow To targetRow
            topRow = i
            FileList.Refresh()
            Try
                FileScrollBar.Value = i
            Catch ex As Exception
                topRow = i - 1
                FileList.Refresh()
                Exit For
            End Try
        Next
    End Sub

    Private Sub ButtonAppPathTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppPathTestButton.Click
        FolderDialog.SelectedPath = System.Windows.Forms.Application.StartupPath
    End Sub

    ''' <summary>
    ''' Applies the edited dates: 日時一括復元 first moves the stored original-times file aside, then the
    ''' worker runs with _applyDates, which writes folder and file times and saves a restore file.
    ''' </summary>
    Private Sub Button日付セット_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetDateButton.Click
        ButtonPanel.Enabled = False
        StatusGroup.Visible = True
        StatusGroup.BringToFront()
        FileList.Visible = False

        日時一括復元()

        _applyDates = True
        isBusy = True
        TopMost = False
        Application.DoEvents()
        BackgroundWorker1.RunWorkerAsync()
        RefreshTimer.Interval = 100

    End Sub
    ''' <summary>
    ''' Asks the user to close the folder's files first, then runs the worker with _restoreDates,
    ''' which calls SyncStoredTimes.
    ''' </summary>
    Private Sub Button日付実行前に戻す_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreDateButton.Click
        '日時の復元を行う。
        ButtonPanel.Enabled = False
        StatusGroup.Visible = True
        MsgBox("日時一括復元の前に該当フォルダ内の全サブフォルダとファイルを閉じて下さい" & vbCrLf & _
        "そうしないと日時の変更が正常に行えません")
        _restoreDates = True

        isBusy = True
        Me.TopMost = False
        Application.DoEvents()
        BackgroundWorker1.RunWorkerAsync()
        RefreshTimer.Interval = 100
    End Sub
    ''' <summary>
    ''' Moves the file at _originalTimesPath to _pendingFile if it exists. A failed move is retried
    ''' after 500 ms, up to five attempts in all, then given up without a message; the sleeps block
    ''' the UI thread for up to two and a half seconds.
    ''' </summary>
    Private Sub 日時一括復元()
        Dim sup As Integer = 5
sinpai:
        If IO.File.Exists(_originalTimesPath) = False Then
            Exit Sub
        End If
        Try
            IO.File.Move(_originalTimesPath, _pendingFile)
        Catch ex As Exception
            Threading.Thread.Sleep(500)
            sup = sup - 1
            If sup > 0 Then GoTo sinpai
        End Try
        Exit Sub


    End Sub

    ''' <summary>
    ''' Prepares the context menu: checks the current name mode, trims odd seconds from both copy
    ''' buffers in even-second mode, and shows the buffer dates and both marker endpoints. The
    ''' end-here item needs the selection after markerStart and the start-here item needs it before
    ''' markerEnd. The undo items are enabled only when the selected item still exists on disk and
    ''' that date is flagged changed.
    ''' </summary>
    Private Sub ContextMenuStrip操作_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FileContextMenu.Opening
        Me.MiddleNameMenuItem.Checked = False
        Me.FrontNameMenuItem.Checked = False
        Me.ShrinkNameMenuItem.Checked = False
        Select Case nameMode
            Case 2 : Me.FrontNameMenuItem.Checked = True
            Case 1 : Me.MiddleNameMenuItem.Checked = True
            Case 0 : Me.ShrinkNameMenuItem.Checked = True
        End Select
        If _evenSeconds Then
            If copiedModified.Second Mod 2 = 1 Then copiedModified = DateAdd(DateInterval.Second, -1, copiedModified)
            If copiedCreated.Second Mod 2 = 1 Then copiedCreated = DateAdd(DateInterval.Second, -1, copiedCreated)
        End If

        Me.CopyCurrentCreatedMenuItem.Text = "コピー作成日時　" & _worker.FormatDate(copiedCreated)
        Me.CopyCurrentModifiedMenuItem.Text = "コピー更新日時　" & _worker.FormatDate(copiedModified)


        Dim en4z As String = ""
        Dim en5z As Integer = 0
        With _rows(markerStart)
            If ._isFolder Then
                en5z = ._folderIndex
                en4z = "\" & _folderRecords(en5z)._frontName

            Else
                en5z = ._fileIndex
                en4z = _fileRecords(en5z)._frontName

            End If

        End With
        ' The index is padded with underscores to five characters: markerStart 42 becomes ___42.
        Dim en3z = Microsoft.VisualBasic.Right("____" & markerStart, 5)
        Me.MarkerStartMenuItem.Text = "マーカー始点" & en3z & "(" & en4z & ")"

        With _rows(markerEnd)
            If ._isFolder Then
                en5z = ._folderIndex
                en4z = "\" & _folderRecords(en5z)._frontName

            Else
                en5z = ._fileIndex
                en4z = _fileRecords(en5z)._frontName

            End If

        End With
        en3z = Microsoft.VisualBasic.Right("____" & markerEnd, 5)
        Me.MarkerEndMenuItem.Text = "マーカー終点" & en3z & "(" & en4z & ")"

        Me.SetEndHereMenuItem.Enabled = True

        If selectedRow <= markerStart Then Me.SetEndHereMenuItem.Enabled = False

        Me.SetStartHereMenuItem.Enabled = True
        If markerEnd <= selectedRow Then Me.SetStartHereMenuItem.Enabled = False

        Me.UndoModifiedMenuItem.Enabled = False
        Me.UndoCreatedMenuItem.Enabled = False
        Me.ModifiedClockMenuItem.Enabled = False
        Me.CreatedClockMenuItem.Enabled = False

        Dim en2z As Integer
        If 0 <= selectedRow And selectedRow <= _rows.Length - 1 Then
            If _rows(selectedRow)._isFolder = True Then
                en2z = _rows(selectedRow)._folderIndex
                With _folderRecords(en2z)
                    en3z = ._frontName

                    Me.ModifiedClockMenuItem.Enabled = True
                    Me.CreatedClockMenuItem.Enabled = True
                    If IO.Directory.Exists(._path) = True Then

                        If ._modifiedChanged = True Then Me.UndoModifiedMenuItem.Enabled = True
                        If ._createdChanged = True Then Me.UndoCreatedMenuItem.Enabled = True
                    End If
                End With

            Else
                en2z = _rows(selectedRow)._fileIndex
                With _fileRecords(en2z)
                    en3z = ._frontName
                    Me.ModifiedClockMenuItem.Enabled = True
                    Me.CreatedClockMenuItem.Enabled = True
                    If IO.File.Exists(._path) Then
                        If ._modifiedChanged = True Then Me.UndoModifiedMenuItem.Enabled = True
                        If ._createdChanged = True Then Me.UndoCreatedMenuItem.Enabled = True
                    End If
                End With
            End If

            Me.NameMenuItem.Text = en3z

        End If

    End Sub

    ''' <summary>
    ''' Opens the editor on the selected row's created date and then the clock dialog with
    ''' applyClock set, so the clock's choice is written into that date.
    ''' </summary>
    Private Sub 作成日時を時計で変更ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatedClockMenuItem.Click
        editMode = 2
        sub_theis()
        DateEditPanel.Visible = True
        DateEditPanel.Location = New Point(createdColumnX + FileList.Left, selectedTop + FileList.Top)
        DateEditPanel.BringToFront()
        DateEditPanel.Focus()


        applyClock = True

        時計表示()
    End Sub
    ''' <summary>
    ''' Same as the created-date clock item, for the modified date and its column.
    ''' </summary>
    Private Sub 更新日時を時計で変更ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifiedClockMenuItem.Click
        editMode = 3
        sub_theis()
        DateEditPanel.Visible = True
        DateEditPanel.Location = New Point(modifiedColumnX + FileList.Left, selectedTop + FileList.Top)
        DateEditPanel.BringToFront()
        DateEditPanel.Focus()


        applyClock = True

        時計表示()
    End Sub

    ''' <summary>
    ''' The record is reset from ._originalCreatedAt before SetFolderTime receives its index; file rows
    ''' use ._originalCreatedDate and SetFileTime in the same way.
    ''' </summary>
    Private Sub 作成日時を元に戻すToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoCreatedMenuItem.Click

        Dim en3 As Integer
        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                With _folderRecords(en3)
                    ._createdAt = ._originalCreatedAt

                    _worker.SetFolderTime(en3, writeModified:=False)
                    ' After the write the flag is cleared and the text refreshed, so Paint shows
                    ' the date in black again.
                    ._createdChanged = False
                    ._createdText = _worker.FormatDate(._createdAt)
                End With

            Else
                en3 = ._fileIndex
                With _fileRecords(en3)
                    ._createdDate = ._originalCreatedDate

                    _worker.SetFileTime(en3, writeModified:=False)
                    ._createdChanged = False
                    ._createdText = _worker.FormatDate(._createdDate)

                End With
            End If
            FileList.Refresh()
        End With
    End Sub
    ''' <summary>
    ''' The modified date is restored from ._originalModifiedAt for folder rows and from
    ''' ._originalModifiedDate for file rows.
    ''' </summary>
    Private Sub ページの更新日時を元に戻す_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoModifiedMenuItem.Click

        Dim en3 As Integer


        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                With _folderRecords(en3)
                    ._modifiedAt = ._originalModifiedAt
                    _worker.SetFolderTime(en3, writeCreated:=False)
                    ._modifiedChanged = False
                    ._modifiedText = _worker.FormatDate(._modifiedAt)
                End With

            Else
                en3 = ._fileIndex
                With _fileRecords(en3)
                    ._modifiedDate = ._originalModifiedDate
                    _worker.SetFileTime(en3, writeCreated:=False)
                    ._modifiedChanged = False
                    ._modifiedText = _worker.FormatDate(._modifiedDate)
                End With

            End If
            FileList.Refresh()

        End With
    End Sub
    ''' <summary>
    ''' The three name-mode items set nameMode directly; the Opening handler checks the matching
    ''' item.
    ''' </summary>
    Private Sub MenuItemファイル名を小さくTXT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShrinkNameMenuItem.Click
        nameMode = 0
        FileList.Refresh()

    End Sub
    Private Sub ファイル名を前のみToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrontNameMenuItem.Click
        nameMode = 2
        FileList.Refresh()
    End Sub
    Private Sub ファイル名を中抜きToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MiddleNameMenuItem.Click
        nameMode = 1
        FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Lets the user pick a saved date-information file, starting on the Desktop; the filter shows
    ''' only .dat files with the 日時情報_ prefix.
    ''' </summary>
    Private Sub Button復元情報読み込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadRestoreInfoButton.Click

        OpenDialog.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        OpenDialog.Filter = "日時情報(*.dat)|日時情報_*.dat"

        If OpenDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        DateEditPanel.Visible = False
        ButtonPanel.Enabled = False
        FolderPath = OpenDialog.FileName
        復元情報処理()

    End Sub

    ''' <summary>
    ''' Hides the list, marks the form busy and starts the worker for a restore-file load, with the
    ''' timer at 100 ms to show progress.
    ''' </summary>
    Private Sub 復元情報処理()
        StatusGroup.Visible = True
        FileList.Visible = False
        isBusy = True

        Me.TopMost = False

        ' Makes DoWork call RestoreFromLog with the path held in FolderPath.
        _loadRestoreFile = True

        Application.DoEvents()
        BackgroundWorker1.RunWorkerAsync()
        RefreshTimer.Interval = 100
    End Sub

    ''' <summary>
    ''' Copies the selected row's created date into the buffer. In even-second mode an odd second is
    ''' rounded down, so 12:00:37 becomes 12:00:36.
    ''' </summary>
    Private Sub C作成日時をコピーToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyCreatedMenuItem.Click
        Dim en3 As Integer

        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                copiedCreated = _folderRecords(en3)._createdAt
            Else
                en3 = ._fileIndex
                copiedCreated = _fileRecords(en3)._createdDate

            End If
        End With
        If _evenSeconds Then
            Dim sw = copiedCreated.Second
            If sw Mod 2 = 1 Then copiedCreated = DateAdd(DateInterval.Second, -1, copiedCreated)
        End If

    End Sub
    ''' <summary>
    ''' Writes the buffer into the selected row and marks it changed even if the date equals the
    ''' original; nothing is written to disk here.
    ''' </summary>
    Private Sub C作成日時を貼り付けToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteCreatedMenuItem.Click
        Dim en3 As Integer
        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                With _folderRecords(en3)
                    ._createdAt = copiedCreated
                    ._createdText = _worker.FormatDate(copiedCreated)
                    ._createdChanged = True
                End With
            Else
                en3 = ._fileIndex
                With _fileRecords(en3)
                    ._createdDate = copiedCreated
                    ._createdText = _worker.FormatDate(copiedCreated)
                    ._createdChanged = True
                End With
            End If

        End With
        FileList.Refresh()

    End Sub

    ''' <summary>
    ''' Same as the created-date copy, for the modified date and its buffer.
    ''' </summary>
    Private Sub C更新日時をコピーToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyModifiedMenuItem.Click
        Dim en3 As Integer
        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                copiedModified = _folderRecords(en3)._modifiedAt
            Else
                en3 = ._fileIndex
                copiedModified = _fileRecords(en3)._modifiedDate
            End If
        End With
        If _evenSeconds Then
            Dim sw = copiedModified.Second
            If sw Mod 2 = 1 Then copiedModified = DateAdd(DateInterval.Second, -1, copiedModified)
        End If
    End Sub
    Private Sub 更新日時を貼り付けToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteModifiedMenuItem.Click
        Dim en3 As Integer
        With _rows(selectedRow)

            If ._isFolder Then
                en3 = ._folderIndex
                With _folderRecords(en3)
                    ._modifiedAt = copiedModified
                    ._modifiedText = _worker.FormatDate(copiedModified)
                    ._modifiedChanged = True
                End With

            Else
                en3 = ._fileIndex
                With _fileRecords(en3)
                    ._modifiedDate = copiedModified
                    ._modifiedText = _worker.FormatDate(copiedModified)
                    ._modifiedChanged = True
                End With

            End If

        End With
        FileList.Refresh()

    End Sub


    ''' <summary>
    ''' Sets the marker's start to the selected row; the Opening handler enables this only above
    ''' markerEnd.
    ''' </summary>
    Private Sub ここをマーカー始点にするToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetStartHereMenuItem.Click
        markerStart = selectedRow
        FileList.Refresh()
    End Sub

    Private Sub ここをマーカー終点にするToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetEndHereMenuItem.Click
        markerEnd = selectedRow
        FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Pastes the created-date buffer into each row of the marker range, walking from markerEnd
    ''' down to markerStart inclusive; a start above the end leaves the loop empty. Both indices are
    ''' read and the one matching _isFolder is used. Only the records change; nothing is written to
    ''' disk here.
    ''' </summary>
    Private Sub 選択系_範囲に日時を貼り付けToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteCreatedRangeMenuItem.Click

        For i = markerEnd To markerStart Step -1

            Dim bflg As Boolean = False
            Dim en3, en5 As Integer
            With _rows(i)
                bflg = ._isFolder
                en3 = ._folderIndex
                en5 = ._fileIndex
            End With
            If bflg Then
                With _folderRecords(en3)
                    ._createdAt = copiedCreated
                    ._createdText = _worker.FormatDate(copiedCreated)
                    ._createdChanged = True
                End With
            Else
                With _fileRecords(en5)
                    ._createdDate = copiedCreated
                    ._createdText = _worker.FormatDate(copiedCreated)
                    ._createdChanged = True
                End With
            End If
        Next

        FileList.Refresh()

    End Sub

    ''' <summary>
    ''' Same as the created range paste, for the modified date and buffer.
    ''' </summary>
    Private Sub Amenu範囲更新日時をコピーToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteModifiedRangeMenuItem.Click

        For i = markerEnd To markerStart Step -1

            Dim bflg As Boolean = False
            Dim en3, en5 As Integer
            With _rows(i)
                bflg = ._isFolder
                en3 = ._folderIndex
                en5 = ._fileIndex
            End With
            If bflg Then
                With _folderRecords(en3)
                    ._modifiedAt = copiedModified
                    ._modifiedText = _worker.FormatDate(copiedModified)
                    ._modifiedChanged = True
                End With
            Else
                With _fileRecords(en5)
                    ._modifiedDate = copiedModified
                    ._modifiedText = _worker.FormatDate(copiedModified)
                    ._modifiedChanged = True
                End With
            End If

        Next

        FileList.Refresh()

    End Sub
    ''' <summary>
    ''' Restores the original created date on each row of the marker range and writes it through the
    ''' worker straight away, unlike the paste items, which only change the records.
    ''' </summary>
    Private Sub 選択系の範囲の作成日時を元に戻す_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoCreatedRangeMenuItem.Click
        For i = markerEnd To markerStart Step -1

            Dim bflg As Boolean = False
            Dim en3, en5 As Integer
            With _rows(i)
                bflg = ._isFolder
                en3 = ._folderIndex
                en5 = ._fileIndex
            End With
            If bflg Then
                With _folderRecords(en3)
                    ._createdAt = ._originalCreatedAt
                    _worker.SetFolderTime(en3, writeModified:=False)
                    ._createdChanged = False
                    ._createdText = _worker.FormatDate(._createdAt)
                End With
            Else
                With _fileRecords(en5)
                    ._createdDate = ._originalCreatedDate
                    _worker.SetFileTime(en5, writeModified:=False)
                    ._createdChanged = False
                    ._createdText = _worker.FormatDate(._createdDate)
                End With
            End If

        Next

        FileList.Refresh()

    End Sub
    ''' <summary>
    ''' Same as the created range undo, for the modified date.
    ''' </summary>
    Private Sub 予備１_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoModifiedRangeMenuItem.Click
        For i = markerEnd To markerStart Step -1

            Dim bflg As Boolean = False
            Dim en3, en5 As Integer
            With _rows(i)
                bflg = ._isFolder
                en3 = ._folderIndex
                en5 = ._fileIndex
            End With
            If bflg Then
                With _folderRecords(en3)
                    ._modifiedAt = ._originalModifiedAt

                    _worker.SetFolderTime(en3, writeCreated:=False)
                    ._modifiedChanged = False
                    ._modifiedText = _worker.FormatDate(._modifiedAt)
                End With

            Else
                With _fileRecords(en5)
                    ._modifiedDate = ._originalModifiedDate
                    _worker.SetFileTime(en5, writeCreated:=False)
                    ._modifiedChanged = False
                    ._modifiedText = _worker.FormatDate(._modifiedDate)
                End With

            End If

        Next
        FileList.Refresh()

    End Sub
    ''' <summary>
    ''' Sets the marker to the folder block around the selection. On a folder row the range runs
    ''' from that row to the row before the next folder; an empty folder, or one with no later
    ''' folder row, leaves the marker unchanged. On a file row it runs from the nearest folder above
    ''' to the row before the next folder, or to the last row. With a folder at 5, files at 6 and 7
    ''' and a folder at 8, selecting 7 gives 5 to 7.
    ''' </summary>
    Private Sub 選択ファイルのあるフォルダ内をマーカーにセットToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetMarkerFromFolderMenuItem.Click
        Dim en3 As Integer
        With _rows(selectedRow)
            If ._isFolder Then
                en3 = ._folderIndex
                Dim rsp = selectedRow + 1

                For i = rsp To _rows.Length - 1
                    If _rows(i)._isFolder = True Then

                        If i = selectedRow + 1 Then
                            Exit Sub
                        End If
                        markerStart = selectedRow
                        markerEnd = i - 1
                        FileList.Refresh()

                        Exit Sub
                    End If
                Next
            Else
                en3 = ._fileIndex
                Dim s = -1
                Dim t = -1
                For i = selectedRow - 1 To 0 Step -1
                    If _rows(i)._isFolder Then
                        s = i
                        i = -1
                    End If
                Next
                For i = selectedRow To _rows.Length - 1
                    If _rows(i)._isFolder Then
                        t = i - 1
                        i = 100000
                    End If
                Next
                If s <> -1 And t = -1 Then t = _rows.Length - 1

                markerStart = s
                markerEnd = t
                FileList.Refresh()

            End If

        End With
    End Sub
    ''' <summary>
    ''' Resets the marker to cover every row, as after a load.
    ''' </summary>
    Private Sub 選択ページを非読み込み全体に_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkAllMenuItem.Click
        markerStart = 0
        markerEnd = _rows.Length - 1

        FileList.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the clock dialog without applying it and stores its result as the created-date buffer.
    ''' </summary>
    Private Sub コピー作成日時ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyCurrentCreatedMenuItem.Click
        applyClock = False
        時計表示()
        copiedCreated = currentDate
    End Sub

    Private Sub コピー更新日時ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyCurrentModifiedMenuItem.Click
        applyClock = False
        時計表示()
        copiedModified = currentDate
    End Sub

    ''' <summary>
    ''' Sets _osName and, for Windows 10, 11 and 8.1, _evenSeconds, and returns the name. The name
    ''' comes from OSFullName: the token after the word Windows, found by scanning for a space or
    ''' for the character after the s of Windows, up to the next space. Windows 10 Pro gives the
    ''' token 10, padded to 10 plus two spaces, and the name Windows10. Without a space after the
    ''' token the result is 不明.
    ''' </summary>
    Public Function GetWindowsVersion() As String
        Dim os_ver As String = My.Computer.Info.OSVersion
        Dim i_Big_Version As Integer = Mid(os_ver, 1, 1)
        Dim i_Small_Version As Integer = Mid(os_ver, 3, 1)

        Dim os_name As String = "不明"

        If i_Big_Version = 5 Then os_name = "XP"
        If i_Big_Version = 6 And i_Small_Version = 0 Then os_name = "Vista"
        If i_Big_Version = 6 And i_Small_Version = 1 Then os_name = "Windows7"
        If i_Big_Version = 6 And i_Small_Version = 2 Then
            os_name = "Windows8"
        End If
        ' The name from OSVersion above is replaced: os_name is reset and only the OSFullName
        ' parse below decides the result.
        Dim Win8Suu = ""
        Dim os_names As String = My.Computer.Info.OSFullName
        os_name = "不明"
        Dim No_Mojisuu = -1
        Dim No_Mojisuu2 = -1
        For t = 1 To Len(os_names) - 6
            Dim mozi = Mid(os_names, t, 1)
            If mozi = "W" Then
                mozi = Mid(os_names, t, 7)
                If mozi = "Windows" Then
                    No_Mojisuu = t + 6
                    t = 10000
                End If
            End If
        Next
        If No_Mojisuu <> -1 Then
            Dim number_okflg = False
            For i = No_Mojisuu To Len(os_names)
                Dim mozi = Mid(os_names, i, 1)

                If number_okflg = False Then
                    If mozi = " " Then
                        number_okflg = True
                        No_Mojisuu = i + 1
                    Else
                        Dim mozi2 = Mid(os_names, i - 1, 1)
                        If mozi2 = "s" Then
                            number_okflg = True
                            No_Mojisuu = i + 1 - 1
                        End If
                    End If
                Else
                    If No_Mojisuu2 = -1 Then
                        If mozi = " " Then
                            No_Mojisuu2 = i - 1
                            i = 10000
                        End If
                    End If
                End If

            Next
            If No_Mojisuu <> -1 And No_Mojisuu2 <> -1 Then
                Win8Suu = Mid(os_names, No_Mojisuu, No_Mojisuu2 - No_Mojisuu + 1) & "  "
                Dim Mozisencho = Mid(os_names, No_Mojisuu, 1)
                ' Tokens starting with 8 or 1, and short ones, go to the second list; the two
                ' padding spaces make a token such as 7 long enough for it. Vista, 98, 95, 2000
                ' and Me go through the first list.
                If Len(Win8Suu) >= 5 And Mozisencho <> "8" And Mozisencho <> "1" Then
                    If Mid(Win8Suu, 1, 5).ToLower = "vista" Then
                        Win8Suu = "Vista"
                    ElseIf Mid(Win8Suu, 1, 2).ToLower = "98" Then
                        Win8Suu = "Windows98"
                    ElseIf Mid(Win8Suu, 1, 2).ToLower = "95" Then
                        Win8Suu = "Windows95"
                    ElseIf Mid(Win8Suu, 1, 4).ToLower = "2000" Then
                        Win8Suu = "Windows2000"
                    ElseIf Mid(Win8Suu, 1, 2).ToLower = "me" Then
                        Win8Suu = "WindowsMe"
                    Else
                        Win8Suu = "不明"
                    End If
                ElseIf Len(Win8Suu) >= 3 Then

                    If Mid(Win8Suu, 1, 2).ToLower = "xp" Then
                        Win8Suu = "XP"
                    ElseIf Mid(Win8Suu, 1, 2).ToLower = "11" Then
                        Win8Suu = "Windows11"
                    ElseIf Mid(Win8Suu, 1, 2).ToLower = "10" Then
                        Win8Suu = "Windows10"
                    ElseIf Mid(Win8Suu, 1, 3).ToLower = "8.1" Then
                        Win8Suu = "Windows8.1"
                    ElseIf Mid(Win8Suu, 1, 1).ToLower = "8" Then
                        Win8Suu = "Windows8.0"
                    ElseIf Mid(Win8Suu, 1, 1).ToLower = "7" Then
                        Win8Suu = "Windows7"
                    Else
                        Win8Suu = "不明"
                    End If
                End If
                os_name = Win8Suu
            End If
        End If

        _osName = os_name
        ' This method sets _evenSeconds only to True.
        If os_name = "Windows10" Or os_name = "Windows11" Or os_name = "Windows8.1" Then
            _evenSeconds = True
        End If
        Return os_name
    End Function

    Public Enum ZoomLevel As Integer
        Level0 = 0
        Level1 = 1
        Level2 = 2
        Level3 = 3
    End Enum

    Public Enum SortOrder As Integer
        [Default] = 0
        Alternate = 1
        Extended = 2
    End Enum

    ''' <summary>
    ''' Selects which argument 日付調整追加 reads: Year to Second one slot each, All every slot, Now the
    ''' currentDate; None reaches the Case Else exit.
    ''' </summary>
    Public Enum DateField As Integer
        None = 0
        Year = 1
        Month = 2
        Day = 3
        Hour = 4
        Minute = 5
        Second = 6
        All = 7
        Now = 8
    End Enum
End Class

End Namespace
