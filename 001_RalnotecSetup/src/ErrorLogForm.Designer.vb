<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorLogForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorLogForm))
        Me.TitleLbl = New System.Windows.Forms.Label
        Me.LogFld = New System.Windows.Forms.TextBox
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.SaveAsBtn = New System.Windows.Forms.Button
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'TitleLbl
        '
        Me.TitleLbl.Location = New System.Drawing.Point(12, 9)
        Me.TitleLbl.Name = "TitleLbl"
        Me.TitleLbl.Size = New System.Drawing.Size(708, 33)
        Me.TitleLbl.TabIndex = 0
        Me.TitleLbl.Text = resources.GetString("TitleLbl.Text")
        '
        'LogFld
        '
        Me.LogFld.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogFld.Location = New System.Drawing.Point(15, 45)
        Me.LogFld.Multiline = True
        Me.LogFld.Name = "LogFld"
        Me.LogFld.ReadOnly = True
        Me.LogFld.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.LogFld.Size = New System.Drawing.Size(705, 403)
        Me.LogFld.TabIndex = 2
        Me.LogFld.WordWrap = False
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(639, 454)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(81, 26)
        Me.CloseBtn.TabIndex = 3
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'SaveAsBtn
        '
        Me.SaveAsBtn.Location = New System.Drawing.Point(15, 454)
        Me.SaveAsBtn.Name = "SaveAsBtn"
        Me.SaveAsBtn.Size = New System.Drawing.Size(160, 26)
        Me.SaveAsBtn.TabIndex = 4
        Me.SaveAsBtn.Text = "Save Report As..."
        Me.SaveAsBtn.UseVisualStyleBackColor = True
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "Text File (*.txt)|*.txt"
        '
        'ErrorLogForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(732, 489)
        Me.ControlBox = False
        Me.Controls.Add(Me.SaveAsBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.LogFld)
        Me.Controls.Add(Me.TitleLbl)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ErrorLogForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Installation Log"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLbl As System.Windows.Forms.Label
    Friend WithEvents LogFld As System.Windows.Forms.TextBox
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents SaveAsBtn As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
End Class
