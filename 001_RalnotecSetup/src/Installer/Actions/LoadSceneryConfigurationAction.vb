' Loads the scenery configuration held by SetupHelper from the first existing file in a
' semicolon-separated list of candidate paths; the create-entry action edits this same object. It
' also registers a save action for that file in the uninstaller profile. If no candidate exists it
' throws rather than returning False. Rollback does nothing.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions

    Public Class LoadSceneryConfigurationAction
        Inherits InstallerAction

#Region "Properties"

        Private m_Path As String = ""

#Region "Scope"

        Private ReadOnly Property Path() As String
            Get
                Return (Me.m_Path)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_Path = .GetAttribute("Path")
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
            Dim saveAction As Uninstaller.Actions.SaveSceneryConfigurationAction = Nothing

            Dim resolvedPath As String = SetupHelper.ReplaceVariables(Me.Path)

            Dim paths() As String
            Dim currentPath As String = ""

            ' Splitting happens after variable replacement, so a variable whose value holds
            ' semicolons adds candidates. Example: "C:\A\s.cfg;D:\B\s.cfg" with only the second
            ' file present loads the D: file.
            paths = resolvedPath.Split(";"c)

            For Each pathCur As String In paths
                If File.Exists(pathCur) Then
                    currentPath = pathCur

                    Exit For
                End If
            Next

            If currentPath.Length = 0 Then
                Throw New Exception("Scenery Configuration could'nt be located!")
            Else
                SetupHelper.SceneryConfiguration.Load(currentPath)

                ' Insert action reverse into uninstaller

                saveAction = New Uninstaller.Actions.SaveSceneryConfigurationAction()

                ' The uninstaller gets the path actually found, not the raw list.
                saveAction.Path = currentPath

                SetupHelper.UninstallerProfile.AddAction(saveAction)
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
            Return "Loading Scenery Configuration"
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "LOADSCENERYCONFIGURATION: Path=" & Me.Path
        End Function

#End Region

#End Region

    End Class

End Namespace
