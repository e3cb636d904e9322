''' <summary>
''' Exercises SetupHelper's shared members: expanding %name% variables, reading the installer key
''' and update path, removing folders or listing them for removal at reboot, and the log that
''' ErrorLogForm shows. It also checks that Translator falls back to the key. Values set here stay
''' set for later tests.
''' </summary>
Public Class SetupHelperTests

    <Fact>
    Public Sub ReplaceVariables_ExpandsPlainAndCustomVariables()
        SetupHelper.Variable("Drive") = "D:"
        ' With the Custom_ prefix, %Edition% expands to pro, so the path below becomes D:\pro,
        ' while %Unknown% has no value and stays as written.
        SetupHelper.Variable("Custom_Edition") = "pro"

        Assert.Equal("D:\pro\%Unknown%", SetupHelper.ReplaceVariables("%Drive%\%Edition%\%Unknown%"))
        Assert.Equal("", SetupHelper.Variable("NeverSet"))
    End Sub

    <Fact>
    Public Sub LoadConfiguration_ReadsKeyAndUpdatePath_AndKeepsThemWithoutAFile()
        Dim iFile = Path.GetTempFileName()
        File.WriteAllLines(iFile, {"KEY", "http://127.0.0.1:8000"})

        SetupHelper.LoadConfiguration(iFile)
        File.Delete(iFile)
        ' The file is gone now, and the assertions show that a missing file keeps the key and
        ' update path from the first read.
        SetupHelper.LoadConfiguration(iFile)

        Assert.Equal("KEY", SetupHelper.InstallerKey)
        Assert.Equal("http://127.0.0.1:8000", SetupHelper.UpdatePath)
    End Sub

    <Fact>
    Public Sub DeleteDirectoryOnReboot_DeletesAnEmptyFolder_AndSchedulesAFullOne()
        Dim iPending = Path.Combine(If(Environment.GetEnvironmentVariable("TMPDIR"), "/tmp"), "PendingFileRenameOperations")
        Dim iEmpty = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ralnotec-empty-" & Guid.NewGuid.ToString("N"))).FullName
        Dim iFull = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ralnotec-full-" & Guid.NewGuid.ToString("N"))).FullName
        File.WriteAllText(Path.Combine(iFull, "in use.txt"), "")

        SetupHelper.DeleteDirectoryOnReboot(iEmpty)
        SetupHelper.DeleteDirectoryOnReboot(iFull)

        Assert.False(Directory.Exists(iEmpty))
        Assert.True(Directory.Exists(iFull))
        ' Only the folder that still holds a file goes on the pending list, and a reboot is then
        ' required.
        Assert.Contains(iFull, File.ReadAllLines(iPending))
        Assert.DoesNotContain(iEmpty, File.ReadAllLines(iPending))
        Assert.True(SetupHelper.UninstallNeedsReboot)
    End Sub

    <Fact>
    Public Sub ErrorLogForm_ListsTheLogLines()
        SetupHelper.LogMessages.Add("first")
        SetupHelper.LogMessages.Add("second")

        Using iForm As New ErrorLogForm
            iForm.Show()
            ' Log lines are joined with CR LF, and EndsWith is used because the shared log may
            ' already hold lines from other tests.
            Assert.EndsWith("first" & vbCrLf & "second", iForm.LogFld.Text)
            Assert.StartsWith("The log of the installation", iForm.TitleLbl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Translator_GivesTheKeyForAStringItDoesNotHold()
        Assert.Equal("Welcome", New Translator().GetString("Welcome"))
    End Sub

End Class
