' Confirmation dialog that starts with Decline focused; Accept just closes it, and Decline ends
' the whole process.
Namespace Ui.Forms
Public Class ConfirmTextForm
    Private Sub ConfirmTextForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        DeclineBtn.Focus()
    End Sub

    Private Sub AcceptBtn_Click(sender As Object, e As EventArgs) Handles AcceptBtn.Click
        Me.Close()
    End Sub

    Private Sub DeclineBtn_Click(sender As Object, e As EventArgs) Handles DeclineBtn.Click
        End
    End Sub
End Class
End Namespace
