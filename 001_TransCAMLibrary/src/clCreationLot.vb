' Groups stored invoice rows into send lots and records each finished lot. EnvoyerFSESelection
' walks rsFSenv in order. It opens a lot with debutLot, which calls creationLotGeneral and then
' creationLotFSE or creationLotDRE. It appends each row's SFSE_SSVBLOC buffer with
' FISISV_CompleterLot and closes the lot with finLotPrecedent when the grouping key changes, the
' lot is full or the data ends. finLotPrecedent calls FISISV_TerminerLot, reads back three result
' structures, writes one ENVOI_LOT row and stamps the member rows of stockage_des with that row's
' code. All steps share the class fields (counters, current key, emitter data, result buffers), so
' initialiser must run first and each lot must be opened before rows are appended and closed
' before the next one opens.
Imports Microsoft.VisualBasic.Compatibility

Friend Class clCreationLot
    ''' <summary>
    ''' Rows counted for the current lot by creationLotGeneral, capped at the per-lot maximum; sent
    ''' as header field 10 and stored as ENV_NBRE_FSE.
    ''' </summary>
    Dim lYEnACombien As Integer
    ''' <summary>
    ''' Rows already appended to the open lot; it is also the highest used index of fsedulot, which
    ''' is filled from 1.
    ''' </summary>
    Dim nbrefse As Short
    ''' <summary>
    ''' Per-lot row limit, read by initialiser from the signfse section with 20 as default.
    ''' </summary>
    Dim maxfseparlot As Short
    ''' <summary>
    ''' SDES_CODE of each row in the open lot at indices 1..nbrefse; finLotPrecedent turns these
    ''' into an IN list.
    ''' </summary>
    Dim fsedulot() As Integer
    ''' <summary>
    ''' ENV_CODE of the ENVOI_LOT row just added, later copied into SDES_NO_LOT of every member row.
    ''' </summary>
    Dim numlot As Integer
    ''' <summary>
    ''' Set at the start of EnvoyerFSESelection so that only the first lot closed in a run checks
    ''' that a PIN code is present.
    ''' </summary>
    Dim bPremierLotSerie As Boolean
    ''' <summary>
    ''' Non-zero when the current group carries an earlier lot number; it makes finLot* set NB_TRANS
    ''' to 1.
    ''' </summary>
    Dim CurAncienLot As Integer
    Dim CurCentreInfo As String = ""
    Dim Curlot As String = ""
    ''' <summary>
    ''' Grouping key of the open lot; it stays empty until the first lot is opened, so the first row
    ''' never triggers a close.
    ''' </summary>
    Dim CurLotAvecAncienLot As String = ""
    ''' <summary>
    ''' A value of "T" or "D" overrides the flux type read back from the result structures.
    ''' </summary>
    Dim CurTypeFlux As String = ""

    ''' <summary>
    ''' Filled by creationLotFSE or creationLotDRE and read later by finLotFse or finLotDre when the
    ''' ENVOI_LOT row is written.
    ''' </summary>
    Dim type_emetteur As String = ""
    Dim num_emetteur As String = ""
    Dim nom_praticien As String = ""

    ''' <summary>
    ''' Space-filled strings used to pre-size the fixed-length buffers; their lengths are also
    ''' passed as buffer sizes to FISISV_RecupStruct.
    ''' </summary>
    Dim blocvide As New String(" ", 64000)
    Dim blocvidelong As New String(" ", 128000)
    ''' <summary>
    ''' Raw result buffers of a DRE lot, filled by recuperationStructuresDRE.
    ''' </summary>
    Dim bloc90 As New VB6.FixedLengthString(64000)
    Dim bloc93 As New VB6.FixedLengthString(64000)
    Dim bloc91 As New VB6.FixedLengthString(64000)

    ''' <summary>
    ''' Raw result buffers of an FSE lot; bloc11 is twice as large and is filled from blocvidelong.
    ''' </summary>
    Dim bloc10 As New VB6.FixedLengthString(64000)
    Dim bloc13 As New VB6.FixedLengthString(64000)
    Dim bloc11 As New VB6.FixedLengthString(128000)

    ''' <summary>
    ''' Parsed field views of buffers 13, 10, 93 and 90 from SSVBuffer2Bloc; buffers 11 and 91 are
    ''' stored only as trimmed text.
    ''' </summary>
    Dim mybloc13 As New SSVBloc
    Dim mybloc10 As New SSVBloc

    Dim mybloc93 As New SSVBloc
    Dim mybloc90 As New SSVBloc

    ''' <summary>
    ''' SDES_TYPE_FACTURE of the row that opened the lot; 1 selects the FSE path and any other value
    ''' the DRE path, both when opening and when closing.
    ''' </summary>
    Dim iTypeLot As Short

    ''' <summary>
    ''' Resets all lot state; fsedulot has no storage until this runs, so it must be called before
    ''' EnvoyerFSESelection.
    ''' </summary>
    Public Sub initialiser()
        maxfseparlot = GetPrivateProfileint("signfse", "maxfseparlot", 20, tcecini)
        ' The upper bound maxfseparlot + 1 leaves room for indices 1..maxfseparlot, e.g. 0..21
        ' with the default of 20.
        ReDim fsedulot(maxfseparlot + 1)
        lYEnACombien = 0
        nbrefse = 0
        numlot = 0
        bPremierLotSerie = False
        CurAncienLot = 0
        CurCentreInfo = ""
        Curlot = ""
        CurLotAvecAncienLot = ""
        CurTypeFlux = ""
        type_emetteur = ""
        num_emetteur = ""
        nom_praticien = ""
    End Sub

    '-- Recup num lot -----------------
    Function RecupNoLot(ByVal identps As String, ByRef rs As DAO.Recordset) As Short
        ' Returns the next FSE lot number for identps from table numlot, cycling 1..999; on an
        ' error it returns 0 because the result is never assigned, and creationLotFSE treats 0 as
        ' failure.
        On Error GoTo ERR_Renamed


        ' The caller's recordset is reused only when it sits on a row of the same identps; in
        ' every other case the query is reopened.
        If rs Is Nothing Then
            rs = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & Replace(identps, "'", "''") & "'))", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            ' A recordset at EOF has no current row to edit, so it is queried again.
            If rs.EOF Then
                rs = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & Replace(identps, "'", "''") & "'))", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Else
                ' The open row belongs to another identifier, so it is closed and reloaded for
                ' this one.
                If rs.Fields("identps").Value <> identps Then
                    rs.Close()
                    rs = Nothing
                    '-- On recharge avec le nouvel identifiant --
                    rs = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & Replace(identps, "'", "''") & "'))", DAO.RecordsetTypeEnum.dbOpenDynaset)
                End If
            End If
        End If

        ' No row yet for this identifier: a new one starts at lot number 1.
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("identps").Value = identps
            rs.Fields("derniernolot").Value = 1
            RecupNoLot = rs.Fields("derniernolot").Value
            rs.Update()
        Else
            rs.Edit()
            ' Increment the stored number, e.g. 41 becomes 42.
            rs.Fields("derniernolot").Value = NullDonneZero(rs.Fields("derniernolot")) + 1
            ' Wraps around so numbers stay within 1..999: a stored 999 becomes 1000 and is reset
            ' to 1.
            If rs.Fields("derniernolot").Value > 999 Then
                rs.Fields("derniernolot").Value = 1
            End If
            RecupNoLot = rs.Fields("derniernolot").Value

            rs.Update()
        End If

        Exit Function


' rs is left as it is for the caller, which closes it.
ERR_Renamed:
        erreur("Erreur dans la fonction RecupNoLot")
    End Function

    ''' <summary>
    ''' Advances a three-letter counter whose letters run from 'A' (65) to 'Z' (90) with carry from
    ''' the last letter to the first, e.g. "AAZ" gives "ABA", "AZZ" gives "BAA" and "ZZZ" gives
    ''' "AAA"; only the first three characters are read.
    ''' </summary>
    Function IncrementerNoLotDRE(ByRef lotprec As String) As String
        Dim tmplot As Short
        Dim tmplot1 As Short
        Dim tmplot2 As Short

        ' A value shorter than three characters restarts the sequence.
        If Len(lotprec) < 3 Then
            IncrementerNoLotDRE = "AAA"
        Else
            ' tmplot is the last letter, tmplot1 the middle one and tmplot2 the first one.
            tmplot = Asc(Mid$(lotprec, 3, 1))
            tmplot1 = Asc(Mid$(lotprec, 2, 1))
            tmplot2 = Asc(Mid$(lotprec, 1, 1))

            tmplot = tmplot + 1

            ' Passing 'Z' on the last letter resets it to 'A' and carries one into the middle
            ' letter.
            If tmplot > 90 Then
                tmplot1 = tmplot1 + 1
                tmplot = 65
            End If

            If tmplot1 > 90 Then
                tmplot2 = tmplot2 + 1
                tmplot1 = 65
            End If

            ' Overflow of the first letter wraps the whole counter back to "AAA".
            If tmplot2 > 90 Then
                tmplot2 = 65
                tmplot1 = 65
                tmplot = 65
            End If

            ' Rebuilt in first, middle, last order.
            IncrementerNoLotDRE = Chr(tmplot2) & Chr(tmplot1) & Chr(tmplot)
        End If
    End Function


    ''' <summary>
    ''' Gives the next DRE lot number for identps from the derniernolotDRE column of the numlot row
    ''' that also holds the FSE counter; it returns "" on error, which creationLotDRE rejects.
    ''' </summary>
    Function RecupNoLotDRE(ByVal identps As String) As String
        On Error GoTo ERR_Renamed

        Dim rsNumlot As DAO.Recordset

        rsNumlot = base_envoi.OpenRecordset("SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)='" & Replace(identps, "'", "''") & "'))", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If rsNumlot.EOF Then
            rsNumlot.AddNew()
            rsNumlot.Fields("identps").Value = identps
            ' A new row also gets its FSE counter set to 0 so that column is not left empty.
            rsNumlot.Fields("derniernolot").Value = 0

            rsNumlot.Fields("derniernolotDRE").Value = "AAA"
            RecupNoLotDRE = rsNumlot.Fields("derniernolotDRE").Value

            rsNumlot.Update()
        Else
            rsNumlot.Edit()
            ' An empty stored value restarts the sequence at "AAA"; otherwise IncrementerNoLotDRE
            ' advances it.
            If NullDonneVide(rsNumlot.Fields("derniernolotDRE")) = "" Then
                rsNumlot.Fields("derniernolotDRE").Value = "AAA"
                RecupNoLotDRE = rsNumlot.Fields("derniernolotDRE").Value
            Else
                rsNumlot.Fields("derniernolotDRE").Value = IncrementerNoLotDRE(rsNumlot.Fields("derniernolotDRE").Value)
                RecupNoLotDRE = rsNumlot.Fields("derniernolotDRE").Value
            End If

            rsNumlot.Update()
        End If

        rsNumlot.Close()
        rsNumlot = Nothing


        Exit Function


ERR_Renamed:
        ' The recordset is closed only if it was opened before the error.
        If Not rsNumlot Is Nothing Then rsNumlot.Close()
        erreur("Erreur dans la fonction RecupNoLotDRE")
        RecupNoLotDRE = ""
    End Function


    ''' <summary>
    ''' Reads the three FSE result structures by index 0, 1 and 2 after FISISV_TerminerLot; each
    ''' call must return its own structure number (10, 13, 11), and any other value ends with False.
    ''' </summary>
    Function recuperationStructuresFSE() As Boolean
        Dim retour As Integer
        ' The buffer is filled with spaces first so it has the length passed to the call.
        bloc10.Value = blocvide
        retour = FISISV_RecupStruct(0, bloc10.Value, blocvide.Length)

        ' On a wrong return value the code goes through TrapSSVError and is logged before the
        ' function fails.
        If retour <> 10 Then
            retour = TrapSSVError(retour)
            Log("Erreur sur recup structure 10 : " & retour)
            recuperationStructuresFSE = False
            Exit Function
        End If

        bloc13.Value = blocvide
        retour = FISISV_RecupStruct(1, bloc13.Value, blocvide.Length)

        If retour <> 13 Then
            Log("Erreur sur recup structure 13 : " & retour)
            retour = TrapSSVError(retour)
            recuperationStructuresFSE = False
            Exit Function
        End If

        ' Structure 11 uses the 128000-character buffer.
        bloc11.Value = blocvidelong
        retour = FISISV_RecupStruct(2, bloc11.Value, blocvidelong.Length)

        If retour <> 11 Then
            Log("Erreur sur recup structure 11 : " & retour)
            retour = TrapSSVError(retour)
            recuperationStructuresFSE = False
            Exit Function
        End If

        ' Only structures 13 and 10 are split into fields; finLotFse uses structure 11 as trimmed
        ' text.
        mybloc13 = SSVBuffer2Bloc(bloc13.Value)
        mybloc10 = SSVBuffer2Bloc(bloc10.Value)

        recuperationStructuresFSE = True
        Exit Function

    End Function


    ''' <summary>
    ''' Appends one ENVOI_LOT row describing the closed FSE lot from the parsed result structures
    ''' and the emitter data kept since the lot was opened.
    ''' </summary>
    Function finLotFse(ByVal CurTypeFlux As String) As Boolean
        Dim rslot As DAO.Recordset = Nothing
        ' The row goes to bdd when the send and billing bases are the same, otherwise to
        ' base_envoi.
        If baseenvoi = basefactu Then
            rslot = bdd.OpenRecordset("select * from ENVOI_LOT", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        Else
            Log("basefactu diff baseEnvoi")
            rslot = base_envoi.OpenRecordset("select * from ENVOI_LOT", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        End If

        If rslot Is Nothing Then
            Log("Erreur avant addnew, recordset rslot incorrect")
            finLotFse = False
            Exit Function
        End If

        rslot.AddNew()
        ' ENV_ETAT is set to 0 here and to 1 further down, both before Update, so the stored state
        ' is 1.
        rslot.Fields("ENV_ETAT").Value = 0 '-- en cours 
        ' ENV_CODE is read right after AddNew, before Update; finLotPrecedent writes it to each
        ' member row's SDES_NO_LOT.
        numlot = rslot.Fields("ENV_CODE").Value
        rslot.Fields("ENV_REGROUP_FIC").Value = UCase(mybloc10.Fields(0))
        rslot.Fields("ENV_IDENT_LOT").Value = Trim(bloc13.Value)
        rslot.Fields("ENV_TYPE_EMETTEUR").Value = type_emetteur
        rslot.Fields("ENV_NO_EMETTEUR").Value = num_emetteur
        rslot.Fields("ENV_BLOC").Value = Trim(bloc11.Value)
        rslot.Fields("ENV_ETAT").Value = 1
        rslot.Fields("ENV_NBRE_FSE").Value = lYEnACombien
        rslot.Fields("ENV_NOM_PRAT").Value = nom_praticien
        ' Fields 1, 2 and 4 of structure 13 go to the ARL columns; types 1 and 4 pass through Val.
        rslot.Fields("ENV_ARL_TYPE_EMET").Value = Val(mybloc13.Fields(1))
        rslot.Fields("ENV_ARL_EMETTEUR").Value = mybloc13.Fields(2)
        rslot.Fields("ENV_ARL_NO_LOT").Value = Val(mybloc13.Fields(4))
        rslot.Fields("ENV_ARL_NO_LOT_DRE").Value = ""
        rslot.Fields("ENV_CENTREINFO").Value = CurCentreInfo
        rslot.Fields("ENV_DATE_LOT").Value = Today

        rslot.Fields("ENV_SYNTAXE").Value = mybloc13.Fields(0)
        rslot.Fields("ENV_DESTINATAIRE").Value = mybloc13.Fields(3)
        rslot.Fields("ENV_TYPE_FLUX").Value = mybloc13.Fields(5)
        ' A "T" or "D" flux type from the first row overrides field 5 of structure 13.
        If CurTypeFlux = "T" Or CurTypeFlux = "D" Then
            rslot.Fields("ENV_TYPE_FLUX").Value = CurTypeFlux
        Else
            rslot.Fields("ENV_TYPE_FLUX").Value = mybloc13.Fields(5)
        End If
        rslot.Fields("ENV_VER_CDC").Value = mybloc13.Fields(6)
        rslot.Fields("ENV_TYPE_FACTURE").Value = 1 'FSE
        ' Only a mode value of exactly 1 sets the replacement flag.
        If moderemplacement = 1 Then
            rslot.Fields("ENV_REMPLACEMENT").Value = True
        Else
            rslot.Fields("ENV_REMPLACEMENT").Value = False
        End If
        ' The subject prefix takes the same field 6 as ENV_VER_CDC.
        rslot.Fields("ENV_PREFIXE_SUJET").Value = mybloc13.Fields(6)
        ' NB_TRANS is set only for a group that carries an earlier lot number.
        If CurAncienLot <> 0 Then
            rslot.Fields("NB_TRANS").Value = 1
        End If

        rslot.Update()
        rslot.Close()
        rslot = Nothing
        finLotFse = True

    End Function

    ''' <summary>
    ''' DRE counterpart of recuperationStructuresFSE: structures 90, 93 and 91 are read by index 0,
    ''' 1 and 2, all in 64000-character buffers, and failures are not logged here.
    ''' </summary>
    Function recuperationStructuresDRE() As Boolean
        Dim retour As Integer
        bloc90.Value = blocvide
        retour = FISISV_RecupStruct(0, bloc90.Value, blocvide.Length)

        If retour <> 90 Then
            retour = TrapSSVError(retour)
            recuperationStructuresDRE = False
            Exit Function
        End If

        bloc93.Value = blocvide
        retour = FISISV_RecupStruct(1, bloc93.Value, blocvide.Length)

        If retour <> 93 Then
            retour = TrapSSVError(retour)
            recuperationStructuresDRE = False
            Exit Function
        End If

        bloc91.Value = blocvide
        retour = FISISV_RecupStruct(2, bloc91.Value, blocvide.Length)

        If retour <> 91 Then
            retour = TrapSSVError(retour)
            recuperationStructuresDRE = False
            Exit Function
        End If

        ' Only 93 and 90 are parsed; 91 is stored as trimmed text.
        mybloc93 = SSVBuffer2Bloc(bloc93.Value)
        mybloc90 = SSVBuffer2Bloc(bloc90.Value)

        recuperationStructuresDRE = True

    End Function


    ''' <summary>
    ''' Appends the ENVOI_LOT row for a closed DRE lot; it also works out the ARL destination, which
    ''' may be overridden in test mode or by a debug prompt, before the address is stored.
    ''' </summary>
    Function finLotDre(ByVal CurTypeFlux As String) As Boolean
        Dim rslot As DAO.Recordset

        If baseenvoi = basefactu Then
            rslot = bdd.OpenRecordset("select * from ENVOI_LOT", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        Else
            Log("basefactu diff baseEnvoi")
            rslot = base_envoi.OpenRecordset("select * from ENVOI_LOT", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        End If

        rslot.AddNew()
        rslot.Fields("ENV_ETAT").Value = 0 '-- en cours 

        ' As in finLotFse, ENV_CODE is taken after AddNew and becomes the lot code stamped on the
        ' member rows.
        numlot = rslot.Fields("ENV_CODE").Value

        rslot.Fields("ENV_REGROUP_FIC").Value = UCase(mybloc90.Fields(0))
        rslot.Fields("ENV_IDENT_LOT").Value = Trim(bloc93.Value)
        rslot.Fields("ENV_TYPE_EMETTEUR").Value = type_emetteur
        rslot.Fields("ENV_NO_EMETTEUR").Value = num_emetteur
        rslot.Fields("ENV_BLOC").Value = Trim(bloc91.Value)
        rslot.Fields("ENV_ETAT").Value = 1
        rslot.Fields("ENV_NBRE_FSE").Value = lYEnACombien
        rslot.Fields("ENV_NOM_PRAT").Value = nom_praticien
        '-- Donc les suivants ont un format diferent
        rslot.Fields("ENV_ARL_TYPE_EMET").Value = 0 'On ne peut pas les calculer a partir de la DRE
        rslot.Fields("ENV_ARL_EMETTEUR").Value = mybloc93.Fields(0) '26/02/2007 ajout de l'emetteur sur 14 en DRE
        rslot.Fields("ENV_ARL_NO_LOT").Value = 0
        rslot.Fields("ENV_ARL_NO_LOT_DRE").Value = mybloc93.Fields(2)

        rslot.Fields("ENV_VER_CDC").Value = mybloc93.Fields(6)

        '-- type de flux
        If CurTypeFlux = "T" Or CurTypeFlux = "D" Then
            ' A "T" or "D" flux type from the first row overrides field 5 of structure 93.
            rslot.Fields("ENV_TYPE_FLUX").Value = CurTypeFlux
        Else
            rslot.Fields("ENV_TYPE_FLUX").Value = mybloc93.Fields(5)
        End If

        rslot.Fields("ENV_DATE_LOT").Value = Today
        rslot.Fields("ENV_CENTREINFO").Value = CurCentreInfo
        '-- Gestion des lots DRE multisectorielle --
        rslot.Fields("ENV_DRE_ORG_COMP").Value = mybloc93.Fields(1)


        ' Characters 5-6 of the destination address hold the sector, e.g. "DRE.IP.001.9" gives
        ' "IP", characters 8-10 give "001", and ENV_ARL_NO_DEST becomes "IP001000000000".
        Dim typeSecteur As String = ""
        typeSecteur = Mid$(mybloc93.Fields(3), 5, 2)
        If typeSecteur = "IP" OrElse typeSecteur = "NR" OrElse typeSecteur = "SA" Then
            rslot.Fields("ENV_ARL_NO_DEST").Value = typeSecteur & Mid$(mybloc93.Fields(3), 8, 3) & "000000000"
        Else
            ' Other sectors combine field 1 of structure 93, characters 16-18 of the address and a
            ' trailing "0".
            rslot.Fields("ENV_ARL_NO_DEST").Value = mybloc93.Fields(1) & Mid$(mybloc93.Fields(3), 16, 3) & "0"
        End If

        '-- Destinataire de la DRE --
        If RSStest And RSScentretest = "349" Then
            ' In this test mode the address is replaced after ENV_ARL_NO_DEST was computed, so
            ' that column keeps the value derived from the original address; the sectors IP, NR,
            ' SA, MA, SP and OR keep their code, and any other sector gets a fixed default.
            Dim sSecteur As String = Mid$(mybloc93.Fields(3), 5, 2)
            Select Case sSecteur
                Case "IP"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case "NR"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case "SA"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case "MA"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case "SP"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case "OR"
                    mybloc93.Fields(3) = "DRE." & sSecteur & ".001.9"
                Case Else
                    mybloc93.Fields(3) = "DRE.9999999999.001.9"
            End Select
            mybloc93.Fields(4) = "cnda." & domainedefaut
        End If

        '-- Faut il présenter une fenetre de forçage de l'adresse du destinataire pour debugger?
        If GetPrivateProfileint("FORCAGE_DEBUG", "forcage_dest", 0, tcecini) Then
            Dim modifuser As String
            modifuser = InputBox("FORCAGE : entrez ENV_DRE_ADRESSE" & vbCrLf & "[Défaut : " & mybloc93.Fields(3) & "]")
            If Len(modifuser) Then
                mybloc93.Fields(3) = modifuser
            End If
            modifuser = InputBox("FORCAGE : entrez ENV_DRE_DOMAINE" & vbCrLf & "[Défaut : " & mybloc93.Fields(4) & "]")
            If Len(modifuser) Then
                mybloc93.Fields(4) = modifuser
            End If
        End If
        '-- FIN DRE destinataire

        rslot.Fields("ENV_DRE_ADRESSE").Value = mybloc93.Fields(3) '-- adresse du destinatire dans DRE
        ' The address and domain are stored after any test or debug override.
        rslot.Fields("ENV_DRE_DOMAINE").Value = mybloc93.Fields(4) '-- domaine du destinatire dans DRE

        ' Type 2 marks a DRE lot, against 1 for FSE.
        rslot.Fields("ENV_TYPE_FACTURE").Value = 2 '-- Facture DRE
        If moderemplacement = 1 Then
            rslot.Fields("ENV_REMPLACEMENT").Value = True
        Else
            rslot.Fields("ENV_REMPLACEMENT").Value = False
        End If
        rslot.Fields("ENV_PREFIXE_SUJET").Value = mybloc93.Fields(6)

        If CurAncienLot <> 0 Then
            rslot.Fields("NB_TRANS").Value = 1
        End If

        rslot.Update()

        rslot.Close()
        rslot = Nothing

        finLotDre = True
    End Function

    ''' <summary>
    ''' Closes the open lot. It checks the PIN, calls FISISV_TerminerLot, reads the result
    ''' structures for iTypeLot, writes the ENVOI_LOT row and stamps the member rows. Any failure
    ''' returns False with lieuprobleme naming the last step reached.
    ''' </summary>
    Public Function finLotPrecedent(ByRef lieuprobleme As String, ByRef rsFSenv As DAO.Recordset, ByVal iniMaxFse As Short) As Boolean

        ' Without a reader no PIN is needed, so the code is set to vbNullChar.
        If pasdelecteur Then
            '-- Pas de lecteur donc pas besoin de pin code --
            codepinFSE = vbNullChar
        Else
            ' With a reader, the first lot of a run fails when no PIN code is set; after one pass
            ' the flag is cleared, so later lots skip this check.
            If bPremierLotSerie Then
                If codepinFSE = vbNullChar Then
                    finLotPrecedent = False
                    Exit Function
                Else
                    bPremierLotSerie = False
                End If
            End If

        End If

        ' DoEvents lets pending window messages run before the blocking call.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

        ' lieuprobleme is a progress marker that EnvoyerFSESelection logs when a step fails.
        lieuprobleme = "APRES 3 DOEVENTS AVANT TERMINERLOT"

        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Envoyerfseselection : appel terminer lot")
        End If
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim retour As Integer
        retour = FISISV_TerminerLot(G_resCPS, G_resVitale, codepinFSE)

        ' The wait setting is in seconds, e.g. 4 gives a 4000 ms pause after the call.
        System.Threading.Thread.Sleep(tempsattentelongapreslecteur * 1000)

        ' Return code 1024 is retried once; the second result then goes through the checks below.
        If retour = 1024 Then
            '-- Erreur transitoire 1024 : On relance --
            Log("Erreur 1024 sur FISISV_TerminerLot")
            retour = FISISV_TerminerLot(G_resCPS, G_resVitale, codepinFSE)
        End If

        ' Code 36871 gets a message about the SIRET setting instead of the generic TrapSSVError
        ' handling.
        If retour = 36871 Then
            MsgBox("Le numéro SIRET défini dans vos options de transmission est erroné." & vbCrLf & "Vos factures n'ont pas pu être préparées." & vbCrLf & vbCrLf & "Vérifiez votre configuration (Dans le menu Paramètres/Transmission/Options...) et recommencez la préparation des factures.", MsgBoxStyle.Exclamation, "TransCAM")
            finLotPrecedent = False
            Exit Function
        Else
            If TrapSSVError(retour) Then
                Log("Erreur rencontrée pendant terminer lot : " & retour)
                finLotPrecedent = False
                Exit Function
            End If
        End If

        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Envoyerfseselection : fin appel terminer lot")
        End If

        If TrapSSVError(retour) Then
            finLotPrecedent = False
            Exit Function
        End If

        Dim i As Short
        Dim rsbis As DAO.Recordset = Nothing

        Try
            ' iTypeLot was set by debutLot when this lot was opened, so the structures read here
            ' match the type of lot built.
            If iTypeLot = 1 Then
                lieuprobleme = "AVANT RECUPSTRUCT FSE"
                If Not recuperationStructuresFSE() Then
                    finLotPrecedent = False
                    Exit Function
                End If
            Else
                lieuprobleme = "AVANT RECUPSTRUCT DRE"
                If Not recuperationStructuresDRE() Then
                    finLotPrecedent = False
                    Exit Function
                End If

            End If

            lieuprobleme = "APRES TERMINERLOT AVANT ADDNEW"

            If iTypeLot = 1 Then
                lieuprobleme = "APRES ITYPELOT=1 AVANT RECUPSTRUCT"
                If Not finLotFse(CurTypeFlux) Then
                    finLotPrecedent = False
                    Exit Function
                End If
            Else
                lieuprobleme = "APRES ITYPELOT ELSE AVANT RECUPSTRUCT"
                If Not finLotDre(CurTypeFlux) Then
                    finLotPrecedent = False
                    Exit Function
                End If
            End If

            lieuprobleme = "AVANT NBTRANSVALUE"
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            lieuprobleme = "APRES UPDATE AVANT BEGINTRANS FSE A METTRE EN COURS"
            Dim tmpstring As String
            ' Builds an IN list from fsedulot(1..nbrefse), e.g. codes 12, 15 and 20 give
            ' "in(12,15,20)".
            tmpstring = "select * from stockage_des where sdes_code in("
            For i = 1 To nbrefse
                tmpstring = tmpstring & IIf(i = 1, fsedulot(i), "," & fsedulot(i))
            Next
            tmpstring = tmpstring & ")"
            lieuprobleme = "APRES BEGINTRANS AVANT OPENRECORDSET FSE A METTRE EN COURS"
            ' The member rows are always updated through bdd, whatever base received the ENVOI_LOT
            ' row.
            rsbis = bdd.OpenRecordset(tmpstring)

            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            lieuprobleme = "APRES  OPENRECORDSET AVANT BOUCLE FSE A METTRE EN COURS"
            Dim tmpc As Integer
            tmpc = 0
            ' Each member row gets the new lot code and moves from "in progress" to "send
            ' requested"; this also keeps it out of the next lot's count in creationLotGeneral.
            Do Until rsbis.EOF
                tmpc = tmpc + 1
                lieuprobleme = "DANS BOUCLE FSE A METTRE EN COURS AU NUMERO " & tmpc
                rsbis.Edit()
                rsbis.Fields("SDES_NO_LOT").Value = numlot
                rsbis.Fields("SDES_TRANS_EN_COURS").Value = False
                rsbis.Fields("SDES_TRANS_DEMANDEE").Value = True
                ' The request stamp is the date and time joined as text.
                rsbis.Fields("SDES_DATE_DEMANDE").Value = Today & " " & TimeOfDay
                rsbis.Update()
                rsbis.MoveNext()
            Loop
            lieuprobleme = "APRES BOUCLE FSE A METTRE EN COURS AVANT CLOSE"
            rsbis.Close()
            rsbis = Nothing

            lieuprobleme = "APRES  CLOSE FSE A METTRE EN COURS AVANT COMMITTRANS"

            ' fsedulot is cleared for the next lot; nbrefse is reset separately in
            ' creationLotGeneral.
            ReDim fsedulot(iniMaxFse + 1)

            lieuprobleme = "APRES COMMITTRANS FSE EN COURS AVANT IDLE"
            DAODBEngine_definst.Idle()


            System.Threading.Thread.Sleep(tempsattentelongapreslecteur / 2)
            '-- Mettre ca tout a la fin ----
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            finLotPrecedent = True

        Catch ex As Exception
            ' Logs the exception and closes rsbis if it was opened; the lot row already written is
            ' left in place.
            Log("Envoyerfseselection : erreur lors de l'enregistrement du lot ")
            If ex.InnerException Is Nothing Then
                Log(ex.Message & " " & ex.StackTrace)
            Else
                Log(ex.Message & " –> " & ex.InnerException.Message & " " & ex.StackTrace)
            End If
            finLotPrecedent = False
            If Not rsbis Is Nothing Then
                rsbis.Close()
                rsbis = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sends the three header blocks of an FSE lot (types 7, 8 and 6, in that order) with
    ''' FISISV_CompleterLot after creationLotGeneral started the lot and before any invoice buffer;
    ''' it also gets the lot number and refuses invoices dated after today.
    ''' </summary>
    Public Function creationLotFSE(ByRef lieuprobleme As String, ByRef rsFSenv As DAO.Recordset) As Boolean
        ' ReDim to the field count gives one spare slot; only indices below FieldsCount are
        ' filled.
        Dim blocFE_PS_REEL As New SSVBloc
        blocFE_PS_REEL.Type = 7
        blocFE_PS_REEL.FieldsCount = 2
        ReDim blocFE_PS_REEL.Fields(2)

        Dim blocFE_PS_REMP As New SSVBloc
        blocFE_PS_REMP.Type = 8
        blocFE_PS_REMP.FieldsCount = 14
        ReDim blocFE_PS_REMP.Fields(14)

        Dim blocregroup As New SSVBloc
        blocregroup.Type = 6
        blocregroup.FieldsCount = 1
        ReDim blocregroup.Fields(1)


        lieuprobleme = "APRES ITYPELOT=1 AVANT CREATION BLOCS"
        If moderemplacement Then
            ' In replacement mode the practitioner actually working comes from the replacement
            ' globals; otherwise from the row's SDES_IDENT_PS and its key.
            blocFE_PS_REEL.Fields(0) = identremplacant
            blocFE_PS_REEL.Fields(1) = cleidentremplacant
        Else
            blocFE_PS_REEL.Fields(0) = NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS"))
            blocFE_PS_REEL.Fields(1) = NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_PS"))
        End If

        ' Fixed first field, identical in the DRE header block.
        blocFE_PS_REMP.Fields(0) = "TRNW3E0J0212"
        If moderemplacement Then
            ' In replacement mode the replaced practitioner and the situation of the selected card
            ' entry are sent.
            blocFE_PS_REMP.Fields(1) = identremplace
            blocFE_PS_REMP.Fields(2) = cleidentremplace
            blocFE_PS_REMP.Fields(3) = nomremplace
            blocFE_PS_REMP.Fields(4) = situcps(situec).Fields(0)
        Else
            blocFE_PS_REMP.Fields(1) = NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS"))
            blocFE_PS_REMP.Fields(2) = NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_PS"))
            ' The situation number is sent as a single character with that code, e.g. 3 gives
            ' Chr(3), and 0 falls back to Chr(1).
            If NullDonneZero(rsFSenv.Fields("SDES_NO_SITU")) = 0 Then
                blocFE_PS_REMP.Fields(4) = Chr(1)
            Else
                blocFE_PS_REMP.Fields(4) = Chr(rsFSenv.Fields("SDES_NO_SITU").Value)
            End If
            ' Attention ce champ ne doit pas dépasser 35 caractères
            If Len(Trim(NullDonneVide(rsFSenv.Fields("SDES_RAISON_SOCIALE")))) = 0 Then
                ' The name field uses the company name when it is not blank and the practitioner
                ' name otherwise.
                blocFE_PS_REMP.Fields(3) = rsFSenv.Fields("SDES_NOM_PRAT").Value
            Else
                blocFE_PS_REMP.Fields(3) = rsFSenv.Fields("SDES_RAISON_SOCIALE").Value
            End If
        End If

        Dim nosiret As String = ""
        Dim categorie As String = ""
        Dim statut As String = ""
        Dim modetarif As String = ""
        ' The type lookup key is the emitter number in replacement mode, and otherwise the
        ' identifier followed by its key.
        If moderemplacement = 1 Then
            blocFE_PS_REMP.Fields(5) = RecupererTypePraticien(rsFSenv.Fields("SDES_NO_EMETTEUR").Value, nosiret, categorie, statut, modetarif)
        Else
            blocFE_PS_REMP.Fields(5) = RecupererTypePraticien(blocFE_PS_REMP.Fields(1) & blocFE_PS_REMP.Fields(2), nosiret, categorie, statut, modetarif)
        End If

        ' For a SIRET-type emitter the SIRET is both the block value and num_emetteur; otherwise
        ' the block gets "00000" before the emitter number, while num_emetteur keeps it without
        ' the prefix.
        If blocFE_PS_REMP.Fields(5) = "SI" Then
            blocFE_PS_REMP.Fields(6) = nosiret
            num_emetteur = nosiret
        Else
            blocFE_PS_REMP.Fields(6) = "00000" & NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR"))
            num_emetteur = NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR"))
        End If

        ' Today's date as yyyymmdd followed by "0000", twelve characters in all.
        blocFE_PS_REMP.Fields(7) = VB6.Format(Today, "yyyymmdd") & "0000"
        blocFE_PS_REMP.Fields(8) = "7"

        lieuprobleme = "AVANT RECUPLOT"
        Dim rsNumlot As DAO.Recordset = Nothing
        ' In replacement mode the lot counter is keyed on the first 8 characters of the emitter
        ' number, e.g. "123456789" gives "12345678"; otherwise it is keyed on the practitioner
        ' identifier.
        If moderemplacement = 1 Then
            If Len(NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR"))) >= 8 Then
                RSP.NoLot = RecupNoLot(Mid$(rsFSenv.Fields("SDES_NO_EMETTEUR").Value, 1, 8), rsNumlot)
            Else
                RSP.NoLot = RecupNoLot(NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR")), rsNumlot)
            End If
        Else
            RSP.NoLot = RecupNoLot(NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS")), rsNumlot)
        End If

        '-- Nouvelle gestion du numéro de lot --------------------------
        '-- 14/12/2004 --------------------------------------------------
        If Not (rsNumlot Is Nothing) Then
            ' rsNumlot starts as Nothing, so RecupNoLot always opens a new recordset, which is
            ' closed here.
            rsNumlot.Close()
            rsNumlot = Nothing
        End If

        ' 0 cannot be a valid number (the range is 1..999), so it signals RecupNoLot's error path.
        If RSP.NoLot = 0 Then
            MsgBox("Erreur de récupération du numéro de lot : contactez le support technique TransCAM", MsgBoxStyle.Exclamation, "TransCAM")
            creationLotFSE = False
            Exit Function
        End If

        blocFE_PS_REMP.Fields(9) = RSP.NoLot
        blocFE_PS_REMP.Fields(10) = lYEnACombien

        blocFE_PS_REMP.Fields(11) = Trim$(NullDonneVide(rsFSenv.Fields("SDES_TYPE_IDENT_STRUCTURE")))
        blocFE_PS_REMP.Fields(12) = Trim$(NullDonneVide(rsFSenv.Fields("SDES_IDENT_STRUCTURE")))
        blocFE_PS_REMP.Fields(13) = Trim$(NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_STRUCTURE")))
        ' Without a structure identifier, type "9" is sent with "000000" before the practitioner
        ' identifier and the practitioner key as its key.
        If blocFE_PS_REMP.Fields(12) = "" Then
            blocFE_PS_REMP.Fields(11) = "9"
            blocFE_PS_REMP.Fields(12) = "000000" & blocFE_PS_REMP.Fields(1)
            blocFE_PS_REMP.Fields(13) = blocFE_PS_REMP.Fields(2)
        End If


        ' Formatting to day precision drops any time part, so only the date is compared with
        ' today.
        Dim Dafse As Date = VB6.Format(rsFSenv.Fields("SDES_DATFSE").Value, "dd/mm/yyyy")

        ' A later date is refused, except in agreement mode when the user answers OK to the
        ' warning.
        If Dafse > Today() Then
            Dim bDuHaut As Boolean = True
            If encoursagrement Then
                If MsgBox("Attention la facture numéro " & rsFSenv.Fields("SDES_CODE").Value & " a une  date supérieure à la date du lot !", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "TransCAM") = MsgBoxResult.Ok Then bDuHaut = False
            End If

            If bDuHaut Then
                MsgBox("Impossible d'intégrer la facture numéro " & rsFSenv.Fields("SDES_CODE").Value & " dans un lot : la date de cette FSE serait supérieure à la date du lot !", MsgBoxStyle.Exclamation, "TransCAM")
                creationLotFSE = False
                Exit Function
            End If
        End If
        lieuprobleme = "APRES TEST DATE LOT AVANT COMPLETERLOT"
        ' Each block is serialized by SSVBloc2Buffer and sent with its length; a failing block
        ' stops the function before the next one.
        Dim b As String
        b = ""
        b = SSVBloc2Buffer(blocFE_PS_REEL)
        Dim retour As Integer
        retour = FISISV_CompleterLot(b, Len(b))
        If TrapSSVError(retour) Then
            creationLotFSE = False
            Exit Function
        End If

        lieuprobleme = "APRES COMPLETERLOT AVANT COMPLETERLOT BLOC 8"
        b = SSVBloc2Buffer(blocFE_PS_REMP)
        retour = FISISV_CompleterLot(b, Len(b))

        If TrapSSVError(retour) Then
            creationLotFSE = False
            Exit Function
        End If

        lieuprobleme = "APRES COMPLETERLOT AVANT COMPLETERLOT REGROUP LOT"
        ' The group code is uppercased, matching the case of the grouping key in
        ' EnvoyerFSESelection.
        blocregroup.Fields(0) = UCase$(NullDonneVide(rsFSenv.Fields("SDES_REGROUP_LOT")))
        b = SSVBloc2Buffer(blocregroup)
        retour = FISISV_CompleterLot(b, Len(b))

        If TrapSSVError(retour) Then
            creationLotFSE = False
            Exit Function
        End If

        ' Kept in fields so that finLotFse can write them when the lot closes.
        nom_praticien = blocFE_PS_REMP.Fields(3)
        type_emetteur = blocFE_PS_REMP.Fields(5)

        creationLotFSE = True
    End Function

    Function RecupererTypePraticien(ByVal identfactps As String, ByRef nosiret As String, ByRef categorie As String, ByRef statut As String, ByRef modetarif As String) As String
        '-- nosiret contient le numero SIRET pour un cabinet
        Dim identfact As String = ""
        ' Looks up the practitioner type in an ini file chosen by iprotocole and returns "TP",
        ' "TE" or "SI", filling the ByRef outputs for TE (three values) or SI (the SIRET); the
        ' outputs are cleared first, e.g. iprotocole 3 and ident "X" read section "WS_0X" of
        ' fisisv32.ini.
        Dim ssection As String = ""
        Dim tailleretournee As Integer
        ' A 255-character buffer; each read keeps only the number of characters that
        ' GetPrivateProfileString reports as copied.
        Dim bloc As New VB6.FixedLengthString(255)
        nosiret = ""
        categorie = ""
        statut = ""
        modetarif = ""
        Select Case iprotocole
            Case Is = 1 'rss.ini
                identfact = "rss.ini"
                ssection = "0" & identfactps
            Case Is = 2
                identfact = "fisisv32.ini"
                ssection = "0" & identfactps
            Case Is = 3, 4
                identfact = "fisisv32.ini"
                ssection = "WS_0" & identfactps
        End Select

        ' Types 0 and any unlisted value give "TP", 1 gives "TE", and both 2 and 3 give "SI".
        Select Case GetPrivateProfileint(ssection, "TypePS", 0, identfact)

            Case 0
                RecupererTypePraticien = "TP"
            Case 1
                RecupererTypePraticien = "TE"
                tailleretournee = GetPrivateProfileString(ssection, "CScategorie", "", bloc.Value, 255, identfact)
                categorie = Left(bloc.Value, tailleretournee)
                tailleretournee = GetPrivateProfileString(ssection, "CSstatut", "", bloc.Value, 255, identfact)
                statut = Left(bloc.Value, tailleretournee)
                tailleretournee = GetPrivateProfileString(ssection, "CSmodetarif", "", bloc.Value, 255, identfact)
                modetarif = Left(bloc.Value, tailleretournee)

            Case 2
                RecupererTypePraticien = "SI"
                tailleretournee = GetPrivateProfileString(ssection, "NoSIRET", "", bloc.Value, 255, identfact)
                nosiret = Left(bloc.Value, tailleretournee)
            Case 3
                RecupererTypePraticien = "SI"
                tailleretournee = GetPrivateProfileString(ssection, "NoSIRET", "", bloc.Value, 255, identfact)
                nosiret = Left(bloc.Value, tailleretournee)
            Case Else
                RecupererTypePraticien = "TP"
        End Select
    End Function

    ''' <summary>
    ''' DRE counterpart of creationLotFSE: header blocks of types 87, 88 and 86, eleven fields with
    ''' no structure identifier, a three-letter lot number from RecupNoLotDRE, and a later date is
    ''' always refused.
    ''' </summary>
    Public Function creationLotDRE(ByRef lieuprobleme As String, ByRef rsFSenv As DAO.Recordset) As Boolean

        lieuprobleme = "APRES MODE DRE AVANT FABRICATION BLOCS"
        Dim blocFE_PS_REEL As New SSVBloc
        blocFE_PS_REEL.Type = 87 'Pas du tout 7 (pour DRE)
        blocFE_PS_REEL.FieldsCount = 2
        ReDim blocFE_PS_REEL.Fields(2)

        Dim blocFE_PS_REMP As New SSVBloc
        blocFE_PS_REMP.Type = 88
        blocFE_PS_REMP.FieldsCount = 11
        ReDim blocFE_PS_REMP.Fields(11)

        Dim blocregroup As New SSVBloc
        blocregroup.Type = 86
        blocregroup.FieldsCount = 1
        ReDim blocregroup.Fields(1)


        If moderemplacement Then
            blocFE_PS_REEL.Fields(0) = identremplacant
            blocFE_PS_REEL.Fields(1) = cleidentremplacant
        Else
            blocFE_PS_REEL.Fields(0) = NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS"))
            blocFE_PS_REEL.Fields(1) = NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_PS"))
        End If

        blocFE_PS_REMP.Fields(0) = "TRNW3E0J0212"

        If moderemplacement Then
            blocFE_PS_REMP.Fields(1) = identremplace
            blocFE_PS_REMP.Fields(2) = cleidentremplace
            blocFE_PS_REMP.Fields(3) = nomremplace
            blocFE_PS_REMP.Fields(4) = situcps(situec).Fields(0)
        Else
            blocFE_PS_REMP.Fields(1) = NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS"))
            blocFE_PS_REMP.Fields(2) = NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_PS"))
            If NullDonneZero(rsFSenv.Fields("SDES_NO_SITU")) = 0 Then
                blocFE_PS_REMP.Fields(4) = Chr(1)
            Else
                blocFE_PS_REMP.Fields(4) = Chr(rsFSenv.Fields("SDES_NO_SITU").Value)
            End If
            ' Attention ce champ ne doit pas dépasser 35 caractères
            If Len(Trim(NullDonneVide(rsFSenv.Fields("SDES_RAISON_SOCIALE")))) = 0 Then
                blocFE_PS_REMP.Fields(3) = rsFSenv.Fields("SDES_NOM_PRAT").Value
            Else
                blocFE_PS_REMP.Fields(3) = rsFSenv.Fields("SDES_RAISON_SOCIALE").Value
            End If
        End If

        Dim nosiret As String = ""
        Dim categorie As String = ""
        Dim statut As String = ""
        Dim modetarif As String = ""
        If moderemplacement = 1 Then
            blocFE_PS_REMP.Fields(5) = RecupererTypePraticien(rsFSenv.Fields("SDES_NO_EMETTEUR").Value, nosiret, categorie, statut, modetarif)
        Else
            blocFE_PS_REMP.Fields(5) = RecupererTypePraticien(blocFE_PS_REMP.Fields(1) & blocFE_PS_REMP.Fields(2), nosiret, categorie, statut, modetarif)
        End If

        If blocFE_PS_REMP.Fields(5) = "SI" Then
            blocFE_PS_REMP.Fields(6) = nosiret
            num_emetteur = nosiret
        Else
            blocFE_PS_REMP.Fields(6) = "00000" & NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR"))
            num_emetteur = NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR"))
        End If

        'YYYYMMDDHHMM
        blocFE_PS_REMP.Fields(7) = VB6.Format(Today, "yyyymmdd") & "0000"
        ' Same twelve-character date and constant as in the FSE header.
        blocFE_PS_REMP.Fields(8) = "7"

        Dim lot As String = ""
        If moderemplacement = 1 Then
            ' In replacement mode the DRE counter is keyed on the first 8 characters of the
            ' emitter number, as in the FSE path.
            lot = RecupNoLotDRE(Left(NullDonneVide(rsFSenv.Fields("SDES_NO_EMETTEUR")), 8))
        Else
            lot = RecupNoLotDRE(NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS")))
        End If

        ' "" is the error result of RecupNoLotDRE.
        If lot = "" Then
            MsgBox("Erreur de récupération du numéro de lot DRE: contactez le support technique TransCAM", MsgBoxStyle.Exclamation, "TransCAM")
            creationLotDRE = False
            Exit Function
        End If

        blocFE_PS_REMP.Fields(9) = lot
        blocFE_PS_REMP.Fields(10) = lYEnACombien

        ' Unlike the FSE path there is no agreement-mode override for a later date.
        Dim Dafse As Date = VB6.Format(rsFSenv.Fields("SDES_DATFSE").Value, "dd/mm/yyyy")

        If Dafse > Today() Then
            MsgBox("Impossible d'intégrer la DRE numéro " & rsFSenv.Fields("SDES_CODE").Value & " dans un lot : la date de cette DRE serait supérieure à la date du lot !", MsgBoxStyle.Exclamation, "TransCAM")
            creationLotDRE = False
            Exit Function
        End If

        lieuprobleme = "APRES TEST DATE AVANT COMPLETERLOT"

        Dim b As String
        b = ""
        b = SSVBloc2Buffer(blocFE_PS_REEL)
        Dim retour As Integer
        retour = FISISV_CompleterLot(b, Len(b))

        If TrapSSVError(retour) Then
            creationLotDRE = False
            Exit Function
        End If


        b = SSVBloc2Buffer(blocFE_PS_REMP)
        retour = FISISV_CompleterLot(b, Len(b))

        If TrapSSVError(retour) Then
            creationLotDRE = False
            Exit Function
        End If

        blocregroup.Fields(0) = UCase$(NullDonneVide(rsFSenv.Fields("SDES_REGROUP_LOT")))
        b = SSVBloc2Buffer(blocregroup)
        retour = FISISV_CompleterLot(b, Len(b))

        If TrapSSVError(retour) Then
            creationLotDRE = False
            Exit Function
        End If

        nom_praticien = blocFE_PS_REMP.Fields(3)
        type_emetteur = blocFE_PS_REMP.Fields(5)

        creationLotDRE = True
    End Function

    ''' <summary>
    ''' Prepares a new lot from its first row: it resets the row counter, keeps the grouping values,
    ''' counts the matching rows, calls FISISV_CommencerLot and, in health-centre mode, sends a
    ''' group 15 block.
    ''' </summary>
    Public Function creationLotGeneral(ByRef lieuprobleme As String, ByRef rsFSenv As DAO.Recordset, ByVal inimaxfse As Short) As Boolean
        lieuprobleme = "APRES NOUVEAU LOT AVANT NBRFSE=0"
        nbrefse = 0

        Curlot = UCase(rsFSenv.Fields("SDES_REGROUP_LOT").Value)

        CurTypeFlux = NullDonneVide(rsFSenv.Fields("SDES_TYPE_FLUX"))

        ' The key must be built exactly as lotAvecAncienLot in EnvoyerFSESelection, or every row
        ' would be seen as a new lot.
        CurLotAvecAncienLot = UCase(rsFSenv.Fields("SDES_REGROUP_LOT").Value & NullDonneVide(rsFSenv.Fields("SDES_ANCIEN_NO_LOT")))
        CurAncienLot = NullDonneZero(rsFSenv.Fields("SDES_ANCIEN_NO_LOT"))

        CurCentreInfo = NullDonneVide(rsFSenv.Fields("SDES_CENTREINFO"))
        '-- Calcul du nombre de FSE à mettre en lot --
        Dim rsYEnAcombien As DAO.Recordset
        ' Rows without an earlier lot number match a null or 0 value; otherwise only rows with
        ' that exact number are counted, and in both cases only rows still marked in progress.
        If NullDonneZero(rsFSenv.Fields("SDES_ANCIEN_NO_LOT")) = 0 Then
            rsYEnAcombien = bdd.OpenRecordset("SELECT stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT, Count(stockage_DES.SDES_CODE) AS COMBIEN From stockage_DES GROUP BY stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT HAVING (((stockage_DES.SDES_REGROUP_LOT)='" & Replace(Curlot, "'", "''") & "') AND ((stockage_DES.SDES_TRANS_EN_COURS)=True) AND (stockage_des.SDES_ANCIEN_NO_LOT IS NULL OR stockage_des.SDES_ANCIEN_NO_LOT = 0))", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Else
            rsYEnAcombien = bdd.OpenRecordset("SELECT stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT, Count(stockage_DES.SDES_CODE) AS COMBIEN From stockage_DES GROUP BY stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT HAVING (((stockage_DES.SDES_REGROUP_LOT)='" & Replace(Curlot, "'", "''") & "') AND ((stockage_DES.SDES_TRANS_EN_COURS)=True) AND stockage_des.SDES_ANCIEN_NO_LOT = " & NullDonneZero(rsFSenv.Fields("SDES_ANCIEN_NO_LOT")) & ")", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If


        ' The count is capped at the lot limit, e.g. 45 rows with limit 20 give 20; after that lot
        ' closes its rows are no longer in progress, so the next counts give 25, capped to 20, and
        ' then 5.
        lYEnACombien = rsYEnAcombien.Fields("COMBIEN").Value
        If lYEnACombien >= inimaxfse Then
            lYEnACombien = inimaxfse
        End If
        rsYEnAcombien.Close()
        rsYEnAcombien = Nothing

        lieuprobleme = "APRES CLOSE YENACOMBIEN AVANT COMMENCERLOT"
        FISISV_CommencerLot()

        '-- Traitements de centre de soins --
        If modecentredesante Then
            ' In health-centre mode the practitioner must be type "TE" with a category set; the
            ' three values go in a group 15 block and the function returns here.
            Dim tmpCodeID As String = "", tmpIDCentre As String = "", tmpIdPs As String = "", tmpSituPs As String = ""
            ' Outputs are passed by position, so tmpIDCentre receives the category, tmpIdPs the
            ' status and tmpSituPs the tariff mode.
            If RecupererTypePraticien(NullDonneVide(rsFSenv.Fields("SDES_IDENT_PS")) & NullDonneVide(rsFSenv.Fields("SDES_CLE_IDENT_PS")), tmpCodeID, tmpIDCentre, tmpIdPs, tmpSituPs) = "TE" Then
                If Len(tmpIDCentre) > 0 Then

                    Dim GSV As New GroupeSV
                    GSV.SupprimerChamps()
                    GSV.TypeDeGroupe = 15 'No Id Centre de Soins
                    GSV.AjouterChamp(tmpIDCentre)
                    GSV.AjouterChamp(tmpIdPs)
                    GSV.AjouterChamp(tmpSituPs)
                    If TrapSSVError(FISISV_CompleterLot(GSV.Buffer, GSV.Taillebuffer)) Then Return False
                    System.Threading.Thread.Sleep(tempsattentelongapreslecteur / 2)
                    Return True
                Else
                    MsgBox("La catégorie d'Etablissement ou de Centre de Soins de ce praticien n'est pas définie." & vbNewLine & "Vous devez définir cette information dans la fenêtre 'Paramètres de transmission'.", MsgBoxStyle.Exclamation, "TransCAM")
                    Return False
                End If
            Else
                MsgBox("Votre type de Professionnel de Santé n'est pas 'Etablissement ou Centre de Soins'." & vbNewLine & "Vous devez définir cette information dans la fenêtre 'Paramètres de transmission'.", MsgBoxStyle.Exclamation, "TransCAM")
                Return False
            End If
        End If
        '-- Fin traitements de centre de soins --

        Return True
    End Function


    ''' <summary>
    ''' Rejects rows with no SDES_TYPE_FACTURE, runs the general lot setup, then builds the FSE or
    ''' DRE header according to that column.
    ''' </summary>
    Public Function debutLot(ByRef lieuprobleme As String, ByRef rsFSenv As DAO.Recordset, ByVal iniMaxFse As Short) As Boolean

        If IsDBNull(rsFSenv.Fields("SDES_TYPE_FACTURE").Value) Then
            MsgBox("Erreur dans la préparation : la facture numéro " & rsFSenv.Fields("SDES_CODE").Value & " a été créée avec une version 1.3.xx de TransCAM (Cahier des Charges SESAM-Vitale 1.31) et ne peut pas être mise en lots. " & _
                   "Vous devez annuler cette facture et la traiter manuellement avant de refaire une préparation des factures.", MsgBoxStyle.Critical, "TransCAM")
            debutLot = False
            Exit Function
        End If

        If Not creationLotGeneral(lieuprobleme, rsFSenv, iniMaxFse) Then
            debutLot = False
            Exit Function
        End If
        ' iTypeLot is taken from the first row and drives the close of this lot in
        ' finLotPrecedent.
        iTypeLot = rsFSenv.Fields("SDES_TYPE_FACTURE").Value

        If iTypeLot = 1 Then
            debutLot = creationLotFSE(lieuprobleme, rsFSenv)
        Else
            debutLot = creationLotDRE(lieuprobleme, rsFSenv)
        End If

    End Function

    '-- A conserver pour être compatible avec le code interface.dll qui pourrait ne pas être à jour  ---
    Function midjc(ByVal entree As String, ByVal debut As Long, ByVal lentree As Long) As String
        ' Returns the requested substring and only warns when its last four characters do not
        ' contain "<#F>"; the text is returned either way.
        Dim bufferretour As String = ""
        bufferretour = Mid(entree, debut, lentree)
        If InStr(Right(bufferretour, 4), "<#F>") = 0 Then
            MsgBox("Erreur dans la facture pas de #F a la fin : " & entree)
        End If
        midjc = bufferretour
    End Function

    ''' <summary>
    ''' Main loop: rows sharing a grouping key must be adjacent in rsFSenv, since a lot closes as
    ''' soon as the key differs from the previous row's. It returns True after the data ends with
    ''' every lot closed, and False after logging the marker of the failing step.
    ''' </summary>
    Public Function EnvoyerFSESelection(ByRef rsFSenv As DAO.Recordset) As Boolean

        Dim lieuprobleme As String = ""
        Dim messagerreur As String = ""
        Dim lotAvecAncienLot As String = ""

        ' Makes the first lot closed in this run check the PIN code.
        bPremierLotSerie = True

        Try

            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : début boucle fabrication lots")
            End If
            Dim bufferretour As String
            Dim rettss As Integer
            Do

                lieuprobleme = "APRES BOUCLE DO AVANT TEST EOF"

                ' At EOF the key is empty, so the close test below can still see the end of data.
                If Not rsFSenv.EOF Then
                    lotAvecAncienLot = UCase(rsFSenv.Fields("SDES_REGROUP_LOT").Value & NullDonneVide(rsFSenv.Fields("SDES_ANCIEN_NO_LOT")))
                Else
                    lotAvecAncienLot = ""
                End If

                lieuprobleme = "APRES TEST EOF AVANT TEST CHGT LOT"

                ' A lot is closed only if one is open (non-empty key) and the data ended, the key
                ' changed or the lot is full; e.g. with limit 20 the 21st row of one group closes
                ' the lot and opens another with the same key.
                If (rsFSenv.EOF And Len(CurLotAvecAncienLot) > 0) Or (Not rsFSenv.EOF And Len(CurLotAvecAncienLot) > 0 And (CurLotAvecAncienLot <> lotAvecAncienLot Or nbrefse >= maxfseparlot)) Then
                    '-- On détecte le changement de numéro de lot, donc on le marque dans la base --
                    '-- On ferme le lot précedent --

                    If Not finLotPrecedent(lieuprobleme, rsFSenv, maxfseparlot) Then
                        GoTo traitement_erreur
                    End If
                    ' numlot now holds the ENV_CODE written by finLotFse or finLotDre.
                    interface_librairie.afficherMessageAttente("Préparation du lot .." & numlot & " terminée")
                End If

                ' Leaves only after the last open lot has been closed above.
                If rsFSenv.EOF Then
                    Exit Do 'On a fini le lot
                End If

                '-- Avant d'ajouter des FSE dans ce nouveau lot on le crée --
                If CurLotAvecAncienLot <> lotAvecAncienLot Or nbrefse >= maxfseparlot Then
                    ' On the first row the stored key is still empty, so a lot is opened; the same
                    ' test reopens after a key change or a full lot.
                    If Not debutLot(lieuprobleme, rsFSenv, maxfseparlot) Then
                        GoTo traitement_erreur
                    End If
                End If


                lieuprobleme = "APRES COMPLETERLOT AVANT MIDJC FSE"

                ' Start 1 with the full length gives the whole buffer; midjc only adds the
                ' end-marker check.
                bufferretour = midjc(rsFSenv.Fields("SFSE_SSVBLOC").Value, 1, Len(rsFSenv.Fields("SFSE_SSVBLOC").Value))
                lieuprobleme = "APRES MIDJC FSE AVANT COMPLETERLOT"
                rettss = FISISV_CompleterLot(bufferretour, Len(bufferretour))

                If TrapSSVError(rettss) Then
                    GoTo traitement_erreur
                End If

                ' Incremented before storing, so fsedulot is filled from index 1.
                nbrefse = nbrefse + 1

                fsedulot(nbrefse) = CInt(rsFSenv.Fields("SDES_CODE").Value)
                interface_librairie.afficherMessageAttente("fin mise en lot de la facture .." & fsedulot(nbrefse))
                rsFSenv.MoveNext()
                lieuprobleme = "APRES MOVENEXT AVANT LOOP"

            Loop

        Catch ex As Exception
            ' On an exception a wait setting of 1..11 grows by 2 and is saved to the ini file,
            ' e.g. 4 becomes 6; once it reaches 12 or 13 it stops growing.
            messagerreur = ex.Message
            If tempsattentelongapreslecteur > 0 And tempsattentelongapreslecteur < 12 Then
                tempsattentelongapreslecteur = tempsattentelongapreslecteur + 2
                WritePrivateProfilestring("Options", "tempsattentelongapreslecteur", tempsattentelongapreslecteur, tcecini)
            End If

            GoTo traitement_erreur
        End Try

        ' On success the caller's recordset is closed and its variable set to Nothing through
        ' ByRef; on failure it is left open.
        rsFSenv.Close()
        rsFSenv = Nothing

        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Fin Envoyerfseselection")
        End If
        EnvoyerFSESelection = True
        Exit Function

' Every failure path ends here, logging the last progress marker with any exception text.
traitement_erreur:
        Log("Erreur EnvoyerfseSelection : " & lieuprobleme & "   " & messagerreur)
        EnvoyerFSESelection = False
    End Function

End Class
