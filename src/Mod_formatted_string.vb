Module Mod_formatted_string
    ''' <summary>
    ''' Pads each argument into a column sade characters wide, right-aligned when sade is positive.
    ''' Strings are first cut to the column's width and non-strings are formatted with diuk. Example:
    ''' sade 8, diuk "0.00" and 3.14159 give "    3.14".
    ''' </summary>
    Function fpstring(ByVal sade As Integer, ByVal diuk As String, ParamArray prtarg() As Object) As String
        Dim s As String
        Dim ls As Object
        Dim sh As String
        fpstring = ""
        sh = "{0," + sade.ToString + "}"
        For Each ls In prtarg
            If TypeOf ls Is String Then
                s = CType(ls, String)
                s = Mid(s, 1, Math.Abs(sade))
                fpstring = fpstring & String.Format(sh, s)
            Else
                fpstring = fpstring & String.Format(sh, Format(ls, diuk))
            End If
        Next ls
    End Function
End Module
