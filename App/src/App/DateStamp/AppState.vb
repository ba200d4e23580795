' Holds the program's shared state as public module fields that other code reads and writes
' directly. It contains a mutex slot, one TimestampSync worker, arrays of folder and file records
' with a row list, numeric and text settings, and status flags and counters. It also holds paths
' built from the per-user ApplicationData folder. Field initialisers run in declaration order, so
' each derived path relies on the fields above it.
Imports System.Threading

Namespace App.DateStamp
Module AppState
    Public _appMutex As Mutex
    Public _allowSystemSubfolders As Boolean = True
    ''' <summary>
    ''' One TimestampSync instance is constructed during module field initialisation, and every
    ''' reader of this field shares it.
    ''' </summary>
    Public _worker As New TimestampSync
    ''' <summary>
    ''' Members take the default values 0 through 12, so the thirteen columns map to consecutive
    ''' integers.
    ''' </summary>
    Enum FileColumn
        Column0
        Column1
        Column2
        Column3
        Column4
        Column5
        Column6
        Column7
        Column8
        Column9
        Column10
        Column11
        Column12
    End Enum

    ''' <summary>
    ''' Structures are value types, so copying an element of _folderRecords to a local gives a copy,
    ''' and edits must go through the array element itself. Each date keeps its current value, its
    ''' original value, its text and a changed flag.
    ''' </summary>
    Structure FolderRecord
        Public _path As String
        Public _depth As Integer
        Public _firstFile As Integer
        Public _lastFile As Integer
        Public _name As String
        Public _middleCutName As String
        Public _frontName As String
        Public _fontSize As Single
        Public _createdAt As Date
        Public _modifiedAt As Date
        Public _originalCreatedAt As Date
        Public _originalModifiedAt As Date
        Public _createdText As String
        Public _modifiedText As String
        Public _createdChanged As Boolean
        Public _modifiedChanged As Boolean
    End Structure

    Structure FileRecord
        Public _path As String
        Public _folderIndex As Integer
        Public _depth As Integer
        Public _extension As String
        Public _byteSize As Long
        Public _typeName As String
        Public _name As String
        Public _icon As System.Drawing.Bitmap
        Public _middleCutName As String
        Public _frontName As String
        Public _fontSize As Single
        Public _createdDate As Date
        Public _modifiedDate As Date
        Public _originalCreatedDate As Date
        Public _originalModifiedDate As Date
        Public _createdText As String
        Public _modifiedText As String
        Public _createdChanged As Boolean
        Public _modifiedChanged As Boolean
    End Structure

    ''' <summary>
    ''' Holds a flag and two integer indices, one for the file records and one for the folder
    ''' records.
    ''' </summary>
    Structure ListRow
        Public _isFolder As Boolean
        Public _fileIndex As Integer
        Public _folderIndex As Integer
    End Structure
    ''' <summary>
    ''' In VB the bound is the upper index, so (1) allocates two elements, indices 0 and 1. Resizing
    ''' these arrays without ReDim Preserve discards their contents.
    ''' </summary>
    Public _folderRecords(1) As FolderRecord
    Public _fileRecords(1) As FileRecord
    Public _rows(1) As ListRow
    Public _headerRows As Integer = 5
    Public _sortOrder As Integer = 2
    Public _fileMode As Integer = 1
    Public _maxItems As Integer = 10
    Public _timeoutSeconds As Integer = 5
    Public _maxHistory As Integer = 7
    Public _dayLabel As String = "日"
    Public _dateFormat As Integer = 1
    Public _lastSaveTime As Date
    ''' <summary>
    ''' Now() is evaluated once, when module fields are initialised.
    ''' </summary>
    Public _startedAt As Date = Now()
    Public _isSaving As Boolean = False
    Public _indentLevel As Integer = 4
    Public _isDirty As Boolean = False

    Public _appDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' This must stay below _appDataFolder, because module fields are initialised in order. If it
    ''' moved above, "&amp;" would treat the still-Nothing value as empty and give the rooted path
    ''' "\Galrero\DragDrop".
    ''' </summary>
    Public _dataFolder As String = _appDataFolder & "\Galrero\DragDrop"
    ''' <summary>
    ''' Computed once from _dataFolder at initialisation, so reassigning _dataFolder later does not
    ''' update this path or the other derived paths.
    ''' </summary>
    Public _exitFlagPath As String = _dataFolder & "\終了.txt"
    Public _dateListPath As String = _dataFolder & "\日付一覧.dat"
    Public _modifiedListNotice As String = "＊＊＊＊　　一覧変更設定 Ver.12000（いじった場合の動作は保証されません）　　＊＊＊＊"
    Public _isEnabled As Boolean = True
    ''' <summary>
    ''' Resolves against the executable's startup directory, not the data folder.
    ''' </summary>
    Public _copyToolPath As String = Application.StartupPath & "\日時をコピー.exe"

    Public _originalTimesPath As String = _dataFolder & "\変更前File日時情報.dat"
    Public _pendingFile As String = ""
    Public _currentFile As String
    Public _isCancelled As Boolean = False
    Public _evenSeconds As Boolean = False
    Public _osName As String
    Public _processedCount As Integer
    Public _totalCount As Integer
    Public _errorCount As Integer
    Public _selectedDate As Date
    Public _standbyStatus As String = "待機"
    Public _statusMessage As String = ""
    Public _lastError As String = ""
    Public _dateListCache As String
    Public _itemPause As Integer = 100
    Public _isBusy As Boolean = False
    Public _isLoaded As Boolean = False
    Public _selectedPath As String = ""
    Public _unusedText As String = ""
    Public _stagePause As Integer = 100
    Public _backupPath As String
    Public _isChecked As Boolean = False
    Public _searchText As String = ""
    Public _loadRestoreFile As Boolean = False
    Public _loadFolder As Boolean = False
    Public _applyDates As Boolean = False
    Public _restoreDates As Boolean = False
    Public _fontName As String
    Public _yearOffset As Integer
    ''' <summary>
    ''' (0) allocates a single element at index 0.
    ''' </summary>
    Public _commandArgs(0) As String
End Module
End Namespace
