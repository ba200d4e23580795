Namespace App.DateStamp
''' <summary>
''' Gives the folder or restore file to open at start. They come from the program's first
''' argument: a folder goes to folderPath and a 日時情報_*.dat file to restoreFile; without one
''' both stay as they are.
''' </summary>
Public Class RecentPaths
    Inherits System.Windows.Forms.Form

    Public Sub ReadPaths(ByRef folderPath As String, ByRef restoreFile As String)
        If My.Application.CommandLineArgs.Count = 0 Then Exit Sub
        _commandArgs(0) = My.Application.CommandLineArgs(0)
        If IO.Directory.Exists(_commandArgs(0)) Then
            folderPath = _commandArgs(0)
        ElseIf IO.Path.GetFileName(_commandArgs(0)) Like "日時情報_*.dat" Then
            restoreFile = _commandArgs(0)
        End If
    End Sub
End Class
End Namespace
