' Saves the invoice entry being typed as a draft in a storage database and reloads it later.
' stockage_saisie_brouillon first removes the patient's earlier drafts through
' suppression_brouillon. It then creates a description record with CreerStockage, flattens the
' entry lines and their acts into the shared brouillon array, and hands it to Stocker.
' lire_brouillon refills brouillon from storage, so it must run before charger_fse_brouillon.
' charger_fse_brouillon then restores the header fields and walks the array to rebuild saisiefse
' and facfse.prest. Option Compare Text makes the module's string comparisons case-insensitive.
Option Compare Text
Imports InterfaceSSV

Module mbrouillon
    Public idbrouillon As Integer
    ''' <summary>
    ''' Flat record buffer shared by the save and load paths. Each element carries a Type code, a
    ''' FieldsCount and a Fields array.
    ''' </summary>
    Public brouillon(100) As SSVBloc
    ''' <summary>
    ''' indsto is the write position in brouillon, indsto1 the entry line and indsto2 the act within
    ''' that line. charger_fse_brouillon also reuses indsto2.
    ''' </summary>
    Public indsto As Short, indsto1 As Short, indsto2 As Short 'indice tempo tableau stockage
    Public stojc As Descsto ' tableau stockage journée et compteurs d'une transaction
    ''' <summary>
    ''' Used as a table-name prefix, with "_DES" for descriptions and "_FSE" for the linked rows.
    ''' </summary>
    Public ractable As String 'nom du stockage (tables de la base)
    ''' <summary>
    ''' suppression_brouillon reads from this recordset, so it must be opened before that call.
    ''' </summary>
    Public rsbr As DAO.Recordset
    Public gestionbrouillon As Short

    ''' <summary>
    ''' Shows a message and returns 0 when the first line has no act or when no patient is chosen.
    ''' </summary>
    Public Function stockage_saisie_brouillon() As Integer
        stockage_saisie_brouillon = 0
        If saisiefse(0).prestasaisie = "" Then
            MsgBox("Il faut au moins un acte sur la première ligne pour stocker au brouillon ! ")
            Return 0
        End If
        If benec = 0 Then
            MsgBox("Il faut au moins choisir un patient pour stocker au brouillon ! ")
            Return 0
        End If

        ' Any drafts already stored for this practitioner and patient are deleted first, so a new
        ' save replaces them instead of adding to them.
        If dyna_patient.EOF And dyna_patient.BOF Then
        Else
            donnpatient.sqlstr = "select * from " & ractable & "_DES where SDES_code_praticien=" & Trim(identtableprat) & " and SDES_nopatient=" & Trim(dyna_patient.Fields("identifiant").Value) & ""
            rsbr = base_brouillon.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset, )
            suppression_brouillon()
            rsbr.Close()
        End If

        'creation stockage description
        stojc.nofseann = 0
        stojc.datefseann = "0" 'date fse annule
        stojc.datfse = facfse.ident.datfse
        stojc.aldfse = facfse.ident.aldfse
        stojc.accfse = facfse.ident.accfse ' indicateur accident
        stojc.tpamo = facfse.ident.tpamo
        stojc.tpcomp = facfse.ident.tpcomp
        stojc.lieuexec = facfse.ident.lieuexecfse
        stojc.carnetm = facfse.ident.carnetm
        stojc.atnbjours = facfse.ident.atnbjours
        stojc.atdatefin = facfse.ident.atdatefin
        stojc.datpres = facfse.ident.datpres
        stojc.idprescripteur = facfse.ident.idprescripteur
        stojc.idprescription = facfse.ident.idprescription
        stojc.nomprescrip = facfse.ident.nomprescrip
        If dyna_patient.EOF And dyna_patient.BOF Then
            stojc.nopatient = 0
            stojc.nompatient = ""
            stojc.prenompatient = ""
            stojc.nosecu = ""

        Else
            stojc.nopatient = dyna_patient.Fields("identifiant").Value
            stojc.nompatient = dyna_patient.Fields("nom").Value
            stojc.prenompatient = dyna_patient.Fields("prenom").Value
            stojc.nosecu = dyna_patient.Fields("secuassu").Value
        End If
        stojc.codepraticien = identtableprat
        stojc.typefs = "B"
        stojc.fsesignee = 0
        ' identps keeps only the first 8 characters of field 2 of bloc1cps. Its key comes from
        ' field 3.
        stojc.identps = Left(bloc1cps.Fields(2), 8)
        stojc.cleidentps = (bloc1cps.Fields(3))
        stojc.nositu = situec
        stojc.centreinfo = VITALE.centreinfo

        ' The code returned here identifies the draft, and Stocker uses it to attach the records.
        idbrouillon = CreerStockage(base_brouillon, ractable, stojc)
        ' Starts at -1 so that the first increment writes element 0.
        indsto = -1
        indsto1 = 0
        Do While 1 = 1  'boucle saisie

            ' Lines are stored until the first one with an empty act, up to indsto1 = 201.
            If saisiefse(indsto1).prestasaisie = "" Then
                Exit Do
            End If
            indsto = indsto + 1
            ' Type 9999 is an entry-line record with four fields (date, typed act, ordo, prescri),
            ' and ReDim sizes Fields to indexes 0..3 to match.
            ReDim brouillon(indsto).Fields(3) 'nombre de champs de la date...
            brouillon(indsto).FieldsCount = 4
            brouillon(indsto).Type = 9999 'type d enregistrement
            brouillon(indsto).Fields(0) = saisiefse(indsto1).datesaisie
            brouillon(indsto).Fields(1) = saisiefse(indsto1).prestasaisie
            brouillon(indsto).Fields(2) = saisiefse(indsto1).ordo
            brouillon(indsto).Fields(3) = saisiefse(indsto1).prescri
            indsto2 = 0
            Do While 1 = 1  'boucle actes

                ' A line's acts are reached through its prestfac indexes into facfse.prest. The
                ' loop stops at the first empty act or after index 201.
                If facfse.prest(saisiefse(indsto1).prestfac(indsto2)).presta_Renamed = "" Then
                    Exit Do
                End If
                indsto = indsto + 1
                ReDim brouillon(indsto).Fields(4) 'nombre de champs de l'acte
                brouillon(indsto).FieldsCount = 5
                brouillon(indsto).Type = 9998 'type d enregistrement
                brouillon(indsto).Fields(0) = facfse.prest(saisiefse(indsto1).prestfac(indsto2)).presta_Renamed
                ' The amount is stored as text with Str and read back with Val. Str(12.5) gives "
                ' 12.5" with a leading space, and Val turns that back into 12.5.
                brouillon(indsto).Fields(1) = Str(facfse.prest(saisiefse(indsto1).prestfac(indsto2)).montantpaye)
                brouillon(indsto).Fields(2) = facfse.prest(saisiefse(indsto1).prestfac(indsto2)).complementp
                brouillon(indsto).Fields(3) = facfse.prest(saisiefse(indsto1).prestfac(indsto2)).qualifdep
                brouillon(indsto).Fields(4) = facfse.prest(saisiefse(indsto1).prestfac(indsto2)).rmo

                indsto2 = indsto2 + 1
                If indsto2 > 201 Then
                    Exit Do
                End If
            Loop


            indsto1 = indsto1 + 1
            If indsto1 > 201 Then
                Exit Do
            End If
        Loop
        ' A type 0 terminator ends the array, and the loader stops there. For example, a line with
        ' two acts followed by a line with one act is stored as types 9999, 9998, 9998, 9999,
        ' 9998, 0 at indexes 0..5.
        indsto = indsto + 1
        ReDim brouillon(indsto).Fields(0) 'nombre de champs fin 
        brouillon(indsto).FieldsCount = 1
        brouillon(indsto).Type = 0 'type d enregistrement

        ret = Stocker(base_brouillon, ractable, idbrouillon, brouillon)
        Return True
    End Function
    ''' <summary>
    ''' codeb is the draft code, and the result goes to ret.
    ''' </summary>
    Public Sub lire_brouillon(ByRef codeb As Integer)   'retourne le stockage
        ret = RecupererStockage(base_brouillon, ractable, codeb, brouillon)


    End Sub
    ''' <summary>
    ''' Header fields are restored only when the SDES_CODE row exists. videsinull is applied to each
    ''' field before Trim.
    ''' </summary>
    Sub charger_fse_brouillon(ByRef wcodeb)
        Dim zzz As Object
        Dim rsloc As DAO.Recordset
        Dim i As Integer, j As Integer, icpt As Object
        Dim k As Short
        Dim sqlstr As String = "SELECT * From " & ractable & "_DES Where SDES_CODE = " & wcodeb & ""
        rsloc = base_brouillon.OpenRecordset(sqlstr)

        If Not rsloc.EOF Then
            facfse.ident.aldfse = Trim(videsinull(rsloc.Fields("SDES_aldfse")))
            facfse.ident.accfse = Trim(videsinull(rsloc.Fields("SDES_accfse")))
            facfse.ident.tpamo = Trim(videsinull(rsloc.Fields("sdes_tpamo")))
            facfse.ident.tpcomp = Trim(videsinull(rsloc.Fields("sdes_tpcomp")))
            facfse.ident.lieuexecfse = Trim(videsinull(rsloc.Fields("SDES_lieuexec")))
            facfse.ident.carnetm = Trim(videsinull(rsloc.Fields("SDES_carnetm")))
            facfse.ident.atnbjours = Trim(videsinull(rsloc.Fields("SDES_atnbjours")))
            facfse.ident.atdatefin = Trim(videsinull(rsloc.Fields("SDES_atdatefin")))
            facfse.ident.datpres = Trim(videsinull(rsloc.Fields("SDES_datpres")))
            facfse.ident.idprescripteur = Trim(videsinull(rsloc.Fields("SDES_idprescripteur")))
            facfse.ident.idprescription = Trim(videsinull(rsloc.Fields("SDES_idprescription")))
            facfse.ident.nomprescrip = Trim(videsinull(rsloc.Fields("sdes_nom_prescript")))
        End If
        rsloc.Close()

        ' j starts at -1 so the first 9999 record fills saisiefse(0). icpt renumbers acts from 1
        ' in read order, so lines with two acts and then one act get prestfac values 1, 2 and then
        ' 3.
        i = 0
        j = -1
        icpt = 0

        Do While (brouillon(i).Type <> 0) 'fin

            If (brouillon(i).Type = 9999) Then 'enregistrement date + prestation saisie
                If brouillon(i).FieldsCount = 4 Then
                    j = j + 1
                    ' Reset for each line so its first act goes into prestfac(0).
                    indsto2 = -1
                    saisiefse(j).datesaisie = brouillon(i).Fields(0)
                    saisiefse(j).prestasaisie = brouillon(i).Fields(1)
                    saisiefse(j).ordo = brouillon(i).Fields(2)
                    saisiefse(j).prescri = brouillon(i).Fields(3)
                    If j >= pfds.premlig And j <= pfds.premlig + pfds.nbligs1 - 1 Then
                        SP_Gotfocus(Formsoin.tableaucp(j - pfds.premlig), saisiefse(j).prestasaisie, CShort(j), False)
                        Formsoin.datact.Item(j - pfds.premlig).Text = saisiefse(j).datesaisie
                        ' Repeated DoEvents lets the form repaint between the simulated focus
                        ' events.
                        For zzz = 1 To 100 'bouclage pour reaffichage
                            Application.DoEvents()
                        Next
                        SP_LostFocus(Formsoin.tableaucp(j - pfds.premlig), saisiefse(j).prestasaisie, DecSP1, NDecSP1, CShort(j))
                        chgdetfds(j)
                        For zzz = 1 To 100 'bouclage pour reaffichage
                            Application.DoEvents()
                        Next
                    End If

                Else
                    ' A record with the wrong field count stops loading, and the lines already
                    ' loaded stay in place.
                    MsgBox("probleme de stockage du brouillon : saisie")
                    Exit Sub
                End If
            End If
            If (brouillon(i).Type = 9998) Then 'enregistrement acte
                ' Each act record is attached to the most recent entry line j.
                If brouillon(i).FieldsCount = 5 Then
                    indsto2 = indsto2 + 1
                    icpt = icpt + 1
                    saisiefse(j).prestfac(indsto2) = icpt
                    facfse.prest(saisiefse(j).prestfac(indsto2)).presta_Renamed = brouillon(i).Fields(0)
                    facfse.prest(saisiefse(j).prestfac(indsto2)).montantpaye = Val(brouillon(i).Fields(1))
                    facfse.prest(saisiefse(j).prestfac(indsto2)).complementp = brouillon(i).Fields(2)
                    facfse.prest(saisiefse(j).prestfac(indsto2)).qualifdep = brouillon(i).Fields(3)
                    facfse.prest(saisiefse(j).prestfac(indsto2)).rmo = brouillon(i).Fields(4)
                Else
                    MsgBox("probleme de stockage du brouillon : saisie")
                    Exit Sub
                End If
            End If
            i = i + 1
        Loop
        ' A final run of DoEvents lets the form finish updating.
        For k = 1 To 1000
            Application.DoEvents()
        Next

    End Sub
    ''' <summary>
    ''' For each draft row in rsbr, deletes the row and then every _FSE row whose SFSE_CODE_STOCK
    ''' equals its code.
    ''' </summary>
    Public Sub suppression_brouillon()
        Dim rs2 As DAO.Recordset
        Dim r As Integer
        Do While (Not rsbr.EOF)
            ' The code is read before Delete because the deleted row can no longer be read
            ' afterwards.
            r = rsbr.Fields("sdes_code").Value
            rsbr.Delete()
            ' After Delete DAO has no current record, so the loop moves on to the next remaining
            ' row.
            rsbr.MoveNext()

            'suppression des fse
            donnpatient.sqlstr = "select * from " & ractable & "_FSE where SFSE_CODE_STOCK=" & Trim(r) & ""
            ' A separate recordset is opened for each draft and closed once its rows are deleted.
            rs2 = base_brouillon.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset, )
            Do While (Not rs2.EOF)
                rs2.Delete()
                rs2.MoveNext()
            Loop
            rs2.Close()

        Loop
    End Sub

End Module
