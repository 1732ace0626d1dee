<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDISREGEXPORT3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDISREGEXPORT3))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDIS = New System.Windows.Forms.TextBox()
        Me.txtREG = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboPrec = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkSurfaceCreate = New System.Windows.Forms.CheckBox()
        Me.chkDIS = New System.Windows.Forms.CheckBox()
        Me.chkREG = New System.Windows.Forms.CheckBox()
        Me.chkZeroIgnore = New System.Windows.Forms.CheckBox()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(17, 301)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(101, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(343, 301)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(101, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtDIS)
        Me.GroupBox2.Controls.Add(Me.txtREG)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 138)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(427, 124)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Files"
        '
        'txtDIS
        '
        Me.txtDIS.AcceptsReturn = True
        Me.txtDIS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDIS.BackColor = System.Drawing.SystemColors.Window
        Me.txtDIS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDIS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDIS.Location = New System.Drawing.Point(81, 77)
        Me.txtDIS.MaxLength = 0
        Me.txtDIS.Multiline = True
        Me.txtDIS.Name = "txtDIS"
        Me.txtDIS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDIS.Size = New System.Drawing.Size(340, 38)
        Me.txtDIS.TabIndex = 20
        '
        'txtREG
        '
        Me.txtREG.AcceptsReturn = True
        Me.txtREG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtREG.BackColor = System.Drawing.SystemColors.Window
        Me.txtREG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtREG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtREG.Location = New System.Drawing.Point(81, 19)
        Me.txtREG.MaxLength = 0
        Me.txtREG.Multiline = True
        Me.txtREG.Name = "txtREG"
        Me.txtREG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtREG.Size = New System.Drawing.Size(340, 38)
        Me.txtREG.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(14, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(56, 15)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "REG File :"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(14, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(56, 15)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "DIS  File :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ComboPrec)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.chkSurfaceCreate)
        Me.GroupBox3.Controls.Add(Me.chkDIS)
        Me.GroupBox3.Controls.Add(Me.chkREG)
        Me.GroupBox3.Controls.Add(Me.chkZeroIgnore)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(429, 120)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Output Options"
        '
        'ComboPrec
        '
        Me.ComboPrec.FormattingEnabled = True
        Me.ComboPrec.Location = New System.Drawing.Point(82, 84)
        Me.ComboPrec.Name = "ComboPrec"
        Me.ComboPrec.Size = New System.Drawing.Size(84, 21)
        Me.ComboPrec.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Precision :"
        '
        'chkSurfaceCreate
        '
        Me.chkSurfaceCreate.AutoSize = True
        Me.chkSurfaceCreate.Location = New System.Drawing.Point(209, 49)
        Me.chkSurfaceCreate.Name = "chkSurfaceCreate"
        Me.chkSurfaceCreate.Size = New System.Drawing.Size(216, 17)
        Me.chkSurfaceCreate.TabIndex = 7
        Me.chkSurfaceCreate.Text = "Create Surface from New REG,DIS Files"
        Me.chkSurfaceCreate.UseVisualStyleBackColor = True
        Me.chkSurfaceCreate.Visible = False
        '
        'chkDIS
        '
        Me.chkDIS.AutoSize = True
        Me.chkDIS.Checked = True
        Me.chkDIS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDIS.Location = New System.Drawing.Point(23, 49)
        Me.chkDIS.Name = "chkDIS"
        Me.chkDIS.Size = New System.Drawing.Size(155, 17)
        Me.chkDIS.TabIndex = 6
        Me.chkDIS.Text = " Create DIS (Breaklines) file"
        Me.chkDIS.UseVisualStyleBackColor = True
        '
        'chkREG
        '
        Me.chkREG.AutoSize = True
        Me.chkREG.Checked = True
        Me.chkREG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkREG.Location = New System.Drawing.Point(23, 26)
        Me.chkREG.Name = "chkREG"
        Me.chkREG.Size = New System.Drawing.Size(139, 17)
        Me.chkREG.TabIndex = 5
        Me.chkREG.Text = " Create REG (points) file"
        Me.chkREG.UseVisualStyleBackColor = True
        '
        'chkZeroIgnore
        '
        Me.chkZeroIgnore.AutoSize = True
        Me.chkZeroIgnore.Checked = True
        Me.chkZeroIgnore.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkZeroIgnore.Location = New System.Drawing.Point(209, 26)
        Me.chkZeroIgnore.Name = "chkZeroIgnore"
        Me.chkZeroIgnore.Size = New System.Drawing.Size(90, 17)
        Me.chkZeroIgnore.TabIndex = 4
        Me.chkZeroIgnore.Text = "Ignore Z <= 0"
        Me.chkZeroIgnore.UseVisualStyleBackColor = True
        '
        'pb1
        '
        Me.pb1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb1.Location = New System.Drawing.Point(17, 273)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(425, 22)
        Me.pb1.TabIndex = 17
        Me.pb1.Visible = False
        '
        'frmDISREGEXPORT3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(454, 332)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDISREGEXPORT3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL - Export to DIS,REG Format - Output ( Step 3 )"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtDIS As System.Windows.Forms.TextBox
    Public WithEvents txtREG As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSurfaceCreate As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIS As System.Windows.Forms.CheckBox
    Friend WithEvents chkREG As System.Windows.Forms.CheckBox
    Friend WithEvents chkZeroIgnore As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboPrec As ComboBox
    Friend WithEvents pb1 As ProgressBar
End Class
