' Builds the records of groups 1620 to 1860 for one billed line. Each function appends a slot to
' strfse.fsessv through ajouteindfsessv, sizes its fields array, sets fieldscount and type, and
' fills the fields as text, with field 0 holding noprest padded to four digits. Values are read
' from strfse.saisiefse(indfse1) and the billed line reached through prestfac(deplafse2) or
' prestfac(indfse2), so the caller must set noprest, indfse1 and those indexes before calling.
' Shared counters nbgroup16201630, nb17101720 and nbgroup18xx count the records added in each
' family. Each function returns 1.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse

    ''' <summary>
    ''' Builds a 1620 record of twelve fields from the billed line at prestfac(deplafse2); money
    ''' amounts are turned into whole hundredths before formatting.
    ''' </summary>
    Function mef_1620() As Object

        ' The index returned by ajouteindfsessv becomes the slot that every later line of this
        ' function writes into.
        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup16201630 = nbgroup16201630 + 1
        ReDim strfse.fsessv(indfsessv).fields(11)
        strfse.fsessv(indfsessv).fieldscount = 12
        strfse.fsessv(indfsessv).type = 1620
        ' Four-digit padding, for example noprest 7 gives "0007".
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        strfse.fsessv(indfsessv).fields(1) = VB6.Format(strfse.saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
        strfse.fsessv(indfsessv).fields(2) = strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed
        ' Multiplying by 100 and formatting with "######0" writes hundredths with no separator:
        ' 23.45 gives "2345", and zero gives "0".
        strfse.fsessv(indfsessv).fields(3) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).montantpaye * 100, "######0")
        strfse.fsessv(indfsessv).fields(4) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).quantite, "#0")
        strfse.fsessv(indfsessv).fields(5) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).prixunitaire * 100, "######0")
        strfse.fsessv(indfsessv).fields(6) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).baseremb * 100, "######0")
        strfse.fsessv(indfsessv).fields(7) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).tauxremb, "##0")
        strfse.fsessv(indfsessv).fields(8) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembamo * 100, "######0")
        ' Only the case where utilisationSTS is on and dernieremiseenforme is off takes the
        ' "#######" pattern for field 9, which writes a zero rembcomp as an empty string instead
        ' of "0".
        If utilisationSTS = True And Not dernieremiseenforme Then
            ' Option Compare Text makes this comparison case-insensitive, so a tpcomp of "o" also
            ' matches. Field 9 is filled when tpcomp is "O" or either Formsoin box is checked, and
            ' is left empty otherwise.
            If strfse.facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
                strfse.fsessv(indfsessv).fields(9) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "#######")
            Else
                strfse.fsessv(indfsessv).fields(9) = ""
            End If
        Else
            If strfse.facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
                strfse.fsessv(indfsessv).fields(9) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "######0")
            Else
                strfse.fsessv(indfsessv).fields(9) = ""
            End If
        End If
        strfse.fsessv(indfsessv).fields(10) = Trim(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).qualifdep)
        ' With "#######" a zero mtm gives an empty field, while 1.5 gives "150".
        strfse.fsessv(indfsessv).fields(11) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")
        mef_1620 = 1S
    End Function
    ''' <summary>
    ''' Builds a 1630 record with the same twelve-field layout as 1620, except that quantity comes
    ''' before the amount paid and presta is trimmed.
    ''' </summary>
    Function mef_1630() As Object

        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup16201630 = nbgroup16201630 + 1
        ReDim strfse.fsessv(indfsessv).fields(11)
        strfse.fsessv(indfsessv).fieldscount = 12
        strfse.fsessv(indfsessv).type = 1630
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        strfse.fsessv(indfsessv).fields(1) = VB6.Format(strfse.saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
        strfse.fsessv(indfsessv).fields(2) = Trim(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).presta_Renamed)
        strfse.fsessv(indfsessv).fields(3) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).quantite, "##0")
        strfse.fsessv(indfsessv).fields(4) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).montantpaye * 100, "######0")
        strfse.fsessv(indfsessv).fields(5) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).prixunitaire * 100, "######0")
        strfse.fsessv(indfsessv).fields(6) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).baseremb * 100, "######0")
        strfse.fsessv(indfsessv).fields(7) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).tauxremb, "##0")
        strfse.fsessv(indfsessv).fields(8) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembamo * 100, "######0")
        ' Field 9 is written in both branches. When tpcomp is "O" a zero rembcomp shows as "0"; in
        ' every other case the "#######" pattern leaves it empty.
        If strfse.facfse.ident.tpcomp = "O" Then
            strfse.fsessv(indfsessv).fields(9) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "######0")
        Else
            strfse.fsessv(indfsessv).fields(9) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).rembcomp * 100, "#######")
        End If
        strfse.fsessv(indfsessv).fields(10) = Trim(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(deplafse2)).qualifdep)
        strfse.fsessv(indfsessv).fields(11) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).mtm * 100, "#######")
        mef_1630 = 1S
    End Function
    ''' <summary>
    ''' A blank or empty prestadetail adds no record and leaves nb17101720 unchanged; any other
    ''' value adds a two-field 1710 record.
    ''' </summary>
    Function mef_1710(ByRef prestadetail As Object) As Object
        If Trim(CStr(prestadetail)) = "" Then
            mef_1710 = 1S
        Else
            indfsessv = ajouteindfsessv(indfsessv)
            nb17101720 = nb17101720 + 1
            ReDim strfse.fsessv(indfsessv).fields(2)
            strfse.fsessv(indfsessv).fieldscount = 2
            strfse.fsessv(indfsessv).type = 1710
            strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
            ' Pads to eight digits, for example 1234 gives "00001234".
            strfse.fsessv(indfsessv).fields(1) = VB6.Format(prestadetail, "00000000")
            mef_1710 = 1S
        End If
    End Function
    ''' <summary>
    ''' Adds a 1720 record in which only field 0 is set here; the other fields are left as the ReDim
    ''' leaves them.
    ''' </summary>
    Function mef_1720() As Object

        indfsessv = ajouteindfsessv(indfsessv)
        nb17101720 = nb17101720 + 1
        ReDim strfse.fsessv(indfsessv).fields(6)
        strfse.fsessv(indfsessv).fieldscount = 6
        strfse.fsessv(indfsessv).type = 1720
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        mef_1720 = 1S
    End Function
    ''' <summary>
    ''' Builds a 1730 record for the line at prestfac(indfse2), with the fixed "A" in field 2 and a
    ''' quantity of 1 in field 7.
    ''' </summary>
    Function mef_1730() As Object

        indfsessv = ajouteindfsessv(indfsessv)
        nb17101720 = nb17101720 + 1
        ReDim strfse.fsessv(indfsessv).fields(11)
        strfse.fsessv(indfsessv).fieldscount = 11
        strfse.fsessv(indfsessv).type = 1730
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        ' detaildent is padded to seven digits, so 42 gives "0000042".
        strfse.fsessv(indfsessv).fields(1) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).detaildent, "0000000")
        strfse.fsessv(indfsessv).fields(2) = "A"
        strfse.fsessv(indfsessv).fields(3) = ""
        strfse.fsessv(indfsessv).fields(4) = VB6.Format(strfse.saisiefse(indfse1).datesaisie, "yyyymmddhhnn")
        strfse.fsessv(indfsessv).fields(5) = ""
        ' The unit price and the amount paid are each written twice, in fields 6 and 9 and in
        ' fields 8 and 10.
        strfse.fsessv(indfsessv).fields(6) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
        strfse.fsessv(indfsessv).fields(7) = VB6.Format(1, "######0")
        strfse.fsessv(indfsessv).fields(8) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
        strfse.fsessv(indfsessv).fields(9) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).prixunitaire * 100, "######0")
        strfse.fsessv(indfsessv).fields(10) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).montantpaye * 100, "######0")
        mef_1730 = 1S
    End Function
    ''' <summary>
    ''' Builds a two-field 1810 record from rmo, and writes "HR" when rmo is empty.
    ''' </summary>
    Function mef_1810() As Object

        indfsessv = ajouteindfsessv(indfsessv)
        nbgroup18xx = nbgroup18xx + 1
        ReDim strfse.fsessv(indfsessv).fields(1)
        strfse.fsessv(indfsessv).fieldscount = 2
        strfse.fsessv(indfsessv).type = 1810
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        If strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).rmo <> "" Then
            strfse.fsessv(indfsessv).fields(1) = strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).rmo
        Else
            strfse.fsessv(indfsessv).fields(1) = "HR"
        End If
        mef_1810 = 1S
    End Function

    ''' <summary>
    ''' Builds a two-field 1820 record from codjustif. The value 999 is written as "R", and any
    ''' other value is written as it stands through late-bound conversion.
    ''' </summary>
    Function mef_1820() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim strfse.fsessv(indfsessv).fields(1)
        strfse.fsessv(indfsessv).fieldscount = 2
        strfse.fsessv(indfsessv).type = 1820
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        If strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).codjustif <> 999 Then
            strfse.fsessv(indfsessv).fields(1) = strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).codjustif
        Else
            strfse.fsessv(indfsessv).fields(1) = "R"
        End If
        mef_1820 = 1S
    End Function

    ''' <summary>
    ''' Builds the same 1820 layout as mef_1820, but copies codjustifCCAM as it is, with no
    ''' substitution.
    ''' </summary>
    Function mef_1820CCAM() As Object
        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim strfse.fsessv(indfsessv).fields(1)
        strfse.fsessv(indfsessv).fieldscount = 2
        strfse.fsessv(indfsessv).type = 1820
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        strfse.fsessv(indfsessv).fields(1) = strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).codjustifCCAM
        mef_1820CCAM = 1S
    End Function

    '# avec l'ass num et nom prop , on va recuperer les infos de l'appareil
    ''' <summary>
    ''' An appliance row missing for appasaisi adds no group, leaves nbgroup18xx unchanged and still
    ''' returns 1. The counter moves only once a row is found.
    ''' </summary>
    Function mef_1830() As Object

        ' Str puts a leading space before a positive number, so Trim is needed: 12 becomes " 12"
        ' and then "12".
        sqlstr = "select * from appareils where ident=" & Trim(Str(strfse.saisiefse(indfse1).appasaisi)) & ""

        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' EOF and BOF are both true only on an empty snapshot, meaning no appliance row matches
        ' appasaisi.
        If snapcont.EOF And snapcont.BOF Then


            mef_1830 = 1S
            snapcont.Close()
            snapcont = Nothing
            Exit Function

        Else

            ' Only the first matching row is read, even if several rows share the ident.
            snapcont.MoveFirst()

            nbgroup18xx = nbgroup18xx + 1
            strfse.apparmt.discipline = videsinull(snapcont.Fields.Item("discipline"))
            strfse.apparmt.modetraitement = videsinull(snapcont.Fields.Item("modetraitement"))
            strfse.apparmt.identification = videsinull(snapcont.Fields.Item("identification"))
            '// mise en forme
            strfse.apparmt.Dateinstallation = VB6.Format(snapcont.Fields.Item("Dateinstallation").Value, "yyyymmddhhnn")

            strfse.apparmt.Puissance = videsinull(snapcont.Fields.Item("Puissance"))
            strfse.apparmt.zoneimplantation = videsinull(snapcont.Fields.Item("zoneimplantation"))
            strfse.apparmt.numeroordre = videsinull(snapcont.Fields.Item("numeroordre"))

            ' The recordset is closed before the record is appended. The appliance values stay in
            ' strfse.apparmt after this function returns.
            snapcont.Close()
            snapcont = Nothing


            indfsessv = ajouteindfsessv(indfsessv)
            ReDim strfse.fsessv(indfsessv).fields(7)
            ' Eight fields: noprest, then the seven appliance values in the order they were read.
            strfse.fsessv(indfsessv).fieldscount = 8
            strfse.fsessv(indfsessv).type = 1830
            strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
            strfse.fsessv(indfsessv).fields(1) = strfse.apparmt.discipline
            strfse.fsessv(indfsessv).fields(2) = strfse.apparmt.modetraitement
            strfse.fsessv(indfsessv).fields(3) = strfse.apparmt.identification
            strfse.fsessv(indfsessv).fields(4) = strfse.apparmt.Dateinstallation
            strfse.fsessv(indfsessv).fields(5) = strfse.apparmt.Puissance
            strfse.fsessv(indfsessv).fields(6) = strfse.apparmt.zoneimplantation
            strfse.fsessv(indfsessv).fields(7) = strfse.apparmt.numeroordre
            mef_1830 = 1S

        End If

    End Function
    ''' <summary>
    ''' Builds a four-field 1840 record from ep and datep of the line at prestfac(indfse2), and
    ''' leaves field 3 empty.
    ''' </summary>
    Function mef_1840() As Object

        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim strfse.fsessv(indfsessv).fields(3)
        strfse.fsessv(indfsessv).fieldscount = 4
        strfse.fsessv(indfsessv).type = 1840
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        strfse.fsessv(indfsessv).fields(1) = strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).ep
        strfse.fsessv(indfsessv).fields(2) = VB6.Format(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).datep, "yyyymmddnnss")
        strfse.fsessv(indfsessv).fields(3) = ""
        mef_1840 = 1S
    End Function
    ''' <summary>
    ''' Builds a two-field 1850 record whose second field is the constant "0".
    ''' </summary>
    Function mef_1850() As Object

        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim strfse.fsessv(indfsessv).fields(1)
        strfse.fsessv(indfsessv).fieldscount = 2
        strfse.fsessv(indfsessv).type = 1850
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        strfse.fsessv(indfsessv).fields(1) = "0"
        mef_1850 = 1S
    End Function
    ''' <summary>
    ''' Builds a two-field 1860 record from detaildent.
    ''' </summary>
    Function mef_1860() As Object

        nbgroup18xx = nbgroup18xx + 1
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim strfse.fsessv(indfsessv).fields(1)
        strfse.fsessv(indfsessv).fieldscount = 2
        strfse.fsessv(indfsessv).type = 1860
        strfse.fsessv(indfsessv).fields(0) = VB6.Format(noprest, "0000")
        ' Val reads the leading number and "00" pads it to two digits: "7" gives "07", and text
        ' with no leading digits gives "00".
        strfse.fsessv(indfsessv).fields(1) = VB6.Format(Val(strfse.facfse.prest(strfse.saisiefse(indfse1).prestfac(indfse2)).detaildent), "00")
        mef_1860 = 1S
    End Function

End Module
