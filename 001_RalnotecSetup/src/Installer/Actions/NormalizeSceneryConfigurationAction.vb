' Reads a starting layer number from its XML element and, when executed, passes it to Normalize on
' the shared SetupHelper.SceneryConfiguration. The action changes nothing else. Its rollback is
' empty, so the result of Normalize stays if a later step fails.
Imports System.Xml
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Normalizes the layers.
    ''' </summary>
    Public Class NormalizeSceneryConfigurationAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                ' CInt converts the attribute text, so LowestLayerNumber must hold an integer; it
                ' is the only setting this action keeps.
                m_LowestLayerNumber = CInt(.GetAttribute("LowestLayerNumber"))
            End With
        End Sub

        Private m_LowestLayerNumber As Integer = 0
        Private ReadOnly Property LowestLayerNumber As Integer
            Get
                Return m_LowestLayerNumber
            End Get
        End Property

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            ' Execute reports success unconditionally; a failure inside Normalize reaches the
            ' caller only as an exception.
            SetupHelper.SceneryConfiguration.Normalize(LowestLayerNumber)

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
            Return "Normalizing Scenery Configuration"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            ' The log line records the configured number, e.g. "NORMALIZESCENERYCONFIGURATION:
            ' LowestLayerNumber=10" for 10.
            Return "NORMALIZESCENERYCONFIGURATION: LowestLayerNumber=" & LowestLayerNumber.ToString
        End Function
    End Class
End Namespace
