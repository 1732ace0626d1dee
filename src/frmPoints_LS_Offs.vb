' Lists a chosen point group's points by their station and offset along a chosen alignment, shows
' them in a grid and writes them to a text, CSV or reg file. The Load handler fills both combo
' boxes. The Calculate button finds each point's station and offset and stores a sort entry for it
' in the shared al list. It sorts that list and fills ListView1 from it. Export walks the same al
' list, so it needs a Calculate run first, and cmdExport stays disabled until that run has
' produced at least one entry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class frmPoints_LS_Offs
    ''' <summary>
    ''' Fills the alignment and point group combos and hides the unused-points list and its label,
    ''' which Calculate shows only when some points could not be placed.
    ''' </summary>
    Private Sub frmPoints_LS_Offs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon

        comboPointGroups.Items.Clear()
        ComboAlignment.Items.Clear()
        ListViewUnused.Visible = False
        lblUnused.Visible = False

        ComboAlignment.Items.Clear()
        Civil3DApp.fAlignmentComboList(ComboAlignment)


        comboPointGroups.Items.Clear()
        Civil3DApp.fListPointGroupsCombo(comboPointGroups)

    End Sub
    ''' <summary>
    ''' Sorted SortByLSOffs entries shared by Calculate and Export. Each Calculate run replaces the
    ''' list, so Export writes the points of the last run, in that run's order.
    ''' </summary>
    Dim al As ArrayList
    '''''CALCULATE
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Get the Point Group
        cmdExport.Enabled = False
        ' Both selections are needed before anything is read. An empty combo text stops the run,
        ' and Export stays disabled.
        If comboPointGroups.Text = "" Then
            MsgBox("Select Point Group first", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If ComboAlignment.Text = "" Then
            MsgBox("Select Alignment first", MsgBoxStyle.Critical)
            Exit Sub
        End If
        'start transaction
        Dim tr As Transaction = Nothing
        Dim newTrans As Boolean = False
        ' GetTransaction either supplies an open transaction or starts a new one. newTrans says
        ' which, and the Using disposes tr only when this method started it.
        acd.GetTransaction(tr, newTrans)

        Using If(newTrans, tr, Nothing)
            Dim alignment As Alignment = Nothing

            'read the selected alignment
            alignment = Civil3DApp.fReadAlignment(ComboAlignment.Text, OpenMode.ForRead)
            If alignment IsNot Nothing Then
                'read the selected point group
                Dim pointgroup As PointGroup

                pointgroup = Civil3DApp.ReadPointsGroup(comboPointGroups.Text, OpenMode.ForRead)
                If pointgroup IsNot Nothing Then

                    ' The group supplies only point numbers. Each number is turned back into an
                    ' ObjectId through the document's CogoPoints collection.
                    Dim numberAr() As UInteger = pointgroup.GetPointNumbers
                    Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument
                    doc = CivilApplication.ActiveDocument

                    Dim sortingList As SortByLSOffs
                    ''sort points :
                    al = New ArrayList

                    ListViewUnused.Items.Clear()
                    ' The first pass only sorts. Each point that the alignment can place gets an
                    ' entry keyed by its station and offset, and every other point number goes to
                    ' ListViewUnused.
                    For Each num As UInteger In numberAr
                        Dim id As ObjectId
                        id = doc.CogoPoints.GetPointByPointNumber(num)
                        Dim point As CogoPoint
                        point = tr.GetObject(id, OpenMode.ForRead)

                        If point Is Nothing = False Then
                            Dim StationP As Double
                            Dim OffsetP As Double

                            Err.Clear()
                            StationP = -999
                            OffsetP = -999
                            Try
                                ' A point the alignment cannot place throws here and is added to the
                                ' unused list.
                                alignment.StationOffset(point.Location.X, point.Location.Y, 0.01, StationP, OffsetP)
                                sortingList = New SortByLSOffs
                                ' The sort key is a string built by fpstring from station and
                                ' offset. The later al.Sort depends on the ordering that
                                ' SortByLSOffs defines for this key.
                                sortingList.LSOffs = fpstring(20, "0.0000", StationP, OffsetP)
                                sortingList.ID = point.PointNumber

                                al.Add(sortingList)

                            Catch ex1 As CivilException
                                ' A point that throws either CivilException or an AutoCAD runtime
                                ' exception is listed by number and gets no sort entry, so it
                                ' never reaches the grid or the export.
                                ListViewUnused.Items.Add(point.PointNumber.ToString)
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                StationP = -999
                                OffsetP = -999
                                ListViewUnused.Items.Add(point.PointNumber.ToString)
                            End Try
                        End If
                    Next
                    '' sorted report
                    al.Sort()

                    ' Columns are cleared before they are added, so repeated runs do not stack
                    ' duplicate columns.
                    ListView1.Columns.Clear()
                    ListView1.Items.Clear()
                    ListView1.View = View.Details
                    ListView1.Columns.Add("No", 50, HorizontalAlignment.Right)
                    ListView1.Columns.Add("Easting", 80, HorizontalAlignment.Right)
                    ListView1.Columns.Add("Northing", 80, HorizontalAlignment.Right)
                    ListView1.Columns.Add("Elevation", 80, HorizontalAlignment.Right)
                    ListView1.Columns.Add("Station", 50, HorizontalAlignment.Right)
                    ListView1.Columns.Add("Offset", 50, HorizontalAlignment.Right)


                    Dim precsision As String = txtPrecision.Text
                    ' An empty precision box falls back to "0.00". For example, an easting of
                    ' 1234.5678 then shows as 1234.57.
                    If precsision = "" Then precsision = "0.00"
                    If al.Count > 0 Then
                        ' The second pass reads each point again by number, in sorted order. It
                        ' recomputes station and offset from Easting and Northing for display. A
                        ' point that throws here is skipped silently.
                        For Each sorting As SortByLSOffs In al
                            Dim id As ObjectId
                            id = doc.CogoPoints.GetPointByPointNumber(sorting.ID)
                            Dim point As CogoPoint
                            point = tr.GetObject(id, OpenMode.ForRead)

                            Dim StationP As Double
                            Dim OffsetP As Double

                            StationP = 0
                            OffsetP = 0
                            Try
                                alignment.StationOffset(point.Easting, point.Northing, StationP, OffsetP)
                                ''write line to the listview
                                Dim itm As ListViewItem
                                itm = ListView1.Items.Add(point.PointNumber.ToString)
                                itm.SubItems.Add(point.Easting.ToString(precsision))
                                itm.SubItems.Add(point.Northing.ToString(precsision))
                                itm.SubItems.Add(point.Elevation.ToString(precsision))
                                itm.SubItems.Add(StationP.ToString(precsision))
                                itm.SubItems.Add(OffsetP.ToString(precsision))


                            Catch ex1 As CivilException
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        Next
                        ' Export is enabled only when at least one point was sorted. With an empty
                        ' al list the button stays off.
                        cmdExport.Enabled = True
                    End If

                    If ListViewUnused.Items.Count > 0 Then
                        ListViewUnused.Visible = True
                        ListViewUnused.View = View.List
                        lblUnused.Visible = True
                    End If
                End If
            End If

            ' Only reads are done, so a transaction started here is aborted instead of committed.
            ' A transaction supplied by the caller is left open.
            If newTrans Then tr.Abort()
        End Using

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''''EXPORT REPORT
    Private Sub cmdExport_Click(sender As Object, e As EventArgs) Handles cmdExport.Click
        Dim line As String

        Dim StationP As Double
        Dim OffsetP As Double

        ' Uses the same precision default as Calculate. In CSV output it affects only easting,
        ' northing and elevation.
        Dim precsision As String = txtPrecision.Text
        If precsision = "" Then precsision = "0.00"


        Dim m_Dialog As New SaveFileDialog()
        ' The reg checkbox decides both the file filter here and the line layout written below.
        If chkRegFormat.Checked Then
            m_Dialog.Filter = "Reg Points file (*.reg)|*.reg"
        Else
            m_Dialog.Filter = "TXT files (*.txt)|*.txt|CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        End If
        m_Dialog.InitialDirectory = acd.Path

        If m_Dialog.ShowDialog() = DialogResult.OK Then
            ' The file is opened through the dialog before the transaction starts, and the Using
            ' closes the writer even if a later step throws.
            Using streamWriter As New System.IO.StreamWriter(m_Dialog.OpenFile())

                Dim tr As Transaction = Nothing
                Dim newTrans As Boolean = False
                acd.GetTransaction(tr, newTrans)

                Using If(newTrans, tr, Nothing)
                    Dim alignment As Alignment = Nothing

                    'read the selected alignment
                    alignment = Civil3DApp.fReadAlignment(ComboAlignment.Text, OpenMode.ForRead)
                    If alignment IsNot Nothing Then

                        Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument
                        doc = CivilApplication.ActiveDocument

                        ' Walks al from the last Calculate in its sorted order, looking each point
                        ' up again by number.
                        For Each sorting As SortByLSOffs In al
                            StationP = 0
                            OffsetP = 0
                            Dim id As ObjectId
                            id = doc.CogoPoints.GetPointByPointNumber(sorting.ID)

                            Dim point As CogoPoint
                            point = tr.GetObject(id, OpenMode.ForRead)

                            StationP = 0
                            OffsetP = 0
                            Try
                                alignment.StationOffset(point.Easting, point.Northing, StationP, OffsetP)

                                ' A CSV line is number, easting, northing and elevation at the
                                ' chosen precision, then station with two decimals and offset with
                                ' three. For example, station 125.456 and offset -3.21 give
                                ' "125.46,-3.210".
                                If chkRegFormat.Checked = False Then
                                    line = ""
                                    line = line + point.PointNumber.ToString & _
                                        "," + point.Easting.ToString(precsision) + _
                                        "," + point.Northing.ToString(precsision) + _
                                        "," + point.Elevation.ToString(precsision) + _
                                        "," + StationP.ToString("0.00") + _
                                        "," + OffsetP.ToString("0.000")
                                    streamWriter.WriteLine(line)

                                Else
                                    ' A reg line is two spaces, the fpstring rendering of the
                                    ' point number, two spaces, then one fpstring call over the
                                    ' coordinates, an empty field, station and offset at the
                                    ' chosen precision.
                                    line = "  " + fpstring(6, "0", point.PointNumber) + "  " + fpstring(10, precsision, point.Easting, point.Northing, point.Elevation, "", StationP, OffsetP)
                                    streamWriter.WriteLine(line)
                                End If

                            Catch ex1 As CivilException
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        Next
                    End If
                    ' Only reads are done, so a transaction started here is aborted and a supplied
                    ' one is left open.
                    If newTrans Then tr.Abort()
                End Using
                streamWriter.Close()
            End Using
        End If
        ' The form closes after the export handler runs, whether the save dialog was confirmed or
        ' cancelled.
        Close()
    End Sub
End Class
