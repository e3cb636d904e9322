' Adds a new area to the scenery configuration held by SetupHelper, or renames an existing one,
' using settings read once from an XML element in the constructor. Execute takes one of three
' paths: rename only, rename plus new local and remote paths, or build a new area and place it
' according to Mode. Each path also records a reverse action in the uninstaller profile, either a
' rename back to RenameFrom or a delete by Title. ExecuteRollback undoes the same change directly
' on the configuration and does not go through that profile.
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Helpers
Imports Ralnotec.Setup.Uninstaller.Actions

Namespace Installer.Actions

    Public Class CreateSceneryConfigurationEntryAction
        Inherits InstallerAction

#Region "Properties"

        ''' <summary>
        ''' Mode selects where a new area is placed, and ModeParameter holds the layer number or
        ''' layer title it needs. Both are ignored when RenameFrom is set.
        ''' </summary>
        Private m_Mode As String = ""
        Private m_ModeParameter As String = ""
        Private m_Title As String = ""
        Private m_Local As String = ""
        Private m_Remote As String = ""
        ''' <summary>
        ''' Active and Required are read with CBool, so they must be present. GetAttribute returns
        ''' an empty string for a missing attribute, and CBool cannot convert that.
        ''' </summary>
        Private m_IsActive As Boolean = False
        Private m_IsRequired As Boolean = False
        ''' <summary>
        ''' A non-empty RenameFrom switches Execute from adding an area to renaming the area of that
        ''' title to Title.
        ''' </summary>
        Private m_RenameFrom As String = ""
        ''' <summary>
        ''' These two stay False unless their optional attributes are present.
        ''' </summary>
        Private m_SuppressUninstallRename As Boolean = False
        Private m_DoSetPathsOnRename As Boolean = False

#Region "Scope"

        Private ReadOnly Property Mode() As String
            Get
                Return (Me.m_Mode)
            End Get
        End Property

        Private ReadOnly Property ModeParameter() As String
            Get
                Return (Me.m_ModeParameter)
            End Get
        End Property

        Private ReadOnly Property Title() As String
            Get
                Return (Me.m_Title)
            End Get
        End Property

        Private ReadOnly Property Local() As String
            Get
                Return (Me.m_Local)
            End Get
        End Property

        Private ReadOnly Property Remote() As String
            Get
                Return (Me.m_Remote)
            End Get
        End Property

        Private ReadOnly Property IsActive() As Boolean
            Get
                Return (Me.m_IsActive)
            End Get
        End Property

        Private ReadOnly Property IsRequired() As Boolean
            Get
                Return (Me.m_IsRequired)
            End Get
        End Property

        Private ReadOnly Property RenameFrom() As String
            Get
                Return (Me.m_RenameFrom)
            End Get
        End Property

        Private ReadOnly Property SuppressUninstallRename() As Boolean
            Get
                Return (Me.m_SuppressUninstallRename)
            End Get
        End Property

        Private ReadOnly Property DoSetPathsOnRename() As Boolean
            Get
                Return (Me.m_DoSetPathsOnRename)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        ''' <summary>
        ''' Local and Remote are kept raw here; the variables in them are replaced only when Execute
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_Mode = .GetAttribute("Mode")
                Me.m_ModeParameter = .GetAttribute("ModeParameter")
                Me.m_Title = .GetAttribute("Title")
                Me.m_Local = .GetAttribute("Local")
                Me.m_Remote = .GetAttribute("Remote")
                Me.m_IsActive = CBool(.GetAttribute("Active"))
                Me.m_IsRequired = CBool(.GetAttribute("Required"))
                Me.m_RenameFrom = .GetAttribute("RenameFrom")

                If (.HasAttribute("SuppressUninstallRename")) Then
                    Me.m_SuppressUninstallRename = CBool(.GetAttribute("SuppressUninstallRename"))
                End If

                If (.HasAttribute("DoSetPathsOnRename")) Then
                    Me.m_DoSetPathsOnRename = CBool(.GetAttribute("DoSetPathsOnRename"))
                End If
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim area As New SceneryConfigurationArea
            Dim deleteAction As DeleteSceneryConfigurationEntryAction = Nothing

            ' An absent RenameFrom attribute reads as an empty string, so a length of zero means a
            ' new area is added.
            Dim hasRenameFrom As Boolean = (Me.RenameFrom.Length > 0)

            Dim renameAction As RenameSceneryConfigurationEntryAction = Nothing

            If (hasRenameFrom And Not Me.DoSetPathsOnRename) Then
                ' The rename happens first, and the uninstall action then swaps the titles back.
                ' Local, Remote, IsActive and IsRequired are not applied on this path.
                SetupHelper.SceneryConfiguration.RenameArea(Me.RenameFrom, Me.Title)

                ' Insert reverse action into uninstaller

                renameAction = New RenameSceneryConfigurationEntryAction()

                With renameAction
                    ' With SuppressUninstallRename set, the uninstall action still goes into the
                    ' profile, but with DoRename False.
                    .DoRename = Not Me.SuppressUninstallRename
                    .FromTitle = Me.Title
                    .ToTitle = Me.RenameFrom
                    .DoSetPaths = False
                End With

                SetupHelper.UninstallerProfile.AddAction(renameAction)

                Return True
            ElseIf (hasRenameFrom AndAlso Me.DoSetPathsOnRename) Then
                SetupHelper.SceneryConfiguration.RenameArea(Me.RenameFrom, Me.Title)

                ' Insert reverse action into uninstaller

                renameAction = New RenameSceneryConfigurationEntryAction()

                With renameAction
                    .DoRename = Not Me.SuppressUninstallRename
                    .FromTitle = Me.Title
                    .ToTitle = Me.RenameFrom
                    .DoSetPaths = True
                    ' These calls run after the rename, so they address the area by its new Title.
                    ' Whatever they return is kept on the uninstall action as SetRemotePath and
                    ' SetLocalPath.
                    .SetRemotePath = SetupHelper.SceneryConfiguration.SetRemotePath(Me.Title, SetupHelper.ReplaceVariables(Me.Remote))
                    .SetLocalPath = SetupHelper.SceneryConfiguration.SetLocalPath(Me.Title, SetupHelper.ReplaceVariables(Me.Local))
                End With

                SetupHelper.UninstallerProfile.AddAction(renameAction)

                Return True
            Else
                ' Only this path uses IsActive, IsRequired and Mode.
                With area
                    .Title = Me.Title
                    .Local = SetupHelper.ReplaceVariables(Me.Local)
                    .Remote = SetupHelper.ReplaceVariables(Me.Remote)
                    .IsActive = Me.IsActive
                    .IsRequired = Me.IsRequired
                End With

                ' Matching is exact and case-sensitive. For example, Mode "InsertAfterLayer" with
                ' ModeParameter "3" calls InsertAreaAfterLayer(area, 3), while the Title variants
                ' pass ModeParameter unchanged as a layer title. A non-numeric parameter for the
                ' numeric modes makes CInt throw, and a Mode matching no Case adds nothing.
                Select Case (Me.Mode)
                    Case "AddAfter" : SetupHelper.SceneryConfiguration.AddArea(area)
                    Case "InsertBeforeLayer" : SetupHelper.SceneryConfiguration.InsertAreaBeforeLayer(area, CInt(Me.ModeParameter))
                    Case "InsertBeforeLayerTitle" : SetupHelper.SceneryConfiguration.InsertAreaBeforeLayer(area, Me.ModeParameter)
                    Case "InsertAfterLayer" : SetupHelper.SceneryConfiguration.InsertAreaAfterLayer(area, CInt(Me.ModeParameter))
                    Case "InsertAfterLayerTitle" : SetupHelper.SceneryConfiguration.InsertAreaAfterLayer(area, Me.ModeParameter)
                End Select

                ' Insert reverse action into uninstaller

                deleteAction = New DeleteSceneryConfigurationEntryAction()

                ' The uninstaller is given only the Title to find the area by.
                deleteAction.Title = Me.Title

                SetupHelper.UninstallerProfile.AddAction(deleteAction)

                Return True
            End If
        End Function

        ''' <summary>
        ''' Renames a renamed entry back to RenameFrom, and removes an added one by Title.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
            ' Uses the same RenameFrom test as Execute to decide which change to undo.
            If (Me.RenameFrom.Length > 0) Then
                SetupHelper.SceneryConfiguration.RenameArea(Me.Title, Me.RenameFrom)
            Else
                SetupHelper.SceneryConfiguration.RemoveArea(Me.Title)
            End If
        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Preparing Scenery Configuration"
        End Function

        Friend Overrides Function GetLogTitle() As String
            ' Title is logged exactly as given in the XML.
            Return "CREATESCENERYCONFIGURATIONENTRY: Title=" & Me.Title
        End Function

#End Region

#End Region

    End Class

End Namespace
