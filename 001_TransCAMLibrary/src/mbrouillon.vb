''' <summary>
''' Saves the current invoice entry as a draft in the draft database and restores it later. Saving
''' first deletes the practitioner's earlier drafts for the current patient. It then creates a
''' header record from the invoice identity, patient and card data. Next it flattens the entry into
''' the shared brouillon block array: one type 9999 block per entry line, then type 9998 blocks for
''' that line's billed services, then a type 0 block to end. lire_brouillon fills that same array,
''' and charger_fse_brouillon must run after it to restore header fields and rebuild the lines.
''' suppression_brouillon relies on rsbr being opened beforehand.
''' </summary>
Module mbrouillon
    Public idbrouillon As Integer
    ''' <summary>
    ''' Module-level cursors: indsto is the last block index written, indsto1 the entry line, and
    ''' indsto2 the billed service within that line.
    ''' </summary>
    Public indsto, indsto1, indsto2 As Short
    Public stojc As Stockage.descsto
    Public ractable As String
    ''' <summary>
    ''' Recordset of draft headers to delete; stockage_saisie_brouillon opens it, and
    ''' suppression_brouillon walks it and closes it.
    ''' </summary>
    Public rsbr As DAO.Recordset
    ''' <summary>
    ''' Block buffer shared by saving and loading; it starts with 101 slots and grows with ReDim
    ''' Preserve when a draft needs more.
    ''' </summary>
    Public brouillon(100) As SSVBloc

    ''' <summary>
    ''' Returns 0 with a message when refused (empty first line or no beneficiary chosen), else -1
    ''' after storing; the result of Stocker is kept in ret, not returned.
    ''' </summary>
    Public Function stockage_saisie_brouillon() As Integer
        If Strfse.saisiefse(0).prestasaisie = "" Then
            MsgBox("Il faut au moins un acte sur la première ligne pour stocker au brouillon ! ")
            Return 0
        End If
        If structures_publiques_cartevitale.benec = 0 Then
            MsgBox("Il faut au moins choisir un patient pour stocker au brouillon ! ")
            Return 0
        End If
        Dim identificpatientcourant As Integer = structures_publiques_librairie.interface_librairie.getIdentifiantPatientCourantBase()
        ' With a known patient, this practitioner's drafts for that patient are opened and
        ' deleted, so the new draft replaces them.
        If identificpatientcourant > 0 Then
            sqlstr = "select * from " & ractable & "_DES where SDES_code_praticien=" & Trim(identtableprat) & " and SDES_nopatient=" & CStr(identificpatientcourant) & ""
            rsbr = base_brouillon.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            suppression_brouillon()
        End If

        stojc.nofseann = 0
        stojc.datefseann = DateTime.FromOADate(0)
        stojc.datfse = Strfse.facfse.ident.datfse
        stojc.aldfse = Strfse.facfse.ident.aldfse
        stojc.accfse = Strfse.facfse.ident.accfse
        stojc.tpamo = Strfse.facfse.ident.tpamo
        stojc.tpcomp = Strfse.facfse.ident.tpcomp
        stojc.lieuexec = Strfse.facfse.ident.lieuexecfse
        stojc.carnetm = Strfse.facfse.ident.carnetm
        stojc.atnbjours = Strfse.facfse.ident.atnbjours
        stojc.atdatefin = Strfse.facfse.ident.atdatefin
        stojc.datpres = Strfse.facfse.ident.datpres
        stojc.idprescripteur = Strfse.facfse.ident.idprescripteur
        stojc.idprescription = Strfse.facfse.ident.idprescription
        stojc.nomprescrip = Strfse.facfse.ident.nomprescrip

        Dim donnpat As structures_publiques_cartevitale.donnpatass = structures_publiques_librairie.interface_librairie.getInfosPatientBase()
        ' Without patient data from the base, the header gets patient number 0 and empty name
        ' fields.
        If donnpat Is Nothing Then
            stojc.nopatient = 0
            stojc.nompatient = ""
            stojc.prenompatient = ""
            stojc.nosecu = ""
        Else
            stojc.nopatient = donnpat.identPatient
            stojc.nompatient = donnpat.nom
            stojc.prenompatient = donnpat.prenom
            stojc.nosecu = donnpat.numeroimm
        End If
        stojc.codepraticien = identtableprat
        stojc.typefs = "B"
        stojc.fsesignee = 0
        ' Practitioner identity comes from the CPS block: the first 8 characters of field 2, and
        ' field 3 as its key.
        stojc.identps = Left(structures_publiques_cps.bloc1cps.Fields(2), 8)
        stojc.cleidentps = structures_publiques_cps.bloc1cps.Fields(3)
        stojc.nositu = structures_publiques_cps.situec
        stojc.centreinfo = structures_publiques_cartevitale.VITALE.centreinfo

        ' The header id returned here links the blocks stored below to this draft.
        idbrouillon = CreerStockage(base_brouillon, ractable, stojc)
        'remplir stockage
        indsto = -1
        ' The walk stops at the first entry line with an empty act. Example: two lines with 2 and
        ' 1 services give blocks 9999, 9998, 9998, 9999, 9998, then the 0 terminator at index 5.
        For indsto1 = 0 To 201
            If Strfse.saisiefse(indsto1).prestasaisie = "" Then Exit For
            indsto = indsto + 1
            ' The buffer grows only when the next index passes its upper bound.
            If indsto > UBound(brouillon) Then ReDim Preserve brouillon(indsto)
            ' Fields is re-dimensioned for each block, so a reused slot does not keep an older
            ' field count.
            ReDim brouillon(indsto).Fields(3)
            brouillon(indsto).FieldsCount = 4
            brouillon(indsto).Type = 9999
            brouillon(indsto).Fields(0) = Strfse.saisiefse(indsto1).datesaisie
            brouillon(indsto).Fields(1) = Strfse.saisiefse(indsto1).prestasaisie
            brouillon(indsto).Fields(2) = Strfse.saisiefse(indsto1).ordo
            brouillon(indsto).Fields(3) = Strfse.saisiefse(indsto1).prescri
            For indsto2 = 0 To 201
                ' prestfac maps the line's k-th service to an index in facfse.prest; the inner
                ' loop ends at the first mapped service whose code is empty.
                If Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).presta_Renamed = "" Then Exit For
                indsto = indsto + 1
                If indsto > UBound(brouillon) Then ReDim Preserve brouillon(indsto)
                ReDim brouillon(indsto).Fields(4)
                brouillon(indsto).FieldsCount = 5
                brouillon(indsto).Type = 9998
                brouillon(indsto).Fields(0) = Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).presta_Renamed
                ' The amount is stored as text via Str, which puts a leading space before
                ' non-negative numbers; Val reads it back on loading.
                brouillon(indsto).Fields(1) = Str(Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).montantpaye)
                brouillon(indsto).Fields(2) = Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).complementp
                brouillon(indsto).Fields(3) = Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).qualifdep
                brouillon(indsto).Fields(4) = Strfse.facfse.prest(Strfse.saisiefse(indsto1).prestfac(indsto2)).rmo
            Next
        Next
        ' The type 0 terminator block lets charger_fse_brouillon stop without knowing a block
        ' count.
        indsto = indsto + 1
        If indsto > UBound(brouillon) Then ReDim Preserve brouillon(indsto)
        ReDim brouillon(indsto).Fields(0)
        brouillon(indsto).FieldsCount = 1
        brouillon(indsto).Type = 0

        ret = Stockage.Stocker(base_brouillon, ractable, idbrouillon, brouillon)
        Return -1
    End Function

    ''' <summary>
    ''' Loads the blocks of draft codeb into the shared buffer, which charger_fse_brouillon reads
    ''' afterwards.
    ''' </summary>
    Public Sub lire_brouillon(ByRef codeb As Integer)
        ret = RecupererStockage(base_brouillon, ractable, codeb, brouillon)
    End Sub

    Public Sub charger_fse_brouillon(ByRef wcodeb)
        'à reprendre dans charger_fse
        Dim rsbr As DAO.Recordset
        Dim sl As String

        sl = "SELECT * From " & ractable & "_DES Where SDES_CODE = " & wcodeb & ""
        rsbr = base_brouillon.OpenRecordset(sl)


        'sauvegarde soigneuse des identifiants de la fse à venir
        If rsbr.EOF <> True Then
            ' Header fields are restored only if the draft code is found; each column passes
            ' through videsinull and then Trim before it overwrites the invoice identity.
            Strfse.facfse.ident.aldfse = Trim(videsinull(rsbr.Fields("SDES_aldfse")))
            Strfse.facfse.ident.accfse = Trim(videsinull(rsbr.Fields("SDES_accfse")))
            Strfse.facfse.ident.tpamo = Trim(videsinull(rsbr.Fields("sdes_tpamo")))
            Strfse.facfse.ident.tpcomp = Trim(videsinull(rsbr.Fields("sdes_tpcomp")))
            Strfse.facfse.ident.lieuexecfse = Trim(videsinull(rsbr.Fields("SDES_lieuexec")))
            Strfse.facfse.ident.carnetm = Trim(videsinull(rsbr.Fields("SDES_carnetm")))
            Strfse.facfse.ident.atnbjours = Trim(videsinull(rsbr.Fields("SDES_atnbjours")))
            Strfse.facfse.ident.atdatefin = Trim(videsinull(rsbr.Fields("SDES_atdatefin")))
            Strfse.facfse.ident.datpres = Trim(videsinull(rsbr.Fields("SDES_datpres")))
            Strfse.facfse.ident.idprescripteur = Trim(videsinull(rsbr.Fields("SDES_idprescripteur")))
            Strfse.facfse.ident.idprescription = Trim(videsinull(rsbr.Fields("SDES_idprescription")))
            Strfse.facfse.ident.nomprescrip = Trim(videsinull(rsbr.Fields("sdes_nom_prescript")))
        End If
        rsbr.Close()

        'charger les actes au brouillon
        Dim I As Integer
        Dim indsai As Integer, indfac As Object, indsto2 As Short

        I = 0
        indsai = -1
        indfac = 0
        ' Each 9999 block starts a new entry line and resets its service counter. Each following
        ' 9998 block takes the next invoice service slot and is linked through prestfac. A wrong
        ' field count aborts with a message and leaves the lines loaded so far.
        Do While brouillon(I).Type <> 0
            If brouillon(I).Type = 9999 Then
                If brouillon(I).FieldsCount = 4 Then
                    indsai = indsai + 1
                    indsto2 = -1
                    Strfse.saisiefse(indsai).datesaisie = brouillon(I).Fields(0)
                    Strfse.saisiefse(indsai).prestasaisie = brouillon(I).Fields(1)
                    Strfse.saisiefse(indsai).ordo = brouillon(I).Fields(2)
                    Strfse.saisiefse(indsai).prescri = brouillon(I).Fields(3)
                    interface_librairie.mise_a_jour_ligne_prestation_charger_fse_brouillon(indsai)
                Else
                    MsgBox("probleme de stockage du brouillon : saisie")
                    Return
                End If
            End If
            If brouillon(I).Type = 9998 Then
                If brouillon(I).FieldsCount = 5 Then
                    indsto2 = indsto2 + 1
                    indfac += 1
                    Strfse.saisiefse(indsai).prestfac(indsto2) = indfac
                    Strfse.facfse.prest(Strfse.saisiefse(indsai).prestfac(indsto2)).presta_Renamed = brouillon(I).Fields(0)
                    Strfse.facfse.prest(Strfse.saisiefse(indsai).prestfac(indsto2)).montantpaye = Val(brouillon(I).Fields(1))
                    Strfse.facfse.prest(Strfse.saisiefse(indsai).prestfac(indsto2)).complementp = brouillon(I).Fields(2)
                    Strfse.facfse.prest(Strfse.saisiefse(indsai).prestfac(indsto2)).qualifdep = brouillon(I).Fields(3)
                    Strfse.facfse.prest(Strfse.saisiefse(indsai).prestfac(indsto2)).rmo = brouillon(I).Fields(4)
                Else
                    MsgBox("probleme de stockage du brouillon : saisie")
                    Return
                End If
            End If
            I = I + 1
        Loop

        ' Lets the UI process pending messages 1000 times before returning.
        For k As Short = 1 To 1000
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Deletes every row left in rsbr and, for each one, every _FSE row whose SFSE_CODE_STOCK
    ''' equals that header's sdes_code; rsbr must be open, and it is closed at the end.
    ''' </summary>
    Public Sub suppression_brouillon()
        Dim codestock As Integer
        Dim rsux As DAO.Recordset

        While Not (rsbr.EOF)
            ' The code is read before Delete, while the row is still current.
            codestock = rsbr.Fields("sdes_code").Value
            rsbr.Delete()
            ' After Delete there is no current record, so the loop moves on to the next
            ' remaining row until EOF.
            rsbr.MoveNext()
            sqlstr = "select * from " & ractable & "_FSE where SFSE_CODE_STOCK=" & Trim(codestock) & ""
            rsux = base_brouillon.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            While Not (rsux.EOF)
                rsux.Delete()
                rsux.MoveNext()
            End While
            rsux.Close()
        End While
        rsbr.Close()
    End Sub
End Module
