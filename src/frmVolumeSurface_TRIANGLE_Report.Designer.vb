<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmVolumeSurface_TRIANGLE_Report
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents comboTinVol As System.Windows.Forms.ComboBox
    Public WithEvents StatList As System.Windows.Forms.ListBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents chkTriang As System.Windows.Forms.CheckBox
    Public WithEvents txtTriLayer As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtTH As System.Windows.Forms.TextBox
    Public WithEvents chkPoints As System.Windows.Forms.CheckBox
    Public WithEvents txtPoLayer As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtPH As System.Windows.Forms.TextBox
    Public WithEvents chkPrefix As System.Windows.Forms.CheckBox
    Public WithEvents chkErase As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.comboTinVol = New System.Windows.Forms.ComboBox()
        Me.StatList = New System.Windows.Forms.ListBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.chkTriang = New System.Windows.Forms.CheckBox()
        Me.txtTriLayer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTH = New System.Windows.Forms.TextBox()
        Me.chkPoints = New System.Windows.Forms.CheckBox()
        Me.txtPoLayer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPH = New System.Windows.Forms.TextBox()
        Me.chkPrefix = New System.Windows.Forms.CheckBox()
        Me.chkErase = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Controls.Add(Me.comboTinVol)
        Me.Frame1.Controls.Add(Me.StatList)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Size = New System.Drawing.Size(260, 150)
        Me.Frame1.Text = "TIN Volume Surface"
        '
        'comboTinVol
        '
        Me.comboTinVol.Name = "comboTinVol"
        Me.comboTinVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTinVol.Location = New System.Drawing.Point(8, 20)
        Me.comboTinVol.Size = New System.Drawing.Size(244, 21)
        '
        'StatList
        '
        Me.StatList.Name = "StatList"
        Me.StatList.Location = New System.Drawing.Point(8, 48)
        Me.StatList.Size = New System.Drawing.Size(244, 95)
        '
        'Frame2
        '
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Controls.Add(Me.chkTriang)
        Me.Frame2.Controls.Add(Me.txtTriLayer)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.txtTH)
        Me.Frame2.Controls.Add(Me.chkPoints)
        Me.Frame2.Controls.Add(Me.txtPoLayer)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.txtPH)
        Me.Frame2.Controls.Add(Me.chkPrefix)
        Me.Frame2.Controls.Add(Me.chkErase)
        Me.Frame2.Location = New System.Drawing.Point(8, 164)
        Me.Frame2.Size = New System.Drawing.Size(260, 150)
        Me.Frame2.Text = " Settings "
        '
        'chkTriang
        '
        Me.chkTriang.Name = "chkTriang"
        Me.chkTriang.Checked = True
        Me.chkTriang.Location = New System.Drawing.Point(8, 18)
        Me.chkTriang.Size = New System.Drawing.Size(110, 20)
        Me.chkTriang.Text = "Draw Triangles"
        '
        'txtTriLayer
        '
        Me.txtTriLayer.Name = "txtTriLayer"
        Me.txtTriLayer.Location = New System.Drawing.Point(120, 18)
        Me.txtTriLayer.Size = New System.Drawing.Size(132, 20)
        Me.txtTriLayer.Text = "TINVolumeTriangles"
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 42)
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.Text = "Text Height"
        '
        'txtTH
        '
        Me.txtTH.Name = "txtTH"
        Me.txtTH.Location = New System.Drawing.Point(120, 42)
        Me.txtTH.Size = New System.Drawing.Size(60, 20)
        Me.txtTH.Text = "1.00"
        '
        'chkPoints
        '
        Me.chkPoints.Name = "chkPoints"
        Me.chkPoints.Checked = True
        Me.chkPoints.Location = New System.Drawing.Point(8, 66)
        Me.chkPoints.Size = New System.Drawing.Size(110, 20)
        Me.chkPoints.Text = "Draw Points"
        '
        'txtPoLayer
        '
        Me.txtPoLayer.Name = "txtPoLayer"
        Me.txtPoLayer.Location = New System.Drawing.Point(120, 66)
        Me.txtPoLayer.Size = New System.Drawing.Size(132, 20)
        Me.txtPoLayer.Text = "TINVolumePoints"
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 90)
        Me.Label2.Size = New System.Drawing.Size(110, 20)
        Me.Label2.Text = "Point Text Height"
        '
        'txtPH
        '
        Me.txtPH.Name = "txtPH"
        Me.txtPH.Location = New System.Drawing.Point(120, 90)
        Me.txtPH.Size = New System.Drawing.Size(60, 20)
        Me.txtPH.Text = "1.00"
        '
        'chkPrefix
        '
        Me.chkPrefix.Name = "chkPrefix"
        Me.chkPrefix.Location = New System.Drawing.Point(8, 112)
        Me.chkPrefix.Size = New System.Drawing.Size(244, 18)
        Me.chkPrefix.Text = "Use TIN Volume name as layers prefix"
        '
        'chkErase
        '
        Me.chkErase.Name = "chkErase"
        Me.chkErase.Checked = True
        Me.chkErase.Location = New System.Drawing.Point(8, 130)
        Me.chkErase.Size = New System.Drawing.Size(244, 18)
        Me.chkErase.Text = "Erase Previous Report Objects"
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Location = New System.Drawing.Point(110, 322)
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Location = New System.Drawing.Point(193, 322)
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.Text = "Cancel"
        '
        'frmVolumeSurface_TRIANGLE_Report
        '
        Me.Name = "frmVolumeSurface_TRIANGLE_Report"
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(276, 355)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " TIN Volume Triangles Report"
        Me.Frame1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
End Class
