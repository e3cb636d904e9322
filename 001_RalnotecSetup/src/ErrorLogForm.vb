' Fills a text field with the setup log messages when the form loads, and lets the user save that
' text to a chosen file or close the window.
Imports System.Windows.Forms
Imports System.IO
Public Class ErrorLogForm

#Region " Window Event Handlers "

    Private Sub SaveAsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsBtn.Click
        ' Cancelling skips the save; otherwise any existing file at the chosen path is
        ' overwritten.
        If SaveFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        File.WriteAllText(SaveFileDialog.FileName, LogFld.Text)
        MessageBox.Show("Report successfully saved to '" & SaveFileDialog.FileName & "'!", "Done!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub ErrorLogForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each str As String In Helpers.SetupHelper.LogMessages

            ' The line break goes only between messages, so the text never starts with a break.
            If LogFld.Text.Length > 0 Then LogFld.Text &= vbCrLf

            LogFld.Text &= str
        Next
    End Sub

#End Region
End Class
