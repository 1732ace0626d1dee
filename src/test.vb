' Clears a checked list box, then fills it with eleven entries, Item0 through Item10.
Imports System.Windows.Forms
Public Class test

    Public Shared Sub fFillCorridorComboList(combo As CheckedListBox)
        combo.Items.Clear()
        For Icount As Integer = 0 To 10
            combo.Items.Add("Item" & Icount.ToString)
        Next
    End Sub

End Class
