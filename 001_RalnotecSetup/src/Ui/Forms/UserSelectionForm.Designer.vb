Namespace Ui.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserSelectionForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.DescriptionLbl = New System.Windows.Forms.Label()
        Me.TitleLbl = New System.Windows.Forms.Label()
        Me.ValueFld = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.Location = New System.Drawing.Point(350, 82)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(107, 28)
        Me.OkBtn.TabIndex = 1
        Me.OkBtn.Text = "OK"
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'DescriptionLbl
        '
        Me.DescriptionLbl.Location = New System.Drawing.Point(12, 9)
        Me.DescriptionLbl.Name = "DescriptionLbl"
        Me.DescriptionLbl.Size = New System.Drawing.Size(382, 48)
        Me.DescriptionLbl.TabIndex = 3
        Me.DescriptionLbl.Text = "Description"
        '
        'TitleLbl
        '
        Me.TitleLbl.AutoSize = True
        Me.TitleLbl.Location = New System.Drawing.Point(40, 57)
        Me.TitleLbl.Name = "TitleLbl"
        Me.TitleLbl.Size = New System.Drawing.Size(35, 14)
        Me.TitleLbl.TabIndex = 4
        Me.TitleLbl.Text = "Titel:"
        '
        'ValueFld
        '
        Me.ValueFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ValueFld.FormattingEnabled = True
        Me.ValueFld.Location = New System.Drawing.Point(189, 54)
        Me.ValueFld.Name = "ValueFld"
        Me.ValueFld.Size = New System.Drawing.Size(268, 22)
        Me.ValueFld.TabIndex = 5
        '
        'UserSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(469, 122)
        Me.ControlBox = False
        Me.Controls.Add(Me.ValueFld)
        Me.Controls.Add(Me.TitleLbl)
        Me.Controls.Add(Me.DescriptionLbl)
        Me.Controls.Add(Me.OkBtn)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "UserSelectionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choose Option"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents DescriptionLbl As System.Windows.Forms.Label
    Friend WithEvents TitleLbl As System.Windows.Forms.Label
    Friend WithEvents ValueFld As System.Windows.Forms.ComboBox
End Class
End Namespace
