Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCogoPoints2REG
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkZ0 As System.Windows.Forms.CheckBox
    Public WithEvents comboXYPrec As System.Windows.Forms.ComboBox
    Public WithEvents ComboZprec As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents txtREG As System.Windows.Forms.TextBox
    Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCogoPoints2REG))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtREG = New System.Windows.Forms.TextBox()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Picture1 = New System.Windows.Forms.Panel()
        Me.chkZ0 = New System.Windows.Forms.CheckBox()
        Me.comboXYPrec = New System.Windows.Forms.ComboBox()
        Me.ComboZprec = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Frame3.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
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
        Me.txtREG.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtREG, "REG (points) file name")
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
        Me.txtFolder.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtFolder, "Working (Drawing) folder ")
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
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "REG File :"
        Me.ToolTip1.SetToolTip(Me.Label1, "Point file")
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
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Folder :"
        Me.ToolTip1.SetToolTip(Me.Label3, "Working folder")
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Picture1)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 184)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(385, 101)
        Me.Frame3.TabIndex = 9
        Me.Frame3.TabStop = False
        Me.Frame3.Text = " Options "
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Controls.Add(Me.chkZ0)
        Me.Picture1.Controls.Add(Me.comboXYPrec)
        Me.Picture1.Controls.Add(Me.ComboZprec)
        Me.Picture1.Controls.Add(Me.Label4)
        Me.Picture1.Controls.Add(Me.Label5)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(4, 12)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(377, 85)
        Me.Picture1.TabIndex = 10
        Me.Picture1.TabStop = True
        '
        'chkZ0
        '
        Me.chkZ0.BackColor = System.Drawing.SystemColors.Control
        Me.chkZ0.Checked = True
        Me.chkZ0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkZ0.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkZ0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkZ0.Location = New System.Drawing.Point(8, 4)
        Me.chkZ0.Name = "chkZ0"
        Me.chkZ0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkZ0.Size = New System.Drawing.Size(121, 21)
        Me.chkZ0.TabIndex = 13
        Me.chkZ0.Text = "Ignore Z=0 points"
        Me.chkZ0.UseVisualStyleBackColor = False
        '
        'comboXYPrec
        '
        Me.comboXYPrec.BackColor = System.Drawing.SystemColors.Window
        Me.comboXYPrec.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboXYPrec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboXYPrec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboXYPrec.Location = New System.Drawing.Point(150, 28)
        Me.comboXYPrec.Name = "comboXYPrec"
        Me.comboXYPrec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboXYPrec.Size = New System.Drawing.Size(75, 21)
        Me.comboXYPrec.TabIndex = 12
        '
        'ComboZprec
        '
        Me.ComboZprec.BackColor = System.Drawing.SystemColors.Window
        Me.ComboZprec.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboZprec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboZprec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboZprec.Location = New System.Drawing.Point(150, 56)
        Me.ComboZprec.Name = "ComboZprec"
        Me.ComboZprec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboZprec.Size = New System.Drawing.Size(75, 21)
        Me.ComboZprec.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(121, 21)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Elevation precision"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(121, 21)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Coordinates precision"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(8, 400)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(125, 25)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK."
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(264, 400)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(125, 25)
        Me.Command2.TabIndex = 7
        Me.Command2.Text = "Cancel"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtREG)
        Me.Frame2.Controls.Add(Me.txtFolder)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 292)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(385, 101)
        Me.Frame2.TabIndex = 0
        Me.Frame2.TabStop = False
        Me.Frame2.Text = " Output file "
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(225, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Points Groups List"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Location = New System.Drawing.Point(12, 28)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(373, 136)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 10
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'frmCogoPoints2REG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(401, 430)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCogoPoints2REG"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL Export Civil3D COGO Points to REG (Point) File"
        Me.Frame3.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
End Class
