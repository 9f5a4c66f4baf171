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
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SphereMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportTextureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DDSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BMPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.JPGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TIFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ImportCubeMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.EnableControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.LoadModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.WireframeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.pb = New System.Windows.Forms.PictureBox
        Me.lblrendertype = New System.Windows.Forms.Label
        Me.lblfps = New System.Windows.Forms.Label
        Me.MainMenu.SuspendLayout()
        CType(Me.pb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(673, 24)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Text = "Main Menu"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem, Me.toolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(121, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SphereMappingToolStripMenuItem, Me.ImportTextureToolStripMenuItem, Me.ToolStripSeparator2, Me.ImportCubeMapToolStripMenuItem, Me.ToolStripSeparator3, Me.EnableControlsToolStripMenuItem, Me.ToolStripSeparator4, Me.LoadModelToolStripMenuItem, Me.ToolStripSeparator5, Me.WireframeToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'SphereMappingToolStripMenuItem
        '
        Me.SphereMappingToolStripMenuItem.CheckOnClick = True
        Me.SphereMappingToolStripMenuItem.Name = "SphereMappingToolStripMenuItem"
        Me.SphereMappingToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+S"
        Me.SphereMappingToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SphereMappingToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.SphereMappingToolStripMenuItem.Text = "Sphere Mapping"
        '
        'ImportTextureToolStripMenuItem
        '
        Me.ImportTextureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DDSToolStripMenuItem, Me.BMPToolStripMenuItem, Me.JPGToolStripMenuItem, Me.TIFToolStripMenuItem})
        Me.ImportTextureToolStripMenuItem.Name = "ImportTextureToolStripMenuItem"
        Me.ImportTextureToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.ImportTextureToolStripMenuItem.Text = "Import Texture"
        '
        'DDSToolStripMenuItem
        '
        Me.DDSToolStripMenuItem.Name = "DDSToolStripMenuItem"
        Me.DDSToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.DDSToolStripMenuItem.Text = "DDS"
        '
        'BMPToolStripMenuItem
        '
        Me.BMPToolStripMenuItem.Name = "BMPToolStripMenuItem"
        Me.BMPToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.BMPToolStripMenuItem.Text = "BMP"
        '
        'JPGToolStripMenuItem
        '
        Me.JPGToolStripMenuItem.Name = "JPGToolStripMenuItem"
        Me.JPGToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.JPGToolStripMenuItem.Text = "JPG"
        '
        'TIFToolStripMenuItem
        '
        Me.TIFToolStripMenuItem.Name = "TIFToolStripMenuItem"
        Me.TIFToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.TIFToolStripMenuItem.Text = "TIF"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(208, 6)
        '
        'ImportCubeMapToolStripMenuItem
        '
        Me.ImportCubeMapToolStripMenuItem.Name = "ImportCubeMapToolStripMenuItem"
        Me.ImportCubeMapToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.ImportCubeMapToolStripMenuItem.Text = "Import Cube Map"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(208, 6)
        '
        'EnableControlsToolStripMenuItem
        '
        Me.EnableControlsToolStripMenuItem.Checked = My.MySettings.Default.EnableControls
        Me.EnableControlsToolStripMenuItem.CheckOnClick = True
        Me.EnableControlsToolStripMenuItem.CheckState = If(My.MySettings.Default.EnableControls, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        Me.EnableControlsToolStripMenuItem.Name = "EnableControlsToolStripMenuItem"
        Me.EnableControlsToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+E"
        Me.EnableControlsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.EnableControlsToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.EnableControlsToolStripMenuItem.Text = "Enable Controls"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(208, 6)
        '
        'LoadModelToolStripMenuItem
        '
        Me.LoadModelToolStripMenuItem.Name = "LoadModelToolStripMenuItem"
        Me.LoadModelToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.LoadModelToolStripMenuItem.Text = "Load Model"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(208, 6)
        '
        'WireframeToolStripMenuItem
        '
        Me.WireframeToolStripMenuItem.Name = "WireframeToolStripMenuItem"
        Me.WireframeToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.WireframeToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.WireframeToolStripMenuItem.Text = "Wireframe"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'pb
        '
        Me.pb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pb.Location = New System.Drawing.Point(0, 24)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(673, 683)
        Me.pb.TabIndex = 1
        Me.pb.TabStop = False
        '
        'lblrendertype
        '
        Me.lblrendertype.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblrendertype.AutoSize = True
        Me.lblrendertype.BackColor = System.Drawing.Color.Blue
        Me.lblrendertype.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblrendertype.Location = New System.Drawing.Point(12, 684)
        Me.lblrendertype.Name = "lblrendertype"
        Me.lblrendertype.Size = New System.Drawing.Size(0, 14)
        Me.lblrendertype.TabIndex = 2
        '
        'lblfps
        '
        Me.lblfps.AutoSize = True
        Me.lblfps.BackColor = System.Drawing.Color.Blue
        Me.lblfps.Font = New System.Drawing.Font("Arial Black", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfps.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblfps.Location = New System.Drawing.Point(12, 35)
        Me.lblfps.Name = "lblfps"
        Me.lblfps.Size = New System.Drawing.Size(0, 40)
        Me.lblfps.TabIndex = 3
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(673, 707)
        Me.Controls.Add(Me.lblfps)
        Me.Controls.Add(Me.lblrendertype)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.MainMenu)
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "frmMain"
        Me.ShowIcon = False
        Me.Text = "Construct Skinning Utility"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        CType(Me.pb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pb As System.Windows.Forms.PictureBox
    Friend WithEvents SphereMappingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportTextureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportCubeMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnableControlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DDSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BMPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JPGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TIFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WireframeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblrendertype As System.Windows.Forms.Label
    Friend WithEvents lblfps As System.Windows.Forms.Label

End Class
