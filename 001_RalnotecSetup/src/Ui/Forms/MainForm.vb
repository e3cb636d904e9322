Imports System.IO
Imports System.Reflection
Imports Ionic.Zip
Imports Ralnotec.Setup.Helpers
Imports Ralnotec.Setup.Installer
Imports Ralnotec.Setup.Uninstaller

Namespace Ui.Forms
''' <summary>
''' MainForm drives a wizard in one window whose panels are shown one at a time; CurrentStep records
''' which panel is active (1 profile choice, 100 target folder, 2 drive, 3 install, 91 uninstall),
''' and the button handlers branch on that code.
''' </summary>
Public Class MainForm

#Region "Properties"

    ''' <summary>
    ''' Read from version.txt in the startup folder; stays 0 when that file is absent, so any
    ''' positive number in the downloaded update.txt counts as newer.
    ''' </summary>
    Private Property Version As Integer = 0
    ''' <summary>
    ''' True when setup.dat exists in the startup folder, which marks this process as the copy that
    ''' an earlier launch placed in a temp folder and started.
    ''' </summary>
    Private Property ProceedSetup As Boolean = False
    ''' <summary>
    ''' Set either from the single command-line argument or from the Step 1 selection; MoveToStepX,
    ''' MoveToStep2 and MoveToStep3 read its members, so they must only run after it is assigned.
    ''' </summary>
    Private Property InstallerProfile As InstallerProfile = Nothing
    ''' <summary>
    ''' True only when exactly one command-line argument is given; Step 1 is then skipped and
    ''' Previous cannot go back to it.
    ''' </summary>
    Private Property HasFixedProfile As Boolean = False
    ''' <summary>
    ''' Root of the chosen drive without its trailing backslash, e.g. "C:".
    ''' </summary>
    Private Property InstallationDrive As String = ""
    ''' <summary>
    ''' In install mode, the path from the first line of setup.dat, passed through GetPath; it is
    ''' non-empty only in a copy started after an update, and names the folder the updated files are
    ''' copied back to.
    ''' </summary>
    Private Property UpdateCopyPath As String = ""
    Private Property IsUninstallMode As Boolean = False
    ''' <summary>
    ''' Created up front but only loaded in MainForm_Load when uninstall mode is detected.
    ''' </summary>
    Private Property UninstallerProfile As New UninstallerProfile
    Private Property CurrentStep As Byte = 0
    ''' <summary>
    ''' Set once the target-folder panel has been shown, so Previous on the drive step returns to
    ''' that panel instead of Step 1.
    ''' </summary>
    Private Property ManualTargetPath As Boolean = False

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills the product list with one InstallerProfile per Profiles\&lt;InstallerKey&gt;_*.iss
    ''' file, each built from the name GetFileName returns with False; GetFiles raises if the
    ''' Profiles folder does not exist.
    ''' </summary>
    Private Sub LoadProfiles()
        Dim tmpProfile As InstallerProfile = Nothing

        Step1_SelectVersionField.Items.Clear()

        ' Concatenation relies on GetStartupPath ending with a path separator.
        Dim tmpFiles() As String = Directory.GetFiles(SetupHelper.GetStartupPath & "Profiles", SetupHelper.InstallerKey & "_*.iss")
        Dim tmpFile As String

        For Each tmpFile In tmpFiles
            tmpProfile = New InstallerProfile(SetupHelper.GetFileName(tmpFile, False))
            Step1_SelectVersionField.Items.Add(tmpProfile)
        Next
    End Sub

    ''' <summary>
    ''' Fills the drive list with the root DirectoryInfo of each drive except CD-ROM drives;
    ''' InstallBtn_Click later cuts the last character of the item's text, e.g. "C:\" becomes "C:".
    ''' </summary>
    Private Sub LoadDrives()
        Step2_InstallationDriveField.Items.Clear()

        With System.IO.DriveInfo.GetDrives()
            Dim oDrive As System.IO.DriveInfo

            For I As Integer = 0 To .Length - 1
                oDrive = .GetValue(I)

                If oDrive.DriveType = IO.DriveType.CDRom Then Continue For

                Step2_InstallationDriveField.Items.Add(oDrive.RootDirectory)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Only shows the product panel in the normal install flow; uninstall mode and a fixed profile
    ''' are redirected before any panel changes.
    ''' </summary>
    Private Sub MoveToStep1()
        If IsUninstallMode Then
            MoveToStepU()
            Exit Sub
        ElseIf HasFixedProfile Then
            MoveToStepX(False)
            Exit Sub
        End If

        StepXPanel.Visible = False
        Step2Panel.Visible = False
        Step3Panel.Visible = False
        StepUPanel.Visible = False
        InstallBtn.Visible = False

        With Step1Panel
            NextBtn.Visible = True
            FinishBtn.Visible = False
            CancelBtn.Visible = True
            PreviousBtn.Visible = True
            ' Step 1 is the first page, so Previous is shown but disabled.
            PreviousBtn.Enabled = False
            ' Every panel is placed at the same position and size, so the wizard pages replace
            ' each other in place.
            .Left = 12
            .Top = 112
            .Width = 608
            .Height = 312
            .Visible = True
        End With

        ' Code 1 lets NextBtn_Click validate the product selection.
        CurrentStep = 1
    End Sub

    ''' <summary>
    ''' Moving forward, this step is skipped straight to the drive step when TargetPath is already
    ''' set, when the profile needs no target path, or when a registry key yields a path;
    ''' pWalkingBack True skips all detection so the user can edit the path shown.
    ''' </summary>
    Private Sub MoveToStepX(ByVal pWalkingBack As Boolean)
        'This method tries automatically to find and set the target path if possible.
        If Not pWalkingBack Then
            'First check if target path already set
            If SetupHelper.Variable("TargetPath").Length > 0 Then
                MoveToStep2()
                Exit Sub
            ElseIf Not InstallerProfile.RequiresTargetPath Then
                MoveToStep2()
                Exit Sub
            ElseIf InstallerProfile.TargetPathRegistryKeys.Length > 0 Then
                'Only need one entry that is found!
                Dim tmpRegKeys() As String = InstallerProfile.TargetPathRegistryKeys.Split(";")
                ' Keys are semicolon-separated and tried in order, stopping at the first one
                ' ReadRegistryKey reports as found; e.g. "A;B" reads A and only tries B if A is
                ' not found.
                Dim tmpReturnValue As String = ""

                For Each tmpRegKey As String In tmpRegKeys
                    If SetupHelper.ReadRegistryKey(tmpRegKey, tmpReturnValue) Then Exit For
                Next

                ' An empty or Nothing result falls through to the manual folder panel.
                If Not tmpReturnValue Is Nothing AndAlso tmpReturnValue.Length > 0 Then
                    tmpReturnValue = SetupHelper.GetPath(tmpReturnValue)

                    ' The trailing separator that GetPath leaves is cut off, e.g. "D:\Games\X\" is
                    ' stored as "D:\Games\X".
                    SetupHelper.Variable("TargetPath") = tmpReturnValue.Substring(0, tmpReturnValue.Length - 1)
                    MoveToStep2()
                    Exit Sub
                End If
            End If
        End If

        ' Reached when detection found nothing or when walking back.
        ManualTargetPath = True

        If Not pWalkingBack Then
            Step1Panel.Visible = False
        End If

        StepXPanel.Visible = True
        Step2Panel.Visible = False
        Step3Panel.Visible = False
        StepUPanel.Visible = False
        InstallBtn.Visible = False

        With StepXPanel
            NextBtn.Visible = True
            FinishBtn.Visible = False
            CancelBtn.Visible = True
            PreviousBtn.Visible = True
            ' With a fixed profile there is no Step 1 to return to.
            PreviousBtn.Enabled = Not HasFixedProfile
            .Left = 12
            .Top = 112
            .Width = 608
            .Height = 312
            .Visible = True
        End With

        StepX_Title.Text = "Browse " & InstallerProfile.TargetPathName & " Folder"
        StepX_TargetPathLabel.Text = InstallerProfile.TargetPathName & " Location:"
        ' Prefilled with any TargetPath set earlier, e.g. from a previous visit to this panel.
        StepX_TargetPathField.Text = SetupHelper.Variable("TargetPath")
        ' Code 100 marks the target-folder step for the Next and Previous handlers.
        CurrentStep = 100
    End Sub

    ''' <summary>
    ''' Drive selection page; Install replaces Next here, and Previous goes back to either the
    ''' folder panel or Step 1.
    ''' </summary>
    Private Sub MoveToStep2()
        Step1Panel.Visible = False
        StepXPanel.Visible = False
        Step3Panel.Visible = False
        StepUPanel.Visible = False
        InstallBtn.Visible = True

        With Step2Panel
            NextBtn.Visible = False
            FinishBtn.Visible = False
            CancelBtn.Visible = True
            PreviousBtn.Visible = True
            PreviousBtn.Enabled = True
            .Left = 12
            .Top = 112
            .Width = 608
            .Height = 312
            .Visible = True
        End With

        Step2_Description.Text = "Please choose the drive that you want " & InstallerProfile.Name & " to be installed on:"
        CurrentStep = 2
    End Sub

    ''' <summary>
    ''' Runs the whole installation inside this call; on success the form is hidden, a reboot is
    ''' offered and the process ends, and on failure the process ends at once without a message.
    ''' </summary>
    Private Sub MoveToStep3()
        Step1Panel.Visible = False
        StepXPanel.Visible = False
        Step2Panel.Visible = False
        StepUPanel.Visible = False
        InstallBtn.Visible = False

        With Step3Panel
            NextBtn.Visible = False
            FinishBtn.Visible = True
            CancelBtn.Visible = False
            PreviousBtn.Visible = False
            PreviousBtn.Enabled = False
            FinishBtn.Enabled = False
            .Left = 12
            .Top = 112
            .Width = 608
            .Height = 312
            .Visible = True
        End With

        Step3_Description.Text = InstallerProfile.Name & " is being installed. Due to data size and depending on your system, this may take some time."
        CurrentStep = 3

        ' Execute receives this form and blocks until the installation finishes.
        If InstallerProfile.Execute(Me) Then
            Step3_ProgressLabel.Text = "Finished."
            FinishBtn.Enabled = True
        Else
            End
        End If

        ' Hidden before the reboot question, since the process ends right after it whatever the
        ' answer.
        Me.Hide()

        If MessageBox.Show("Setup recommends to reboot your system now. Do you want to reboot now?", "Reboot!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            SetupHelper.Reboot()
        End If

        End
    End Sub

    ''' <summary>
    ''' Runs the uninstall inside this call; on failure the error is reported and written to a file,
    ''' and only when UninstallNeedsReboot is set does it offer a reboot and end the process,
    ''' otherwise the form stays open.
    ''' </summary>
    Private Sub MoveToStepU()
        Step1Panel.Visible = False
        StepXPanel.Visible = False
        Step2Panel.Visible = False
        Step3Panel.Visible = False
        InstallBtn.Visible = False

        With StepUPanel
            NextBtn.Visible = False
            FinishBtn.Visible = True
            CancelBtn.Visible = False
            PreviousBtn.Visible = False
            PreviousBtn.Enabled = False
            FinishBtn.Enabled = False
            .Left = 12
            .Top = 112
            .Width = 608
            .Height = 312
            .Visible = True
        End With

        StepU_Description.Text = UninstallerProfile.Name & " is being uninstalled. Due to data size and depending on your system, this may take some time."
        ' Code 91 matches no case in the button handlers, so Previous, Next and Install do nothing
        ' on this step.
        CurrentStep = 91

        If UninstallerProfile.Execute(Me) Then
            StepU_ProgressLabel.Text = "Finished."
            FinishBtn.Enabled = True
        Else
            MessageBox.Show("An error occured. Uninstall wasn't completely successfully!", "Unexpected Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' LastException may be Nothing after a failure, in which case no file is written.
            If Not SetupHelper.LastException Is Nothing Then
                ' exception.txt in the startup folder holds the type name, the message and the
                ' stack trace, separated by CRLF.
                File.WriteAllText(SetupHelper.GetStartupPath & "exception.txt",
                                  SetupHelper.LastException.GetType().ToString() & vbCrLf &
                                  SetupHelper.LastException.Message & vbCrLf &
                                  SetupHelper.LastException.StackTrace)
            End If
        End If

        If SetupHelper.UninstallNeedsReboot Then
            Me.Hide()

            If MessageBox.Show("Setup needs to reboot to perform last configuration steps. Do you want to reboot now?", "Reboot!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                SetupHelper.Reboot()
            End If

            End
        End If
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Runs before the form is shown and picks the flow: a first install launch copies setup to a
    ''' fresh temp folder (optionally updated online) and starts it there, a first uninstall launch
    ''' does the same with the uninstaller, and the started copy, seeing setup.dat, goes on to the
    ''' wizard; each first launch calls End, so Shown never fires for it.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A new GUID folder under the temp path, with a trailing backslash, so each launch gets
        ' its own empty folder.
        Dim setupCopyPath As String = SetupHelper.GetPath(Path.GetTempPath) & Guid.NewGuid.ToString & "\"

        Dim tmpUpdateFailed As Boolean = False
        Dim tmpRunNormalSetup As Boolean = True
        Dim tmpExecutableFileName As String = SetupHelper.GetFileName(Assembly.GetExecutingAssembly.Location, True)
        ' Cuts at the last dot, e.g. "Setup.exe" becomes "Setup" and the configuration file is
        ' "Setup.cfg".
        Dim tmpConfigurationPath As String = tmpExecutableFileName.Substring(0, tmpExecutableFileName.LastIndexOf("."))

        SetupHelper.LoadConfiguration(tmpConfigurationPath & ".cfg")

        ' A version.txt whose text is not a number makes the conversion throw.
        If File.Exists(SetupHelper.GetStartupPath & "version.txt") Then Version = CType(File.ReadAllText(SetupHelper.GetStartupPath & "version.txt"), Integer)

        ' Stored in SetupHelper's variable table for the later install and uninstall steps.
        SetupHelper.Variable("WindowsDirectory") = My.Application.GetEnvironmentVariable("WINDIR")
        SetupHelper.Variable("ApplicationData") = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        SetupHelper.Variable("AllUsersProfile") = My.Application.GetEnvironmentVariable("ALLUSERSPROFILE")
        SetupHelper.Variable("CurrentUserMyDocuments") = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' WorkingDirectory drops the trailing separator, and StartupDrive keeps the first two
        ' characters, e.g. "C:".
        SetupHelper.Variable("WorkingDirectory") = SetupHelper.GetStartupPath.Substring(0, SetupHelper.GetStartupPath.Length - 1)
        SetupHelper.Variable("StartupDrive") = SetupHelper.GetStartupPath.Substring(0, 2)

        ' Strips one trailing backslash so TempDirectory has the same form as the other folder
        ' variables.
        If Path.GetTempPath.EndsWith("\") Then
            SetupHelper.Variable("TempDirectory") = Path.GetTempPath.Substring(0, Path.GetTempPath.Length - 1)
        Else
            SetupHelper.Variable("TempDirectory") = Path.GetTempPath
        End If

        IsUninstallMode = False
        'First of all, check if application is run in uninstall mode
        If File.Exists(SetupHelper.GetStartupPath & "uninstall.iss") Then
            ' The presence of uninstall.iss alone selects uninstall mode.
            IsUninstallMode = True
        End If

        'Then check if we have a setup that should just proceed to application in use! Check only for setup.dat bc this has nothing to do with any profiles. A profile is checked at main setup.
        If File.Exists(SetupHelper.GetStartupPath & "setup.dat") Then
            ProceedSetup = True

            Dim tmpSetupVars() As String = File.ReadAllLines(SetupHelper.GetStartupPath & "setup.dat")

            ' An empty setup.dat or an empty first line leaves both paths unset; the same line
            ' means the uninstall folder in uninstall mode and the copy-back folder in install
            ' mode.
            If tmpSetupVars.Length > 0 AndAlso tmpSetupVars(0).Length > 0 Then
                If IsUninstallMode Then
                    SetupHelper.UninstallPath = SetupHelper.GetPath(tmpSetupVars(0))
                Else
                    UpdateCopyPath = SetupHelper.GetPath(tmpSetupVars(0))
                End If
            End If
        End If

        If IsUninstallMode Then
            UninstallerProfile.Load()
        Else
            'Check if the setup run with a profile passed via command line.
            If My.Application.CommandLineArgs.Count = 1 Then
                ' Zero or several arguments leave the profile unset, so the user chooses it in
                ' Step 1.
                HasFixedProfile = True
                InstallerProfile = New InstallerProfile(My.Application.CommandLineArgs(0))
            End If
        End If

        ' First install launch: everything below prepares the temp copy and ends this process.
        If Not IsUninstallMode AndAlso Not ProceedSetup Then
            If Not Directory.Exists(setupCopyPath) Then
                Directory.CreateDirectory(setupCopyPath)
            End If

            If (MessageBox.Show("Do you want to check for online updates? This is recommended, as we continously improve our software!", "Auto-Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                Dim tmpUpdateFileDest As String = setupCopyPath & "update.zip"
                Dim tmpVersionFileDest As String = setupCopyPath & "update.txt"
                Dim tmpZipFile As ZipFile = Nothing
                Dim tmpVersion As Integer = 0

                ' Each download is tried at most twice before the update counts as failed.
                If Not SetupHelper.DownloadFile(SetupHelper.UpdatePath & "/update.txt", tmpVersionFileDest, "", "", "") Then
                    If Not SetupHelper.DownloadFile(SetupHelper.UpdatePath & "/update.txt", tmpVersionFileDest, "", "", "") Then
                        tmpUpdateFailed = True
                    End If
                End If

                If Not tmpUpdateFailed Then
                    ' E.g. Version 5 and update.txt containing "6" starts the update; "5" or lower
                    ' reports the setup as current.
                    tmpVersion = CType(File.ReadAllText(tmpVersionFileDest), Integer)

                    If tmpVersion > Version Then
                        MessageBox.Show("A newer version is available and will be configured now!", "Auto-Update", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        If SetupHelper.DownloadFile(SetupHelper.UpdatePath & "/update.zip", tmpUpdateFileDest, "", "", "") OrElse _
                           SetupHelper.DownloadFile(SetupHelper.UpdatePath & "/update.zip", tmpUpdateFileDest, "", "", "") Then
                            ' The archive is disposed in Finally so it is released before the zip
                            ' file is deleted.
                            tmpZipFile = New ZipFile(tmpUpdateFileDest)

                            With tmpZipFile
                                Try
                                    .ExtractAll(setupCopyPath)
                                Finally
                                    .Dispose()
                                End Try
                            End With

                            File.Delete(tmpUpdateFileDest)

                            ' The extracted update replaces the copy of the local files below.
                            tmpRunNormalSetup = False
                        End If

                        MessageBox.Show("Update configuration completed, now starting the newest version of setup!", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("You already run the latest version of setup!", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                If tmpUpdateFailed Then
                    MessageBox.Show("Automatic Update failed! Setup will continue without updating itself.", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

            ' The temp folder is new, so File.Copy without overwrite does not meet existing files.
            If tmpRunNormalSetup Then
                Directory.CreateDirectory(setupCopyPath & "Profiles")
                Directory.CreateDirectory(setupCopyPath & "Doc")
                File.Copy(SetupHelper.GetStartupPath & "DotNetZip.dll", setupCopyPath & "DotNetZip.dll")
                File.Copy(SetupHelper.GetStartupPath & "Interop.Shell32.dll", setupCopyPath & "Interop.Shell32.dll")
                File.Copy(SetupHelper.GetStartupPath & "Interop.IWshRuntimeLibrary.dll", setupCopyPath & "Interop.IWshRuntimeLibrary.dll")
                File.Copy(SetupHelper.GetStartupPath & tmpExecutableFileName, setupCopyPath & tmpExecutableFileName)

                For Each tmpProfile In Directory.GetFiles(SetupHelper.GetStartupPath & "Profiles", "*.iss")
                    File.Copy(tmpProfile, setupCopyPath & "Profiles\" & SetupHelper.GetFileName(tmpProfile, True))
                Next

                For Each tmpDocument In Directory.GetFiles(SetupHelper.GetStartupPath & "Doc")
                    File.Copy(tmpDocument, setupCopyPath & "Doc\" & SetupHelper.GetFileName(tmpDocument, True))
                Next
            End If

            ' An empty setup.dat makes the started copy take the ProceedSetup path.
            File.Create(setupCopyPath & "setup.dat").Close()

            If Not tmpRunNormalSetup Then
                ' After an update, setup.dat holds the original startup folder, which the started
                ' copy reads as UpdateCopyPath.
                File.WriteAllText(setupCopyPath & "setup.dat", SetupHelper.GetStartupPath)
            End If

            If HasFixedProfile Then
                ' The profile argument is wrapped in quotes so a path with spaces stays one
                ' argument.
                Process.Start(setupCopyPath & tmpExecutableFileName, """" & My.Application.CommandLineArgs(0) & """")
                End
            Else
                Process.Start(setupCopyPath & tmpExecutableFileName)
                End
            End If
        ElseIf ProceedSetup AndAlso Not IsUninstallMode AndAlso UpdateCopyPath.Length > 0 Then
            ' Started copy after an update: its files, including version.txt, overwrite those in
            ' the original folder so that a later launch there compares against the new version;
            ' the wizard then continues here.
            Try
                File.Copy(SetupHelper.GetStartupPath & "DotNetZip.dll", UpdateCopyPath & "DotNetZip.dll", True)
                File.Copy(SetupHelper.GetStartupPath & "Interop.Shell32.dll", UpdateCopyPath & "Interop.Shell32.dll", True)
                File.Copy(SetupHelper.GetStartupPath & "Interop.IWshRuntimeLibrary.dll", UpdateCopyPath & "Interop.IWshRuntimeLibrary.dll", True)
                File.Copy(SetupHelper.GetStartupPath & tmpExecutableFileName, UpdateCopyPath & tmpExecutableFileName, True)
                File.Copy(SetupHelper.GetStartupPath & "version.txt", UpdateCopyPath & "version.txt", True)

                For Each tmpProfile In Directory.GetFiles(SetupHelper.GetStartupPath & "Profiles", "*.iss")
                    File.Copy(tmpProfile, UpdateCopyPath & "Profiles\" & SetupHelper.GetFileName(tmpProfile, True), True)
                Next

                For Each tmpDocument In Directory.GetFiles(SetupHelper.GetStartupPath & "Doc", "*.*")
                    File.Copy(tmpDocument, UpdateCopyPath & "Doc\" & SetupHelper.GetFileName(tmpDocument, True), True)
                Next
            Catch ex As Exception
            End Try
        End If

        If IsUninstallMode AndAlso ProceedSetup Then
            ' Only the started uninstall copy asks for confirmation; answering No ends the
            ' process.
            If (MessageBox.Show("Do you really want to uninstall '" & UninstallerProfile.Name & "'?", "Uninstall?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then
                End
            End If
        End If

        ' First uninstall launch: the uninstaller, its libraries and uninstall.iss are copied to
        ' the temp folder with setup.dat naming the original folder, the copy is started, and this
        ' process ends, so the uninstall runs from outside the startup folder.
        If IsUninstallMode AndAlso Not ProceedSetup Then
            If Not Directory.Exists(setupCopyPath) Then
                Directory.CreateDirectory(setupCopyPath)
            End If

            File.WriteAllText(setupCopyPath & "setup.dat", SetupHelper.GetStartupPath)
            File.Copy(SetupHelper.GetStartupPath & "uninstall.iss", setupCopyPath & "uninstall.iss")
            File.Copy(SetupHelper.GetStartupPath & "DotNetZip.dll", setupCopyPath & "DotNetZip.dll")
            File.Copy(SetupHelper.GetStartupPath & "Interop.Shell32.dll", setupCopyPath & "Interop.Shell32.dll")
            File.Copy(SetupHelper.GetStartupPath & "Interop.IWshRuntimeLibrary.dll", setupCopyPath & "Interop.IWshRuntimeLibrary.dll")
            File.Copy(SetupHelper.GetStartupPath & "Uninstall.exe", setupCopyPath & "Uninstall.exe")
            Process.Start(setupCopyPath & "Uninstall.exe")

            End
        End If
    End Sub

    ''' <summary>
    ''' Shows the first page once the form is visible; the drive list is filled before any install
    ''' page because the drive step reads it.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If IsUninstallMode Then
            MoveToStepU()
        Else
            LoadDrives()

            If HasFixedProfile Then
                MoveToStepX(False)
            Else
                LoadProfiles()
                MoveToStep1()
            End If
        End If
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        If MessageBox.Show("Do you really want to cancel setup?", "Question!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            End
        End If
    End Sub

    ''' <summary>
    ''' Only the target-folder and drive steps go back; on the drive step, return to the folder
    ''' panel if it was shown, otherwise to Step 1 unless the profile is fixed.
    ''' </summary>
    Private Sub PreviousBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousBtn.Click
        Select Case CurrentStep
            Case 100
                If Not HasFixedProfile Then
                    MoveToStep1()
                End If

            Case 2
                If ManualTargetPath Then
                    MoveToStepX(True)
                ElseIf Not HasFixedProfile Then
                    MoveToStep1()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Validates the current step and moves forward; only Step 1 and the target-folder step use
    ''' Next.
    ''' </summary>
    Private Sub NextBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextBtn.Click
        Dim strPath As String = ""

        Select Case CurrentStep
            Case 1
                If Step1_SelectVersionField.SelectedItem Is Nothing Then
                    MessageBox.Show("Please choose the product you want to install!", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                'Another product finds and checks its own target path.
                If InstallerProfile IsNot Step1_SelectVersionField.SelectedItem Then SetupHelper.Variable("TargetPath") = ""
                ' The IsNot check above compares object references, so picking a different profile
                ' clears TargetPath and MoveToStepX detects it again, while choosing the same one
                ' again keeps the path.
                InstallerProfile = CType(Step1_SelectVersionField.SelectedItem, InstallerProfile)

                MoveToStepX(False)

            Case 100

                ' The folder must exist and, when the profile names a validation file, must
                ' contain that file.
                If Not Directory.Exists(StepX_TargetPathField.Text) Then
                    MessageBox.Show("The selected directory doesn't exist!", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                ElseIf InstallerProfile.TargetPathValidationFile.Length > 0 AndAlso Not File.Exists(SetupHelper.GetPath(StepX_TargetPathField.Text) & InstallerProfile.TargetPathValidationFile) Then
                    MessageBox.Show("The selected directory is not the correct root directory for " & InstallerProfile.TargetPathName & "!", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                strPath = SetupHelper.GetPath(StepX_TargetPathField.Text)
                ' Stored without its trailing separator, e.g. "D:\Games\X\" becomes "D:\Games\X".
                SetupHelper.Variable("TargetPath") = strPath.Substring(0, strPath.Length - 1)

                MoveToStep2()
        End Select
    End Sub

    Private Sub InstallBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstallBtn.Click
        Select Case CurrentStep
            Case 2
                If Step2_InstallationDriveField.SelectedItem Is Nothing Then
                    MessageBox.Show("Please choose the drive you want '" & InstallerProfile.Name & "' to be installed on!", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                InstallationDrive = Step2_InstallationDriveField.SelectedItem.ToString
                ' Cuts the root's trailing backslash, e.g. "C:\" becomes "C:".
                InstallationDrive = InstallationDrive.Substring(0, InstallationDrive.Length - 1)
                SetupHelper.Variable("InstallationDrive") = InstallationDrive
                MoveToStep3()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Ends the process directly; the install path has already ended before this button becomes
    ''' usable there.
    ''' </summary>
    Private Sub FinishBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishBtn.Click
        End
    End Sub

    ''' <summary>
    ''' Copies the chosen folder into the text field; Next validates it.
    ''' </summary>
    Private Sub StepX_BrowseTargetPathBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StepX_BrowseTargetPathBtn.Click
        If BrowseFolderDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            StepX_TargetPathField.Text = BrowseFolderDlg.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Opens the vendor website in the default browser; the link label below does the same.
    ''' </summary>
    Private Sub TopLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLogo.Click
        Process.Start("http://www.addon-vendor.example")
    End Sub

    Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel.LinkClicked
        Process.Start("http://www.addon-vendor.example")
    End Sub

#End Region

End Class
End Namespace
