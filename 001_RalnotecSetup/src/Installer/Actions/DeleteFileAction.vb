' Deletes one file whose name may contain setup variables, resolved with ReplaceVariables when the
' action runs. A missing file is not an error, and Execute always returns True. Nothing is
' recorded for the uninstaller and rollback does nothing, so a deleted file is not restored.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions

    Public Class DeleteFileAction
        Inherits InstallerAction

#Region "Properties"

        Private m_FileName As String = ""

#Region "Scope"

        Private ReadOnly Property FileName() As String
            Get
                Return (Me.m_FileName)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                ' Kept unresolved. The caption resolves it again on each call, while the log title
                ' shows the raw value.
                Me.m_FileName = .GetAttribute("FileName")
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
            Dim resolvedFileName As String = SetupHelper.ReplaceVariables(Me.FileName)

            If File.Exists(resolvedFileName) Then
                File.Delete(resolvedFileName)
            End If

            Return True
        End Function

        Public Overrides Sub ExecuteRollback(ByVal pForm As Ui.Forms.MainForm)

        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Deleting '" & SetupHelper.ReplaceVariables(Me.FileName) & "'"
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "DELETEFILE: FileName=" & Me.FileName
        End Function

#End Region

#End Region

    End Class

End Namespace
