' Removes a directory by handing its path to SetupHelper.DeleteDirectoryOnReboot. The path is read
' from and written back to a DeleteDirectory XML element under the same DirectoryPath attribute
' name.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class DeleteDirectoryAction
    Inherits UninstallerAction

    Public Property DirectoryPath As String = ""

    Public Sub New()

    End Sub

    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            DirectoryPath = .GetAttribute("DirectoryPath")
        End With
    End Sub

    ''' <summary>
    ''' Returns True whatever the helper does, and the path is used as stored, without variable
    ''' replacement.
    ''' </summary>
    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        SetupHelper.DeleteDirectoryOnReboot(DirectoryPath, True)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("DeleteDirectory")
        xmlElement.SetAttribute("DirectoryPath", DirectoryPath)
        Return xmlElement
    End Function
End Class
End Namespace
