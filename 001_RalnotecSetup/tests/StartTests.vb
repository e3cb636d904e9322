''' <summary>
''' The setup started as a user starts it, in a folder of its own, answered through its windows
''' with xdotool: the update question, the self-copy and restart, the online update and Cancel.
''' </summary>
Public Class StartTests

    Private Shared Function XdoTool(pArguments As String) As String
        Using iProcess = Process.Start(New ProcessStartInfo("xdotool", pArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim iOutput = iProcess.StandardOutput.ReadToEnd()
            iProcess.WaitForExit()
            Return iOutput.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Waits for a window of that name (the dialogs' buttons are windows named by their text) and
    ''' clicks the newest.
    ''' </summary>
    Private Shared Sub Click(pWindowName As String)
        Dim iWaited = Stopwatch.StartNew()
        Dim iWindows = ""
        Do While iWindows = "" AndAlso iWaited.ElapsedMilliseconds < 60000
            Threading.Thread.Sleep(500)
            iWindows = XdoTool("search --onlyvisible --name ""^" & pWindowName & "$""")
        Loop
        Assert.True(iWindows <> "", "no window '" & pWindowName & "'")
        XdoTool("mousemove --window " & iWindows.Split(ControlChars.Lf).Last() & " 5 5 click 1")
    End Sub

    Private Shared Function NewSetupFolder(pUpdateUrl As String) As String
        Dim iFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ralnotec-setup-" & Guid.NewGuid.ToString("N"))).FullName
        For Each iFile In {"RalnotecSetup.exe", "DotNetZip.dll", "Interop.Shell32.dll", "Interop.IWshRuntimeLibrary.dll", "version.txt", "Doc/readme.txt", "Profiles/RALNOTEC_example.iss"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(iFolder, iFile)))
            File.Copy(Path.Combine(Application.StartupPath, iFile), Path.Combine(iFolder, iFile))
        Next
        File.WriteAllLines(Path.Combine(iFolder, "RalnotecSetup.cfg"), {"RALNOTEC", pUpdateUrl})
        Return iFolder
    End Function

    Private Shared Sub StartSetup(pFolder As String)
        Process.Start(New ProcessStartInfo("mono", "RalnotecSetup.exe") With {.UseShellExecute = False, .WorkingDirectory = pFolder}).Dispose()
    End Sub

    Private Shared Function CopiesSince(pStart As DateTime) As String()
        Return Directory.GetDirectories(Path.GetTempPath()).Where(Function(d) File.Exists(Path.Combine(d, "setup.dat")) AndAlso Directory.GetCreationTime(d) >= pStart).ToArray()
    End Function

    <Fact>
    Public Sub Start_CopiesItselfAndRestarts_OrUpdatesItself_AndCancels()
        Dim iListener As New TcpListener(IPAddress.Loopback, 0)
        iListener.Start()
        Dim iPort = CType(iListener.LocalEndpoint, IPEndPoint).Port
        iListener.Stop()

        ' No update: the setup copies exe, DLLs, Profiles and Doc into a new temp folder and
        ' restarts from there.
        Dim iStart = DateTime.Now.AddSeconds(-1)
        Dim iFolder = NewSetupFolder("http://127.0.0.1:" & iPort)
        StartSetup(iFolder)
        Click("No")
        Click("Cancel")
        Click("Yes")
        Dim iCopy = CopiesSince(iStart).Single()
        For Each iFile In {"RalnotecSetup.exe", "DotNetZip.dll", "Interop.Shell32.dll", "Interop.IWshRuntimeLibrary.dll", "Doc/readme.txt", "Profiles/RALNOTEC_example.iss"}
            Assert.True(File.Exists(Path.Combine(iCopy, iFile)), iFile)
        Next

        ' A newer version on the update server: it is unpacked into the temp folder, started, and
        ' copies itself back over the original folder.
        Dim iUpdate = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ralnotec-update-" & Guid.NewGuid.ToString("N"))).FullName
        File.WriteAllText(Path.Combine(iUpdate, "update.txt"), "2")
        Using iZip As New Ionic.Zip.ZipFile()
            iZip.AddDirectory(iFolder)
            iZip.UpdateEntry("version.txt", "2")
            iZip.Save(Path.Combine(iUpdate, "update.zip"))
        End Using
        Using iServer = Process.Start(New ProcessStartInfo("python3", "-m http.server --bind 127.0.0.1 " & iPort) With {.UseShellExecute = False, .WorkingDirectory = iUpdate, .RedirectStandardError = True, .RedirectStandardOutput = True})
            Try
                iStart = DateTime.Now.AddSeconds(-1)
                Threading.Thread.Sleep(1000)
                StartSetup(iFolder)
                Click("Yes")
                Click("OK")
                Click("OK")
                Click("Cancel")
                Click("Yes")
            Finally
                iServer.Kill()
            End Try
        End Using
        Assert.Equal("2", File.ReadAllText(Path.Combine(iFolder, "version.txt")))
        Assert.Equal(SetupHelper.GetPath(iFolder), File.ReadAllText(Path.Combine(CopiesSince(iStart).Single(), "setup.dat")))
    End Sub

End Class
