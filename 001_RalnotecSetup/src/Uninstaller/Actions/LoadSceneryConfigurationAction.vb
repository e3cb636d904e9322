' Calls Load with the stored path on the shared SetupHelper.SceneryConfiguration object. The
' scenery entry actions and SaveSceneryConfigurationAction work on that same object, so where this
' step sits in the action order decides what they operate on.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class LoadSceneryConfigurationAction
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
        SetupHelper.SceneryConfiguration.Load(Path)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("LoadSceneryConfiguration")
        xmlElement.SetAttribute("Path", Path)
        Return xmlElement
    End Function
End Class
End Namespace
