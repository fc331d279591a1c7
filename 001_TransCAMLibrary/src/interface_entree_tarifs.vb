' Reads and edits tariff and act data held in DAO recordsets, and forwards other tariff, update
' and lookup requests unchanged to mtesttarifs, majbaseref and donfds. Most queries are built as
' text in the shared sqlstr variable, with single quotes in text arguments doubled, so the next
' method that uses sqlstr overwrites the query text of the previous one. The current practitioner
' comes from structures_publiques_cps.identtableprat. Amount overrides go into the in-memory
' facfse invoice structures and the list of modified acts goes into the tcecini ini file, not into
' the database.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module interface_entree_tarifs

    ''' <summary>
    ''' Finds the practitioner's CCAM_Praticien row for this act, activity, phase and exact current
    ''' amount, asks the user for a new amount and saves it. It returns True only when a row was
    ''' found and a non-empty amount was entered. It returns False when no row matches, for example
    ''' when the stored amount differs from montant, or when the answer is empty.
    ''' </summary>
    Public Function modifierMontantPersonnelActe(ByVal datePrestation As Date, _
                                                 ByVal act As String, _
                                                 ByVal montant As Decimal, _
                                                 ByVal Defaut_Activite As String, _
                                                 ByVal Defaut_Phase As String) As Boolean

        ' Passed to CCAM_RecupMontant; this method never reads it afterwards.
        Dim m_MontantDefaut As Boolean = False

        ' Amount is part of the match, so if a stored 23.00 is looked up with montant 25 no row is
        ' found and nothing is prompted.
        Dim sRec As DAO.Recordset = CCAM_db.OpenRecordset("select * from CCAM_Praticien " & _
                                                          "where idps = " & structures_publiques_cps.identtableprat & " " & _
                                                          "and code_acte = '" & Replace(act, "'", "''") & "' " & _
                                                          "and montant = " & Mt2SQl(montant) & " " & _
                                                          "and activite = '" & Replace(Defaut_Activite, "'", "''") & "' " & _
                                                          "and phase = '" & Replace(Defaut_Phase, "'", "''") & "' ")

        If Not sRec.EOF Then
            ' InputBox gives an empty string on Cancel. The box is prefilled with the stored
            ' amount formatted to two decimals.
            Dim montantActe As String = InputBox("Indiquez votre montant personnel en Euros pour l'acte '" & act & "' : ", _
                                                 "TransCAM", _
                                                 VB6.Format(sRec.Fields("montant").Value, "0.00"))
            ' An empty answer leaves the row unchanged and falls through to return False.
            If montantActe <> "" Then
                Dim m_Efface As Boolean = False
                ' Existence is checked at today's date, while the reference amount below is
                ' fetched for datePrestation.
                If CCAMmod.CCAM_ActeExiste(Today, sRec.Fields("code_acte").Value) Then
                    ' m_Efface is set only when the stored amount equals the CCAM reference amount
                    ' for the act, activity, phase and date.
                    If (CCAMmod.CCAM_RecupMontant(sRec.Fields("code_acte").Value, _
                                          Defaut_Activite, _
                                          Defaut_Phase, _
                                          datePrestation, _
                                          m_MontantDefaut) = sRec.Fields("montant").Value) Then
                        m_Efface = True
                    End If
                End If

                '' maj du montant
                sRec.Edit()
                ' Val only reads a period as decimal separator and stops at the first character it
                ' cannot read, so "12.50abc" gives 12.5 and text with no leading number gives 0.
                sRec.Fields("montant").Value = Val(MontantVirgule2Point(montantActe))
                sRec.Update()

                If m_Efface Then
                    '' on cree un enregistrement si est identique au tarif CCAM
                    sRec.AddNew()
                    sRec.Fields("idps").Value = structures_publiques_cps.identtableprat
                    sRec.Fields("code_acte").Value = act
                    sRec.Fields("activite").Value = Defaut_Activite
                    sRec.Fields("phase").Value = Defaut_Phase
                    sRec.Fields("libelle").Value = CCAMmod.CCAM_RecupLibelle(False, act)
                    sRec.Fields("libelle_long").Value = CCAMmod.CCAM_RecupLibelle(True, act)
                    sRec.Fields("montant").Value = montant
                    sRec.Fields("acteperso").Value = True
                    sRec.Fields("frequence").Value = 0
                    sRec.Update()
                End If

                sRec.Close()
                Return True


            End If
        End If
        sRec.Close()
        Return False

    End Function

    ''' <summary>
    ''' Maintains the T153 entry for a prestation. A "bare" row is one whose acteccam, justifexo and
    ''' natureassu are all empty or null. When the prestation is excluded and no bare row exists, a
    ''' row holding only the prestation is added, but only if the prestation has no T153 row at all.
    ''' When it is not excluded and a bare row exists, that row is deleted. In every other case the
    ''' table is left as it is.
    ''' </summary>
    Public Sub mettreAJour_15_3_Acte(ByVal prestation As String, ByVal exclueDuParcoursDeSoins As Boolean)

        sqlstr = "select * from T153 " & _
            "where prestation='" & Replace(prestation, "'", "''") & "' " & _
            "and (acteccam='' or acteccam is null) and (justifexo='' or justifexo is null) and (natureassu='' or natureassu is null)"

        ' A snapshot cannot be edited, which is why the adding and deleting branches reopen the
        ' query as a dynaset.
        Dim Rec As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Rec.EOF And Rec.BOF Then

            If exclueDuParcoursDeSoins Then

                Rec.Close()
                Rec = Nothing

                sqlstr = "select * from T153 " & _
                            "where prestation='" & Replace(prestation, "'", "''") & "'"
                Rec = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' Any existing row for the prestation, even one with acteccam or the other columns
                ' filled, prevents the insert.
                If Rec.EOF And Rec.BOF Then

                    Rec.Close()
                    Rec = Nothing

                    sqlstr = "select * from T153 " & _
                            "where prestation='" & Replace(prestation, "'", "''") & "'"
                    Rec = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    Rec.AddNew()
                    Rec.Fields("prestation").Value = prestation
                    Rec.Update()

                End If

            End If

        Else
            If Not exclueDuParcoursDeSoins Then
                Rec.Close()
                Rec = Nothing
                ' Reuses the bare-row query in sqlstr; Delete removes only the current (first)
                ' matching row.
                Rec = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                Rec.Delete()
            End If

        End If

        Rec.Close()
        Rec = Nothing

    End Sub

    ''' <summary>
    ''' Chooses between the old price and the current price for entry indicesaisie of saisiefse.
    ''' ANCIEN_PRIX_ACTE is returned only when both old-price columns are non-null, the entry date
    ''' and the end date are both valid dates, and the entry date is not after the end date. Every
    ''' other case returns PRIX_ACTE. Both ByRef arguments are only read.
    ''' </summary>
    Public Function tarifactuelselondate(ByRef SP_Rs As DAO.Recordset, ByRef indicesaisie As Short) As Double

        If IsDBNull(SP_Rs.Fields("ANCIEN_PRIX_ACTE").Value) _
            Or IsDBNull(SP_Rs.Fields("ANCIEN_PRIX_DATE_FIN").Value) Then

            tarifactuelselondate = CDbl(SP_Rs.Fields("PRIX_ACTE").Value)

        Else

            If saisiefse(indicesaisie).datesaisie = "" Then

                tarifactuelselondate = CDbl(SP_Rs.Fields("PRIX_ACTE").Value)

            Else

                If IsDate(saisiefse(indicesaisie).datesaisie) Then
                    If IsDate(SP_Rs.Fields("ANCIEN_PRIX_DATE_FIN").Value) Then
                        ' DateDiff counts days from the entry date to the end date. An entry on
                        ' the end day gives 0 and still takes the old price, while one a day later
                        ' gives -1 and takes PRIX_ACTE.
                        If DateDiff(DateInterval.Day, CDate(saisiefse(indicesaisie).datesaisie), CDate(SP_Rs.Fields("ANCIEN_PRIX_DATE_FIN").Value)) >= 0 Then
                            tarifactuelselondate = CDbl(SP_Rs.Fields("ANCIEN_PRIX_ACTE").Value)
                        Else
                            tarifactuelselondate = CDbl(SP_Rs.Fields("PRIX_ACTE").Value)
                        End If
                    Else
                        tarifactuelselondate = CDbl(SP_Rs.Fields("PRIX_ACTE").Value)
                    End If
                Else
                    tarifactuelselondate = CDbl(SP_Rs.Fields("PRIX_ACTE").Value)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' This Sub and the two that follow pass their arguments unchanged to mtesttarifs.
    ''' </summary>
    Public Sub testSituations(ByVal nomfichierexport As String, _
                              ByVal regimeDebut As String, _
                              ByVal regimeFin As String)
        mtesttarifs.testSituations(nomfichierexport, regimeDebut, regimeFin)
    End Sub

    Public Sub testActes()
        mtesttarifs.testActes()
    End Sub

    Public Sub recopieTarifs(ByVal specialiteDebut As String, ByVal specialiteFin As String)
        mtesttarifs.recopieTarifs(specialiteDebut, specialiteFin)
    End Sub

    ''' <summary>
    ''' These majbase wrappers each call the majbaseref routine of the same name, with no arguments.
    ''' </summary>
    Public Sub majbase_maj20170501()
        majbaseref.majbase_maj20170501()
    End Sub

    Public Sub majbase_maj20170701()
        majbaseref.majbase_maj20170701()
    End Sub

    Public Sub majbase_majCompatibilitePrestations_1_40_11()
        ' The Boolean argument is fixed to False here, so callers of this wrapper cannot choose
        ' it; the same holds for majbase_maj20180401.
        majbaseref.majbase_majCompatibilitePrestations_1_40_11(False)
    End Sub

    Public Sub majbase_maj20171001()
        majbaseref.majbase_maj20171001()
    End Sub

    Public Sub majbase_maj20171101()
        majbaseref.majbase_maj20171101()
    End Sub

    Public Sub majbase_maj20180101()
        majbaseref.majbase_maj20180101()
    End Sub

    Public Sub majbase_maj20180401()
        majbaseref.majbase_maj20180401(False)
    End Sub

    Public Sub majbase_majFR81()
        majbaseref.majbase_majFR81()
    End Sub

    Public Sub majbase_maj20180601()
        majbaseref.majbase_maj20180601()
    End Sub

    Public Sub majbase_teleconsultation()
        ' Calls a majbaseref routine whose name differs from this wrapper's name.
        majbaseref.ajout_actes_teleconsultation()
    End Sub

    Public Sub majbase_majprixprest(ByVal prestation As String, ByVal sup As Boolean, ByVal specia As Integer, ByVal zonetarif As Integer, ByVal prixconv As Double, ByVal prixauto As Double, ByVal convention As Integer, ByVal majornuit As Double, ByVal majordjf As Double, ByVal debutvalid As Date, ByVal finvalid As Date, Optional ByVal selectionZoneTarifaire As Boolean = False, Optional ByVal selectionConvention As Boolean = False, Optional dansIntervalleDate As Boolean = False)
        ' All arguments, including the optional selection and date-range flags, are passed through
        ' unchanged.
        majbaseref.majbase_majprixprest(prestation, sup, specia, zonetarif, prixconv, prixauto, convention, majornuit, majordjf, debutvalid, finvalid, selectionZoneTarifaire, selectionConvention, dansIntervalleDate)
    End Sub

    ''' <summary>
    ''' Deletes the first prixprest row, in the table whose name ends with posteuro, that matches
    ''' specialty, trimmed prestation and tariff zone. It returns True when a row was deleted and
    ''' False when none matched.
    ''' </summary>
    Public Function supprimerTarif(ByVal specialite As Integer, _
                                   ByVal prestation As String, _
                                   ByVal zoneTarifaire As Integer) As Boolean


        ' The zone is formatted on three digits and the last two are kept, so 5 gives "005" and
        ' then "05", which matches zonetarif 5. A zone of 123 gives "23", so the hundreds digit is
        ' dropped.
        sqlstr = "select * from prixprest" & posteuro & " where specia=" & specialite & " and prestation='" & Replace(Trim(prestation), "'", "''") & "' " & _
                 "and zonetarif=" & Mid(VB6.Format(zoneTarifaire, "000"), 2, 2) & ""
        Dim Rec As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not (Rec.EOF And Rec.BOF) Then
            '' on supprime le prix de la prestation
            Rec.Delete()
            Rec.Close()
            Return True
        End If

        Rec.Close()
        Return False

    End Function

    Public Sub majbase_majsaisieactes(ByVal acte As String, ByVal sup As Boolean, ByVal acte_saisi As String, ByVal special As String, ByVal acte_equiv As String, ByVal prix_acte As Double, ByVal coef_autorise As Boolean, Optional ByVal debutvalid As Date = Nothing, Optional ByVal justePrix As Boolean = True, Optional ByVal utiliseOptionsAvancees As Boolean = False, Optional ByVal presenceListe As Boolean = False, Optional ByVal complementPrestation As String = "", Optional ByVal qualificatif_depense As String = "", Optional ByVal ancien_prix As String = "")
        majbaseref.majbase_majsaisieactes(acte, sup, acte_saisi, special, acte_equiv, prix_acte, coef_autorise, debutvalid, justePrix, utiliseOptionsAvancees, presenceListe, complementPrestation, qualificatif_depense, ancien_prix)
    End Sub

    Public Structure tSpecialite
        Public code As Integer
        Public libelle As String
    End Structure

    ''' <summary>
    ''' Returns the specialites table ordered by code. When the table is empty the result is an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Function getListeSpecialites() As List(Of tSpecialite)

        Dim m_Retour As New List(Of tSpecialite)

        sqlstr = "select * from specialites order by code"
        Dim m_Rec As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If (m_Rec.EOF And m_Rec.BOF) Then
            m_Rec.Close()
            Return m_Retour
        End If

        m_Rec.MoveFirst()
        While Not m_Rec.EOF
            Dim m_Requete As New tSpecialite
            m_Requete.code = m_Rec.Fields("code").Value
            m_Requete.libelle = m_Rec.Fields("libelle").Value

            m_Retour.Add(m_Requete)
            m_Rec.MoveNext()
        End While

        m_Rec.Close()
        Return m_Retour

    End Function

    ''' <summary>
    ''' One row of the actes table. Every field except prixActe holds text, and dateFse is in
    ''' dd/mm/yyyy form.
    ''' </summary>
    Public Structure tInfosActe

        Public noFse As String

        Public prestation As String

        Public prixActe As Double

        Public monnaie As String

        Public dateFse As String

        Public coefficient As String

        Public quantite As String

        Public diviseur As String

        Public patient As String

    End Structure

    ''' <summary>
    ''' Lists the current practitioner's acts for one FSE date, ordered by ident. Unlike the other
    ''' list functions here, it returns Nothing rather than an empty list when there are no rows, so
    ''' callers must test for Nothing.
    ''' </summary>
    Public Function getListeActesPraticienCourant(ByVal dateFse As String) As List(Of tInfosActe)

        ' dateFse is parsed with CDate using the local format, then written as mm/dd/yyyy between
        ' # signs, which is the order Jet date literals expect. Str puts a leading space before a
        ' positive number, and Trim removes it.
        sqlstr = "select * from actes where " & _
                 "datefse=#" & VB6.Format(CDate(dateFse), "mm/dd/yyyy") & "# and idps=" & Trim(Str(structures_publiques_cps.identtableprat)) & " " & _
                 "order by ident"

        Dim m_rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If (m_rs.BOF And m_rs.EOF) Then
            'Pas d'information
            m_rs.Close()
            Return Nothing
        End If

        Dim m_Retour As New List(Of tInfosActe)

        While Not m_rs.EOF
            Dim m_Lign As New tInfosActe()
            m_Lign.noFse = videsinull(m_rs.Fields("nofse"))
            m_Lign.prestation = videsinull(m_rs.Fields("prestation"))
            m_Lign.prixActe = zerorsinull(m_rs.Fields("prixacte"))
            ' Only "F" is kept as stored; any other value, including empty, is replaced by
            ' sigleeuro.
            If videsinull(m_rs.Fields("monnaie")) = "F" Then
                m_Lign.monnaie = videsinull(m_rs.Fields("monnaie"))
            Else
                m_Lign.monnaie = sigleeuro
            End If
            m_Lign.dateFse = VB6.Format(videsinull(m_rs.Fields("Datefse")), "dd/mm/yyyy")
            m_Lign.coefficient = videsinull(m_rs.Fields("coefficient"))

            m_Lign.quantite = videsinull(m_rs.Fields("quantite"))
            m_Lign.diviseur = videsinull(m_rs.Fields("diviseur"))
            m_Lign.patient = videsinull(m_rs.Fields("patient"))
            m_Retour.Add(m_Lign)

            m_rs.MoveNext()
        End While

        m_rs.Close()
        Return m_Retour

    End Function

    ''' <summary>
    ''' One saisie_actes row. The old price and its end date are kept as text, so
    ''' tarifactuelselondate-style date checks must parse them.
    ''' </summary>
    Public Structure tPrixActe

        Public codeActeSaisi As String

        Public codeActe As String

        Public coef_autorise As Boolean

        Public pasliste As Boolean

        Public acte_equivalent As String

        Public prixActe As Double

        Public complementPrestation As String

        Public qualificatifDepense As String

        Public ancienPrixActe As String

        Public ancienPrixDateFin As String

    End Structure

    ''' <summary>
    ''' Builds an optional WHERE clause from the three filters and returns the matching saisie_actes
    ''' rows, or an empty list when none match. With all filters empty it returns the whole table.
    ''' For example, specialite "01", toutesSpecialites True and code "C" give: where
    ''' (specialite='01' or specialite='ALL') and acte_saisi='C'.
    ''' </summary>
    Public Function getListeActesNGAPSpecialite(ByVal specialite As String, _
                                                ByVal toutesSpecialites As Boolean, _
                                                ByVal codeActeSaisi As String, _
                                                ByVal ordonneSpecialite As Boolean) As List(Of tPrixActe)


        Dim m_Retour As New List(Of tPrixActe)

        sqlstr = "select distinct * from saisie_actes" & posteuro

        If specialite.Length > 0 Or toutesSpecialites Or codeActeSaisi.Length > 0 Then sqlstr += " where "

        If specialite.Length > 0 Then
            If toutesSpecialites Then
                ' The parentheses make the acte_saisi condition apply to both specialty
                ' alternatives; without them it would bind only to specialite='ALL'.
                sqlstr += "("
            End If
            sqlstr += "specialite='" & Replace(specialite, "'", "''") & "'"

        End If

        If toutesSpecialites Then
            If specialite.Length > 0 Then
                sqlstr += " or "
            End If

            sqlstr += "specialite='ALL'"
            If specialite.Length > 0 Then
                sqlstr += ")"
            End If

        End If

        If codeActeSaisi.Length > 0 Then

            If specialite.Length > 0 Or toutesSpecialites Then
                sqlstr += " and "
            End If

            sqlstr += "acte_saisi='" & Replace(codeActeSaisi, "'", "''") & "'"

        End If

        If ordonneSpecialite Then
            sqlstr += " order by specialite"
        End If

        Dim m_Rec As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If (m_Rec.EOF And m_Rec.BOF) Then
            'Pas de prestation 
            m_Rec.Close()
            Return m_Retour
        End If

        While Not m_Rec.EOF

            Dim m_acte As New tPrixActe()
            m_acte.codeActeSaisi = m_Rec.Fields("acte_saisi").Value
            m_acte.codeActe = videsinull(m_Rec.Fields("acte"))
            m_acte.coef_autorise = m_Rec.Fields("coef_autorise").Value
            m_acte.pasliste = m_Rec.Fields("pasliste").Value
            m_acte.acte_equivalent = videsinull(m_Rec.Fields("acte_equiv"))
            m_acte.prixActe = m_Rec.Fields("prix_acte").Value
            m_acte.complementPrestation = videsinull(m_Rec.Fields("complement_prest"))
            m_acte.qualificatifDepense = videsinull(m_Rec.Fields("qualif_depense"))
            m_acte.ancienPrixActe = videsinull(m_Rec.Fields("ancien_prix_acte"))
            m_acte.ancienPrixDateFin = videsinull(m_Rec.Fields("ANCIEN_PRIX_DATE_FIN"))
            m_Retour.Add(m_acte)
            m_Rec.MoveNext()

        End While

        m_Rec.Close()
        Return m_Retour


    End Function

    ''' <summary>
    ''' These wrappers return the donfds result for the same argument unchanged.
    ''' </summary>
    Public Function groupefonctionnelgeneral_lib(ByRef presta As String) As String
        Return donfds.groupefonctionnelgeneral(presta)
    End Function

    Public Function groupefonctionneldetail_lib(ByRef presta As String) As String
        Return donfds.groupefonctionneldetail(presta)
    End Function

    Public Function estsoinsdentaires_lib(ByRef presta As String) As Boolean
        Return donfds.estsoinsdentaires(presta)
    End Function

    Public Function estforfaitdentaireCMU_lib(ByRef presta As String) As Boolean
        Return donfds.estforfaitdentaireCMU(presta)
    End Function

    Public Function typenomenclature_lib(ByRef presta As String) As String
        Return donfds.typenomenclature(presta)
    End Function

    Public Function forcagerembamoacteNGAP_lib(ByVal indice) As Boolean
        Return donfds.forcagerembamoacteNGAP(indice)
    End Function

    Public Sub recopieentente_lib(ByVal indice1, ByVal indice2)
        donfds.recopieentente(indice1, indice2)
    End Sub

    ''' <summary>
    ''' Sets or clears a forced AMO refund amount on one NGAP or CCAM line of facfse. When forcing,
    ''' the amount must be numeric, zero or more, and not above the line's paid amount; otherwise a
    ''' message is shown and nothing changes. An amount equal to the paid amount passes the check.
    ''' Any other eTypePresta value changes nothing.
    ''' </summary>
    Public Sub forcageMontantPresta(ByVal forcageAMO As Boolean, _
                                    ByVal montant As String, _
                                    ByVal m_TypePresta As eTypePresta, _
                                    ByVal numPresta As Integer, _
                                    ByVal lignePresta As Integer, _
                                    ByVal partAmo As Double)

        If forcageAMO Then

            If Not IsNumeric(montant) Then
                MsgBox("Montant remboursable par l'AMO non numérique")
                Exit Sub
            End If

            If Val(montant) < 0 Then
                MsgBox("Montant remboursable par l'AMO invalide")
                Exit Sub
            End If

            Select Case m_TypePresta

                Case eTypePresta.ModeNGAP
                    ' For NGAP lines the check reads wprest at lignePresta, but the value is
                    ' written to prest at numPresta, so both indexes must point to the same act.
                    If Val(montant) > facfse.wprest(lignePresta).wmontantpaye Then
                        MsgBox("Le montant remboursable par l'AMO ne peut être supérieur ou égal au montant payé")
                        Exit Sub
                    End If

                Case eTypePresta.modeccam
                    If Val(montant) > facfse.wprestCCAM(lignePresta).wmontantpaye Then
                        MsgBox("Le montant remboursable par l'AMO ne peut être supérieur ou égal au montant payé")
                        Exit Sub
                    End If

            End Select


            Select Case m_TypePresta


                Case eTypePresta.ModeNGAP
                    facfse.prest(numPresta).rembamo = montant
                    rmp5forcageacteNGAP(numPresta)


                Case eTypePresta.modeccam
                    facfse.wprestCCAM(lignePresta).wrembamoforce = montant
                    ' Flag 4 of wdonneeforcee marks the CCAM refund as forced, and it is cleared
                    ' again in the non-forcing branch.
                    facfse.wprestCCAM(lignePresta).wdonneeforcee(4) = True

            End Select
        Else


            Select Case m_TypePresta

                Case eTypePresta.ModeNGAP
                    ' Clearing the forcing restores the computed AMO share passed in as partAmo.
                    facfse.prest(numPresta).rembamo = partAmo
                    enleve5forcageacteNGAP(numPresta)

                Case eTypePresta.modeccam
                    facfse.wprestCCAM(lignePresta).wrembamoforce = partAmo
                    facfse.wprestCCAM(lignePresta).wdonneeforcee(4) = False

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Appends an act code to the comma-separated actesNGAPModifies entry in the general section of
    ''' the tcecini ini file. For example, "C,V" plus "G" gives "C,V,G", and an empty entry gives
    ''' "G". The same code can be added more than once.
    ''' </summary>
    Public Sub majActesModifies(ByVal acte As String)

        Dim s As Integer
        Dim tampon As String = Space(255)
        Dim listeActes As String
        Dim sectionIni As String = "general"
        Dim cleIni As String = "actesNGAPModifies"
        ' GetPrivateProfileString returns the number of characters copied into the 255-character
        ' buffer. A stored list longer than 254 characters therefore comes back cut, and is
        ' written back in that shortened form.
        s = GetPrivateProfileString(sectionIni, cleIni, "", tampon, 255, tcecini)
        listeActes = Trim(Left(tampon, s))
        If listeActes.Length > 0 Then
            listeActes += ","
        End If
        listeActes = listeActes & acte
        s = WritePrivateProfileString(sectionIni, cleIni, listeActes, tcecini)

    End Sub

End Module
