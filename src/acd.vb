Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Drawing
''' <summary>
''' Kept in its own namespace, imported for the whole project, so that its Path does not hide
''' System.IO.Path in files that import System.IO.
''' Short ways to the active drawing: its editor, database and transactions, its folder and name,
''' zooming, and angle text in degrees.
''' </summary>
Module acd
    Public Function ed() As Editor
        Return Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    Public Function db() As Database
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function
    Public Function tm() As Autodesk.AutoCAD.ApplicationServices.TransactionManager
        Return db().TransactionManager
    End Function
    ''' <summary>
    ''' Joins the open transaction, or starts one; bStarted tells the caller that it started one
    ''' here and must commit it.
    ''' </summary>
    Public Sub GetTransaction(ByRef tr As Transaction, ByRef bStarted As Boolean)
        If tm().TopTransaction IsNot Nothing Then
            tr = tm().TopTransaction
            bStarted = False
        Else
            tr = tm().StartTransaction()
            bStarted = True
        End If
    End Sub
    ''' <summary>
    ''' The drawing's folder, or the current folder for a drawing not yet saved.
    ''' </summary>
    Public Function Path() As String
        Dim cFile As String = db().Filename
        If cFile = "" Then Return IO.Directory.GetCurrentDirectory()
        Return IO.Path.GetDirectoryName(cFile)
    End Function
    Public Function DGWName() As String
        Return IO.Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name)
    End Function
    ''' <summary>
    ''' Shows the window from pMin to pMax, or, when both are the origin, a view centred on
    ''' pCenter; dFactor scales the view's size.
    ''' </summary>
    Public Sub Zoom(ByVal pMin As Point3d, ByVal pMax As Point3d, ByVal pCenter As Point3d, ByVal dFactor As Double)
        Dim oView As ViewTableRecord = ed().GetCurrentView()
        Dim dRatio As Double = oView.Width / oView.Height
        If pMin.DistanceTo(Point3d.Origin) > 0 OrElse pMax.DistanceTo(Point3d.Origin) > 0 Then
            pCenter = New Point3d((pMin.X + pMax.X) / 2, (pMin.Y + pMax.Y) / 2, 0)
            Dim dWidth As Double = pMax.X - pMin.X
            Dim dHeight As Double = pMax.Y - pMin.Y
            If dWidth > dHeight * dRatio Then dHeight = dWidth / dRatio
            oView.Height = dHeight * dFactor
        Else
            oView.Height = oView.Height * dFactor
        End If
        oView.Width = oView.Height * dRatio
        oView.CenterPoint = New Point2d(pCenter.X, pCenter.Y)
        ed().SetCurrentView(oView)
    End Sub
    Public Sub ZoomC(ByVal pCenter As Point3d, ByVal dHeight As Double)
        Dim oView As ViewTableRecord = ed().GetCurrentView()
        Dim dRatio As Double = oView.Width / oView.Height
        oView.Height = dHeight
        oView.Width = dHeight * dRatio
        oView.CenterPoint = New Point2d(pCenter.X, pCenter.Y)
        ed().SetCurrentView(oView)
    End Sub
    ''' <summary>
    ''' Radians to degrees text with two decimals, and back.
    ''' </summary>
    Public Function AngleToString(ByVal dAngle As Double) As String
        Return Format(dAngle * 180 / Math.PI, "0.00")
    End Function
    Public Function StringToAngle(ByVal cAngle As String) As Double
        Return CDbl(cAngle) * Math.PI / 180
    End Function
End Module
End Namespace
