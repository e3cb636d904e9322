' Shows a modal selection dialog whose choices, caption texts and target variable come from the
' XML element. The constructor parses the Values attribute into a key/value dictionary. Execute
' passes that dictionary and the variable name to UserSelectionForm. The action itself always
' reports success and has nothing to roll back.
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Zeigt eine Benutzerauswahl an.
    ''' </summary>
    Public Class UserSelectionAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            Dim LValue() As String = Nothing

            With pXmlElement
                Title = .GetAttribute("Title")
                Description = .GetAttribute("Description")
                Variable = .GetAttribute("Variable")

                'Werte auslesen:
                LValue = .GetAttribute("Values").Split(";"c)

                'Werte nach Values übertragen:
                For Each LSingleValue As String In LValue
                    ' Values is a semicolon list of key=value pairs, e.g. "a=First;b=Second" gives
                    ' keys a and b; an item without "=" makes the index 1 lookup throw, and a
                    ' repeated key makes Dictionary.Add throw.
                    Values.Add(LSingleValue.Split("="c)(0), LSingleValue.Split("="c)(1))
                Next
            End With
        End Sub

        Private Property Values As New Dictionary(Of String, String)
        Private Property Variable As String = ""

        Private Property Title As String = ""
        Private Property Description As String = ""

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim LUserSelection As New UserSelectionForm
            With LUserSelection
                .Values = Values
                .VariableName = Variable
                .Title = Title
                .Description = Description
                ' ShowDialog blocks until the form closes; its dialog result is ignored, and the
                ' form is disposed straight afterwards.
                .ShowDialog()
                .Dispose()
            End With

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
            Return "Waiting for User Selection"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Return "USERSELECTION"
        End Function
    End Class
End Namespace
