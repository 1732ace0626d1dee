<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConvertAxis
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
	Public WithEvents chkFW As System.Windows.Forms.CheckBox
	Public WithEvents optErase As System.Windows.Forms.CheckBox
	Public WithEvents optCurves As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents ComboSourseLayer As System.Windows.Forms.ComboBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents optman As System.Windows.Forms.RadioButton
	Public WithEvents Optlayer As System.Windows.Forms.RadioButton
	Public WithEvents Picture1 As System.Windows.Forms.Panel
	Public WithEvents lblSelected As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConvertAxis))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.chkFW = New System.Windows.Forms.CheckBox()
		Me.optErase = New System.Windows.Forms.CheckBox()
		Me.optCurves = New System.Windows.Forms.CheckBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Picture1 = New System.Windows.Forms.Panel()
		Me.ComboSourseLayer = New System.Windows.Forms.ComboBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.optman = New System.Windows.Forms.RadioButton()
		Me.Optlayer = New System.Windows.Forms.RadioButton()
		Me.lblSelected = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Picture1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.chkFW)
		Me.Frame1.Controls.Add(Me.optErase)
		Me.Frame1.Controls.Add(Me.optCurves)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(12, 121)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(333, 125)
		Me.Frame1.TabIndex = 11
		Me.Frame1.TabStop = False
		Me.Frame1.Text = " Conversion options "
		'
		'chkFW
		'
		Me.chkFW.BackColor = System.Drawing.SystemColors.Control
		Me.chkFW.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFW.Location = New System.Drawing.Point(8, 72)
		Me.chkFW.Name = "chkFW"
		Me.chkFW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFW.Size = New System.Drawing.Size(173, 21)
		Me.chkFW.TabIndex = 14
		Me.chkFW.Text = "Width Alingments"
		Me.chkFW.UseVisualStyleBackColor = False
		Me.chkFW.Visible = False
		'
		'optErase
		'
		Me.optErase.BackColor = System.Drawing.SystemColors.Control
		Me.optErase.Checked = True
		Me.optErase.CheckState = System.Windows.Forms.CheckState.Checked
		Me.optErase.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optErase.Location = New System.Drawing.Point(8, 44)
		Me.optErase.Name = "optErase"
		Me.optErase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErase.Size = New System.Drawing.Size(205, 21)
		Me.optErase.TabIndex = 13
		Me.optErase.Text = " Erase original polylines"
		Me.optErase.UseVisualStyleBackColor = False
		'
		'optCurves
		'
		Me.optCurves.BackColor = System.Drawing.SystemColors.Control
		Me.optCurves.Checked = True
		Me.optCurves.CheckState = System.Windows.Forms.CheckState.Checked
		Me.optCurves.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCurves.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCurves.Location = New System.Drawing.Point(8, 18)
		Me.optCurves.Name = "optCurves"
		Me.optCurves.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCurves.Size = New System.Drawing.Size(213, 23)
		Me.optCurves.TabIndex = 12
		Me.optCurves.Text = " Add curves between tangents"
		Me.optCurves.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(16, 252)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(77, 25)
		Me.Command1.TabIndex = 10
		Me.Command1.Text = "OK."
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(244, 252)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(97, 25)
		Me.Command2.TabIndex = 9
		Me.Command2.Text = "Cancel"
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Picture1)
		Me.Frame2.Controls.Add(Me.lblSelected)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 12)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(333, 103)
		Me.Frame2.TabIndex = 2
		Me.Frame2.TabStop = False
		Me.Frame2.Text = " Select Polylines to Convert  "
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.Controls.Add(Me.ComboSourseLayer)
		Me.Picture1.Controls.Add(Me.Command3)
		Me.Picture1.Controls.Add(Me.optman)
		Me.Picture1.Controls.Add(Me.Optlayer)
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Location = New System.Drawing.Point(8, 16)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(321, 63)
		Me.Picture1.TabIndex = 3
		Me.Picture1.TabStop = True
		'
		'ComboSourseLayer
		'
		Me.ComboSourseLayer.BackColor = System.Drawing.SystemColors.Window
		Me.ComboSourseLayer.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboSourseLayer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboSourseLayer.Location = New System.Drawing.Point(138, 7)
		Me.ComboSourseLayer.Name = "ComboSourseLayer"
		Me.ComboSourseLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboSourseLayer.Size = New System.Drawing.Size(178, 21)
		Me.ComboSourseLayer.Sorted = True
		Me.ComboSourseLayer.TabIndex = 7
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Location = New System.Drawing.Point(138, 32)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(178, 21)
		Me.Command3.TabIndex = 6
		Me.Command3.Text = "Manual Select"
		Me.Command3.UseVisualStyleBackColor = False
		'
		'optman
		'
		Me.optman.BackColor = System.Drawing.SystemColors.Control
		Me.optman.Cursor = System.Windows.Forms.Cursors.Default
		Me.optman.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optman.Location = New System.Drawing.Point(4, 32)
		Me.optman.Name = "optman"
		Me.optman.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optman.Size = New System.Drawing.Size(114, 21)
		Me.optman.TabIndex = 5
		Me.optman.TabStop = True
		Me.optman.Text = "Select Manually"
		Me.optman.UseVisualStyleBackColor = False
		'
		'Optlayer
		'
		Me.Optlayer.BackColor = System.Drawing.SystemColors.Control
		Me.Optlayer.Checked = True
		Me.Optlayer.Cursor = System.Windows.Forms.Cursors.Default
		Me.Optlayer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Optlayer.Location = New System.Drawing.Point(4, 6)
		Me.Optlayer.Name = "Optlayer"
		Me.Optlayer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Optlayer.Size = New System.Drawing.Size(114, 21)
		Me.Optlayer.TabIndex = 4
		Me.Optlayer.TabStop = True
		Me.Optlayer.Text = "By Layer Name(s)"
		Me.Optlayer.UseVisualStyleBackColor = False
		'
		'lblSelected
		'
		Me.lblSelected.BackColor = System.Drawing.SystemColors.Control
		Me.lblSelected.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSelected.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSelected.Location = New System.Drawing.Point(16, 80)
		Me.lblSelected.Name = "lblSelected"
		Me.lblSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSelected.Size = New System.Drawing.Size(293, 17)
		Me.lblSelected.TabIndex = 8
		Me.lblSelected.Text = "lblSelected"
		Me.lblSelected.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'frmConvertAxis
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(353, 287)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Frame2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConvertAxis"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = " Convert to Axis"
		Me.Frame1.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Picture1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
