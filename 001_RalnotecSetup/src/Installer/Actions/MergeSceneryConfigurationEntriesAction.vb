' Collapses several scenery configuration areas, found by title, into one entry. Every area
' matching any configured title is gathered from the shared SetupHelper.SceneryConfiguration. The
' area with the lowest or highest layer is kept and rewritten with the merged title and paths, and
' all others are removed from that configuration. The constructor reads every setting from XML
' attributes once, and Execute applies them to the global configuration. When asked, it also
' queues an uninstall step that deletes the merged entry by its new title. Rollback does nothing,
' so a later failure leaves the merge in place.
Imports System.Xml
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Uninstaller.Actions
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Merges scenery configuration entries together.
    ''' </summary>
    Public Class MergeSceneryConfigurationEntriesAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Titles.Clear()
                ' The Titles attribute is a semicolon list, so "A;B" yields two titles; the list
                ' is cleared first so only this element's titles are searched.
                Titles.AddRange(.GetAttribute("Titles").Split(";"c))
                m_MergedTitle = .GetAttribute("MergedTitle")
                m_MergedRemote = .GetAttribute("MergedRemote")
                m_MergedLocal = .GetAttribute("MergedLocal")
                ' Both flags go through CBool without a HasAttribute check, so these attributes
                ' have to be present with boolean text for construction to succeed.
                m_MergeToLowestLayerNumber = CBool(.GetAttribute("MergeToLowestLayerNumber"))
                m_DeleteOnUninstall = CBool(.GetAttribute("DeleteOnUninstall"))
            End With
        End Sub

        Private m_Titles As New List(Of String)
        Private ReadOnly Property Titles As List(Of String)
            Get
                Return m_Titles
            End Get
        End Property

        Private m_MergedTitle As String = ""
        Private ReadOnly Property MergedTitle As String
            Get
                Return m_MergedTitle
            End Get
        End Property

        Private m_MergedLocal As String = ""
        Private ReadOnly Property MergedLocal As String
            Get
                Return m_MergedLocal
            End Get
        End Property

        Private m_MergedRemote As String = ""
        Private ReadOnly Property MergedRemote As String
            Get
                Return m_MergedRemote
            End Get
        End Property

        Private m_MergeToLowestLayerNumber As Boolean = False
        Private ReadOnly Property MergeToLowestLayerNumber As Boolean
            Get
                Return m_MergeToLowestLayerNumber
            End Get
        End Property

        Private m_DeleteOnUninstall As Boolean = False
        Private ReadOnly Property DeleteOnUninstall As Boolean
            Get
                Return m_DeleteOnUninstall
            End Get
        End Property

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Try
                Dim LMergeConfigurationEntry As SceneryConfigurationArea = Nothing
                Dim LAreas As New List(Of SceneryConfigurationArea)
                Dim LUninstallerDeleteAction As DeleteSceneryConfigurationEntryAction = Nothing
                ' 9999 is the start value for the lowest-layer search; the next line swaps it for
                ' -1 when the highest layer is wanted, so the first area below 9999 (or above -1)
                ' becomes the first candidate.
                Dim LMergeLevel As Integer = 9999

                'In lesen:
                If Not MergeToLowestLayerNumber Then LMergeLevel = -1
                For Each LTitle As String In Titles
                    ' Areas of all titles are pooled, so the merge can span entries that had
                    ' different titles.
                    LAreas.AddRange(SetupHelper.SceneryConfiguration.GetAreas(LTitle))
                Next

                'Fehler?
                If LAreas.Count = 0 Then Return True

                'Eintrag mit niedrigster oder höchster Layernummer ermitteln:
                For Each LConfiguration As SceneryConfigurationArea In LAreas
                    ' Strict comparisons keep the first area met on a tie; with layers 5, 3 and 8
                    ' the lowest search keeps the layer 3 area and the highest search keeps the
                    ' layer 8 area.
                    If MergeToLowestLayerNumber Then
                        If LConfiguration.Layer < LMergeLevel Then
                            LMergeConfigurationEntry = LConfiguration
                            LMergeLevel = LConfiguration.Layer
                        End If
                    Else
                        If LConfiguration.Layer > LMergeLevel Then
                            LMergeConfigurationEntry = LConfiguration
                            LMergeLevel = LConfiguration.Layer
                        End If
                    End If
                Next

                'Merge:
                With LMergeConfigurationEntry
                    .Title = MergedTitle
                    ' Only the two path fields get variable substitution; the merged title is
                    ' stored exactly as written in the XML.
                    .Local = SetupHelper.ReplaceVariables(MergedLocal)
                    .Remote = SetupHelper.ReplaceVariables(MergedRemote)
                End With

                'Restliche Einträge entfernen:
                For Each LConfiguration As SceneryConfigurationArea In LAreas
                    ' Reference comparison removes every pooled area except the chosen one, which
                    ' stays at its original layer.
                    If LConfiguration IsNot LMergeConfigurationEntry Then SetupHelper.SceneryConfiguration.RemoveArea(LConfiguration)
                Next

                'Für Reinstallation?
                If DeleteOnUninstall Then
                    LUninstallerDeleteAction = New DeleteSceneryConfigurationEntryAction
                    ' The delete step is keyed by the new merged title, because the original
                    ' titles no longer exist after the merge.
                    LUninstallerDeleteAction.Title = LMergeConfigurationEntry.Title
                    SetupHelper.UninstallerProfile.AddAction(LUninstallerDeleteAction)
                End If

                'True zurückgeben:
                Return True
            Catch ex As Exception
                ' The error details are shown to the user and then thrown again, so the caller
                ' still sees the failure.
                MsgBox(ex.GetType.Name & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
                Throw ex
            End Try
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
            Return "Preparing Scenery Configuration"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Dim LTitles As String = ""

            For Each LTitle As String In Titles
                If LTitles.Length > 0 Then LTitles &= ";"
                LTitles &= LTitle
            Next

            ' Titles are rejoined with semicolons, e.g. "A" and "B" give
            ' "MERGESCENERYCONFIGURATIONENTRIES: Titles=A;B".
            Return "MERGESCENERYCONFIGURATIONENTRIES: Titles=" & LTitles
        End Function
    End Class
End Namespace
