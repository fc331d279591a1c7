' Computes a reimbursement rate for a billed service and its justification code, returning 1 on
' success or a negative error code. It checks the regime, prescription type and specialty,
' confirms the service code exists in the prestations table, then gets the care date from
' rech_date_AMO. Candidate rates come back through ByRef arguments from tauxassurance, tauxindiv
' and then tauxauxphar or tauxprescrip, and several early exits settle the rate outright.
' Otherwise the highest candidate wins, with ties settled by flags on facfse.ident, and the
' results return in taux and codjustif.
Option Explicit On
Imports System.Data.OleDb
Imports System.ServiceModel
Imports System.Math

Partial Module Tauremb

    ''' <summary>
    ''' Returns -4 for a bad regime, -2 for a bad prescription type, -6 for a bad specialty and -9
    ''' for an unknown service code, or passes on a helper's negative code. codjustif is read as an
    ''' input before it is overwritten.
    ''' </summary>
    Function tauxremb(ByRef regimepatient As Short, ByRef typresc As String, ByRef specia As Object, ByRef remcc As Object,
            remald As Object, remacc As Object, ByRef remdatexec As Object,
            ByRef remdatnai As Object, ByRef remdatpresc As Object, ByRef datfac As Object,
            ByRef remdatderprest As Object, ByRef acteisole As Object, ByRef prestaremb As Object,
            ByRef remcoeffk As Object, ByRef rembudget As Object, ByRef remactexo As Object,
            ByRef remtraitexo As Object, ByRef remtrentej As Object,
            ByRef taux As Short, ByRef tauxcom As Object, ByRef codjustif As Short) As Short
        Dim nat, naturasecond, natsav As Short
        Dim tauxsecond, tauxat, tauxbase, tauxav As Short
        Dim codjustifsecond As Short
        Dim datesoins As Date
        Dim gd_SQL As String

        ' Module-level copies that are later passed to the rate helpers.
        wregimpat = regimepatient
        wcodcouv = remcc

        ' Blank ALD or accident flags become "N", so later tests against "O" fail.
        If remald = "" Then remald = "N"
        If remacc = "" Then remacc = "N"

        If Not IsNumeric(wregimpat) Then tauxremb = -4 : Exit Function
        If wregimpat = 0 Or wregimpat > 99 Then tauxremb = -4 : Exit Function

        ' "D" and "B" pass this check but reach Case Else below and return -2.
        If typresc <> "A" And typresc <> "R" And typresc <> "H" And typresc <> "D" And typresc <> "B" Then
            tauxremb = 2 * -1
            Exit Function
        End If

        If Not IsNumeric(specia) Then tauxremb = -6 : Exit Function
        If specia = 0 Or specia > 80 Then tauxremb = -6 : Exit Function

        ' Single quotes are doubled to escape the SQL literal. Only the record's existence is
        ' checked, and its fields are never read.
        gd_SQL = " select * from prestations where code = '" & Strings.Replace(Trim(prestaremb), "'", "''") & "'"
        snapspec = bdd.OpenRecordset(gd_SQL, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapspec.EOF And snapspec.BOF Then
            tauxremb = -9 : taux = 0 : codjustif = 0
            snapspec.Close() : snapspec = Nothing
            Exit Function
        End If

        snapspec.MoveFirst()
        snapspec.Close() : snapspec = Nothing

        taux = 0
        tauxat = 0
        tauxsecond = 0
        tauxbase = 0
        tauxav = 0
        tauxremb = 0

        nat = 0
        naturasecond = 0
        codjustifsecond = 0


        ' Fills datesoins through its ByRef argument.
        res = rech_date_AMO(remdatexec, remdatpresc, datfac, typresc, specia, acteisole, remdatderprest, datesoins, CStr(regimepatient))

        If res < 0 Then tauxremb = res : Exit Function
        wcodcouv = ""
        res = tauxassurance(wregimpat, typresc, wcodcouv, remald, remacc, datesoins, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, tauxbase, tauxsecond, tauxav, nat, codjustifsecond, naturasecond)

        If res < 0 Then tauxremb = res : Exit Function

        ' A base rate of 100 ends the calculation with justification nat.
        If tauxbase = 100 Then taux = tauxbase : codjustif = nat : tauxremb = 1 : Exit Function

        res = tauxindiv(regimepatient, typresc, remcc, remald, remacc, datesoins, prestaremb, specia, tauxat, tauxcom, natsav)

        If res < 0 Then tauxremb = res : Exit Function
        ' A tauxat of -1 from tauxindiv gives a rate of 0.
        If tauxat = -1 Then taux = 0 : codjustif = natsav : tauxremb = 1 : Exit Function


        If Trim(prestaremb) = "HN" Or Trim(prestaremb) = "PHN" Then
            taux = 0 : codjustif = natsav : tauxremb = 1 : Exit Function
        End If

        ' codjustif still holds the caller's value here; 7 forces 100 and keeps it.
        If codjustif = 7 Then
            taux = 100 : tauxremb = 1 : Exit Function
        End If

        If Trim(prestaremb) = "PAV" Then
            taux = 0 : codjustif = natsav : tauxremb = 1 : Exit Function
        End If


        ' An individual rate of 100 wins at once unless matfse or acctfse is "O", in which case
        ' the tie rules below apply.
        If tauxat = 100 And facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
            taux = tauxat : codjustif = natsav : tauxremb = 1 : Exit Function
        End If

        If codjustif = 999 Then
            taux = 100 : tauxremb = 1 : Exit Function
        End If

        Select Case typresc

            Case "A", "H"

                ' Only these specialties are accepted for types "A" and "H".
                Select Case specia

                    Case 24, 26, 27, 28, 29, 50

                        res = tauxauxphar(wregimpat, typresc, wcodcouv, remacc, datesoins, remdatnai, prestaremb, rembudget, remactexo, remtraitexo, remtrentej, tauxbase, tauxsecond, tauxav, nat, codjustifsecond, naturasecond)
                        If res < 0 Then tauxremb = res : Exit Function

                    Case Else

                        tauxremb = -6 : Exit Function

                End Select

            Case "R"

                ' pour info txvp = tauxsecond et natvp = naturasecond
                res = tauxprescrip(wregimpat, typresc, wcodcouv, remald, remacc, datesoins, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, tauxbase, tauxsecond, tauxav, nat, codjustifsecond, naturasecond)
                If res < 0 Then tauxremb = res : Exit Function

            Case Else

                tauxremb = -2 : Exit Function

        End Select

        ' Under regime 4 with the _100_medecin_sncf flag, specialties 1, 22 and 23 with no
        ' secondary justification get code 6 at 100.
        If specia = 1 Or specia = 22 Or specia = 23 Then
            If wregimpat = 4 And facfse.ident._100_medecin_sncf Then
                If codjustifsecond = 0 Then
                    codjustifsecond = 6 : tauxsecond = 100
                End If
            End If
        End If

        ' Keeps the caller's code for the tauxav branch, because codjustif is replaced next.
        Dim res_codjustif As Short
        res_codjustif = codjustif
        taux = tauxat
        codjustif = natsav

        ' Example: with tauxat 70 and tauxbase 70, the base rate takes over, with nat, only when
        ' matfse or acctfse is "O".
        If tauxbase > taux Or (tauxbase = taux And (facfse.ident.matfse = "O" Or facfse.ident.acctfse = "O")) Then
            taux = tauxbase : codjustif = nat
        End If
        If tauxsecond > taux Then
            taux = tauxsecond : codjustif = codjustifsecond
        End If
        ' tauxav wins when it is higher. On a tie it wins only if the FSE is not validated, not
        ' without a card, and not in degraded mode without the card present.
        If tauxav > taux Or (tauxav = taux And (facfse.ident.fsevalid <> "O" And Not facfse.ident.fsesansvitale And Not (facfse.ident.mode_degrade And Not vitale_presente))) Then
            taux = tauxav
            If facfse.ident.fsevalid <> "O" Then
                If Not facfse.ident.fsesansvitale Then
                    ' With no secondary nature, input codes 1, 3, 5, 6, 7, or 4 with ALD, keep
                    ' their code and raise the rate to 100; code 9 sets 80. When fsesansvitale is
                    ' set, the earlier code stays.
                    If (naturasecond = 0 And (res_codjustif = 1 Or res_codjustif = 3 Or (res_codjustif = 4 And remald = "O") Or res_codjustif = 5 Or res_codjustif = 6 Or res_codjustif = 7 Or res_codjustif = 9)) Then
                        codjustif = res_codjustif
                        If (codjustif = 4 And remald = "O") Or codjustif = 3 Or codjustif = 1 Or codjustif = 5 Or res_codjustif = 6 Or codjustif = 7 Then taux = 100
                        If codjustif = 9 Then taux = 80
                    Else
                        codjustif = naturasecond
                    End If
                End If
            Else
                codjustif = naturasecond
            End If
        End If

        tauxremb = 1

    End Function
End Module
