''' <summary>
''' Runs DateReset.exe in a throwaway Profile and checks the files it leaves. Seeded data files and
''' shortcuts are removed except the keep ones, and a missing data folder is not created. Both tests
''' expect exit code 0.
''' </summary>
Public Class DateResetTests

    <Fact>
    Public Sub DeletesNamedFilesAndShortcutsOnly()
        Using p As New Profile
            Directory.CreateDirectory(p.DataFolder)
            For Each name In {"日付変更保存設定.dat", "日付一覧.dat", "変更前FileName.dat", "keep.txt"}
                File.WriteAllText(Path.Combine(p.DataFolder, name), "x")
            Next
            For Each name In {"日付変更.lnk", "日付変更2_.lnk", "keep.lnk"}
                File.WriteAllText(Path.Combine(p.Desktop, name), "x")
            Next

            ' Allows 30 seconds and types no Return, so the program must end without waiting on a
            ' dialog.
            Assert.Equal(0, p.Run("DateReset.exe", 30000, 0))

            Assert.Equal({"keep.txt"}, Directory.GetFiles(p.DataFolder).Select(AddressOf Path.GetFileName))
            Assert.Equal({"keep.lnk"}, Directory.GetFiles(p.Desktop).Select(AddressOf Path.GetFileName))
        End Using
    End Sub

    <Fact>
    Public Sub LeavesNoDataFolderWhereThereWasNone()
        Using p As New Profile
            Assert.Equal(0, p.Run("DateReset.exe", 30000, 0))

            ' Checks the parent of DataFolder, so even an empty parent folder would fail.
            Assert.False(Directory.Exists(Path.GetDirectoryName(p.DataFolder)))
        End Using
    End Sub
End Class
