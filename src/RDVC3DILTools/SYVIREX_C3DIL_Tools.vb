' Registers a set of Civil 3D drawing commands. Each command hands its work to a modal dialog, a
' helper class, or a call on civil3DApp. The constructor builds one clPD5Dsec object and sets it
' up. Every command first calls its CheckSecurity with lSecNum and returns quietly when that
' answers False, unless DEB is nonzero, in which case the call is not made. Dialog commands place
' their form through SetFormPosition before showing it. The export command is the one multi-step
' flow: three dialogs run in order, and the selection and chosen items pass from each one to the
' next.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports adEx = Autodesk.AutoCAD.DatabaseServices
Imports ac = Autodesk.AutoCAD
Imports OAS = Autodesk.AutoCAD.ApplicationServices
Imports System.Collections.Generic

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil

'Replace Namespace's with your own name or Company name
Namespace RDVC3DILTools
''' <summary>
''' Implements IExtensionApplication so AutoCAD can load the assembly as an extension. The command
''' methods are instance methods, which is why the security object and debug flag live in instance
''' fields.
''' </summary>
Public Class SYVIREX_C3DIL_Tools
    Implements IExtensionApplication

    '''' for debuging/Only for programmers
    Public DEB As Integer = 0
    ''' <summary>
    ''' Assigned in the constructor and then given to osec.SecuritySeries there.
    ''' </summary>
    Dim sSecureSeries As String = ""
    ''' <summary>
    ''' One instance, created and configured in the constructor, is used by every command's
    ''' CheckSecurity call.
    ''' </summary>
    Dim osec As clPD5Dsec = Nothing
    ''' <summary>
    ''' Passed to every CheckSecurity call; the constructor assigns the same value again, so a
    ''' change has to be made in both places.
    ''' </summary>
    Dim lSecNum As Long = 2          'Autodesk Civil3D 2019
    ''' <summary>
    ''' Because the field is Shared, the scale accepted in SYVIREX_CrossSectionLabels becomes the
    ''' default at that command's next prompt.
    ''' </summary>
    Private Shared dSectionScale As Double

    ''' <summary>
    ''' Offsets a dialog 50 units right of and below the main window's corner. For example, a main
    ''' window at (100, 80) puts the form at (150, 130).
    ''' </summary>
    Public Sub SetFormPosition(ByRef value As Form)
        Dim relativeBorder As Double = 50.0
        ' DeviceIndependentLocation gives the window's top-left corner, despite the variable name.
        Dim curWinTopCenter As System.Windows.Point = Application.MainWindow.DeviceIndependentLocation
        Dim curWinSize As System.Windows.Size = Application.MainWindow.DeviceIndependentSize
        ' The Double sums are assigned to the integer Left and Top properties, so fractional
        ' positions are rounded.
        value.Left = curWinTopCenter.X + relativeBorder
        value.Top = curWinTopCenter.Y + relativeBorder
    End Sub
    ''' <summary>
    ''' No startup work is done here; all osec setup happens in the constructor instead.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
    End Sub

    ''' <summary>
    ''' Nothing is released on unload.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' Every osec setting is made here, so all of them are in place before any command calls
    ''' CheckSecurity. Commands show no message of their own when that check returns False.
    ''' </summary>
    Sub New()
        sSecureSeries = "CI"
        osec = New clPD5Dsec
        osec.SecuritySeries = sSecureSeries
        osec.NumShareDays = 30

        osec.DisplayMessages = True

        lSecNum = 2
        ' This runs on every construction, not only the first, so the default offered by
        ' SYVIREX_CrossSectionLabels goes back to 200 each time.
        dSectionScale = 200.0

    End Sub

    <CommandMethod("SYVIREX_MScale")>
    Public Sub MetricScale()
        ' A nonzero DEB jumps straight to lSK1 and leaves out the check. With DEB at zero, a False
        ' result ends the command before the Try is reached.
        If DEB <> 0 Then GoTo lSK1
        If Not osec.CheckSecurity(lSecNum) Then
            Exit Sub
        End If
lSK1:
        ' A CivilException is caught first and dropped with no message, while any other exception
        ' is shown. The order of the two Catch blocks decides this, since System.Exception would
        ' also match a CivilException.
        Try
            ' Fixed scale of 500. SYVIREX_MScale2 asks for the value instead.
            civil3DApp.MetricScale(500.0)
        Catch ex As CivilException
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_MScale2")>
    Public Sub MetricScale2()
        Dim dScale As PromptDoubleResult
        If DEB <> 0 Then GoTo lSK1
        If Not osec.CheckSecurity(lSecNum) Then
            Exit Sub
        End If
lSK1:
        Try
            ' vbCrLf starts the prompt on a fresh command-line line.
            dScale = Application.DocumentManager.MdiActiveDocument.Editor.GetDouble(vbCrLf & "Drawing scale :")
            ' Escape or any other non-OK status ends the command without changing the scale.
            If dScale.Status <> PromptStatus.OK Then Exit Sub
            ' Zero or negative input, for example -500, is turned away silently, so only a
            ' positive scale ever reaches MetricScale.
            If dScale.Value <= 0.0 Then Exit Sub
            civil3DApp.MetricScale(dScale.Value)
        Catch ex As CivilException
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_SurfFromdisReg")>
    Public Sub SurfFromdisReg()
        ' This uses the same DEB and lSK1 gate as MetricScale. The check sits outside the Try, so
        ' an exception thrown by CheckSecurity does not become a message box.
        If DEB <> 0 Then GoTo lSK1
        If Not osec.CheckSecurity(lSecNum) Then
            Exit Sub
        End If
lSK1:
        Try

            Dim frmSurfaceDISREG As New frmSurfaceFromDISREG
            SetFormPosition(frmSurfaceDISREG)
            ' ShowModalDialog blocks until the form closes, so all the command's real work is done
            ' by the dialog itself.
            Application.ShowModalDialog(1, frmSurfaceDISREG, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_ImportDisReg")>
    Public Sub ImportDisReg()
        ' Here the check is inside the Try, so an exception from CheckSecurity is reported by the
        ' message box like any other error.
        Try

            If DEB = 0 Then
                If Not osec.CheckSecurity(lSecNum) Then

                    Exit Sub
                End If
            End If

            Dim frmDisRegReader As New frmDisRegReader
            SetFormPosition(frmDisRegReader)
            Application.ShowModalDialog(1, frmDisRegReader, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ' SYVIREX_ExportDisReg
    <CommandMethod("SYVIREX_EXPORTREGDIS")>
    <CommandMethod("C3DILEXPORTREGDIS")>
    Public Sub C3DILEXPORTREGDIS()
        ' Runs the export as a chain of steps. The first dialog supplies a selection filter and
        ' the DIS and REG check boxes. The user then selects objects with that filter, and the
        ' second dialog chooses items from the selection. The third dialog receives both the
        ' selection and those items. Leaving at any step ends the command without showing the
        ' later dialogs.
        Dim sFilterString As String
        Dim olselset As ObjectId()
        Try
            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then
                    Exit Sub
                End If
            End If

            Dim frmDisRegExport1 As New frmDISREGEXPORT1
            SetFormPosition(frmDisRegExport1)
            Application.ShowModalDialog(1, frmDisRegExport1, 0)
            ' Cancelling the first dialog stops the command before any selection prompt appears.
            If frmDisRegExport1.isCancelled = True Then
                frmDisRegExport1 = Nothing : Exit Sub
            End If

            sFilterString = ""
            sFilterString = frmDisRegExport1.sFilterString
            ' Without a filter string from the first dialog there is nothing to select with, so
            ' the command ends.
            If sFilterString = "" Then Exit Sub

            ' The user is prompted with the first dialog's filter, and a Nothing result ends the
            ' command.
            olselset = AcadUtilsFunctions.CreateSelectionSet("Select Objects to Export:", sFilterString, "*")
            If olselset Is Nothing Then Exit Sub

            Dim frmDisRegExport2 As New frmDISREGEXPORT2
            ' The same ObjectId array goes to both the second and third forms, so both work on one
            ' selection.
            frmDisRegExport2.SelectedObjects(olselset)
            Application.ShowModalDialog(1, frmDisRegExport2, 0)
            If frmDisRegExport2.isCancelled = True Then
                frmDisRegExport2 = Nothing : Exit Sub
            End If

            Dim frmDisRegExport3 As New frmDISREGEXPORT3
            frmDisRegExport3.SelectedObjects(olselset)

            ' The list is passed to ExportSelectedItems and then to ImportSelectedItems, carrying
            ' the second dialog's item choices into the third form. That hand-over can only happen
            ' after the second dialog has closed.
            Dim SelectedObjectItems As System.Collections.Generic.SortedList(Of String, SelectedObjectItem) = Nothing
            frmDisRegExport2.ExportSelectedItems(SelectedObjectItems)

            frmDisRegExport3.ImportSelectedItems(SelectedObjectItems)

            ' A box ticked in the first dialog is carried over to the third; a box left unticked
            ' there keeps whatever state the third form already has.
            If frmDisRegExport1.chkDoDIS.Checked = True Then frmDisRegExport3.chkDIS.Checked = True
            If frmDisRegExport1.chkDoREG.Checked = True Then frmDisRegExport3.chkREG.Checked = True

            ' These lines must come after the two above. An output with no items counted by the
            ' second dialog is cleared whatever was carried over. For example, chkDoDIS ticked
            ' with iDisCount = 0 leaves chkDIS unticked.
            If frmDisRegExport2.iDisCount = 0 Then frmDisRegExport3.chkDIS.Checked = False
            If frmDisRegExport2.iRegCount = 0 Then frmDisRegExport3.chkREG.Checked = False


            ' The third form is shown only once its selection, items and check boxes are all set.
            Application.ShowModalDialog(1, frmDisRegExport3, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try
    End Sub

    <CommandMethod("MAKEDIS")>
    Public Sub C3DILMAKEDIS()
        Try
            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then
                    Exit Sub
                End If
            End If

            Dim frmMakeDis As New frmMakeDis
            SetFormPosition(frmMakeDis)
            Application.ShowModalDialog(1, frmMakeDis, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    <CommandMethod("SYVIREX_Surface2Dis")>
    Public Sub Surface2Dis()
        Try

            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then

                    Exit Sub
                End If
            End If

            Dim frmSurf2RegDis As New frmSurf2RegDis
            SetFormPosition(frmSurf2RegDis)
            Application.ShowModalDialog(1, frmSurf2RegDis, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    <CommandMethod("SYVIREX_SurfaceBou")>
    Public Sub SurfaceBou()
        Try

            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then

                    Exit Sub
                End If
            End If

            Dim frmSurfaceBou As New frmSurfaceBou
            SetFormPosition(frmSurfaceBou)
            Application.ShowModalDialog(1, frmSurfaceBou, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    <CommandMethod("SYVIREX_SurfacePointsAnnotation1")>
    Public Sub SurfacePointsAnnotation1()
        Try

            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then

                    Exit Sub
                End If
            End If

            Dim frmSurfacePointsAnnot1 As New frmSurfacePointsAnnot1
            SetFormPosition(frmSurfacePointsAnnot1)
            Application.ShowModalDialog(1, frmSurfacePointsAnnot1, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try
    End Sub


    '/////////////// ONLY FOR PROGRAMMING SETEPS
    <CommandMethod("SYVIREX_PGroup2REG")>
    Public Sub PGroup2REG()
        Try

            If DEB = 0 Then

                If Not osec.CheckSecurity(lSecNum) Then

                    Exit Sub
                End If
            End If

            Dim frmCogoPoints2REG As New frmCogoPoints2REG
            SetFormPosition(frmCogoPoints2REG)
            Application.ShowModalDialog(1, frmCogoPoints2REG, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("C3DILPointsByAOE")>
    Public Sub C3DILPOBYAOE()

        ' From here on, the check again sits before the Try, as in MetricScale, so only the
        ' dialog's own exceptions reach the message box.
        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmPointsByAlignmentStaOffset As New frmPointsByAlignmentStaOffset
            SetFormPosition(frmPointsByAlignmentStaOffset)
            Application.ShowModalDialog(1, frmPointsByAlignmentStaOffset, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try

    End Sub
    'frmPoints_LS_Offs

    <CommandMethod("C3DILReportPointsByAlingment")>
    <CommandMethod("PRBA")>
    Public Sub C3DILPoRrep_LS_Offs()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmPoints_LS_Offs As New frmPoints_LS_Offs
            SetFormPosition(frmPoints_LS_Offs)
            Application.ShowModalDialog(1, frmPoints_LS_Offs, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("C3DILPointsVSSurfaceCompare")>
    Public Sub PointAndSurfaceElevation()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmPointAndSurfaceElevation As New frmPointAndSurfaceElevation
            SetFormPosition(frmPointAndSurfaceElevation)
            Application.ShowModalDialog(1, frmPointAndSurfaceElevation, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    <CommandMethod("C3DILRotatePointsByObjects")>
    Public Sub RotatePointsByObjects()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmRotatePointsByObjects As New frmRotatePointsByObjects
            SetFormPosition(frmRotatePointsByObjects)
            Application.ShowModalDialog(1, frmRotatePointsByObjects, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("C3DILRotatePointsByAlignment")>
    Public Sub RotatePointsByAlignment()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmRotatePointsbyAlignment As New frmRotatePointsbyAlignment
            SetFormPosition(frmRotatePointsbyAlignment)
            Application.ShowModalDialog(1, frmRotatePointsbyAlignment, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    '////////////////////////////////////////////////////////////////

    ' 09102014

    <CommandMethod("SYVIREX_ConvertAxis")>
    Public Sub ConvertAxis()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmConvertAxis As New frmConvertAxis
            SetFormPosition(frmConvertAxis)
            Application.ShowModalDialog(1, frmConvertAxis, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''''December 22, 2014
    <CommandMethod("SYVIREX_CLElev")>
    Public Sub CLElev()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmCLElsv As New frmCLElsv
            SetFormPosition(frmCLElsv)
            Application.ShowModalDialog(1, frmCLElsv, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' 29012015 @ 08:59

    <CommandMethod("SYVIREX_FastProfiles")>
    Public Sub FastProfiles()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmFastProfiles As New frmFastProfiles
            SetFormPosition(frmFastProfiles)
            Application.ShowModalDialog(1, frmFastProfiles, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    '''Feb 17, 2015 @ 10:01`                 SYVIREX_PLine2Plof
    <CommandMethod("SYVIREX_PLine2Plof")>
    Public Sub PLine2Plof()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmPLine2Plof As New frmPLine2Plof
            SetFormPosition(frmPLine2Plof)
            Application.ShowModalDialog(1, frmPLine2Plof, 0)

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_SYVIREXJunctions")>
    Public Sub SYVIREXJunctions()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If


        Try
            ' A helper class is used instead of a dialog, and DrawJunctions performs all of this
            ' command's work.
            Dim oAlignmentJunctions As New clsAlignmentJunctions

            oAlignmentJunctions.DrawJunctions()

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

    <CommandMethod("SYVIREX_RoadElevations")>
    Public Sub RoadElevations()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If


        Try
            ' Work is handed to a static entry point in Civil3DIL; no form is positioned or shown
            ' here.
            Civil3DIL.CorridorElevation.CMD.ExecuteCMD()

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

    <CommandMethod("OM_ProfileViewAreas")>
    Public Sub ProfileViewAreas()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If


        Try
            ' As with RoadElevations, a single static call does all the work.
            Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

    <CommandMethod("OM_RailSlopUpdates")>
    Public Sub RailSlopUpdates()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If


        Try
            Civil3DIL.RailSlop.CMD.ExecuteRailSlopUpdateCMD()

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Session lets the command run in application context. UsePickSet lets SelectImplied below
    ''' return objects that were picked before the command was typed.
    ''' </summary>
    <CommandMethod("SYVIREX_CrossSectionLabels", Autodesk.AutoCAD.Runtime.CommandFlags.Session Or Autodesk.AutoCAD.Runtime.CommandFlags.UsePickSet)>
    Public Sub CrossSectionLabels()
        Try
            ' The check is inside the Try here, unlike the neighbouring commands.
            If DEB = 0 Then
                If Not osec.CheckSecurity(lSecNum) Then
                    Exit Sub
                End If
            End If

            Dim selsetres As PromptSelectionResult

            ' Reads the objects already selected, through acd.ed.
            selsetres = acd.ed.SelectImplied

            ' An Error status from SelectImplied means nothing was preselected, so the user is
            ' asked to select. Any other status keeps the preselection.
            If selsetres.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Error Then

                Dim selsetOptions As New PromptSelectionOptions
                selsetOptions.MessageForAdding = vbCrLf & "Select Section View objects to annotation: "
                selsetres = acd.ed.GetSelection(selsetOptions)

            Else
                Dim ss() As ObjectId
                ' The preselection is already held in selsetres before SetImpliedSelection is
                ' called with the unassigned array ss.
                acd.ed.SetImpliedSelection(ss)
            End If

            ' This covers both paths: a cancelled selection prompt, or an implied selection that
            ' did not come back OK, ends the command before the scale prompt.
            If selsetres.Status <> PromptStatus.OK Then : Exit Sub : End If
            Dim dOpt As New PromptDoubleOptions(vbCrLf & "Annotation scale (100,200,...) :")
            ' The prompt offers the last accepted scale, kept in the shared field.
            dOpt.DefaultValue = dSectionScale

            Dim pdr As PromptDoubleResult = acd.ed.GetDouble(dOpt)
            ' Only an OK result changes the stored scale. Any other status leaves it as it was,
            ' and the annotation is still drawn with that value.
            If pdr.Status = PromptStatus.OK Then dSectionScale = pdr.Value


            Dim oAnnot As New clsCrossSectionAnnotation
            ' The entered scale is multiplied by 0.001 to give a factor. For example, 200 becomes
            ' 0.2 and 500 becomes 0.5.
            oAnnot.dScale = dSectionScale * 0.001  ''' Ahora solo hay mm como unidad.
            oAnnot.oSelSet = selsetres.Value
            ' Both dScale and oSelSet must be set before DrawAnnotation runs.
            oAnnot.DrawAnnotation()

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub


    <CommandMethod("SYVIREX_Objects2Sections")>
    Public Sub Objects2Sections()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmObj2Sections As New frmObj2Sections
            SetFormPosition(frmObj2Sections)
            ' Like the other dialog commands, the form is placed first and then shown modally.
            Application.ShowModalDialog(1, frmObj2Sections, 0)

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

#Region " Scripts Collectors "
    '''''''''
    <CommandMethod("SYVIREX_SubAssemblieFillShow_on")>
    Public Sub SubAssemblieFillShow_On()
        If DEB = 0 Then
            If Not osec.CheckSecurity(lSecNum) Then
                Exit Sub
            End If
        End If

        Try
            ' Passes True to show the fill; the _off command below passes False to the same
            ' method.
            civil3DApp.SubAssemblieFillShow(True)

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub
    <CommandMethod("SYVIREX_SubAssemblieFillShow_off")>
    Public Sub SubAssemblieFillShow_off()
        If DEB = 0 Then
            If Not osec.CheckSecurity(lSecNum) Then
                Exit Sub
            End If
        End If

        Try
            civil3DApp.SubAssemblieFillShow(False)
        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_SubAssemblieMarkerShow_on")>
    Public Sub SubAssemblieMarkerShow_On()
        If DEB = 0 Then
            If Not osec.CheckSecurity(lSecNum) Then
                Exit Sub
            End If
        End If

        Try
            ' The marker commands call AssemblieMarkerShow, not a SubAssemblie method, despite
            ' their command names; True shows the marker and the _off command passes False.
            civil3DApp.AssemblieMarkerShow(True)

        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try


    End Sub

    <CommandMethod("SYVIREX_SubAssemblieMarkerShow_off")>
    Public Sub SubAssemblieMarkerShow_off()
        If DEB = 0 Then
            If Not osec.CheckSecurity(lSecNum) Then
                Exit Sub
            End If
        End If

        Try
            civil3DApp.AssemblieMarkerShow(False)
        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    <CommandMethod("SYVIREX_SubAssemblieLinks_bylayer")>
    Public Sub SubAssemblieLinks_bylayer()
        If DEB = 0 Then
            If Not osec.CheckSecurity(lSecNum) Then
                Exit Sub
            End If
        End If

        Try
            ' 256 is the AutoCAD colour index for ByLayer, which matches the command name.
            civil3DApp.SetSubAssemblieLinkColor(256)
        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Two command names are registered for this one method, so either name opens the same grid
    ''' report dialog.
    ''' </summary>
    <CommandMethod("SYVIREX_CompVolGridAnnot")>
    <CommandMethod("SYVIREX_TINVolumeGridAnnon")>
    Public Sub CompVolGridAnnot()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmVolumeSurface_TIN_GRID_Report As New frmVolumeSurface_TIN_GRID_Report
            SetFormPosition(frmVolumeSurface_TIN_GRID_Report)
            Application.ShowModalDialog(1, frmVolumeSurface_TIN_GRID_Report, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Both names open the triangle report dialog.
    ''' </summary>
    <CommandMethod("SYVIREX_CompVolAnnot")>
    <CommandMethod("SYVIREX_TINVolumeTriangAnnon")>
    Public Sub CompVolAnnot()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmVolumeSurface_TRIANGLE_Report As New frmVolumeSurface_TRIANGLE_Report
            SetFormPosition(frmVolumeSurface_TRIANGLE_Report)
            Application.ShowModalDialog(1, frmVolumeSurface_TRIANGLE_Report, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Both names open the grid surface report dialog.
    ''' </summary>
    <CommandMethod("SYVIREX_GridAnnot")>
    <CommandMethod("SYVIREX_GRIDVolumeGridAnnon")>
    Public Sub GridVolumeSurfaceAnnot()

        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            Dim frmVolumeSurface_GRID_Report As New frmVolumeSurface_GRID_Report
            SetFormPosition(frmVolumeSurface_GRID_Report)
            Application.ShowModalDialog(1, frmVolumeSurface_GRID_Report, 0)

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    <CommandMethod("SYVIREX_ViewGridAnnot")>
    Public Sub ViewportCoordinatesGrid()
        If DEB = 0 Then

            If Not osec.CheckSecurity(lSecNum) Then

                Exit Sub
            End If
        End If

        Try
            ' The variable name differs from the type, but it is still a new frmViewPortGridForm
            ' placed and shown like the other dialogs.
            Dim fmViewPortGridForm As New frmViewPortGridForm
            SetFormPosition(fmViewPortGridForm)
            Application.ShowModalDialog(1, fmViewPortGridForm, 0)
        Catch ex As System.Exception
            MsgBox(ex.Message & ex.Data.ToString)
        End Try

    End Sub

End Class
End Namespace
