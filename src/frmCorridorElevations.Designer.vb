<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorridorElevations
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		SubAssList = New List(Of String)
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
	Public WithEvents Exc_comboLinkCodes As System.Windows.Forms.ComboBox
	Public WithEvents Inc_comboLinkCodes As System.Windows.Forms.ComboBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents chkSubFullNames As System.Windows.Forms.CheckBox
	Public WithEvents Inc_ListSubAss As System.Windows.Forms.CheckedListBox
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents chkErace As System.Windows.Forms.CheckBox
	Public WithEvents ComboLayer As System.Windows.Forms.ComboBox
	Public WithEvents txt_TextSize As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents lstCorridor As System.Windows.Forms.CheckedListBox
	Public WithEvents pb1 As System.Windows.Forms.ProgressBar
	Public WithEvents lblEcho As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCamcel As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCorridorElevations))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Exc_comboLinkCodes = New System.Windows.Forms.ComboBox()
        Me.Inc_comboLinkCodes = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.chkSubFullNames = New System.Windows.Forms.CheckBox()
        Me.Inc_ListSubAss = New System.Windows.Forms.CheckedListBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.chkErace = New System.Windows.Forms.CheckBox()
        Me.ComboLayer = New System.Windows.Forms.ComboBox()
        Me.txt_TextSize = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstCorridor = New System.Windows.Forms.CheckedListBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lblEcho = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCamcel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Exc_comboLinkCodes)
        Me.Frame1.Controls.Add(Me.Inc_comboLinkCodes)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(368, 20)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(337, 137)
        Me.Frame1.TabIndex = 17
        Me.Frame1.TabStop = False
        Me.Frame1.Text = " Link Codes "
        '
        'Exc_comboLinkCodes
        '
        Me.Exc_comboLinkCodes.BackColor = System.Drawing.SystemColors.Window
        Me.Exc_comboLinkCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exc_comboLinkCodes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Exc_comboLinkCodes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Exc_comboLinkCodes.Location = New System.Drawing.Point(48, 100)
        Me.Exc_comboLinkCodes.Name = "Exc_comboLinkCodes"
        Me.Exc_comboLinkCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exc_comboLinkCodes.Size = New System.Drawing.Size(201, 21)
        Me.Exc_comboLinkCodes.TabIndex = 20
        '
        'Inc_comboLinkCodes
        '
        Me.Inc_comboLinkCodes.BackColor = System.Drawing.SystemColors.Window
        Me.Inc_comboLinkCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.Inc_comboLinkCodes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Inc_comboLinkCodes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inc_comboLinkCodes.Location = New System.Drawing.Point(48, 44)
        Me.Inc_comboLinkCodes.Name = "Inc_comboLinkCodes"
        Me.Inc_comboLinkCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inc_comboLinkCodes.Size = New System.Drawing.Size(201, 21)
        Me.Inc_comboLinkCodes.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(12, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(237, 17)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Exclude Link Code"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(12, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(237, 17)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Include Link Code"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.cmdClear)
        Me.Frame4.Controls.Add(Me.cmdCheck)
        Me.Frame4.Controls.Add(Me.chkSubFullNames)
        Me.Frame4.Controls.Add(Me.Inc_ListSubAss)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(368, 168)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(337, 199)
        Me.Frame4.TabIndex = 13
        Me.Frame4.TabStop = False
        Me.Frame4.Text = " Included  Subassemblies  "
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(74, 159)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(58, 21)
        Me.cmdClear.TabIndex = 18
        Me.cmdClear.Text = "Clear All"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdCheck
        '
        Me.cmdCheck.Location = New System.Drawing.Point(12, 159)
        Me.cmdCheck.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(58, 21)
        Me.cmdCheck.TabIndex = 17
        Me.cmdCheck.Text = "Check All"
        Me.cmdCheck.UseVisualStyleBackColor = True
        '
        'chkSubFullNames
        '
        Me.chkSubFullNames.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubFullNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubFullNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubFullNames.Location = New System.Drawing.Point(12, 20)
        Me.chkSubFullNames.Name = "chkSubFullNames"
        Me.chkSubFullNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubFullNames.Size = New System.Drawing.Size(301, 17)
        Me.chkSubFullNames.TabIndex = 16
        Me.chkSubFullNames.Text = "Full Names"
        Me.chkSubFullNames.UseVisualStyleBackColor = False
        '
        'Inc_ListSubAss
        '
        Me.Inc_ListSubAss.BackColor = System.Drawing.SystemColors.Window
        Me.Inc_ListSubAss.Cursor = System.Windows.Forms.Cursors.Default
        Me.Inc_ListSubAss.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inc_ListSubAss.Location = New System.Drawing.Point(12, 40)
        Me.Inc_ListSubAss.Name = "Inc_ListSubAss"
        Me.Inc_ListSubAss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inc_ListSubAss.Size = New System.Drawing.Size(301, 109)
        Me.Inc_ListSubAss.TabIndex = 14
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.chkErace)
        Me.Frame3.Controls.Add(Me.ComboLayer)
        Me.Frame3.Controls.Add(Me.txt_TextSize)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(4, 172)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(341, 117)
        Me.Frame3.TabIndex = 7
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Text Options"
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
        Me.chkErace.Size = New System.Drawing.Size(241, 23)
        Me.chkErace.TabIndex = 15
        Me.chkErace.Text = "Erase Previous Elevations"
        Me.chkErace.UseVisualStyleBackColor = False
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
        Me.ComboLayer.TabIndex = 11
        Me.ComboLayer.Text = "SEC-ELEV"
        '
        'txt_TextSize
        '
        Me.txt_TextSize.AcceptsReturn = True
        Me.txt_TextSize.BackColor = System.Drawing.SystemColors.Window
        Me.txt_TextSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt_TextSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_TextSize.Location = New System.Drawing.Point(73, 21)
        Me.txt_TextSize.MaxLength = 0
        Me.txt_TextSize.Name = "txt_TextSize"
        Me.txt_TextSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt_TextSize.Size = New System.Drawing.Size(33, 20)
        Me.txt_TextSize.TabIndex = 9
        Me.txt_TextSize.Text = "2"
        Me.txt_TextSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(58, 17)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Layer"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(112, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 17)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "mm"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(98, 17)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Text height"
        '
        'lstCorridor
        '
        Me.lstCorridor.BackColor = System.Drawing.SystemColors.Window
        Me.lstCorridor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCorridor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCorridor.Location = New System.Drawing.Point(4, 22)
        Me.lstCorridor.Name = "lstCorridor"
        Me.lstCorridor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCorridor.Size = New System.Drawing.Size(341, 124)
        Me.lstCorridor.Sorted = True
        Me.lstCorridor.TabIndex = 0
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.pb1)
        Me.Frame2.Controls.Add(Me.lblEcho)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(4, 296)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(341, 53)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(8, 26)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(325, 23)
        Me.pb1.TabIndex = 5
        Me.pb1.Visible = False
        '
        'lblEcho
        '
        Me.lblEcho.BackColor = System.Drawing.SystemColors.Control
        Me.lblEcho.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEcho.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEcho.Location = New System.Drawing.Point(8, 10)
        Me.lblEcho.Name = "lblEcho"
        Me.lblEcho.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEcho.Size = New System.Drawing.Size(321, 15)
        Me.lblEcho.TabIndex = 6
        Me.lblEcho.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblEcho.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(4, 356)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCamcel
        '
        Me.cmdCamcel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCamcel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCamcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCamcel.Location = New System.Drawing.Point(248, 356)
        Me.cmdCamcel.Name = "cmdCamcel"
        Me.cmdCamcel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCamcel.Size = New System.Drawing.Size(89, 25)
        Me.cmdCamcel.TabIndex = 1
        Me.cmdCamcel.Text = "Cancel"
        Me.cmdCamcel.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(341, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Corridors list"
        '
        'frmCorridorElevations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(717, 390)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.lstCorridor)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCamcel)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCorridorElevations"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "  C3DIL Road  Design Elevation Annotation"
        Me.Frame1.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
#End Region
End Class
