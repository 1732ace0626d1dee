<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmVolumeSurface_GRID_Report
    Inherits System.Windows.Forms.Form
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
    Public WithEvents lststat As System.Windows.Forms.ListBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents comboGrid As System.Windows.Forms.ComboBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents chkErasePre As System.Windows.Forms.CheckBox
    Public WithEvents txtLayer As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVolumeSurface_GRID_Report))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.lststat = New System.Windows.Forms.ListBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.comboGrid = New System.Windows.Forms.ComboBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.chkErasePre = New System.Windows.Forms.CheckBox()
        Me.txtLayer = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDiff = New System.Windows.Forms.CheckBox()
        Me.chkExist = New System.Windows.Forms.CheckBox()
        Me.chkDes = New System.Windows.Forms.CheckBox()
        Me.lblDiff = New System.Windows.Forms.Label()
        Me.lblExist = New System.Windows.Forms.Label()
        Me.lblDes = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.lststat)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(4, 60)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(301, 185)
        Me.Frame1.TabIndex = 8
        Me.Frame1.TabStop = False
        Me.Frame1.Text = " Statistics "
        '
        'lststat
        '
        Me.lststat.BackColor = System.Drawing.SystemColors.Window
        Me.lststat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lststat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lststat.Location = New System.Drawing.Point(8, 18)
        Me.lststat.Name = "lststat"
        Me.lststat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lststat.Size = New System.Drawing.Size(281, 147)
        Me.lststat.TabIndex = 9
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.comboGrid)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(4, 10)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(301, 45)
        Me.Frame4.TabIndex = 6
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Grid Volume Surface"
        '
        'comboGrid
        '
        Me.comboGrid.BackColor = System.Drawing.SystemColors.Window
        Me.comboGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboGrid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboGrid.Location = New System.Drawing.Point(8, 18)
        Me.comboGrid.Name = "comboGrid"
        Me.comboGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboGrid.Size = New System.Drawing.Size(285, 21)
        Me.comboGrid.TabIndex = 7
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(4, 252)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(93, 23)
        Me.Command1.TabIndex = 5
        Me.Command1.Text = "OK"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.chkErasePre)
        Me.Frame3.Controls.Add(Me.txtLayer)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(310, 11)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(221, 85)
        Me.Frame3.TabIndex = 1
        Me.Frame3.TabStop = False
        Me.Frame3.Text = " Settings "
        '
        'chkErasePre
        '
        Me.chkErasePre.BackColor = System.Drawing.SystemColors.Control
        Me.chkErasePre.Checked = True
        Me.chkErasePre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkErasePre.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkErasePre.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkErasePre.Location = New System.Drawing.Point(8, 20)
        Me.chkErasePre.Name = "chkErasePre"
        Me.chkErasePre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkErasePre.Size = New System.Drawing.Size(153, 15)
        Me.chkErasePre.TabIndex = 4
        Me.chkErasePre.Text = "Erase Previous Annotation"
        Me.chkErasePre.UseVisualStyleBackColor = False
        '
        'txtLayer
        '
        Me.txtLayer.AcceptsReturn = True
        Me.txtLayer.BackColor = System.Drawing.SystemColors.Window
        Me.txtLayer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLayer.Location = New System.Drawing.Point(8, 54)
        Me.txtLayer.MaxLength = 0
        Me.txtLayer.Name = "txtLayer"
        Me.txtLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLayer.Size = New System.Drawing.Size(197, 20)
        Me.txtLayer.TabIndex = 2
        Me.txtLayer.Text = "GridAnnotation"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(145, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Grid Annotation Layer"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(442, 252)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(89, 23)
        Me.Command4.TabIndex = 0
        Me.Command4.Text = "Cancel."
        Me.Command4.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.chkDiff)
        Me.GroupBox1.Controls.Add(Me.chkExist)
        Me.GroupBox1.Controls.Add(Me.chkDes)
        Me.GroupBox1.Controls.Add(Me.lblDiff)
        Me.GroupBox1.Controls.Add(Me.lblExist)
        Me.GroupBox1.Controls.Add(Me.lblDes)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(310, 110)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(221, 136)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Brackets Options"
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
        'frmVolumeSurface_GRID_Report
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command4
        Me.ClientSize = New System.Drawing.Size(536, 282)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Command4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVolumeSurface_GRID_Report"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Grid Volume Report"
        Me.Frame1.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents chkDiff As System.Windows.Forms.CheckBox
    Public WithEvents chkExist As System.Windows.Forms.CheckBox
    Public WithEvents chkDes As System.Windows.Forms.CheckBox
    Public WithEvents lblDiff As System.Windows.Forms.Label
    Public WithEvents lblExist As System.Windows.Forms.Label
    Public WithEvents lblDes As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region
End Class
