' Removes one file through SetupHelper.DeleteFileOnReboot. The step is persisted as a DeleteFile
' element whose FilePath attribute the XML constructor reads back.
Imports Ralnotec.Setup.Helpers
Imports System.Xml

Namespace Uninstaller.Actions
Public Class DeleteFileAction
    Inherits UninstallerAction

    Public Property FilePath As String = ""

    Public Sub New()

    End Sub

    ''' <summary>
    ''' GetAttribute gives an empty string when the attribute is absent, which leaves FilePath
    ''' empty.
    ''' </summary>
    Public Sub New(pXmlElement As XmlElement)
        With pXmlElement
            FilePath = .GetAttribute("FilePath")
        End With
    End Sub

    Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
        ' A file that is already gone is treated as done and reported as success.
        If (IO.File.Exists(FilePath) = False) Then
            Return True
        End If
        SetupHelper.DeleteFileOnReboot(FilePath, True)
        Return True
    End Function

    Public Overrides Function GetXmlElement(pXmlDocument As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlElement As XmlElement = pXmlDocument.CreateElement("DeleteFile")
        xmlElement.SetAttribute("FilePath", FilePath)
        Return xmlElement
    End Function
End Class
End Namespace
