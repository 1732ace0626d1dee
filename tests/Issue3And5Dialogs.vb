Imports System.Reflection

''' <summary>
''' Answers the dialogs the code opens on its own while a test drives a form: message boxes are
''' closed (their texts kept) and a file dialog gets the given file name and its OK button.
''' </summary>
Friend Module Issue3And5Dialogs
    Function WithDialogsAnswered(act As Action, Optional fileName As String = "") As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       texts.Add(CStr(Field(f, "msgbox_text"))) : f.Close()
                                   ElseIf f.GetType().Name = "DialogForm" Then
                                       Dim dlg = Field(f, "owner")
                                       DirectCast(Field(dlg, "fileNameComboBox"), ComboBox).Text = fileName
                                       DirectCast(Field(dlg, "openSaveButton"), Button).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop() : t.Dispose()
        End Try
        Return texts
    End Function

    Private Function Field(o As Object, name As String) As Object
        Dim ty = o.GetType()
        Do
            Dim fi = ty.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
            If fi IsNot Nothing Then Return fi.GetValue(o)
            ty = ty.BaseType
        Loop
    End Function
End Module
