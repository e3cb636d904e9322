' Defines an exception whose message is either the given text or the name of a Languages value,
' e.g. "Russian".
Imports Ralnotec.Setup.Globalization

Namespace Ui
Public Class ProgrammException
    Inherits System.Exception

    Public Sub New()
    End Sub

    Public Sub New(ByVal _Message As Languages, ByVal _Lang As Languages)
        MyBase.New(_Message.ToString)
        Dim Translator As New Translator(_Lang)
    End Sub

    Public Sub New(ByVal _Message As String)
        MyBase.New(_Message)
        Dim Translator As New Translator()
    End Sub

End Class
End Namespace
