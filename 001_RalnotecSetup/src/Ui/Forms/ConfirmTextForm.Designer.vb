Namespace Ui.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfirmTextForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ConfirmationTextField = New System.Windows.Forms.TextBox()
        Me.AcceptBtn = New System.Windows.Forms.Button()
        Me.DeclineBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ConfirmationTextField
        '
        Me.ConfirmationTextField.Location = New System.Drawing.Point(12, 12)
        Me.ConfirmationTextField.Multiline = True
        Me.ConfirmationTextField.Name = "ConfirmationTextField"
        Me.ConfirmationTextField.ReadOnly = True
        Me.ConfirmationTextField.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ConfirmationTextField.Size = New System.Drawing.Size(629, 326)
        Me.ConfirmationTextField.TabIndex = 0
        '
        'AcceptBtn
        '
        Me.AcceptBtn.Location = New System.Drawing.Point(425, 344)
        Me.AcceptBtn.Name = "AcceptBtn"
        Me.AcceptBtn.Size = New System.Drawing.Size(107, 28)
        Me.AcceptBtn.TabIndex = 1
        Me.AcceptBtn.Text = "Accept"
        Me.AcceptBtn.UseVisualStyleBackColor = True
        '
        'DeclineBtn
        '
        Me.DeclineBtn.Location = New System.Drawing.Point(534, 344)
        Me.DeclineBtn.Name = "DeclineBtn"
        Me.DeclineBtn.Size = New System.Drawing.Size(107, 28)
        Me.DeclineBtn.TabIndex = 2
        Me.DeclineBtn.Text = "Decline"
        Me.DeclineBtn.UseVisualStyleBackColor = True
        '
        'ConfirmTextForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.DeclineBtn)
        Me.Controls.Add(Me.AcceptBtn)
        Me.Controls.Add(Me.ConfirmationTextField)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ConfirmTextForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirmation Required"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ConfirmationTextField As System.Windows.Forms.TextBox
    Friend WithEvents AcceptBtn As System.Windows.Forms.Button
    Friend WithEvents DeclineBtn As System.Windows.Forms.Button
End Class
End Namespace
