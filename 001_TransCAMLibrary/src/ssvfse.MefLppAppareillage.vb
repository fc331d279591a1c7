' Builds the fixed-layout records of types 1720 to 1910, appending one element to the shared
' fsessv array per call. Each builder advances indfsessv through ajouteindfsessv, sizes that
' element's Fields array, tags it with a record type, and puts noprest in field 0. Most builders
' read the current entry through the globals indfse1 and indfse2, so the caller must set these and
' noprest before each call. The 17xx builders increment nb17101720 and the 18xx builders increment
' nbgroup18xx, which lets the caller know how many records of each group were written. Every
' builder returns 1.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Module ssvfse

    ''' <summary>
    ''' Appends a type 1720 record that holds only the entry number in field 0. Fields 1 to 6 are
    ''' allocated by the ReDim but left unset.
    ''' </summary>
    Public Function mef_1720() As Object
        ' indfsessv must be advanced before the ReDim, so that the new slot is sized and not the
        ' previous record.
        indfsessv = ajouteindfsessv(indfsessv)
        nb17101720 = nb17101720 + 1
        ReDim fsessv(indfsessv).Fields(6)
        fsessv(indfsessv).FieldsCount = 6 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1720
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        mef_1720 = 1
    End Function


    ''' <summary>
    ''' Returns the unit price of the billed prestation at position indexPresta of the line. It
    ''' starts from that prestation's paid amount. If the prestation right after it is "ATL", its
    ''' reimbursement base is added. The reimbursement bases of its automatic sub-prestations are
    ''' added too. Example: montantpaye 100, next item ATL with baseremb 20, and
    ''' prestaauto(1).baseremb 5 give 125.
    ''' </summary>
    Public Function getPrixUnitaireLPP(ByRef ligne As lignesaisie, ByVal indexPresta As Integer) As Double
        Dim LPP As prestation_facturee = facfse.prest(ligne.prestfac(indexPresta))
        getPrixUnitaireLPP = LPP.montantpaye
        ' The length check keeps indexPresta + 1 inside the prestfac array. For the last item of
        ' the line, the ATL lookup is skipped.
        If ligne.prestfac.Length > indexPresta + 1 Then ' si ça été compté dans la ligne sous LPP au HT alors on redonne le prix LPP
            If facfse.prest(ligne.prestfac(indexPresta + 1)).presta_Renamed = "ATL" Then
                getPrixUnitaireLPP = getPrixUnitaireLPP + facfse.prest(ligne.prestfac(indexPresta + 1)).baseremb
            End If
        End If
        ' The loop starts at 1, so element 0 of prestaauto is never added. An array whose upper
        ' bound is 0 adds nothing.
        If LPP.prestaauto IsNot Nothing AndAlso UBound(LPP.prestaauto) > 0 Then
            For indAuto As Short = 1 To UBound(LPP.prestaauto)
                getPrixUnitaireLPP = getPrixUnitaireLPP + LPP.prestaauto(indAuto).baseremb
            Next
        End If
    End Function
    ''' <summary>
    ''' Appends a type 1730 record for the current prestation,
    ''' facfse.prest(saisiefse(indfse1).prestfac(indfse2)). Amounts are written in hundredths as
    ''' whole numbers, for example 12.5 becomes "1250".
    ''' </summary>
    Public Function mef_1730() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        nb17101720 = nb17101720 + 1
        ReDim fsessv(indfsessv).Fields(11)
        fsessv(indfsessv).FieldsCount = 11 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1730
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        'prestation
        fsessv(indfsessv).Fields(1) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent, "0000000")
        'code action de sante
        fsessv(indfsessv).Fields(2) = "A"
        'promotion 
        fsessv(indfsessv).Fields(3) = ""

        'date de la saisie
        fsessv(indfsessv).Fields(4) = VB6.Format(saisiefse(indfse1).datesaisie, "yyyymmddhhnn")


        'code action de sante
        fsessv(indfsessv).Fields(5) = ""

        'Quantite 
        fsessv(indfsessv).Fields(6) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100.0, "######0")

        ' The quantity field is always the constant "1".
        fsessv(indfsessv).Fields(7) = VB6.Format(1, "######0")

        ' Field 8 takes the combined price from getPrixUnitaireLPP. This can exceed prixunitaire
        ' when an ATL item or automatic sub-prestations follow the prestation.
        fsessv(indfsessv).Fields(8) = VB6.Format(getPrixUnitaireLPP(saisiefse(indfse1), indfse2) * 100.0, "######0")

        'prixunitaire 
        fsessv(indfsessv).Fields(9) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100.0, "######0")

        'montantpaye 
        fsessv(indfsessv).Fields(10) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100.0, "######0")
        mef_1730 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1810 record with the prestation's rmo code. When rmo is empty, it falls back
    ''' to "HR".
    ''' </summary>
    Public Function mef_1810() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup18xx = nbgroup18xx + 1
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1810
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' Only an empty string triggers the fallback. A value made of spaces is written unchanged.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rmo <> "" Then
            fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rmo
        Else
            'RMO Base remboursement 1822
            fsessv(indfsessv).Fields(1) = "HR"
        End If
        mef_1810 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1820 record with the justification code. The value 999 is replaced by "R".
    ''' </summary>
    Public Function mef_1820() As Object 'apetureuse est maintenant sur les activites
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1820
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' codjustif is compared as a number. Any other value, including 0, is written as is into
        ' the string field.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).codjustif <> 999 Then
            fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).codjustif
        Else
            'apetureuse R base remboursement
            fsessv(indfsessv).Fields(1) = "R"
        End If
        mef_1820 = 1
    End Function
    ''' <summary>
    ''' Writes the same record type 1820 as mef_1820, but takes field 1 straight from codjustifCCAM
    ''' with no substitution. The caller chooses which of the two builders to use.
    ''' </summary>
    Public Function mef_1820CCAM() As Object 'cumul affectation au code pathologie PERO 	 ' 10.5.12 cas ff
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1820
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).codjustifCCAM
        mef_1820CCAM = 1
    End Function

    ''' <summary>
    ''' Looks up the device of the current entry in the appareils table and writes its description
    ''' as a type 1830 record.
    ''' </summary>
    Public Function mef_1830() As Object
        ' Str puts a leading space before a positive number, so Trim is needed to build a clean
        ' WHERE clause.
        majcsv.sqlstr = "select * from appareils where ident=" & Trim(Str(saisiefse(indfse1).appasaisi)) & ""
        snapcont = bdd.OpenRecordset(majcsv.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF are both true only on an empty result. In that case no record is appended
        ' and nbgroup18xx is not incremented, yet 1 is still returned.
        If snapcont.EOF And snapcont.BOF Then
            mef_1830 = 1
            snapcont.Close()
            snapcont = Nothing
            Exit Function
        End If
        snapcont.MoveFirst()

        ' The counter is incremented only after a matching device row is found.
        nbgroup18xx = nbgroup18xx + 1
        ' Values are copied into the shared apparmt structure so the recordset can be closed
        ' before the record is built. apparmt still holds these values after the call.
        apparmt.discipline = videsinull(snapcont.Fields("discipline"))
        apparmt.modetraitement = videsinull(snapcont.Fields("modetraitement"))
        apparmt.identification = videsinull(snapcont.Fields("identification"))
        ' The installation date is formatted as year, month, day, hour and minute (nn is minutes
        ' in VB6 formats).
        apparmt.Dateinstallation = VB6.Format(snapcont.Fields("Dateinstallation").Value, "yyyymmddhhnn")
        apparmt.Puissance = videsinull(snapcont.Fields("Puissance"))
        apparmt.zoneimplantation = videsinull(snapcont.Fields("zoneimplantation"))
        apparmt.numeroordre = videsinull(snapcont.Fields("numeroordre"))
        snapcont.Close()
        snapcont = Nothing

        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(7)
        fsessv(indfsessv).FieldsCount = 8 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1830
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = apparmt.discipline
        fsessv(indfsessv).Fields(2) = apparmt.modetraitement
        'identite
        fsessv(indfsessv).Fields(3) = apparmt.identification

        fsessv(indfsessv).Fields(4) = apparmt.Dateinstallation
        'puissance
        fsessv(indfsessv).Fields(5) = apparmt.Puissance
        fsessv(indfsessv).Fields(6) = apparmt.zoneimplantation
        ' Code référence de l'appareillage
        fsessv(indfsessv).Fields(7) = apparmt.numeroordre
        mef_1830 = 1
    End Function

    ''' <summary>
    ''' Appends a type 1840 record with the installation centre code and date of the current
    ''' prestation. The VAT rate field is left empty.
    ''' </summary>
    Public Function mef_1840() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(3)
        fsessv(indfsessv).FieldsCount = 4 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1840
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        'code centre installation EP 
        fsessv(indfsessv).Fields(1) = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).ep
        'dateinstallationep
        fsessv(indfsessv).Fields(2) = VB6.Format(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).datep, "yyyymmddnnss")
        'tauxtva
        fsessv(indfsessv).Fields(3) = ""
        mef_1840 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1850 record whose single data field is always 0.
    ''' </summary>
    Public Function mef_1850() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1850
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = 0
        mef_1850 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1860 record from detaildent.
    ''' </summary>
    Public Function mef_1860() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1860
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' Val keeps only the leading numeric part, and "00" pads to two digits. For example "7"
        ' gives "07", and a non-numeric value gives "00".
        fsessv(indfsessv).Fields(1) = VB6.Format(Val(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).detaildent), "00")
        mef_1860 = 1
    End Function

    ''' <summary>
    ''' Appends a type 1870 record describing the line's performing practitioner, taken from
    ''' saisiefse(indfse1).executantligne.
    ''' </summary>
    Public Function mef_1870() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(9)
        fsessv(indfsessv).FieldsCount = 10 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1870
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        'numeroidentification
        If IsNumeric(saisiefse(indfse1).executantligne.numident) Then
            fsessv(indfsessv).Fields(1) = VB6.Format(saisiefse(indfse1).executantligne.numident, "00000000")
        Else
            fsessv(indfsessv).Fields(1) = saisiefse(indfse1).executantligne.numident
        End If
        'cleidentification
        fsessv(indfsessv).Fields(2) = VB6.Format(saisiefse(indfse1).executantligne.cleident, "0")
        'qualification
        fsessv(indfsessv).Fields(3) = VB6.Format(saisiefse(indfse1).executantligne.specia, "00")
        'zonetarif
        fsessv(indfsessv).Fields(4) = VB6.Format(saisiefse(indfse1).executantligne.zonetarif, "00")
        'condexer
        fsessv(indfsessv).Fields(5) = saisiefse(indfse1).executantligne.condexer
        'convention
        fsessv(indfsessv).Fields(6) = VB6.Format(saisiefse(indfse1).executantligne.codeconv, "0")
        'RPPS 11 (0:10) n° RPPS :10  Clé RPPS : 1 
        fsessv(indfsessv).Fields(7) = Microsoft.VisualBasic.Left(saisiefse(indfse1).executantligne.RPPS, 10)
        ' The RPPS is split into its first 10 characters and its last character. For example
        ' "12345678901" gives "1234567890" and "1". A shorter value makes the two parts overlap.
        fsessv(indfsessv).Fields(8) = Microsoft.VisualBasic.Right(saisiefse(indfse1).executantligne.RPPS, 1)
        'CRM 4130
        fsessv(indfsessv).Fields(9) = saisiefse(indfse1).executantligne.structure_Renamed


        mef_1870 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1880 record with the entry's place of practice.
    ''' </summary>
    Public Function mef_1880() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1880
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = saisiefse(indfse1).lieuexercice
        mef_1880 = 1
    End Function
    ''' <summary>
    ''' Appends a type 1890 record with the entry's network identifier.
    ''' </summary>
    Public Function mef_1890() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1890
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        fsessv(indfsessv).Fields(1) = saisiefse(indfse1).identreseau
        mef_1890 = 1
    End Function

    ''' <summary>
    ''' Appends the type 1910 totals record from the accumulated montant*1910 globals. Unlike the
    ''' other builders, it increments no counter and formats noprest with "##0" instead of "0000".
    ''' </summary>
    Public Function mef_1910() As Object 'un champ depense contient seulement le pa , il est cumulé sur toutes les factures
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(5)
        fsessv(indfsessv).FieldsCount = 6 'numero d'enregistrement lui meme inclus
        fsessv(indfsessv).Type = 1910
        fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "##0")
        ' Reads the devisetrans option from the ini file named by tcecini, defaulting to 2 when it
        ' is missing. Values 0 and 2 write the totals as they are, and 1 converts each total
        ' through mpaiements.franceuro first. Any other value leaves fields 1 to 5 unset.
        Select Case GetPrivateProfileint("options", "devisetrans", 2, structures_publiques_librairie.tcecini)
            Case 0
                ' Each total is multiplied by 100 and written as a whole number, for example 45.6
                ' becomes "4560".
                fsessv(indfsessv).Fields(1) = VB6.Format(montantf1910 * 100, "#######0")
                fsessv(indfsessv).Fields(2) = VB6.Format(montantr1910 * 100, "#######0")
                fsessv(indfsessv).Fields(3) = VB6.Format(montanta1910 * 100, "#######0")
                fsessv(indfsessv).Fields(4) = VB6.Format(montantc1910 * 100, "#######0")
                fsessv(indfsessv).Fields(5) = VB6.Format(montanttf1910 * 100, "#######0")
            Case 1
                fsessv(indfsessv).Fields(1) = VB6.Format(mpaiements.franceuro(montantf1910) * 100, "#######0")
                fsessv(indfsessv).Fields(2) = VB6.Format(mpaiements.franceuro(montantr1910) * 100, "#######0")
                fsessv(indfsessv).Fields(3) = VB6.Format(mpaiements.franceuro(montanta1910) * 100, "#######0")
                fsessv(indfsessv).Fields(4) = VB6.Format(mpaiements.franceuro(montantc1910) * 100, "#######0")
                fsessv(indfsessv).Fields(5) = VB6.Format(mpaiements.franceuro(montanttf1910) * 100, "#######0")
            Case 2
                fsessv(indfsessv).Fields(1) = VB6.Format(montantf1910 * 100, "#######0")
                fsessv(indfsessv).Fields(2) = VB6.Format(montantr1910 * 100, "#######0")
                fsessv(indfsessv).Fields(3) = VB6.Format(montanta1910 * 100, "#######0")
                fsessv(indfsessv).Fields(4) = VB6.Format(montantc1910 * 100, "#######0")
                fsessv(indfsessv).Fields(5) = VB6.Format(montanttf1910 * 100, "#######0")
        End Select
        mef_1910 = 1
    End Function
End Module
