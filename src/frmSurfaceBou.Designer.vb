<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurfaceBou
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call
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
	Public WithEvents ComboBouLayer As System.Windows.Forms.ComboBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents cmdPickBase As System.Windows.Forms.Button
	Public WithEvents comboGround As System.Windows.Forms.ComboBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents chkRemove As System.Windows.Forms.CheckBox
	Public WithEvents txtMidOrd As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSurfaceBou))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdPickBase = New System.Windows.Forms.Button()
        Me.comboGround = New System.Windows.Forms.ComboBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.optLayer = New System.Windows.Forms.RadioButton()
        Me.optMan = New System.Windows.Forms.RadioButton()
        Me.ComboBouLayer = New System.Windows.Forms.ComboBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.optHide = New System.Windows.Forms.RadioButton()
        Me.optShow = New System.Windows.Forms.RadioButton()
        Me.chkRemove = New System.Windows.Forms.CheckBox()
        Me.txtMidOrd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.SuspendLayout()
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
        Me.cmdPickBase.TabIndex = 11
        Me.cmdPickBase.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdPickBase, "Select Surface From the screen")
        Me.cmdPickBase.UseVisualStyleBackColor = False
        '
        'comboGround
        '
        Me.comboGround.BackColor = System.Drawing.SystemColors.Window
        Me.comboGround.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboGround.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboGround.Location = New System.Drawing.Point(8, 20)
        Me.comboGround.Name = "comboGround"
        Me.comboGround.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboGround.Size = New System.Drawing.Size(229, 21)
        Me.comboGround.TabIndex = 2
        Me.comboGround.Text = "comboTop"
        Me.ToolTip1.SetToolTip(Me.comboGround, "Select Top(Upper) Surface")
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.optLayer)
        Me.Frame2.Controls.Add(Me.optMan)
        Me.Frame2.Controls.Add(Me.ComboBouLayer)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(4, 212)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(277, 81)
        Me.Frame2.TabIndex = 13
        Me.Frame2.TabStop = False
        Me.Frame2.Text = " Select Boundary Objects "
        '
        'optLayer
        '
        Me.optLayer.BackColor = System.Drawing.SystemColors.Control
        Me.optLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLayer.Location = New System.Drawing.Point(11, 53)
        Me.optLayer.Name = "optLayer"
        Me.optLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLayer.Size = New System.Drawing.Size(65, 21)
        Me.optLayer.TabIndex = 19
        Me.optLayer.TabStop = True
        Me.optLayer.Text = "By layer"
        Me.optLayer.UseVisualStyleBackColor = False
        '
        'optMan
        '
        Me.optMan.BackColor = System.Drawing.SystemColors.Control
        Me.optMan.Checked = True
        Me.optMan.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMan.Location = New System.Drawing.Point(11, 25)
        Me.optMan.Name = "optMan"
        Me.optMan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMan.Size = New System.Drawing.Size(109, 21)
        Me.optMan.TabIndex = 18
        Me.optMan.TabStop = True
        Me.optMan.Text = "Manualy"
        Me.optMan.UseVisualStyleBackColor = False
        '
        'ComboBouLayer
        '
        Me.ComboBouLayer.BackColor = System.Drawing.SystemColors.Window
        Me.ComboBouLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboBouLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBouLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboBouLayer.Location = New System.Drawing.Point(80, 52)
        Me.ComboBouLayer.Name = "ComboBouLayer"
        Me.ComboBouLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboBouLayer.Size = New System.Drawing.Size(189, 21)
        Me.ComboBouLayer.Sorted = True
        Me.ComboBouLayer.TabIndex = 17
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(188, 304)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(93, 21)
        Me.Command2.TabIndex = 4
        Me.Command2.Tag = "110"
        Me.Command2.Text = "Cancel"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(4, 304)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(93, 21)
        Me.Command1.TabIndex = 3
        Me.Command1.Tag = "100"
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdPickBase)
        Me.Frame1.Controls.Add(Me.comboGround)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(4, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(277, 49)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Tag = "2130"
        Me.Frame1.Text = " Select Surface"
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.optHide)
        Me.Frame7.Controls.Add(Me.optShow)
        Me.Frame7.Controls.Add(Me.chkRemove)
        Me.Frame7.Controls.Add(Me.txtMidOrd)
        Me.Frame7.Controls.Add(Me.Label3)
        Me.Frame7.Controls.Add(Me.Label2)
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(4, 60)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(277, 145)
        Me.Frame7.TabIndex = 0
        Me.Frame7.TabStop = False
        Me.Frame7.Tag = "2140"
        Me.Frame7.Text = "Boundary Properties"
        '
        'optHide
        '
        Me.optHide.BackColor = System.Drawing.SystemColors.Control
        Me.optHide.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.optHide.Checked = True
        Me.optHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.optHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHide.Location = New System.Drawing.Point(8, 35)
        Me.optHide.Name = "optHide"
        Me.optHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optHide.Size = New System.Drawing.Size(57, 20)
        Me.optHide.TabIndex = 14
        Me.optHide.TabStop = True
        Me.optHide.Text = "Hide"
        Me.optHide.UseVisualStyleBackColor = False
        '
        'optShow
        '
        Me.optShow.BackColor = System.Drawing.SystemColors.Control
        Me.optShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.optShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optShow.Location = New System.Drawing.Point(80, 35)
        Me.optShow.Name = "optShow"
        Me.optShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optShow.Size = New System.Drawing.Size(57, 20)
        Me.optShow.TabIndex = 13
        Me.optShow.TabStop = True
        Me.optShow.Text = "Show"
        Me.optShow.UseVisualStyleBackColor = False
        '
        'chkRemove
        '
        Me.chkRemove.BackColor = System.Drawing.SystemColors.Control
        Me.chkRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRemove.Location = New System.Drawing.Point(8, 108)
        Me.chkRemove.Name = "chkRemove"
        Me.chkRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRemove.Size = New System.Drawing.Size(261, 33)
        Me.chkRemove.TabIndex = 7
        Me.chkRemove.Text = "Remove Existing Hidden Boundares From Surface"
        Me.chkRemove.UseVisualStyleBackColor = False
        '
        'txtMidOrd
        '
        Me.txtMidOrd.AcceptsReturn = True
        Me.txtMidOrd.BackColor = System.Drawing.SystemColors.Window
        Me.txtMidOrd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMidOrd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMidOrd.Location = New System.Drawing.Point(8, 80)
        Me.txtMidOrd.MaxLength = 0
        Me.txtMidOrd.Name = "txtMidOrd"
        Me.txtMidOrd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMidOrd.Size = New System.Drawing.Size(177, 20)
        Me.txtMidOrd.TabIndex = 5
        Me.txtMidOrd.Text = "0.01"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(169, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Tag = "Boundary Object(s) layer"
        Me.Label3.Text = "Boundary Type"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(185, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Tag = "Boundary Object(s) layer"
        Me.Label2.Text = "Mid-Ordinate Distance (drawing units)"
        '
        'frmSurfaceBou
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(293, 332)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame7)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSurfaceBou"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "10000"
        Me.Text = " C3DIL  Multiple Surface Boundary"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame7.PerformLayout()
        Me.ResumeLayout(False)

	End Sub
	Public WithEvents optLayer As System.Windows.Forms.RadioButton
	Public WithEvents optMan As System.Windows.Forms.RadioButton
	Public WithEvents optHide As System.Windows.Forms.RadioButton
	Public WithEvents optShow As System.Windows.Forms.RadioButton
#End Region 
End Class
