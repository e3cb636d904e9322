' Moves a file from one name to another and succeeds quietly when the source is absent. Both names
' are stored in a RenameFile element and may contain setup variables.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class RenameFileAction
    Inherits UninstallerAction

    Public Property FromFileName As String = ""
    Public Property ToFileName As String = ""

    Public Sub New()

    End Sub

    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            FromFileName = .GetAttribute("FromFileName")
            ToFileName = .GetAttribute("ToFileName")
        End With
    End Sub

    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        ' Variables are resolved only here, at run time. GetXmlElement writes the unresolved
        ' names, so a saved action keeps its placeholders.
        Dim resolvedFromFileName As String = SetupHelper.ReplaceVariables(FromFileName)
        Dim resolvedToFileName As String = SetupHelper.ReplaceVariables(ToFileName)

        If (System.IO.File.Exists(resolvedFromFileName) = False) Then
            Return True
        End If

        ' File.Move throws an IOException if the resolved target already exists, and nothing in
        ' this method catches it.
        System.IO.File.Move(resolvedFromFileName, resolvedToFileName)

        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("RenameFile")
        xmlElement.SetAttribute("FromFileName", FromFileName)
        xmlElement.SetAttribute("ToFileName", ToFileName)
        Return xmlElement
    End Function
End Class
End Namespace
