<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSurf2RegDis
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents ComboZprec As System.Windows.Forms.ComboBox
	Public WithEvents comboXYPrec As System.Windows.Forms.ComboBox
	Public WithEvents chkBRK As System.Windows.Forms.CheckBox
	Public WithEvents chkDIS As System.Windows.Forms.CheckBox
	Public WithEvents chkREG As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents txtFolder As System.Windows.Forms.TextBox
	Public WithEvents txtDIS As System.Windows.Forms.TextBox
	Public WithEvents txtREG As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents comboSurf As System.Windows.Forms.ComboBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSurf2RegDis))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtFolder = New System.Windows.Forms.TextBox()
		Me.txtDIS = New System.Windows.Forms.TextBox()
		Me.txtREG = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.comboSurf = New System.Windows.Forms.ComboBox()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.ComboZprec = New System.Windows.Forms.ComboBox()
		Me.chkREG = New System.Windows.Forms.CheckBox()
		Me.comboXYPrec = New System.Windows.Forms.ComboBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.chkBRK = New System.Windows.Forms.CheckBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.chkDIS = New System.Windows.Forms.CheckBox()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Frame3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtFolder
		'
		Me.txtFolder.AcceptsReturn = True
		Me.txtFolder.BackColor = System.Drawing.SystemColors.Window
		Me.txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFolder.Enabled = False
		Me.txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFolder.Location = New System.Drawing.Point(68, 24)
		Me.txtFolder.MaxLength = 0
		Me.txtFolder.Multiline = True
		Me.txtFolder.Name = "txtFolder"
		Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFolder.Size = New System.Drawing.Size(309, 37)
		Me.txtFolder.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.txtFolder, "Working (Drawing) folder ")
		'
		'txtDIS
		'
		Me.txtDIS.AcceptsReturn = True
		Me.txtDIS.BackColor = System.Drawing.SystemColors.Window
		Me.txtDIS.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDIS.Enabled = False
		Me.txtDIS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDIS.Location = New System.Drawing.Point(68, 100)
		Me.txtDIS.MaxLength = 0
		Me.txtDIS.Name = "txtDIS"
		Me.txtDIS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDIS.Size = New System.Drawing.Size(309, 20)
		Me.txtDIS.TabIndex = 8
		Me.ToolTip1.SetToolTip(Me.txtDIS, "DIS (Breaklines) file name")
		'
		'txtREG
		'
		Me.txtREG.AcceptsReturn = True
		Me.txtREG.BackColor = System.Drawing.SystemColors.Window
		Me.txtREG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtREG.Enabled = False
		Me.txtREG.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtREG.Location = New System.Drawing.Point(68, 64)
		Me.txtREG.MaxLength = 0
		Me.txtREG.Name = "txtREG"
		Me.txtREG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtREG.Size = New System.Drawing.Size(309, 20)
		Me.txtREG.TabIndex = 7
		Me.ToolTip1.SetToolTip(Me.txtREG, "REG (points) file name")
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(8, 28)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(45, 17)
		Me.Label3.TabIndex = 9
		Me.Label3.Text = "Folder :"
		Me.ToolTip1.SetToolTip(Me.Label3, "Working folder")
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 104)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(57, 17)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "DIS  File :"
		Me.ToolTip1.SetToolTip(Me.Label2, "Breaklines  file")
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 72)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(57, 17)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "REG File :"
		Me.ToolTip1.SetToolTip(Me.Label1, "Point file")
		'
		'comboSurf
		'
		Me.comboSurf.BackColor = System.Drawing.SystemColors.Window
		Me.comboSurf.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboSurf.ForeColor = System.Drawing.SystemColors.WindowText
		Me.comboSurf.Location = New System.Drawing.Point(8, 20)
		Me.comboSurf.Name = "comboSurf"
		Me.comboSurf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboSurf.Size = New System.Drawing.Size(369, 21)
		Me.comboSurf.TabIndex = 1
		Me.comboSurf.Text = "sourseSurf"
		Me.ToolTip1.SetToolTip(Me.comboSurf, "Select Top(Upper) Surface")
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.ComboZprec)
		Me.Frame3.Controls.Add(Me.chkREG)
		Me.Frame3.Controls.Add(Me.comboXYPrec)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.Controls.Add(Me.chkBRK)
		Me.Frame3.Controls.Add(Me.Label5)
		Me.Frame3.Controls.Add(Me.chkDIS)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(8, 64)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(385, 182)
		Me.Frame3.TabIndex = 11
		Me.Frame3.TabStop = False
		Me.Frame3.Text = " Options "
		'
		'ComboZprec
		'
		Me.ComboZprec.BackColor = System.Drawing.SystemColors.Window
		Me.ComboZprec.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboZprec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboZprec.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboZprec.Location = New System.Drawing.Point(190, 129)
		Me.ComboZprec.Name = "ComboZprec"
		Me.ComboZprec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboZprec.Size = New System.Drawing.Size(73, 21)
		Me.ComboZprec.TabIndex = 19
		'
		'chkREG
		'
		Me.chkREG.BackColor = System.Drawing.SystemColors.Control
		Me.chkREG.Checked = True
		Me.chkREG.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkREG.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkREG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkREG.Location = New System.Drawing.Point(11, 16)
		Me.chkREG.Name = "chkREG"
		Me.chkREG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkREG.Size = New System.Drawing.Size(225, 21)
		Me.chkREG.TabIndex = 13
		Me.chkREG.Text = "Surface points to REG (points) file"
		Me.chkREG.UseVisualStyleBackColor = False
		'
		'comboXYPrec
		'
		Me.comboXYPrec.BackColor = System.Drawing.SystemColors.Window
		Me.comboXYPrec.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboXYPrec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboXYPrec.ForeColor = System.Drawing.SystemColors.WindowText
		Me.comboXYPrec.Location = New System.Drawing.Point(190, 101)
		Me.comboXYPrec.Name = "comboXYPrec"
		Me.comboXYPrec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboXYPrec.Size = New System.Drawing.Size(73, 21)
		Me.comboXYPrec.TabIndex = 18
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(11, 133)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(163, 17)
		Me.Label4.TabIndex = 16
		Me.Label4.Text = "Elevation precision"
		'
		'chkBRK
		'
		Me.chkBRK.BackColor = System.Drawing.SystemColors.Control
		Me.chkBRK.Checked = True
		Me.chkBRK.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkBRK.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkBRK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBRK.Location = New System.Drawing.Point(10, 43)
		Me.chkBRK.Name = "chkBRK"
		Me.chkBRK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBRK.Size = New System.Drawing.Size(325, 17)
		Me.chkBRK.TabIndex = 15
		Me.chkBRK.Text = "Add Surface Breaklines to DIS (breaklines) file"
		Me.chkBRK.UseVisualStyleBackColor = False
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(11, 105)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(163, 17)
		Me.Label5.TabIndex = 17
		Me.Label5.Text = "Coordinates precision"
		'
		'chkDIS
		'
		Me.chkDIS.BackColor = System.Drawing.SystemColors.Control
		Me.chkDIS.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDIS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDIS.Location = New System.Drawing.Point(10, 66)
		Me.chkDIS.Name = "chkDIS"
		Me.chkDIS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDIS.Size = New System.Drawing.Size(261, 21)
		Me.chkDIS.TabIndex = 14
		Me.chkDIS.Text = "Surface triangles as DIS (breaklines) file"
		Me.chkDIS.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.txtFolder)
		Me.Frame2.Controls.Add(Me.txtDIS)
		Me.Frame2.Controls.Add(Me.txtREG)
		Me.Frame2.Controls.Add(Me.Label3)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 252)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(385, 129)
		Me.Frame2.TabIndex = 4
		Me.Frame2.TabStop = False
		Me.Frame2.Text = " Output files"
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(264, 388)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(125, 25)
		Me.Command2.TabIndex = 3
		Me.Command2.Text = "Cancel"
		Me.Command2.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(8, 388)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(125, 25)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Text = "OK."
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.comboSurf)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(385, 49)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Tag = "2130"
		Me.Frame1.Text = "Source Surface"
		'
		'frmSurf2RegDis
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(401, 422)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSurf2RegDis"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "C3DIL  Export Surface as REG and DIS Files"
		Me.Frame3.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
