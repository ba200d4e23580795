' Scans a folder tree into the shared AppState arrays, reads each folder's and file's creation and
' last-write times, and writes them to a UTF-16 text log that can later be read back to restore
' them. Run drives the scan: search1 and SortFolders fill _folderRecords, search2 and arrange fill
' _fileRecords and each folder's file range, date_get reads times and builds _rows and shortened
' names, and file_ writes the log. ApplyFileTimes, ApplyFolderTimes and SyncStoredTimes write
' flagged times to disk, and CollectMismatches reports what did not take. RestoreFromLog counts a
' log with get_uniqueid, then refills both arrays from their last index down.
Imports System.IO

Namespace App.DateStamp
    Partial Public Class TimestampSync

        ''' <summary>
        ''' Set by search1 to the last filled index of _folderRecords, so the root alone gives 1;
        ''' SortFolders sorts up to this index, and the progress text of the write loops uses it in
        ''' its totals.
        ''' </summary>
        Private nf_fd_count As Integer = 0                   ' Fd 数
        ''' <summary>
        ''' Reset by search2 and raised once per file, so after a scan it is the last filled index
        ''' of _fileRecords, and it stays 0 when no file was found.
        ''' </summary>
        Private nf_fi_count As Integer = 0                   ' Fi 数
        ''' <summary>
        ''' While True, search1 and search2 call a_stop after each item, which holds the scan in
        ''' one-second sleeps until it turns False again.
        ''' </summary>
        Private nf_jj As Boolean = False                     ' 検索一時停止スイッチ
        ''' <summary>
        ''' Set by BeginExit; a_stop checks it on each one-second pass and ends the process when it
        ''' is True.
        ''' </summary>
        Private nf_end1 As Boolean = False                   ' 一時停止中の終了 True
        Private nf_desktop As String                         ' Desktop
        ''' <summary>
        ''' Built by file_open_save as the next free log name and handed on through
        ''' AppState._pendingFile.
        ''' </summary>
        Private nf_file_name_w As String                     ' 日付情報ファイル名
        ''' <summary>
        ''' Opened and closed inside file_, and file_date_file_write writes through it, so that
        ''' method works only while file_ has the writer open.
        ''' </summary>
        Private nf_file_day_q As System.IO.StreamWriter
        ''' <summary>
        ''' Set True as the last step of Run, after the log has been written and the next name
        ''' chosen.
        ''' </summary>
        Private nf_ff As Boolean = False                     ' 検索終了 True
        ''' <summary>
        ''' get_uniqueid fills this and the next field only when the logged root is found beside the
        ''' log instead of where it was recorded. This one holds the log's folder and the next one
        ''' the recorded parent of the root, which RestoreFromLogRelocated replaces with this
        ''' folder.
        ''' </summary>
        Private nf_hukugen_folder_add As String = ""         ' 復元時のフォルダ移動情報追加ルートパス
        Private nf_hukugen_folder_root As String = ""        ' 復元時のフォルダ移動情報変更ルートパス
        ''' <summary>
        ''' Counted by get_uniqueid from the File records of a log; the restore routines size
        ''' _fileRecords with it and then count it down to pick each next slot, last index first.
        ''' </summary>
        Private nf_fi_count2 As Integer = 0                  ' 復元 Fi 数
        ''' <summary>
        ''' Same as the file count above, for Directory records and _folderRecords.
        ''' </summary>
        Private nf_fd_count2 As Integer = 0                  ' 復元 Fd 数
        ''' <summary>
        ''' Record count of the last log read; the restore routines replace it with the folder plus
        ''' file count and stop reading once that many records have been handled.
        ''' </summary>
        Private nf_all As Integer = 0

        ''' <summary>
        ''' Filled by CollectMismatches with the paths whose times on disk differ from the stored
        ''' targets, under headings and an advice text; empty when nothing differs.
        ''' </summary>
        Public DateErrorText As String = ""
        Public HasDateErrors As Boolean = False


        '======================================= 検索 ============================================


        ' ファイル フォルダの検索開始
        Public Sub Run(ByVal f_path As String)
            ' Both arrays are used from index 1, and index 0 stays an empty placeholder; search1
            ' puts the root in _folderRecords(1).
            ReDim AppState._folderRecords(1)
            ReDim AppState._fileRecords(1)
            AppState._itemPause = 0

            ' Pause between stages is twice _stagePause in milliseconds; 50 gives 100 ms.
            Dim wait_time As Integer = AppState._stagePause * 2
            Threading.Thread.Sleep(wait_time)

            ' The stages depend on this order: sorting only reaches indices up to nf_fd_count,
            ' which search1 sets, and fi_fd_section_get must give every folder its depth before
            ' search2 derives file depths from it.
            search1(f_path)                                 ' フォルダ検索（中のフォルダ）
            SortFolders()                                   ' フォルダ並べ替え
            fi_fd_section_get()                             ' フォルダ情報整備

            Threading.Thread.Sleep(wait_time)

            ' search2 walks the folders in sorted order, so the files of one folder land next to
            ' each other, which arrange needs to find each range in a single pass.
            search2()                                       ' ファイル検索
            arrange()

            ' Besides reading times, date_get builds _rows from the ranges that arrange set and
            ' computes the shortened names, so it must come after arrange.
            date_get()                                      ' フォルダ ファイル 情報取得

            Threading.Thread.Sleep(wait_time)

            AppState._standbyStatus = "ファイル検索終了"
            ' The log holds the times on disk before anything in this class writes new ones.
            file_()

            ' Only picks the name for the next log beside the scanned folder; the file itself is
            ' written by a later file_ call.
            file_open_save(f_path)

            nf_ff = True                                    ' 検索終了
        End Sub

        ' フォルダ検索（中のフォルダ）
        ' Fd情報を検索
        '　フォルダ数を求める
        ' Fd_sub （rootの下の 検索）
        Private Sub search1(ByVal folder_name As String)

            AppState._standbyStatus = "フォルダ検索中"
            AppState._statusMessage = ""

            ' The root occupies slot 1 and is the first folder expanded.
            AppState._folderRecords(1)._path = folder_name
            Dim fp As Integer = Path_count(folder_name)

            ' nf_fd_count starts at 1 for the root and grows as subfolders are appended, while n1
            ' tracks the folder being expanded.
            nf_fd_count = 1
            Dim n1 = 1

            Dim folder_name_old As String = folder_name

            Dim k As Integer
            Dim path_work As String

            Dim file_count_sub As Integer = 0
            Dim ii As Integer

            ' Breadth-first walk using _folderRecords itself as the queue. n1 moves forward while
            ' each folder's subfolders are appended at the end, and the loop stops once n1 passes
            ' nf_fd_count.
            Do
                spped_do()

                ' The My Music, My Pictures and My Videos folders under Documents stay as entries
                ' when their parent lists them, but the jump to nw1 skips listing their own
                ' subfolders. The test is an exact string match, so a different case or a trailing
                ' separator does not match.
                path_work = System.Environment.GetFolderPath _
        (System.Environment.SpecialFolder.MyDocuments) & "\My Music"
                If folder_name_old = path_work Then
                    GoTo nw1
                End If

                path_work = System.Environment.GetFolderPath _
        (System.Environment.SpecialFolder.MyDocuments) & "\My Pictures"
                If folder_name_old = path_work Then
                    GoTo nw1
                End If

                path_work = System.Environment.GetFolderPath _
        (System.Environment.SpecialFolder.MyDocuments) & "\My Videos"
                If folder_name_old = path_work Then
                    GoTo nw1
                End If


                k = Path_count(folder_name_old)

                ' New subfolders go after the current last index: with nf_fd_count 4 and three
                ' subfolders, they fill slots 5, 6 and 7.
                Dim st_b1 As Integer = nf_fd_count

                Dim file_add() As String = {}
                ' A folder the user may not open is listed, with nothing collected below it.
                Try
                    ' Lists direct subfolders only; deeper levels are reached when the loop comes
                    ' to each of these entries. Exceptions other than UnauthorizedAccessException
                    ' are not caught here and leave Run.
                    file_add = System.IO.Directory.GetDirectories(folder_name_old)
                Catch ex As UnauthorizedAccessException
                End Try
                file_count_sub = file_add.Length

                nf_fd_count = nf_fd_count + file_count_sub

                ' ReDim Preserve keeps the records already found while the upper bound grows to
                ' the new count.
                ReDim Preserve AppState._folderRecords(nf_fd_count)

                For ii = 0 To file_count_sub - 1

                    AppState._folderRecords(st_b1 + ii + 1)._path = file_add(ii)
                    ' Progress shows + with the folder count so far, followed by the path just
                    ' found.
                    AppState._statusMessage = "+" & nf_fd_count & "  " & file_add(ii)
                    AppState._unusedText = "+" & nf_fd_count
                    AppState._selectedPath = "+" & nf_fd_count

                    spped_do()

                    ' Checked per subfolder, so a pause takes effect within one folder's listing.
                    If nf_jj Then
                        a_stop()
                    End If
                Next

                st_b1 = st_b1 + file_count_sub
nw1:
                ' Example: a root with two subfolders and nothing deeper gives nf_fd_count 3; n1
                ' then visits 2 and 3 and the loop ends at 4.
                n1 = n1 + 1
                If n1 > nf_fd_count Then
                    Exit Do
                Else
                    folder_name_old = AppState._folderRecords(n1)._path
                End If

            Loop
        End Sub

        ' フォルダの個数
        Private Function Path_count(ByVal Path_c As String) As Integer
            ' Counts backslash characters and nothing else: C:\work\photos gives 2 and C:\ gives
            ' 1, so depths start at the root's own count rather than 0, and forward slashes are
            ' not counted.
            Dim n4 As Integer = 0
            Dim n5 As Integer = 1
            Dim n6 As String
            For n3 = n5 To Len(Path_c)
                n6 = Mid(Path_c, n3, 1)
                If n6 = "\" Then
                    n4 = n4 + 1
                End If
            Next n3
            Path_count = n4
        End Function

        ' ファイル検索
        ' Fi を求める
        Private Sub search2()
            AppState._standbyStatus = "ファイル検索中"
            AppState._statusMessage = ""
            ' nf_fi_count is the index of the last file stored, and the progress text uses it too.
            nf_fi_count = 0

            ' nk is the last file index before the current folder, so the array grows to exactly
            ' nk plus this folder's count: after 3 files, a folder with 2 files grows it to upper
            ' bound 5.
            Dim nk As Integer = 0

            Dim n1 = 1

            Dim folder_name As String
            Dim file_add() As String
            Dim folder_name2 As String
            Dim ss As Integer
            Dim n7 As String
            Dim file_ex As String

            ' Files are appended folder by folder in _folderRecords order, so each folder's files
            ' form one consecutive run.
            For n1 = 1 To AppState._folderRecords.Length - 1

                folder_name = AppState._folderRecords(n1)._path

                ' The same Documents folders as in search1; their own files are not listed either.
                folder_name2 = System.Environment.GetFolderPath _
    (System.Environment.SpecialFolder.MyDocuments) & "\My Music"
                If folder_name = folder_name2 Then
                    GoTo NE1
                End If
                folder_name2 = System.Environment.GetFolderPath _
    (System.Environment.SpecialFolder.MyDocuments) & "\My Pictures"
                If folder_name = folder_name2 Then
                    GoTo NE1
                End If

                folder_name2 = System.Environment.GetFolderPath _
    (System.Environment.SpecialFolder.MyDocuments) & "\My Videos"
                If folder_name = folder_name2 Then
                    GoTo NE1
                End If

                Try
                    ' Only files directly in this folder; a folder that may not be read is
                    ' skipped, while other exceptions leave the method.
                    file_add = System.IO.Directory.GetFiles(folder_name)
                Catch ex As UnauthorizedAccessException
                    GoTo NE1
                End Try
                ' Folders without files leave the array as it is, so a scan that finds no file
                ' keeps _fileRecords at upper bound 1 with an empty item 1.
                If file_add.Length = 0 Then
                    GoTo NE1
                End If

                ReDim Preserve AppState._fileRecords(nk + file_add.Length)

                For ss = 0 To file_add.Length - 1

                    n7 = file_add(ss)

                    file_ex = System.IO.Path.GetExtension(n7).ToLower()

                    nf_fi_count = nf_fi_count + 1

                    With AppState._fileRecords(nf_fi_count)
                        ._path = n7
                        ._folderIndex = n1
                        ' Needs fi_fd_section_get to have set the folder depths first.
                        ._depth = AppState._folderRecords(n1)._depth + 1
                        ' The extension keeps its dot and its case, as Path.GetExtension returns
                        ' it.
                        ._extension = System.IO.Path.GetExtension(n7)
                        ._name = System.IO.Path.GetFileName(n7)

                        Try
                            ' Icon associated with the file; any failure leaves a blank 32 by 32
                            ' bitmap, so every file record holds an image.
                            ._icon = _
                              System.Drawing.Icon.ExtractAssociatedIcon(n7).ToBitmap()
                        Catch ex As Exception
                            ._icon = New Bitmap(32, 32)
                        End Try

                        ' In Visual Basic + binds tighter than &, so the two counts are added
                        ' before joining: 4 files after 10 folders show +14.
                        AppState._statusMessage = "+" & nf_fi_count + nf_fd_count & "  " & n1 & "/" & nf_fd_count & "  " & n7
                        AppState._selectedPath = "+" & nf_fi_count + nf_fd_count
                        AppState._unusedText = "+" & nf_fi_count + nf_fd_count

                        spped_do()

                        If nf_jj Then
                            a_stop()
                        End If

                    End With

                Next ss

                ' Recorded after the folder's files so the next ReDim starts from the right size.
                nk = nf_fi_count

NE1:
            Next n1

        End Sub

        ' 各Fd の階層を求める
        Private Sub fi_fd_section_get()
            Dim n1 As Integer
            For n1 = 1 To AppState._folderRecords.Length - 1
                With AppState._folderRecords(n1)
                    ' Depth is the backslash count from Path_count; the name is the last path
                    ' segment, which is empty for a drive root such as C:\.
                    ._depth = Path_count(._path)   ' 階層
                    ._name = System.IO.Path.GetFileName(._path)
                End With
            Next
        End Sub

        ' 一時停止中の待ち
        Private Sub a_stop()
            ' Polls once per second while nf_jj stays True; once BeginExit has been called, End
            ' stops the whole process at once instead of returning to the caller.
            Do
                If nf_end1 Then
                    End
                End If
                Threading.Thread.Sleep(1000)
            Loop While nf_jj
        End Sub

        ' 終了処理の開始
        Public Sub BeginExit()
            ' From here a paused search ends the process in a_stop instead of waiting.
            nf_end1 = True
        End Sub

        ' 速度調整と強制終了の確認
        Private Sub spped_do()
            ' Sleeps _itemPause milliseconds per item when positive, and Run sets it to 0. A
            ' file at _exitFlagPath ends the process after a message.
            If AppState._itemPause > 0 Then
                Threading.Thread.Sleep(AppState._itemPause)
            End If
            ' _isDirty is set before the message box, which blocks until it is closed, and End
            ' then stops the process.
            If File.Exists(AppState._exitFlagPath) Then
                AppState._isDirty = True
                MsgBox("強制終了します")
                End
            End If
        End Sub

        ' フォルダの並べ替え
        Public Sub SortFolders()
            Dim sort_work As AppState.FolderRecord
            Dim n1 As Integer
            Dim n_min As Integer
            Dim path1 As String
            Dim n2 As Integer
            Dim path2 As String

            ' Selection sort on the paths, compared case-insensitively: each position takes the
            ' smallest later path, so every folder comes right before its subfolders. The root is a
            ' prefix of every other path, so it stays at index 1.
            For n1 = 1 To nf_fd_count - 1
                path1 = AppState._folderRecords(n1)._path
                ' n_min stays 0 when no later path is smaller, which leaves position n1 as it is.
                n_min = 0
                For n2 = n1 + 1 To nf_fd_count
                    path2 = AppState._folderRecords(n2)._path
                    ' Both sides are lower-cased, and path1 becomes the smallest path seen so far,
                    ' so each inner pass finds the minimum of positions n1 to nf_fd_count; n
                    ' folders take about n times n over 2 comparisons.
                    If path1.ToLower() > path2.ToLower() Then
                        n_min = n2
                        path1 = path2
                    End If
                Next
                If n_min > 0 Then
                    ' Whole records are swapped, so depth, name and every other field move
                    ' together with the path.
                    sort_work = AppState._folderRecords(n1)
                    AppState._folderRecords(n1) = AppState._folderRecords(n_min)
                    AppState._folderRecords(n_min) = sort_work
                End If

                ' The status text is refreshed only at multiples of 17, so it may lag the sort by
                ' up to 16 positions.
                If n1 Mod 17 = 0 Then
                    AppState._standbyStatus = "Foldaソート中"
                    AppState._statusMessage = "+" & n1 & " / " & nf_fd_count
                    AppState._unusedText = "+" & nf_fd_count
                    AppState._selectedPath = "+" & nf_fd_count
                End If
            Next
        End Sub

        ' 各フォルダに属するファイルの範囲（開始、終了）を求める
        Private Sub arrange()
            ' Stores each folder's file range as _firstFile (first index) and _lastFile (last index).
            ' Example: files 1 to 3 in folder 2 and 4 to 5 in folder 4 give those two folders
            ' ranges 1 to 3 and 4 to 5. Item 0 is the placeholder with _folderIndex 0, so the first
            ' range goes to _folderRecords(0). Folders without files keep 0 and 0.
            Dim oya_sikibetu As Integer = AppState._fileRecords(0)._folderIndex
            ' bgn starts at 0, the placeholder's index, which opens the first run.
            Dim bgn As Integer
            Dim index As Integer
            Dim oya_xyz As Integer
            For index = 0 To AppState._fileRecords.Length - 1
                oya_xyz = AppState._fileRecords(index)._folderIndex
                ' A change of folder index closes the run before it, whose range ends one below
                ' the current index.
                If oya_sikibetu <> oya_xyz Then
                    With AppState._folderRecords(oya_sikibetu)
                        ._firstFile = bgn
                        ._lastFile = index - 1
                    End With
                    oya_sikibetu = oya_xyz
                    bgn = index
                End If
            Next index

            ' The last run has no change after it, so it is closed here with the last file index.
            With AppState._folderRecords(oya_sikibetu)
                ._firstFile = bgn
                ._lastFile = AppState._fileRecords.Length - 1
            End With
        End Sub

        ' 日付  フォルダ + ファイル
        Private Sub date_get()

            Dim n2 As Integer = 1
            Dim sss As Integer
            For n2 = 1 To AppState._folderRecords.Length - 1

                With AppState._folderRecords(n2)
                    ' A folder gone since the scan keeps its default dates and texts.
                    If System.IO.Directory.Exists(._path) Then

                        Dim folder1_1 As DateTime = _
                          System.IO.Directory.GetCreationTime(._path)
                        Dim folder1_2 As DateTime = _
                          System.IO.Directory.GetLastWriteTime(._path)

                        ' date_sa_shori adjusts the local values in place before they are stored,
                        ' so the shown, target and original values all agree.
                        date_sa_shori(folder1_1)
                        date_sa_shori(folder1_2)

                        ._createdAt = folder1_1
                        ._modifiedAt = folder1_2

                        ._createdText = FormatDate(folder1_1)
                        ._modifiedText = FormatDate(folder1_2)

                        ' The original values are what SyncStoredTimes returns to, while
                        ' _createdAt and _modifiedAt may be edited later.
                        ._originalCreatedAt = folder1_1
                        ._originalModifiedAt = folder1_2

                    End If
                End With
            Next

            For sss = 1 To AppState._fileRecords.Length - 1

                With AppState._fileRecords(sss)
                    ' Directory.GetCreationTime and Directory.GetLastWriteTime also accept a file
                    ' path, so these are the file's own times.
                    If System.IO.File.Exists(._path) Then

                        Dim file1_1 As DateTime = _
                          System.IO.Directory.GetCreationTime(._path)
                        Dim file1_2 As DateTime = _
                          System.IO.Directory.GetLastWriteTime(._path)

                        date_sa_shori(file1_1)
                        date_sa_shori(file1_2)

                        ._createdDate = file1_1
                        ._modifiedDate = file1_2

                        ._createdText = FormatDate(file1_1)
                        ._modifiedText = FormatDate(file1_2)

                        ._originalCreatedDate = file1_1
                        ._originalModifiedDate = file1_2

                    End If
                End With

            Next
            ' Rows are built only now, after the ranges from arrange exist.
            shortpath_get()

            ' 長いフォルダ名、ファイル名
            For n2 = 1 To AppState._folderRecords.Length - 1
                subete_shortfile(n2)
            Next
            For sss = 1 To AppState._fileRecords.Length - 1
                mojiretu_shortfile(sss)
            Next
        End Sub

        ' 表示行の並び（フォルダ + その中のファイル）を作る
        Private Sub shortpath_get()

            Dim c_all As Integer
            ' One zero-based slot per folder and per file: 3 folders and 5 files give c_all 7,
            ' slots 0 to 7. An empty item 1 is the placeholder of a scan without files.
            c_all = AppState._fileRecords.Length - 1 + AppState._folderRecords.Length - 1 - 1

            If AppState._fileRecords.Length = 2 Then
                If AppState._fileRecords(1)._path = "" Then
                    c_all = c_all - 1
                End If
            End If


            ' When _loadRestoreFile is set, sort_fi rebuilds the ranges from the file paths; the
            ' restore routines never call arrange.
            If AppState._loadRestoreFile Then
                sort_fi()
            End If

            ' Rows are zero-based, unlike the record arrays, and w is the next free row.
            ReDim AppState._rows(c_all)

            Dim index As Integer
            Dim bgn As Integer
            Dim end_ As Integer
            Dim w As Integer = 0

            ' フォルダの数
            For index = 1 To AppState._folderRecords.Length - 1

                ' A folder row has _isFolder True and the folder index in _folderIndex. Its files
                ' follow, each with _isFolder False and the file index in _fileIndex.
                AppState._rows(w)._isFolder = True
                AppState._rows(w)._folderIndex = index

                bgn = AppState._folderRecords(index)._firstFile
                end_ = AppState._folderRecords(index)._lastFile
                w = w + 1

                ' The Then branch is empty, so a folder with range 0 to 0 gets its own row and no
                ' file rows. Example: folder 1 with files 1 and 2 and folder 2 with none give rows
                ' folder 1, file 1, file 2, folder 2.
                If bgn > 0 And end_ > 0 Then Else GoTo NE2

                ' ファイルの数
                Dim i As Integer
                For i = bgn To end_
                    With AppState._fileRecords(i)
                        AppState._rows(w)._isFolder = False
                        AppState._rows(w)._fileIndex = i

                        w = w + 1
                    End With
                Next i

NE2:
            Next index

        End Sub

        ' ファイル名が長い場合用の 短くした文字列 を作る（表示用）
        Private Sub mojiretu_shortfile(ByVal index As Integer)

            ' The allowed width is the drawn width of this 14-character reference text at 13.3
            ' points in _fontName; each of the three forms below must fit within it.
            Dim mojiretu As String = "あいうえおかきくけこさしすせ"

            Dim bitmap_work As Bitmap
            Dim hanni As String
            Dim font_work As Font
            Dim graphics_work As Graphics
            Dim font1 As Single
            Dim font2 As Single
            Dim mojiretu_work As String

            Dim filename_kakutyosi As String = ""
            font_work = New Font(AppState._fontName, 13.3)
            ' The small bitmap only supplies a Graphics object for MeasureString; nothing is drawn
            ' on it.
            bitmap_work = New Bitmap(10, 10)
            graphics_work = Graphics.FromImage(bitmap_work)

            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._fileRecords(index)._name
            ' hanni is the extension with its dot, added back after each cut name.
            hanni = System.IO.Path.GetExtension(AppState._fileRecords(index)._path)

            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width


            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._fileRecords(index)._name
            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width
            ' _middleCutName keeps the last three characters of the base name plus the extension, and
            ' drops characters before them until it fits. Example: abcdefghij.txt may become
            ' abcd～hij.txt. If no cut fits, the text stays empty.
            If font2 > font1 Then
                mojiretu_work = System.IO.Path.GetFileNameWithoutExtension(AppState._fileRecords(index)._path)
                ' a1 is all but the last three characters of the base name and a2 is those three,
                ' so the cut keeps the end of the name visible.
                Dim a1 As String = Mid(mojiretu_work, 1, Len(mojiretu_work) - 3)
                Dim a2 As String = Mid(mojiretu_work, Len(mojiretu_work) - 2, 3)
                Dim r1 As String
                ' Tries the longest prefix first and drops one character per pass, so the first
                ' fit is the longest one.
                For k = Len(a1) To 1 Step -1
                    r1 = Mid(a1, 1, k) & "～" & a2 & hanni

                    font2 = graphics_work.MeasureString(r1, font_work).Width

                    If font2 <= font1 Then
                        filename_kakutyosi = (r1)
                        ' Setting k to 0 ends the For after this pass, because the next value is
                        ' below 1.
                        k = 0
                    End If
                Next
            Else
                ' When the whole name fits, the full name with its extension is used.
                filename_kakutyosi = (mojiretu_work)
            End If

            AppState._fileRecords(index)._middleCutName = filename_kakutyosi


            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._fileRecords(index)._name
            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width
            ' _frontName keeps only the front of the base name, then ～ and the extension. If no
            ' cut fits, the _middleCutName text is kept.
            If font2 > font1 Then
                mojiretu_work = System.IO.Path.GetFileNameWithoutExtension(AppState._fileRecords(index)._path)
                Dim r1 As String
                ' The same longest-first search as above, keeping only the front of the base name.
                For ii2 = Len(mojiretu_work) To 1 Step -1
                    r1 = Mid(mojiretu_work, 1, ii2) & "～" & hanni

                    font2 = graphics_work.MeasureString(r1, font_work).Width

                    If font2 <= font1 Then
                        filename_kakutyosi = (r1)
                        ii2 = 0
                    End If
                Next
            Else
                filename_kakutyosi = (mojiretu_work)
            End If


            AppState._fileRecords(index)._frontName = filename_kakutyosi

            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._fileRecords(index)._name

            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width

            Dim f As Single

            ' _fontSize is the largest size, stepping down from 13.3 by 0.25 to 1.05, at which the
            ' whole name fits. It is -1 when the name already fits, and unchanged when no size
            ' fits.
            If font2 > font1 Then
                f = 13.3
                Do
                    font2 = graphics_work.MeasureString(mojiretu_work, _
      New Font(AppState._fontName, f)).Width

                    If font2 <= font1 Then
                        AppState._fileRecords(index)._fontSize = f
                        ' Setting f to 0, followed by the step of 0.25, makes the Loop Until
                        ' condition true, so the search ends at the first size that fits.
                        f = 0
                    End If

                    f = f - 0.25
                Loop Until f < 1
            Else
                AppState._fileRecords(index)._fontSize = -1
            End If


        End Sub

        ' フォルダ名が長い場合用の 短くした文字列 を作る（表示用）
        Private Sub subete_shortfile(ByVal index As Integer)

            ' Folder names are measured against a longer reference text at 12 points.
            ' _middleCutName, _frontName and _fontSize mirror the three file forms, without an
            ' extension.
            Dim mojiretu As String = "あいうえおかきくけこさしすせそた0"
            Dim bitmap_work As Bitmap
            Dim font_work As Font
            Dim graphics_work As Graphics
            Dim font1 As Single
            Dim font2 As Single
            Dim mojiretu_work As String

            Dim filename_kakutyosi As String = ""
            font_work = New Font(AppState._fontName, 12.0)
            bitmap_work = New Bitmap(10, 10)
            graphics_work = Graphics.FromImage(bitmap_work)

            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._folderRecords(index)._name

            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width


            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._folderRecords(index)._name
            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width
            If font2 > font1 Then
                ' Folder names come from the last segment of the path and carry no extension, so
                ' the cut joins the prefix, ～ and the last three characters only.
                mojiretu_work = System.IO.Path.GetFileName(AppState._folderRecords(index)._path)
                Dim a1 As String = Mid(mojiretu_work, 1, Len(mojiretu_work) - 3)

                Dim a2 As String = Mid(mojiretu_work, Len(mojiretu_work) - 2, 3)
                Dim r1 As String
                For k = Len(a1) To 1 Step -1
                    r1 = Mid(a1, 1, k) & "～" & a2

                    font2 = graphics_work.MeasureString(r1, font_work).Width

                    If font2 <= font1 Then
                        filename_kakutyosi = (r1)
                        k = 0
                    End If
                Next
            Else
                filename_kakutyosi = (mojiretu_work)
            End If

            AppState._folderRecords(index)._middleCutName = filename_kakutyosi


            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._folderRecords(index)._name
            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width
            If font2 > font1 Then
                mojiretu_work = System.IO.Path.GetFileName(AppState._folderRecords(index)._path)
                Dim r1 As String
                For ii2 = Len(mojiretu_work) To 1 Step -1
                    ' Front form: the longest prefix followed by ～ that fits the reference width.
                    r1 = Mid(mojiretu_work, 1, ii2) & "～"

                    font2 = graphics_work.MeasureString(r1, font_work).Width

                    If font2 <= font1 Then
                        filename_kakutyosi = (r1)
                        ii2 = 0
                    End If
                Next
            Else
                filename_kakutyosi = (mojiretu_work)
            End If


            AppState._folderRecords(index)._frontName = filename_kakutyosi

            font1 = graphics_work.MeasureString(mojiretu, font_work).Width


            mojiretu_work = AppState._folderRecords(index)._name

            font2 = graphics_work.MeasureString(mojiretu_work, font_work).Width

            Dim f As Single

            If font2 > font1 Then
                ' Trial sizes start at 13.3 although the reference width was measured at 12
                ' points, so a long name may only fit at a size below 12.
                f = 13.3
                Do
                    font2 = graphics_work.MeasureString(mojiretu_work, _
      New Font(AppState._fontName, f)).Width

                    If font2 <= font1 Then
                        AppState._folderRecords(index)._fontSize = f
                        f = 0
                    End If

                    f = f - 0.25
                Loop Until f < 1
            Else
                AppState._folderRecords(index)._fontSize = -1
            End If

        End Sub

#Region "日付処理"

        ' 日付書式
        Public Function FormatDate(ByVal z As Date) As String

            Dim nit As String
            Dim sr As String
            Dim d As String

            Dim h As String
            Dim mi As String
            Dim s As String

            ' Each part is zero-padded by taking the right-hand characters of the padded text:
            ' month 3 becomes 03 and year 5 becomes 0005.
            sr = Right("0000" & CStr(z.Year), 4)
            d = Right("0000" & CStr(z.Month), 2)
            nit = Right("0000" & CStr(z.Day), 2)
            h = Right("0000" & CStr(z.Hour), 2)
            mi = Right("0000" & CStr(z.Minute), 2)
            s = Right("0000" & CStr(z.Second), 2)

            Dim yobi As String
            Dim week As String

            ' Weekday counts from Sunday as 1, and WeekdayName turns that number into the
            ' abbreviated day name of the current culture.
            yobi = Weekday(z, FirstDayOfWeek.Sunday)

            week = WeekdayName(yobi, True, FirstDayOfWeek.Sunday)

            Dim hz As String

            ' Result shape: yyyy/MM/dd, the day name in parentheses, a space, then HH:mm:ss in
            ' 24-hour time.
            hz = sr & "/" & d & "/" & nit & "(" & week & ") " & h & ":" & mi & ":" & s

            FormatDate = hz
        End Function

#End Region

        ' 日付情報ファイル名を決める
        Private Sub file_open_save(ByVal f_path As String)

            ' desktop1 is the last segment of the scanned folder and pp1 its parent, so the log
            ' name goes beside the folder, not inside it.
            Dim desktop1 As String = Path.GetFileName(f_path)
            Dim pp1 As String
            pp1 = Path.GetDirectoryName(f_path)

            nf_desktop = System.Environment.GetFolderPath _
        (System.Environment.SpecialFolder.Desktop)
            nf_file_name_w = nf_desktop & "\" & "日時情報.dat"

            nf_file_name_w = pp1 & "\" & "日時情報_" & desktop1 & ".dat"
            Dim now1 = Now
            ' If the plain name is taken, the date is added; if that is taken too, the name gets
            ' date and time with full-width colons, since an ASCII colon is not allowed in Windows
            ' file names, and the loop waits one second between tries until a free name appears.
            If File.Exists(nf_file_name_w) Then
                Dim npt As String = Format(now1, "yyyy-MM-dd")
                nf_file_name_w = pp1 & "\" & "日時情報_" & desktop1 & " " & npt & ".dat"
                Do
                    If File.Exists(nf_file_name_w) Then
                        Threading.Thread.Sleep(1000)
                        now1 = Now
                        npt = Format(now1, "yyyy-MM-dd HH：mm：ss")
                        nf_file_name_w = pp1 & "\" & "日時情報_" & desktop1 & " " & npt & ".dat"
                    Else
                        Exit Do
                    End If

                Loop


            End If
            ' Only the name is published here; no file is created.
            AppState._pendingFile = nf_file_name_w

        End Sub

        ' 日付書換後の確認と、次の日付情報ファイル
        Public Sub SaveRestoreFile()
            ' After an apply, as at the end of RestoreFromLog: the failures are collected, a fresh
            ' log of the times now on disk is written, and the next restore-file name is picked
            ' beside the root folder.
            CollectMismatches()
            file_()
            file_open_save(AppState._folderRecords(1)._path)
        End Sub

        ' ファイル オープン、クローズ
        Private Sub file_()

            ' DoEvents lets the window process pending messages before the long write starts.
            Application.DoEvents()

            ' The previous log at _originalTimesPath is removed and a new one opened with append
            ' False in UTF-16, the encoding the readers use.
            If File.Exists(AppState._originalTimesPath) Then
                File.Delete(AppState._originalTimesPath)
            End If
            Directory.CreateDirectory(AppState._dataFolder)
            nf_file_day_q = My.Computer.FileSystem.OpenTextFileWriter(AppState._originalTimesPath, False, System.Text.Encoding.Unicode)  ' open

            Dim gg As Integer
            Dim file_path As String
            Dim fi_fileinfo As System.IO.FileInfo
            Dim LastAccessTime1 As DateTime
            Dim LastWriteTime1 As DateTime
            Dim CreationTime1 As DateTime


            Dim zs As Integer
            Dim zp As String
            Dim fo_fileinfo As System.IO.FileInfo
            Dim LastAccessTime2 As DateTime
            Dim LastWriteTime2 As DateTime
            Dim CreationTime2 As DateTime

            ' Files go first, from the last index down, then folders the same way. The restore
            ' routines fill their arrays from the last index down as records arrive, so each item
            ' comes back to its old slot. Placeholder slots fail the Exists checks and write
            ' nothing.
            For gg = AppState._fileRecords.Length - 1 To 0 Step -1
                file_path = AppState._fileRecords(gg)._path

                If System.IO.File.Exists(file_path) Then

                    fi_fileinfo = New System.IO.FileInfo(file_path)
                    LastWriteTime1 = fi_fileinfo.LastWriteTime
                    CreationTime1 = fi_fileinfo.CreationTime
                    LastAccessTime1 = fi_fileinfo.LastAccessTime

                    ' Progress counts up from 0: with nf_fi_count 5, the file at index 5 shows 0
                    ' and the file at index 1 shows 4; nf_fd_count * 0 adds nothing.
                    AppState._statusMessage = CStr(nf_fd_count * 0 + nf_fi_count - gg) & "/" & CStr(nf_fd_count + nf_fi_count) _
                      & "  " & file_path
                    AppState._selectedPath = "-" & CStr(nf_fd_count * 0 + nf_fi_count - gg)
                    AppState._unusedText = CStr(nf_fd_count * 0 + nf_fi_count - gg) & "/" & CStr(nf_fd_count + nf_fi_count)
                    file_date_file_write(file_path, CreationTime1, LastWriteTime1, LastAccessTime1, False)

                End If

            Next gg
            For zs = AppState._folderRecords.Length - 1 To 0 Step -1

                zp = AppState._folderRecords(zs)._path
                If System.IO.Directory.Exists(zp) Then

                    fo_fileinfo = New System.IO.FileInfo(zp)
                    LastWriteTime2 = fo_fileinfo.LastWriteTime

                    CreationTime2 = fo_fileinfo.CreationTime
                    LastAccessTime2 = fo_fileinfo.LastAccessTime

                    AppState._statusMessage = CStr(nf_fd_count + nf_fi_count - zs) & "/" & CStr(nf_fd_count + nf_fi_count) _
                      & "  " & zp
                    AppState._selectedPath = "-" & CStr(nf_fd_count + nf_fi_count - zs)
                    AppState._unusedText = CStr(nf_fd_count + nf_fi_count - zs) & "/" & CStr(nf_fd_count + nf_fi_count)

                    file_date_file_write(zp, CreationTime2, LastWriteTime2, _
                      LastAccessTime2, True)

                End If

            Next zs

            ' END closes the record list; get_uniqueid and the restore routines stop reading at
            ' it.
            nf_file_day_q.WriteLine("END")
            nf_file_day_q.Close()

        End Sub

        ' 日付情報ファイルを書く
        Private Sub file_date_file_write(ByVal p As String, _
      ByVal CreationTime As Date, _
      ByVal LastWriteTime As Date, _
      ByVal LastAccessTime As Date, _
      ByVal th As Boolean)

            Dim l1 As String = ""

            If th Then
                l1 = "Directory"
            Else
                l1 = "File"
            End If
            ' Each record is five lines in this order: File or Directory, the path, then creation,
            ' last-write and last-access times from file_date. The readers depend on this exact
            ' layout.
            nf_file_day_q.WriteLine(l1)

            nf_file_day_q.WriteLine(p)

            l1 = file_date(CreationTime)
            nf_file_day_q.WriteLine(l1)

            l1 = file_date(LastWriteTime)
            nf_file_day_q.WriteLine(l1)

            l1 = file_date(LastAccessTime)
            nf_file_day_q.WriteLine(l1)

        End Sub

        ' 日付を記録用の文字列にする
        Private Function file_date(ByVal bikisuD As Date) As String
            Dim nitiji, jikan, hun, byouz As Integer
            Dim kiroku_moji As String
            Dim nen As Integer
            Dim getu As Integer
            nen = bikisuD.Year
            getu = bikisuD.Month
            nitiji = bikisuD.Day
            jikan = bikisuD.Hour
            hun = bikisuD.Minute
            byouz = bikisuD.Second
            kiroku_moji = ""
            ' Fractions of a second are dropped, so a time read back from the log can differ from
            ' the disk by less than one second.
            kiroku_moji = kiroku_moji & Right("0000" & CStr(nen), 4) & "/"        ' 年
            kiroku_moji = kiroku_moji & Right("00" & CStr(getu), 2) & "/"         ' 月
            kiroku_moji = kiroku_moji & Right("00" & CStr(nitiji), 2) & " "       ' 日
            kiroku_moji = kiroku_moji & Right("00" & CStr(jikan), 2) & ":"        ' 時
            kiroku_moji = kiroku_moji & Right("00" & CStr(hun), 2) & ":"          ' 分
            kiroku_moji = kiroku_moji & Right("00" & CStr(byouz), 2)              ' 秒
            file_date = kiroku_moji

        End Function

        ' 元の日付に戻す
        Public Sub SyncStoredTimes()
            Dim n3 As Integer
            Dim n4 As Integer
            ' Every item gets its original times back in memory; only flagged items are then
            ' written to disk before the flags are cleared, so an unchanged item is not touched.
            ' Slot 0 is included, and SetFileTime returns at once for its empty path.
            For n3 = AppState._fileRecords.Length - 1 To 0 Step -1
                With AppState._fileRecords(n3)
                    ._modifiedDate = ._originalModifiedDate
                    ._modifiedText = FormatDate(._modifiedDate)
                    ._createdDate = ._originalCreatedDate
                    ._createdText = FormatDate(._createdDate)
                    ' For files, _createdChanged selects creation time and _modifiedChanged last-write time.
                    ' For folders, _createdChanged selects creation and _modifiedChanged last-write time.
                    If ._modifiedChanged Or ._createdChanged Then
                        SetFileTime(n3)
                    End If
                    ._modifiedChanged = False
                    ._createdChanged = False
                End With
            Next

            ' Folders follow the files under the same rule, so afterwards no change is pending in
            ' either array.
            For n4 = AppState._folderRecords.Length - 1 To 0 Step -1
                With AppState._folderRecords(n4)
                    ._modifiedAt = ._originalModifiedAt
                    ._modifiedText = FormatDate(._modifiedAt)
                    ._createdAt = ._originalCreatedAt
                    ._createdText = FormatDate(._createdAt)
                    If ._modifiedChanged Or ._createdChanged Then
                        SetFolderTime(n4)
                    End If
                    ._modifiedChanged = False
                    ._createdChanged = False
                End With
            Next
        End Sub

        ' ファイルの日付書換
        Public Sub ApplyFileTimes()
            AppState._standbyStatus = "ファイル日付書換中"

            ' Walks from the last index down and writes only flagged files that still exist; the
            ' flags stay set, so a second apply writes the same times again.
            For n4 As Integer = AppState._fileRecords.Length - 1 To 0 Step -1
                With AppState._fileRecords(n4)
                    If File.Exists(._path) Then
                        If ._modifiedChanged Or ._createdChanged Then
                            SetFileTime(n4)
                        End If
                    End If
                End With

                ' Progress counts from the end: with nf_fi_count 5, index 5 shows 0 and index 0
                ' shows 5.
                AppState._statusMessage = CStr(nf_fi_count - n4) & "/" & CStr(nf_fd_count + nf_fi_count) & "  " & AppState._fileRecords(n4)._path
                AppState._selectedPath = "-" & CStr(nf_fd_count * 0 + nf_fi_count - n4)
                AppState._unusedText = CStr(nf_fd_count * 0 + nf_fi_count - n4) & "/" & CStr(nf_fd_count + nf_fi_count)
            Next
        End Sub

        ' フォルダの日付書換
        Public Sub ApplyFolderTimes()
            AppState._standbyStatus = "フォルダ日付書換中"

            ' The same walk for folders; the status number continues from the file total, so the
            ' last folder shows nf_fi_count.
            For n5 As Integer = AppState._folderRecords.Length - 1 To 0 Step -1
                With AppState._folderRecords(n5)
                    If System.IO.Directory.Exists(._path) Then
                        If ._modifiedChanged Or ._createdChanged Then
                            SetFolderTime(n5)
                        End If
                    End If
                End With

                AppState._statusMessage = CStr(nf_fd_count + nf_fi_count - n5) & "/" & CStr(nf_fd_count + nf_fi_count) & "  " & AppState._folderRecords(n5)._path
                AppState._selectedPath = "-" & CStr(nf_fd_count * 0 + nf_fi_count - n5)
                AppState._unusedText = CStr(nf_fd_count * 0 + nf_fi_count - n5) & "/" & _
                  CStr(nf_fd_count + nf_fi_count)
            Next
        End Sub

        ''' <summary>
        ''' Writes the stored creation and last-write times of file n2, each only when its change
        ''' flag and the matching optional argument are both True. On any exception it sleeps 100 ms
        ''' and starts again at NE; k1 allows five retries, six attempts in all, after which the
        ''' method ends without raising, and CollectMismatches later lists the file.
        ''' </summary>
        Public Sub SetFileTime(ByVal n2 As Integer, Optional ByVal writeCreated As Boolean = True, Optional ByVal writeModified As Boolean = True)
            Dim k1 As Integer = 0
            Dim f_path As String

            With AppState._fileRecords(n2)
NE:
                f_path = ._path

                ' The empty Then branch means a missing file just returns.
                If File.Exists(f_path) Then

                Else
                    Exit Sub
                End If

                Dim fi_fileinfo As New System.IO.FileInfo(f_path)

                Try
                    ' 読み取り専用チェック
                    If fi_fileinfo.IsReadOnly Then

                        ' 読み取り専用解除
                        fi_fileinfo.IsReadOnly = False

                        ' A failed write still gets read-only back before the retry.
                        Try
                            If ._createdChanged And writeCreated Then
                                fi_fileinfo.CreationTime = ._createdDate
                            End If
                            If ._modifiedChanged And writeModified Then
                                fi_fileinfo.LastWriteTime = ._modifiedDate
                            End If
                        Finally
                            ' 読み取り専用
                            fi_fileinfo.IsReadOnly = True
                        End Try
                    Else

                        If ._createdChanged And writeCreated Then
                            fi_fileinfo.CreationTime = ._createdDate
                        End If
                        If ._modifiedChanged And writeModified Then
                            fi_fileinfo.LastWriteTime = ._modifiedDate
                        End If
                    End If
                Catch ex As Exception

                    Threading.Thread.Sleep(100)

                    k1 = k1 + 1
                    If k1 <= 5 Then
                        GoTo NE
                    End If

                End Try

            End With
        End Sub

        ''' <summary>
        ''' Folder counterpart of SetFileTime with the same flags, options and retry count, but
        ''' without read-only handling.
        ''' </summary>
        Public Sub SetFolderTime(ByVal n2 As Integer, Optional ByVal writeCreated As Boolean = True, Optional ByVal writeModified As Boolean = True)
            Dim k1 As Integer = 0
            Dim f_path As String

' NE sits outside the With, so each retry reads the path from the record again.
NE:
            With AppState._folderRecords(n2)

                f_path = ._path

                If System.IO.Directory.Exists(f_path) Then

                Else
                    Exit Sub
                End If

                Dim fi_fileinfo As New System.IO.DirectoryInfo(f_path)

                Try
                    If ._createdChanged And writeCreated Then
                        fi_fileinfo.CreationTime = ._createdAt

                    End If
                    If ._modifiedChanged And writeModified Then
                        fi_fileinfo.LastWriteTime = ._modifiedAt
                    End If

                Catch ex As Exception

                    Threading.Thread.Sleep(100)

                    k1 = k1 + 1
                    If k1 <= 5 Then
                        GoTo NE
                    End If

                End Try

            End With
        End Sub

        '===========================================================================================================================

        ' 日付情報ファイルを読み、件数と移動前後のフォルダを求める
        Private Sub get_uniqueid(ByVal fx As Object)
            ' Reads a log once to count records and find the logged root. jj counts complete
            ' records, each early end takes one off, and the result becomes nf_all.
            Dim jj As Integer

            Dim file_ue_name_work As String
            Dim read_line As String
            Dim read_line1 As String
            Dim read_line2 As String
            Dim read_line3 As String
            Dim read_line4 As String

            ' The log is read as UTF-16, the encoding file_ writes.
            Dim file_read As System.IO.StreamReader = _
                My.Computer.FileSystem.OpenTextFileReader(fx, System.Text.Encoding.Unicode)

            jj = 0

            nf_fi_count2 = 0
            nf_fd_count2 = 0
            file_ue_name_work = ""

            nf_hukugen_folder_add = ""
            nf_hukugen_folder_root = ""

            Do
                Try
                    read_line = file_read.ReadLine()  ' File/Directory
                Catch ex As Exception
                    Exit Do
                End Try
                ' In Visual Basic a string equals Nothing when it is Nothing or empty, so both the
                ' end of the stream and an empty line stop the count.
                If read_line = Nothing Then
                    jj = jj - 1
                    Exit Do
                End If

                If read_line = "END" Then
                    Exit Do

                Else

                    ' path
                    ' time 1
                    ' time 2
                    ' time 3
                    Try
                        ' The four lines after the kind are the path and three times; a record cut
                        ' short lowers jj and ends the count.
                        read_line1 = file_read.ReadLine()
                        read_line2 = file_read.ReadLine()
                        read_line3 = file_read.ReadLine()
                        read_line4 = file_read.ReadLine()

                    Catch ex As Exception
                        Exit Do
                    End Try


                    If read_line1 = Nothing Then
                        jj = jj - 1
                        Exit Do
                    End If


                    If read_line2 = Nothing Then
                        jj = jj - 1
                        Exit Do
                    End If
                    If read_line3 = Nothing Then
                        jj = jj - 1
                        Exit Do
                    End If

                    If read_line4 = Nothing Then
                        jj = jj - 1
                        Exit Do
                    End If

                    ' Folders are written after files and from the last index down, so the last
                    ' Directory record read is slot 1, the scanned root, whose path
                    ' file_ue_name_work keeps.
                    If read_line = "Directory" Then
                        nf_fd_count2 = nf_fd_count2 + 1
                        file_ue_name_work = read_line1
                    ElseIf read_line = "File" Then
                        nf_fi_count2 = nf_fi_count2 + 1
                    End If

                    jj = jj + 1

                End If

            Loop

            file_read.Close()
            nf_all = jj

            If file_ue_name_work <> "" Then
                ' 情報ファイルとデータのフォルダ のマッチング
                If Len(fx) >= 3 And Len(file_ue_name_work) >= 3 AndAlso Mid(fx, 1, 1) <> Mid(file_ue_name_work, 1, 1) Then
                    ' ドライブが違う場合は移動先を調べる
                ElseIf System.IO.Directory.Exists(file_ue_name_work) Then
                    GoTo NE
                End If

                Dim sss As String

                ' Candidate is the log's folder plus the root's last segment. Example: a log in
                ' D:\backup and root C:\work\photos give D:\backup\photos; if that exists, C:\work
                ' will be replaced by D:\backup.
                sss = System.IO.Path.GetDirectoryName(fx)
                Dim zzz2 As String
                zzz2 = System.IO.Path.GetFileName(file_ue_name_work)
                sss = sss & "\" & zzz2

                If System.IO.Directory.Exists(sss) Then  ' sss 情報ファイルの横に移動したフォルダがある場合
                    nf_hukugen_folder_add = System.IO.Path.GetDirectoryName(fx)
                    nf_hukugen_folder_root = System.IO.Path.GetDirectoryName(file_ue_name_work)
                End If
            End If
NE:
        End Sub

        ' 復元
        Public Sub RestoreFromLog(ByVal hukugen_tyuui_path As Object)
            ' hukugen_tyuui_path is the log file, passed as Object and compared with the read
            ' paths as text.
            If Not File.Exists(hukugen_tyuui_path) Then
                Exit Sub
            End If

            get_uniqueid(hukugen_tyuui_path)
            ' nf_all becomes the sum of folder and file records, so records of other kinds do not
            ' count toward the stop.
            nf_all = nf_fd_count2 + nf_fi_count2

            ' When a relocation was found, the other routine does the whole restore and this one
            ' ends here.
            If nf_hukugen_folder_root <> "" And nf_hukugen_folder_add <> "" Then
                RestoreFromLogRelocated(hukugen_tyuui_path)
                Exit Sub
            End If

            AppState._standbyStatus = "日付復元中"
            AppState._statusMessage = ""

            Dim Date_file_write3 As DateTime
            Dim date_1_9_2 As String
            Dim Year_file_write2 As DateTime
            Dim date_1_7_2 As String
            Dim Date_file_write1 As DateTime
            Dim date_1_8_2 As String
            Dim j1 As Integer
            Dim NF_hdd_data_yomikomi As Boolean = False
            Dim file_ue_name As String
            Dim hanni_ok As Boolean
            Dim msg As String

            Dim file_read As System.IO.StreamReader = _
                My.Computer.FileSystem.OpenTextFileReader(hukugen_tyuui_path, System.Text.Encoding.Unicode)

            j1 = 0

            ' 初期設定
            ReDim AppState._folderRecords(nf_fd_count2)
            ReDim AppState._fileRecords(nf_fi_count2)

            Do
                msg = ""
                hanni_ok = False
                file_ue_name = ""


                Try
                    msg = file_read.ReadLine()  ' File /Directory
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try

                ' Any kind other than File is read as a folder record.
                If msg = "END" Then
                    GoTo line_end

                ElseIf msg = "File" Then
                    hanni_ok = False
                Else
                    hanni_ok = True
                End If
                Try
                    file_ue_name = file_read.ReadLine() ' path
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try


                Try
                    date_1_7_2 = file_read.ReadLine() ' 作成日時
                    date_1_8_2 = file_read.ReadLine() ' 更新日時
                    date_1_9_2 = file_read.ReadLine() ' アクセス日時
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try

                ' A time that CDate cannot read falls back to the fixed value given here.
                Try
                    Year_file_write2 = hiduke_sansya(date_1_7_2)
                Catch ex As Exception
                    Year_file_write2 = hiduke_sansya("2016/01/01 00:00:00")
                End Try

                Try
                    Date_file_write1 = hiduke_sansya(date_1_8_2)
                Catch ex As Exception
                    Date_file_write1 = hiduke_sansya("2016/01/01 00:00:00")
                End Try

                Try
                    Date_file_write3 = hiduke_sansya(date_1_9_2)
                Catch ex As Exception
                    Date_file_write3 = hiduke_sansya("2016/01/01 00:00:00")
                End Try


                ' A record for the log file itself is skipped without taking a slot or advancing
                ' progress.
                If hukugen_tyuui_path = file_ue_name Then
                    Continue Do
                End If


                If hanni_ok = False Then
                    With AppState._fileRecords(nf_fi_count2)
                        ' The times on disk now become the originals, so SyncStoredTimes can put
                        ' them back, while the logged times become the targets with both flags set
                        ' for the next apply.
                        If System.IO.File.Exists(file_ue_name) Then
                            Dim fc As Date = System.IO.File.GetCreationTime(file_ue_name)
                            Dim fw As Date = System.IO.File.GetLastWriteTime(file_ue_name)
                            date_sa_shori(fc)
                            date_sa_shori(fw)
                            ._originalCreatedDate = fc
                            ._originalModifiedDate = fw
                        End If

                        ._createdDate = Year_file_write2
                        ._createdText = FormatDate(Year_file_write2)

                        ._modifiedDate = Date_file_write1
                        ._modifiedText = FormatDate(Date_file_write1)

                        ._createdChanged = True
                        ._modifiedChanged = True

                        ._path = file_ue_name
                        ._name = System.IO.Path.GetFileName(file_ue_name)
                        ' Called after _path and _name are set, since the shortened names are made
                        ' from them.
                        mojiretu_shortfile(nf_fi_count2)
                        Try
                            ._icon = _
                      System.Drawing.Icon.ExtractAssociatedIcon(file_ue_name).ToBitmap()
                        Catch ex As Exception
                            ._icon = New Bitmap(32, 32)
                        End Try

                        ' Slots fill from the highest index down, matching the order in which
                        ' file_ wrote them.
                        nf_fi_count2 = nf_fi_count2 - 1
                    End With
                Else

                    With AppState._folderRecords(nf_fd_count2)
                        If System.IO.Directory.Exists(file_ue_name) Then
                            Dim fc As Date = System.IO.Directory.GetCreationTime(file_ue_name)
                            Dim fw As Date = System.IO.Directory.GetLastWriteTime(file_ue_name)
                            date_sa_shori(fc)
                            date_sa_shori(fw)
                            ._originalCreatedAt = fc
                            ._originalModifiedAt = fw
                        End If

                        ._createdAt = Year_file_write2
                        ._createdText = FormatDate(Year_file_write2)

                        ._modifiedAt = Date_file_write1
                        ._modifiedText = FormatDate(Date_file_write1)

                        ._createdChanged = True
                        ._modifiedChanged = True

                        ._path = file_ue_name
                        ._name = System.IO.Path.GetFileName(file_ue_name)

                        subete_shortfile(nf_fd_count2)

                        nf_fd_count2 = nf_fd_count2 - 1
                    End With
                End If


                j1 = j1 + 1
                AppState._statusMessage = "復元中  " & CStr(j1) & "/" & CStr(nf_all) & "  " & file_ue_name
                AppState._selectedPath = "-" & CStr(j1)
                AppState._unusedText = CStr(j1) & "/" & CStr(nf_all)

                ' Stops after nf_all records even when END has not been read.
                If nf_all <= j1 Then
                    Exit Do
                End If
            Loop

line_end:
            file_read.Close()
            ' Rows are rebuilt from the restored arrays, and the file ranges come from sort_fi
            ' when _loadRestoreFile is set.
            shortpath_get()

            ' A read failure leaves partly filled arrays, so after the message the process ends.
            If NF_hdd_data_yomikomi Then
                AppState._isChecked = True
                AppState._isDirty = True
                MsgBox("復元データの読み込みの途中で失敗しました")
                End
            End If


            ' A new log of the times now on disk is written before any restored time is applied,
            ' and the next name is picked beside slot 1, the restored root.
            file_()

            Dim h As String = AppState._folderRecords(1)._path
            file_open_save(h)

            AppState._standbyStatus = "日付復元終了"
            AppState._statusMessage = ""

        End Sub

        ' 復元
        '　フォルダが移動していた場合の復元
        Public Sub RestoreFromLogRelocated(ByVal hukugen_tyuui_path As Object)
            If Not File.Exists(hukugen_tyuui_path) Then
                Exit Sub
            End If

            ' Counting the log again also sets the old root parent and its replacement used below.
            get_uniqueid(hukugen_tyuui_path)
            nf_all = nf_fd_count2 + nf_fi_count2

            AppState._standbyStatus = "日付復元中"
            AppState._statusMessage = ""

            Dim Date_file_write3 As DateTime
            Dim date_1_9_2 As String
            Dim Year_file_write2 As DateTime
            Dim date_1_7_2 As String
            Dim Date_file_write1 As DateTime
            Dim date_1_8_2 As String
            Dim j1 As Integer
            Dim NF_hdd_data_yomikomi As Boolean = False
            Dim file_ue_name As String
            Dim hanni_ok As Boolean
            Dim msg As String

            Dim file_read As System.IO.StreamReader = _
                 My.Computer.FileSystem.OpenTextFileReader(hukugen_tyuui_path, System.Text.Encoding.Unicode)

            Dim n4 As String
            Dim n09 As String
            j1 = 0

            ' From here the reading and filling follow RestoreFromLog, except for the path rewrite
            ' after each path line.
            ReDim AppState._folderRecords(nf_fd_count2)
            ReDim AppState._fileRecords(nf_fi_count2)

            Do
                msg = ""
                hanni_ok = False
                file_ue_name = ""


                Try
                    msg = file_read.ReadLine()  ' File /Directory
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try

                If msg = "END" Then
                    GoTo line_end

                ElseIf msg = "File" Then
                    hanni_ok = False
                Else
                    hanni_ok = True
                End If

                Try
                    file_ue_name = file_read.ReadLine()
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try

                ' Old-root prefixes are replaced by the new parent. Example: C:\work\photos\a.jpg
                ' with root C:\work: Mid starts two past the root, skipping the backslash, and
                ' gives photos\a.jpg, so the path becomes D:\backup\photos\a.jpg. A root that
                ' ends with the separator, such as C:\, is measured without it. Paths outside
                ' the root, or whose rewritten form does not exist, are kept.
                n4 = file_ue_name
                If Len(n4) > Len(nf_hukugen_folder_root) Then
                    If Mid(n4, 1, Len(nf_hukugen_folder_root)) = nf_hukugen_folder_root Then
                        n09 = Mid(n4, Len(nf_hukugen_folder_root.TrimEnd(Path.DirectorySeparatorChar)) + 2, (Len(n4) - Len(nf_hukugen_folder_root)))
                        n09 = nf_hukugen_folder_add & Path.DirectorySeparatorChar & n09
                        If System.IO.Directory.Exists(n09) Then
                            file_ue_name = n09
                        ElseIf System.IO.File.Exists(n09) Then
                            file_ue_name = n09
                        End If
                    End If
                End If

                Try
                    date_1_7_2 = file_read.ReadLine() ' 作成日時
                    date_1_8_2 = file_read.ReadLine() ' 更新日時
                    date_1_9_2 = file_read.ReadLine() ' アクセス日時
                Catch ex As Exception
                    NF_hdd_data_yomikomi = True
                    GoTo line_end
                End Try

                Try
                    Year_file_write2 = hiduke_sansya(date_1_7_2)
                Catch ex As Exception
                    Year_file_write2 = hiduke_sansya("2016/01/01 00:00:00")
                End Try

                Try
                    Date_file_write1 = hiduke_sansya(date_1_8_2)
                Catch ex As Exception
                    Date_file_write1 = hiduke_sansya("2016/01/01 00:00:00")
                End Try

                Try
                    Date_file_write3 = hiduke_sansya(date_1_9_2)
                Catch ex As Exception
                    Date_file_write3 = hiduke_sansya("2016/01/01 00:00:00")
                End Try


                If hukugen_tyuui_path = file_ue_name Then
                    Continue Do
                End If


                If hanni_ok = False Then
                    With AppState._fileRecords(nf_fi_count2)
                        If System.IO.File.Exists(file_ue_name) Then
                            Dim fc As Date = System.IO.File.GetCreationTime(file_ue_name)
                            Dim fw As Date = System.IO.File.GetLastWriteTime(file_ue_name)
                            date_sa_shori(fc)
                            date_sa_shori(fw)
                            ._originalCreatedDate = fc
                            ._originalModifiedDate = fw
                        End If

                        ._createdDate = Year_file_write2
                        ._createdText = FormatDate(Year_file_write2)

                        ._modifiedDate = Date_file_write1
                        ._modifiedText = FormatDate(Date_file_write1)

                        ._createdChanged = True
                        ._modifiedChanged = True

                        ._path = file_ue_name
                        ._name = System.IO.Path.GetFileName(file_ue_name)

                        mojiretu_shortfile(nf_fi_count2)

                        Try
                            ._icon = System.Drawing.Icon.ExtractAssociatedIcon(file_ue_name).ToBitmap()
                        Catch ex As Exception
                            ._icon = New Bitmap(32, 32)
                        End Try

                        nf_fi_count2 = nf_fi_count2 - 1
                    End With
                Else

                    With AppState._folderRecords(nf_fd_count2)
                        If System.IO.Directory.Exists(file_ue_name) Then
                            Dim fc As Date = System.IO.Directory.GetCreationTime(file_ue_name)
                            Dim fw As Date = System.IO.Directory.GetLastWriteTime(file_ue_name)
                            date_sa_shori(fc)
                            date_sa_shori(fw)
                            ._originalCreatedAt = fc
                            ._originalModifiedAt = fw
                        End If

                        ._createdAt = Year_file_write2
                        ._createdText = FormatDate(Year_file_write2)

                        ._modifiedAt = Date_file_write1
                        ._modifiedText = FormatDate(Date_file_write1)

                        ._createdChanged = True
                        ._modifiedChanged = True

                        ._path = file_ue_name
                        ._name = System.IO.Path.GetFileName(file_ue_name)

                        subete_shortfile(nf_fd_count2)

                        nf_fd_count2 = nf_fd_count2 - 1
                    End With
                End If


                j1 = j1 + 1
                AppState._statusMessage = "復元中  " & CStr(j1) & "/" & CStr(nf_all) & "  " & file_ue_name
                AppState._selectedPath = "-" & CStr(j1)
                AppState._unusedText = CStr(j1) & "/" & CStr(nf_all)

                If nf_all <= j1 Then
                    Exit Do
                End If
            Loop

line_end:
            file_read.Close()
            shortpath_get()

            If NF_hdd_data_yomikomi Then
                AppState._isChecked = True
                AppState._isDirty = True
                MsgBox("復元データの読み込みの途中で失敗しました")
                End
            End If


            ' The new log lists the paths as rewritten, since file_ reads them from the refilled
            ' arrays.
            file_()

            Dim h As String = AppState._folderRecords(1)._path
            ' The next log name is picked beside the relocated root in slot 1.
            file_open_save(h)

            AppState._standbyStatus = "日付復元終了"
            AppState._statusMessage = ""
        End Sub

        ' ショートカットファイルの処理
        Public Sub ResolveShortcut(ByVal shortcut As String, _
      ByRef path_shortcut As String, ByRef path_shortcut_icon As String, _
      ByRef icon_exsist As Boolean)

            Dim path_work As String
            Dim path_work_icon As String

            ' Late-bound WScript.Shell object; CreateShortcut on an existing shortcut path gives
            ' its stored target and icon location.
            Dim oShell = CreateObject("WScript.Shell")
            Dim oLink = oShell.createshortcut(shortcut)

            path_work = oLink.targetpath

            path_shortcut = path_work

            ' icon_exsist is True only when the target exists as a file or as a folder.
            icon_exsist = False
            If File.Exists(path_shortcut) Then
                icon_exsist = True
            ElseIf System.IO.Directory.Exists(path_shortcut) Then
                icon_exsist = True
            End If


            path_shortcut_icon = oLink.Iconlocation.ToString
            path_work_icon = oLink.Iconlocation.ToString

            Dim p2 As Integer
            Dim k As Integer

            p2 = Len(path_work_icon)

            ' Cuts the icon location at its last comma to drop the icon index: C:\x\app.exe,0
            ' gives C:\x\app.exe, a bare ,0 gives empty text, and text without a comma stays
            ' whole. Setting k to 1 ends the For after this pass.
            For k = Len(path_work_icon) To 1 Step -1
                If Mid(path_work_icon, k, 1) = "," Then
                    p2 = k - 1
                    k = 1
                End If
            Next

            path_work_icon = Mid(path_work_icon, 1, p2)

            path_shortcut_icon = path_work_icon

        End Sub

        ' ディスクから読んだ日付の調整
        Private Sub date_sa_shori(ByRef d As Date)
            ' Used for dates read from disk and, through hiduke_sansya, from the log; fractions of
            ' a second stay. Years beyond 3000 are shifted by _yearOffset years.
            If d.Year > 3000 Then
                d = DateAdd(DateInterval.Year, AppState._yearOffset, d)
            End If
            ' With _evenSeconds set, odd seconds drop by one: 12:00:07 becomes 12:00:06.
            If AppState._evenSeconds And d.Second Mod 2 = 1 Then
                d = DateAdd(DateInterval.Second, -1, d)
            End If
        End Sub

        ''' <summary>
        ''' Parses a logged time with CDate, which follows the current culture and throws on text it
        ''' cannot read; the callers catch that. The result then goes through date_sa_shori like
        ''' times read from disk.
        ''' </summary>
        Private Function hiduke_sansya(ByVal dd As String) As Date
            Dim date1 As Date

            date1 = CDate(dd)

            If date1.Year < 0 Then
                date1 = DateAdd(DateInterval.Year, -AppState._yearOffset, date1)
            End If

            date_sa_shori(date1)

            hiduke_sansya = date1

        End Function



        ' 各フォルダに属するファイルの範囲を求める
        Private Sub sort_fi()

            ' Needs files grouped by folder and folders in the same order as their files, as file_
            ' and the restore routines keep them.
            If AppState._fileRecords.Length = 1 Then
                Exit Sub
            End If
            If AppState._fileRecords(1)._path = "" Then
                Exit Sub
            End If

            Dim r2 As Integer

            Dim Path_name_f1 As String
            Dim folder_index As Integer
            ' Walks the files from the last one down: Path_name_f1 is the directory of the current
            ' run and folder_index its last file, and a change of directory closes the run.
            folder_index = AppState._fileRecords.Length - 1
            Path_name_f1 = System.IO.Path.GetDirectoryName(AppState._fileRecords(folder_index)._path)

            r2 = AppState._folderRecords.Length - 1

            Dim RR1 As Integer
            Dim Path_name_r1 As String
            Dim a1 As Integer
            Dim Path_name_f2 As String
            Dim k_mae As Integer

            ' Example: files 1 and 2 in C:\a and file 3 in C:\b. At index 2 the directory changes,
            ' so C:\b gets 3 to 3; at index 0 the placeholder has no directory, so C:\a gets 1 to
            ' 2.
            For RR1 = AppState._fileRecords.Length - 2 To 0 Step -1
                ' パスの取り出し
                Path_name_f2 = System.IO.Path.GetDirectoryName(AppState._fileRecords(RR1)._path)

                If Path_name_f1 <> Path_name_f2 Then
                    k_mae = RR1 + 1
                    ' The folder search also goes down from r2, and each match lowers r2 below the
                    ' matched folder, so earlier runs are only matched against earlier folders.
                    For a1 = r2 To 1 Step -1
                        Path_name_r1 = AppState._folderRecords(a1)._path

                        If Path_name_f1 = Path_name_r1 Then
                            AppState._folderRecords(a1)._firstFile = k_mae
                            AppState._folderRecords(a1)._lastFile = folder_index
                            r2 = a1 - 1
                        End If
                    Next
                    Path_name_f1 = Path_name_f2
                    folder_index = RR1
                End If
            Next
        End Sub

        ' 日付の変更に失敗したファイル、フォルダを調べる
        Public Sub CollectMismatches()
            DateErrorText = ""
            HasDateErrors = False

            Dim path_work As String
            Dim midashi As String = "日付変更にに失敗したファイル"
            Dim n1 As Integer
            Dim err_file As Boolean
            Dim n2 As Integer
            Dim err_folder As Boolean

            ' Compares each file's times on disk with the stored targets, fractions of a second
            ' included; targets in the years 1900 and 2099 are left out of the check.
            For n1 = 1 To AppState._fileRecords.Length - 1
                With AppState._fileRecords(n1)
                    path_work = ._path
                    ' The empty item 1 that a scan without files leaves is no file to check.
                    If path_work = "" Then Continue For
                    err_file = False
                    If File.GetCreationTime(path_work) <> ._createdDate AndAlso (._createdDate.Year <> 1900 And ._createdDate.Year <> 2099) Then
                        err_file = True
                    End If
                    If File.GetLastWriteTime(path_work) <> ._modifiedDate AndAlso (._modifiedDate.Year <> 1900 And ._modifiedDate.Year <> 2099) Then
                        err_file = True
                    End If
                    If err_file Then
                        ' midashi is cleared after first use, so its heading appears once, before
                        ' the first failing path of its list.
                        If midashi <> "" Then
                            DateErrorText = DateErrorText & vbCrLf & vbCrLf & midashi & vbCrLf & vbCrLf
                            midashi = ""
                        End If
                        HasDateErrors = True
                        DateErrorText = DateErrorText & path_work & vbCrLf
                    End If
                End With
            Next

            midashi = "日付変更にに失敗したフォルダ"

            For n2 = 1 To AppState._folderRecords.Length - 1
                With AppState._folderRecords(n2)
                    path_work = ._path
                    err_folder = False
                    ' Folders get the same test and their own heading.
                    If System.IO.Directory.GetCreationTime(path_work) <> ._createdAt AndAlso (._createdAt.Year <> 1900 And ._createdAt.Year <> 2099) Then
                        err_folder = True
                    End If
                    If System.IO.Directory.GetLastWriteTime(path_work) <> ._modifiedAt AndAlso (._modifiedAt.Year <> 1900 And ._modifiedAt.Year <> 2099) Then
                        err_folder = True
                    End If
                    If err_folder Then
                        If midashi <> "" Then
                            DateErrorText = DateErrorText & vbCrLf & vbCrLf & midashi & vbCrLf & vbCrLf
                            midashi = ""
                        End If
                        HasDateErrors = True
                        DateErrorText = DateErrorText & path_work & vbCrLf
                    End If
                End With
            Next

            ' The advice text goes in front only when something failed, and the lists of paths
            ' follow it.
            If HasDateErrors Then
                DateErrorText = "日時一括変更の前に該当フォルダ内の全サブフォルダとファイルを閉じてやり直してみて下さい" & vbCrLf & _
                  "そうしないと日時の変更が正常に行えない場合があります" & vbCrLf & vbCrLf & _
                  "ファイルのセキュリティ情報をいじったり、システムに関係するファイルフォルダが含まれている時も正常に行えません" & DateErrorText & vbCrLf
            End If
        End Sub


    End Class
End Namespace
