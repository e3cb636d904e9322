' Copies the scenery configuration file at Path to a sibling backup ending in
' ".issbackup_uninstall", then saves the shared SetupHelper.SceneryConfiguration object to the
' original path.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class SaveSceneryConfigurationAction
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
        Dim backupPath As String = Path & ".issbackup_uninstall"
        ' The file must already exist, because File.Copy throws otherwise; passing True lets it
        ' overwrite a backup left by an earlier run.
        System.IO.File.Copy(Path, backupPath, True)
        SetupHelper.SceneryConfiguration.Save(Path, False)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("SaveSceneryConfiguration")
        xmlElement.SetAttribute("Path", Path)
        Return xmlElement
    End Function
End Class
End Namespace
