Imports Microsoft.Win32

Public Class frmMain

    Private Sub mnuMain_File_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMain_File_Quit.Click
        'Quit the Application
        End
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strCFGPath As String = ""
        Dim strProductName As String = ""

        If My.Application.CommandLineArgs.Count > 0 Then
            'The application is called from the command line. 
            'Parameter 1: Path to the terrain.cfg seperated with semicolon (example: path="F:\Progra~1\Flight Simulator X"
            'Parameter 2: Name of the Product to configure (e.g. fsg.cfg for FS Global X)

            Facade.IsSilent = True


            ' The first argument must be "folder;product". For example, "C:\FSX;fsg.cfg" gives
            ' folder C:\FSX and product fsg.cfg. Without a semicolon, strCmd(1) does not exist.
            Dim strCmd() As String = My.Application.CommandLineArgs(0).Split(";")
            ' The folder comes without a trailing backslash, so one is added here.
            strCFGPath = strCmd(0) & "\terrain.cfg"
            strProductName = strCmd(1)
        Else
            'The Applciation is called from the GUI
            Facade.IsSilent = False

            ' Try to get the Path to the Terrain.cfg from the Last Setting in a File in the Current Directory
            strCFGPath = Facade.ReadPath
            If strCFGPath = "" Then
                ' Try to get the Path to the Terrain.cfg from the Windows Registry 
                Dim strSetupPath As String = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\10.0", "SetupPath", "") & ""
                ' GetValue returns Nothing when the key is missing, and the appended "" turns that
                ' into an empty string.
                If strSetupPath <> "" Then
                    ' No separator is added, so this relies on SetupPath ending with a backslash.
                    strCFGPath = strSetupPath & "terrain.cfg"
                End If
            End If

            If strCFGPath = "" Then
                ' If everything else has failed - let the User find the path for the "terrain.cfg"
                ' Without a choice there is nothing to show, so Cancel ends the program.
                If dlgOpenFile.ShowDialog() <> DialogResult.OK Then End
                strCFGPath = dlgOpenFile.FileName
                ' Drops the 7 characters of "fsx.exe", so "C:\FSX\fsx.exe" becomes
                ' "C:\FSX\terrain.cfg".
                strCFGPath = Strings.Left(strCFGPath, strCFGPath.Length - 7) & "terrain.cfg"
            End If

        End If

        Facade.SavePath(strCFGPath)
        Facade.CFGPath = strCFGPath
        Facade.LoadTextureLayersToListView(lvwLayer)

        ' Silent mode applies the preset, then saves with a backup, then ends without ever showing
        ' the form.
        If Facade.IsSilent Then
            Me.Visible = False
            Facade.SetupProduct(lvwLayer, strProductName)
            cmdSave_Click(Nothing, Nothing)
            End
        End If

    End Sub

    Private Sub cmdSetupFSGlobalX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetupFSGlobalX.Click
        Facade.SetupProduct(lvwLayer, "fsg.cfg")
        MsgBox("Setup for FS Global X completed! Please, don't forget to save the modified configuration!", vbOKOnly + vbInformation, "Done!")
    End Sub

    Private Sub cmdSetupDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetupDefault.Click
        Facade.SetupProduct(lvwLayer, "fsx_default.cfg")
        MsgBox("Setup for FS X Default completed! Please, don't forget to save the modified configuration!", vbOKOnly + vbInformation, "Done!")
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        'Save a Backup Copy of the Original Terrain.cfg
        ' The backup is copied before the file is overwritten. Month and day are not zero-padded,
        ' so the Ticks suffix keeps the names distinct.
        FileSystem.FileCopy(Facade.CFGPath, Facade.CFGPath & ".backup_" & Now.Year.ToString & Now.Month.ToString & Now.Day.ToString & "_" & Now.Ticks.ToString)
        'Save the Terrainconfiguration to the terrain.cfg
        Facade.SaveTextureLayersFromListView(lvwLayer)
        If Facade.IsSilent = False Then
            MsgBox("The terrain.cfg has been updated successfully and a backup file was created!", vbOKOnly + vbInformation, "Done!")
        End If
    End Sub

    Private Sub picLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLogo.Click
        Process.Start("http://www.terrain-tools.example")
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        End
    End Sub
End Class
