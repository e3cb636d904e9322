Imports Ralnotec.Setup.Uninstaller.Actions
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Suppresses the creation of the uninstaller.
    ''' </summary>
    Public Class SuppressUninstallAction
        Inherits InstallerAction
        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            ' This step only sets the flag; what it suppresses depends on where SetupHelper reads
            ' it. The rollback does not clear it, so the flag stays set after a rolled-back setup.
            SetupHelper.SuppressUninstall = True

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
            Return "Suppressing Uninstall"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Return "SUPPRESSUNINSTALL"
        End Function
    End Class
End Namespace
