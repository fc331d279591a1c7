' Each function appends one record to the shared Strfse.fsessv array and fills it from
' module-level state. The new slot comes from ajouteindfsessv and is kept in indfsessv. The
' function then sizes Fields, sets FieldsCount to match, stamps a numeric Type and writes noprest
' into field 0. Values are read from the current entry saisiefse(indfse1), and often from its
' billed line facfse.prest(saisiefse(indfse1).prestfac(indfse2)), so callers must set noprest,
' indfse1 and indfse2 first. mef_2200 and mef_2020_NGAP_SPECIALBUG may append nothing; every
' function returns 1.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse
	
	
    Public Function mef_1870() As Object
        
        ' nbgroup18xx counts the 1870, 1880 and 1890 records together and is raised before the
        ' record is built.
        nbgroup18xx = nbgroup18xx + 1
        ' The index returned here becomes the slot that every following write targets, so this
        ' call must come before any access to Fields.
        indfsessv = ajouteindfsessv(indfsessv)
        ' New String(9) creates ten elements, indices 0 to 9, which is why FieldsCount is 10 and
        ' not 9.
        Strfse.fsessv(indfsessv).Fields = New String(9) {}
        Strfse.fsessv(indfsessv).FieldsCount = 10
        
        Strfse.fsessv(indfsessv).Type = 1870
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' A numeric identifier is zero-padded to eight digits, so 1234 becomes "00001234"; a
        ' non-numeric one is copied unchanged.
        If IsNumeric(Strfse.saisiefse(indfse1).executantligne.numident) = True Then
            Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.saisiefse(indfse1).executantligne.numident, "00000000")
        Else
            Strfse.fsessv(indfsessv).Fields(1) = Strfse.saisiefse(indfse1).executantligne.numident
        End If
        ' The single-digit key, two-digit specialty and tariff zone, and one-digit convention code
        ' are padded, so a specialty of 1 becomes "01".
        Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(Strfse.saisiefse(indfse1).executantligne.cleident, "0")
        Strfse.fsessv(indfsessv).Fields(3) = VB6.Format(Strfse.saisiefse(indfse1).executantligne.specia, "00")
        Strfse.fsessv(indfsessv).Fields(4) = VB6.Format(Strfse.saisiefse(indfse1).executantligne.zonetarif, "00")
        Strfse.fsessv(indfsessv).Fields(5) = Strfse.saisiefse(indfse1).executantligne.condexer
        Strfse.fsessv(indfsessv).Fields(6) = VB6.Format(Strfse.saisiefse(indfse1).executantligne.codeconv, "0")
        ' RPPS is split into its first ten characters and its last one, so "12345678901" gives
        ' "1234567890" and "1"; with fewer than eleven characters the two parts overlap.
        Strfse.fsessv(indfsessv).Fields(7) = Left(Strfse.saisiefse(indfse1).executantligne.RPPS, 10)
        Strfse.fsessv(indfsessv).Fields(8) = Right(Strfse.saisiefse(indfse1).executantligne.RPPS, 1)
        Strfse.fsessv(indfsessv).Fields(9) = Strfse.saisiefse(indfse1).executantligne.structure_Renamed
        Return CShort(1)
    End Function
    
    Public Function mef_1880() As Object
        
        ' This record counts toward nbgroup18xx as well.
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        Strfse.fsessv(indfsessv).Type = 1880
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        Strfse.fsessv(indfsessv).Fields(1) = Strfse.saisiefse(indfse1).lieuexercice
        
        Return CShort(1)
    End Function
    
    Public Function mef_1890() As Object
        
        ' This record also counts toward nbgroup18xx.
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        Strfse.fsessv(indfsessv).Type = 1890
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        Strfse.fsessv(indfsessv).Fields(1) = Strfse.saisiefse(indfse1).identreseau
        Return CShort(1)
    End Function
    Public Function mef_1910() As Object
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(5) {}
        Strfse.fsessv(indfsessv).FieldsCount = 6
        
        Strfse.fsessv(indfsessv).Type = 1910
        ' "##0" does not pad, so noprest 5 gives "5" here, while the other records give "0005".
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "##0")
        ' devisetrans is read from the options section of the tcecini profile file and defaults to
        ' 2. Cases 0 and 2 are identical. Case 1 first passes each amount through franceuro. Any
        ' other value leaves fields 1 to 5 unset.
        Select Case GetPrivateProfileint("options", "devisetrans", 2, tcecini)
            Case 0
                ' Amounts are scaled by 100 and written without decimals, so 12.5 becomes "1250".
                Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(montantf1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(montantr1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(3) = VB6.Format(montanta1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(4) = VB6.Format(montantc1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(5) = VB6.Format(montanttf1910 * 100, "#######0")
            Case 1
                Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(franceuro(montantf1910) * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(franceuro(montantr1910) * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(3) = VB6.Format(franceuro(montanta1910) * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(4) = VB6.Format(franceuro(montantc1910) * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(5) = VB6.Format(franceuro(montanttf1910) * 100, "#######0")
            Case 2
                Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(montantf1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(2) = VB6.Format(montantr1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(3) = VB6.Format(montanta1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(4) = VB6.Format(montantc1910 * 100, "#######0")
                Strfse.fsessv(indfsessv).Fields(5) = VB6.Format(montanttf1910 * 100, "#######0")
        End Select
        Return CShort(1)
    End Function
    
    Public Function mef_2020_NGAP_SPECIALBUG(ByRef afaire As Object) As Object
        
        ' The result is 1 before the test, so the caller gets 1 whether or not a record is added.
        mef_2020_NGAP_SPECIALBUG = CShort(1)
        ' afaire is an Object, and under Option Strict Off it is converted to Boolean at run time.
        If afaire Then
            indfsessv = ajouteindfsessv(indfsessv)
            Strfse.fsessv(indfsessv).Fields = New String(1) {}
            Strfse.fsessv(indfsessv).FieldsCount = 2
            Strfse.fsessv(indfsessv).Type = 2020
            Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
            ' Uses baseremb of the current billed line, scaled by 100, so 23 becomes "2300".
            Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).baseremb * 100, "######0")
            mef_2020_NGAP_SPECIALBUG = CShort(1)
        End If
    End Function
    
    ''' <summary>
    ''' The base comes from the argument rather than from module state. It is passed ByRef but is
    ''' never modified.
    ''' </summary>
    Public Function mef_2020_Direct(ByRef baseRemb As Double) As Short
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        
        Strfse.fsessv(indfsessv).Type = 2020
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(baseRemb * 100, "######0")
        
        Return 1
    End Function
    Public Function mef_2020(ByRef i1 As Short, ByRef i2 As Short) As Short
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        
        Strfse.fsessv(indfsessv).Type = 2020
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' This variant indexes with i1 and i2 instead of indfse1 and indfse2, and reads
        ' baserembthAMO rather than baseremb.
        Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(i1).prestfac(i2)).baserembthAMO * 100, "######0")
        
        Return 1
    End Function
    ''' <summary>
    ''' The billed line is passed in directly, so no index into facfse.prest is needed.
    ''' </summary>
    Public Function mef_2020SMG(ByRef lignefacture As Strfse.prestation_facturee) As Short
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        Strfse.fsessv(indfsessv).Type = 2020
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        Strfse.fsessv(indfsessv).Fields(1) = VB6.Format(lignefacture.baserembthAMO * 100, "######0")
        
        Return 1
    End Function
    Public Function mef_2030() As Short
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(2) {}
        Strfse.fsessv(indfsessv).FieldsCount = 3
        
        Strfse.fsessv(indfsessv).Type = 2030
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' Field 1 is always the literal "O".
        Strfse.fsessv(indfsessv).Fields(1) = "O"
        ' The text is run through mmajus.ucasejc before being stored.
        Strfse.fsessv(indfsessv).Fields(2) = mmajus.ucasejc(Strfse.saisiefse(indfse1).cpreventionc)
        
        Return 1
    End Function
    
    Public Function mef_2100() As Short
        
        ' nbgroup2100 counts the 2100 records appended.
        nbgroup2100 = nbgroup2100 + 1
        Dim nb As Short
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(12) {}
        Strfse.fsessv(indfsessv).FieldsCount = 13
        
        Strfse.fsessv(indfsessv).Type = 2100
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' The act code, extension, activity and phase are trimmed before storage.
        Strfse.fsessv(indfsessv).Fields(1) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).presta_Renamed)
        Strfse.fsessv(indfsessv).Fields(2) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).extensionCCAM)
        Strfse.fsessv(indfsessv).Fields(3) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).activiteCCAM)
        Strfse.fsessv(indfsessv).Fields(4) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).phasetraitementCCAM)
        ' il y a maintenant 4 modificateurs 21/03/18
        Strfse.fsessv(indfsessv).Fields(5) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(1)
        ' The four AMO modifiers go into fields 5 to 8 without trimming.
        Strfse.fsessv(indfsessv).Fields(6) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(2)
        Strfse.fsessv(indfsessv).Fields(7) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(3)
        Strfse.fsessv(indfsessv).Fields(8) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMO(4)
        '------------------------------------------------------
        Strfse.fsessv(indfsessv).Fields(9) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).associationCCAM)
        ' This field, unlike the fields around it, is copied without trimming.
        Strfse.fsessv(indfsessv).Fields(10) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).remboursementexceptionnelCCAM
        Strfse.fsessv(indfsessv).Fields(11) = Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).supplementchargeCCAM)
        ' Non-blank AMC modifiers are trimmed and joined with no separator into field 12, so "A",
        ' "", "F", "" gives "AF". The field starts unset, and & treats it as empty.
        For nb = 1 To 4
            If Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMC(nb)) <> "" Then
                Strfse.fsessv(indfsessv).Fields(12) = Strfse.fsessv(indfsessv).Fields(12) & Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).modCCAM.modAMC(nb))
            End If
        Next nb
        
        Return 1
    End Function
    Public Function mef_2200() As Short
        
        Dim nb As Integer
        ' No record is appended when the tooth detail is blank.
        If Trim(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).detaildent) <> "" Then
            indfsessv = ajouteindfsessv(indfsessv)
            Strfse.fsessv(indfsessv).Fields = New String(16) {}
            Strfse.fsessv(indfsessv).FieldsCount = 17
            Strfse.fsessv(indfsessv).Type = 2200
            Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
            ' detaildent is read as sixteen three-character slots, and the first two characters of
            ' each are used. Slot nb starts at (nb - 1) * 3 + 1, so slot 2 starts at position 4.
            For nb = 1 To 16
                ' Val then "00" normalises each slot, so "7 " gives "07". A zero or non-numeric
                ' slot formats as "00" and is stored as empty.
                If VB6.Format(Val(Mid(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).detaildent, (nb - 1) * 3 + 1, 2)), "00") <> "00" Then
                    Strfse.fsessv(indfsessv).Fields(nb) = VB6.Format(Val(Mid(Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).detaildent, (nb - 1) * 3 + 1, 2)), "00")
                Else
                    Strfse.fsessv(indfsessv).Fields(nb) = ""
                End If
            Next nb
        End If
        
        Return 1
    End Function
    
    ''' <summary>
    ''' Num is an Object used as the index into forcageCCAM and is resolved at run time.
    ''' </summary>
    Public Function mef_3530(ByRef Num As Object) As Short
        
        indfsessv = ajouteindfsessv(indfsessv)
        Strfse.fsessv(indfsessv).Fields = New String(1) {}
        Strfse.fsessv(indfsessv).FieldsCount = 2
        
        Strfse.fsessv(indfsessv).Type = 3530
        Strfse.fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
        ' The selected forcing value of the current billed line is copied as is.
        Strfse.fsessv(indfsessv).Fields(1) = Strfse.facfse.prest(Strfse.saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(Num)
        Return 1
    End Function
End Module
