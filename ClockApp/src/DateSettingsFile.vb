' Keeps a settings file in the Galrero\DragDrop data folder matching the AppSettings defaults.
' Initialize must run once per instance, because it appends to CNPath and DataFileName each time.
' It creates the folder and the file if missing, then CNSFileOpen checks the file and rewrites the
' defaults until the check passes. The check requires the head line, items up to the end marker,
' and a stored count equal to the number of items read. NeedsRebuild records that the defaults
' were written at least once.
Partial Public Class DateSettingsFile

	Public DataFileName As String = "日付変更保存設定2.dat"
	''' <summary>
	''' Written after the end marker as the expected item count, and updated from the measured count
	''' before each rewrite.
	''' </summary>
	Private LineCount As Integer = 0
	Private CNSHead As String = "＊＊＊＊　　Time Stump 変更設定 Ver.120972（いじった場合の動作は保証されません）　　＊＊＊＊"
	Private CNSEnd As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
	Private CheckResult As Integer
	Private CNPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
	Private Work1 As Integer
	Private Work2 As Integer
	Private Work3 As Integer
	Private Work4 As Integer
	Private WorkText As String
	Private WorkFlag As Boolean
	Private YearValue As Integer
	Private MonthValue As Integer
	Private DayValue As Integer
	Private HourValue As Integer
	Private MinuteValue As Integer
	Private SecondValue As Integer

	Public NeedsRebuild As Boolean = False

	Public Sub Initialize()
		CNPath += "\Galrero\DragDrop"
		If Not System.IO.Directory.Exists(CNPath) Then
			System.IO.Directory.CreateDirectory(CNPath)
			CreatedDataFolder = True
		End If

		' From here on, DataFileName is the full path used by every FileOpen in this class.
		DataFileName = CNPath & "\" & DataFileName

		If Not System.IO.File.Exists(DataFileName) Then
			WriteDefaultFile()
			NeedsRebuild = True
		End If

		CNSFileOpen()

		ReleaseAll()

	End Sub

	Public Sub WriteDefaultFile()

		Dim fileNumber As Integer
		Work1 = 10
		Work2 = 200
		Work3 = 3333
		Work4 = 44444
		WorkText = "T E S T  D A T A"

		fileNumber = FreeFile()
		FileOpen(fileNumber, DataFileName, OpenMode.Output)
		PrintLine(fileNumber, CNSHead)

		YearValue = StartTime.Year
		MonthValue = StartTime.Month
		DayValue = StartTime.Day
		HourValue = StartTime.Hour
		MinuteValue = StartTime.Minute
		SecondValue = StartTime.Second
		PrintLine(fileNumber, YearValue & "," & MonthValue & "," & DayValue & "," & HourValue & "," & MinuteValue & "," & SecondValue)

		YearValue = ChangedDate.Year
		MonthValue = ChangedDate.Month
		DayValue = ChangedDate.Day
		HourValue = ChangedDate.Hour
		MinuteValue = ChangedDate.Minute
		SecondValue = ChangedDate.Second
		PrintLine(fileNumber, YearValue & "," & MonthValue & "," & DayValue & "," & HourValue & "," & MinuteValue & "," & SecondValue)

		' These eleven settings, together with the two six-field date lines, produce the items
		' that CNSFileOpen counts.
		PrintLine(fileNumber, DisplayColumns)
		PrintLine(fileNumber, WeekStart)
		PrintLine(fileNumber, ShowConfirm)
		PrintLine(fileNumber, RowsPerPage)
		PrintLine(fileNumber, MaxEntries)
		PrintLine(fileNumber, SortOrder)
		PrintLine(fileNumber, FileVersion)
		PrintLine(fileNumber, ViewMode)
		PrintLine(fileNumber, DayMarker)
		PrintLine(fileNumber, AutoSave)
		PrintLine(fileNumber, RetentionDays)
		PrintLine(fileNumber, CNSEnd)
		PrintLine(fileNumber, LineCount)
		PrintLine(fileNumber, 0)

		FileClose(fileNumber)

		OnFileWritten()
	End Sub

	Private Sub CNSFileOpen()
		Dim CNSreadwork As Integer
		Dim fileNumber As Integer
		Dim CNReadstr As String
		Dim w As Integer

		Do
			fileNumber = FreeFile()
			FileOpen(fileNumber, DataFileName, OpenMode.Input)
			' A file cut short before its count reads past its end and is rebuilt like a bad count.
			Try
				Input(fileNumber, CNReadstr)
				If CNReadstr <> CNSHead Then
					CheckResult = LoadStatus.HeaderMismatch
				Else
					'****************
					'前設定行数検出
					'****************
					w = 0
					' Input splits on commas, so w counts every item through the end marker. A
					' default file gives 6 + 6 + 11 + 1 = 24.
					While CNReadstr <> CNSEnd
						Input(fileNumber, CNReadstr)
						w += 1
					End While
					Input(fileNumber, CNReadstr)
					CNSreadwork = CInt(Val(CNReadstr))
					' Counts outside 0–199 are rejected before they are compared with w.
					If CNSreadwork < 0 Or CNSreadwork >= 200 Then
						CheckResult = LoadStatus.CountMismatch
					Else
						If CNSreadwork <> w Then
							CheckResult = LoadStatus.CountMismatch
						Else
							CheckResult = LoadStatus.Ok
						End If
					End If
				End If
			Catch ex As System.IO.EndOfStreamException
				' A missing end marker or count reads to the end of the file and lands here.
				CheckResult = LoadStatus.CountMismatch
			End Try
			FileClose(fileNumber)
			If CheckResult = LoadStatus.Ok Then
				LineCount = w
				Exit Sub
			End If
			NeedsRebuild = True
			' The rewrite stores the measured count, so the next pass matches. On a new file the
			' first write stores 0, the read finds 24, and the second write passes. After a head
			' mismatch, w is still 0, so a third pass is needed.
			LineCount = w
			WriteDefaultFile()
		Loop
	End Sub

	''' <summary>
	''' Called once the defaults are written and the file is closed; nothing more is needed there.
	''' </summary>
	Private Sub OnFileWritten()
	End Sub

	''' <summary>
	''' Closes every file that FileOpen still holds, so the settings file is free after Initialize.
	''' </summary>
	Private Sub ReleaseAll()
		FileClose()
	End Sub

	''' <summary>
	''' Stored in CheckResult as an Integer; only Ok ends the CNSFileOpen loop.
	''' </summary>
	Public Enum LoadStatus
		Ok = 0
		HeaderMismatch = 1
		CountMismatch = 2
	End Enum

End Class
