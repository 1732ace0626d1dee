<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSurfaceFromDISREG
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSurfaceFromDISREG))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkBOU = New System.Windows.Forms.CheckBox()
        Me.chkDIS = New System.Windows.Forms.CheckBox()
        Me.chkReg = New System.Windows.Forms.CheckBox()
        Me.txtBouFile = New System.Windows.Forms.TextBox()
        Me.txtDisFile = New System.Windows.Forms.TextBox()
        Me.txtRegFile = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkMaxTriang = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMaxTriang = New System.Windows.Forms.TextBox()
        Me.txtModel = New System.Windows.Forms.TextBox()
        Me.chkZoom = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(11, 275)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(103, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(338, 275)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(103, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkBOU)
        Me.GroupBox1.Controls.Add(Me.chkDIS)
        Me.GroupBox1.Controls.Add(Me.chkReg)
        Me.GroupBox1.Controls.Add(Me.txtBouFile)
        Me.GroupBox1.Controls.Add(Me.txtDisFile)
        Me.GroupBox1.Controls.Add(Me.txtRegFile)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(429, 114)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Input Files "
        '
        'chkBOU
        '
        Me.chkBOU.AutoSize = True
        Me.chkBOU.Location = New System.Drawing.Point(396, 84)
        Me.chkBOU.Name = "chkBOU"
        Me.chkBOU.Size = New System.Drawing.Size(15, 14)
        Me.chkBOU.TabIndex = 8
        Me.chkBOU.UseVisualStyleBackColor = True
        '
        'chkDIS
        '
        Me.chkDIS.AutoSize = True
        Me.chkDIS.Location = New System.Drawing.Point(396, 59)
        Me.chkDIS.Name = "chkDIS"
        Me.chkDIS.Size = New System.Drawing.Size(15, 14)
        Me.chkDIS.TabIndex = 7
        Me.chkDIS.UseVisualStyleBackColor = True
        '
        'chkReg
        '
        Me.chkReg.AutoSize = True
        Me.chkReg.Location = New System.Drawing.Point(396, 31)
        Me.chkReg.Name = "chkReg"
        Me.chkReg.Size = New System.Drawing.Size(15, 14)
        Me.chkReg.TabIndex = 6
        Me.chkReg.UseVisualStyleBackColor = True
        '
        'txtBouFile
        '
        Me.txtBouFile.Location = New System.Drawing.Point(127, 81)
        Me.txtBouFile.Name = "txtBouFile"
        Me.txtBouFile.Size = New System.Drawing.Size(263, 20)
        Me.txtBouFile.TabIndex = 5
        '
        'txtDisFile
        '
        Me.txtDisFile.Location = New System.Drawing.Point(127, 54)
        Me.txtDisFile.Name = "txtDisFile"
        Me.txtDisFile.Size = New System.Drawing.Size(263, 20)
        Me.txtDisFile.TabIndex = 4
        '
        'txtRegFile
        '
        Me.txtRegFile.Location = New System.Drawing.Point(127, 27)
        Me.txtRegFile.Name = "txtRegFile"
        Me.txtRegFile.Size = New System.Drawing.Size(263, 20)
        Me.txtRegFile.TabIndex = 3
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(18, 78)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 24)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Browse / Bou File"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(19, 51)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(103, 24)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Browse / Dis File"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(18, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Browse / Reg File"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkMaxTriang)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtMaxTriang)
        Me.GroupBox2.Controls.Add(Me.txtModel)
        Me.GroupBox2.Controls.Add(Me.chkZoom)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 132)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(428, 137)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Target Surface Parameters "
        '
        'chkMaxTriang
        '
        Me.chkMaxTriang.AutoSize = True
        Me.chkMaxTriang.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMaxTriang.Location = New System.Drawing.Point(257, 62)
        Me.chkMaxTriang.Name = "chkMaxTriang"
        Me.chkMaxTriang.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxTriang.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.chkMaxTriang, "Use/Don't Use  Maximum Triangle Length")
        Me.chkMaxTriang.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(233, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "m."
        '
        'txtMaxTriang
        '
        Me.txtMaxTriang.Location = New System.Drawing.Point(158, 59)
        Me.txtMaxTriang.Name = "txtMaxTriang"
        Me.txtMaxTriang.Size = New System.Drawing.Size(69, 20)
        Me.txtMaxTriang.TabIndex = 4
        '
        'txtModel
        '
        Me.txtModel.Location = New System.Drawing.Point(158, 30)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.Size = New System.Drawing.Size(252, 20)
        Me.txtModel.TabIndex = 3
        '
        'chkZoom
        '
        Me.chkZoom.AutoSize = True
        Me.chkZoom.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkZoom.Checked = True
        Me.chkZoom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkZoom.Location = New System.Drawing.Point(26, 90)
        Me.chkZoom.Name = "chkZoom"
        Me.chkZoom.Size = New System.Drawing.Size(143, 17)
        Me.chkZoom.TabIndex = 2
        Me.chkZoom.Text = "Zoom To Target Surface"
        Me.chkZoom.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Maximin Triangle Length"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Surface Name"
        '
        'frmSurfaceFromDISREG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(453, 305)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSurfaceFromDISREG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "  C3DIL Create Surface From DIS,REG Files"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBOU As System.Windows.Forms.CheckBox
    Friend WithEvents chkDIS As System.Windows.Forms.CheckBox
    Friend WithEvents chkReg As System.Windows.Forms.CheckBox
    Friend WithEvents txtBouFile As System.Windows.Forms.TextBox
    Friend WithEvents txtDisFile As System.Windows.Forms.TextBox
    Friend WithEvents txtRegFile As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkZoom As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMaxTriang As System.Windows.Forms.TextBox
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents chkMaxTriang As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
