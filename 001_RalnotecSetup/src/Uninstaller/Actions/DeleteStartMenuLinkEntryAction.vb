' Removes a Start-menu link file through SetupHelper.DeleteFileOnReboot. The step is serialized as
' a DeleteStartMenuLinkEntry element with a Path attribute.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class DeleteStartMenuLinkEntryAction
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
        ' A link that no longer exists is treated as removed and the step still succeeds, the same
        ' rule DeleteFileAction follows.
        If (IO.File.Exists(Path) = False) Then
            Return True
        End If

        SetupHelper.DeleteFileOnReboot(Path, True)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("DeleteStartMenuLinkEntry")
        xmlElement.SetAttribute("Path", Path)
        Return xmlElement
    End Function
End Class
End Namespace
