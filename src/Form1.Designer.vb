<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lb = New System.Windows.Forms.ListBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.CommandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GenerateLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CleanPatchGameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearCachesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAwesomewareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateNewUserdataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LaunchGameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LaunchTS3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SafeModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KnownBadPackagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LatestPatchLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ComputerSpecsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConflictingSoftwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CoreModConflictsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UserdataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UserdataModsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.UserdataToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SupportForumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lnkUpdate = New System.Windows.Forms.LinkLabel
        Me.lbc = New System.Windows.Forms.CheckedListBox
        Me.btn32 = New System.Windows.Forms.RadioButton
        Me.btn64 = New System.Windows.Forms.RadioButton
        Me.conflict = New System.Windows.Forms.CheckBox
        Me.patcher = New System.Windows.Forms.CheckBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb
        '
        Me.lb.FormattingEnabled = True
        Me.lb.HorizontalScrollbar = True
        Me.lb.Location = New System.Drawing.Point(0, 25)
        Me.lb.Name = "lb"
        Me.lb.Size = New System.Drawing.Size(438, 420)
        Me.lb.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommandToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ScanToolStripMenuItem, Me.BackupToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(437, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CommandToolStripMenuItem
        '
        Me.CommandToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateLogToolStripMenuItem, Me.SaveLogToolStripMenuItem, Me.ClearLogToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.CommandToolStripMenuItem.Name = "CommandToolStripMenuItem"
        Me.CommandToolStripMenuItem.Size = New System.Drawing.Size(76, 20)
        Me.CommandToolStripMenuItem.Text = "Command"
        '
        'GenerateLogToolStripMenuItem
        '
        Me.GenerateLogToolStripMenuItem.Name = "GenerateLogToolStripMenuItem"
        Me.GenerateLogToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.GenerateLogToolStripMenuItem.Text = "Full Diagnosis"
        '
        'SaveLogToolStripMenuItem
        '
        Me.SaveLogToolStripMenuItem.Name = "SaveLogToolStripMenuItem"
        Me.SaveLogToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.SaveLogToolStripMenuItem.Text = "Save Log"
        '
        'ClearLogToolStripMenuItem
        '
        Me.ClearLogToolStripMenuItem.Name = "ClearLogToolStripMenuItem"
        Me.ClearLogToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ClearLogToolStripMenuItem.Text = "Clear Log"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CleanPatchGameToolStripMenuItem, Me.ClearCachesToolStripMenuItem, Me.DeleteAwesomewareToolStripMenuItem, Me.CreateNewUserdataToolStripMenuItem, Me.LaunchGameToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'CleanPatchGameToolStripMenuItem
        '
        Me.CleanPatchGameToolStripMenuItem.Name = "CleanPatchGameToolStripMenuItem"
        Me.CleanPatchGameToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.CleanPatchGameToolStripMenuItem.Text = "Clean Patch Game"
        '
        'ClearCachesToolStripMenuItem
        '
        Me.ClearCachesToolStripMenuItem.Name = "ClearCachesToolStripMenuItem"
        Me.ClearCachesToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ClearCachesToolStripMenuItem.Text = "Clear Caches"
        '
        'DeleteAwesomewareToolStripMenuItem
        '
        Me.DeleteAwesomewareToolStripMenuItem.Name = "DeleteAwesomewareToolStripMenuItem"
        Me.DeleteAwesomewareToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.DeleteAwesomewareToolStripMenuItem.Text = "Delete Awesomeware"
        '
        'CreateNewUserdataToolStripMenuItem
        '
        Me.CreateNewUserdataToolStripMenuItem.Name = "CreateNewUserdataToolStripMenuItem"
        Me.CreateNewUserdataToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.CreateNewUserdataToolStripMenuItem.Text = "Create New Userdata"
        '
        'LaunchGameToolStripMenuItem
        '
        Me.LaunchGameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LaunchTS3ToolStripMenuItem, Me.SafeModeToolStripMenuItem})
        Me.LaunchGameToolStripMenuItem.Name = "LaunchGameToolStripMenuItem"
        Me.LaunchGameToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.LaunchGameToolStripMenuItem.Text = "Launch Game"
        '
        'LaunchTS3ToolStripMenuItem
        '
        Me.LaunchTS3ToolStripMenuItem.Name = "LaunchTS3ToolStripMenuItem"
        Me.LaunchTS3ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LaunchTS3ToolStripMenuItem.Text = "Normal Mode"
        '
        'SafeModeToolStripMenuItem
        '
        Me.SafeModeToolStripMenuItem.Name = "SafeModeToolStripMenuItem"
        Me.SafeModeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SafeModeToolStripMenuItem.Text = "Safe Mode"
        '
        'ScanToolStripMenuItem
        '
        Me.ScanToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KnownBadPackagesToolStripMenuItem, Me.LatestPatchLogToolStripMenuItem, Me.ComputerSpecsToolStripMenuItem, Me.ConflictingSoftwareToolStripMenuItem, Me.CoreModConflictsToolStripMenuItem})
        Me.ScanToolStripMenuItem.Name = "ScanToolStripMenuItem"
        Me.ScanToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.ScanToolStripMenuItem.Text = "Scan..."
        '
        'KnownBadPackagesToolStripMenuItem
        '
        Me.KnownBadPackagesToolStripMenuItem.Name = "KnownBadPackagesToolStripMenuItem"
        Me.KnownBadPackagesToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.KnownBadPackagesToolStripMenuItem.Text = "'Bad' Packages"
        '
        'LatestPatchLogToolStripMenuItem
        '
        Me.LatestPatchLogToolStripMenuItem.Name = "LatestPatchLogToolStripMenuItem"
        Me.LatestPatchLogToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.LatestPatchLogToolStripMenuItem.Text = "Latest Patch Log"
        '
        'ComputerSpecsToolStripMenuItem
        '
        Me.ComputerSpecsToolStripMenuItem.Name = "ComputerSpecsToolStripMenuItem"
        Me.ComputerSpecsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ComputerSpecsToolStripMenuItem.Text = "Computer Specs"
        '
        'ConflictingSoftwareToolStripMenuItem
        '
        Me.ConflictingSoftwareToolStripMenuItem.Name = "ConflictingSoftwareToolStripMenuItem"
        Me.ConflictingSoftwareToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ConflictingSoftwareToolStripMenuItem.Text = "Conflicting Software "
        '
        'CoreModConflictsToolStripMenuItem
        '
        Me.CoreModConflictsToolStripMenuItem.Name = "CoreModConflictsToolStripMenuItem"
        Me.CoreModConflictsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CoreModConflictsToolStripMenuItem.Text = "Core Mod Conflicts"
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModsToolStripMenuItem, Me.UserdataToolStripMenuItem, Me.UserdataModsToolStripMenuItem, Me.RestoreToolStripMenuItem})
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.BackupToolStripMenuItem.Text = "Backup"
        '
        'ModsToolStripMenuItem
        '
        Me.ModsToolStripMenuItem.Name = "ModsToolStripMenuItem"
        Me.ModsToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.ModsToolStripMenuItem.Text = "Mods"
        '
        'UserdataToolStripMenuItem
        '
        Me.UserdataToolStripMenuItem.Name = "UserdataToolStripMenuItem"
        Me.UserdataToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.UserdataToolStripMenuItem.Text = "Userdata"
        '
        'UserdataModsToolStripMenuItem
        '
        Me.UserdataModsToolStripMenuItem.Name = "UserdataModsToolStripMenuItem"
        Me.UserdataModsToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.UserdataModsToolStripMenuItem.Text = "Userdata + Mods"
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModsToolStripMenuItem1, Me.UserdataToolStripMenuItem1})
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'ModsToolStripMenuItem1
        '
        Me.ModsToolStripMenuItem1.Name = "ModsToolStripMenuItem1"
        Me.ModsToolStripMenuItem1.Size = New System.Drawing.Size(120, 22)
        Me.ModsToolStripMenuItem1.Text = "Mods"
        '
        'UserdataToolStripMenuItem1
        '
        Me.UserdataToolStripMenuItem1.Name = "UserdataToolStripMenuItem1"
        Me.UserdataToolStripMenuItem1.Size = New System.Drawing.Size(120, 22)
        Me.UserdataToolStripMenuItem1.Text = "Userdata"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.SupportForumToolStripMenuItem, Me.DocumentationToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'SupportForumToolStripMenuItem
        '
        Me.SupportForumToolStripMenuItem.Name = "SupportForumToolStripMenuItem"
        Me.SupportForumToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SupportForumToolStripMenuItem.Text = "Support Forum"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.DocumentationToolStripMenuItem.Text = "Documentation"
        '
        'lnkUpdate
        '
        Me.lnkUpdate.AutoSize = True
        Me.lnkUpdate.Location = New System.Drawing.Point(321, 7)
        Me.lnkUpdate.Name = "lnkUpdate"
        Me.lnkUpdate.Size = New System.Drawing.Size(94, 13)
        Me.lnkUpdate.TabIndex = 2
        Me.lnkUpdate.TabStop = True
        Me.lnkUpdate.Text = "Check For Update"
        '
        'lbc
        '
        Me.lbc.FormattingEnabled = True
        Me.lbc.HorizontalScrollbar = True
        Me.lbc.Location = New System.Drawing.Point(0, 25)
        Me.lbc.Name = "lbc"
        Me.lbc.Size = New System.Drawing.Size(438, 424)
        Me.lbc.TabIndex = 3
        Me.lbc.Visible = False
        '
        'btn32
        '
        Me.btn32.AutoSize = True
        Me.btn32.Location = New System.Drawing.Point(520, 154)
        Me.btn32.Name = "btn32"
        Me.btn32.Size = New System.Drawing.Size(52, 17)
        Me.btn32.TabIndex = 4
        Me.btn32.TabStop = True
        Me.btn32.Text = "btn32"
        Me.btn32.UseVisualStyleBackColor = True
        '
        'btn64
        '
        Me.btn64.AutoSize = True
        Me.btn64.Location = New System.Drawing.Point(520, 168)
        Me.btn64.Name = "btn64"
        Me.btn64.Size = New System.Drawing.Size(52, 17)
        Me.btn64.TabIndex = 5
        Me.btn64.TabStop = True
        Me.btn64.Text = "btn64"
        Me.btn64.UseVisualStyleBackColor = True
        '
        'conflict
        '
        Me.conflict.AutoSize = True
        Me.conflict.Location = New System.Drawing.Point(504, 208)
        Me.conflict.Name = "conflict"
        Me.conflict.Size = New System.Drawing.Size(108, 17)
        Me.conflict.TabIndex = 6
        Me.conflict.Text = "Conflict Controller"
        Me.conflict.UseVisualStyleBackColor = True
        '
        'patcher
        '
        Me.patcher.AutoSize = True
        Me.patcher.Location = New System.Drawing.Point(501, 233)
        Me.patcher.Name = "patcher"
        Me.patcher.Size = New System.Drawing.Size(110, 17)
        Me.patcher.TabIndex = 7
        Me.patcher.Text = "Patcher Controller"
        Me.patcher.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(155, 454)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(133, 30)
        Me.btnRemove.TabIndex = 8
        Me.btnRemove.Text = "Remove Checked Items"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(98, 506)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(243, 20)
        Me.txtFileName.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(437, 486)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.patcher)
        Me.Controls.Add(Me.conflict)
        Me.Controls.Add(Me.btn64)
        Me.Controls.Add(Me.btn32)
        Me.Controls.Add(Me.lnkUpdate)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lbc)
        Me.Controls.Add(Me.lb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sims 3 Repair Utility"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb As System.Windows.Forms.ListBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CommandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CleanPatchGameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearCachesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAwesomewareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateNewUserdataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KnownBadPackagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LatestPatchLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComputerSpecsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConflictingSoftwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserdataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserdataModsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupportForumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkUpdate As System.Windows.Forms.LinkLabel
    Friend WithEvents lbc As System.Windows.Forms.CheckedListBox
    Friend WithEvents btn32 As System.Windows.Forms.RadioButton
    Friend WithEvents btn64 As System.Windows.Forms.RadioButton
    Friend WithEvents conflict As System.Windows.Forms.CheckBox
    Friend WithEvents patcher As System.Windows.Forms.CheckBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents CoreModConflictsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents UserdataToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchGameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchTS3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SafeModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
