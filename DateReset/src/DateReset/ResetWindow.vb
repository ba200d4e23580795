' Undoes the date-change setup when the window loads. It deletes five data files from a per-user
' application-data subfolder, then removes that folder, and its parent, whenever each is left
' empty. It also deletes four desktop shortcuts. After a confirmation message the program ends,
' either through End or through the timer's tick, so the window is never left open for use.
Imports System.IO

Namespace DateReset
Public Class ResetWindow
    ''' <summary>
    ''' These five fields hold bare file names until Load prefixes each with the storage folder, so
    ''' a second run of Load on the same instance would prefix them twice.
    ''' </summary>
    Public SettingsFilePath As String = "日付変更保存設定.dat"
    Public SettingsBackupFilePath As String = "日付変更保存設定2.dat"
    Public DateListFilePath As String = "日付一覧.dat"
    Public FileTimeInfoPath As String = "変更前File日時情報.dat"
    Public FileNameInfoPath As String = "変更前FileName.dat"
    Dim 格納フォルダ As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)



    Private Sub ResetWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        格納フォルダ = 格納フォルダ & "\Galrero\DragDrop"

        'フォルダが存在しないときは作成する
        If Directory.Exists(格納フォルダ) = False Then
            Directory.CreateDirectory(格納フォルダ)
        End If

        SettingsFilePath = 格納フォルダ & "\" & SettingsFilePath
        If File.Exists(SettingsFilePath) Then
            '既に存在する場合は、ファイルを削除
            File.Delete(SettingsFilePath)
        Else
            '存在しない場合は処理不要
        End If

        SettingsBackupFilePath = 格納フォルダ & "\" & SettingsBackupFilePath
        If File.Exists(SettingsBackupFilePath) Then
            '既に存在する場合は、ファイルを削除
            File.Delete(SettingsBackupFilePath)
        Else
            '存在しない場合は処理不要
        End If

        DateListFilePath = 格納フォルダ & "\" & DateListFilePath
        If File.Exists(DateListFilePath) Then
            '既に存在する場合は、ファイルを削除
            File.Delete(DateListFilePath)
        Else
            '存在しない場合は処理不要
        End If

        FileTimeInfoPath = 格納フォルダ & "\" & FileTimeInfoPath
        If File.Exists(FileTimeInfoPath) Then
            '既に存在する場合は、ファイルを削除
            File.Delete(FileTimeInfoPath)
        Else
            '存在しない場合は処理不要
        End If

        FileNameInfoPath = 格納フォルダ & "\" & FileNameInfoPath
        If File.Exists(FileNameInfoPath) Then
            '既に存在する場合は、ファイルを削除
            File.Delete(FileNameInfoPath)
        Else
            '存在しない場合は処理不要
        End If

        ' Directory.Delete without recursion fails on a non-empty folder, so each folder is
        ' removed only when its listing is empty. The parent is checked only after the subfolder
        ' itself has gone.
        Dim Entry() As String = Directory.GetFileSystemEntries(格納フォルダ)
        If Entry.Length = 0 Then
            Call Directory.Delete(格納フォルダ)

            Dim DirTrim As String = System.IO.Path.GetDirectoryName(格納フォルダ)
            Entry = Directory.GetFileSystemEntries(DirTrim)
            If Entry.Length = 0 Then
                Call Directory.Delete(DirTrim)
            End If
        End If

        Dim LNKファイル As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\日付変更.lnk"
        If System.IO.File.Exists(LNKファイル) Then
            System.IO.File.Delete(LNKファイル)
        End If
        LNKファイル = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\日付変更_.lnk"
        If System.IO.File.Exists(LNKファイル) Then
            System.IO.File.Delete(LNKファイル)
        End If

        LNKファイル = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\日付変更2.lnk"
        If System.IO.File.Exists(LNKファイル) Then
            System.IO.File.Delete(LNKファイル)
        End If
        LNKファイル = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\日付変更2_.lnk"
        If System.IO.File.Exists(LNKファイル) Then
            System.IO.File.Delete(LNKファイル)
        End If

        ' Ticks can still be delivered while the modal message box is showing, so the timer ends
        ' the program even if the box is never dismissed.
        ResetTimer.Enabled = True

        MsgBox("日付変更の設定をリセットしました")
        End
    End Sub

    Private Sub ResetTimer_Tick(sender As Object, e As EventArgs) Handles ResetTimer.Tick
        End
    End Sub
End Class
End Namespace
