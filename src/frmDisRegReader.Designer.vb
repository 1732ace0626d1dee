<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisRegReader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisRegReader))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDIS = New System.Windows.Forms.CheckBox()
        Me.chkReg = New System.Windows.Forms.CheckBox()
        Me.txtDisFile = New System.Windows.Forms.TextBox()
        Me.txtRegFile = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.ComboRegLayer = New System.Windows.Forms.ComboBox()
        Me.Picture1 = New System.Windows.Forms.Panel()
        Me.optRegAsC3DPoint = New System.Windows.Forms.RadioButton()
        Me.optRegAsPoint = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Picture2 = New System.Windows.Forms.Panel()
        Me.optDisAs3DPoly = New System.Windows.Forms.RadioButton()
        Me.optDisAs2DPoly = New System.Windows.Forms.RadioButton()
        Me.optDisAsPoint = New System.Windows.Forms.RadioButton()
        Me.optDisAsC3DPoint = New System.Windows.Forms.RadioButton()
        Me.ComboDisLayer = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Picture2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(8, 411)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(101, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(336, 411)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(101, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDIS)
        Me.GroupBox1.Controls.Add(Me.chkReg)
        Me.GroupBox1.Controls.Add(Me.txtDisFile)
        Me.GroupBox1.Controls.Add(Me.txtRegFile)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(429, 89)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Input Files "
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
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.ComboRegLayer)
        Me.Frame3.Controls.Add(Me.Picture1)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(8, 271)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(429, 111)
        Me.Frame3.TabIndex = 14
        Me.Frame3.TabStop = False
        Me.Frame3.Text = " Import REG file options "
        '
        'ComboRegLayer
        '
        Me.ComboRegLayer.BackColor = System.Drawing.SystemColors.Window
        Me.ComboRegLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboRegLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboRegLayer.Location = New System.Drawing.Point(88, 78)
        Me.ComboRegLayer.Name = "ComboRegLayer"
        Me.ComboRegLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboRegLayer.Size = New System.Drawing.Size(316, 21)
        Me.ComboRegLayer.Sorted = True
        Me.ComboRegLayer.TabIndex = 13
        Me.ComboRegLayer.Text = "Combo1"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Controls.Add(Me.optRegAsC3DPoint)
        Me.Picture1.Controls.Add(Me.optRegAsPoint)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(8, 20)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(396, 49)
        Me.Picture1.TabIndex = 15
        Me.Picture1.TabStop = True
        '
        'optRegAsC3DPoint
        '
        Me.optRegAsC3DPoint.BackColor = System.Drawing.SystemColors.Control
        Me.optRegAsC3DPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRegAsC3DPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRegAsC3DPoint.Location = New System.Drawing.Point(4, 24)
        Me.optRegAsC3DPoint.Name = "optRegAsC3DPoint"
        Me.optRegAsC3DPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRegAsC3DPoint.Size = New System.Drawing.Size(321, 21)
        Me.optRegAsC3DPoint.TabIndex = 17
        Me.optRegAsC3DPoint.TabStop = True
        Me.optRegAsC3DPoint.Text = "Import as Civil3D Point Objects"
        Me.optRegAsC3DPoint.UseVisualStyleBackColor = False
        '
        'optRegAsPoint
        '
        Me.optRegAsPoint.BackColor = System.Drawing.SystemColors.Control
        Me.optRegAsPoint.Checked = True
        Me.optRegAsPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRegAsPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRegAsPoint.Location = New System.Drawing.Point(4, 2)
        Me.optRegAsPoint.Name = "optRegAsPoint"
        Me.optRegAsPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRegAsPoint.Size = New System.Drawing.Size(321, 21)
        Me.optRegAsPoint.TabIndex = 16
        Me.optRegAsPoint.TabStop = True
        Me.optRegAsPoint.Text = "Import as AutoCAD Point Objects"
        Me.optRegAsPoint.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 21)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "REG Layer:"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Picture2)
        Me.Frame2.Controls.Add(Me.ComboDisLayer)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 108)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(429, 157)
        Me.Frame2.TabIndex = 13
        Me.Frame2.TabStop = False
        Me.Frame2.Text = " Import DIS file options "
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Controls.Add(Me.optDisAs3DPoly)
        Me.Picture2.Controls.Add(Me.optDisAs2DPoly)
        Me.Picture2.Controls.Add(Me.optDisAsPoint)
        Me.Picture2.Controls.Add(Me.optDisAsC3DPoint)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture2.Location = New System.Drawing.Point(8, 20)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(396, 95)
        Me.Picture2.TabIndex = 18
        Me.Picture2.TabStop = True
        '
        'optDisAs3DPoly
        '
        Me.optDisAs3DPoly.BackColor = System.Drawing.SystemColors.Control
        Me.optDisAs3DPoly.Checked = True
        Me.optDisAs3DPoly.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDisAs3DPoly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDisAs3DPoly.Location = New System.Drawing.Point(4, 2)
        Me.optDisAs3DPoly.Name = "optDisAs3DPoly"
        Me.optDisAs3DPoly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDisAs3DPoly.Size = New System.Drawing.Size(321, 21)
        Me.optDisAs3DPoly.TabIndex = 22
        Me.optDisAs3DPoly.TabStop = True
        Me.optDisAs3DPoly.Text = "Import as 3D Polyline"
        Me.optDisAs3DPoly.UseVisualStyleBackColor = False
        '
        'optDisAs2DPoly
        '
        Me.optDisAs2DPoly.BackColor = System.Drawing.SystemColors.Control
        Me.optDisAs2DPoly.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDisAs2DPoly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDisAs2DPoly.Location = New System.Drawing.Point(4, 24)
        Me.optDisAs2DPoly.Name = "optDisAs2DPoly"
        Me.optDisAs2DPoly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDisAs2DPoly.Size = New System.Drawing.Size(321, 21)
        Me.optDisAs2DPoly.TabIndex = 21
        Me.optDisAs2DPoly.TabStop = True
        Me.optDisAs2DPoly.Text = "Import as 2D Polyline"
        Me.optDisAs2DPoly.UseVisualStyleBackColor = False
        '
        'optDisAsPoint
        '
        Me.optDisAsPoint.BackColor = System.Drawing.SystemColors.Control
        Me.optDisAsPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDisAsPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDisAsPoint.Location = New System.Drawing.Point(4, 46)
        Me.optDisAsPoint.Name = "optDisAsPoint"
        Me.optDisAsPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDisAsPoint.Size = New System.Drawing.Size(321, 21)
        Me.optDisAsPoint.TabIndex = 20
        Me.optDisAsPoint.TabStop = True
        Me.optDisAsPoint.Text = "Import as AutoCAD Point Objects"
        Me.optDisAsPoint.UseVisualStyleBackColor = False
        '
        'optDisAsC3DPoint
        '
        Me.optDisAsC3DPoint.BackColor = System.Drawing.SystemColors.Control
        Me.optDisAsC3DPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDisAsC3DPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDisAsC3DPoint.Location = New System.Drawing.Point(4, 68)
        Me.optDisAsC3DPoint.Name = "optDisAsC3DPoint"
        Me.optDisAsC3DPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDisAsC3DPoint.Size = New System.Drawing.Size(321, 21)
        Me.optDisAsC3DPoint.TabIndex = 19
        Me.optDisAsC3DPoint.TabStop = True
        Me.optDisAsC3DPoint.Text = "Import as Civil3D Point Objects"
        Me.optDisAsC3DPoint.UseVisualStyleBackColor = False
        '
        'ComboDisLayer
        '
        Me.ComboDisLayer.BackColor = System.Drawing.SystemColors.Window
        Me.ComboDisLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboDisLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboDisLayer.Location = New System.Drawing.Point(88, 126)
        Me.ComboDisLayer.Name = "ComboDisLayer"
        Me.ComboDisLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboDisLayer.Size = New System.Drawing.Size(316, 21)
        Me.ComboDisLayer.Sorted = True
        Me.ComboDisLayer.TabIndex = 10
        Me.ComboDisLayer.Text = "Combo1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 21)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "DIS Layer:"
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(10, 390)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(426, 11)
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 15
        '
        'frmDisRegReader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(446, 447)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisRegReader"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " C3DIL Import REG and DIS files to drawing"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Picture2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDIS As System.Windows.Forms.CheckBox
    Friend WithEvents chkReg As System.Windows.Forms.CheckBox
    Friend WithEvents txtDisFile As System.Windows.Forms.TextBox
    Friend WithEvents txtRegFile As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents ComboRegLayer As System.Windows.Forms.ComboBox
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents optRegAsC3DPoint As System.Windows.Forms.RadioButton
    Public WithEvents optRegAsPoint As System.Windows.Forms.RadioButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Picture2 As System.Windows.Forms.Panel
    Public WithEvents optDisAs3DPoly As System.Windows.Forms.RadioButton
    Public WithEvents optDisAs2DPoly As System.Windows.Forms.RadioButton
    Public WithEvents optDisAsPoint As System.Windows.Forms.RadioButton
    Public WithEvents optDisAsC3DPoint As System.Windows.Forms.RadioButton
    Public WithEvents ComboDisLayer As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
End Class
