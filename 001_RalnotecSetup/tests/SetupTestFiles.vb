''' <summary>
''' Files the setup reads, made the way a user's machine has them: a copy of the stand-in
''' simulator folder as the target path, and encoded profiles in the Profiles folder.
''' </summary>
Friend Module SetupTestFiles

    Friend Function NewSimulatorFolder() As String
        Dim iPath = Path.Combine(Path.GetTempPath(), "ralnotec-tests-" & Guid.NewGuid.ToString("N"))

        Directory.CreateDirectory(iPath)

        For Each iFile In Directory.GetFiles(Path.Combine(Application.StartupPath, "fsx"))
            File.Copy(iFile, Path.Combine(iPath, Path.GetFileName(iFile)))
        Next

        SetupHelper.Variable("TargetPath") = iPath

        Return iPath
    End Function

    Friend Sub WriteProfile(pName As String, pActions As String, Optional pAttributes As String = "RequiresTargetPath=""False"" UninstallPath=""%TargetPath%""")
        File.WriteAllText(SetupHelper.GetStartupPath & "Profiles\" & pName & ".iss",
                          SetupHelper.EncryptString("<InstallationProfile Name=""" & pName & """ " & pAttributes & "><Actions>" & pActions & "</Actions></InstallationProfile>"))
    End Sub

    Friend Sub DeleteProfile(pName As String)
        File.Delete(SetupHelper.GetStartupPath & "Profiles\" & pName & ".iss")
    End Sub

End Module
