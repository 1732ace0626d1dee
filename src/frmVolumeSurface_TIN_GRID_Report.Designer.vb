<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmVolumeSurface_TIN_GRID_Report
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents chkDiff As System.Windows.Forms.CheckBox
    Public WithEvents chkExist As System.Windows.Forms.CheckBox
    Public WithEvents chkDes As System.Windows.Forms.CheckBox
    Public WithEvents lblDiff As System.Windows.Forms.Label
    Public WithEvents lblExist As System.Windows.Forms.Label
    Public WithEvents lblDes As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents chkDrawGridTable As System.Windows.Forms.CheckBox
    Public WithEvents chkDrawPointsTable As System.Windows.Forms.CheckBox
    Public WithEvents txtLayer As System.Windows.Forms.TextBox
    Public WithEvents chkErase As System.Windows.Forms.CheckBox
    Public WithEvents chkPrefix As System.Windows.Forms.CheckBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdPickGrid As System.Windows.Forms.Button
    Public WithEvents cmdPickAngle As System.Windows.Forms.Button
    Public WithEvents TextStepY As System.Windows.Forms.TextBox
    Public WithEvents TextStepX As System.Windows.Forms.TextBox
    Public WithEvents txtAng As System.Windows.Forms.TextBox
    Public WithEvents txtYbase As System.Windows.Forms.TextBox
    Public WithEvents txtXbase As System.Windows.Forms.TextBox
    Public WithEvents cmdPickBase As System.Windows.Forms.Button
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents StatList As System.Windows.Forms.ListBox
    Public WithEvents comboTinVol As System.Windows.Forms.ComboBox
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents lblComp As System.Windows.Forms.Label
    Public WithEvents lblBase As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVolumeSurface_TIN_GRID_Report))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdPickGrid = New System.Windows.Forms.Button()
        Me.cmdPickAngle = New System.Windows.Forms.Button()
        Me.cmdPickBase = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.chkDiff = New System.Windows.Forms.CheckBox()
        Me.chkExist = New System.Windows.Forms.CheckBox()
        Me.chkDes = New System.Windows.Forms.CheckBox()
        Me.lblDiff = New System.Windows.Forms.Label()
        Me.lblExist = New System.Windows.Forms.Label()
        Me.lblDes = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.chkDrawGridTable = New System.Windows.Forms.CheckBox()
        Me.chkDrawPointsTable = New System.Windows.Forms.CheckBox()
        Me.txtLayer = New System.Windows.Forms.TextBox()
        Me.chkErase = New System.Windows.Forms.CheckBox()
        Me.chkPrefix = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.TextStepY = New System.Windows.Forms.TextBox()
        Me.TextStepX = New System.Windows.Forms.TextBox()
        Me.txtAng = New System.Windows.Forms.TextBox()
        Me.txtYbase = New System.Windows.Forms.TextBox()
        Me.txtXbase = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.StatList = New System.Windows.Forms.ListBox()
        Me.comboTinVol = New System.Windows.Forms.ComboBox()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me.lblComp = New System.Windows.Forms.Label()
        Me.lblBase = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.Frame4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdPickGrid
        '
        Me.cmdPickGrid.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPickGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPickGrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPickGrid.Image = CType(resources.GetObject("cmdPickGrid.Image"), System.Drawing.Image)
        Me.cmdPickGrid.Location = New System.Drawing.Point(228, 160)
        Me.cmdPickGrid.Name = "cmdPickGrid"
        Me.cmdPickGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPickGrid.Size = New System.Drawing.Size(25, 25)
        Me.cmdPickGrid.TabIndex = 27
        Me.cmdPickGrid.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdPickGrid, "Pick Steps")
        Me.cmdPickGrid.UseVisualStyleBackColor = False
        '
        'cmdPickAngle
        '
        Me.cmdPickAngle.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPickAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPickAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPickAngle.Image = CType(resources.GetObject("cmdPickAngle.Image"), System.Drawing.Image)
        Me.cmdPickAngle.Location = New System.Drawing.Point(228, 104)
        Me.cmdPickAngle.Name = "cmdPickAngle"
        Me.cmdPickAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPickAngle.Size = New System.Drawing.Size(25, 25)
        Me.cmdPickAngle.TabIndex = 26
        Me.cmdPickAngle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdPickAngle, "Pick angle")
        Me.cmdPickAngle.UseVisualStyleBackColor = False
        '
        'cmdPickBase
        '
        Me.cmdPickBase.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPickBase.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPickBase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPickBase.Image = CType(resources.GetObject("cmdPickBase.Image"), System.Drawing.Image)
        Me.cmdPickBase.Location = New System.Drawing.Point(228, 44)
        Me.cmdPickBase.Name = "cmdPickBase"
        Me.cmdPickBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPickBase.Size = New System.Drawing.Size(25, 25)
        Me.cmdPickBase.TabIndex = 12
        Me.cmdPickBase.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdPickBase, "Pick grid base point")
        Me.cmdPickBase.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.chkDiff)
        Me.Frame4.Controls.Add(Me.chkExist)
        Me.Frame4.Controls.Add(Me.chkDes)
        Me.Frame4.Controls.Add(Me.lblDiff)
        Me.Frame4.Controls.Add(Me.lblExist)
        Me.Frame4.Controls.Add(Me.lblDes)
        Me.Frame4.Controls.Add(Me.PictureBox1)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(376, 224)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(221, 117)
        Me.Frame4.TabIndex = 35
        Me.Frame4.TabStop = False
        Me.Frame4.Text = " Brackets Options"
        '
        'chkDiff
        '
        Me.chkDiff.BackColor = System.Drawing.SystemColors.Control
        Me.chkDiff.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDiff.Location = New System.Drawing.Point(32, 65)
        Me.chkDiff.Name = "chkDiff"
        Me.chkDiff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDiff.Size = New System.Drawing.Size(17, 18)
        Me.chkDiff.TabIndex = 41
        Me.chkDiff.Text = "Check1"
        Me.chkDiff.UseVisualStyleBackColor = False
        '
        'chkExist
        '
        Me.chkExist.BackColor = System.Drawing.SystemColors.Control
        Me.chkExist.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExist.Location = New System.Drawing.Point(183, 65)
        Me.chkExist.Name = "chkExist"
        Me.chkExist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExist.Size = New System.Drawing.Size(17, 18)
        Me.chkExist.TabIndex = 40
        Me.chkExist.Text = "Check1"
        Me.chkExist.UseVisualStyleBackColor = False
        '
        'chkDes
        '
        Me.chkDes.BackColor = System.Drawing.SystemColors.Control
        Me.chkDes.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDes.Location = New System.Drawing.Point(183, 31)
        Me.chkDes.Name = "chkDes"
        Me.chkDes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDes.Size = New System.Drawing.Size(17, 13)
        Me.chkDes.TabIndex = 39
        Me.chkDes.Text = "Check1"
        Me.chkDes.UseVisualStyleBackColor = False
        '
        'lblDiff
        '
        Me.lblDiff.BackColor = System.Drawing.Color.Transparent
        Me.lblDiff.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiff.Location = New System.Drawing.Point(45, 65)
        Me.lblDiff.Name = "lblDiff"
        Me.lblDiff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDiff.Size = New System.Drawing.Size(65, 18)
        Me.lblDiff.TabIndex = 38
        Me.lblDiff.Text = "Difference"
        Me.lblDiff.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblExist
        '
        Me.lblExist.BackColor = System.Drawing.SystemColors.Control
        Me.lblExist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExist.Location = New System.Drawing.Point(128, 65)
        Me.lblExist.Name = "lblExist"
        Me.lblExist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExist.Size = New System.Drawing.Size(53, 18)
        Me.lblExist.TabIndex = 37
        Me.lblExist.Text = "Existing"
        Me.lblExist.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDes
        '
        Me.lblDes.BackColor = System.Drawing.SystemColors.Control
        Me.lblDes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDes.Location = New System.Drawing.Point(128, 31)
        Me.lblDes.Name = "lblDes"
        Me.lblDes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDes.Size = New System.Drawing.Size(53, 13)
        Me.lblDes.TabIndex = 36
        Me.lblDes.Text = "Design"
        Me.lblDes.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(39, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(161, 69)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 42
        Me.PictureBox1.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.chkDrawGridTable)
        Me.Frame3.Controls.Add(Me.chkDrawPointsTable)
        Me.Frame3.Controls.Add(Me.txtLayer)
        Me.Frame3.Controls.Add(Me.chkErase)
        Me.Frame3.Controls.Add(Me.chkPrefix)
        Me.Frame3.Controls.Add(Me.Label17)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 224)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(353, 117)
        Me.Frame3.TabIndex = 28
        Me.Frame3.TabStop = False
        Me.Frame3.Text = " Annotation options "
        '
        'chkDrawGridTable
        '
        Me.chkDrawGridTable.BackColor = System.Drawing.SystemColors.Control
        Me.chkDrawGridTable.Checked = True
        Me.chkDrawGridTable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDrawGridTable.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDrawGridTable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDrawGridTable.Location = New System.Drawing.Point(228, 84)
        Me.chkDrawGridTable.Name = "chkDrawGridTable"
        Me.chkDrawGridTable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDrawGridTable.Size = New System.Drawing.Size(121, 21)
        Me.chkDrawGridTable.TabIndex = 34
        Me.chkDrawGridTable.Text = "Draw Grid Table"
        Me.chkDrawGridTable.UseVisualStyleBackColor = False
        '
        'chkDrawPointsTable
        '
        Me.chkDrawPointsTable.BackColor = System.Drawing.SystemColors.Control
        Me.chkDrawPointsTable.Checked = True
        Me.chkDrawPointsTable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDrawPointsTable.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDrawPointsTable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDrawPointsTable.Location = New System.Drawing.Point(228, 60)
        Me.chkDrawPointsTable.Name = "chkDrawPointsTable"
        Me.chkDrawPointsTable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDrawPointsTable.Size = New System.Drawing.Size(121, 21)
        Me.chkDrawPointsTable.TabIndex = 33
        Me.chkDrawPointsTable.Text = "Draw Points Table"
        Me.chkDrawPointsTable.UseVisualStyleBackColor = False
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
        Me.txtLayer.Size = New System.Drawing.Size(301, 20)
        Me.txtLayer.TabIndex = 31
        Me.txtLayer.Text = "GridVolumeAnnotation"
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
        Me.chkErase.TabIndex = 30
        Me.chkErase.Text = "Erase Previous Report Objects"
        Me.chkErase.UseVisualStyleBackColor = False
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
        Me.chkPrefix.Size = New System.Drawing.Size(258, 23)
        Me.chkPrefix.TabIndex = 29
        Me.chkPrefix.Text = "Use TIN Volume name as layers prefix"
        Me.chkPrefix.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(8, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(105, 13)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "Grid Annotation Layer"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdPickGrid)
        Me.Frame2.Controls.Add(Me.cmdPickAngle)
        Me.Frame2.Controls.Add(Me.TextStepY)
        Me.Frame2.Controls.Add(Me.TextStepX)
        Me.Frame2.Controls.Add(Me.txtAng)
        Me.Frame2.Controls.Add(Me.txtYbase)
        Me.Frame2.Controls.Add(Me.txtXbase)
        Me.Frame2.Controls.Add(Me.cmdPickBase)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Controls.Add(Me.Label8)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(336, 8)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(265, 205)
        Me.Frame2.TabIndex = 11
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Grid Settings"
        '
        'TextStepY
        '
        Me.TextStepY.AcceptsReturn = True
        Me.TextStepY.BackColor = System.Drawing.SystemColors.Window
        Me.TextStepY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextStepY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextStepY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextStepY.Location = New System.Drawing.Point(88, 174)
        Me.TextStepY.MaxLength = 0
        Me.TextStepY.Name = "TextStepY"
        Me.TextStepY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextStepY.Size = New System.Drawing.Size(133, 20)
        Me.TextStepY.TabIndex = 21
        Me.TextStepY.Text = "20"
        '
        'TextStepX
        '
        Me.TextStepX.AcceptsReturn = True
        Me.TextStepX.BackColor = System.Drawing.SystemColors.Window
        Me.TextStepX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextStepX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextStepX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextStepX.Location = New System.Drawing.Point(88, 156)
        Me.TextStepX.MaxLength = 0
        Me.TextStepX.Name = "TextStepX"
        Me.TextStepX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextStepX.Size = New System.Drawing.Size(133, 20)
        Me.TextStepX.TabIndex = 19
        Me.TextStepX.Text = "20"
        '
        'txtAng
        '
        Me.txtAng.AcceptsReturn = True
        Me.txtAng.BackColor = System.Drawing.SystemColors.Window
        Me.txtAng.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAng.Location = New System.Drawing.Point(88, 108)
        Me.txtAng.MaxLength = 0
        Me.txtAng.Name = "txtAng"
        Me.txtAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAng.Size = New System.Drawing.Size(133, 20)
        Me.txtAng.TabIndex = 15
        Me.txtAng.Text = "0.0000"
        '
        'txtYbase
        '
        Me.txtYbase.AcceptsReturn = True
        Me.txtYbase.BackColor = System.Drawing.SystemColors.Window
        Me.txtYbase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtYbase.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtYbase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtYbase.Location = New System.Drawing.Point(88, 58)
        Me.txtYbase.MaxLength = 0
        Me.txtYbase.Name = "txtYbase"
        Me.txtYbase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtYbase.Size = New System.Drawing.Size(133, 20)
        Me.txtYbase.TabIndex = 14
        Me.txtYbase.Text = "0.0000"
        '
        'txtXbase
        '
        Me.txtXbase.AcceptsReturn = True
        Me.txtXbase.BackColor = System.Drawing.SystemColors.Window
        Me.txtXbase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtXbase.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtXbase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtXbase.Location = New System.Drawing.Point(88, 40)
        Me.txtXbase.MaxLength = 0
        Me.txtXbase.Name = "txtXbase"
        Me.txtXbase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtXbase.Size = New System.Drawing.Size(133, 20)
        Me.txtXbase.TabIndex = 13
        Me.txtXbase.Text = "0.0000"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label16.Location = New System.Drawing.Point(8, 136)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(101, 19)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = " Grid Step"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label15.Location = New System.Drawing.Point(8, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(101, 19)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = " Grid Angle"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(8, 174)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(81, 19)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = " Step Y"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(8, 156)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(81, 19)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = " Step X"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label10.Location = New System.Drawing.Point(8, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(81, 19)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = " Angle"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(8, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(81, 19)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = " Y-Coordinane"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(81, 19)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = " X-Coordinate"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label13.Location = New System.Drawing.Point(8, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(101, 19)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = " Grid Base Point"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(516, 348)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(89, 23)
        Me.Command2.TabIndex = 8
        Me.Command2.Text = "Cancel."
        Me.Command2.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(4, 348)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(89, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK."
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.StatList)
        Me.Frame1.Controls.Add(Me.comboTinVol)
        Me.Frame1.Controls.Add(Me._Label1_3)
        Me.Frame1.Controls.Add(Me.lblComp)
        Me.Frame1.Controls.Add(Me.lblBase)
        Me.Frame1.Controls.Add(Me._Label1_2)
        Me.Frame1.Controls.Add(Me._Label1_1)
        Me.Frame1.Controls.Add(Me._Label1_0)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(321, 205)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = " Surfaces"
        '
        'StatList
        '
        Me.StatList.BackColor = System.Drawing.SystemColors.Window
        Me.StatList.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StatList.Location = New System.Drawing.Point(76, 88)
        Me.StatList.Name = "StatList"
        Me.StatList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatList.Size = New System.Drawing.Size(237, 108)
        Me.StatList.TabIndex = 9
        '
        'comboTinVol
        '
        Me.comboTinVol.BackColor = System.Drawing.SystemColors.Window
        Me.comboTinVol.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboTinVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTinVol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboTinVol.Location = New System.Drawing.Point(76, 16)
        Me.comboTinVol.Name = "comboTinVol"
        Me.comboTinVol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboTinVol.Size = New System.Drawing.Size(237, 21)
        Me.comboTinVol.Sorted = True
        Me.comboTinVol.TabIndex = 1
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(8, 90)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(61, 17)
        Me._Label1_3.TabIndex = 10
        Me._Label1_3.Text = "Statistics :"
        '
        'lblComp
        '
        Me.lblComp.BackColor = System.Drawing.SystemColors.Window
        Me.lblComp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComp.Location = New System.Drawing.Point(76, 62)
        Me.lblComp.Name = "lblComp"
        Me.lblComp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComp.Size = New System.Drawing.Size(237, 19)
        Me.lblComp.TabIndex = 6
        '
        'lblBase
        '
        Me.lblBase.BackColor = System.Drawing.SystemColors.Window
        Me.lblBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBase.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBase.Location = New System.Drawing.Point(76, 40)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBase.Size = New System.Drawing.Size(237, 19)
        Me.lblBase.TabIndex = 5
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(8, 64)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(61, 17)
        Me._Label1_2.TabIndex = 4
        Me._Label1_2.Text = "Comparison :"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(8, 40)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(61, 17)
        Me._Label1_1.TabIndex = 3
        Me._Label1_1.Text = "Base :"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(8, 18)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(121, 19)
        Me._Label1_0.TabIndex = 2
        Me._Label1_0.Text = "TIN Volume :"
        '
        'frmVolumeSurface_TIN_GRID_Report
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(609, 378)
        Me.Controls.Add(Me.Frame4)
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
        Me.Name = "frmVolumeSurface_TIN_GRID_Report"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL Grid  Volume Report (for TINVolume surfaces)"
        Me.Frame4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region
End Class
