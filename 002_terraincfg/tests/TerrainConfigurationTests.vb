''' <summary>
''' Tests the terrain.cfg editor through frmMain, through Facade and by running terraincfg.exe under
''' mono. Each test works on a fresh temporary copy of terrain.cfg. The layer list is compared as
''' text: one "id:name:mode" entry per row. Written files are compared with the text Expected
''' builds. Dialogs of the separate process are answered with xdotool.
''' </summary>
Public Class TerrainConfigurationTests

    Private Shared Function NewTerrainFolder() As String
        Dim iPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "terraincfg-tests-" & Guid.NewGuid.ToString("N"))).FullName
        File.Copy(Path.Combine(Application.StartupPath, "terrain.cfg"), Path.Combine(iPath, "terrain.cfg"))
        Return iPath
    End Function

    ''' <summary>
    ''' Joins each row's subitem texts with ":" and the rows with spaces, so the shipped file reads
    ''' as "1:water:0 2:runway:0 ...".
    ''' </summary>
    Private Shared Function Rows(pList As ListView) As String
        Return String.Join(" ", pList.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(":", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
    End Function

    ''' <summary>
    ''' Builds the file text Save must produce: five [Texture.n] blocks separated by a blank line,
    ''' with pModes(i) as the mode of block i+1. For example, Expected("0", ...) starts with
    ''' [Texture.1], Name=Water, FlattenMode=0.
    ''' </summary>
    Private Shared Function Expected(ParamArray pModes As String()) As String
        Return String.Join(vbCrLf & vbCrLf, {"Water", "Runway", "Urban", "Farmland", "Forest"}.Select(Function(n, i) "[Texture." & (i + 1) & "]" & vbCrLf & "Name=" & n & vbCrLf & "FlattenMode=" & pModes(i)))
    End Function

    ''' <summary>
    ''' The window started from the GUI: the path comes from settings.ini, the presets change the
    ''' Flatten-Mode column, and Save keeps a backup and rewrites the FlattenMode lines.
    ''' </summary>
    <Fact>
    Public Sub Window_ListsTheLayers_AppliesThePresets_AndSaves()
        Dim iFolder = NewTerrainFolder()
        Dim iCfg = iFolder & "\terrain.cfg"
        ' Stores the path in settings.ini. The form reads it from there, and the check at the end
        ' reads it back.
        Facade.SavePath(iCfg)
        ' Started from the GUI: no command-line arguments, whatever the test runner was given.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Global.terraincfg.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({}))

        ' Captions collects the caption of each dialog shown while the form is open, so one
        ' "Done!" is expected for each of the three clicks.
        Using iForm As New frmMain, iCloser As New DialogCloser(iForm)
            iForm.Show()
            Assert.Equal("1:water:0 2:runway:0 3:urban:1 4:farmland:1 5:forest:2", Rows(iForm.lvwLayer))

            ' The FSGlobalX preset leaves water at 0 and sets runway and urban to 2, farmland and
            ' forest to 3.
            iForm.cmdSetupFSGlobalX.PerformClick()
            Assert.Equal("1:water:0 2:runway:2 3:urban:2 4:farmland:3 5:forest:3", Rows(iForm.lvwLayer))

            iForm.cmdSave.PerformClick()
            ' Default restores only the list. The file keeps the preset values saved just before,
            ' as the check after the form closes shows.
            iForm.cmdSetupDefault.PerformClick()
            Assert.Equal("1:water:0 2:runway:0 3:urban:1 4:farmland:1 5:forest:2", Rows(iForm.lvwLayer))
            Assert.Equal({"Done!", "Done!", "Done!"}, iCloser.Captions)
            iForm.Hide()
        End Using

        Assert.Equal(Expected("0", "2", "2", "3", "3"), File.ReadAllText(Path.Combine(iFolder, "terrain.cfg")))
        ' Exactly one backup is made, and it holds the shipped file's original text, so it was
        ' taken before the rewrite.
        Dim iBackup = Directory.GetFiles(iFolder, "terrain.cfg.backup_*").Single()
        Assert.Equal(File.ReadAllText(Path.Combine(Application.StartupPath, "terrain.cfg")), File.ReadAllText(iBackup))
        Assert.Equal(iCfg, Facade.ReadPath())
    End Sub

    <Fact>
    Public Sub SilentStart_AppliesThePresetAndSavesWithoutAWindow()
        Dim iFolder = NewTerrainFolder()

        ' A single argument "folder;fsg.cfg" names the folder and the preset. The process must end
        ' with code 0 within 60 seconds, with no window answered.
        Using iProcess = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Application.StartupPath, "terraincfg.exe") & """ """ & iFolder & ";fsg.cfg""") With {.UseShellExecute = False})
            Assert.True(iProcess.WaitForExit(60000))
            Assert.Equal(0, iProcess.ExitCode)
        End Using

        Assert.Equal(Expected("0", "2", "2", "3", "3"), File.ReadAllText(Path.Combine(iFolder, "terrain.cfg")))
        Assert.Single(Directory.GetFiles(iFolder, "terrain.cfg.backup_*"))
    End Sub

    ''' <summary>
    ''' Started from the GUI with no settings.ini and no registry value, it asks for fsx.exe; Cancel
    ''' ends it without saving a path.
    ''' </summary>
    <Fact>
    Public Sub Window_WithNoKnownPath_EndsWhenTheFileDialogIsCancelled()
        ' The folder holds only the exe, so no settings.ini is there to supply a path.
        Dim iFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "terraincfg-tests-" & Guid.NewGuid.ToString("N"))).FullName
        File.Copy(Path.Combine(Application.StartupPath, "terraincfg.exe"), Path.Combine(iFolder, "terraincfg.exe"))

        Dim iStart As New ProcessStartInfo("mono", "terraincfg.exe") With {.UseShellExecute = False, .WorkingDirectory = iFolder}
        ' An empty registry of its own, whatever SetupPath this machine holds.
        iStart.EnvironmentVariables("MONO_REGISTRY_PATH") = iFolder

        Using iProcess = Process.Start(iStart),
              iCancel = Process.Start("xdotool", "search --sync --onlyvisible --name ""^Cancel$"" mousemove --window %1 5 5 click 1")
            ' xdotool's --sync waits for a visible window named Cancel and clicks it. Then the
            ' program must exit.
            Assert.True(iCancel.WaitForExit(60000))
            Assert.True(iProcess.WaitForExit(60000))
        End Using

        Assert.False(File.Exists(Path.Combine(iFolder, "settings.ini")))
    End Sub

    <Fact>
    Public Sub LoadTextureLayers_AddsARowOnlyForABlockWithIdNameAndMode()
        Dim iFile = Path.GetTempFileName()
        ' The [General] block is not a texture and gives no row. Block 8 lacks a FlattenMode and
        ' is dropped. Block 9 shows that key order does not matter.
        File.WriteAllLines(iFile, {"[General]", "Name=Not a texture", "FlattenMode=9",
                                   "[TEXTURE.7]", "  Name=Grass  ", "FlattenMode=Blend", "FlattenMode=2",
                                   "[Texture.8]", "Name=No mode",
                                   "[Texture.9]", "FlattenMode=1", "Name=Rock"})
        ' Setting CFGPath directly bypasses settings.ini.
        Facade.CFGPath = iFile

        Using iList As New ListView
            Facade.LoadTextureLayersToListView(iList)
            ' The section name matches regardless of case. The name is trimmed and lowercased, and
            ' so is the mode. The expected "blend" shows that the second FlattenMode=2 does not
            ' replace the first.
            Assert.Equal("7:grass:blend 9:rock:1", Rows(iList))
        End Using
        File.Delete(iFile)
    End Sub

    <Fact>
    Public Sub ReadPath_IsEmptyWithoutSettings()
        File.Delete(Path.Combine(Application.StartupPath, "settings.ini"))

        ' With settings.ini deleted from the startup folder, ReadPath returns an empty path
        ' instead of failing.
        Assert.Equal("", Facade.ReadPath())
    End Sub

    <Fact>
    Public Sub Logo_OpensTheWebSite()
        Dim iUrls = Path.Combine(If(Environment.GetEnvironmentVariable("TMPDIR"), "/tmp"), "xdg-open.urls")
        File.Delete(iUrls)

        Using iForm As New frmMain
            ' picLogo_Click is private, so it is invoked by reflection with no sender.
            GetType(frmMain).GetMethod("picLogo_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(iForm, {Nothing, EventArgs.Empty})
        End Using

        Dim iWaited = Stopwatch.StartNew()
        ' Polls every 100 ms for up to 10 seconds. If the file never appears, reading it below
        ' fails the test.
        Do Until File.Exists(iUrls) OrElse iWaited.ElapsedMilliseconds > 10000
            Threading.Thread.Sleep(100)
        Loop
        ' Exactly one URL, the site's address, must have been opened.
        Assert.Equal({"http://www.terrain-tools.example"}, File.ReadAllLines(iUrls))
    End Sub

End Class
