Namespace Ui.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TopBackgroundPanel = New System.Windows.Forms.Panel()
        Me.TopLogo = New System.Windows.Forms.PictureBox()
        Me.Step1Panel = New System.Windows.Forms.Panel()
        Me.Step1_SelectVersionField = New System.Windows.Forms.ComboBox()
        Me.Step1_SelectVersionLabel = New System.Windows.Forms.Label()
        Me.Step1_Description = New System.Windows.Forms.Label()
        Me.Step1_Title = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.NextBtn = New System.Windows.Forms.Button()
        Me.PreviousBtn = New System.Windows.Forms.Button()
        Me.Step2Panel = New System.Windows.Forms.Panel()
        Me.Step2_InstallationDriveField = New System.Windows.Forms.ComboBox()
        Me.Step2_InstallationDriveLabel = New System.Windows.Forms.Label()
        Me.Step2_Description = New System.Windows.Forms.Label()
        Me.Step2_Title = New System.Windows.Forms.Label()
        Me.InstallBtn = New System.Windows.Forms.Button()
        Me.Step3Panel = New System.Windows.Forms.Panel()
        Me.Step3_SmallProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Step3_BigProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Step3_ProgressLabel = New System.Windows.Forms.Label()
        Me.Step3_Description = New System.Windows.Forms.Label()
        Me.Step3_Title = New System.Windows.Forms.Label()
        Me.FinishBtn = New System.Windows.Forms.Button()
        Me.StepXPanel = New System.Windows.Forms.Panel()
        Me.StepX_BrowseTargetPathBtn = New System.Windows.Forms.Button()
        Me.StepX_TargetPathField = New System.Windows.Forms.Label()
        Me.StepX_TargetPathLabel = New System.Windows.Forms.Label()
        Me.StepX_Description = New System.Windows.Forms.Label()
        Me.StepX_Title = New System.Windows.Forms.Label()
        Me.BrowseFolderDlg = New System.Windows.Forms.FolderBrowserDialog()
        Me.StepUPanel = New System.Windows.Forms.Panel()
        Me.StepU_ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.StepU_ProgressLabel = New System.Windows.Forms.Label()
        Me.StepU_Description = New System.Windows.Forms.Label()
        Me.StepU_Title = New System.Windows.Forms.Label()
        Me.LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.TopBackgroundPanel.SuspendLayout()
        CType(Me.TopLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Step1Panel.SuspendLayout()
        Me.Step2Panel.SuspendLayout()
        Me.Step3Panel.SuspendLayout()
        Me.StepXPanel.SuspendLayout()
        Me.StepUPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopBackgroundPanel
        '
        Me.TopBackgroundPanel.BackColor = System.Drawing.SystemColors.Window
        Me.TopBackgroundPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TopBackgroundPanel.Controls.Add(Me.LinkLabel)
        Me.TopBackgroundPanel.Controls.Add(Me.TopLogo)
        Me.TopBackgroundPanel.Location = New System.Drawing.Point(-5, -5)
        Me.TopBackgroundPanel.Name = "TopBackgroundPanel"
        Me.TopBackgroundPanel.Size = New System.Drawing.Size(691, 111)
        Me.TopBackgroundPanel.TabIndex = 0
        '
        'TopLogo
        '
        Me.TopLogo.Image = My.Resources.Resources.B_RalnotecLogo
        Me.TopLogo.Location = New System.Drawing.Point(14, 11)
        Me.TopLogo.Name = "TopLogo"
        Me.TopLogo.Size = New System.Drawing.Size(300, 87)
        Me.TopLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TopLogo.TabIndex = 0
        Me.TopLogo.TabStop = False
        '
        'Step1Panel
        '
        Me.Step1Panel.Controls.Add(Me.Step1_SelectVersionField)
        Me.Step1Panel.Controls.Add(Me.Step1_SelectVersionLabel)
        Me.Step1Panel.Controls.Add(Me.Step1_Description)
        Me.Step1Panel.Controls.Add(Me.Step1_Title)
        Me.Step1Panel.Location = New System.Drawing.Point(153, 436)
        Me.Step1Panel.Name = "Step1Panel"
        Me.Step1Panel.Padding = New System.Windows.Forms.Padding(15)
        Me.Step1Panel.Size = New System.Drawing.Size(25, 25)
        Me.Step1Panel.TabIndex = 1
        Me.Step1Panel.Visible = False
        '
        'Step1_SelectVersionField
        '
        Me.Step1_SelectVersionField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Step1_SelectVersionField.FormattingEnabled = True
        Me.Step1_SelectVersionField.Location = New System.Drawing.Point(190, 89)
        Me.Step1_SelectVersionField.Name = "Step1_SelectVersionField"
        Me.Step1_SelectVersionField.Size = New System.Drawing.Size(318, 22)
        Me.Step1_SelectVersionField.TabIndex = 3
        '
        'Step1_SelectVersionLabel
        '
        Me.Step1_SelectVersionLabel.AutoSize = True
        Me.Step1_SelectVersionLabel.Location = New System.Drawing.Point(57, 93)
        Me.Step1_SelectVersionLabel.Name = "Step1_SelectVersionLabel"
        Me.Step1_SelectVersionLabel.Size = New System.Drawing.Size(98, 14)
        Me.Step1_SelectVersionLabel.TabIndex = 2
        Me.Step1_SelectVersionLabel.Text = "Product Version:"
        '
        'Step1_Description
        '
        Me.Step1_Description.Location = New System.Drawing.Point(18, 38)
        Me.Step1_Description.Name = "Step1_Description"
        Me.Step1_Description.Size = New System.Drawing.Size(557, 48)
        Me.Step1_Description.TabIndex = 1
        Me.Step1_Description.Text = "Please select the product you want to install. Please prepare all installation me" & _
    "dia required for the selected version."
        '
        'Step1_Title
        '
        Me.Step1_Title.AutoSize = True
        Me.Step1_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1_Title.Location = New System.Drawing.Point(18, 15)
        Me.Step1_Title.Name = "Step1_Title"
        Me.Step1_Title.Size = New System.Drawing.Size(165, 14)
        Me.Step1_Title.TabIndex = 0
        Me.Step1_Title.Text = "Product Version Selection"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(507, 434)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(113, 30)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'NextBtn
        '
        Me.NextBtn.Location = New System.Drawing.Point(392, 434)
        Me.NextBtn.Name = "NextBtn"
        Me.NextBtn.Size = New System.Drawing.Size(113, 30)
        Me.NextBtn.TabIndex = 3
        Me.NextBtn.Text = "Next >"
        Me.NextBtn.UseVisualStyleBackColor = True
        '
        'PreviousBtn
        '
        Me.PreviousBtn.Location = New System.Drawing.Point(277, 434)
        Me.PreviousBtn.Name = "PreviousBtn"
        Me.PreviousBtn.Size = New System.Drawing.Size(113, 30)
        Me.PreviousBtn.TabIndex = 4
        Me.PreviousBtn.Text = "< Previous"
        Me.PreviousBtn.UseVisualStyleBackColor = True
        '
        'Step2Panel
        '
        Me.Step2Panel.Controls.Add(Me.Step2_InstallationDriveField)
        Me.Step2Panel.Controls.Add(Me.Step2_InstallationDriveLabel)
        Me.Step2Panel.Controls.Add(Me.Step2_Description)
        Me.Step2Panel.Controls.Add(Me.Step2_Title)
        Me.Step2Panel.Location = New System.Drawing.Point(215, 436)
        Me.Step2Panel.Name = "Step2Panel"
        Me.Step2Panel.Padding = New System.Windows.Forms.Padding(15)
        Me.Step2Panel.Size = New System.Drawing.Size(37, 25)
        Me.Step2Panel.TabIndex = 5
        Me.Step2Panel.Visible = False
        '
        'Step2_InstallationDriveField
        '
        Me.Step2_InstallationDriveField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Step2_InstallationDriveField.FormattingEnabled = True
        Me.Step2_InstallationDriveField.Location = New System.Drawing.Point(190, 89)
        Me.Step2_InstallationDriveField.Name = "Step2_InstallationDriveField"
        Me.Step2_InstallationDriveField.Size = New System.Drawing.Size(318, 22)
        Me.Step2_InstallationDriveField.TabIndex = 3
        '
        'Step2_InstallationDriveLabel
        '
        Me.Step2_InstallationDriveLabel.AutoSize = True
        Me.Step2_InstallationDriveLabel.Location = New System.Drawing.Point(57, 93)
        Me.Step2_InstallationDriveLabel.Name = "Step2_InstallationDriveLabel"
        Me.Step2_InstallationDriveLabel.Size = New System.Drawing.Size(100, 14)
        Me.Step2_InstallationDriveLabel.TabIndex = 2
        Me.Step2_InstallationDriveLabel.Text = "Installation Drive:"
        '
        'Step2_Description
        '
        Me.Step2_Description.Location = New System.Drawing.Point(18, 38)
        Me.Step2_Description.Name = "Step2_Description"
        Me.Step2_Description.Size = New System.Drawing.Size(572, 17)
        Me.Step2_Description.TabIndex = 1
        Me.Step2_Description.Text = "Please choose the drive that you want ## to be installed on:"
        '
        'Step2_Title
        '
        Me.Step2_Title.AutoSize = True
        Me.Step2_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step2_Title.Location = New System.Drawing.Point(18, 15)
        Me.Step2_Title.Name = "Step2_Title"
        Me.Step2_Title.Size = New System.Drawing.Size(121, 14)
        Me.Step2_Title.TabIndex = 0
        Me.Step2_Title.Text = "Installation Target"
        '
        'InstallBtn
        '
        Me.InstallBtn.Location = New System.Drawing.Point(392, 434)
        Me.InstallBtn.Name = "InstallBtn"
        Me.InstallBtn.Size = New System.Drawing.Size(113, 30)
        Me.InstallBtn.TabIndex = 6
        Me.InstallBtn.Text = "Install"
        Me.InstallBtn.UseVisualStyleBackColor = True
        '
        'Step3Panel
        '
        Me.Step3Panel.Controls.Add(Me.Step3_SmallProgressBar)
        Me.Step3Panel.Controls.Add(Me.Step3_BigProgressBar)
        Me.Step3Panel.Controls.Add(Me.Step3_ProgressLabel)
        Me.Step3Panel.Controls.Add(Me.Step3_Description)
        Me.Step3Panel.Controls.Add(Me.Step3_Title)
        Me.Step3Panel.Location = New System.Drawing.Point(28, 216)
        Me.Step3Panel.Name = "Step3Panel"
        Me.Step3Panel.Padding = New System.Windows.Forms.Padding(15)
        Me.Step3Panel.Size = New System.Drawing.Size(592, 245)
        Me.Step3Panel.TabIndex = 7
        Me.Step3Panel.Visible = False
        '
        'Step3_SmallProgressBar
        '
        Me.Step3_SmallProgressBar.Location = New System.Drawing.Point(40, 137)
        Me.Step3_SmallProgressBar.Name = "Step3_SmallProgressBar"
        Me.Step3_SmallProgressBar.Size = New System.Drawing.Size(521, 23)
        Me.Step3_SmallProgressBar.TabIndex = 4
        '
        'Step3_BigProgressBar
        '
        Me.Step3_BigProgressBar.Location = New System.Drawing.Point(40, 108)
        Me.Step3_BigProgressBar.Name = "Step3_BigProgressBar"
        Me.Step3_BigProgressBar.Size = New System.Drawing.Size(521, 23)
        Me.Step3_BigProgressBar.TabIndex = 3
        '
        'Step3_ProgressLabel
        '
        Me.Step3_ProgressLabel.AutoSize = True
        Me.Step3_ProgressLabel.Location = New System.Drawing.Point(37, 91)
        Me.Step3_ProgressLabel.Name = "Step3_ProgressLabel"
        Me.Step3_ProgressLabel.Size = New System.Drawing.Size(44, 14)
        Me.Step3_ProgressLabel.TabIndex = 2
        Me.Step3_ProgressLabel.Text = "Ready."
        '
        'Step3_Description
        '
        Me.Step3_Description.Location = New System.Drawing.Point(18, 38)
        Me.Step3_Description.Name = "Step3_Description"
        Me.Step3_Description.Size = New System.Drawing.Size(543, 40)
        Me.Step3_Description.TabIndex = 1
        Me.Step3_Description.Text = "## is being installed. Due to data size and depending on your system," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "this may take so" & _
    "me time."
        '
        'Step3_Title
        '
        Me.Step3_Title.AutoSize = True
        Me.Step3_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step3_Title.Location = New System.Drawing.Point(18, 15)
        Me.Step3_Title.Name = "Step3_Title"
        Me.Step3_Title.Size = New System.Drawing.Size(134, 14)
        Me.Step3_Title.TabIndex = 0
        Me.Step3_Title.Text = "Installation Progress"
        '
        'FinishBtn
        '
        Me.FinishBtn.Location = New System.Drawing.Point(507, 434)
        Me.FinishBtn.Name = "FinishBtn"
        Me.FinishBtn.Size = New System.Drawing.Size(113, 30)
        Me.FinishBtn.TabIndex = 8
        Me.FinishBtn.Text = "Finish"
        Me.FinishBtn.UseVisualStyleBackColor = True
        '
        'StepXPanel
        '
        Me.StepXPanel.Controls.Add(Me.StepX_BrowseTargetPathBtn)
        Me.StepXPanel.Controls.Add(Me.StepX_TargetPathField)
        Me.StepXPanel.Controls.Add(Me.StepX_TargetPathLabel)
        Me.StepXPanel.Controls.Add(Me.StepX_Description)
        Me.StepXPanel.Controls.Add(Me.StepX_Title)
        Me.StepXPanel.Location = New System.Drawing.Point(122, 436)
        Me.StepXPanel.Name = "StepXPanel"
        Me.StepXPanel.Padding = New System.Windows.Forms.Padding(15)
        Me.StepXPanel.Size = New System.Drawing.Size(25, 25)
        Me.StepXPanel.TabIndex = 9
        Me.StepXPanel.Visible = False
        '
        'StepX_BrowseTargetPathBtn
        '
        Me.StepX_BrowseTargetPathBtn.Location = New System.Drawing.Point(499, 89)
        Me.StepX_BrowseTargetPathBtn.Name = "StepX_BrowseTargetPathBtn"
        Me.StepX_BrowseTargetPathBtn.Size = New System.Drawing.Size(37, 22)
        Me.StepX_BrowseTargetPathBtn.TabIndex = 5
        Me.StepX_BrowseTargetPathBtn.Text = "..."
        Me.StepX_BrowseTargetPathBtn.UseVisualStyleBackColor = True
        '
        'StepX_TargetPathField
        '
        Me.StepX_TargetPathField.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StepX_TargetPathField.Location = New System.Drawing.Point(190, 89)
        Me.StepX_TargetPathField.Name = "StepX_TargetPathField"
        Me.StepX_TargetPathField.Size = New System.Drawing.Size(303, 22)
        Me.StepX_TargetPathField.TabIndex = 4
        Me.StepX_TargetPathField.Text = "<specify path>"
        Me.StepX_TargetPathField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StepX_TargetPathLabel
        '
        Me.StepX_TargetPathLabel.AutoSize = True
        Me.StepX_TargetPathLabel.Location = New System.Drawing.Point(57, 93)
        Me.StepX_TargetPathLabel.Name = "StepX_TargetPathLabel"
        Me.StepX_TargetPathLabel.Size = New System.Drawing.Size(111, 14)
        Me.StepX_TargetPathLabel.TabIndex = 2
        Me.StepX_TargetPathLabel.Text = "Prepar3D Location:"
        '
        'StepX_Description
        '
        Me.StepX_Description.Location = New System.Drawing.Point(18, 38)
        Me.StepX_Description.Name = "StepX_Description"
        Me.StepX_Description.Size = New System.Drawing.Size(559, 48)
        Me.StepX_Description.TabIndex = 1
        Me.StepX_Description.Text = "Setup couldn't automatically locate the installation folder of the flight sim. Pl" & _
    "ease specify it manually below:"
        '
        'StepX_Title
        '
        Me.StepX_Title.AutoSize = True
        Me.StepX_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepX_Title.Location = New System.Drawing.Point(18, 15)
        Me.StepX_Title.Name = "StepX_Title"
        Me.StepX_Title.Size = New System.Drawing.Size(154, 14)
        Me.StepX_Title.TabIndex = 0
        Me.StepX_Title.Text = "Browse Prepar3D Folder"
        '
        'StepUPanel
        '
        Me.StepUPanel.Controls.Add(Me.StepU_ProgressBar)
        Me.StepUPanel.Controls.Add(Me.StepU_ProgressLabel)
        Me.StepUPanel.Controls.Add(Me.StepU_Description)
        Me.StepUPanel.Controls.Add(Me.StepU_Title)
        Me.StepUPanel.Location = New System.Drawing.Point(91, 436)
        Me.StepUPanel.Name = "StepUPanel"
        Me.StepUPanel.Padding = New System.Windows.Forms.Padding(15)
        Me.StepUPanel.Size = New System.Drawing.Size(25, 25)
        Me.StepUPanel.TabIndex = 10
        Me.StepUPanel.Visible = False
        '
        'StepU_ProgressBar
        '
        Me.StepU_ProgressBar.Location = New System.Drawing.Point(40, 108)
        Me.StepU_ProgressBar.Name = "StepU_ProgressBar"
        Me.StepU_ProgressBar.Size = New System.Drawing.Size(521, 23)
        Me.StepU_ProgressBar.TabIndex = 3
        '
        'StepU_ProgressLabel
        '
        Me.StepU_ProgressLabel.AutoSize = True
        Me.StepU_ProgressLabel.Location = New System.Drawing.Point(37, 91)
        Me.StepU_ProgressLabel.Name = "StepU_ProgressLabel"
        Me.StepU_ProgressLabel.Size = New System.Drawing.Size(79, 14)
        Me.StepU_ProgressLabel.TabIndex = 2
        Me.StepU_ProgressLabel.Text = "Uninstalling..."
        '
        'StepU_Description
        '
        Me.StepU_Description.Location = New System.Drawing.Point(18, 38)
        Me.StepU_Description.Name = "StepU_Description"
        Me.StepU_Description.Size = New System.Drawing.Size(572, 17)
        Me.StepU_Description.TabIndex = 1
        Me.StepU_Description.Text = "## is being uninstalled. This may take a long time due to the massive data size."
        '
        'StepU_Title
        '
        Me.StepU_Title.AutoSize = True
        Me.StepU_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepU_Title.Location = New System.Drawing.Point(18, 15)
        Me.StepU_Title.Name = "StepU_Title"
        Me.StepU_Title.Size = New System.Drawing.Size(59, 14)
        Me.StepU_Title.TabIndex = 0
        Me.StepU_Title.Text = "Uninstall"
        '
        'LinkLabel
        '
        Me.LinkLabel.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LinkLabel.AutoSize = True
        Me.LinkLabel.LinkColor = System.Drawing.Color.RoyalBlue
        Me.LinkLabel.Location = New System.Drawing.Point(500, 84)
        Me.LinkLabel.Name = "LinkLabel"
        Me.LinkLabel.Size = New System.Drawing.Size(123, 14)
        Me.LinkLabel.TabIndex = 1
        Me.LinkLabel.TabStop = True
        Me.LinkLabel.Text = "http://www.addon-vendor.example"
        Me.LinkLabel.VisitedLinkColor = System.Drawing.Color.RoyalBlue
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 473)
        Me.Controls.Add(Me.StepUPanel)
        Me.Controls.Add(Me.StepXPanel)
        Me.Controls.Add(Me.FinishBtn)
        Me.Controls.Add(Me.Step3Panel)
        Me.Controls.Add(Me.InstallBtn)
        Me.Controls.Add(Me.Step2Panel)
        Me.Controls.Add(Me.PreviousBtn)
        Me.Controls.Add(Me.NextBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Step1Panel)
        Me.Controls.Add(Me.TopBackgroundPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add-on Setup"
        Me.TopBackgroundPanel.ResumeLayout(False)
        Me.TopBackgroundPanel.PerformLayout()
        CType(Me.TopLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Step1Panel.ResumeLayout(False)
        Me.Step1Panel.PerformLayout()
        Me.Step2Panel.ResumeLayout(False)
        Me.Step2Panel.PerformLayout()
        Me.Step3Panel.ResumeLayout(False)
        Me.Step3Panel.PerformLayout()
        Me.StepXPanel.ResumeLayout(False)
        Me.StepXPanel.PerformLayout()
        Me.StepUPanel.ResumeLayout(False)
        Me.StepUPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopBackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents Step1Panel As System.Windows.Forms.Panel
    Friend WithEvents Step1_Description As System.Windows.Forms.Label
    Friend WithEvents Step1_Title As System.Windows.Forms.Label
    Friend WithEvents Step1_SelectVersionField As System.Windows.Forms.ComboBox
    Friend WithEvents Step1_SelectVersionLabel As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents NextBtn As System.Windows.Forms.Button
    Friend WithEvents PreviousBtn As System.Windows.Forms.Button
    Friend WithEvents TopLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Step2Panel As System.Windows.Forms.Panel
    Friend WithEvents Step2_InstallationDriveField As System.Windows.Forms.ComboBox
    Friend WithEvents Step2_InstallationDriveLabel As System.Windows.Forms.Label
    Friend WithEvents Step2_Description As System.Windows.Forms.Label
    Friend WithEvents Step2_Title As System.Windows.Forms.Label
    Friend WithEvents InstallBtn As System.Windows.Forms.Button
    Friend WithEvents Step3Panel As System.Windows.Forms.Panel
    Friend WithEvents Step3_SmallProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Step3_BigProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Step3_ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents Step3_Description As System.Windows.Forms.Label
    Friend WithEvents Step3_Title As System.Windows.Forms.Label
    Friend WithEvents FinishBtn As System.Windows.Forms.Button
    Friend WithEvents StepXPanel As System.Windows.Forms.Panel
    Friend WithEvents StepX_TargetPathField As System.Windows.Forms.Label
    Friend WithEvents StepX_TargetPathLabel As System.Windows.Forms.Label
    Friend WithEvents StepX_Description As System.Windows.Forms.Label
    Friend WithEvents StepX_Title As System.Windows.Forms.Label
    Friend WithEvents StepX_BrowseTargetPathBtn As System.Windows.Forms.Button
    Friend WithEvents BrowseFolderDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StepUPanel As System.Windows.Forms.Panel
    Friend WithEvents StepU_ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents StepU_ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents StepU_Description As System.Windows.Forms.Label
    Friend WithEvents StepU_Title As System.Windows.Forms.Label
    Friend WithEvents LinkLabel As System.Windows.Forms.LinkLabel

End Class
End Namespace
