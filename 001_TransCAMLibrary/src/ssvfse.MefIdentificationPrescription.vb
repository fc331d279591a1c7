' Builds the typed records of the shared fsessv array, one per mef_ function, from module-level
' state: the current situation situcps(situec), bloc1cps, facfse.ident, VITALE.benef(benec),
' optioncoordination and typps. Each function gets a new slot index from ajouteindfsessv into
' indfsessv, sizes Fields with an upper bound one below FieldsCount, stamps Type with its own code
' and fills the fields. Several functions append nothing when their source value is empty. Records
' land in the order the functions are called, so the caller fixes their order, and situec and
' benec must point at the right entries first.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Public Module ssvfse

    '------------------------------------------------------
    Public Function mef_1150() As Object
        ' The record is written only when field 10 of the current situation is non-empty;
        ' otherwise nothing is appended.
        If situcps(situec).Fields(10) <> "" Then
            indfsessv = ajouteindfsessv(indfsessv)
            ' ReDim with upper bound 4 gives five slots, matching FieldsCount; these two values
            ' must change together in every function.
            ReDim fsessv(indfsessv).Fields(4)
            fsessv(indfsessv).FieldsCount = 5
            fsessv(indfsessv).Type = 1150
            fsessv(indfsessv).Fields(0) = situcps(situec).Fields(8)
            fsessv(indfsessv).Fields(1) = situcps(situec).Fields(9)
            fsessv(indfsessv).Fields(2) = ucasejc(bloc1cps.Fields(5))
            fsessv(indfsessv).Fields(3) = ucasejc(bloc1cps.Fields(6))
            fsessv(indfsessv).Fields(4) = "2"
        End If
        ' Every function returns 1, whether or not a record was appended, so the caller cannot
        ' tell from the result.
        mef_1150 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1151() As Object
        ' This test trims bloc1cps.Fields(1), so " 6" passes here; mef_1211 compares without Trim
        ' and would not match it.
        If Trim(bloc1cps.Fields(1)) = "6" Or Trim(bloc1cps.Fields(1)) = "8" Then
            If situcps(situec).Fields(10) <> "" Then
                indfsessv = ajouteindfsessv(indfsessv)
                ReDim fsessv(indfsessv).Fields(1)
                fsessv(indfsessv).FieldsCount = 2
                fsessv(indfsessv).Type = 1151
                ' Mid from position 1 with length 10 keeps at most the first ten characters; a
                ' shorter value is kept whole.
                fsessv(indfsessv).Fields(0) = Mid(bloc1cps.Fields(2), 1, 10)
                fsessv(indfsessv).Fields(1) = bloc1cps.Fields(3)
            End If
        End If
        mef_1151 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1160() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(1)
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 1160
        ' Reads the beneficiary at index benec, so benec must already select the right entry; this
        ' record is appended unconditionally.
        fsessv(indfsessv).Fields(0) = VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE)
        fsessv(indfsessv).Fields(1) = VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE)
        mef_1160 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1170() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(0)
        fsessv(indfsessv).FieldsCount = 1
        fsessv(indfsessv).Type = 1170
        ' Appended even when LireParametre returns an empty string for this key.
        fsessv(indfsessv).Fields(0) = LireParametre(bdd, "DATE_REF_OPPV", "")
        mef_1170 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1180() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(6)
        fsessv(indfsessv).FieldsCount = 7
        fsessv(indfsessv).Type = 1180
        fsessv(indfsessv).Fields(0) = facfse.ident.IPS
        fsessv(indfsessv).Fields(1) = facfse.ident.topMT
        ' Fields 2 and 3 are always left empty in this record.
        fsessv(indfsessv).Fields(2) = ""
        fsessv(indfsessv).Fields(3) = ""
        ' Only IPS values "O" and "M" carry the oriented name and first name; any other value
        ' blanks both.
        Select Case facfse.ident.IPS
            Case "O", "M"
                ' The name is trimmed, passed through ucasejc and cut to 25 characters, so a
                ' 30-character name keeps its first 25; the first name is cut to 15 the same way.
                If Len(ucasejc(Trim(facfse.ident.nomOriente))) <= 25 Then
                    fsessv(indfsessv).Fields(4) = ucasejc(Trim(facfse.ident.nomOriente))
                Else
                    fsessv(indfsessv).Fields(4) = Mid(ucasejc(Trim(facfse.ident.nomOriente)), 1, 25)
                End If
                If Len(ucasejc(Trim(facfse.ident.prenomOriente))) <= 15 Then
                    fsessv(indfsessv).Fields(5) = ucasejc(Trim(facfse.ident.prenomOriente))
                Else
                    fsessv(indfsessv).Fields(5) = Mid(ucasejc(Trim(facfse.ident.prenomOriente)), 1, 15)
                End If
            Case Else
                fsessv(indfsessv).Fields(4) = ""
                fsessv(indfsessv).Fields(5) = ""
        End Select
        ' Chr(0) and any value other than "O" or "C" leave the flag empty, while "O" and "C" both
        ' become "O".
        If optioncoordination.Value = Chr(0) Then
            fsessv(indfsessv).Fields(6) = ""
        ElseIf optioncoordination.Value = "O" Or optioncoordination.Value = "C" Then
            fsessv(indfsessv).Fields(6) = "O"
        Else
            fsessv(indfsessv).Fields(6) = ""
        End If
        ' Situation field 12 equal to "1" forces the flag to "O", overriding whatever the option
        ' gave.
        If situcps(situec).Fields(12) = "1" Then
            fsessv(indfsessv).Fields(6) = "O"
        End If
        mef_1180 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1211() As Object
        If facfse.ident.idprescripteur <> "" Then
            indfsessv = ajouteindfsessv(indfsessv)
            ReDim fsessv(indfsessv).Fields(6)
            fsessv(indfsessv).FieldsCount = 7
            fsessv(indfsessv).Type = 1211
            ' The identifier is split into its first 8 characters and its last one, e.g.
            ' "123456789" gives "12345678" and "9"; an identifier shorter than 9 characters makes
            ' the two parts overlap.
            fsessv(indfsessv).Fields(0) = Left(facfse.ident.idprescripteur, 8)
            fsessv(indfsessv).Fields(1) = Right(facfse.ident.idprescripteur, 1)
            ' datpres must hold a parseable date whenever idprescripteur is set, because CDate is
            ' called here without the empty check mef_1212 has.
            fsessv(indfsessv).Fields(2) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000")
            fsessv(indfsessv).Fields(3) = facfse.ident.idprescription
            ' The RPPS pair comes from noRPPS when typps is "A", from bloc1cps fields 2 and 3 when
            ' the card type is "6" or "8", and is blank otherwise.
            If typps = "A" Then
                fsessv(indfsessv).Fields(4) = Left(facfse.ident.noRPPS, 10)
                fsessv(indfsessv).Fields(5) = Right(facfse.ident.noRPPS, 1)
            ElseIf (bloc1cps.Fields(1) = "6" Or bloc1cps.Fields(1) = "8") Then
                fsessv(indfsessv).Fields(4) = Left(bloc1cps.Fields(2), 10)
                ' Only the first character of bloc1cps.Fields(3) is kept as the key.
                fsessv(indfsessv).Fields(5) = Mid(bloc1cps.Fields(3), 1, 1)
            Else
                fsessv(indfsessv).Fields(4) = ""
                fsessv(indfsessv).Fields(5) = ""
            End If
            fsessv(indfsessv).Fields(6) = facfse.ident.idstructure
        End If
        mef_1211 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1212() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        ReDim fsessv(indfsessv).Fields(0)
        fsessv(indfsessv).FieldsCount = 1
        fsessv(indfsessv).Type = 1212
        ' An empty datpres yields an empty field instead of reaching CDate, so this record is
        ' always appended.
        If facfse.ident.datpres = "" Then
            fsessv(indfsessv).Fields(0) = ""
        Else
            fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000")
        End If
        mef_1212 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1213() As Object
        If facfse.ident.idprescripteur <> "" Then
            indfsessv = ajouteindfsessv(indfsessv)
            ReDim fsessv(indfsessv).Fields(7)
            fsessv(indfsessv).FieldsCount = 8
            fsessv(indfsessv).Type = 1213
            fsessv(indfsessv).Fields(0) = Left(facfse.ident.idprescripteur, 8)
            fsessv(indfsessv).Fields(1) = Right(facfse.ident.idprescripteur, 1)
            ' The "00" format pads a numeric specialty to two digits, e.g. 5 becomes "05".
            fsessv(indfsessv).Fields(2) = VB6.Format(facfse.ident.speciaprescripteur, "00")
            fsessv(indfsessv).Fields(3) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000")
            fsessv(indfsessv).Fields(4) = facfse.ident.idprescription
            ' Unlike mef_1211, noRPPS is always used here, split into its first 10 characters and
            ' its last one.
            fsessv(indfsessv).Fields(5) = Left(facfse.ident.noRPPS, 10)
            fsessv(indfsessv).Fields(6) = Right(facfse.ident.noRPPS, 1)
            fsessv(indfsessv).Fields(7) = facfse.ident.idstructure
        End If
        mef_1213 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1214() As Object
        ' Same layout as mef_1213, but written only when the benevole flag is also True.
        If facfse.ident.idprescripteur <> "" And facfse.ident.benevole = True Then
            indfsessv = ajouteindfsessv(indfsessv)
            ReDim fsessv(indfsessv).Fields(7)
            fsessv(indfsessv).FieldsCount = 8
            fsessv(indfsessv).Type = 1214
            fsessv(indfsessv).Fields(0) = Left(facfse.ident.idprescripteur, 8)
            fsessv(indfsessv).Fields(1) = Right(facfse.ident.idprescripteur, 1)
            fsessv(indfsessv).Fields(2) = VB6.Format(facfse.ident.speciaprescripteur, "00")
            fsessv(indfsessv).Fields(3) = VB6.Format(CDate(facfse.ident.datpres), "yyyymmdd0000")
            fsessv(indfsessv).Fields(4) = facfse.ident.idprescription
            fsessv(indfsessv).Fields(5) = Left(facfse.ident.noRPPS, 10)
            fsessv(indfsessv).Fields(6) = Right(facfse.ident.noRPPS, 1)
            fsessv(indfsessv).Fields(7) = facfse.ident.idstructure
        End If
        mef_1214 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1220() As Object
        ' Appended only when a day count is present; the end date is formatted as year, month,
        ' day, hour and minute.
        If facfse.ident.atnbjours <> "" Then
            indfsessv = ajouteindfsessv(indfsessv)
            ReDim fsessv(indfsessv).Fields(1)
            fsessv(indfsessv).FieldsCount = 2
            fsessv(indfsessv).Type = 1220
            fsessv(indfsessv).Fields(0) = facfse.ident.atnbjours
            fsessv(indfsessv).Fields(1) = VB6.Format(facfse.ident.atdatefin, "yyyymmddhhnn")
        End If
        mef_1220 = CShort(1)
    End Function
    '------------------------------------------------------
    Public Function mef_1230() As Object
        ' Left with length 1 keeps only the first character of the origin, so longer values are
        ' cut.
        If facfse.ident.origine_prescription.Length > 0 Then
            indfsessv = ajouteindfsessv(indfsessv)
            ReDim fsessv(indfsessv).Fields(0)
            fsessv(indfsessv).FieldsCount = 1
            fsessv(indfsessv).Type = 1230
            fsessv(indfsessv).Fields(0) = Left(facfse.ident.origine_prescription, 1)
        End If

        mef_1230 = CShort(1)
    End Function
End Module
