' Creates a named folder under the user's Start Menu Programs folder if it is not already there,
' and logs the outcome to install_log.txt in the startup path. Only a folder this run created gets
' a delete action in the uninstaller profile and is marked in m_WasCreated. ExecuteRollback reads
' that flag, so Execute must run before rollback can do anything.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Helpers
Imports Ralnotec.Setup.Uninstaller.Actions

Namespace Installer.Actions

    Public Class CreateStartMenuFolderEntry
        Inherits InstallerAction

#Region "Properties"

        Private m_Name As String = ""
        ''' <summary>
        ''' Set only by Execute when it creates the folder; it stays False when the folder already
        ''' existed.
        ''' </summary>
        Private m_WasCreated As Boolean = False

#Region "Scope"

        Private ReadOnly Property Name() As String
            Get
                Return (Me.m_Name)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_Name = .GetAttribute("Name")
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim deleteAction As DeleteStartMenuFolderEntryAction = Nothing

            ' The Programs path goes through ReplaceVariables and GetPath, and Name is then
            ' appended directly with no separator added here.
            Dim targetFolder As String = SetupHelper.GetPath(SetupHelper.ReplaceVariables(Environment.GetFolderPath(Environment.SpecialFolder.Programs))) & Me.Name

            If Not Directory.Exists(targetFolder) Then
                ' CreateDirectory also creates any missing parent folders, so a Name with several
                ' segments works.
                Directory.CreateDirectory(targetFolder)
                Me.m_WasCreated = True

                File.AppendAllText(SetupHelper.GetStartupPath() & "install_log.txt", vbNewLine & "Directory '" & targetFolder & "' created!")

                ' Insert reverse action into uninstaller

                deleteAction = New DeleteStartMenuFolderEntryAction()

                deleteAction.Path = targetFolder

                SetupHelper.UninstallerProfile.AddAction(deleteAction)
            Else
                ' A folder that existed before is left out of the uninstaller profile, so
                ' uninstalling keeps it.
                File.AppendAllText(SetupHelper.GetStartupPath() & "install_log.txt", vbNewLine & "Directory '" & targetFolder & "' already existed!")
            End If

            ' Returns True in both cases.
            Return True
        End Function

        ''' <summary>
        ''' Rollback rebuilds the path from Name and removes only a folder that Execute created.
        ''' Removal is scheduled for the next reboot.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
            Dim targetFolder As String = SetupHelper.GetPath(SetupHelper.ReplaceVariables(Environment.GetFolderPath(Environment.SpecialFolder.Programs))) & Me.Name

            If Me.m_WasCreated Then SetupHelper.DeleteDirectoryOnReboot(targetFolder, True)
        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Creating Start Menu Entry"
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "CREATESTARTMENUFOLDERENTRY: Name=" & Me.Name
        End Function

#End Region

#End Region

    End Class

End Namespace
