' Reads a stored electronic claim, held as a sequence of typed SSV blocks in database rows, into
' invoice data. The instance method lireFacture walks a recordset and copies chosen block fields
' into the class's public string fields. The shared path opens the patient header row and the
' unsigned block rows for one FSE number, then LireFactureDansFacFSE decodes the blocks in row
' order into a Strfse.facture. While decoding, it also fills the saisiefse table, which groups
' prestations under their main act. Block order carries meaning, because act blocks open
' prestations that later date, justification and detail blocks attach to. Option Compare Text
' makes every string comparison here case-insensitive.
Option Compare Text

Public Class FSE

    ''' <summary>
    ''' These fields hold raw block text as lireFacture reads it, with no conversion to numbers or
    ''' dates. A field whose block type is absent keeps whatever value it held before.
    ''' </summary>
    Public num_facturation As String
    Public date_facturation As String
    Public immatriculation_assure As String
    Public cle_immatriculation_assure As String
    Public immatriculation_beneficiaire As String
    Public cle_immatriculation_beneficiaire As String
    Public date_naissance_beneficiaire As String
    Public rang_naissance_beneficiaire As String
    Public montant_RO_demande As String
    Public montant_RC_demande As String
    ''' <summary>
    ''' This is the one derived field: lireFacture computes it as the global amount minus the two
    ''' requested amounts.
    ''' </summary>
    Public montant_part_assure As String
    Public montant_global As String
    Public operateurAMC As String
    Public contexteAMC As String
    Public organismeAMO As String
    Public organismeAMC As String
    Public type_contrat_AMC As String
    Public num_ps As String
    Public id_ps As String
    Public specialite_ps As String

    ''' <summary>
    ''' rs must hold at least one row, because MoveFirst is called unconditionally. Each row's
    ''' SFSE_SSVBLOC buffer is parsed, and TypeDeGroupe chooses which indexed fields are copied;
    ''' other group types are ignored. When a type appears in several rows, the later row wins.
    ''' </summary>
    Public Sub lireFacture(ByRef rs As DAO.Recordset)

        ' One GroupeSV is reused for every row, and assigning Buffer replaces its content.
        Dim ssv_bloc As New GroupeSV
        Dim routage_RO As Boolean = False
        Dim type_gestion As Boolean = False

        rs.MoveFirst()
        Do While (rs.EOF = False)
            ssv_bloc.Buffer = rs.Fields("SFSE_SSVBLOC").Value
            Select Case ssv_bloc.TypeDeGroupe
                Case 1110
                    num_facturation = ssv_bloc(0)
                    date_facturation = ssv_bloc(2)
                Case 1120
                    ' Both identifiers are built by plain concatenation with no separator: fields
                    ' 0 and 1 for num_ps, fields 12 and 13 for id_ps.
                    num_ps = ssv_bloc(0) & ssv_bloc(1)
                    id_ps = ssv_bloc(12) & ssv_bloc(13)
                    specialite_ps = ssv_bloc(5)
                Case 1130
                    immatriculation_assure = ssv_bloc(1)
                    cle_immatriculation_assure = ssv_bloc(2)
                    date_naissance_beneficiaire = ssv_bloc(3)
                    rang_naissance_beneficiaire = ssv_bloc(4)
                Case 1160
                    immatriculation_beneficiaire = ssv_bloc(0)
                    cle_immatriculation_beneficiaire = ssv_bloc(1)
                Case 1310
                    ' The three fields are joined without separators, whereas
                    ' LireFactureDansFacFSE joins the same fields with spaces.
                    organismeAMO = ssv_bloc(0) & ssv_bloc(1) & ssv_bloc(2)
                Case 1321
                    type_contrat_AMC = ssv_bloc(0)
                    organismeAMC = ssv_bloc(1)
                    ' Under Option Compare Text, "ro" or "Ro" also match here.
                    If ssv_bloc(7) = "RO" Then
                        routage_RO = True
                    End If
                Case 1330
                    operateurAMC = ssv_bloc(0)
                    contexteAMC = ssv_bloc(1)
                Case 1410
                    If CDbl(ssv_bloc(0)) = 3 Or CDbl(ssv_bloc(0)) = 4 Then
                        type_gestion = True
                    End If
                Case 1910
                    montant_global = ssv_bloc(1)
                    montant_RO_demande = ssv_bloc(2)
                    montant_RC_demande = ssv_bloc(4)
                    ' CDbl parses with the current culture's decimal separator. For example,
                    ' global 50, RO 35 and RC 10 give 5, which is stored back into the string
                    ' field as "5".
                    montant_part_assure = CDbl(montant_global) - CDbl(montant_RO_demande) - CDbl(montant_RC_demande)
            End Select
            rs.MoveNext()
        Loop
    End Sub
 




#Region "nouvelle facturation et FSE"


    ''' <summary>
    ''' Opens the patient header row and the unsigned block rows for one FSE number, fills the
    ''' header fields, then hands the block rows to LireFactureDansFacFSE.
    ''' </summary>
    Public Shared Function LireFactureDansByNumFse(ByVal noFse As Integer, ByRef RsD As DAO.Recordset) As Strfse.facture
        Dim strsql As String
        Dim strsql2 As String
        Dim rsl As DAO.Recordset
        Dim facture_fse As Strfse.facture
        ' noFse is an Integer, so the concatenation can only insert a number into the query.
        strsql = "select * from stockage_DES where SDES_CODE = " & noFse
        ' Only unsigned rows are read. Ordering by SFSE_CODE keeps the blocks in stored sequence,
        ' which the parser relies on to attach detail blocks to the right act.
        strsql2 = "select * from stockage_FSE where (SFSE_SIGNEE = false AND SFSE_CODE_STOCK = " & noFse & ") order by SFSE_CODE"
        ' RsD reaches the caller through ByRef and is left open. Only rsl is closed in this
        ' method.
        RsD = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        rsl = bdd.OpenRecordset(strsql2, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        facture_fse.Initialize()

        ' If either query finds no row, the method returns Nothing, while RsD stays open for the
        ' caller.
        If RsD.EOF Or rsl.EOF Then
            rsl.Close()
            Return Nothing
        End If

        ' nomimpfds and prenomimpfds are not local, so this call sets them as a side effect.
        nomimpfds = RsD.Fields("sdes_nompatient").Value
        prenomimpfds = RsD.Fields("sdes_prenompatient").Value
        facture_fse.ident.datpres = RsD.Fields("sdes_datpres").Value
        facture_fse.ident.idprescripteur = RsD.Fields("sdes_idprescripteur").Value
        facture_fse.ident.nomprescrip = RsD.Fields("sdes_nom_prescript").Value

        ' The number is stored in slot 1 of nofse.
        facture_fse.ident.nofse(1) = noFse

        ' The insured person's names are overwritten only when the lookup reports patientOk.
        ' Otherwise they keep the values Initialize gave them.
        Dim patientinfos As tPatientInfos = interface_librairie.recupereInfosPatientImpression(RsD.Fields("SDES_NOPATIENT").Value, RsD.Fields("sdes_nompatient").Value, RsD.Fields("sdes_prenompatient").Value)
        If patientinfos.patientOk = True Then
            facture_fse.ident.prenom_assure = patientinfos.prenom_assure
            facture_fse.ident.nom_assure = patientinfos.nom_assure
        End If

        ' Block parsing runs after the header copy, so a 1211 block overwrites the idprescripteur
        ' and datpres taken from stockage_DES.
        LireFactureDansFacFSE(facture_fse, rsl)
        rsl.Close()

        Return facture_fse
    End Function

    ''' <summary>
    ''' The result goes into facfse, which is not local, and the function always returns True.
    ''' Whether a claim was found shows only in facfse and RsD.
    ''' </summary>
    Public Shared Function LireFactureDansFacFSEByNumFse(ByVal noFse As Integer, ByRef RsD As DAO.Recordset) As Boolean
        facfse = LireFactureDansByNumFse(noFse, RsD)
        Return True
    End Function


    ''' <summary>
    ''' lecture d'une facture à partir d'un enregistrement que l'on vient d'ouvrir
    ''' </summary>
    Public Shared Sub LireFactureDansFacFSE(ByRef facture_fse As Strfse.facture, ByRef rsl As DAO.Recordset)
        ' Works in two passes: first every row is turned into an SSVBloc, then the blocks are
        ' decoded in order. rsl is read to EOF and not rewound.
        Dim ssvbloc() As SSVBloc
        Dim nbreSsvBloc As Integer = 0
        Dim est_acte_secondaire As Boolean
        Dim SsvBufferToString As String
        Dim numssvencours As Short
        Dim ssvencours As Short = -1
        Dim numpresta As Integer
        Dim prestationencours As Integer
        Dim est_signee As Boolean

        While rsl.EOF = False
            ' The array grows by one slot per row and keeps one spare slot beyond the count. Only
            ' indices 0 to nbreSsvBloc - 1 are read.
            ReDim Preserve ssvbloc(nbreSsvBloc + 1)
            ssvbloc(nbreSsvBloc) = InterfaceSSV.SSVBuffer2Bloc(rsl.Fields("sfse_ssvbloc").Value)
            nbreSsvBloc += 1
            rsl.MoveNext()
        End While

        ' saisiefse lives outside this method, so it is cleared over 0 to 201 in both dimensions.
        ' Otherwise a previous claim's groups would remain, and the table must have at least 202
        ' entries in each dimension.
        For i1 = 0 To 201
            saisiefse(i1).prestasaisie = ""
            For i2 = 0 To 201
                saisiefse(i1).prestfac(i2) = 0
            Next
        Next
        ' numssvencours starts at -1, so the first act block must be a main act to open group 0.
        ' Prestation numbers start at 1.
        numssvencours = -1
        numpresta = 1

        ' These flags default to "N" and are turned to "O" by blocks 1511, 1512 and 1513.
        facture_fse.ident.mttotal = 0
        facture_fse.ident.accfse = "N"
        facture_fse.ident.matfse = "N"
        facture_fse.ident.acctfse = "N"
        SsvBufferToString = ""
        For i = 0 To nbreSsvBloc - 1
            Select Case ssvbloc(i).Type
                Case 1110
                    ' The field is read as YYYYMMDD and rearranged by Mid into DD/MM/YYYY before
                    ' CDate, which parses it with the current culture.
                    facture_fse.ident.datfse = CDate(Mid(ssvbloc(i).Fields(2), 7, 2) & "/" & Mid(ssvbloc(i).Fields(2), 5, 2) & "/" & Mid(ssvbloc(i).Fields(2), 1, 4))
                Case 1130
                    ' Rgimpfds and rang_naissance_beneficiaire both take field 4.
                    impfds.Rgimpfds = ssvbloc(i).Fields(4)
                    facture_fse.ident.immatriculation_assure = ssvbloc(i).Fields(1)
                    facture_fse.ident.cle_immatriculation_assure = ssvbloc(i).Fields(2)
                    facture_fse.ident.date_naissance_beneficiaire = ssvbloc(i).Fields(3)
                    facture_fse.ident.rang_naissance_beneficiaire = ssvbloc(i).Fields(4)


                Case 1180
                    facture_fse.ident.IPS = ssvbloc(i).Fields(0)
                    facture_fse.ident.nomOriente = ssvbloc(i).Fields(4)
                    facture_fse.ident.prenomOriente = ssvbloc(i).Fields(5)

                Case 1211
                    facture_fse.ident.idprescripteur = ssvbloc(i).Fields(0) & ssvbloc(i).Fields(1)
                    facture_fse.ident.datpres = ssvbloc(i).Fields(2)
                    facture_fse.ident.idprescription = ssvbloc(i).Fields(3)

                Case 1220
                    facture_fse.ident.atnbjours = Val(ssvbloc(i).Fields(0))
                    facture_fse.ident.atdatefin = CDate(Mid(ssvbloc(i).Fields(1), 7, 2) & "/" & Mid(ssvbloc(i).Fields(1), 5, 2) & "/" & Mid(ssvbloc(i).Fields(1), 1, 4))

                Case 1310
                    ' Fields 0, 1 and 2 are joined with spaces here.
                    impfds.RCCimpfds = ssvbloc(i).Fields(0) & " " & ssvbloc(i).Fields(1) & " " & ssvbloc(i).Fields(2)
                    facture_fse.ident.orgadest = ssvbloc(i).Fields(3)
                    facture_fse.ident.centreInfo = ssvbloc(i).Fields(4)

                Case 1321
                    facture_fse.ident.cc.contrat = ssvbloc(i).Fields(1)
                    facture_fse.ident.cc.domaine = ssvbloc(i).Fields(8)
                    facture_fse.ident.cc.hote = ssvbloc(i).Fields(10)
                    facture_fse.ident.cc.identifiantassureAMC = ssvbloc(i).Fields(3)
                    facture_fse.ident.cc.Routage = ssvbloc(i).Fields(7)

                Case 1450
                    facture_fse.ident.cc.aiguillage = ssvbloc(i).Fields(0)

                Case 1511
                    ' An empty field 0 skips the block entirely, so accfse stays "N".
                    If ssvbloc(i).Fields(0) = "" Then
                        Continue For
                    End If
                    facture_fse.ident.accfse = "O"
                    ' Blocks 1511, 1512 and 1513 all write dateaccmat, so the last of them in row
                    ' order wins.
                    facture_fse.ident.dateaccmat = Mid(ssvbloc(i).Fields(0), 7, 2) & "/" & Mid(ssvbloc(i).Fields(0), 5, 2) & "/" & Mid(ssvbloc(i).Fields(0), 1, 4)
                Case 1512
                    facture_fse.ident.matfse = "O"
                    facture_fse.ident.dateaccmat = Mid(ssvbloc(i).Fields(0), 7, 2) & "/" & Mid(ssvbloc(i).Fields(0), 5, 2) & "/" & Mid(ssvbloc(i).Fields(0), 1, 4)
                Case 1513
                    facture_fse.ident.acctfse = "O"
                    facture_fse.ident.dateaccmat = Mid(ssvbloc(i).Fields(0), 7, 2) & "/" & Mid(ssvbloc(i).Fields(0), 5, 2) & "/" & Mid(ssvbloc(i).Fields(0), 1, 4)
                    facture_fse.ident.noacc = ssvbloc(i).Fields(1)
                    facture_fse.ident.cleacct = ssvbloc(i).Fields(2)
                Case 1515
                    facture_fse.ident.SMGfse = "O"
                    ' The amount is stored in hundredths: "12345" becomes 123.45.
                    facture_fse.ident.mttotsmg = CSng(CDbl(ssvbloc(i).Fields(0)) / 100)

                ' Example for act codes A (main), B (secondary) and C (main). A opens group 0 with
                ' prestfac(0)=1. B flushes "A", adds "+" and sets prestfac(1)=2. C flushes to give
                ' "A+B", then opens group 1 with prestfac(0)=3. The final flush gives group 1 the
                ' text "C".
                Case 1610
                    ' The code held from the previous act is appended to its group before this act
                    ' is handled.
                    If SsvBufferToString.Length > 0 Then
                        saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & SsvBufferToString
                    End If
                    SsvBufferToString = ""
                    ' Secondary or complementary acts join the current group, while any other act
                    ' opens a new one.
                    est_acte_secondaire = ssvfse.estActeSecondaireOuComplementaire(ssvbloc(i).Fields(3), False)
                    If est_acte_secondaire = False Then
                        numssvencours += 1
                    End If
                    If est_signee = True Then
                        numssvencours += 1
                    End If
                    ' Moving to a new group restarts prestationencours at 0, so that group's
                    ' prestfac slots begin at 0.
                    If numssvencours <> ssvencours Then
                        ssvencours = numssvencours
                        prestationencours = 0
                    End If
                    If saisiefse(numssvencours).prestasaisie <> "" Then
                        saisiefse(numssvencours).prestasaisie &= "+"
                    End If
                    SsvBufferToString = ssvbloc(i).Fields(3)
                    ' The group slot records the prestation number, which is how block 2100 later
                    ' finds its prestation.
                    saisiefse(numssvencours).prestfac(prestationencours) = numpresta
                    facture_fse.prest(numpresta).diviseur = 1
                    facture_fse.prest(numpresta).regroupementCCAM = ssvbloc(i).Fields(3)
                    facture_fse.prest(numpresta).presta_Renamed = ssvbloc(i).Fields(3)
                    facture_fse.prest(numpresta).complementp = ssvbloc(i).Fields(4)
                    facture_fse.prest(numpresta).quantite = CSng(Val(ssvbloc(i).Fields(8)))
                    ' Val returns 0 for text that is not numeric instead of raising. The
                    ' coefficient is given in hundredths, so "150" becomes 1.5.
                    facture_fse.prest(numpresta).coefficient = CSng(Val(ssvbloc(i).Fields(7)) / 100)
                    facture_fse.prest(numpresta).prixunitaire = Val(ssvbloc(i).Fields(10)) / 100
                    facture_fse.prest(numpresta).qualifdep = ssvbloc(i).Fields(6)
                    facture_fse.prest(numpresta).montantpaye = Val(ssvbloc(i).Fields(5)) / 100
                    ' mttotal adds up montantpaye across every 1610, 1620 and 1630 block.
                    facture_fse.ident.mttotal = facture_fse.ident.mttotal + facture_fse.prest(numpresta).montantpaye
                    numpresta += 1
                    prestationencours += 1
                    saisiefse(numssvencours).datesaisie = Mid(ssvbloc(i).Fields(1), 7, 2) & "/" & Mid(ssvbloc(i).Fields(1), 5, 2) & "/" & Mid(ssvbloc(i).Fields(1), 1, 4)

                ' Grouping works as for 1610, but the fields sit elsewhere: code in 2, amount in
                ' 3, quantity in 4, unit price in 5. The coefficient is fixed at 1.
                Case 1620
                    If SsvBufferToString.Length > 0 Then
                        saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & SsvBufferToString
                    End If
                    SsvBufferToString = ""
                    est_acte_secondaire = ssvfse.estActeSecondaireOuComplementaire(ssvbloc(i).Fields(2), False)
                    If est_acte_secondaire = False Then
                        numssvencours += 1
                    End If
                    If numssvencours <> ssvencours Then
                        ssvencours = numssvencours
                        prestationencours = 0
                    End If
                    If saisiefse(numssvencours).prestasaisie <> "" Then
                        saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & "+"
                    End If
                    SsvBufferToString = ssvbloc(i).Fields(2)
                    saisiefse(numssvencours).prestfac(prestationencours) = numpresta
                    facture_fse.prest(numpresta).presta_Renamed = ssvbloc(i).Fields(2)
                    facture_fse.prest(numpresta).quantite = CSng(Val(ssvbloc(i).Fields(4)))
                    facture_fse.prest(numpresta).coefficient = 1
                    facture_fse.prest(numpresta).prixunitaire = Val(ssvbloc(i).Fields(5)) / 100
                    facture_fse.prest(numpresta).montantpaye = Val(ssvbloc(i).Fields(3)) / 100
                    facture_fse.ident.mttotal = facture_fse.ident.mttotal + facture_fse.prest(numpresta).montantpaye
                    numpresta += 1
                    prestationencours += 1

                ' Grouping works as for 1620, except that quantity is in field 3 and amount in
                ' field 4.
                Case 1630
                    If SsvBufferToString.Length > 0 Then
                        saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & SsvBufferToString
                    End If
                    SsvBufferToString = ""
                    est_acte_secondaire = ssvfse.estActeSecondaireOuComplementaire(ssvbloc(i).Fields(2), False)
                    If est_acte_secondaire = False Then
                        numssvencours += 1
                    End If
                    If numssvencours <> ssvencours Then
                        ssvencours = numssvencours
                        prestationencours = 0
                    End If
                    If saisiefse(numssvencours).prestasaisie <> "" Then
                        saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & "+"
                    End If
                    SsvBufferToString = ssvbloc(i).Fields(2)
                    saisiefse(numssvencours).prestfac(prestationencours) = numpresta
                    facture_fse.prest(numpresta).presta_Renamed = ssvbloc(i).Fields(2)
                    facture_fse.prest(numpresta).quantite = CSng(Val(ssvbloc(i).Fields(3)))
                    facture_fse.prest(numpresta).coefficient = 1
                    facture_fse.prest(numpresta).prixunitaire = Val(ssvbloc(i).Fields(5)) / 100
                    facture_fse.prest(numpresta).montantpaye = Val(ssvbloc(i).Fields(4)) / 100
                    facture_fse.ident.mttotal = facture_fse.ident.mttotal + facture_fse.prest(numpresta).montantpaye
                    numpresta += 1
                    prestationencours += 1
                ' Field 0 is used directly as the prest index. A numeric justification goes to
                ' codjustif, any other to codjustifCCAM.
                Case 1820
                    If IsNumeric(ssvbloc(i).Fields(1)) = True Then
                        facture_fse.prest(ssvbloc(i).Fields(0)).codjustif = ssvbloc(i).Fields(1)
                    Else
                        facture_fse.prest(ssvbloc(i).Fields(0)).codjustifCCAM = ssvbloc(i).Fields(1)
                    End If
                Case 1840
                    ' The date is attached to the prestation added most recently.
                    facture_fse.prest(numpresta - 1).datep = Mid(ssvbloc(i).Fields(2), 7, 2) & "/" & Mid(ssvbloc(i).Fields(2), 5, 2) & "/" & Mid(ssvbloc(i).Fields(2), 1, 4)
                Case 1910
                    facture_fse.ident.montant_global = ssvbloc(i).Fields(1)
                    facture_fse.ident.montant_RO_demande = ssvbloc(i).Fields(2)
                    facture_fse.ident.montant_RC_demande = ssvbloc(i).Fields(4)
                    facture_fse.ident.montant_part_assure = facture_fse.ident.montant_global - facture_fse.ident.montant_RO_demande - facture_fse.ident.montant_RC_demande
                Case 2100
                    ' The block applies to the last prestation of the current group, so it must
                    ' follow an act block. modAMO gets five slots, of which only 1 to 4 are
                    ' filled.
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).modCCAM.modAMO = New String(4) {}
                    ' The detail code replaces the pending act code, so the group text shows the
                    ' detail code in its place.
                    SsvBufferToString = ssvbloc(i).Fields(1)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).prestaCCAM = True
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).actedetail = ssvbloc(i).Fields(1)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).associationCCAM = ssvbloc(i).Fields(9)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).modCCAM.modAMO(1) = ssvbloc(i).Fields(5)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).modCCAM.modAMO(2) = ssvbloc(i).Fields(6)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).modCCAM.modAMO(3) = ssvbloc(i).Fields(7)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).modCCAM.modAMO(4) = ssvbloc(i).Fields(8)
                    facture_fse.prest(saisiefse(numssvencours).prestfac(prestationencours - 1)).remboursementexceptionnelCCAM = ssvbloc(i).Fields(10)
            End Select
        Next

        ' The code held from the last act is appended here, since no further act block follows to
        ' trigger it.
        If SsvBufferToString.Length > 0 Then
            saisiefse(numssvencours).prestasaisie = saisiefse(numssvencours).prestasaisie & SsvBufferToString
        End If
    End Sub

#End Region


End Class
