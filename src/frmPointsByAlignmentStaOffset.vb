' Reads a CSV of a distance followed by offset and elevation pairs into a grid, then turns each
' usable pair into a point placed along a chosen alignment. Loading fills the alignment list.
' Browsing, or the reload button, calls fillGrid, which builds oCSV. cmdOK_Click later reads oCSV
' and needs both an alignment name and a non-empty oCSV. It collects coordinates and angles inside
' a transaction and hands them to C3DPointsFromPointsCollection, closing the form only when at
' least one point was made.
Imports Autodesk.AutoCAD.Geometry
Public Class frmPointsByAlignmentStaOffset
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Holds the last file read. cmdOK_Click uses this rather than the text box, so editing the
    ''' path without reloading still makes points from the earlier file.
    ''' </summary>
    Private oCSV As csvFile = Nothing
    Dim oali As Autodesk.Civil.DatabaseServices.Alignment = Nothing

    Private Sub frmPointsByAlignmentStaOffset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
        Me.DataGridView1.Visible = False
        Me.pb1.Visible = False
        Me.ComboAlignment.Items.Clear()
        Call Civil3DApp.fAlignmentComboList(Me.ComboAlignment)
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Filter = "Station, Offset, Elevation file (*.csv)|*.csv"
        ofd.InitialDirectory = acd.Path
        ofd.CheckFileExists = True
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim filename As String = ofd.FileName.ToString
            Me.txtCSV.Text = filename
            Call fillGrid()
        End If
    End Sub

    Private Sub fillGrid()
        On Error Resume Next
        If Not System.IO.File.Exists(Me.txtCSV.Text) Then Return
        DataGridView1.Visible = False
        pb1.Visible = True
        Me.Refresh()
        ' Cleared first, so a file that cannot be read leaves no earlier file's data behind.
        oCSV = Nothing
        oCSV = New csvFile(Me.txtCSV.Text, pb1)

        ' A file with no rows, or one that could not be read, ends here, before the grid is rebuilt.
        If oCSV Is Nothing OrElse oCSV.height <= 0 Then Exit Sub
        Dim nDT As DataTable = New DataTable
        nDT.Columns.Add("Distance")
        Dim n As Integer = 1
        ' Columns after the first come in pairs: with colls = 5, i takes 1 and 3, giving Offset1,
        ' Elev1, Offset2, Elev2.
        For i = 1 To oCSV.colls - 1 Step 2
            nDT.Columns.Add("Offset" + n.ToString)
            nDT.Columns.Add("Elev" + n.ToString)
            n += 1
        Next

        pb1.Value = 0
        pb1.Minimum = 0
        ' The bar counts thousands of rows, and the loop below advances it once every 1000 rows,
        ' starting at row 0.
        pb1.Maximum = oCSV.height / 1000

        Dim dr As DataRow
        For i = 0 To oCSV.height - 1
            Err.Clear()
            dr = nDT.NewRow
            ' A row whose values don't fit the table raises an error that is cleared, and the row
            ' is still added, without those values.
            dr.ItemArray = oCSV.RowArray(i)
            If Err.Number <> 0 Then Err.Clear()
            nDT.Rows.Add(dr)
            If (i Mod 1000) = 0 Then
                pb1.Value += 1
                Me.Refresh()
            End If
        Next

        ' Detaching the source first makes the grid drop the previous table's columns before the
        ' new layout is bound.
        Me.DataGridView1.DataSource = Nothing
        Me.DataGridView1.Refresh()
        Me.DataGridView1.DataSource = nDT

        pb1.Visible = False
        Me.DataGridView1.Visible = True
        Me.Refresh()
    End Sub

    Private Sub pb1_Click(sender As Object, e As EventArgs) Handles pb1.Click
    End Sub

    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call fillGrid()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Me.ComboAlignment.Text = "" Then
            MsgBox("Select Alignment first", vbCritical, Me.Text)
            Me.ComboAlignment.Focus()
            Exit Sub
        End If
        If oCSV Is Nothing OrElse oCSV.height <= 0 Then
            MsgBox("Select Distance,Offset,Elevation File first", vbCritical, Me.Text)
            Me.cmdBrowse.Focus()
            Exit Sub
        End If
        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Dim bt As Boolean = False
        ' Only when bt comes back True does the Using dispose tr and the code commit it at the
        ' end.
        Call acd.GetTransaction(tr, bt)
        Dim oPoints As Autodesk.AutoCAD.Geometry.Point3dCollection = New Point3dCollection
        Dim oAngles As List(Of Double) = New List(Of Double)
        Dim r As Integer = 0
        Using If(bt, tr, Nothing)
            oali = Civil3DApp.fReadAlignment(Me.ComboAlignment.Text, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If oali IsNot Nothing Then
                Dim dis, os, el As Double
                For i = 0 To oCSV.height - 1
                    Err.Clear()
                    ' -999 marks a value that could not be read, so a real distance, offset or
                    ' elevation of exactly -999 is treated as missing and its pair is skipped.
                    dis = -999
                    Try
                        dis = CDbl(oCSV.cell(i, 0))
                    Catch ex As ArgumentException
                    Catch ex As System.Exception
                        dis = -999
                    End Try
                    os = -999 : el = -999
                    ' Pairs are read from column 1 on, with the offset in n and the elevation in
                    ' n+1. Every pair shares the row's distance, so one row with colls = 5 can
                    ' give two points at the same station.
                    For n = 1 To oCSV.colls - 1 Step 2
                        Try
                            os = CDbl(oCSV.cell(i, n))
                        Catch ex As ArgumentException
                            os = -999
                        Catch ex As System.Exception
                            os = -999
                        End Try
                        Try
                            el = CDbl(oCSV.cell(i, n + 1))
                        Catch ex As ArgumentException
                            el = -999
                        Catch ex As System.Exception
                            el = -999
                        End Try
                        If dis <> -999 And os <> -999 And el <> -999 Then
                            Dim x, y, ang As Double
                            ' A distance beyond either end of the alignment throws; that pair
                            ' makes no point and the rest are still made.
                            Try
                                Call oali.PointLocation(dis, os, 0.01, x, y, ang)
                                oPoints.Add(New Autodesk.AutoCAD.Geometry.Point3d(x, y, el))
                                ' Each angle is added only after its point succeeds, so oAngles
                                ' stays index-aligned with oPoints.
                                oAngles.Add(AngleFromBearing(ang))
                            Catch ex As Autodesk.Civil.PointNotOnEntityException
                            End Try
                        End If
                    Next
                Next
                If oPoints.Count > 0 Then
                    ' r takes the count returned here, and it stays 0 when no pair produced a
                    ' point.
                    r = Civil3DApp.C3DPointsFromPointsCollection(oPoints, oAngles, "")
                End If
            End If
            If bt Then tr.Commit()
        End Using
        ' With no points made, no message appears and the form stays open.
        If r > 0 Then
            MsgBox(r.ToString + " Points was created")
            Me.Close()
        End If
    End Sub


End Class
