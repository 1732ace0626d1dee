<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewPortGridForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            Static fTerminateCalled As Boolean
            If Not fTerminateCalled Then
                Form_Terminate_Renamed()
                fTerminateCalled = True
            End If
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ChkNorth As System.Windows.Forms.CheckBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents chkScale As System.Windows.Forms.CheckBox
    Public WithEvents cmdGridBlock As System.Windows.Forms.Button
    Public WithEvents cmdNorthBlock As System.Windows.Forms.Button
    Public WithEvents lblGrid As System.Windows.Forms.Label
    Public WithEvents lblNorth As System.Windows.Forms.Label
    Public WithEvents fraBlocks As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager
		resources = New System.ComponentModel.ComponentResourceManager(GetType(frmViewPortGridForm))
        Me.ChkNorth = New System.Windows.Forms.CheckBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.fraBlocks = New System.Windows.Forms.GroupBox
        Me.chkScale = New System.Windows.Forms.CheckBox
        Me.cmdGridBlock = New System.Windows.Forms.Button
        Me.cmdNorthBlock = New System.Windows.Forms.Button
        Me.lblGrid = New System.Windows.Forms.Label
        Me.lblNorth = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtInterval = New System.Windows.Forms.TextBox
        Me.txtSize = New System.Windows.Forms.TextBox
        Me._lblMarker_3 = New System.Windows.Forms.Label
        Me._lblMarker_2 = New System.Windows.Forms.Label
        Me._lblMarker_0 = New System.Windows.Forms.Label
        Me._lblMarker_1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkDrawGrid = New System.Windows.Forms.CheckBox
        Me.ChkGridLines = New System.Windows.Forms.CheckBox
        Me.ChkGridSym = New System.Windows.Forms.CheckBox
        Me.fraBlocks.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkNorth
        '
        Me.ChkNorth.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNorth.Checked = True
        Me.ChkNorth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNorth.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNorth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNorth.Location = New System.Drawing.Point(14, 207)
        Me.ChkNorth.Name = "ChkNorth"
        Me.ChkNorth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNorth.Size = New System.Drawing.Size(190, 21)
        Me.ChkNorth.TabIndex = 11
        Me.ChkNorth.Text = "Add north arrow"
        Me.ChkNorth.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(14, 234)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(73, 23)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "Add"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(207, 234)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(77, 23)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'fraBlocks
        '
        Me.fraBlocks.BackColor = System.Drawing.SystemColors.Control
        Me.fraBlocks.Controls.Add(Me.chkScale)
        Me.fraBlocks.Controls.Add(Me.cmdGridBlock)
        Me.fraBlocks.Controls.Add(Me.cmdNorthBlock)
        Me.fraBlocks.Controls.Add(Me.lblGrid)
        Me.fraBlocks.Controls.Add(Me.lblNorth)
        Me.fraBlocks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraBlocks.Location = New System.Drawing.Point(291, 10)
        Me.fraBlocks.Name = "fraBlocks"
        Me.fraBlocks.Padding = New System.Windows.Forms.Padding(0)
        Me.fraBlocks.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBlocks.Size = New System.Drawing.Size(277, 161)
        Me.fraBlocks.TabIndex = 0
        Me.fraBlocks.TabStop = False
        Me.fraBlocks.Text = " Block preferences"
        '
        'chkScale
        '
        Me.chkScale.BackColor = System.Drawing.SystemColors.Control
        Me.chkScale.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkScale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkScale.Location = New System.Drawing.Point(8, 132)
        Me.chkScale.Name = "chkScale"
        Me.chkScale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkScale.Size = New System.Drawing.Size(218, 19)
        Me.chkScale.TabIndex = 7
        Me.chkScale.Text = "Use viewport scale "
        Me.chkScale.UseVisualStyleBackColor = False
        '
        'cmdGridBlock
        '
        Me.cmdGridBlock.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGridBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGridBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGridBlock.Location = New System.Drawing.Point(8, 76)
        Me.cmdGridBlock.Name = "cmdGridBlock"
        Me.cmdGridBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGridBlock.Size = New System.Drawing.Size(110, 23)
        Me.cmdGridBlock.TabIndex = 2
        Me.cmdGridBlock.Text = "Grid symbol ..."
        Me.cmdGridBlock.UseVisualStyleBackColor = False
        '
        'cmdNorthBlock
        '
        Me.cmdNorthBlock.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNorthBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNorthBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNorthBlock.Location = New System.Drawing.Point(8, 20)
        Me.cmdNorthBlock.Name = "cmdNorthBlock"
        Me.cmdNorthBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNorthBlock.Size = New System.Drawing.Size(110, 23)
        Me.cmdNorthBlock.TabIndex = 1
        Me.cmdNorthBlock.Text = "North arrow ..."
        Me.cmdNorthBlock.UseVisualStyleBackColor = False
        '
        'lblGrid
        '
        Me.lblGrid.BackColor = System.Drawing.SystemColors.Control
        Me.lblGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGrid.Location = New System.Drawing.Point(8, 104)
        Me.lblGrid.Name = "lblGrid"
        Me.lblGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGrid.Size = New System.Drawing.Size(257, 19)
        Me.lblGrid.TabIndex = 4
        Me.lblGrid.Text = "Internal"
        '
        'lblNorth
        '
        Me.lblNorth.BackColor = System.Drawing.SystemColors.Control
        Me.lblNorth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNorth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNorth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNorth.Location = New System.Drawing.Point(8, 50)
        Me.lblNorth.Name = "lblNorth"
        Me.lblNorth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNorth.Size = New System.Drawing.Size(257, 19)
        Me.lblNorth.TabIndex = 3
        Me.lblNorth.Text = "Internal"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtInterval)
        Me.GroupBox1.Controls.Add(Me.txtSize)
        Me.GroupBox1.Controls.Add(Me._lblMarker_3)
        Me.GroupBox1.Controls.Add(Me._lblMarker_2)
        Me.GroupBox1.Controls.Add(Me._lblMarker_0)
        Me.GroupBox1.Controls.Add(Me._lblMarker_1)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 77)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Viewport Frame"
        '
        'txtInterval
        '
        Me.txtInterval.AcceptsReturn = True
        Me.txtInterval.BackColor = System.Drawing.SystemColors.Window
        Me.txtInterval.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInterval.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInterval.Location = New System.Drawing.Point(96, 20)
        Me.txtInterval.MaxLength = 0
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInterval.Size = New System.Drawing.Size(41, 20)
        Me.txtInterval.TabIndex = 19
        Me.txtInterval.Text = "100"
        '
        'txtSize
        '
        Me.txtSize.AcceptsReturn = True
        Me.txtSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSize.Location = New System.Drawing.Point(96, 44)
        Me.txtSize.MaxLength = 0
        Me.txtSize.Name = "txtSize"
        Me.txtSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSize.Size = New System.Drawing.Size(41, 20)
        Me.txtSize.TabIndex = 18
        Me.txtSize.Text = "2.5"
        '
        '_lblMarker_3
        '
        Me._lblMarker_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblMarker_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblMarker_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblMarker_3.Location = New System.Drawing.Point(140, 48)
        Me._lblMarker_3.Name = "_lblMarker_3"
        Me._lblMarker_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblMarker_3.Size = New System.Drawing.Size(113, 19)
        Me._lblMarker_3.TabIndex = 23
        Me._lblMarker_3.Text = "mm on paper"
        '
        '_lblMarker_2
        '
        Me._lblMarker_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblMarker_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblMarker_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblMarker_2.Location = New System.Drawing.Point(140, 26)
        Me._lblMarker_2.Name = "_lblMarker_2"
        Me._lblMarker_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblMarker_2.Size = New System.Drawing.Size(113, 19)
        Me._lblMarker_2.TabIndex = 22
        Me._lblMarker_2.Text = "mm on paper"
        '
        '_lblMarker_0
        '
        Me._lblMarker_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblMarker_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblMarker_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblMarker_0.Location = New System.Drawing.Point(8, 20)
        Me._lblMarker_0.Name = "_lblMarker_0"
        Me._lblMarker_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblMarker_0.Size = New System.Drawing.Size(99, 19)
        Me._lblMarker_0.TabIndex = 21
        Me._lblMarker_0.Text = "Grid Interval :"
        '
        '_lblMarker_1
        '
        Me._lblMarker_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblMarker_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblMarker_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblMarker_1.Location = New System.Drawing.Point(8, 46)
        Me._lblMarker_1.Name = "_lblMarker_1"
        Me._lblMarker_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblMarker_1.Size = New System.Drawing.Size(99, 17)
        Me._lblMarker_1.TabIndex = 20
        Me._lblMarker_1.Text = "Text size :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkDrawGrid)
        Me.GroupBox2.Controls.Add(Me.ChkGridLines)
        Me.GroupBox2.Controls.Add(Me.ChkGridSym)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 101)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(269, 78)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Viewport grid"
        '
        'chkDrawGrid
        '
        Me.chkDrawGrid.AutoSize = True
        Me.chkDrawGrid.Checked = True
        Me.chkDrawGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDrawGrid.Location = New System.Drawing.Point(73, 19)
        Me.chkDrawGrid.Name = "chkDrawGrid"
        Me.chkDrawGrid.Size = New System.Drawing.Size(117, 17)
        Me.chkDrawGrid.TabIndex = 24
        Me.chkDrawGrid.Text = "Draw Viewport Grid"
        Me.chkDrawGrid.UseVisualStyleBackColor = True
        '
        'ChkGridLines
        '
        Me.ChkGridLines.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGridLines.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChkGridLines.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGridLines.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGridLines.Location = New System.Drawing.Point(11, 51)
        Me.ChkGridLines.Name = "ChkGridLines"
        Me.ChkGridLines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGridLines.Size = New System.Drawing.Size(110, 19)
        Me.ChkGridLines.TabIndex = 23
        Me.ChkGridLines.Text = "Grid lines"
        Me.ChkGridLines.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChkGridLines.UseVisualStyleBackColor = False
        '
        'ChkGridSym
        '
        Me.ChkGridSym.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGridSym.Checked = True
        Me.ChkGridSym.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGridSym.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGridSym.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGridSym.Location = New System.Drawing.Point(143, 51)
        Me.ChkGridSym.Name = "ChkGridSym"
        Me.ChkGridSym.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGridSym.Size = New System.Drawing.Size(110, 19)
        Me.ChkGridSym.TabIndex = 22
        Me.ChkGridSym.Text = "Grid symbols"
        Me.ChkGridSym.UseVisualStyleBackColor = False
        '
        'frmViewPortGridForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(288, 268)
        Me.Controls.Add(Me.ChkNorth)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.fraBlocks)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmViewPortGridForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "  C3DIL Viewport Coordinates Grids"
        Me.fraBlocks.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtInterval As System.Windows.Forms.TextBox
    Public WithEvents txtSize As System.Windows.Forms.TextBox
    Public WithEvents _lblMarker_3 As System.Windows.Forms.Label
    Public WithEvents _lblMarker_2 As System.Windows.Forms.Label
    Public WithEvents _lblMarker_0 As System.Windows.Forms.Label
    Public WithEvents _lblMarker_1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDrawGrid As System.Windows.Forms.CheckBox
    Public WithEvents ChkGridLines As System.Windows.Forms.CheckBox
    Public WithEvents ChkGridSym As System.Windows.Forms.CheckBox
#End Region
End Class
