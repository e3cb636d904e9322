' Defines the common shape of an uninstall step. Each concrete subclass runs itself against the
' main form and writes itself back out as an XML element. FromXmlElement maps a stored element's
' name to the matching subclass, so a saved profile can be turned back into live action objects.
Imports System.Xml

Namespace Uninstaller.Actions
    Public MustInherit Class UninstallerAction

        ''' <summary>
        ''' Returning False makes UninstallerProfile.Execute stop at once and skip every later
        ''' action.
        ''' </summary>
        Public MustOverride Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
        Public MustOverride Function GetXmlElement(ByVal pXmlDocument As XmlDocument) As XmlElement

        ''' <summary>
        ''' Matching is on the exact element name. Any other name throws, which aborts the whole
        ''' profile Load.
        ''' </summary>
        Friend Shared Function FromXmlElement(ByVal pXmlElement As XmlElement) As UninstallerAction
            Select Case pXmlElement.Name
                Case "RenameFile" : Return New RenameFileAction(pXmlElement)
                Case "DeleteDirectory" : Return New DeleteDirectoryAction(pXmlElement)
                Case "DeleteFile" : Return New DeleteFileAction(pXmlElement)
                Case "DeleteSceneryConfigurationEntry" : Return New DeleteSceneryConfigurationEntryAction(pXmlElement)
                Case "LoadSceneryConfiguration" : Return New LoadSceneryConfigurationAction(pXmlElement)
                Case "SaveSceneryConfiguration" : Return New SaveSceneryConfigurationAction(pXmlElement)
                Case "DeleteStartMenuFolderEntry" : Return New DeleteStartMenuFolderEntryAction(pXmlElement)
                Case "DeleteStartMenuLinkEntry" : Return New DeleteStartMenuLinkEntryAction(pXmlElement)
                Case "RenameSceneryConfigurationEntry" : Return New RenameSceneryConfigurationEntryAction(pXmlElement)
                Case Else : Throw New Exception("The xml element with the name '" + pXmlElement.Name + "' is not supported by this version of the SKYLINE installer!")
            End Select
        End Function

    End Class
End Namespace
