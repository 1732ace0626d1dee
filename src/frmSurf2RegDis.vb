' Exports a Civil 3D TIN surface, chosen from a dialog, to text files: vertices go to a REG file,
' and breaklines and/or unique triangle edges go to a DIS file. On load, the form fills the
' surface and precision combos and suggests file names built from the drawing name and the surface
' name. cmdOK_Click calls up to three export functions in a fixed order: REG, then breaklines,
' then edges. The edge export appends to the DIS file when breaklines were written to it first.
' Each exporter reopens the surface by name through Civil3DApp.fOpenSurface and returns how many
' items it wrote.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry    'for Vector3d & points
Imports Autodesk.Civil.Settings
Imports Autodesk.Civil
Imports Autodesk.AutoCAD
Friend Class frmSurf2RegDis
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set only at the end of frmSurf2RegDis_Load, so the checkbox and combo handlers do nothing
	''' while Load is setting initial checked states and selections.
	''' </summary>
	Dim bLoaded As Boolean
	
	Private Sub Command1_Click()
		
	End Sub
	
	Private Sub chkBRK_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBRK.CheckStateChanged
		If bLoaded = False Then Exit Sub
		' The DIS file name box is needed whenever either DIS export (breaklines or edges) is
		' ticked, so it hides only when both are cleared.
		If chkDIS.CheckState <> System.Windows.Forms.CheckState.Checked And chkBRK.CheckState <> System.Windows.Forms.CheckState.Checked Then
			txtDIS.Visible = False
		Else
			txtDIS.Visible = True
		End If
	End Sub
	
	Private Sub chkDIS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDIS.CheckStateChanged
		If bLoaded = False Then Exit Sub
		If chkDIS.CheckState <> System.Windows.Forms.CheckState.Checked And chkBRK.CheckState <> System.Windows.Forms.CheckState.Checked Then
			txtDIS.Visible = False
		Else
			txtDIS.Visible = True
		End If
	End Sub
	
	Private Sub chkREG_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkREG.CheckStateChanged
		If bLoaded = False Then Exit Sub
		If chkREG.CheckState <> System.Windows.Forms.CheckState.Checked Then
			txtREG.Visible = False
		Else
			txtREG.Visible = True
		End If
	End Sub
	
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Any runtime error makes execution continue with the next statement, so a failed export
		' still reaches the summary message and closes the form.
		On Error Resume Next
		
		Dim sSurfName As String
		Dim sDisFileName As String
		Dim sRegFileName As String
		Dim sRes As String
		Dim iTriangles As Integer
		Dim iBreakLines As Integer
		Dim iPoints As Integer
		
		Dim sXYPrec, sZprec As String
		
		sSurfName = comboSurf.Text
		' An empty surface name means there is nothing to export; the form stays open.
		If sSurfName = "" Then
			Exit Sub
		End If
		
		iTriangles = 0
		iBreakLines = 0
		
		sRes = ""
		
		If chkREG.Checked = True Then
			sRegFileName = txtFolder.Text & "\" & txtREG.Text
			sXYPrec = comboXYPrec.Text
			sZprec = ComboZprec.Text
			iPoints = SurfREGFile(sSurfName, sRegFileName, sXYPrec, sZprec)
			sRes = sRes & iPoints.ToString & " points exported to REG file"
		End If
		
		If chkBRK.Checked = True Then
			sDisFileName = txtFolder.Text & "\" & txtDIS.Text
			' iTriangles is still zero at this point, so the breakline export always starts the
			' DIS file fresh.
			Dim bAppend As Boolean = False
			If iTriangles > 0 Then bAppend = True
			sZprec = comboXYPrec.Text
			sXYPrec = ComboZprec.Text
			iBreakLines = SurfBreakLines2DisFile(sSurfName, sDisFileName, sZprec, sXYPrec, bAppend)
			sRes = sRes & vbCrLf & iBreakLines.ToString & " Breaklines exported to DIS file"
			sRes = sRes & vbCrLf
		End If
		
		If chkDIS.Checked = True Then
			sDisFileName = txtFolder.Text & "\" & txtDIS.Text
			Dim bAppend As Boolean = False
			' When breaklines were written first, the edges are appended after them in the same
			' DIS file instead of overwriting it.
			If iBreakLines > 0 Then bAppend = True
			sXYPrec = comboXYPrec.Text
			sZprec = ComboZprec.Text
			iTriangles = SurfTriang2DisFile(sSurfName, sDisFileName, sXYPrec, sZprec, bAppend)
			sRes = sRes & vbCrLf & iTriangles.ToString & " Edges exported to DIS file"
			sRes = sRes & vbCrLf
		End If
		
		MsgBox(sRes, MsgBoxStyle.OkOnly, "Export Civil3D Surface to REG and DIS files")
		Me.Close()
	End Sub


    Private Sub comboSurf_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comboSurf.SelectedIndexChanged
        If bLoaded = False Then Exit Sub
        ' The suggested names are rebuilt on every selection, which discards any name the user
        ' typed for the previous surface.
        If comboSurf.Text <> "" Then
            txtREG.Text = NoDwg(acd.DGWName) & "_" & comboSurf.Text & ".reg"
            txtDIS.Text = NoDwg(acd.DGWName) & "_" & comboSurf.Text & ".dis"
            Try
                Dim civsurf As TinSurface
                civsurf = Civil3DApp.fOpenSurface(comboSurf.Text, OpenMode.ForRead)
                Dim ibrcount As Integer
                ibrcount = civsurf.BreaklinesDefinition.Count
                ' The breakline checkbox is only enabled or disabled here; its checked state is
                ' left as it was.
                If ibrcount > 0 Then
                    chkBRK.Enabled = True
                Else
                    chkBRK.Enabled = False
                End If
            Catch ex4 As Autodesk.Civil.CivilException
            Catch ex3 As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub


    Private Sub frmSurf2RegDis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Icon = My.Resources.LorriTo_Icon
        comboXYPrec.Items.Clear()
        ComboZprec.Items.Clear()
        comboXYPrec.Items.Add("0.00")
        comboXYPrec.Items.Add("0.000")
        comboXYPrec.SelectedIndex = 0
        ComboZprec.Items.Add("0.00")
        ComboZprec.Items.Add("0.000")
        ComboZprec.SelectedIndex = 0
        comboSurf.Items.Clear()
        ' Only TIN surfaces are listed, because the exporters below all open the surface as a
        ' TinSurface.
        Civil3DApp.fFillSurfacesCombo(comboSurf,SurfaceType.Tin)
        If comboSurf.Text <> "" Then
                txtREG.Text = NoDwg(acd.DGWName) & "_" & comboSurf.Text & ".reg"
                txtDIS.Text = NoDwg(acd.DGWName) & "_" & comboSurf.Text & ".dis"
        Else
            ' With no TIN surface in the drawing there is nothing to export, so OK stays disabled.
            cmdOK.Enabled = False
        End If
        If comboSurf.Text <> "" Then
            Try
                Dim civsurf As TinSurface
                civsurf = Civil3DApp.fOpenSurface(comboSurf.Text, OpenMode.ForRead)
                Dim ibrcount As Integer
                ibrcount = civsurf.BreaklinesDefinition.Count
                ' The default DIS content is chosen per surface: breaklines when the surface
                ' defines any, otherwise triangle edges.
                If ibrcount > 0 Then
                    chkBRK.Checked = True
                    chkDIS.Checked = False
                Else
                    chkBRK.Checked = False
                    chkDIS.Checked = True
                End If
            Catch ex4 As Autodesk.Civil.CivilException
            Catch ex3 As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
        txtFolder.Text = acd.Path
        ToolTip1.SetToolTip(txtFolder, "Working (drawing) folder is: " & acd.Path)
        bLoaded = True
    End Sub
	''' <summary>
	''' Cuts the name at the first ".DWG" found in any letter case. "Site.dwg" gives InStr 5, so
	''' shPos 4 and "Site". With no match, shPos is -1; with the match at position 1, shPos is 0. In
	''' both cases the name is returned unchanged.
	''' </summary>
	Private Function NoDwg (ByRef sName As String)As String
		Dim sResult As String = sName
		Dim shPos As Short = InStr(1,UCase(sName), ".DWG") - 1
		If shPos > 0 Then sResult = Mid(sName, 1, shPos)
		NoDwg = sResult
	End Function

    ''' <summary>
    ''' Writes one line per surface vertex, numbered from 1, and returns the number of lines
    ''' written. Civil and AutoCAD exceptions are swallowed, so the count written so far is
    ''' returned. Other exceptions, such as a failure to create the file, reach the caller.
    ''' </summary>
    Public Function SurfREGFile(ByRef sName As String, ByRef sFileName As String, ByRef sXYPrec As String, ByRef sZPrec As String) As Integer
        Dim i As Integer = 0
        Dim pvalue As Point3d
        Dim writeFile As System.IO.StreamWriter = Nothing
        Try
            ' Created without an append flag, so an existing REG file is overwritten.
            writeFile = New System.IO.StreamWriter(sFileName)
            Dim civsurf As TinSurface
            civsurf = Civil3DApp.fOpenSurface(sName, OpenMode.ForRead)
            Dim civverts As TinSurfaceVertexCollection
            civverts = civsurf.Vertices
            For j As Integer = 0 To civverts.Count - 1
                i += 1
                Dim sline As String
                Dim vert As TinSurfaceVertex
                vert = civverts(j)
                pvalue = vert.Location
                ' The running number uses format "0" and width 6. X and Y share the XY precision,
                ' and Z uses its own precision.
                sline = "  " & fpstring(6, "0", New Object() {i}) & "  " & fpstring(10, sXYPrec, New Object() {pvalue.X, pvalue.Y}) & fpstring(10, sZPrec, New Object() {pvalue.Z})
                writeFile.WriteLine(sline)
            Next
            writeFile.Close()
        Catch ex4 As Autodesk.Civil.CivilException
        Catch ex3 As Autodesk.AutoCAD.Runtime.Exception
        Finally
            ' Closes the file when an exception skipped the Close above; closing a StreamWriter a
            ' second time has no effect.
            If writeFile IsNot Nothing Then writeFile.Close()
        End Try
        Return i
    End Function
	
	''' <summary>
	''' Writes each distinct triangle edge once, as two lines for its two end vertices. Both lines
	''' carry the same label, which runs 1 to 99 and then wraps back to 1. Returns the number of
	''' edges written.
	''' </summary>
	Public Function SurfTriang2DisFile(ByRef sName As String, ByRef sFileName As String, ByRef sXYPrec As String, ByRef sZPrec As String, Optional bappend As Boolean = False) As Integer
		Dim writeFile As System.IO.StreamWriter = Nothing
		' Holds the indices of edges already written. Adjacent triangles share an edge, and this
		' list stops that edge from being written twice.
		Dim iDone As New List(Of Integer)
        Dim iWriteCount As Integer = 0
		
		Try
			writeFile = New System.IO.StreamWriter (sFileName, bappend)
            Dim civsurf As TinSurface = Civil3DApp.fOpenSurface(sName, OpenMode.ForRead)
            ' The edge's non-public Index property is read by reflection to give each edge an
            ' identity that is the same whichever triangle it is reached from.
            Dim piEdgeIndex As System.Reflection.PropertyInfo = GetType(TinSurfaceEdge).GetProperty("Index", _
              Reflection.BindingFlags.Instance Or _
              Reflection.BindingFlags.NonPublic)


            Dim civTriangles = civsurf.GetTriangles(False)
            Dim j As Integer = 1
            For Each civTriangle As TinSurfaceTriangle In civTriangles
                Dim iEdgeIndex As Integer
                Dim sline1, sline2 As String
                iEdgeIndex = CInt(piEdgeIndex.GetValue(civTriangle.Edge1, Nothing))
                ' Edge1, Edge2 and Edge3 are handled by the same steps; only the first visit to an
                ' edge index writes anything.
                If iDone.IndexOf(iEdgeIndex) < 0 Then
                    iDone.Add(iEdgeIndex)
                    Dim pval1, pval2 As Point3d
                    pval1 = civTriangle.Edge1.Vertex1.Location
                    pval2 = civTriangle.Edge1.Vertex2.Location
                    sline1 = Space(10) & fpstring(10, sXYPrec, New Object() {pval1.X, pval1.Y}) & fpstring(10, sZPrec, New Object() {pval1.Z}) & fpstring(3, "0", New Object() {j})
                    sline2 = Space(10) & fpstring(10, sXYPrec, New Object() {pval2.X, pval2.Y}) & fpstring(10, sZPrec, New Object() {pval2.Z}) & fpstring(3, "0", New Object() {j})
                    writeFile.WriteLine(sline1)
                    writeFile.WriteLine(sline2)
                    j += 1
                    ' After label 99, j becomes 100 and is reset to 1, so labels always stay
                    ' within 1 to 99.
                    If j >= 100 Then j = 1
                    iWriteCount += 1
                End If
                iEdgeIndex = CInt(piEdgeIndex.GetValue(civTriangle.Edge2, Nothing))
                If iDone.IndexOf(iEdgeIndex) < 0 Then
                    iDone.Add(iEdgeIndex)
                    Dim pval1, pval2 As Point3d
                    pval1 = civTriangle.Edge2.Vertex1.Location
                    pval2 = civTriangle.Edge2.Vertex2.Location
                    sline1 = Space(10) & fpstring(10, sXYPrec, New Object() {pval1.X, pval1.Y}) & fpstring(10, sZPrec, New Object() {pval1.Z}) & fpstring(3, "0", New Object() {j})
                    sline2 = Space(10) & fpstring(10, sXYPrec, New Object() {pval2.X, pval2.Y}) & fpstring(10, sZPrec, New Object() {pval2.Z}) & fpstring(3, "0", New Object() {j})
                    writeFile.WriteLine(sline1)
                    writeFile.WriteLine(sline2)
                    j += 1
                    If j >= 100 Then j = 1
                    iWriteCount += 1
                End If
                iEdgeIndex = CInt(piEdgeIndex.GetValue(civTriangle.Edge3, Nothing))
                If iDone.IndexOf(iEdgeIndex) < 0 Then
                    iDone.Add(iEdgeIndex)
                    Dim pval1, pval2 As Point3d
                    pval1 = civTriangle.Edge3.Vertex1.Location
                    pval2 = civTriangle.Edge3.Vertex2.Location
                    sline1 = Space(10) & fpstring(10, sXYPrec, New Object() {pval1.X, pval1.Y}) & fpstring(10, sZPrec, New Object() {pval1.Z}) & fpstring(3, "0", New Object() {j})
                    sline2 = Space(10) & fpstring(10, sXYPrec, New Object() {pval2.X, pval2.Y}) & fpstring(10, sZPrec, New Object() {pval2.Z}) & fpstring(3, "0", New Object() {j})
                    writeFile.WriteLine(sline1)
                    writeFile.WriteLine(sline2)
                    j += 1
                    If j >= 100 Then j = 1
                    iWriteCount += 1
                End If
            Next
			writeFile.Close()
		Catch ex4 As Autodesk.Civil.CivilException
		Catch ex3 As Autodesk.AutoCAD.Runtime.Exception
		Finally
			If writeFile IsNot Nothing Then writeFile.Close()
		End Try
		Return iWriteCount
	End Function

    ''' <summary>
    ''' Writes every vertex of every breakline, one line each. All vertices of one breakline carry
    ''' the same label, which runs 1 to 99 and then wraps. Returns the number of breaklines written,
    ''' not vertices.
    ''' </summary>
    Public Function SurfBreakLines2DisFile(ByRef sName As String, ByRef sFileName As String, ByRef sXYPrec As String, ByRef sZPrec As String, Optional ByVal bappend As Boolean = False) As Integer
        Dim iCount As Integer = 0
		Dim i As Integer = 1
		Dim writeFile As System.IO.StreamWriter = Nothing
		Try
			Dim civsurf As TinSurface = Nothing
			civsurf = Civil3DApp.fOpenSurface(sName, OpenMode.ForRead)
            ' This returns before the StreamWriter is created, so a surface without breaklines
            ' leaves any existing DIS file untouched.
            If civsurf.BreaklinesDefinition.Count = 0 Then Return 0
			writeFile = New System.IO.StreamWriter(sFileName, bappend)
            For ilist As Integer = 0 To civsurf.BreaklinesDefinition.Count - 1
                ' Each breakline definition operation can hold several breaklines, so the outer
                ' loop runs over operations and the next loop over the breaklines in each one.
                Dim civBreaklines As SurfaceOperationAddBreakline = civsurf.BreaklinesDefinition.Item(ilist)
                For j As Integer = 0 To civBreaklines.Count - 1
                    Dim civbreak As SurfaceBreakline = civBreaklines.Item(j)
                    For k As Integer = 0 To civbreak.Vertices.Count - 1
                        Dim vert As Point3d = civbreak.Vertices.Item(k)
                        Dim sline As String
                        sline = Space(10) & fpstring(10, sXYPrec, New Object() {vert.X, vert.Y}) & fpstring(10, sZPrec, New Object() {vert.Z}) & fpstring(3, "0", New Object() {i})
                        writeFile.WriteLine(sline)
                    Next
                    ' The label and the count advance once per breakline, after all of its
                    ' vertices are written.
                    i += 1
                    If i >= 100 Then i = 1
                    iCount += 1
                Next
            Next
			writeFile.Close()
		Catch ex4 As Autodesk.Civil.CivilException
		Catch ex3 As Autodesk.AutoCAD.Runtime.Exception
		Finally
			If writeFile IsNot Nothing Then writeFile.Close()
		End Try
		Return iCount
	End Function
	
End Class
