<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuMain_File = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMain_File_Quit = New System.Windows.Forms.ToolStripMenuItem
        Me.lvwLayer = New System.Windows.Forms.ListView
        Me.lvwcLayer_Layer = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lvwcLayer_Name = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lvwcLayer_FlattenMode = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.cmdSetupFSGlobalX = New System.Windows.Forms.Button
        Me.cmdSetupDefault = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.lblBackground = New System.Windows.Forms.Label
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmdQuit = New System.Windows.Forms.Button
        Me.mnuMain.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Font = New System.Drawing.Font("Franklin Gothic Book", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMain_File})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(781, 25)
        Me.mnuMain.TabIndex = 0
        '
        'mnuMain_File
        '
        Me.mnuMain_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMain_File_Quit})
        Me.mnuMain_File.Name = "mnuMain_File"
        Me.mnuMain_File.Size = New System.Drawing.Size(40, 21)
        Me.mnuMain_File.Text = "&File"
        '
        'mnuMain_File_Quit
        '
        Me.mnuMain_File_Quit.Name = "mnuMain_File_Quit"
        Me.mnuMain_File_Quit.Size = New System.Drawing.Size(98, 22)
        Me.mnuMain_File_Quit.Text = "&Quit"
        '
        'lvwLayer
        '
        Me.lvwLayer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwcLayer_Layer, Me.lvwcLayer_Name, Me.lvwcLayer_FlattenMode})
        Me.lvwLayer.FullRowSelect = True
        Me.lvwLayer.Location = New System.Drawing.Point(12, 144)
        Me.lvwLayer.MultiSelect = False
        Me.lvwLayer.Name = "lvwLayer"
        Me.lvwLayer.Size = New System.Drawing.Size(583, 387)
        Me.lvwLayer.TabIndex = 1
        Me.lvwLayer.UseCompatibleStateImageBehavior = False
        Me.lvwLayer.View = System.Windows.Forms.View.Details
        '
        'lvwcLayer_Layer
        '
        Me.lvwcLayer_Layer.Text = "Layer"
        '
        'lvwcLayer_Name
        '
        Me.lvwcLayer_Name.Text = "Name"
        Me.lvwcLayer_Name.Width = 400
        '
        'lvwcLayer_FlattenMode
        '
        Me.lvwcLayer_FlattenMode.Text = "Flatten-Mode"
        Me.lvwcLayer_FlattenMode.Width = 100
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "FSX.exe"
        Me.dlgOpenFile.Filter = "FSX.exe|fsx.exe"
        '
        'cmdSetupFSGlobalX
        '
        Me.cmdSetupFSGlobalX.Location = New System.Drawing.Point(601, 144)
        Me.cmdSetupFSGlobalX.Name = "cmdSetupFSGlobalX"
        Me.cmdSetupFSGlobalX.Size = New System.Drawing.Size(168, 27)
        Me.cmdSetupFSGlobalX.TabIndex = 2
        Me.cmdSetupFSGlobalX.Text = "Setup for FS Global X"
        Me.cmdSetupFSGlobalX.UseVisualStyleBackColor = True
        '
        'cmdSetupDefault
        '
        Me.cmdSetupDefault.Location = New System.Drawing.Point(601, 177)
        Me.cmdSetupDefault.Name = "cmdSetupDefault"
        Me.cmdSetupDefault.Size = New System.Drawing.Size(168, 27)
        Me.cmdSetupDefault.TabIndex = 3
        Me.cmdSetupDefault.Text = "Setup Default"
        Me.cmdSetupDefault.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 537)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(201, 27)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Save Terrain Configuration"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'lblBackground
        '
        Me.lblBackground.BackColor = System.Drawing.Color.White
        Me.lblBackground.Location = New System.Drawing.Point(-3, 25)
        Me.lblBackground.Name = "lblBackground"
        Me.lblBackground.Size = New System.Drawing.Size(784, 102)
        Me.lblBackground.TabIndex = 5
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.White
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(240, 32)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(307, 87)
        Me.picLogo.TabIndex = 6
        Me.picLogo.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 572)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(781, 27)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Franklin Gothic Book", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(766, 22)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "Developed by John Sample (john.sample@mail.example)"
        '
        'cmdQuit
        '
        Me.cmdQuit.Font = New System.Drawing.Font("Franklin Gothic Book", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdQuit.Location = New System.Drawing.Point(601, 537)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(168, 27)
        Me.cmdQuit.TabIndex = 8
        Me.cmdQuit.Text = "Quit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 599)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.lblBackground)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdSetupDefault)
        Me.Controls.Add(Me.cmdSetupFSGlobalX)
        Me.Controls.Add(Me.lvwLayer)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = New System.Drawing.Font("Franklin Gothic Book", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.mnuMain
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PILOT'S Terrain Configuration Tool (Version 1.0.10)"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuMain_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMain_File_Quit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwLayer As System.Windows.Forms.ListView
    Friend WithEvents lvwcLayer_Layer As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwcLayer_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwcLayer_FlattenMode As System.Windows.Forms.ColumnHeader
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdSetupFSGlobalX As System.Windows.Forms.Button
    Friend WithEvents cmdSetupDefault As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lblBackground As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
End Class
