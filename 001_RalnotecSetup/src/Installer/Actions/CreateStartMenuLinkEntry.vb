Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Helpers
Imports Ralnotec.Setup.Uninstaller.Actions

Namespace Installer.Actions

    ''' <summary>
    ''' Creates a shortcut under the Start-menu Programs folder. Path is relative to that folder.
    ''' </summary>
    Public Class CreateStartMenuLinkEntry
        Inherits InstallerAction

#Region "Properties"

        Private m_Path As String = ""
        Private m_Target As String = ""

#Region "Scope"

        Private ReadOnly Property Path() As String
            Get
                Return (Me.m_Path)
            End Get
        End Property

        Private ReadOnly Property Target() As String
            Get
                Return (Me.m_Target)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        ''' <summary>
        ''' Attributes missing from the element come back from GetAttribute as empty strings. A
        ''' missing Path then makes the shortcut path the Programs folder path itself, and a missing
        ''' Target makes the target check below fail.
        ''' </summary>
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_Path = .GetAttribute("Path")
                Me.m_Target = .GetAttribute("Target")
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim deleteAction As DeleteStartMenuLinkEntryAction = Nothing

            ' The resolved Programs folder goes through ReplaceVariables and GetPath, and Path is
            ' then appended as-is with no separator added here. Any separator between folder and
            ' relative path must therefore come from GetPath's result or from Path.
            Dim fullPath As String = SetupHelper.GetPath(SetupHelper.ReplaceVariables(Environment.GetFolderPath(Environment.SpecialFolder.Programs))) & Me.Path

            ' Target may contain setup variables. Only the resolved value is checked for existence
            ' and written into the shortcut.
            Dim targetPath As String = SetupHelper.ReplaceVariables(Me.Target)

            Try

                ' A missing target is raised here so that it goes through the same logging as a
                ' shortcut failure.
                If Not File.Exists(targetPath) Then
                    Throw New Exception("The file '" & targetPath & "' doesn't exist!")
                End If

                ' Only the shortcut location and the target are supplied. The three remaining
                ' arguments are passed as empty strings.
                SetupHelper.CreateShortcutWsh(fullPath, targetPath, "", "", "")

                ' Insert reverse action into uninstaller

                deleteAction = New DeleteStartMenuLinkEntryAction()

                deleteAction.Path = fullPath

                SetupHelper.UninstallerProfile.AddAction(deleteAction)
            Catch ex As Exception
                SetupHelper.HadError = True
                SetupHelper.LogMessages.Add(ex.GetType.Name & " - " & ex.Message & vbNewLine & ex.StackTrace)
                Return True
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Deletes only if the shortcut exists, so it can run after a failed Execute.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
            ' The same path expression as in Execute is rebuilt here, so rollback targets the same
            ' file only while the Programs folder and variables resolve the same way.
            If File.Exists(SetupHelper.GetPath(SetupHelper.ReplaceVariables(Environment.GetFolderPath(Environment.SpecialFolder.Programs))) & Me.Path) Then
                File.Delete(SetupHelper.GetPath(SetupHelper.ReplaceVariables(Environment.GetFolderPath(Environment.SpecialFolder.Programs))) & Me.Path)
            End If
        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Creating Start Menu Entry"
        End Function

        Friend Overrides Function GetLogTitle() As String
            ' The log line shows Path and Target as configured, before variable replacement.
            Return "CREATESTARTMENULINKENTRY: Path=" & Me.Path & ", Target=" & Me.Target
        End Function

#End Region

#End Region

    End Class

End Namespace
