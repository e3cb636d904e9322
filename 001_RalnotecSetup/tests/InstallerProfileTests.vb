''' <summary>
''' Runs whole installer profiles against a fresh simulator folder and checks the files, scenery
''' configuration and start-menu entries they leave behind. Each test writes a profile with
''' WriteProfile and executes it on a MainForm while a DialogCloser answers its dialogs. It then
''' asserts on disk state, and in Finally it resets shared SetupHelper state and deletes the
''' profile. The first test also loads the uninstall record the install wrote and runs it, so
''' install and uninstall are proven as a pair. The others cover rollback after a failing action,
''' conditions and dialogs, and profiles that are refused when constructed.
''' </summary>
Public Class InstallerProfileTests

    ''' <summary>
    ''' This is the start-menu folder the profiles create; the concatenation needs GetPath to return
    ''' the Programs folder ending in a separator.
    ''' </summary>
    Private Shared ReadOnly StartMenu As String = SetupHelper.GetPath(Environment.GetFolderPath(Environment.SpecialFolder.Programs)) & "RalnotecTests"

    <Fact>
    Public Sub InstallThenUninstall_ChangesAndRestoresTheSimulatorFolder()
        ' The assertions below expect this folder to hold fsx.exe, scenery.cfg and terrain.cfg,
        ' and to be what %TargetPath% resolves to.
        Dim iSim = NewSimulatorFolder()
        Dim iInstall = iSim & "\Test Scenery"
        File.WriteAllText(Path.Combine(iSim, "gone.txt"), "")
        ' The nested entry means Unzip must create a Textures folder under the install folder,
        ' which is checked below.
        Using iZip As New Ionic.Zip.ZipFile()
            iZip.AddEntry("Textures/a.bgl", "texture")
            iZip.AddEntry("readme2.txt", "readme")
            iZip.Save(Path.Combine(iSim, "pack.zip"))
        End Using
        ' The profile has fourteen actions; the header skips the target-path prompt and puts the
        ' uninstall files in the install folder. LoadSceneryConfiguration is given a missing path
        ' before the real one, and Missing.lnk targets a file that does not exist, yet the install
        ' is expected to succeed.
        WriteProfile("TEST_install",
            "<CreateDirectory DirectoryPath=""%TargetPath%\Test Scenery"" />" &
            "<CopyFile FromFileName=""%TargetPath%\fsx.exe"" ToFileName=""%TargetPath%\Test Scenery\copy.exe"" />" &
            "<CopyFile FromFileName=""%TargetPath%\scenery.cfg"" ToFileName=""%TargetPath%\scenery.cfg.before_addon"" SuppressUninstall=""True"" />" &
            "<Unzip ZipFileName=""%TargetPath%\pack.zip"" ToPath=""%TargetPath%\Test Scenery"" />" &
            "<RenameFile FromFileName=""%TargetPath%\terrain.cfg"" ToFileName=""%TargetPath%\terrain.old"" ThrowExceptionWhenFileNotFound=""True"" />" &
            "<DeleteFile FileName=""%TargetPath%\gone.txt"" />" &
            "<FindDirectory TargetVariableName=""Found"" RootDirectoryPath=""%TargetPath%"" FileNames=""copy.exe;readme2.txt"" />" &
            "<LoadSceneryConfiguration Path=""%TargetPath%\missing.cfg;%TargetPath%\scenery.cfg"" />" &
            "<CreateSceneryConfigurationEntry Mode=""InsertAfterLayerTitle"" ModeParameter=""Default*"" Title=""Test Area"" Local=""%Found%"" Active=""True"" Required=""False"" />" &
            "<CreateSceneryConfigurationEntry RenameFrom=""Addon Scenery"" Title=""Renamed Addon"" Active=""True"" Required=""False"" />" &
            "<SaveSceneryConfiguration Path=""%TargetPath%\scenery.cfg"" />" &
            "<CreateStartMenuFolderEntry Name=""RalnotecTests"" />" &
            "<CreateStartMenuLinkEntry Path=""RalnotecTests\Test.lnk"" Target=""%TargetPath%\fsx.exe"" />" &
            "<CreateStartMenuLinkEntry Path=""RalnotecTests\Missing.lnk"" Target=""%TargetPath%\missing.exe"" />",
            "RequiresTargetPath=""False"" UninstallPath=""%TargetPath%\Test Scenery""")

        Try
            Using iForm As New MainForm, iCloser As New DialogCloser
                Assert.True(New InstallerProfile("TEST_install").Execute(iForm))
                ' There is one progress step per action, so a full run of these 14 actions ends at
                ' 14.
                Assert.Equal(14, iForm.Step3_BigProgressBar.Value)
                ' Only the closing log dialog appears, so no action raised a message box.
                Assert.Equal({"Installation Log"}, iCloser.Captions)
            End Using

            Assert.True(File.Exists(iInstall & "\copy.exe"))
            Assert.Equal("texture", File.ReadAllText(iInstall & "\Textures\a.bgl"))
            Assert.True(File.Exists(Path.Combine(iSim, "terrain.old")) AndAlso Not File.Exists(Path.Combine(iSim, "terrain.cfg")))
            Assert.False(File.Exists(Path.Combine(iSim, "gone.txt")))
            Dim iInstalled As New SceneryConfiguration
            iInstalled.Load(Path.Combine(iSim, "scenery.cfg"))
            ' Default* first matches Default Terrain at layer 1, so the new area goes in at layer
            ' 2.
            Assert.Equal(2, iInstalled.GetArea("Test Area").Layer)
            ' %Found% resolved to the folder FindDirectory located, the one holding both copy.exe
            ' and readme2.txt.
            Assert.Equal(Path.Combine(iSim, "Test Scenery"), iInstalled.GetArea("Test Area").Local)
            Assert.NotNull(iInstalled.GetArea("Renamed Addon"))
            ' The link file is read as text lines, and its Target= line must name the resolved
            ' fsx.exe path.
            Assert.Contains("Target=" & iSim & "\fsx.exe", File.ReadAllLines(StartMenu & "\Test.lnk"))
            Assert.False(File.Exists(StartMenu & "\Missing.lnk"))
            ' A link whose target is missing is skipped and logged instead of failing the install.
            Assert.Contains(SetupHelper.LogMessages, Function(m) m.Contains("missing.exe' doesn't exist"))
            For Each iFile In {"uninstall.iss", "Uninstall.exe", "DotNetZip.dll", "Interop.Shell32.dll", "Interop.IWshRuntimeLibrary.dll"}
                Assert.True(File.Exists(iInstall & "\" & iFile), iFile)
            Next

            ' The record is stored encrypted. SuppressUninstall on the backup copy keeps its
            ' delete step out of it, so uninstall must leave scenery.cfg.before_addon in place.
            Assert.DoesNotContain("before_addon", SetupHelper.DecryptString(File.ReadAllText(iInstall & "\uninstall.iss")))

            ' Uninstall.exe runs from a temp copy that holds uninstall.iss, with the install folder
            ' as UninstallPath.
            File.Copy(iInstall & "\uninstall.iss", SetupHelper.GetStartupPath & "uninstall.iss", True)
            SetupHelper.UninstallPath = SetupHelper.GetPath(iInstall)
            Dim iUninstaller As New UninstallerProfile
            ' Load reads the record from the startup path, so the copy is removed only afterwards.
            iUninstaller.Load()
            File.Delete(SetupHelper.GetStartupPath & "uninstall.iss")
            Assert.Equal("TEST_install", iUninstaller.Name)

            Using iForm As New MainForm
                Assert.True(iUninstaller.Execute(iForm))
            End Using

            Dim iRestored As New SceneryConfiguration
            iRestored.Load(Path.Combine(iSim, "scenery.cfg"))
            ' Uninstall undoes the scenery edits: the added and renamed areas are gone and Addon
            ' Scenery is back at layer 3, with the pre-uninstall file kept as a backup.
            Assert.Null(iRestored.GetArea("Test Area"))
            Assert.Null(iRestored.GetArea("Renamed Addon"))
            Assert.Equal(3, iRestored.GetArea("Addon Scenery").Layer)
            Assert.True(File.Exists(Path.Combine(iSim, "scenery.cfg.issbackup_uninstall")))
            ' The rename is reversed, and the created install directory and start-menu folder are
            ' removed.
            Assert.True(File.Exists(Path.Combine(iSim, "terrain.cfg")))
            Assert.True(File.Exists(Path.Combine(iSim, "scenery.cfg.before_addon")))
            Assert.False(Directory.Exists(iInstall))
            Assert.False(Directory.Exists(StartMenu))
        Finally
            ' SetupHelper state is shared between tests, so the error flag is cleared in case this
            ' run set it.
            SetupHelper.HadError = False
            DeleteProfile("TEST_install")
            If Directory.Exists(StartMenu) Then Directory.Delete(StartMenu, True)
        End Try
    End Sub

    <Fact>
    Public Sub FailingAction_RollsBackTheActionsBeforeIt()
        ' Every action up to the CopyFile of missing.exe succeeds, then that copy throws and all
        ' earlier changes must be undone. The link inside the condition is skipped because nothing
        ' sets Never to yes, and the last CreateDirectory is never reached.
        Dim iSim = NewSimulatorFolder()
        WriteProfile("TEST_rollback",
            "<CreateDirectory DirectoryPath=""%TargetPath%\Rollback"" />" &
            "<CopyFile FromFileName=""%TargetPath%\fsx.exe"" ToFileName=""%TargetPath%\Rollback\fsx.exe"" />" &
            "<RenameFile FromFileName=""%TargetPath%\terrain.cfg"" ToFileName=""%TargetPath%\terrain.old"" ThrowExceptionWhenFileNotFound=""True"" />" &
            "<CreateDirectory DirectoryPath=""%TargetPath%\Existing"" />" &
            "<LoadSceneryConfiguration Path=""%TargetPath%\scenery.cfg"" />" &
            "<CreateSceneryConfigurationEntry RenameFrom=""Addon Scenery"" Title=""Renamed Addon"" Active=""True"" Required=""False"" />" &
            "<BeginCondition Variable=""Never"" Value=""yes"" />" &
            "<CreateStartMenuLinkEntry Path=""RalnotecTests\Kept.lnk"" Target=""%TargetPath%\fsx.exe"" />" &
            "<EndCondition />" &
            "<CreateStartMenuFolderEntry Name=""RalnotecTests"" />" &
            "<CopyFile FromFileName=""%TargetPath%\missing.exe"" ToFileName=""%TargetPath%\Rollback\missing.exe"" />" &
            "<CreateDirectory DirectoryPath=""%TargetPath%\Never"" />")
        ' What was there before the install, and what skipped actions never made, stays.
        Directory.CreateDirectory(Path.Combine(iSim, "Existing"))
        ' The start-menu folder already exists before the run, so rolling back its creation must
        ' keep it and Kept.lnk.
        Directory.CreateDirectory(StartMenu)
        File.WriteAllText(StartMenu & "\Kept.lnk", "")
        ' This file is where removals at reboot are queued. It is deleted first so that its
        ' absence afterwards shows the rollback queued nothing.
        Dim iPending = Path.Combine(If(Environment.GetEnvironmentVariable("TMPDIR"), "/tmp"), "PendingFileRenameOperations")
        File.Delete(iPending)

        Try
            Using iForm As New MainForm, iCloser As New DialogCloser
                Assert.False(New InstallerProfile("TEST_rollback").Execute(iForm))
                Assert.Equal(0, iForm.Step3_BigProgressBar.Value)
                ' The first dialog is the error for the failed copy, and the progress bar is back
                ' at 0.
                Assert.Equal("Error!", iCloser.Captions.First())
            End Using

            ' Only the original files plus the pre-existing Existing directory remain: Rollback is
            ' gone, terrain.old is renamed back and Never was never made.
            Assert.Equal({"Existing", "fsx.exe", "scenery.cfg", "terrain.cfg"}, Directory.GetFileSystemEntries(iSim).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            Assert.False(File.Exists(Path.Combine(iSim, "uninstall.iss")))
            Assert.True(File.Exists(StartMenu & "\Kept.lnk"))
            Assert.False(File.Exists(iPending))
            ' The in-memory configuration still has the original title, so the rename was rolled
            ' back as well.
            Assert.NotNull(SetupHelper.SceneryConfiguration.GetArea("Addon Scenery"))
        Finally
            DeleteProfile("TEST_rollback")
            If Directory.Exists(StartMenu) Then Directory.Delete(StartMenu, True)
        End Try
    End Sub

    <Fact>
    Public Sub Dialogs_Conditions_And_SuppressUninstall()
        ' ConfirmText comes first, which the profile check allows. The DialogCloser accepts the
        ' selection dialog, and the test expects std, the first listed value, so the pro block,
        ' Abort included, is skipped. After normalizing from 1, the merged area gets Local
        ' Scenery\std at layer 1 and Addon Scenery moves to layer 2. The closing SuppressUninstall
        ' stops any uninstall record from being written.
        Dim iSim = NewSimulatorFolder()
        WriteProfile("TEST_conditions",
            "<ConfirmText Text=""Licence terms"" />" &
            "<UserSelection Title=""Edition"" Description=""Choose"" Variable=""Edition"" Values=""std=Standard;pro=Professional"" />" &
            "<DisplayMessageBox Title=""Hello"" Text=""Edition chosen"" Type=""I"" />" &
            "<BeginCondition Variable=""Edition"" Value=""std"" />" &
            "<CreateDirectory DirectoryPath=""%TargetPath%\std"" />" &
            "<EndCondition />" &
            "<BeginCondition Variable=""Edition"" Value=""pro"" />" &
            "<Abort />" &
            "<CreateDirectory DirectoryPath=""%TargetPath%\pro"" />" &
            "<EndCondition />" &
            "<LoadSceneryConfiguration Path=""%TargetPath%\scenery.cfg"" />" &
            "<MergeSceneryConfigurationEntries Titles=""Default Terrain;Default Scenery"" MergedTitle=""Defaults"" MergedLocal=""Scenery\%Edition%"" MergeToLowestLayerNumber=""False"" DeleteOnUninstall=""True"" />" &
            "<NormalizeSceneryConfiguration LowestLayerNumber=""1"" />" &
            "<CreateStartMenuLinkEntry Path=""RalnotecTests\Missing.lnk"" Target=""%TargetPath%\missing.exe"" />" &
            "<SaveSceneryConfiguration Path=""%TargetPath%\scenery.cfg"" SaveSorted=""True"" SuppressUninstallLoad=""True"" />" &
            "<SuppressUninstall />")

        Try
            Using iForm As New MainForm, iCloser As New DialogCloser
                Assert.True(New InstallerProfile("TEST_conditions").Execute(iForm))
                Assert.Contains("Hello", iCloser.Captions)
                Assert.Contains("Installation Log", iCloser.Captions)
            End Using

            ' The choice is stored under the Custom_ prefix, while the profile refers to it as
            ' Edition.
            Assert.Equal("std", SetupHelper.Variable("Custom_Edition"))
            Assert.True(Directory.Exists(Path.Combine(iSim, "std")))
            Assert.False(Directory.Exists(Path.Combine(iSim, "pro")))
            Assert.StartsWith("[General]", File.ReadAllText(Path.Combine(iSim, "scenery.cfg")))
            Assert.EndsWith(
                "[Area.001]" & vbCrLf & "Title=Defaults" & vbCrLf & "Layer=1" & vbCrLf & "Active=TRUE" & vbCrLf & "Required=TRUE" & vbCrLf & "Local=Scenery\std" & vbCrLf & vbCrLf &
                "[Area.002]" & vbCrLf & "Title=Addon Scenery" & vbCrLf & "Layer=2" & vbCrLf & "Active=TRUE" & vbCrLf & "Required=FALSE" & vbCrLf & "Local=Addon Scenery",
                File.ReadAllText(Path.Combine(iSim, "scenery.cfg")))
            Assert.False(File.Exists(Path.Combine(iSim, "uninstall.iss")))
        Finally
            SetupHelper.HadError = False
            SetupHelper.SuppressUninstall = False
            DeleteProfile("TEST_conditions")
        End Try
    End Sub

    <Fact>
    Public Sub Profile_WithAConfirmTextAfterASystemChange_IsRefused()
        ' The two profiles hold the same actions in opposite order; only a ConfirmText after a
        ' system change is refused, and the check runs in the constructor, before anything
        ' executes.
        WriteProfile("TEST_confirm_late", "<CreateDirectory DirectoryPath=""x"" /><ConfirmText Text=""Licence terms"" />")
        WriteProfile("TEST_confirm_first", "<ConfirmText Text=""Licence terms"" /><CreateDirectory DirectoryPath=""x"" />")

        Try
            Dim iError = Assert.Throws(Of Exception)(Function() New InstallerProfile("TEST_confirm_late"))
            Assert.Equal("A confirmation action is not allowed after setup actions that perform system changes!", iError.Message)
            Assert.Equal("TEST_confirm_first", New InstallerProfile("TEST_confirm_first").Name)
        Finally
            DeleteProfile("TEST_confirm_late")
            DeleteProfile("TEST_confirm_first")
        End Try
    End Sub

    <Fact>
    Public Sub Profile_WithAnUnknownElement_IsRefused()
        ' The constructor rejects the unknown element even though a valid action comes before it.
        WriteProfile("TEST_unknown", "<CreateDirectory DirectoryPath=""x"" /><FormatDisk Drive=""C"" />")

        Try
            Dim iError = Assert.Throws(Of Exception)(Function() New InstallerProfile("TEST_unknown"))
            Assert.Contains("'FormatDisk' is not supported", iError.Message)
        Finally
            DeleteProfile("TEST_unknown")
        End Try
    End Sub

End Class
