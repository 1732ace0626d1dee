' Small helpers for forms: metre/foot conversion, reading numbers and text from strings or text
' boxes with a fallback default, and file-open dialogs that return the chosen path. The parsers
' rely on On Error Resume Next, so a failed conversion skips the assignment and leaves the default
' in place.
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports System.Windows.Forms

Module Module_UserInterfaseUtils
    Public Function Convert2Feet(ByRef dMeter As Double) As Double
        ' Factors: 3.2808399 feet per metre and 0.3048 metres per foot, so a round trip can differ
        ' in the last digits.
        Convert2Feet = dMeter * 3.2808399
    End Function
    Public Function Convert2Meter(ByRef dFeet As Double) As Double
        Convert2Meter = dFeet * 0.3048
    End Function
    ''' <summary>
    ''' Empty text gives dDefault, and so does text that CDbl cannot parse. CDbl follows the current
    ''' culture's decimal separator.
    ''' </summary>
    Public Function fGetRealVal(ByRef cString As String, ByRef dDefault As Double) As Double
        On Error Resume Next
        fGetRealVal = dDefault
        If cString <> "" Then fGetRealVal = CDbl(cString)
        Err.Clear()
    End Function
    Public Function fGetRealVal(ByRef oTextBox As TextBox, ByRef dDefault As Double) As Double
        On Error Resume Next
        fGetRealVal = dDefault
        If oTextBox.Text.ToString <> "" Then fGetRealVal = CDbl(oTextBox.Text.ToString)
        Err.Clear()
    End Function
    Public Function fGetLongVal(ByRef cString As String, ByRef dDefault As Integer) As Integer
        On Error Resume Next
        fGetLongVal = dDefault
        ' CInt rounds half to even, so "2.5" gives 2, and text outside the 32-bit range falls back
        ' to dDefault.
        If cString <> "" Then fGetLongVal = CInt(cString)
        Err.Clear()
    End Function
    Public Function fGetIntVal(ByRef cString As String, ByRef dDefault As Integer) As Short
        On Error Resume Next
        fGetIntVal = dDefault
        ' CShort limits the result to -32768..32767, so "40000" overflows and returns the default.
        If cString <> "" Then fGetIntVal = CShort(cString)
        Err.Clear()
    End Function
    Public Function fGetTxtVal(ByRef cString As String, ByRef cDefault As String) As String
        On Error Resume Next
        fGetTxtVal = cDefault
        If cString <> "" Then fGetTxtVal = cString
    End Function
    Public Function fGetTxtVal(ByRef oTextBox As TextBox, ByRef cDefault As String) As String
        On Error Resume Next
        fGetTxtVal = cDefault
        If oTextBox.Text.ToString <> "" Then fGetTxtVal = oTextBox.Text.ToString
    End Function
    Public Function fGetBoolVal(ByRef iVal As Short) As Boolean
        ' Only 1 maps to True; 0, -1 and every other value give False.
        If iVal = 1 Then
            fGetBoolVal = True
        Else
            fGetBoolVal = False
        End If
    End Function
    Public Function ShowDWGFileDialog() As String

        Dim objOpenFD As OpenFileDialog = New OpenFileDialog
        ShowDWGFileDialog = ""

        'Show open file dialog box
        objOpenFD.Filter = "Autocad Drawing file (*.dwg)|*.dwg"

        objOpenFD.InitialDirectory = acd.Path()
        ' Only an existing file can be confirmed; Cancel leaves the empty string as the result.
        objOpenFD.CheckFileExists = True
        If objOpenFD.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ShowDWGFileDialog = objOpenFD.FileName.ToString()
        End If
    End Function
    Public Function ShowOpenFileDialog(Optional cFilter As String = "Select any file (*.*)|*.*") As String
        Dim objOpenFD As OpenFileDialog = New OpenFileDialog
        ShowOpenFileDialog = ""
        'Show open file dialog box
        objOpenFD.Filter = cFilter

        objOpenFD.InitialDirectory = acd.Path()
        objOpenFD.CheckFileExists = True
        If objOpenFD.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ShowOpenFileDialog = objOpenFD.FileName.ToString()
        End If
    End Function
End Module
