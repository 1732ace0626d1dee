' Creates a surface profile and a profile view for each alignment the user checks, all sampled
' from one chosen surface. On load, Civil3DApp helpers fill the alignment checklist and the
' surface combo. OK checks that both are chosen, hides the form, asks for an insertion point and
' opens the surface. It then loops over the checked alignments in one transaction, placing each
' new view above the one before it. Two buttons check or uncheck every alignment, and Cancel
' closes the form.
Imports Civil3DIL
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Settings
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Public Class frmFastProfiles


    Private Sub frmFastProfiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.Resources.LorriTo_Icon

        lstBox1.Items.Clear()
        ComboSurf.Items.Clear()

        Civil3DApp.fAlignmentComboList(lstBox1)

        Civil3DApp.fFillSurfacesCombo(ComboSurf, CType(-1, SurfaceType))


    End Sub


    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        If lstBox1.CheckedIndices.Count <= 0 Then
            MsgBox("Nothing selected", MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        If ComboSurf.Text = "" Then
            MsgBox("Select Surface first", MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If


        ' The form is hidden so the user can pick a point in the drawing, and each early exit
        ' after this re-shows it.
        Me.Hide()
        Dim edt As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim opt As New PromptPointOptions(vbCrLf + "Profile views insertion point")
        Dim res As PromptPointResult = edt.GetPoint(opt)
        If res.Status <> PromptStatus.OK Then
            Me.Show()
            Exit Sub
        End If
        Dim acPoint3d As Point3d
        acPoint3d = res.Value

        Dim SourceSurface As Autodesk.Civil.DatabaseServices.Surface

        SourceSurface = Civil3DApp.fOpenSurface(ComboSurf.Text, OpenMode.ForRead)

        If SourceSurface Is Nothing Then
            MsgBox("Can't read " + ComboSurf.Text + " surface", MsgBoxStyle.OkOnly, Me.Text)
            Me.Show()
            Exit Sub
        End If

        Dim doc As CivilDocument = CivilApplication.ActiveDocument

        Dim ProfSetting As SettingsProfile = doc.Settings.GetSettings(Of SettingsProfile)()
        Dim ProfViewSetting As SettingsProfileView = doc.Settings.GetSettings(Of SettingsProfileView)()

        Dim StandardProfileStyle As String = ProfSetting.StyleSettings.ProfileStyle.Value
        Dim StandardProfileLabelSet As String = ProfSetting.StyleSettings.ProfileLabelSet.Value

        ' GetTransaction sets Started only when it begins a new transaction. Using then disposes
        ' it and the code commits it only in that case; otherwise the transaction that was already
        ' running keeps ownership.
        Dim tr As Transaction = Nothing
        Dim Started As Boolean = False
        acd.GetTransaction(tr, Started)
        Using If(Started, tr, Nothing)
            For i As Integer = 0 To lstBox1.CheckedIndices.Count - 1
                Dim SourceAlign As Alignment = Civil3DApp.fReadAlignment(lstBox1.CheckedItems(i).ToString, OpenMode.ForRead)

                ' Every profile gets the surface name plus "1", so surface "EG" gives "EG1" on
                ' each alignment. Style and label set come from the drawing's profile settings.
                Dim acObjId As ObjectId = Autodesk.Civil.DatabaseServices.Profile.CreateFromSurface(SourceSurface.Name + "1", _
                                                      SourceAlign.ObjectId, SourceSurface.ObjectId, AcadUtilsFunctions.GetCurrentLayerID(), ProfSetting.StyleSettings.ProfileStyleId.Value, _
                                                      ProfSetting.StyleSettings.ProfileLabelSetId.Value)

                Dim acprof As Profile = tr.GetObject(acObjId, OpenMode.ForWrite)

                ' The view is inserted at the current point, which starts at the user's pick.
                Dim acProfViewId As ObjectId = ProfileView.Create(SourceAlign.ObjectId, acPoint3d)
                Dim acProfView As Autodesk.AutoCAD.DatabaseServices.Entity = tr.GetObject(acProfViewId, OpenMode.ForRead)

                ' The next point moves up by this view's height plus a 5% gap: extents from Y=100
                ' to Y=300 give 200 × 1.05 = 210. Z is reset to 0.
                acPoint3d = New Point3d(acPoint3d.X, acPoint3d.Y + (acProfView.GeometricExtents.MaxPoint.Y - _
                                                 acProfView.GeometricExtents.MinPoint.Y) * 1.05, 0)

            Next

            If Started Then
                tr.Commit()
            End If
        End Using

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Checks every item so all alignments are processed on OK.
        For i As Integer = 0 To lstBox1.Items.Count - 1
            lstBox1.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Unchecks every item; OK then reports that nothing is selected.
        For i As Integer = 0 To lstBox1.Items.Count - 1
            lstBox1.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
