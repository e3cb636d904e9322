' Writes the shared scenery configuration held by SetupHelper to a path taken from its XML
' element, optionally sorted. By default it also queues an uninstaller step that loads the file
' back from the same resolved path during uninstall. All three attributes are optional and fall
' back to the field defaults.
Imports System.Xml
Imports Ralnotec.Setup.Uninstaller.Actions
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Saves the scenery.cfg.
    ''' </summary>
    Public Class SaveSceneryConfigurationAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                ' Each attribute is read only when present, so missing ones keep the initial
                ' values of their fields.
                If .HasAttribute("Path") Then m_Path = .GetAttribute("Path")
                If .HasAttribute("SuppressUninstallLoad") Then m_SuppressUninstallLoad = CBool(.GetAttribute("SuppressUninstallLoad"))
                If .HasAttribute("SaveSorted") Then m_SaveSorted = CBool(.GetAttribute("SaveSorted"))
            End With
        End Sub

        Private m_Path As String = ""
        Private ReadOnly Property Path As String
            Get
                Return m_Path
            End Get
        End Property

        Private m_SuppressUninstallLoad As Boolean = False
        Private ReadOnly Property SuppressUninstallLoad As Boolean
            Get
                Return m_SuppressUninstallLoad
            End Get
        End Property

        Private m_SaveSorted As Boolean = False
        Private ReadOnly Property SaveSorted As Boolean
            Get
                Return m_SaveSorted
            End Get
        End Property

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim LLoadSceneryConfigurationAction As Uninstaller.Actions.LoadSceneryConfigurationAction = Nothing
            ' Variables are resolved once, and the same concrete path is used both for saving and
            ' for the uninstaller entry.
            Dim LPath As String = SetupHelper.ReplaceVariables(Path)

            SetupHelper.SceneryConfiguration.Save(LPath, SaveSorted)
            ' With SuppressUninstallLoad set, only the save happens and the uninstall profile is
            ' left unchanged.
            If Not SuppressUninstallLoad Then
                'Neues Deinstallationsprofil anlegen, welches die scenery.cfg wieder einliest:
                LLoadSceneryConfigurationAction = New Uninstaller.Actions.LoadSceneryConfigurationAction
                ' The uninstaller receives the resolved path rather than the variable form kept in
                ' Path.
                LLoadSceneryConfigurationAction.Path = LPath
                SetupHelper.UninstallerProfile.AddAction(LLoadSceneryConfigurationAction)
            End If

            'True zurückgeben:
            Return True
        End Function

        ''' <summary>
        ''' ExecuteRollback.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
        End Sub

        ''' <summary>
        ''' GetCaption.
        ''' </summary>
        Friend Overrides Function GetCaption() As String
            Return "Saving Scenery Configuration"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            ' The log shows Path unresolved, with any variables as written in the XML.
            Return "SAVESCENERYCONFIGURATION: Path=" & Path
        End Function
    End Class
End Namespace
