' Serves as the base type for installer script steps. FromXmlElement maps each XML element name to
' a concrete action, and each action exposes Execute and ExecuteRollback against the main form,
' plus a caption and a log title. While mapping, the factory sets the caller-held systemChange
' flag for the actions in the first group and leaves it unchanged for the rest. Once set, the flag
' stays set for the later elements of that profile, and it decides whether a ConfirmText is
' accepted.
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms

Namespace Installer.Actions

    Public MustInherit Class InstallerAction

#Region "Functions"

#Region "Installer"

        ''' <summary>
        ''' Names not listed here throw, so an unknown element stops the script from loading.
        ''' systemChange is kept by the caller over the loading of one profile.
        ''' </summary>
        Friend Shared Function FromXmlElement(ByVal pXmlElement As XmlElement, ByRef systemChange As Boolean) As InstallerAction
            Select Case (pXmlElement.Name)
                Case "Abort" : systemChange = True : Return (New AbortAction())
                Case "RenameFile" : systemChange = True : Return (New RenameFileAction(pXmlElement))
                Case "FindDirectory" : systemChange = True : Return (New FindDirectoryAction(pXmlElement))
                Case "CopyFile" : systemChange = True : Return (New CopyFileAction(pXmlElement))
                Case "DeleteFile" : systemChange = True : Return (New DeleteFileAction(pXmlElement))
                Case "ExecuteFile" : systemChange = True : Return (New ExecuteFileAction(pXmlElement))
                Case "Unzip" : systemChange = True : Return (New UnzipAction(pXmlElement))
                Case "CreateDirectory" : systemChange = True : Return (New CreateDirectoryAction(pXmlElement))
                ' This element and the others below that are returned without assigning the flag
                ' leave it as it was, so they can neither set nor clear it.
                Case "RequestInstallationDvd" : Return (New RequestInstallationDvdAction(pXmlElement))
                Case "LoadSceneryConfiguration" : Return (New LoadSceneryConfigurationAction(pXmlElement))
                Case "SaveSceneryConfiguration" : systemChange = True : Return (New SaveSceneryConfigurationAction(pXmlElement))
                Case "CreateSceneryConfigurationEntry" : systemChange = True : Return (New CreateSceneryConfigurationEntryAction(pXmlElement))
                Case "NormalizeSceneryConfiguration" : systemChange = True : Return (New NormalizeSceneryConfigurationAction(pXmlElement))
                Case "CreateStartMenuFolderEntry" : systemChange = True : Return (New CreateStartMenuFolderEntry(pXmlElement))
                Case "CreateStartMenuLinkEntry" : systemChange = True : Return (New CreateStartMenuLinkEntry(pXmlElement))
                Case "MergeSceneryConfigurationEntries" : systemChange = True : Return (New MergeSceneryConfigurationEntriesAction(pXmlElement))

                ' For example, in the order ConfirmText, CopyFile, ConfirmText, the first is
                ' accepted, CopyFile sets the flag and the second throws. A DisplayMessageBox
                ' placed between them does not change that.
                Case "ConfirmText"
                    If (systemChange) Then
                        Throw New Exception("A confirmation action is not allowed after setup actions that perform system changes!")
                    Else
                        Return (New ConfirmText(pXmlElement))
                    End If

                Case "DisplayMessageBox" : Return (New DisplayMessageBoxAction(pXmlElement))
                Case "SuppressUninstall" : Return (New SuppressUninstallAction())
                Case "BeginCondition" : Return (New BeginConditionAction(pXmlElement))
                Case "EndCondition" : Return (New EndConditionAction())
                Case "UserSelection" : Return (New UserSelectionAction(pXmlElement))
                Case "CheckDiskSpace" : Return (New CheckDiskSpaceAction(pXmlElement))
                Case Else
                    Throw New Exception("The xml element with the name '" & pXmlElement.Name & "' is not supported by this version of the SKYWORKS installer!")
            End Select
        End Function

#Region "Install"

        ''' <summary>
        ''' Each concrete action must supply all four of these members; the factory above returns
        ''' them only through this base type.
        ''' </summary>
        Public MustOverride Function Execute(ByVal pForm As MainForm) As Boolean

        Public MustOverride Sub ExecuteRollback(ByVal pForm As MainForm)

        Friend MustOverride Function GetCaption() As String

        Friend MustOverride Function GetLogTitle() As String

#End Region

#End Region

#End Region

    End Class

End Namespace
