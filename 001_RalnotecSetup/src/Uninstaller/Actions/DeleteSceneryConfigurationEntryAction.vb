' Removes an entry, identified by its title, from the shared SetupHelper.SceneryConfiguration
' object, the same object the load and save actions call into. The step is stored as a
' DeleteSceneryConfigurationEntry element with a Title attribute, and Execute reports success
' regardless.
Imports System.Xml
Imports Ralnotec.Setup.Helpers

Namespace Uninstaller.Actions
Public Class DeleteSceneryConfigurationEntryAction
    Inherits UninstallerAction
    Public Property Title As String = ""

    Public Sub New()

    End Sub

    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            Title = .GetAttribute("Title")
        End With
    End Sub

    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        SetupHelper.SceneryConfiguration.RemoveArea(Title)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("DeleteSceneryConfigurationEntry")
        xmlElement.SetAttribute("Title", Title)
        Return xmlElement

    End Function
End Class
End Namespace
