<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmObj2Sections
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    Public WithEvents txtFilter As System.Windows.Forms.TextBox
    Public WithEvents cmdUnsel As System.Windows.Forms.Button
    Public WithEvents lstLayers As System.Windows.Forms.CheckedListBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cdmOK As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmObj2Sections))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.cmdUnsel = New System.Windows.Forms.Button()
        Me.lstLayers = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cdmOK = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.chkProfileElevation = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_ProfileNames = New System.Windows.Forms.ComboBox()
        Me.cmd2Profile = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_Profile = New System.Windows.Forms.TabPage()
        Me.tb_Profile_User_Elevation = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tb_Offset_Profile = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkUserElevation = New System.Windows.Forms.CheckBox()
        Me.TabPage_Section = New System.Windows.Forms.TabPage()
        Me.tb_UserElevationSection = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tb_Offset_Section = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkUserElevationSection = New System.Windows.Forms.CheckBox()
        Me.chkUseSectionSurfaceElev = New System.Windows.Forms.CheckBox()
        Me.cb_SectionSurfaceName = New System.Windows.Forms.ComboBox()
        Me.GroupBox_Block = New System.Windows.Forms.GroupBox()
        Me.cb_BlockName = New System.Windows.Forms.ComboBox()
        Me.chkErasePrevious = New System.Windows.Forms.CheckBox()
        Me.Frame1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_Profile.SuspendLayout()
        Me.TabPage_Section.SuspendLayout()
        Me.GroupBox_Block.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdSelect)
        Me.Frame1.Controls.Add(Me.txtFilter)
        Me.Frame1.Controls.Add(Me.cmdUnsel)
        Me.Frame1.Controls.Add(Me.lstLayers)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(357, 244)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Source Layers"
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(8, 210)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(121, 25)
        Me.cmdSelect.TabIndex = 7
        Me.cmdSelect.Text = "Select All"
        Me.cmdSelect.UseVisualStyleBackColor = False
        '
        'txtFilter
        '
        Me.txtFilter.AcceptsReturn = True
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilter.Location = New System.Drawing.Point(48, 20)
        Me.txtFilter.MaxLength = 0
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFilter.Size = New System.Drawing.Size(297, 20)
        Me.txtFilter.TabIndex = 5
        Me.txtFilter.Text = "*"
        '
        'cmdUnsel
        '
        Me.cmdUnsel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUnsel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnsel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnsel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnsel.Location = New System.Drawing.Point(224, 210)
        Me.cmdUnsel.Name = "cmdUnsel"
        Me.cmdUnsel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnsel.Size = New System.Drawing.Size(121, 25)
        Me.cmdUnsel.TabIndex = 4
        Me.cmdUnsel.Text = "Unselect All"
        Me.cmdUnsel.UseVisualStyleBackColor = False
        '
        'lstLayers
        '
        Me.lstLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLayers.BackColor = System.Drawing.SystemColors.Window
        Me.lstLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLayers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLayers.Location = New System.Drawing.Point(8, 48)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLayers.Size = New System.Drawing.Size(337, 139)
        Me.lstLayers.Sorted = True
        Me.lstLayers.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Filter:"
        '
        'cdmOK
        '
        Me.cdmOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cdmOK.BackColor = System.Drawing.SystemColors.Control
        Me.cdmOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cdmOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cdmOK.Location = New System.Drawing.Point(6, 152)
        Me.cdmOK.Name = "cdmOK"
        Me.cdmOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cdmOK.Size = New System.Drawing.Size(110, 23)
        Me.cdmOK.TabIndex = 1
        Me.cdmOK.Text = "To Section View"
        Me.cdmOK.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(288, 561)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(77, 23)
        Me.cmdExit.TabIndex = 0
        Me.cmdExit.Text = "Cancel"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'chkProfileElevation
        '
        Me.chkProfileElevation.AutoSize = True
        Me.chkProfileElevation.Location = New System.Drawing.Point(11, 18)
        Me.chkProfileElevation.Name = "chkProfileElevation"
        Me.chkProfileElevation.Size = New System.Drawing.Size(124, 17)
        Me.chkProfileElevation.TabIndex = 3
        Me.chkProfileElevation.Text = "Use Profile Elevation"
        Me.chkProfileElevation.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Profile Name"
        '
        'cb_ProfileNames
        '
        Me.cb_ProfileNames.FormattingEnabled = True
        Me.cb_ProfileNames.Location = New System.Drawing.Point(105, 39)
        Me.cb_ProfileNames.Name = "cb_ProfileNames"
        Me.cb_ProfileNames.Size = New System.Drawing.Size(236, 21)
        Me.cb_ProfileNames.TabIndex = 4
        '
        'cmd2Profile
        '
        Me.cmd2Profile.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmd2Profile.BackColor = System.Drawing.SystemColors.Control
        Me.cmd2Profile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd2Profile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd2Profile.Location = New System.Drawing.Point(6, 152)
        Me.cmd2Profile.Name = "cmd2Profile"
        Me.cmd2Profile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd2Profile.Size = New System.Drawing.Size(111, 23)
        Me.cmd2Profile.TabIndex = 6
        Me.cmd2Profile.Text = "To Profile View"
        Me.cmd2Profile.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage_Profile)
        Me.TabControl1.Controls.Add(Me.TabPage_Section)
        Me.TabControl1.Location = New System.Drawing.Point(8, 348)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(357, 207)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage_Profile
        '
        Me.TabPage_Profile.Controls.Add(Me.tb_Profile_User_Elevation)
        Me.TabPage_Profile.Controls.Add(Me.Label10)
        Me.TabPage_Profile.Controls.Add(Me.Label5)
        Me.TabPage_Profile.Controls.Add(Me.Label4)
        Me.TabPage_Profile.Controls.Add(Me.tb_Offset_Profile)
        Me.TabPage_Profile.Controls.Add(Me.Label3)
        Me.TabPage_Profile.Controls.Add(Me.Label2)
        Me.TabPage_Profile.Controls.Add(Me.cmd2Profile)
        Me.TabPage_Profile.Controls.Add(Me.chkUserElevation)
        Me.TabPage_Profile.Controls.Add(Me.chkProfileElevation)
        Me.TabPage_Profile.Controls.Add(Me.cb_ProfileNames)
        Me.TabPage_Profile.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Profile.Name = "TabPage_Profile"
        Me.TabPage_Profile.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Profile.Size = New System.Drawing.Size(349, 181)
        Me.TabPage_Profile.TabIndex = 0
        Me.TabPage_Profile.Text = "Profile"
        Me.TabPage_Profile.UseVisualStyleBackColor = True
        '
        'tb_Profile_User_Elevation
        '
        Me.tb_Profile_User_Elevation.Location = New System.Drawing.Point(105, 111)
        Me.tb_Profile_User_Elevation.Name = "tb_Profile_User_Elevation"
        Me.tb_Profile_User_Elevation.Size = New System.Drawing.Size(196, 20)
        Me.tb_Profile_User_Elevation.TabIndex = 7
        Me.tb_Profile_User_Elevation.Text = "0.0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(307, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "meter"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(307, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "meter"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Elevation"
        '
        'tb_Offset_Profile
        '
        Me.tb_Offset_Profile.Location = New System.Drawing.Point(105, 66)
        Me.tb_Offset_Profile.Name = "tb_Offset_Profile"
        Me.tb_Offset_Profile.Size = New System.Drawing.Size(196, 20)
        Me.tb_Offset_Profile.TabIndex = 7
        Me.tb_Offset_Profile.Text = "0.0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Vertical offset"
        '
        'chkUserElevation
        '
        Me.chkUserElevation.AutoSize = True
        Me.chkUserElevation.Location = New System.Drawing.Point(9, 92)
        Me.chkUserElevation.Name = "chkUserElevation"
        Me.chkUserElevation.Size = New System.Drawing.Size(117, 17)
        Me.chkUserElevation.TabIndex = 3
        Me.chkUserElevation.Text = "Use User Elevation"
        Me.chkUserElevation.UseVisualStyleBackColor = True
        '
        'TabPage_Section
        '
        Me.TabPage_Section.Controls.Add(Me.tb_UserElevationSection)
        Me.TabPage_Section.Controls.Add(Me.Label11)
        Me.TabPage_Section.Controls.Add(Me.Label6)
        Me.TabPage_Section.Controls.Add(Me.Label7)
        Me.TabPage_Section.Controls.Add(Me.tb_Offset_Section)
        Me.TabPage_Section.Controls.Add(Me.Label8)
        Me.TabPage_Section.Controls.Add(Me.Label9)
        Me.TabPage_Section.Controls.Add(Me.chkUserElevationSection)
        Me.TabPage_Section.Controls.Add(Me.chkUseSectionSurfaceElev)
        Me.TabPage_Section.Controls.Add(Me.cb_SectionSurfaceName)
        Me.TabPage_Section.Controls.Add(Me.cdmOK)
        Me.TabPage_Section.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Section.Name = "TabPage_Section"
        Me.TabPage_Section.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Section.Size = New System.Drawing.Size(349, 181)
        Me.TabPage_Section.TabIndex = 1
        Me.TabPage_Section.Text = "Section"
        Me.TabPage_Section.UseVisualStyleBackColor = True
        '
        'tb_UserElevationSection
        '
        Me.tb_UserElevationSection.Location = New System.Drawing.Point(105, 108)
        Me.tb_UserElevationSection.Name = "tb_UserElevationSection"
        Me.tb_UserElevationSection.Size = New System.Drawing.Size(196, 20)
        Me.tb_UserElevationSection.TabIndex = 15
        Me.tb_UserElevationSection.Text = "0.0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(307, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "meter"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(307, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "meter"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 111)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Elevation"
        '
        'tb_Offset_Section
        '
        Me.tb_Offset_Section.Location = New System.Drawing.Point(105, 63)
        Me.tb_Offset_Section.Name = "tb_Offset_Section"
        Me.tb_Offset_Section.Size = New System.Drawing.Size(196, 20)
        Me.tb_Offset_Section.TabIndex = 16
        Me.tb_Offset_Section.Text = "0.0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Offset"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Surface Name"
        '
        'chkUserElevationSection
        '
        Me.chkUserElevationSection.AutoSize = True
        Me.chkUserElevationSection.Location = New System.Drawing.Point(9, 89)
        Me.chkUserElevationSection.Name = "chkUserElevationSection"
        Me.chkUserElevationSection.Size = New System.Drawing.Size(117, 17)
        Me.chkUserElevationSection.TabIndex = 8
        Me.chkUserElevationSection.Text = "Use User Elevation"
        Me.chkUserElevationSection.UseVisualStyleBackColor = True
        '
        'chkUseSectionSurfaceElev
        '
        Me.chkUseSectionSurfaceElev.AutoSize = True
        Me.chkUseSectionSurfaceElev.Checked = True
        Me.chkUseSectionSurfaceElev.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSectionSurfaceElev.Location = New System.Drawing.Point(11, 15)
        Me.chkUseSectionSurfaceElev.Name = "chkUseSectionSurfaceElev"
        Me.chkUseSectionSurfaceElev.Size = New System.Drawing.Size(171, 17)
        Me.chkUseSectionSurfaceElev.TabIndex = 9
        Me.chkUseSectionSurfaceElev.Text = "Use Section Surface Elevation"
        Me.chkUseSectionSurfaceElev.UseVisualStyleBackColor = True
        '
        'cb_SectionSurfaceName
        '
        Me.cb_SectionSurfaceName.FormattingEnabled = True
        Me.cb_SectionSurfaceName.Location = New System.Drawing.Point(105, 36)
        Me.cb_SectionSurfaceName.Name = "cb_SectionSurfaceName"
        Me.cb_SectionSurfaceName.Size = New System.Drawing.Size(236, 21)
        Me.cb_SectionSurfaceName.TabIndex = 10
        '
        'GroupBox_Block
        '
        Me.GroupBox_Block.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Block.Controls.Add(Me.cb_BlockName)
        Me.GroupBox_Block.Controls.Add(Me.chkErasePrevious)
        Me.GroupBox_Block.Location = New System.Drawing.Point(8, 263)
        Me.GroupBox_Block.Name = "GroupBox_Block"
        Me.GroupBox_Block.Size = New System.Drawing.Size(357, 74)
        Me.GroupBox_Block.TabIndex = 8
        Me.GroupBox_Block.TabStop = False
        Me.GroupBox_Block.Text = "Block"
        '
        'cb_BlockName
        '
        Me.cb_BlockName.FormattingEnabled = True
        Me.cb_BlockName.Location = New System.Drawing.Point(6, 19)
        Me.cb_BlockName.Name = "cb_BlockName"
        Me.cb_BlockName.Size = New System.Drawing.Size(338, 21)
        Me.cb_BlockName.TabIndex = 0
        '
        'chkErasePrevious
        '
        Me.chkErasePrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkErasePrevious.AutoSize = True
        Me.chkErasePrevious.Checked = True
        Me.chkErasePrevious.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkErasePrevious.Location = New System.Drawing.Point(6, 51)
        Me.chkErasePrevious.Name = "chkErasePrevious"
        Me.chkErasePrevious.Size = New System.Drawing.Size(97, 17)
        Me.chkErasePrevious.TabIndex = 9
        Me.chkErasePrevious.Text = "Erase Previous"
        Me.chkErasePrevious.UseVisualStyleBackColor = True
        '
        'frmObj2Sections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(371, 592)
        Me.Controls.Add(Me.GroupBox_Block)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdExit)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmObj2Sections"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Objects to Profile / Sections Views projection"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_Profile.ResumeLayout(False)
        Me.TabPage_Profile.PerformLayout()
        Me.TabPage_Section.ResumeLayout(False)
        Me.TabPage_Section.PerformLayout()
        Me.GroupBox_Block.ResumeLayout(False)
        Me.GroupBox_Block.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkProfileElevation As System.Windows.Forms.CheckBox
    Public WithEvents cmd2Profile As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cb_ProfileNames As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Profile As System.Windows.Forms.TabPage
    Friend WithEvents tb_Profile_User_Elevation As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tb_Offset_Profile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkUserElevation As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage_Section As System.Windows.Forms.TabPage
    Friend WithEvents tb_UserElevationSection As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tb_Offset_Section As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkUserElevationSection As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSectionSurfaceElev As System.Windows.Forms.CheckBox
    Friend WithEvents cb_SectionSurfaceName As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Block As System.Windows.Forms.GroupBox
    Friend WithEvents cb_BlockName As System.Windows.Forms.ComboBox
    Friend WithEvents chkErasePrevious As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
End Class
