<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCLElsv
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
	Public WithEvents cmdCamcel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents AxisTree As System.Windows.Forms.TreeView
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txt_TextSize As System.Windows.Forms.TextBox
	Public WithEvents ComboLayer As System.Windows.Forms.ComboBox
	Public WithEvents chkErace As System.Windows.Forms.CheckBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCLElsv))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCamcel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.AxisTree = New System.Windows.Forms.TreeView
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.txt_TextSize = New System.Windows.Forms.TextBox
		Me.ComboLayer = New System.Windows.Forms.ComboBox
		Me.chkErace = New System.Windows.Forms.CheckBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdCamcel
		'
		Me.cmdCamcel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCamcel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCamcel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCamcel.Location = New System.Drawing.Point(248, 392)
		Me.cmdCamcel.Name = "cmdCamcel"
		Me.cmdCamcel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCamcel.Size = New System.Drawing.Size(89, 25)
		Me.cmdCamcel.TabIndex = 10
		Me.cmdCamcel.Text = "Cancel"
		Me.cmdCamcel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(4, 392)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(89, 25)
		Me.cmdOK.TabIndex = 9
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.AxisTree)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(4, 4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(337, 249)
		Me.Frame1.TabIndex = 7
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Axis and Profiles"
		'
		'AxisTree
		'
		Me.AxisTree.BackColor = System.Drawing.SystemColors.Window
		Me.AxisTree.CheckBoxes = True
		Me.AxisTree.Location = New System.Drawing.Point(8, 20)
		Me.AxisTree.Name = "AxisTree"
		Me.AxisTree.Size = New System.Drawing.Size(321, 221)
		Me.AxisTree.Sorted = True
		Me.AxisTree.TabIndex = 8
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.txt_TextSize)
		Me.Frame3.Controls.Add(Me.ComboLayer)
		Me.Frame3.Controls.Add(Me.chkErace)
		Me.Frame3.Controls.Add(Me.Label3)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.Controls.Add(Me.Label2)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(4, 264)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(337, 117)
		Me.Frame3.TabIndex = 0
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Text Options"
		'
		'txt_TextSize
		'
		Me.txt_TextSize.AcceptsReturn = True
		Me.txt_TextSize.BackColor = System.Drawing.SystemColors.Window
		Me.txt_TextSize.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txt_TextSize.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txt_TextSize.Location = New System.Drawing.Point(72, 20)
		Me.txt_TextSize.MaxLength = 0
		Me.txt_TextSize.Name = "txt_TextSize"
		Me.txt_TextSize.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txt_TextSize.Size = New System.Drawing.Size(33, 20)
		Me.txt_TextSize.TabIndex = 3
		Me.txt_TextSize.Text = "2"
		Me.txt_TextSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'ComboLayer
		'
		Me.ComboLayer.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLayer.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLayer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLayer.Location = New System.Drawing.Point(72, 52)
		Me.ComboLayer.Name = "ComboLayer"
		Me.ComboLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLayer.Size = New System.Drawing.Size(253, 21)
		Me.ComboLayer.Sorted = True
		Me.ComboLayer.TabIndex = 2
		Me.ComboLayer.Text = "SEC-ELEV"
		'
		'chkErace
		'
		Me.chkErace.BackColor = System.Drawing.SystemColors.Control
		Me.chkErace.Checked = True
		Me.chkErace.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkErace.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkErace.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkErace.Location = New System.Drawing.Point(72, 84)
		Me.chkErace.Name = "chkErace"
		Me.chkErace.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkErace.Size = New System.Drawing.Size(181, 23)
		Me.chkErace.TabIndex = 1
		Me.chkErace.Text = "Erase Previous Elevations"
		Me.chkErace.UseVisualStyleBackColor = False
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(8, 24)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(69, 17)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "Text height"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(112, 24)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(25, 17)
		Me.Label4.TabIndex = 5
		Me.Label4.Text = "mm"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 56)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(33, 17)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Layer"
		'
		'frmCLElsv
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(345, 423)
		Me.Controls.Add(Me.cmdCamcel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Frame3)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCLElsv"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = " Center Line Elevations"
		Me.Frame1.ResumeLayout(False)
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
