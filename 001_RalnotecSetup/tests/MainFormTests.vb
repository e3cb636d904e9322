''' <summary>
''' Drives MainForm through its wizard steps by clicking its buttons directly, with the command line
''' replaced through reflection and setup.dat written beside the binaries. Each test first sets
''' shared SetupHelper state and writes profiles, then shows the form and pumps messages so its
''' start-up code runs, and asserts which panel is visible. Finally removes setup.dat and the
''' profiles.
''' </summary>
Public Class MainFormTests

    ''' <summary>
    ''' Sets the non-public command-line collection of the Visual Basic application object by
    ''' reflection, so the form reads pArgs as its arguments; with no arguments, no profile is
    ''' fixed.
    ''' </summary>
    Private Shared Sub SetCommandLine(ParamArray pArgs As String())
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Global.Ralnotec.Setup.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(pArgs))
    End Sub

    ''' <summary>
    ''' The restarted copy of the setup (setup.dat beside it): the start sets the variables, step 1
    ''' lists the profiles of the installer key, the target folder is checked, and the drive step
    ''' lists the drives. Install itself ends the process, so the walk stops before it.
    ''' </summary>
    <Fact>
    Public Sub RestartedSetup_WalksFromProductSelectionToTheDriveStep()
        Dim iSim = NewSimulatorFolder()
        SetupHelper.Variable("TargetPath") = ""
        Environment.CurrentDirectory = Application.StartupPath
        File.WriteAllText(SetupHelper.GetStartupPath & "setup.dat", "")
        ' The registry key does not exist, so no folder is filled in and the path has to be typed.
        ' Only the RALNOTEC_ profiles match the installer key, and OTHER_hidden must not be
        ' listed.
        WriteProfile("RALNOTEC_wizard", "<CreateDirectory DirectoryPath=""%TargetPath%\x"" />",
                     "RequiresTargetPath=""True"" TargetPathName=""Test Sim"" TargetPathValidationFile=""fsx.exe"" TargetPathRegistryKeys=""HKEY_LOCAL_MACHINE\SOFTWARE\RalnotecTests\Missing"" UninstallPath=""%TargetPath%""")
        WriteProfile("RALNOTEC_other", "", "RequiresTargetPath=""True"" TargetPathName=""Other Sim"" TargetPathValidationFile=""other.exe"" UninstallPath=""%TargetPath%""")
        WriteProfile("OTHER_hidden", "")
        SetCommandLine()

        Try
            ' The main form is passed as ignored, so only the error boxes get answered.
            Using iForm As New MainForm, iCloser As New DialogCloser(iForm)
                iForm.Show()
                ' Pumps messages so the form's start-up code runs before the checks.
                Application.DoEvents()

                Assert.Equal("RALNOTEC", SetupHelper.InstallerKey)
                Assert.Equal(Application.StartupPath, SetupHelper.Variable("WorkingDirectory"))
                Assert.Equal(Environment.GetEnvironmentVariable("WINDIR"), SetupHelper.Variable("WindowsDirectory"))
                Assert.Equal({"Example Scenery", "RALNOTEC_other", "RALNOTEC_wizard"}, iForm.Step1_SelectVersionField.Items.Cast(Of Object).Select(Function(p) p.ToString()).OrderBy(Function(p) p))
                Assert.NotEmpty(iForm.Step2_InstallationDriveField.Items)

                ' With nothing selected, Next shows an error and stays on step 1.
                iForm.NextBtn.PerformClick()
                Assert.True(iForm.Step1Panel.Visible)

                iForm.Step1_SelectVersionField.SelectedItem = iForm.Step1_SelectVersionField.Items.Cast(Of Object).First(Function(p) p.ToString() = "RALNOTEC_wizard")
                iForm.NextBtn.PerformClick()
                Assert.True(iForm.StepXPanel.Visible)
                Assert.Equal("Test Sim Location:", iForm.StepX_TargetPathLabel.Text)

                ' A missing folder and a folder without fsx.exe are both refused with an error.
                iForm.StepX_TargetPathField.Text = Path.Combine(iSim, "missing")
                iForm.NextBtn.PerformClick()
                Directory.CreateDirectory(Path.Combine(iSim, "empty"))
                iForm.StepX_TargetPathField.Text = Path.Combine(iSim, "empty")
                iForm.NextBtn.PerformClick()
                Assert.True(iForm.StepXPanel.Visible)

                iForm.StepX_TargetPathField.Text = iSim
                iForm.NextBtn.PerformClick()
                Assert.True(iForm.Step2Panel.Visible)
                ' A folder holding the validation file is accepted and becomes TargetPath.
                Assert.Equal(iSim, SetupHelper.Variable("TargetPath"))

                ' Going back from step 2 and forward again returns to step 2.
                iForm.PreviousBtn.PerformClick()
                Assert.True(iForm.StepXPanel.Visible)
                iForm.NextBtn.PerformClick()

                ' In this test the install click leaves step 2 shown.
                iForm.InstallBtn.PerformClick()
                Assert.True(iForm.Step2Panel.Visible)
                Application.DoEvents()

                ' Back in step 1, another product asks for its own folder.
                iForm.PreviousBtn.PerformClick()
                ' The second click moves from the folder step back to product selection.
                iForm.PreviousBtn.PerformClick()
                iForm.Step1_SelectVersionField.SelectedItem = iForm.Step1_SelectVersionField.Items.Cast(Of Object).First(Function(p) p.ToString() = "RALNOTEC_other")
                iForm.NextBtn.PerformClick()
                Assert.True(iForm.StepXPanel.Visible)
                Assert.Equal("Other Sim Location:", iForm.StepX_TargetPathLabel.Text)

                ' Four errors in total are expected across the walk.
                Assert.Equal({"Error!", "Error!", "Error!", "Error!"}, iCloser.Captions)
                iForm.Hide()
            End Using
        Finally
            File.Delete(SetupHelper.GetStartupPath & "setup.dat")
            DeleteProfile("RALNOTEC_wizard")
            DeleteProfile("RALNOTEC_other")
            DeleteProfile("OTHER_hidden")
        End Try
    End Sub

    <Fact>
    Public Sub FixedProfile_SkipsTheProductSelection()
        SetupHelper.Variable("TargetPath") = ""
        Environment.CurrentDirectory = Application.StartupPath
        File.WriteAllText(SetupHelper.GetStartupPath & "setup.dat", "")
        WriteProfile("RALNOTEC_fixed", "", "RequiresTargetPath=""True"" TargetPathName=""Test Sim"" TargetPathValidationFile=""fsx.exe"" UninstallPath=""""")
        SetCommandLine("RALNOTEC_fixed")

        Try
            Using iForm As New MainForm
                iForm.Show()
                Application.DoEvents()

                ' A profile named on the command line starts at the folder step, and Previous is
                ' disabled because there is no selection step to return to.
                Assert.True(iForm.StepXPanel.Visible)
                Assert.False(iForm.Step1Panel.Visible)
                Assert.False(iForm.PreviousBtn.Enabled)
                iForm.Hide()
            End Using
        Finally
            File.Delete(SetupHelper.GetStartupPath & "setup.dat")
            DeleteProfile("RALNOTEC_fixed")
        End Try
    End Sub

End Class
