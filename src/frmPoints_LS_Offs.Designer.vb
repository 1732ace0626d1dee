<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPoints_LS_Offs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPoints_LS_Offs))
        Me.comboPointGroups = New System.Windows.Forms.ComboBox()
        Me.ComboAlignment = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.ListViewUnused = New System.Windows.Forms.ListView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblUnused = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkRegFormat = New System.Windows.Forms.CheckBox()
        Me.txtPrecision = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'comboPointGroups
        '
        Me.comboPointGroups.FormattingEnabled = True
        Me.comboPointGroups.Location = New System.Drawing.Point(12, 25)
        Me.comboPointGroups.Name = "comboPointGroups"
        Me.comboPointGroups.Size = New System.Drawing.Size(198, 21)
        Me.comboPointGroups.TabIndex = 0
        '
        'ComboAlignment
        '
        Me.ComboAlignment.FormattingEnabled = True
        Me.ComboAlignment.Location = New System.Drawing.Point(239, 25)
        Me.ComboAlignment.Name = "ComboAlignment"
        Me.ComboAlignment.Size = New System.Drawing.Size(198, 21)
        Me.ComboAlignment.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(15, 381)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(101, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Calculate"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Points group"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(239, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Alignment"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(12, 77)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(425, 162)
        Me.ListView1.TabIndex = 5
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'cmdExport
        '
        Me.cmdExport.Enabled = False
        Me.cmdExport.Location = New System.Drawing.Point(336, 381)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(101, 23)
        Me.cmdExport.TabIndex = 6
        Me.cmdExport.Text = "Export Report"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'ListViewUnused
        '
        Me.ListViewUnused.Location = New System.Drawing.Point(12, 280)
        Me.ListViewUnused.Name = "ListViewUnused"
        Me.ListViewUnused.Size = New System.Drawing.Size(250, 85)
        Me.ListViewUnused.TabIndex = 7
        Me.ListViewUnused.UseCompatibleStateImageBehavior = False
        Me.ListViewUnused.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Points by Alignment Report"
        '
        'lblUnused
        '
        Me.lblUnused.AutoSize = True
        Me.lblUnused.Location = New System.Drawing.Point(14, 261)
        Me.lblUnused.Name = "lblUnused"
        Me.lblUnused.Size = New System.Drawing.Size(76, 13)
        Me.lblUnused.TabIndex = 9
        Me.lblUnused.Text = "Unused Points"
        Me.lblUnused.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkRegFormat)
        Me.GroupBox1.Controls.Add(Me.txtPrecision)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(268, 280)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(169, 85)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Options "
        '
        'chkRegFormat
        '
        Me.chkRegFormat.AutoSize = True
        Me.chkRegFormat.Location = New System.Drawing.Point(14, 55)
        Me.chkRegFormat.Name = "chkRegFormat"
        Me.chkRegFormat.Size = New System.Drawing.Size(128, 17)
        Me.chkRegFormat.TabIndex = 14
        Me.chkRegFormat.Text = "Export as REG format"
        Me.chkRegFormat.UseVisualStyleBackColor = True
        '
        'txtPrecision
        '
        Me.txtPrecision.Location = New System.Drawing.Point(104, 19)
        Me.txtPrecision.Name = "txtPrecision"
        Me.txtPrecision.Size = New System.Drawing.Size(59, 20)
        Me.txtPrecision.TabIndex = 13
        Me.txtPrecision.Text = "0.00"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Precision :"
        '
        'frmPoints_LS_Offs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(453, 412)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListViewUnused)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ComboAlignment)
        Me.Controls.Add(Me.comboPointGroups)
        Me.Controls.Add(Me.lblUnused)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPoints_LS_Offs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL Create Points Report - Station and Offset"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents comboPointGroups As System.Windows.Forms.ComboBox
    Friend WithEvents ComboAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents ListViewUnused As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblUnused As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrecision As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkRegFormat As System.Windows.Forms.CheckBox
End Class
