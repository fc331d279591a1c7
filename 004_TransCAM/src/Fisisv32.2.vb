Partial Module Fisisv32
    '------------------------------------------------------------------------------------------------------------------
    Function HexaSur4(ByRef p As String) As String
        ' Left-pads with zeros to four characters, so "1F" becomes "001F"; longer input is
        ' returned unchanged.
        Dim b As String
        b = p
        While Len(b) < 4
            b = "0" + b
        End While
        Return b
    End Function
    Sub LibererResourcesAvantFermeture()
        Dim r As Integer
        r = GetPrivateProfileint("general", "libererResources", 0, tcecini)
        If r = 1 Then FISISV_TermLIB()
    End Sub
End Module
