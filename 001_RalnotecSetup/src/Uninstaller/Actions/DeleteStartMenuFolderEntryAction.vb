' Removes a Start-menu folder by passing Path to SetupHelper.DeleteDirectoryOnReboot, the same
' call DeleteDirectoryAction makes. Only the XML element name DeleteStartMenuFolderEntry and the
' attribute name Path differ.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class DeleteStartMenuFolderEntryAction
    Inherits UninstallerAction

    Public Property Path As String = ""

    Public Sub New()

    End Sub

    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            Path = .GetAttribute("Path")
        End With
    End Sub

    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        ' Unlike the link action, this step makes no existence check before the call.
        SetupHelper.DeleteDirectoryOnReboot(Path, True)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("DeleteStartMenuFolderEntry")
        xmlElement.SetAttribute("Path", Path)
        Return xmlElement
    End Function
End Class
End Namespace
