<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurfacePointsAnnot1
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Renamed()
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
	Public WithEvents chkDes As System.Windows.Forms.CheckBox
	Public WithEvents chkExist As System.Windows.Forms.CheckBox
	Public WithEvents chkDiff As System.Windows.Forms.CheckBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtAng As System.Windows.Forms.TextBox
	Public WithEvents cmdPickAngle As System.Windows.Forms.Button
	Public WithEvents chkPrefix As System.Windows.Forms.CheckBox
	Public WithEvents chkErase As System.Windows.Forms.CheckBox
	Public WithEvents txtLayer As System.Windows.Forms.TextBox
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents comboEG As System.Windows.Forms.ComboBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents cmdPickBase As System.Windows.Forms.Button
	Public WithEvents comboDesign As System.Windows.Forms.ComboBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSurfacePointsAnnot1))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdPickAngle = New System.Windows.Forms.Button()
		Me.comboEG = New System.Windows.Forms.ComboBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.cmdPickBase = New System.Windows.Forms.Button()
		Me.comboDesign = New System.Windows.Forms.ComboBox()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.chkDes = New System.Windows.Forms.CheckBox()
		Me.chkExist = New System.Windows.Forms.CheckBox()
		Me.chkDiff = New System.Windows.Forms.CheckBox()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.txtAng = New System.Windows.Forms.TextBox()
		Me.chkPrefix = New System.Windows.Forms.CheckBox()
		Me.chkErase = New System.Windows.Forms.CheckBox()
		Me.txtLayer = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.combo_Alingment = New System.Windows.Forms.ComboBox()
		Me.btn_SelectAlingment = New System.Windows.Forms.Button()
		Me.cb_UseAlingment = New System.Windows.Forms.CheckBox()
		Me.Frame2.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame4.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdPickAngle
		'
		Me.cmdPickAngle.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPickAngle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPickAngle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPickAngle.Image = CType(resources.GetObject("cmdPickAngle.Image"), System.Drawing.Image)
		Me.cmdPickAngle.Location = New System.Drawing.Point(232, 108)
		Me.cmdPickAngle.Name = "cmdPickAngle"
		Me.cmdPickAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPickAngle.Size = New System.Drawing.Size(25, 25)
		Me.cmdPickAngle.TabIndex = 20
		Me.cmdPickAngle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdPickAngle, "Pick angle")
		Me.cmdPickAngle.UseVisualStyleBackColor = False
		'
		'comboEG
		'
		Me.comboEG.BackColor = System.Drawing.SystemColors.Window
		Me.comboEG.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboEG.ForeColor = System.Drawing.SystemColors.WindowText
		Me.comboEG.Location = New System.Drawing.Point(8, 20)
		Me.comboEG.Name = "comboEG"
		Me.comboEG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboEG.Size = New System.Drawing.Size(229, 21)
		Me.comboEG.TabIndex = 7
		Me.comboEG.Text = "comboTop"
		Me.ToolTip1.SetToolTip(Me.comboEG, "Select Top(Upper) Surface")
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(244, 16)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(25, 25)
		Me.Command3.TabIndex = 6
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command3, "Select Existing Surface From the screen")
		Me.Command3.UseVisualStyleBackColor = False
		'
		'cmdPickBase
		'
		Me.cmdPickBase.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPickBase.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPickBase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPickBase.Image = CType(resources.GetObject("cmdPickBase.Image"), System.Drawing.Image)
		Me.cmdPickBase.Location = New System.Drawing.Point(244, 16)
		Me.cmdPickBase.Name = "cmdPickBase"
		Me.cmdPickBase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPickBase.Size = New System.Drawing.Size(25, 25)
		Me.cmdPickBase.TabIndex = 4
		Me.cmdPickBase.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdPickBase, "Select design Surface From the screen")
		Me.cmdPickBase.UseVisualStyleBackColor = False
		'
		'comboDesign
		'
		Me.comboDesign.BackColor = System.Drawing.SystemColors.Window
		Me.comboDesign.Cursor = System.Windows.Forms.Cursors.Default
		Me.comboDesign.ForeColor = System.Drawing.SystemColors.WindowText
		Me.comboDesign.Location = New System.Drawing.Point(8, 20)
		Me.comboDesign.Name = "comboDesign"
		Me.comboDesign.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comboDesign.Size = New System.Drawing.Size(229, 21)
		Me.comboDesign.TabIndex = 1
		Me.comboDesign.Text = "comboTop"
		Me.ToolTip1.SetToolTip(Me.comboDesign, "Select Top(Upper) Surface")
		'
		'Frame2
		'
		Me.Frame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.chkDes)
		Me.Frame2.Controls.Add(Me.chkExist)
		Me.Frame2.Controls.Add(Me.chkDiff)
		Me.Frame2.Controls.Add(Me.PictureBox1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(4, 354)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(276, 77)
		Me.Frame2.TabIndex = 13
		Me.Frame2.TabStop = False
		Me.Frame2.Text = " Brackets Options"
		'
		'chkDes
		'
		Me.chkDes.BackColor = System.Drawing.SystemColors.Control
		Me.chkDes.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDes.Location = New System.Drawing.Point(140, 16)
		Me.chkDes.Name = "chkDes"
		Me.chkDes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDes.Size = New System.Drawing.Size(69, 22)
		Me.chkDes.TabIndex = 16
		Me.chkDes.Text = "Design"
		Me.chkDes.UseVisualStyleBackColor = False
		'
		'chkExist
		'
		Me.chkExist.BackColor = System.Drawing.SystemColors.Control
		Me.chkExist.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkExist.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExist.Location = New System.Drawing.Point(140, 49)
		Me.chkExist.Name = "chkExist"
		Me.chkExist.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkExist.Size = New System.Drawing.Size(69, 25)
		Me.chkExist.TabIndex = 15
		Me.chkExist.Text = "Existing"
		Me.chkExist.UseVisualStyleBackColor = False
		'
		'chkDiff
		'
		Me.chkDiff.BackColor = System.Drawing.SystemColors.Control
		Me.chkDiff.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDiff.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDiff.Location = New System.Drawing.Point(42, 49)
		Me.chkDiff.Name = "chkDiff"
		Me.chkDiff.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.chkDiff.Size = New System.Drawing.Size(75, 25)
		Me.chkDiff.TabIndex = 14
		Me.chkDiff.Text = "Difference"
		Me.chkDiff.UseVisualStyleBackColor = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(48, 13)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(161, 61)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 43
		Me.PictureBox1.TabStop = False
		'
		'Frame4
		'
		Me.Frame4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.txtAng)
		Me.Frame4.Controls.Add(Me.cmdPickAngle)
		Me.Frame4.Controls.Add(Me.chkPrefix)
		Me.Frame4.Controls.Add(Me.chkErase)
		Me.Frame4.Controls.Add(Me.txtLayer)
		Me.Frame4.Controls.Add(Me.Label10)
		Me.Frame4.Controls.Add(Me.Label17)
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(4, 206)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(276, 141)
		Me.Frame4.TabIndex = 8
		Me.Frame4.TabStop = False
		Me.Frame4.Text = " Annotation options "
		'
		'txtAng
		'
		Me.txtAng.AcceptsReturn = True
		Me.txtAng.BackColor = System.Drawing.SystemColors.Window
		Me.txtAng.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAng.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAng.Location = New System.Drawing.Point(128, 110)
		Me.txtAng.MaxLength = 0
		Me.txtAng.Name = "txtAng"
		Me.txtAng.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAng.Size = New System.Drawing.Size(93, 20)
		Me.txtAng.TabIndex = 22
		Me.txtAng.Text = "0.00"
		'
		'chkPrefix
		'
		Me.chkPrefix.BackColor = System.Drawing.SystemColors.Control
		Me.chkPrefix.Checked = True
		Me.chkPrefix.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkPrefix.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPrefix.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPrefix.Location = New System.Drawing.Point(12, 60)
		Me.chkPrefix.Name = "chkPrefix"
		Me.chkPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPrefix.Size = New System.Drawing.Size(253, 23)
		Me.chkPrefix.TabIndex = 12
		Me.chkPrefix.Text = "Use Top Surface name as layers prefix"
		Me.chkPrefix.UseVisualStyleBackColor = False
		'
		'chkErase
		'
		Me.chkErase.BackColor = System.Drawing.SystemColors.Control
		Me.chkErase.Checked = True
		Me.chkErase.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkErase.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkErase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkErase.Location = New System.Drawing.Point(12, 84)
		Me.chkErase.Name = "chkErase"
		Me.chkErase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkErase.Size = New System.Drawing.Size(181, 21)
		Me.chkErase.TabIndex = 10
		Me.chkErase.Text = "Erase Previous Report Objects"
		Me.chkErase.UseVisualStyleBackColor = False
		'
		'txtLayer
		'
		Me.txtLayer.AcceptsReturn = True
		Me.txtLayer.BackColor = System.Drawing.SystemColors.Window
		Me.txtLayer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLayer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLayer.Location = New System.Drawing.Point(8, 36)
		Me.txtLayer.MaxLength = 0
		Me.txtLayer.Name = "txtLayer"
		Me.txtLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLayer.Size = New System.Drawing.Size(245, 20)
		Me.txtLayer.TabIndex = 9
		Me.txtLayer.Text = "Surrace_Points_ Annotation"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label10.Location = New System.Drawing.Point(8, 111)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(101, 19)
		Me.Label10.TabIndex = 21
		Me.Label10.Text = " Annotation angle"
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(8, 20)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(177, 13)
		Me.Label17.TabIndex = 11
		Me.Label17.Text = "Points Annotation Layer"
		'
		'Frame3
		'
		Me.Frame3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.comboEG)
		Me.Frame3.Controls.Add(Me.Command3)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(4, 68)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(276, 49)
		Me.Frame3.TabIndex = 5
		Me.Frame3.TabStop = False
		Me.Frame3.Tag = "2130"
		Me.Frame3.Text = " Existing Surface "
		'
		'Command2
		'
		Me.Command2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(187, 446)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(93, 29)
		Me.Command2.TabIndex = 3
		Me.Command2.Tag = "110"
		Me.Command2.Text = "Cancel"
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(4, 446)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(93, 29)
		Me.Command1.TabIndex = 2
		Me.Command1.Tag = "100"
		Me.Command1.Text = "OK"
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmdPickBase)
		Me.Frame1.Controls.Add(Me.comboDesign)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(4, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(276, 49)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Tag = "2130"
		Me.Frame1.Text = " Design Surface "
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.combo_Alingment)
		Me.GroupBox1.Controls.Add(Me.btn_SelectAlingment)
		Me.GroupBox1.Controls.Add(Me.cb_UseAlingment)
		Me.GroupBox1.Location = New System.Drawing.Point(7, 123)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(273, 77)
		Me.GroupBox1.TabIndex = 14
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Alingment Options"
		'
		'combo_Alingment
		'
		Me.combo_Alingment.Enabled = False
		Me.combo_Alingment.FormattingEnabled = True
		Me.combo_Alingment.Location = New System.Drawing.Point(9, 44)
		Me.combo_Alingment.Name = "combo_Alingment"
		Me.combo_Alingment.Size = New System.Drawing.Size(225, 21)
		Me.combo_Alingment.TabIndex = 1
		'
		'btn_SelectAlingment
		'
		Me.btn_SelectAlingment.BackColor = System.Drawing.SystemColors.Control
		Me.btn_SelectAlingment.Cursor = System.Windows.Forms.Cursors.Default
		Me.btn_SelectAlingment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btn_SelectAlingment.Image = CType(resources.GetObject("btn_SelectAlingment.Image"), System.Drawing.Image)
		Me.btn_SelectAlingment.Location = New System.Drawing.Point(240, 39)
		Me.btn_SelectAlingment.Name = "btn_SelectAlingment"
		Me.btn_SelectAlingment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btn_SelectAlingment.Size = New System.Drawing.Size(25, 25)
		Me.btn_SelectAlingment.TabIndex = 6
		Me.btn_SelectAlingment.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.btn_SelectAlingment.UseVisualStyleBackColor = False
		'
		'cb_UseAlingment
		'
		Me.cb_UseAlingment.AutoSize = True
		Me.cb_UseAlingment.Location = New System.Drawing.Point(9, 20)
		Me.cb_UseAlingment.Name = "cb_UseAlingment"
		Me.cb_UseAlingment.Size = New System.Drawing.Size(94, 17)
		Me.cb_UseAlingment.TabIndex = 0
		Me.cb_UseAlingment.Text = "Use Alingment"
		Me.cb_UseAlingment.UseVisualStyleBackColor = True
		'
		'frmSurfacePointsAnnot1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(287, 487)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSurfacePointsAnnot1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Tag = "10000"
		Me.Text = " C3DIL Surface Points annotation"
		Me.Frame2.ResumeLayout(False)
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents combo_Alingment As System.Windows.Forms.ComboBox
	Public WithEvents btn_SelectAlingment As System.Windows.Forms.Button
	Friend WithEvents cb_UseAlingment As System.Windows.Forms.CheckBox
#End Region
End Class
