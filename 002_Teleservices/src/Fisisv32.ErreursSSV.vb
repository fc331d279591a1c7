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
    ''' <summary>
    ''' Passes a SESAM-Vitale return code through: 0 is OK, below 0 an error, above 0 a warning the
    ''' caller tests. A code other than 0 is kept in SSV_LibelleDerniereErreur with the index
    ''' (pointeur) and the context (chaine) the caller gives, written to the log, and shown when
    ''' fisisv32.ini [Options] AffichageMessages is 1.
    ''' </summary>
    Function TrapSSVError(ByVal err As Integer, Optional ByVal pointeur As Object = -1, Optional ByVal chaine As Object = "") As Integer
        If err = 0 Then Return 0
        SSV_LibelleDerniereErreur = "Erreur SESAM-Vitale " & Hex(err) & " (" & err & ")"
        If IsNumeric(pointeur) AndAlso CInt(pointeur) >= 0 Then SSV_LibelleDerniereErreur = SSV_LibelleDerniereErreur & " rang " & CInt(pointeur)
        If Len(Trim(CStr(chaine))) > 0 Then SSV_LibelleDerniereErreur = SSV_LibelleDerniereErreur & " : " & Trim(CStr(chaine))
        Log(SSV_LibelleDerniereErreur)
        If GetPrivateProfileint("Options", "AffichageMessages", 0, "fisisv32.ini") = 1 Then
            MsgBox(SSV_LibelleDerniereErreur, MsgBoxStyle.Exclamation)
        End If
        Return err
    End Function
End Module
