' Builds a report of the COGO points in a chosen point group, shows it in a grid, and can save it
' as a CSV file or draw it as an AutoCAD table. For each point it can add station and offset
' against a chosen alignment, and surface elevation and difference against a chosen surface. Load
' fills the three combos and then calls fillGrid. Every selection change or refresh click rebuilds
' the grid through fillGrid. fillGrid sets the shared fields dTable, lRows, iCols and the three
' names, and Export2CSV and DrawTable read those fields afterwards.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil


Public Class frmPointAndSurfaceElevation
    ''' <summary>
    ''' Set True only at the end of Load, so combo filling during Load does not start a rebuild for
    ''' each change.
    ''' </summary>
    Dim bLoaded As Boolean = False
    Dim dTable As System.Data.DataTable = Nothing
    ''' <summary>
    ''' Count of rows added by the last complete fillGrid; the export button is a no-op while it is
    ''' zero.
    ''' </summary>
    Dim lRows As Long = 0
    ''' <summary>
    ''' Cells written for the last row. Skipped pairs still advance the counter, so this equals the
    ''' table's column count, for example 3 + 2 + 1 + 2 = 8 with both an alignment and a surface.
    ''' </summary>
    Dim iCols As Integer = 0
    ''' <summary>
    ''' The three names are kept for DrawTable's title and are empty when the selection did not
    ''' resolve.
    ''' </summary>
    Dim oPGName As String = ""
    Dim oSurfName As String = ""
    Dim oAliName As String = ""

    Private Sub frmPointAndSurfaceElevation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
        comboPointGroups.Items.Clear()
        comboSurf.Items.Clear()
        Civil3DApp.fListPointGroupsCombo(comboPointGroups)
        Civil3DApp.fFillSurfacesCombo(comboSurf, CType(-1, Autodesk.Civil.SurfaceType))
        Civil3DApp.fAlignmentComboList(ComboAlign)
        fillGrid()

        bLoaded = True

    End Sub


    ''' <summary>
    ''' Rebuilds dTable from the current combo selections and rebinds DataGridView1 to it. Errors
    ''' from the point group, surface or alignment lookup leave the grid with its previous contents.
    ''' </summary>
    Private Sub fillGrid()

        ' if don't find cogo pt the set elev = -999.99
        If comboPointGroups.Text = "" Then Exit Sub

        Try
            ' -999.0 marks a value that could not be computed, and rows leave such cells blank.
            Dim oStation As Double = -999.0
            Dim oOffset As Double = -999.0
            Dim oElev As Double = -999.0
            Dim oTrans As Transaction = Nothing
            Dim isTopTrans As Boolean = False
            acd.GetTransaction(oTrans, isTopTrans) 'Start the transaction
            ' The transaction is disposed only when it is the top transaction; a Using on Nothing
            ' disposes nothing.
            Using If(isTopTrans, oTrans, Nothing)
                Dim oPointsGroup As PointGroup = Civil3DApp.ReadPointsGroup(comboPointGroups.Text, OpenMode.ForRead)
                Dim oAlign As Autodesk.Civil.DatabaseServices.Alignment = Civil3DApp.fReadAlignment(Me.ComboAlign.Text, OpenMode.ForRead)
                Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = Civil3DApp.fOpenSurface(comboSurf.Text, OpenMode.ForRead)
                oPGName = If(oPointsGroup Is Nothing, "", oPointsGroup.Name)
                oSurfName = If(oSurf Is Nothing, "", oSurf.Name)
                oAliName = If(oAlign Is Nothing, "", oAlign.Name)
                ' Station and Offset columns exist only with an alignment, and Surface Elev. and
                ' Difference only with a surface. Number, Station and Difference are typed so they
                ' sort numerically, while columns added by name alone hold strings.
                dTable = New System.Data.DataTable
                ' Counted afresh, so an empty group leaves nothing to export.
                lRows = 0
                Dim oTypeInt32 = Type.GetType("System.Int32")
                Dim oColumn As New DataColumn("Number", oTypeInt32)
                dTable.Columns.Add(oColumn)
                dTable.Columns.Add("X")
                dTable.Columns.Add("Y")
                If Not oAlign Is Nothing Then
                    Dim oTypeD = Type.GetType("System.Double")
                    oColumn = New DataColumn("Station", oTypeD)
                    dTable.Columns.Add(oColumn)
                    dTable.Columns.Add("Offset")
                End If
                dTable.Columns.Add("Point Elev.")
                If Not oSurf Is Nothing Then
                    dTable.Columns.Add("Surface Elev.")
                    Dim oTypeD = Type.GetType("System.Double")
                    oColumn = New DataColumn("Difference", oTypeD)
                    dTable.Columns.Add(oColumn)
                End If

                If Not oPointsGroup Is Nothing Then
                    Dim oPointList As UInt32() = oPointsGroup.GetPointNumbers
                    Dim oDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                    For Each i As UInt32 In oPointList
                        Try
                            Dim oPointItem As ObjectId = oDoc.CogoPoints.GetPointByPointNumber(i)
                            Dim oCPoint As CogoPoint = oTrans.GetObject(oPointItem, OpenMode.ForRead)
                            ' Reset for every point so a value from the previous point cannot
                            ' carry over.
                            oElev = -999.0
                            If Not oSurf Is Nothing Then
                                Try
                                    ' A point outside the surface throws, and either catch leaves
                                    ' the sentinel in place.
                                    oElev = oSurf.FindElevationAtXY(oCPoint.Location.X, oCPoint.Location.Y)
                                Catch ex As Autodesk.Civil.CivilException
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    oElev = -999.0
                                End Try
                            End If

                            oOffset = -999.0
                            oStation = -999.0
                            If Not oAlign Is Nothing Then
                                Try
                                    ' Station and offset come back through the ByRef arguments,
                                    ' using a 0.01 tolerance.
                                    oAlign.StationOffset(oCPoint.Easting, oCPoint.Northing, 0.01, oStation, oOffset)
                                Catch ex As Autodesk.Civil.CivilException
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    oOffset = -999.0
                                    oStation = -999.0
                                End Try
                            End If
                            Dim row As DataRow = dTable.NewRow
                            ' cols tracks the target column. When a pair is unavailable it skips
                            ' by 2, so later values still land under their own headers; for
                            ' example, a missing station moves Point Elev. from column 3 to column
                            ' 5.
                            Dim cols = 0
                            row(cols) = oCPoint.PointNumber : cols = cols + 1
                            row(cols) = oCPoint.Easting.ToString("0.00") : cols = cols + 1
                            row(cols) = oCPoint.Northing.ToString("0.00") : cols = cols + 1
                            If Not oAlign Is Nothing Then
                                If oOffset <> -999.0 Then
                                    row(cols) = oStation.ToString("0.00") : cols = cols + 1
                                    row(cols) = oOffset.ToString("0.00") : cols = cols + 1
                                Else
                                    cols = cols + 2
                                End If
                            End If
                            row(cols) = oCPoint.Elevation.ToString("0.00") : cols = cols + 1
                            If Not oSurf Is Nothing Then
                                If oElev <> -999.0 Then
                                    row(cols) = oElev.ToString("0.00") : cols = cols + 1
                                    ' Point minus surface, so a point at 101.25 over a surface at
                                    ' 100.00 gives 1.250, and a positive value means the point
                                    ' lies above the surface.
                                    row(cols) = (oCPoint.Elevation - oElev).ToString("0.000") : cols = cols + 1
                                Else
                                    cols = cols + 2
                                End If
                            End If

                            dTable.Rows.Add(row)
                            lRows += 1
                            iCols = cols

                        Catch ex As Autodesk.Civil.CivilException
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        End Try

                    Next
                End If
                If isTopTrans Then
                    ' Nothing is written here, so aborting the top transaction is enough to end
                    ' it.
                    oTrans.Abort()
                End If
            End Using
            ' Clearing the binding first makes the grid regenerate its columns for the new layout.
            Me.DataGridView1.DataSource = Nothing
            Me.DataGridView1.Refresh()
            Me.DataGridView1.DataSource = dTable
            Me.DataGridView1.Visible = True
        Catch ex As System.ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub


    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        If bLoaded Then
            fillGrid()
        End If
    End Sub

    ''' <summary>
    ''' All selection handlers and the refresh button rebuild only after Load has finished.
    ''' </summary>
    Private Sub comboPointGroups_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles comboPointGroups.SelectedIndexChanged
        If bLoaded Then
            fillGrid()
        End If
    End Sub

    Private Sub comboSurf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSurf.SelectedIndexChanged
        If bLoaded Then
            fillGrid()
        End If
    End Sub

    Private Sub ComboAlign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboAlign.SelectedIndexChanged
        If bLoaded Then
            fillGrid()
        End If
    End Sub

    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Only exports when the last rebuild produced at least one row.
        If lRows > 0 Then
            Export2CSV()
        End If

    End Sub

    ''' <summary>
    ''' Writes the dTable captions as a header, then each grid row in the grid's displayed order, so
    ''' any user sorting carries into the file. Every line ends with a trailing comma. The form
    ''' closes afterwards, even if the dialog was cancelled.
    ''' </summary>
    Private Sub Export2CSV()
        Dim myStream As System.IO.StreamWriter

        Dim saveFileDialog1 As New SaveFileDialog

        saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|TXT files (*.txt)|*.txt|All files (*.*)|*.*"
        saveFileDialog1.InitialDirectory = acd.Path

        Dim dataSelected As DataGridViewColumn = DataGridView1.SortedColumn


        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            myStream = New System.IO.StreamWriter(saveFileDialog1.OpenFile())

            ' First we will write the headers.
            Dim sLine As String = ""
            For Each oCol As DataColumn In dTable.Columns
                sLine = sLine & oCol.Caption.ToString & ","
            Next
            myStream.WriteLine(sLine)
            For Each oRow As DataGridViewRow In DataGridView1.Rows
                sLine = ""
                ' iCols cells per row, matching the header column count.
                For index = 0 To iCols - 1
                    sLine = sLine & oRow.Cells(index).Value.ToString & ","
                Next

                myStream.WriteLine(sLine)
            Next

            myStream.Close()
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides the form while the user picks the insertion point and shows it again only if the pick
    ''' is cancelled, so the form stays hidden once the table is drawn.
    ''' </summary>
    Private Sub DrawTable()

        Me.Hide()

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        Dim varPrPtOpt As New PromptPointOptions(vbCr & vbLf & "Point Table Insertion Point :")
        Dim varPrPtRes As PromptPointResult = acEd.GetPoint(varPrPtOpt)
        If varPrPtRes.Status <> PromptStatus.OK Then
            Me.Show()
            Exit Sub
        End If

        ' Each non-empty name from the last rebuild adds one line to the title, so a group and a
        ' surface without an alignment give three lines.
        Dim sTitle As String = "Point report"

        If Not oPGName = "" Then
            sTitle = sTitle & vbCrLf & "Point Group: " & oPGName
        End If

        If Not oSurfName = "" Then
            sTitle = sTitle & vbCrLf & "Surface: " & oSurfName
        End If

        If Not oAliName = "" Then
            sTitle = sTitle & vbCrLf & "Alignment: " & oAliName
        End If

        ' The table is built from the grid as displayed and scaled by Civil3DApp.g_Scale.
        AcadUtilsFunctions.CreateAcadTableByDataGridView(DataGridView1, varPrPtRes.Value, CDbl(Civil3DApp.g_Scale), sTitle)


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        DrawTable()
    End Sub
End Class
