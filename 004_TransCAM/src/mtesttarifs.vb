' Writes tab-separated test lines describing billed services to the already open file number 1,
' one character at a time. mefligne builds a line's text from the first entry's billed line and
' the patient data, and enregligne writes text followed by CR LF at the running position in
' deplafichier.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mtesttarifs
    Public testtarifs As Boolean
    ''' <summary>
    ''' Holds the last written position; enregligne increments it before each write, so it must
    ''' start one below the first position.
    ''' </summary>
    Public deplafichier As Integer
    Public testald As New VB6.FixedLengthString(1)
    Public testsitu As New VB6.FixedLengthString(4)


    ''' <summary>
    ''' Example: "AB" from position p goes to p+1 and p+2, CR to p+3 and LF to p+4, leaving
    ''' deplafichier at p+4.
    ''' </summary>
    Public Sub enregligne(ByVal Texte As String)
        Dim Ol_Value As New VB6.FixedLengthString(1)
        Dim i As Integer
        For i = 1 To Len(Texte)
            deplafichier = deplafichier + 1
            Ol_Value.Value = Mid(Texte, i, 1)
            FilePut(1, Ol_Value.Value, deplafichier)
        Next i
        deplafichier = deplafichier + 1
        Ol_Value.Value = ControlChars.Cr
        FilePut(1, Ol_Value.Value, deplafichier)
        deplafichier = deplafichier + 1
        Ol_Value.Value = ControlChars.Lf
        FilePut(1, Ol_Value.Value, deplafichier)
    End Sub

    ''' <summary>
    ''' Replaces Texte from the first assignment. Every field, including the last, is followed by a
    ''' tab, and no CR LF is added.
    ''' </summary>
    Public Sub mefligne(ByRef Texte As String, ByVal indtesttt As Short)
        'Numéro DPI (OK)
        Texte = situcps(situec).Fields(13) & vbTab
        'Code régime
        Texte = Texte & VITALE.assure.Fields(VITALE_CODE_REGIME) & vbTab
        ' Code Nature Acte Medical (OK)
        Texte = Texte & facfse.prest(saisiefse(0).prestfac(indtesttt)).presta_Renamed & vbTab
        ' Quantité
        Texte = Texte & VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).quantite, "00") & vbTab
        ' Total de l'acte(OK)
        Texte = Texte & VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).montantpaye, "#####0.00") & vbTab
        ' Qualificatif de dépense
        Texte = Texte & facfse.prest(saisiefse(0).prestfac(indtesttt)).qualifdep & vbTab
        ' Prix unitaire
        Texte = Texte & VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).prixunitaire, "#####0.00") & vbTab
        ' Base de remboursement
        Texte = Texte & VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).baseremb, "#####0.00") & vbTab
        ' ALD saisie
        Texte = Texte & saisiefse(0).ald & vbTab
        'Numéro ALD 
        Texte = Texte & voirald(benec, VITALE.benef(benec).Fields(VITALE_ALD), _
        date_de_reference_AMO, date_de_reference_AMO) & vbTab
        'Numéro de situation
        Texte = Texte & VB6.Format(voirsitu(benec, VITALE.benef(benec).Fields(VITALE_SITUATION), _
        date_de_reference_AMO, date_de_reference_AMO), "0000") & vbTab
        ' Code justificatif
        Texte = Texte & facfse.prest(saisiefse(0).prestfac(indtesttt)).codjustif & vbTab
        'Taux de remboursement AMO
        Texte = Texte & VB6.Format(facfse.prest(saisiefse(0).prestfac(indtesttt)).tauxremb, "##0.00") & vbTab

    End Sub


End Module
