' Carries no settings and changes nothing: Execute always returns True and rollback is empty, so
' the action contributes only its caption and the ENDCONDITION log title to the run.
Imports Ralnotec.Setup.Ui.Forms

Namespace Installer.Actions

    Public Class EndConditionAction
        Inherits InstallerAction

#Region "Functions"

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean

            Return True
        End Function

        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)

        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Ending conditional execution"
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "ENDCONDITION"
        End Function

#End Region

#End Region

    End Class

End Namespace
