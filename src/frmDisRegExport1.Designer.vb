<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDISREGEXPORT1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDISREGEXPORT1))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkCIVILPOINT = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.chkACPOINT = New System.Windows.Forms.CheckBox()
        Me.chkACBLOCK = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chk2DPOLY = New System.Windows.Forms.CheckBox()
        Me.chk3DPOLY = New System.Windows.Forms.CheckBox()
        Me.chkDoREG = New System.Windows.Forms.CheckBox()
        Me.chkDoDIS = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(15, 317)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(101, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "Next >"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkCIVILPOINT)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.chkACPOINT)
        Me.GroupBox1.Controls.Add(Me.chkACBLOCK)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 83)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(425, 86)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Objects for REG points"
        '
        'chkCIVILPOINT
        '
        Me.chkCIVILPOINT.AutoSize = True
        Me.chkCIVILPOINT.Checked = True
        Me.chkCIVILPOINT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCIVILPOINT.Location = New System.Drawing.Point(276, 26)
        Me.chkCIVILPOINT.Name = "chkCIVILPOINT"
        Me.chkCIVILPOINT.Size = New System.Drawing.Size(131, 17)
        Me.chkCIVILPOINT.TabIndex = 3
        Me.chkCIVILPOINT.Text = "Civil3D (COGO) Points"
        Me.chkCIVILPOINT.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(15, 102)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(144, 17)
        Me.CheckBox3.TabIndex = 2
        Me.CheckBox3.Text = "AutoCAD TEXT, MTEXT"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'chkACPOINT
        '
        Me.chkACPOINT.AutoSize = True
        Me.chkACPOINT.Checked = True
        Me.chkACPOINT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkACPOINT.Location = New System.Drawing.Point(21, 49)
        Me.chkACPOINT.Name = "chkACPOINT"
        Me.chkACPOINT.Size = New System.Drawing.Size(97, 17)
        Me.chkACPOINT.TabIndex = 1
        Me.chkACPOINT.Text = "AutoCAD Point"
        Me.chkACPOINT.UseVisualStyleBackColor = True
        '
        'chkACBLOCK
        '
        Me.chkACBLOCK.AutoSize = True
        Me.chkACBLOCK.Checked = True
        Me.chkACBLOCK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkACBLOCK.Location = New System.Drawing.Point(21, 26)
        Me.chkACBLOCK.Name = "chkACBLOCK"
        Me.chkACBLOCK.Size = New System.Drawing.Size(143, 17)
        Me.chkACBLOCK.TabIndex = 0
        Me.chkACBLOCK.Text = "AutoCAD Blocks (Insert) "
        Me.chkACBLOCK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chk2DPOLY)
        Me.GroupBox2.Controls.Add(Me.chk3DPOLY)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 208)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(425, 86)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Objects for DIS Lines"
        '
        'chk2DPOLY
        '
        Me.chk2DPOLY.AutoSize = True
        Me.chk2DPOLY.Checked = True
        Me.chk2DPOLY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk2DPOLY.Location = New System.Drawing.Point(21, 49)
        Me.chk2DPOLY.Name = "chk2DPOLY"
        Me.chk2DPOLY.Size = New System.Drawing.Size(131, 17)
        Me.chk2DPOLY.TabIndex = 1
        Me.chk2DPOLY.Text = "AutoCAD 2D Polylines"
        Me.chk2DPOLY.UseVisualStyleBackColor = True
        '
        'chk3DPOLY
        '
        Me.chk3DPOLY.AutoSize = True
        Me.chk3DPOLY.Checked = True
        Me.chk3DPOLY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk3DPOLY.Location = New System.Drawing.Point(21, 26)
        Me.chk3DPOLY.Name = "chk3DPOLY"
        Me.chk3DPOLY.Size = New System.Drawing.Size(131, 17)
        Me.chk3DPOLY.TabIndex = 0
        Me.chk3DPOLY.Text = "AutoCAD 3D Polylines"
        Me.chk3DPOLY.UseVisualStyleBackColor = True
        '
        'chkDoREG
        '
        Me.chkDoREG.AutoSize = True
        Me.chkDoREG.Checked = True
        Me.chkDoREG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDoREG.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkDoREG.Location = New System.Drawing.Point(15, 57)
        Me.chkDoREG.Name = "chkDoREG"
        Me.chkDoREG.Size = New System.Drawing.Size(228, 20)
        Me.chkDoREG.TabIndex = 5
        Me.chkDoREG.Text = "Export Objects to REG (Points) file"
        Me.chkDoREG.UseVisualStyleBackColor = True
        '
        'chkDoDIS
        '
        Me.chkDoDIS.AutoSize = True
        Me.chkDoDIS.Checked = True
        Me.chkDoDIS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDoDIS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.chkDoDIS.Location = New System.Drawing.Point(15, 182)
        Me.chkDoDIS.Name = "chkDoDIS"
        Me.chkDoDIS.Size = New System.Drawing.Size(253, 20)
        Me.chkDoDIS.TabIndex = 6
        Me.chkDoDIS.Text = "Export Objects to DIS (Breaklines) File"
        Me.chkDoDIS.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(371, 37)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Export Drawing Objects to REG(points) and DIS(breaklines) files"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(339, 319)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(101, 23)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmDISREGEXPORT1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 349)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkDoDIS)
        Me.Controls.Add(Me.chkDoREG)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDISREGEXPORT1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL - Export to DIS,REG Format - Define data Sourse ( Step 1 )"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkACPOINT As System.Windows.Forms.CheckBox
    Friend WithEvents chkACBLOCK As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCIVILPOINT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk2DPOLY As System.Windows.Forms.CheckBox
    Friend WithEvents chk3DPOLY As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoREG As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoDIS As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
