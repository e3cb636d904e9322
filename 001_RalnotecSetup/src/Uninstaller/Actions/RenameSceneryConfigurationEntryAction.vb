' Can rename a scenery configuration entry, set its remote and local paths, or do both, on the
' shared SetupHelper.SceneryConfiguration object. The two flags switch these parts independently,
' and every field round-trips through a RenameSceneryConfigurationEntry element.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class RenameSceneryConfigurationEntryAction
    Inherits UninstallerAction

    Public Property DoRename As Boolean = False
    Public Property FromTitle As String = ""
    Public Property ToTitle As String = ""

    Public Property DoSetPaths As Boolean = False
    Public Property SetRemotePath As String = ""
    Public Property SetLocalPath As String = ""

    Public Sub New()

    End Sub

    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            ' CBool accepts the "True"/"False" text that GetXmlElement writes. An absent attribute
            ' yields an empty string, which CBool rejects with an InvalidCastException, so both
            ' flag attributes must be present.
            DoRename = CBool(.GetAttribute("DoRename"))
            FromTitle = .GetAttribute("FromTitle")
            ToTitle = .GetAttribute("ToTitle")
            DoSetPaths = CBool(.GetAttribute("DoSetPaths"))
            SetRemotePath = .GetAttribute("SetRemotePath")
            SetLocalPath = .GetAttribute("SetLocalPath")
        End With
    End Sub

    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        ' Holds the title the entry has after the optional rename. For example, with FromTitle
        ' "A", ToTitle "B" and both flags on, A is renamed to B and the paths are then set on "B";
        ' with DoRename off, the paths go to "A".
        Dim newTitle As String = FromTitle

        If (DoRename = True) Then
            newTitle = ToTitle
            SetupHelper.SceneryConfiguration.RenameArea(FromTitle, ToTitle)
        End If

        If (DoSetPaths = True) Then
            SetupHelper.SceneryConfiguration.SetRemotePath(newTitle, SetRemotePath)
            ' Both setters run whenever DoSetPaths is on, even if one of the path strings is
            ' empty.
            SetupHelper.SceneryConfiguration.SetLocalPath(newTitle, SetLocalPath)
        End If

        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("RenameSceneryConfigurationEntry")
        xmlElement.SetAttribute("DoRename", DoRename.ToString())
        xmlElement.SetAttribute("FromTitle", FromTitle)
        xmlElement.SetAttribute("ToTitle", ToTitle)

        xmlElement.SetAttribute("DoSetPaths", DoSetPaths.ToString())
        xmlElement.SetAttribute("SetRemotePath", SetRemotePath)
        xmlElement.SetAttribute("SetLocalPath", SetLocalPath)

        Return xmlElement
    End Function
End Class
End Namespace
