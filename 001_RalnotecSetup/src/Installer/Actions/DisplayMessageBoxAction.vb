Imports System.Xml

Namespace Installer.Actions

    ''' <summary>
    ''' Shows a message box and waits until the user closes it. It changes nothing, so rollback is
    ''' empty.
    ''' </summary>
    Public Class DisplayMessageBoxAction
        Inherits InstallerAction

#Region "Properties"

        ''' <summary>
        ''' These fields are filled from the element's Title, Text and Type attributes. A missing
        ''' attribute leaves an empty string, and an empty Type shows no message at all.
        ''' </summary>
        Private m_Title As String = ""
        Private m_Text As String = ""
        Private m_Type As String = ""

#Region "Scope"

        Private ReadOnly Property Title() As String
            Get
                Return (Me.m_Title)
            End Get
        End Property

        Private ReadOnly Property Text() As String
            Get
                Return (Me.m_Text)
            End Get
        End Property

        Private ReadOnly Property Type() As String
            Get
                Return (Me.m_Type)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_Title = .GetAttribute("Title")
                Me.m_Text = .GetAttribute("Text")
                Me.m_Type = .GetAttribute("Type")
            End With
        End Sub

#End Region

#Region "Install"

        ''' <summary>
        ''' MessageBox.Show is modal, so this step blocks the setup run until the user presses OK.
        ''' The MainForm argument is not used, so the box is not tied to that form as its owner.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
            ' Type must be exactly "I", "E" or "W" (information, error, warning). Any other value
            ' shows nothing and the step still succeeds.
            Select Case (Me.Type)
                Case "I" : MessageBox.Show(Me.Text, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "E" : MessageBox.Show(Me.Text, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "W" : MessageBox.Show(Me.Text, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select

            ' The result is True whatever Type held, so an unrecognised Type is never reported as
            ' a failure.
            Return True
        End Function

        Public Overrides Sub ExecuteRollback(ByVal pForm As Ui.Forms.MainForm)

        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Displaying Message"
        End Function

        Friend Overrides Function GetLogTitle() As String
            ' Only Text goes into the log line. Title and Type are not logged, so an unknown Type
            ' that silently showed nothing cannot be spotted from this entry.
            Return "DISPLAYMESSAGE: Text=" & Me.Text
        End Function

#End Region

#End Region

    End Class

End Namespace
