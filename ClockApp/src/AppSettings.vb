''' <summary>
''' Holds the program's shared, mutable state: setting defaults that DateSettingsFile writes into
''' its settings file, paths under the roaming application data folder, and run-time flags and
''' counters. Field initializers run once, in declaration order, when the module is first touched.
''' Later paths are built from earlier ones, so DataFolder must stay below AppDataFolder, and both
''' must stay above ExitFlagPath and DateListPath.
''' </summary>
Friend Module AppSettings

    Public InstanceMutex As Threading.Mutex
    Public RetentionDays As Integer = 5
    Public SortOrder As Integer = 2
    Public FileVersion As Integer = 1
    Public MaxEntries As Integer = 10
    Public DisplayColumns As Integer = 5
    Public WeekStart As Integer = 7
    Public DayMarker As String = "日"
    Public ViewMode As Integer = 1
    Public Marker As Integer
    ''' <summary>
    ''' Holds the default Date until assigned, so a newly written settings file stores 1,1,1,0,0,0
    ''' for it.
    ''' </summary>
    Public ChangedDate As Date
    ''' <summary>
    ''' Captured once at first module access and written by WriteDefaultFile as the first date line.
    ''' </summary>
    Public StartTime As Date = Now
    Public ShowConfirm As Boolean = False
    Public RowsPerPage As Integer = 4
    Public IsCompact As Boolean = False
    Public AppDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    Public DataFolder As String = AppDataFolder & "\Galrero\DragDrop"
    Public ExitFlagPath As String = DataFolder & "\" & "終了.txt"
    Public DateListPath As String = DataFolder & "\" & "日付一覧.dat"
    Public SettingsBanner As String = "＊＊＊＊　　一覧変更設定 Ver.12000（いじった場合の動作は保証されません）　　＊＊＊＊"
    Public AutoSave As Boolean = True
    Public CopyTimeExePath As String = System.Windows.Forms.Application.StartupPath & "\日時をコピー.exe"
    Public ManualEditExePath As String = System.Windows.Forms.Application.StartupPath & "\手動日付編集.exe"
    Public DebugFlagPath As String = System.Windows.Forms.Application.StartupPath & "\デバッグMode.Flag"
    Public IsBusy As Boolean = False
    Public Enum SettingSlot
        Slot0
        Slot1
        Slot2
        Slot3
        Slot4
        Slot5
        Slot6
        Slot7
        Slot8
        Slot9
        Slot10
        Slot11
        Reserved
    End Enum
    Public ItemCount As Integer
    Public ErrorCount As Integer
    Public RetryCount As Integer
    Public NewEntryTime As Date
    Public StatusWaiting As String = "待機"
    Public PendingPath As String = ""
    Public SelectedPath As String = ""
    Public LastMessage As String
    Public ProgressMax As Integer = 100
    Public IsRunning As Boolean = False
    Public IsCancelled As Boolean = False
    Public TargetName As String = ""
    Public ErrorMessage As String = ""
    ''' <summary>
    ''' Reading My.Forms.ClockForm during module initialization creates the default form instance if
    ''' it does not exist yet.
    ''' </summary>
    Public PollInterval As Integer = My.Forms.ClockForm.ClockTimer.Interval
    Public StatusText As String
    Public IsDirty As Boolean = False
    Public LastSavedPath As String = ""
    Public LastOpenedPath As String = ""
    Public IsLocked As Boolean = False
    Public HasChanges As Boolean = False
    Public ListBanner As String
    Public EvenSecondMode As Boolean = False
    ''' <summary>
    ''' Set to True only by DateSettingsFile.Initialize, when it had to create the data folder.
    ''' </summary>
    Public CreatedDataFolder As Boolean = False
    Public ShowStartup As Boolean = True
    ''' <summary>
    ''' Declared with upper bound 0, so it starts with one element.
    ''' </summary>
    Public Entries(0) As String
End Module
