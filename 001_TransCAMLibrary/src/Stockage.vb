' Keeps invoices in two tables named from a root: one header row in <root>_DES, and ordered bloc
' rows in <root>_FSE whose SFSE_CODE_STOCK equals the header's SDES_CODE. CreerStockage and
' Stocker write a new invoice, RecupererStockage reads its blocs back, and SupprimerStockage,
' DupliquerStockage and StockageSupprimerGroupe delete, copy or prune rows. SignerFSEStockee
' replays the unsigned blocs through the FISISV_* calls and stores the returned structure as a
' signed bloc; for invoice type "3" it splits the invoice into a linked pair.
' SecuriserFactureStockee does the same with the TLA calls on a bloc that is already signed. Both
' rely on module globals (bdd, tcecini, tempsattentelongapreslecteur, DAODBEngine_definst, reader
' handles and PIN) and raise the stored wait time by 2 after a failed storage step.
Imports DAO
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Module Stockage
    ''' <summary>
    ''' Header values handed to CreerStockage. The VBFixedString and MarshalAs attributes give fixed
    ''' widths for VB file I/O and marshalling only; a plain .NET assignment keeps the string's real
    ''' length, which is why CreerStockage cuts nomprescrip itself. Members with no attribute are
    ''' ordinary variable-length strings.
    ''' </summary>
    Structure descsto
        Dim datfse As Date
        Dim nopatient As Integer
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Public nompatient As String
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Public prenompatient As String
        <VBFixedString(13), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=13)> Public nosecu As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public aldfse As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public accfse As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public tpamo As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public tpcomp As String
        Dim lieuexec As Short
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public carnetm As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public atnbjours As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public atdatefin As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public datpres As String
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public idprescripteur As String
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public idprescription As String
        Dim nofseann As Integer
        Dim datefseann As Date
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Public nomprescrip As String
        Dim codepraticien As Integer
        Dim fsesignee As Short
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public typefs As String
        Dim identps As String
        Dim cleidentps As String
        Dim nositu As Short
        Dim noemetteur As String
        Dim nomprat As String
        Dim raisonsoc As String
        Dim centreinfo As String
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public type_ident_structure As String
        <VBFixedString(14), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Public ident_structure As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public cle_ident_structure As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public type_facture As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public emplacement_facture As String
        Dim no_facture_associee As Integer
        Dim no_fse_associee As Integer
        Dim no_dre_associee As Integer
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public idremplacant As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public type_de_flux As String
        Dim etat_tla As Short
        Dim no_fact_tla As Integer
        Dim no_serie_tla As String
        Dim nb_charg_tla As Short
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public TRIBORDEREAU As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public NAISSBENEF As String
        Dim idOrdonnancier As String
        Dim numOrdonnancier As String

        'mise à jour du 12/07/2013 Ajout gestion des bénéficiaires non identifiés
    End Structure
    ''' <summary>
    ''' Two descsto values shared at module level by every caller of this module.
    ''' </summary>
    Public sto_param, sto_fse As descsto
    ''' <summary>
    ''' Adds one header row and returns its SDES_CODE, or 0 on any exception or when the code
    ''' exceeds 999999999. The row starts with lot 0, no transmission requested, no ARL and
    ''' unsigned; everything else comes from ds. Blocs are not written here: the caller passes the
    ''' returned code to Stocker.
    ''' </summary>
    Function CreerStockage(ByRef db As DAO.Database, racine_table As String, ds As descsto) As Integer
        Try
            Dim rs As DAO.Recordset, retour As Integer
            ' The dynaset opens the whole header table only so that AddNew can be called on it.
            rs = db.OpenRecordset(racine_table & "_DES", RecordsetTypeEnum.dbOpenDynaset)
            rs.AddNew()
            rs.Fields("sdes_no_lot").Value = 0
            rs.Fields("sdes_trans_demandee").Value = False
            rs.Fields("sdes_arl").Value = False
            rs.Fields("sdes_fse_signee").Value = False
            rs.Fields("sdes_datfse").Value = ds.datfse
            rs.Fields("SDES_NOPATIENT").Value = ds.nopatient
            rs.Fields("sdes_nompatient").Value = ds.nompatient
            rs.Fields("sdes_prenompatient").Value = ds.prenompatient
            rs.Fields("SDES_NOSECU").Value = ds.nosecu
            rs.Fields("SDES_aldfse").Value = ds.aldfse
            rs.Fields("SDES_accfse").Value = ds.accfse
            rs.Fields("sdes_tpamo").Value = ds.tpamo
            rs.Fields("sdes_tpcomp").Value = ds.tpcomp
            rs.Fields("SDES_lieuexec").Value = ds.lieuexec
            rs.Fields("SDES_carnetm").Value = ds.carnetm
            rs.Fields("SDES_atdatefin").Value = ds.atdatefin
            rs.Fields("SDES_atnbjours").Value = ds.atnbjours
            rs.Fields("SDES_datpres").Value = ds.datpres
            rs.Fields("SDES_idprescripteur").Value = ds.idprescripteur
            rs.Fields("SDES_idprescription").Value = ds.idprescription
            rs.Fields("SDES_nofseann").Value = ds.nofseann
            rs.Fields("SDES_datefseann").Value = ds.datefseann
            ' Only the prescriber name is cut here: a 30-character name keeps its first 27
            ' characters, and Nothing is left as it is.
            If ds.nomprescrip IsNot Nothing Then If ds.nomprescrip.Length > 27 Then ds.nomprescrip = Mid(ds.nomprescrip, 1, 27)
            rs.Fields("sdes_nom_prescript").Value = ds.nomprescrip
            rs.Fields("SDES_CODE_PRATICIEN").Value = ds.codepraticien
            ' This overwrites the False written at the start of the method, so the signed flag
            ' finally stored is ds.fsesignee.
            rs.Fields("sdes_fse_signee").Value = ds.fsesignee
            rs.Fields("SDES_TYPE_FSE").Value = ds.typefs
            rs.Fields("SDES_IDENT_PS").Value = ds.identps
            rs.Fields("SDES_CLE_IDENT_PS").Value = ds.cleidentps
            rs.Fields("SDES_NOM_PRAT").Value = ds.nomprat
            rs.Fields("SDES_NO_SITU").Value = ds.nositu
            rs.Fields("SDES_NO_EMETTEUR").Value = ds.noemetteur
            rs.Fields("SDES_RAISON_SOCIALE").Value = ds.raisonsoc
            rs.Fields("SDES_CENTREINFO").Value = ds.centreinfo
            ' For the root "brouillon", the structure, linked-invoice and TLA columns are not
            ' written and keep their table defaults. Every other root gets all of them.
            If racine_table <> "brouillon" Then
                rs.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = ds.type_ident_structure
                rs.Fields("SDES_IDENT_STRUCTURE").Value = ds.ident_structure
                rs.Fields("SDES_CLE_IDENT_STRUCTURE").Value = ds.cle_ident_structure
                rs.Fields("SDES_type_facture").Value = ds.type_facture
                rs.Fields("SDES_emplacement_facture").Value = ds.emplacement_facture
                rs.Fields("SDES_no_fse_associee").Value = ds.no_fse_associee
                rs.Fields("SDES_no_dre_associee").Value = ds.no_dre_associee
                rs.Fields("SDES_no_facture_associee").Value = ds.no_facture_associee
                rs.Fields("SDES_idremplacant").Value = ds.idremplacant
                rs.Fields("SDES_TYPE_FLUX").Value = ds.type_de_flux
                rs.Fields("SDES_ETAT_TLA").Value = ds.etat_tla
                rs.Fields("SDES_NO_FACT_TLA").Value = ds.no_fact_tla
                ' A missing TLA serial number is stored as 0 instead of Nothing.
                If ds.no_serie_tla Is Nothing Then
                    rs.Fields("SDES_NO_SERIE_TLA").Value = 0
                Else
                    rs.Fields("SDES_NO_SERIE_TLA").Value = ds.no_serie_tla
                End If
                rs.Fields("SDES_NB_CHARG_TLA").Value = ds.nb_charg_tla
            End If
            ' SDES_ABSENCEORDO is cleared to an empty string for every new row, whatever ds holds.
            rs.Fields("SDES_ABSENCEORDO").Value = ""
            rs.Fields("SDES_TRIBORDEREAU").Value = ds.TRIBORDEREAU
            rs.Fields("SDES_NAISSBENEF").Value = ds.NAISSBENEF
            ' The code is read between AddNew and Update. DAO fills the AutoNumber field as soon
            ' as AddNew runs, so the value is already there before the row is saved.
            retour = rs.Fields("sdes_code").Value
            rs.Update()
            rs.Close()
            rs = Nothing
            CreerStockage = retour
            ' The row has already been written when this check runs, so it is deleted again and
            ' the caller receives 0 instead of the code.
            If retour > 999999999 Then
                MsgBox("Impossible de stocker la feuille de soins : numéro de FSE supérieur à 999999999." & vbCrLf &
                       "Vous devez créer une deuxième base de données TransCAM.", vbCritical, "TransCAM")
                CreerStockage = 0
                SupprimerStockage(db, racine_table, retour)
            End If
        Catch ex As Exception
            erreur("Erreur dans la fonction CreerStockage " & ex.ToString & vbCrLf & ex.StackTrace)
            CreerStockage = 0
        End Try
    End Function
    ''' <summary>
    ''' Deletes the header and then all its blocs. It returns -1 when both statements run and 0 when
    ''' either raises. If the first delete fails, the second is skipped, so the blocs stay in place.
    ''' </summary>
    Function SupprimerStockage(db As DAO.Database, racine_table As String, no_stockage As Integer) As Short
        Log("Suppression stockage " & racine_table & " identifiant : " & Trim(Str(no_stockage)))
        On Error GoTo err_supp
        ' The code is appended to the SQL text as a number. A code with no matching row deletes
        ' nothing and raises no error.
        db.Execute("delete from " & racine_table & "_DES where SDES_CODE = " & no_stockage)
        db.Execute("delete from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_stockage)
        On Error GoTo 0
        Return (-1)
err_supp:
        erreur("Erreur dans la fonction SupprimerStockage")
        Return 0
    End Function

    ''' <summary>
    ''' Writes tabssv as unsigned bloc rows of storage no_stockage, one row per element, starting at
    ''' index 0. It stops at the first element whose Type is 0, or after index 100, so at most 101
    ''' rows are written. For example, types 5, 7, 0 give two rows.
    ''' </summary>
    Public Function Stocker(db As DAO.Database, racine_table As String, no_stockage As Integer, tabssv() As SSVBloc) As Short
        On Error GoTo err_stock
        Dim j As Short, rs As DAO.Recordset
        rs = db.OpenRecordset(racine_table & "_FSE", RecordsetTypeEnum.dbOpenDynaset)
        For j = 0 To 100
            ' The array must hold a Type-0 terminator or at least 101 elements. Otherwise the
            ' index error jumps to err_stock and the function returns 0, with the rows already
            ' written left in place.
            If tabssv(j).Type = 0 Then
                Exit For
            End If
            rs.AddNew()
            rs.Fields("sfse_code_stock").Value = no_stockage
            rs.Fields("SFSE_SIGNEE").Value = False
            ' Each bloc is serialised to text by SSVBloc2Buffer before it is stored.
            ' RecupererStockage reverses this with SSVBuffer2Bloc.
            rs.Fields("sfse_ssvbloc").Value = SSVBloc2Buffer(tabssv(j))
            rs.Update()
        Next
        rs.Close()
        rs = Nothing
        Return (-1)
err_stock:
        erreur("Erreur dans la fonction Stocker")
        If rs IsNot Nothing Then rs.Close()
        Return 0
    End Function
#Disable Warning BC42105 ' La fonction ne « retourne » pas de valeur sur tous les chemins de code
    ''' <summary>
    ''' Fills tabssv from index 0 with the blocs of one storage code and then sets Type = 0 on the
    ''' next element as a terminator. The caller's array therefore needs room for the row count plus
    ''' one. With no rows, only tabssv(0).Type is set to 0.
    ''' </summary>
    Public Function RecupererStockage(db As DAO.Database, racine_table As String, no_stockage As Integer, ByRef tabssv() As SSVBloc) As Short
#Enable Warning BC42105 ' La fonction ne « retourne » pas de valeur sur tous les chemins de code
        On Error GoTo err_recup
        Dim rs As DAO.Recordset, i As Short, chaine As String = ""
        i = 0
        ' ORDER BY SFSE_CODE returns the blocs in the order their rows were added, which is the
        ' order Stocker wrote them.
        chaine = "SELECT DISTINCTROW SFSE_SSVBLOC" & " From " & racine_table & "_FSE Where SFSE_CODE_STOCK = " & no_stockage & " ORDER BY SFSE_CODE"
        rs = db.OpenRecordset(chaine, RecordsetTypeEnum.dbOpenSnapshot)
        While Not rs.EOF
            tabssv(i) = SSVBuffer2Bloc(rs.Fields("sfse_ssvbloc").Value)
            i = i + 1
            rs.MoveNext()
        End While
        tabssv(i).Type = 0
        rs.Close()
        rs = Nothing
        Return (-1)
err_recup:
        erreur("Erreur dans la fonction RecupererStockage")
        Return 0
    End Function

    ''' <summary>
    ''' Passes the first signed bloc of invoice no through the TLA securing calls. It then replaces
    ''' that bloc with the returned structure and marks the header as type "E" with the new lot key.
    ''' Returns True only when every step succeeds; each early exit closes the recordsets it opened
    ''' and returns False.
    ''' </summary>
    Function SecuriserFactureStockee(db As DAO.Database, racine_table As String, no As Integer) As Boolean
        Dim rs_t As DAO.Recordset, rs_f As DAO.Recordset, rs_p As DAO.Recordset
        Dim bloc As New GroupeSV

        ' The practitioner comes from the global bdd and identtableprat, not from db. Its
        ' noidentfac and cleidentfac are joined and passed to FISISV_TLA_SecuriserFacture below.
        rs_p = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat, RecordsetTypeEnum.dbOpenSnapshot)
        If rs_p.EOF Then
            MsgBox("Fonction SecuriserFactureStockee: enregistrement praticien courant non trouvé", vbCritical, "TransCAM")
            rs_p.Close()
            rs_p = Nothing
            Return False
        End If

        rs_t = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no, RecordsetTypeEnum.dbOpenDynaset)
        ' Only signed blocs are selected, and only the current first row is read further down.
        rs_f = db.OpenRecordset("select * from " & racine_table & "_FSE where sfse_code_stock = " & no & " and SFSE_SIGNEE = true", RecordsetTypeEnum.dbOpenDynaset)
        If rs_t.EOF Or rs_f.EOF Then
            MsgBox("Fonction SecuriserFactureStockee: Impossible de trouver la facture à sécuriser dans le stockage", vbCritical, "TransCAM")
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Return False
        End If

        ' The calls must run in this order: start the input zone, complete it with the bloc, then
        ' secure. TrapSSVError decides which return codes count as failures.
        Dim lRetour As Integer = FISISV_TLA_CommencerZoneEntree()
        If TrapSSVError(lRetour) <> 0 Then
            SecuriserFactureStockee = False
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If


        ' The stored signed bloc must be one of the four group types tested next. Any other type
        ' stops the function before anything is sent.
        bloc.Buffer = rs_f.Fields("SFSE_SSVBLOC").Value

        If bloc.TypeDeGroupe <> 151 And bloc.TypeDeGroupe <> 154 And bloc.TypeDeGroupe <> 161 And bloc.TypeDeGroupe <> 164 Then
            MsgBox("Fonction SecuriserFactureStockee: structure récupérée différente de 151, 154, 161 ou 164", vbCritical, "TransCAM")
            SecuriserFactureStockee = False
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If

        lRetour = FISISV_TLA_CompleterZoneEntree(bloc.Buffer, bloc.TailleBuffer)
        If TrapSSVError(lRetour) <> 0 Then
            SecuriserFactureStockee = False
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If
        ' situec is passed as a single character built from its code with Chr.
        lRetour = FISISV_TLA_SecuriserFacture(G_resCPS, G_resVitale, codepin, Chr(situec), rs_p.Fields("noidentfac").Value & rs_p.Fields("cleidentfac").Value)
        If TrapSSVError(lRetour) <> 0 Then
            SecuriserFactureStockee = False
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If

        'attendre le temps d'attente long car risque que non respecter
        Threading.Thread.Sleep(tempsattentelongapreslecteur * 1000)


        ' The result buffer is 32000 spaces. FISISV_RecupStruct returns the structure type it
        ' copied, so the value is checked against 150 and 160 and not against zero.
        Dim buffer_resultats As String
        buffer_resultats = Space(32000)
        lRetour = FISISV_RecupStruct(0, buffer_resultats, 32000)
        If lRetour <> 150 And lRetour <> 160 Then
            MsgBox("Structure récupérée différente de 150 ou 160 dans SecuriserFactureStockee()", vbCritical, "Erreur RecupStruct")
            SecuriserFactureStockee = False
            rs_p.Close()
            rs_p = Nothing
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If
TraiterResultat:
        ' The error handler is set only after BeginTrans. As a result, only failures in the block
        ' that follows reach the Rollback at errsecurfacstock.
        DAODBEngine_definst.BeginTrans()
        On Error GoTo errsecurfacstock
        bloc.Buffer = buffer_resultats
        ' The old signed row is deleted and a new one is added on the same recordset with the
        ' trimmed result. The header update is saved before the new bloc row, and both are inside
        ' the transaction.
        rs_f.Delete()
        rs_f.AddNew()
        rs_f.Fields("SFSE_CODE_STOCK").Value = no
        rs_f.Fields("SFSE_SIGNEE").Value = True
        rs_f.Fields("SFSE_SSVBLOC").Value = Trim(buffer_resultats)
        rs_t.Edit()
        rs_t.Fields("SDES_TYPE_FSE").Value = "E"
        ' bloc was reloaded from the result buffer above, so bloc(0) is the first field of the
        ' returned structure, upper-cased, stored as the lot grouping key.
        rs_t.Fields("SDES_REGROUP_LOT").Value = UCase(bloc(0))
        rs_t.Update()
        rs_f.Update()
        DAODBEngine_definst.CommitTrans()

        rs_p.Close()
        rs_p = Nothing
        rs_t.Close()
        rs_t = Nothing
        rs_f.Close()
        rs_f = Nothing
        On Error GoTo 0
        Return True
errsecurfacstock:
        erreur("Erreur dans la fonction SecuriserFactureStockee")
        ' After the rollback, a wait between 1 and 11 seconds grows by 2 and is written to the
        ' Options section of the ini file. For example 4 becomes 6, 11 becomes 13, and 13 is no
        ' longer raised.
        DAODBEngine_definst.Rollback()
        If tempsattentelongapreslecteur > 0 And tempsattentelongapreslecteur < 12 Then
            tempsattentelongapreslecteur = tempsattentelongapreslecteur + 2
            WritePrivateProfileString("Options", "tempsattentelongapreslecteur", tempsattentelongapreslecteur, tcecini)
        End If
        SecuriserFactureStockee = False
    End Function


    ''' <summary>
    ''' définit l'emplacement de la FSE en fonction du type de facture comme l'exige le lecteur
    ''' </summary>
    ''' <param name="type_fse">type de FSE du lot</param>
    ''' <returns>"TLA" ou "PDT"</returns>
    ''' <remarks>a mettre à jour si on implémente l'iris!</remarks>
    Function DefinirEmplacement(type_fse As String) As String
        ' Only "T" gives "TLA". "S", "E", "D", "G", any other text and an empty value all give
        ' "PDT". SignerFSEStockee stores this in SDES_EMPLACEMENT_FACTURE.
        Select Case (type_fse)
            Case "S"
                Return "PDT"
            Case "T"
                Return "TLA"
            Case "E"
                Return "PDT"
            Case "D"
                Return "PDT"
            Case "G"
                Return "PDT"
            Case Else
                Return "PDT"
        End Select
    End Function

    ''' <summary>
    ''' When getActeAnonymise maps acteBloc to another code, every occurrence of acteBloc in the
    ''' bloc text is replaced and reservePS is set to True. When the code is unchanged, the bloc
    ''' comes back as it was and reservePS is not touched, so a True from an earlier bloc survives.
    ''' </summary>
    Function AnonymiserLesActesDeLaFacture(bloc1610 As String, acteBloc As String, ByRef reservePS As Boolean) As String

        Dim acteAnon = getActeAnonymise(acteBloc)

        If acteBloc <> acteAnon Then
            reservePS = True
            ' String.Replace substitutes every occurrence of the code's text anywhere in the bloc,
            ' not only in the act field.
            bloc1610 = bloc1610.Replace(acteBloc, acteAnon)
        End If
        Return bloc1610
    End Function

    ''' <summary>
    ''' Retourne l'acte du bloc 1610
    ''' </summary>
    ''' <param name="bloc1610"></param>
    ''' <returns></returns>
    Function getActeBloc1610(bloc1610 As String) As String
        ' The bloc is parsed with SSVBuffer2Bloc and its fourth field, Fields(3), is returned as
        ' the act code. Parsing errors propagate to the caller, which in SignerFSEStockee are
        ' caught and ignored.
        Dim FSE As SSVBloc
        FSE = SSVBuffer2Bloc(bloc1610)
        Return FSE.Fields(3)
    End Function
    ''' <summary>
    ''' retourne l'acte anonymisé si e n'est pas un pdv "actif"
    ''' </summary>
    ''' <param name="acteOriginal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getActeAnonymise(acteOriginal As String) As String
        ' Looks the act up in the prestations table of bdd. If a row exists and its
        ' groupefonctgeneral is "RESPS", the function returns groupefonctdetail; in every other
        ' case, including an unknown code, it returns the code unchanged. Single quotes are
        ' doubled for the SQL literal, so O'X is queried as 'O''X'. The query text goes through
        ' the module-wide sqlstr.
        Dim rs As DAO.Recordset
        sqlstr = "select * from prestations where code='" & Replace(acteOriginal, "'", "''") & "'"
        rs = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenSnapshot)
        If Not (rs.EOF And rs.BOF) Then
            If videsinull(rs.Fields("groupefonctgeneral")) = "RESPS" Then
                getActeAnonymise = rs.Fields("groupefonctdetail").Value
                rs.Close()
                rs = Nothing
                Exit Function
            End If
        End If
        rs.Close()
        rs = Nothing
        getActeAnonymise = acteOriginal
        Exit Function
    End Function

    ''' <summary>
    ''' Signs a stored invoice. It sends every unsigned bloc in SFSE_CODE order to
    ''' FISISV_CompleterFSE, calls FISISV_TerminerFSE, and stores the returned structure as a signed
    ''' bloc; for type "3" it also stores a second structure under a duplicated storage. It returns
    ''' -1 on success, and also when the header or the unsigned blocs are missing; it returns 0 on
    ''' any other failure.
    ''' </summary>
    Function SignerFSEStockee(ByRef db As DAO.Database, racine_table As String, no As Integer) As Short
        Dim SSVBloc_fse As String
        Dim rs_t As DAO.Recordset, rs_f As DAO.Recordset, rs_t_new As DAO.Recordset, rs_f_new As DAO.Recordset, lRetour As Integer, ssv_typefacture As Integer, buffer_resultats As New FixedLengthString(64000)
        Dim no_dre_associee As Integer, Ssvbloc_fse_complet As SSVBloc
        Dim reponse As Object, style As Object, Titre As Object
        Dim foisdre As Boolean = False
        Dim nbActes As Short = 0
        Dim acteAConsigner As String = ""
        Dim a As Short

' This label is the re-entry point when FISISV_TerminerFSE returns 4096 for the first time. Both
' recordsets are reopened and the whole invoice is sent again from FISISV_CommencerFSE.
changer_type_fse:
        rs_t = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no, _
                               RecordsetTypeEnum.dbOpenDynaset)

        rs_f = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & no & ")" & _
                               " order by SFSE_CODE", _
                               RecordsetTypeEnum.dbOpenDynaset)

        If rs_t.EOF Or rs_f.EOF Then
            Titre = "Signature d'une FSE"
            style = MsgBoxStyle.Exclamation
            reponse = MsgBox("La FSE N° " & no & " n'a pas été stockée. Cette FSE ne peut pas être signée. Il est conseillé de la supprimer.", style, Titre)
            SignerFSEStockee = -1
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If

        lRetour = FISISV_CommencerFSE()
        If TrapSSVError(lRetour) <> 0 Then
            SignerFSEStockee = 0
            rs_t.Close()
            rs_t = Nothing
            rs_f.Close()
            rs_f = Nothing
            Exit Function
        End If

        ' Blocs starting with "001610" first have their act code recorded and anonymised. Any
        ' exception in that step is swallowed, so the bloc is still sent with whatever changes
        ' were made before the exception.
        While Not rs_f.EOF
            SSVBloc_fse = rs_f.Fields("SFSE_SSVBLOC").Value
            Try
                If Left(SSVBloc_fse, 6) = "001610" Then
                    Dim reservePS As Boolean = False
                    Dim acte As String = getActeBloc1610(SSVBloc_fse)

                    ' The duplicate test compares with each code of the comma-joined list, and at
                    ' most 9 codes are kept. For example the act codes A, B, A give "A,B" with
                    ' nbActes = 2.
                    If nbActes < 9 AndAlso Array.IndexOf(acteAConsigner.Split(","c), acte) < 0 Then
                        If nbActes = 0 Then
                            acteAConsigner = acte
                        Else
                            acteAConsigner = acteAConsigner & "," & acte
                        End If
                        nbActes = nbActes + 1
                    End If

                    SSVBloc_fse = AnonymiserLesActesDeLaFacture(SSVBloc_fse, acte, reservePS)
                    If reservePS Then
                        rs_t.Edit()
                        ' SDES_RESERVE_PS is written only as True. A header that already holds
                        ' True is never set back to False here.
                        rs_t.Fields("SDES_RESERVE_PS").Value = reservePS
                        rs_t.Update()
                    End If
                End If
            Catch ex As Exception

            End Try

            Dim lCount As Integer
            ' The length passed is the character count of the bloc text after any replacement,
            ' because anonymising can change its length.
            lCount = Len(SSVBloc_fse)
            lRetour = FISISV_CompleterFSE(SSVBloc_fse, lCount)
            If TrapSSVError(lRetour) <> 0 Then
                SignerFSEStockee = 0
                rs_t.Close()
                rs_t = Nothing
                rs_f.Close()
                rs_f = Nothing
                Exit Function
            End If

            rs_f.MoveNext()
        End While

        'maj du champ SDES_ACTES_FACTURE
        Try
            ' The act list is written only when at least one 001610 bloc gave a code. On a replay
            ' after 4096, nbActes and acteAConsigner are not reset, so the same codes are not
            ' added a second time.
            If nbActes > 0 Then
                rs_t.Edit()
                rs_t.Fields("SDES_ACTES_FACTURE").Value = acteAConsigner
                rs_t.Update()
            End If
        Catch ex As Exception

        End Try

        ' When forcage_type in FORCAGE_DEBUG of the ini file is nonzero, two prompts let the user
        ' override the FSE type (upper-cased) and the invoice type (stored as typed). An empty
        ' answer or Cancel keeps the stored value.
        If GetPrivateProfileint("FORCAGE_DEBUG", "forcage_type", 0, tcecini) Then
            Dim reponse2 As String
            reponse2 = InputBox("FORCAGE : entrez SDES_TYPE_FSE" & vbCrLf & "(S)ans vitale, (T)LA, (E)lectronique, (D)ésynchronisée, dé(G)radée, (I)ris " & vbCrLf & "[Défaut : " & rs_t.Fields("SDES_TYPE_FSE").Value & "]")
            If Len(reponse2) Then
                rs_t.Edit()
                rs_t.Fields("SDES_TYPE_FSE").Value = UCase(reponse2)
                rs_t.Update()
            End If
            reponse2 = InputBox("FORCAGE : entrez SDES_TYPE_FACTURE" & vbCrLf & "1=FSE, 2=DRE, 3=FSE+DRE" & vbCrLf & "[Défaut : " & rs_t.Fields("SDES_TYPE_FACTURE").Value & "]")
            If Len(reponse2) Then
                rs_t.Edit()
                rs_t.Fields("SDES_TYPE_FACTURE").Value = reponse2
                rs_t.Update()
            End If
        End If


        ' The FSE type letter is turned into the number FISISV_TerminerFSE expects: S=1, T=2, E=3,
        ' D=4, G=5, and 0 for anything else.
        Select Case rs_t.Fields("SDES_TYPE_FSE").Value
            Case "S"
                ssv_typefacture = 1
            Case "T"
                ssv_typefacture = 2
            Case "E"
                ssv_typefacture = 3
            Case "D"
                ssv_typefacture = 4
            Case "G"
                ssv_typefacture = 5
            Case Else
                ssv_typefacture = 0
        End Select
        'type de facture à signer
        lRetour = FISISV_TerminerFSE(G_resCPS, G_resVitale, codepin, rs_t.Fields("SDES_type_facture").Value, ssv_typefacture)


        ' Codes from 65025 to 65279 are treated as a warning about expired certificates, and
        ' signing goes on as a success. The message is shown only when the date saved in
        ' messagecertificat differs from today as dd/MM/yyyy, or is not a date, so it appears at
        ' most once per day; that date is then saved.
        If lRetour >= 65025 And lRetour <= 65279 Then
            Dim dernieredatemessage As String
            dernieredatemessage = Space(255)
            ' GetPrivateProfileString returns the number of characters copied. That number is used
            ' to cut the 255-space buffer before the date test, so it reuses lRetour.
            lRetour = GetPrivateProfileString("messagecertificat", "dernieredatemessage", "", dernieredatemessage, 255, tcecini)
            dernieredatemessage = Trim(Left(dernieredatemessage, lRetour))
            If IsDate(dernieredatemessage) Then
                If Format(Now, "dd/MM/yyyy") <> dernieredatemessage Then
                    MsgBox("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour" & vbCrLf & "Veuillez contacter votre éditeur ou votre distributeur")
                    Call WritePrivateProfileString("messagecertificat", "dernieredatemessage", Format(Now, "dd/MM/yyyy"), tcecini)
                End If
            Else
                MsgBox("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour" & vbCrLf & "Veuillez contacter votre éditeur ou votre distributeur")
                Call WritePrivateProfileString("messagecertificat", "dernieredatemessage", Format(Now, "dd/MM/yyyy"), tcecini)
            End If

            lRetour = 0
        ElseIf lRetour = 58128 Then
            TrapSSVError(lRetour)
            lRetour = 0


        ElseIf lRetour = 4096 Then


            ' The first 4096 closes both recordsets and jumps back to reopen and resend
            ' everything. A second 4096 in the same call returns 0.
            Dim message As String
            message = "Erreur 4096 lors de la signature de la facture " & no & IIf(foisdre, " 2eme fois", "")
            Log(message)

            rs_f.Close()
            rs_f = Nothing
            rs_t.Close()
            rs_t = Nothing

            If foisdre = True Then
                SignerFSEStockee = 0
                Exit Function
            End If

            foisdre = True
            GoTo changer_type_fse


        Else
            ' All other codes go to TrapSSVError; a nonzero verdict returns 0 before anything is
            ' written to the database.
            If TrapSSVError(lRetour) <> 0 Then
                SignerFSEStockee = 0
                rs_f.Close()
                rs_f = Nothing
                rs_t.Close()
                rs_t = Nothing
                Exit Function
            End If
        End If

        rs_f.Close()
        rs_f = Nothing


        ' dbRefreshCache makes DAO reread data instead of using its cache. It is followed by a
        ' pause of twice the stored wait, in seconds; a wait of 4 gives 8000 ms.
        DAODBEngine_definst.Idle(IdleEnum.dbRefreshCache)
        Threading.Thread.Sleep(tempsattentelongapreslecteur * 2000)

        'supprimer pré-signature pour DEGRADEE, SANS VITALE et TLA
        Dim rs As DAO.Recordset
        ' Signed rows from an earlier pass are deleted before the new signed result is added. This
        ' deletion happens outside the transaction opened below, so a later rollback does not
        ' bring those rows back.
        rs = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = True AND SFSE_CODE_STOCK = " & no & ")", RecordsetTypeEnum.dbOpenDynaset)
        If Not rs.EOF Then
            While Not rs.EOF
                rs.Delete()
                rs.MoveNext()
            End While
        End If
        rs.Close()
        rs = Nothing

        ' DoEvents is called 101 times so that pending window messages are processed before the
        ' result is fetched.
        For a = 0 To 100
            Application.DoEvents()
        Next

        ' foisdre is reset here and now counts storage attempts instead of 4096 replays.
        foisdre = False

        ' extraction de la structure d'émission du lot
        buffer_resultats.Value = Space(64000)
        Dim indice_f_a_recup As Integer
        indice_f_a_recup = 0
        ' Index 0 is the main structure returned by the signature. Only types 150, 151, 152, 160,
        ' 161 and 162 are accepted; any other code returns 0 with nothing stored.
        lRetour = FISISV_RecupStruct(indice_f_a_recup, buffer_resultats.Value, 64000)

        If lRetour <> 150 And lRetour <> 151 And lRetour <> 152 And lRetour <> 160 And lRetour <> 161 And lRetour <> 162 Then
            MsgBox("Structure récupérée différente de 150, 151, 152, 160, 161 ou 162 dans SignerFSEStockee()", MsgBoxStyle.Critical, "Erreur RecupStruct")
            Log("Structure récupérée différente de 150, 151, 152, 160, 161 ou 162 dans SignerFSEStockee()")
            SignerFSEStockee = 0
            rs_t.Close()
            rs_t = Nothing
            Exit Function
        End If

        ' Field 0 of this parsed structure becomes the lot grouping key written to
        ' SDES_REGROUP_LOT.
        Ssvbloc_fse_complet = SSVBuffer2Bloc(buffer_resultats.Value)

        ' rs_f is reopened on the bloc table only to add the signed row. The rows it selects are
        ' not read.
        rs_f = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & no & ")" & _
                               " order by SFSE_CODE", _
                               RecordsetTypeEnum.dbOpenDynaset)

        ' Runs at most twice. An exception while preparing the new row sets foisdre and restarts
        ' the loop. The second pass waits twice the stored wait, rolls back the transaction begun
        ' on the first pass, and begins a new one. A second exception jumps to erreur_base, and a
        ' success leaves the loop through Exit While.
        While True
            Try
                Try
                    If foisdre Then
                        Try
                            Threading.Thread.Sleep(tempsattentelongapreslecteur * 2000)
                            ' Transactions are used only while Signerfsestockee in section
                            ' TRANSACTIONS of the ini file is 1, which is the default. The key is
                            ' read again at every step, so BeginTrans, CommitTrans and Rollback
                            ' are all skipped when it is 0.
                            If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                                DAODBEngine_definst.Rollback()
                            End If
                        Catch ex As Exception
                            Log("Pas de rollback Stockage_Fse")
                        End Try
                    End If
                    If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                        DAODBEngine_definst.BeginTrans()
                    End If
                    rs_f.AddNew()
                    rs_f.Fields("sfse_code_stock").Value = no
                    rs_f.Fields("SFSE_SIGNEE").Value = True
                    rs_f.Fields("sfse_ssvbloc").Value = Trim(buffer_resultats.Value)
                Catch ex As Exception
                    Dim message As String
                    message = "Erreur sur Stockage_Fse no = " & no & " exception = " & ex.Message & IIf(foisdre = False, "", " 2e fois")
                    Log(message)
                    If foisdre = False Then
                        foisdre = True
                        Continue While
                    End If
                    GoTo erreur_base
                End Try

                ' Update is outside the inner Try. An error here reaches the outer Catch and
                ' erreur_base without a retry.
                rs_f.Update()


                rs_t.Edit()
                rs_t.Fields("SDES_FSE_SIGNEE").Value = True

                'Réalisation du même test sur la longueur du CRL que dans le module S09
                If Len(Ssvbloc_fse_complet.Fields(0)) > 71 Then
                    ' The message does not stop the function: the key is still stored on the next
                    ' line, whatever its length.
                    MsgBox("ERREUR SYSTEME : Le Critère de Regroupement par Lots (CRL) renvoyé par les API Sesam-Vitale fait plus de 71 caractères. Impossible de signer la FSE. Contactez le support technique TransCAM.", MsgBoxStyle.Critical, "TransCAM - SignerFSEStockee")
                End If

                rs_t.Fields("SDES_REGROUP_LOT").Value = UCase(Ssvbloc_fse_complet.Fields(0))
                ' The invoice location follows the FSE type through DefinirEmplacement, so only
                ' type "T" is placed in "TLA".
                rs_t.Fields("SDES_EMPLACEMENT_FACTURE").Value = DefinirEmplacement(rs_t.Fields("SDES_TYPE_FSE").Value)

                rs_t.Update()


                ' Type "3" is split into two invoices inside the same transaction. Structure index
                ' 1 (type 160, 161 or 162) is fetched, the header and its unsigned blocs are
                ' copied to a new code, and that structure is stored there as a signed bloc. The
                ' two headers are then linked to each other.
                If rs_t.Fields("SDES_type_facture").Value = "3" Then

                    'choix dre pour PS

                    'genere la structure dre correspondante
                    DAODBEngine_definst.Idle(IdleEnum.dbRefreshCache)

                    buffer_resultats.Value = Space(64000)
                    lRetour = FISISV_RecupStruct(1, buffer_resultats.Value, 64000)
                    If lRetour <> 160 And lRetour <> 161 And lRetour <> 162 Then
                        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                            DAODBEngine_definst.Rollback()
                        End If
                        MsgBox("Structure récupérée différente de 160, 161 ou 162 dans SignerFSEStockee()", MsgBoxStyle.Critical, "Erreur RecupStruct")
                        SignerFSEStockee = 0
                        rs_f.Close()
                        rs_f = Nothing
                        rs_t.Close()
                        rs_t = Nothing
                        Exit Function
                    End If

                    Ssvbloc_fse_complet = SSVBuffer2Bloc(buffer_resultats.Value)

                    ' DupliquerStockage copies the header and only the unsigned blocs, and returns
                    ' the new code, or 0 if the source header is missing. It runs between the
                    ' BeginTrans and CommitTrans of this pass.
                    no_dre_associee = DupliquerStockage(db, racine_table, no, True, False)

                    For a = 0 To 100
                        Application.DoEvents()
                    Next

                    rs_t_new = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no_dre_associee, RecordsetTypeEnum.dbOpenDynaset)
                    rs_f_new = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & no_dre_associee & ")" & _
                                               " order by SFSE_CODE", _
                                               RecordsetTypeEnum.dbOpenDynaset)

                    ' When the copy cannot be found, the transaction is rolled back and the
                    ' function returns 0. The original header then keeps the edits saved earlier
                    ' in this pass only if no transaction was open.
                    If rs_t_new.EOF Or rs_f_new.EOF Then
                        Titre = "Signature d'une DRE"
                        style = MsgBoxStyle.Exclamation
                        reponse = MsgBox("La DRE N° " & no_dre_associee & " n'a pas été stockée. Cette DRE ne peut pas être signée. Il est conseillé de la supprimer.", style, Titre)
                        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                            Try
                                DAODBEngine_definst.Rollback()
                            Catch
                            End Try
                        End If
                        SignerFSEStockee = 0
                        rs_t_new.Close()
                        rs_t_new = Nothing
                        rs_f_new.Close()
                        rs_f_new = Nothing
                        rs_f.Close()
                        rs_f = Nothing
                        rs_t.Close()
                        rs_t = Nothing
                        Exit Function
                    End If


                    'pour enregistrer aussi fse associee et cle interventur sinon remis a zero
                    rs_t_new.Edit()

                    ' For original 120 and copy 121, the copy becomes type "2" with
                    ' SDES_NO_FSE_ASSOCIEE = 120 and SDES_NO_DRE_ASSOCIEE = 0. The original
                    ' becomes type "1" with SDES_NO_FSE_ASSOCIEE = 0 and SDES_NO_DRE_ASSOCIEE =
                    ' 121.
                    rs_t_new.Fields("SDES_type_facture").Value = "2"

                    rs_t_new.Fields("SDES_REGROUP_LOT").Value = UCase(Ssvbloc_fse_complet.Fields(0))


                    rs_t_new.Fields("SDES_NO_FSE_ASSOCIEE").Value = no
                    rs_t_new.Fields("SDES_NO_DRE_ASSOCIEE").Value = 0

                    rs_t_new.Update()

                    rs_t.Edit()
                    rs_t.Fields("SDES_type_facture").Value = "1"
                    rs_t.Fields("SDES_NO_FSE_ASSOCIEE").Value = 0
                    rs_t.Fields("SDES_NO_DRE_ASSOCIEE").Value = no_dre_associee
                    rs_t.Update()

                    Application.DoEvents()
                    rs_f_new.AddNew()
                    Application.DoEvents()
                    rs_f_new.Fields("sfse_code_stock").Value = no_dre_associee
                    rs_f_new.Fields("SFSE_SIGNEE").Value = True
                    ' The copy gets the trimmed index-1 structure as its signed bloc. Its unsigned
                    ' blocs are the ones copied from the original.
                    rs_f_new.Fields("sfse_ssvbloc").Value = Trim(buffer_resultats.Value)

                    rs_f_new.Update()

                    ' A failure to commit goes to erreur_base, and the function returns 0.
                    If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                        Try
                            DAODBEngine_definst.CommitTrans()
                        Catch
                            GoTo erreur_base
                        End Try
                    End If

                    rs_f_new.Close()
                    rs_f_new = Nothing
                    rs_t_new.Close()
                    rs_t_new = Nothing


                Else
                    If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                        Try
                            DAODBEngine_definst.CommitTrans()
                        Catch
                            GoTo erreur_base
                        End Try
                    End If
                End If
            Catch ex As Exception
                GoTo erreur_base
            End Try

            Exit While
        End While

        ' Errors while closing the recordsets are ignored. The function still returns -1 because
        ' the data has already been committed.
        Try
            Application.DoEvents()
            DAODBEngine_definst.Idle()
            Application.DoEvents()
            rs_f.Close()
            rs_f = Nothing
            rs_t.Close()
            rs_t = Nothing
        Catch
        End Try

        SignerFSEStockee = -1

        Exit Function

' Every storage failure ends here. It rolls back when transactions are on, ignoring rollback
' errors, and returns 0.
erreur_base:
        SignerFSEStockee = 0
        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
            Try
                DAODBEngine_definst.Rollback()
            Catch
            End Try
        End If
        ' The integer And a Boolean test acts as "nonzero and below 12": with a wait under 12, the
        ' test is True (-1), so x And -1 = x. For example 0 is not raised, 10 becomes 12, and 12
        ' And 0 = 0 stops further increases. The new value is saved in the Options section of the
        ' ini file.
        If tempsattentelongapreslecteur And tempsattentelongapreslecteur < 12 Then
            'ne pas augmenter à l'infini le temps d'attente
            tempsattentelongapreslecteur = tempsattentelongapreslecteur + 2
            WritePrivateProfileString("Options", "tempsattentelongapreslecteur", tempsattentelongapreslecteur, tcecini)

        End If

    End Function

    ''' <summary>
    ''' Copies the header of no_origine to a new row and returns the new code, or 0 when the source
    ''' is missing. Only the columns listed below are copied; others, such as SDES_RESERVE_PS,
    ''' SDES_ACTES_FACTURE, SDES_TRIBORDEREAU and SDES_NAISSBENEF, keep the table defaults on the
    ''' copy. The two flags choose the blocs: both copy all, one copies unsigned or signed only, and
    ''' neither copies none.
    ''' </summary>
    Function DupliquerStockage(db As DAO.Database, racine_table As String, no_origine As Integer, dupliquer_blocs_non_signes As Boolean, dupliquer_blocs_signes As Boolean) As Integer
        Dim rs_t_s As DAO.Recordset = Nothing, rs_t_d As DAO.Recordset = Nothing, rs_f_d As DAO.Recordset = Nothing
        Dim chaine_select_tbl_f_s As String, rs_f_s As DAO.Recordset
        rs_t_s = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no_origine, RecordsetTypeEnum.dbOpenSnapshot)
        If rs_t_s.EOF Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : stockage no " & no_origine & " non trouvé", vbCritical, "TransCAM")
            DupliquerStockage = 0
            rs_t_s.Close()
            rs_t_s = Nothing
            Exit Function
        End If


        ' The filter on code 0 opens both tables without loading existing rows, as long as no row
        ' has code 0. The recordsets are used only for AddNew.
        rs_t_d = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = 0", RecordsetTypeEnum.dbOpenDynaset)
        rs_f_d = db.OpenRecordset("select * from " & racine_table & "_FSE where SFSE_CODE = 0", RecordsetTypeEnum.dbOpenDynaset)

        rs_t_d.AddNew()
        ' The new AutoNumber is available right after AddNew and is stored as the return value
        ' before Update. The bloc copies below reuse it as their SFSE_CODE_STOCK.
        DupliquerStockage = rs_t_d.Fields("SDES_CODE").Value

        rs_t_d.Fields("SDES_CODE_PRATICIEN").Value = rs_t_s.Fields("SDES_CODE_PRATICIEN").Value
        rs_t_d.Fields("SDES_DATFSE").Value = rs_t_s.Fields("SDES_DATFSE").Value
        rs_t_d.Fields("SDES_NOPATIENT").Value = rs_t_s.Fields("SDES_NOPATIENT").Value
        rs_t_d.Fields("SDES_NOMPATIENT").Value = rs_t_s.Fields("SDES_NOMPATIENT").Value
        rs_t_d.Fields("SDES_PRENOMPATIENT").Value = rs_t_s.Fields("SDES_PRENOMPATIENT").Value
        rs_t_d.Fields("SDES_NOSECU").Value = rs_t_s.Fields("SDES_NOSECU").Value
        rs_t_d.Fields("SDES_ALDFSE").Value = rs_t_s.Fields("SDES_ALDFSE").Value
        rs_t_d.Fields("SDES_ACCFSE").Value = rs_t_s.Fields("SDES_ACCFSE").Value
        rs_t_d.Fields("SDES_TPAMO").Value = rs_t_s.Fields("SDES_TPAMO").Value
        rs_t_d.Fields("SDES_TPCOMP").Value = rs_t_s.Fields("SDES_TPCOMP").Value
        rs_t_d.Fields("SDES_LIEUEXEC").Value = rs_t_s.Fields("SDES_LIEUEXEC").Value
        rs_t_d.Fields("SDES_CARNETM").Value = rs_t_s.Fields("SDES_CARNETM").Value
        rs_t_d.Fields("SDES_ATNBJOURS").Value = rs_t_s.Fields("SDES_ATNBJOURS").Value
        rs_t_d.Fields("SDES_ATDATEFIN").Value = rs_t_s.Fields("SDES_ATDATEFIN").Value
        rs_t_d.Fields("SDES_DATPRES").Value = rs_t_s.Fields("SDES_DATPRES").Value
        rs_t_d.Fields("SDES_IDPRESCRIPTEUR").Value = rs_t_s.Fields("SDES_IDPRESCRIPTEUR").Value
        rs_t_d.Fields("SDES_IDPRESCRIPTION").Value = rs_t_s.Fields("SDES_IDPRESCRIPTION").Value
        rs_t_d.Fields("SDES_NOFSEANN").Value = rs_t_s.Fields("SDES_NOFSEANN").Value
        rs_t_d.Fields("SDES_DATEFSEANN").Value = rs_t_s.Fields("SDES_DATEFSEANN").Value
        rs_t_d.Fields("SDES_NOM_PRESCRIPT").Value = rs_t_s.Fields("SDES_NOM_PRESCRIPT").Value
        rs_t_d.Fields("SDES_TYPE_FSE").Value = rs_t_s.Fields("SDES_TYPE_FSE").Value
        rs_t_d.Fields("SDES_FSE_SIGNEE").Value = rs_t_s.Fields("SDES_FSE_SIGNEE").Value
        rs_t_d.Fields("SDES_REGROUP_LOT").Value = rs_t_s.Fields("SDES_REGROUP_LOT").Value
        rs_t_d.Fields("SDES_NO_LOT").Value = rs_t_s.Fields("SDES_NO_LOT").Value
        rs_t_d.Fields("SDES_TRANS_EN_COURS").Value = rs_t_s.Fields("SDES_TRANS_EN_COURS").Value
        rs_t_d.Fields("SDES_TRANS_DEMANDEE").Value = rs_t_s.Fields("SDES_TRANS_DEMANDEE").Value
        rs_t_d.Fields("SDES_DATE_DEMANDE").Value = rs_t_s.Fields("SDES_DATE_DEMANDE").Value
        rs_t_d.Fields("SDES_TRANSMISE").Value = rs_t_s.Fields("SDES_TRANSMISE").Value
        rs_t_d.Fields("SDES_DATE_TRANS").Value = rs_t_s.Fields("SDES_DATE_TRANS").Value
        rs_t_d.Fields("SDES_ARL").Value = rs_t_s.Fields("SDES_ARL").Value
        rs_t_d.Fields("SDES_DATE_ARL").Value = rs_t_s.Fields("SDES_DATE_ARL").Value
        rs_t_d.Fields("SDES_ACCEPTEE").Value = rs_t_s.Fields("SDES_ACCEPTEE").Value
        rs_t_d.Fields("SDES_IDENT_PS").Value = rs_t_s.Fields("SDES_IDENT_PS").Value
        rs_t_d.Fields("SDES_CLE_IDENT_PS").Value = rs_t_s.Fields("SDES_CLE_IDENT_PS").Value
        rs_t_d.Fields("SDES_NO_SITU").Value = rs_t_s.Fields("SDES_NO_SITU").Value
        rs_t_d.Fields("SDES_NO_EMETTEUR").Value = rs_t_s.Fields("SDES_NO_EMETTEUR").Value
        rs_t_d.Fields("SDES_NOM_PRAT").Value = rs_t_s.Fields("SDES_NOM_PRAT").Value
        rs_t_d.Fields("SDES_RAISON_SOCIALE").Value = rs_t_s.Fields("SDES_RAISON_SOCIALE").Value
        rs_t_d.Fields("SDES_CENTREINFO").Value = rs_t_s.Fields("SDES_CENTREINFO").Value
        rs_t_d.Fields("SDES_ANNULEE").Value = rs_t_s.Fields("SDES_ANNULEE").Value
        rs_t_d.Fields("SDES_ANCIEN_NO_LOT").Value = rs_t_s.Fields("SDES_ANCIEN_NO_LOT").Value
        rs_t_d.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_TYPE_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_CLE_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_CLE_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_TYPE_FACTURE").Value = rs_t_s.Fields("SDES_TYPE_FACTURE").Value
        rs_t_d.Fields("SDES_EMPLACEMENT_FACTURE").Value = rs_t_s.Fields("SDES_EMPLACEMENT_FACTURE").Value
        rs_t_d.Fields("SDES_NO_FSE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_FSE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_NO_DRE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_DRE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_NO_FACTURE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_FACTURE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_IDREMPLACANT").Value = rs_t_s.Fields("SDES_IDREMPLACANT").Value
        rs_t_d.Fields("SDES_TYPE_FLUX").Value = rs_t_s.Fields("SDES_TYPE_FLUX").Value
        rs_t_d.Fields("SDES_ETAT_TLA").Value = rs_t_s.Fields("SDES_ETAT_TLA").Value
        rs_t_d.Fields("SDES_NO_FACT_TLA").Value = rs_t_s.Fields("SDES_NO_FACT_TLA").Value
        rs_t_d.Fields("SDES_NO_SERIE_TLA").Value = rs_t_s.Fields("SDES_NO_SERIE_TLA").Value
        rs_t_d.Fields("SDES_NB_CHARG_TLA").Value = rs_t_s.Fields("SDES_NB_CHARG_TLA").Value
        rs_t_d.Update()


        ' The source blocs are read in SFSE_CODE order and added in that order, so the copy keeps
        ' the same bloc sequence. Each copied row keeps its own signed flag.
        If dupliquer_blocs_non_signes Or dupliquer_blocs_signes Then
            If dupliquer_blocs_non_signes And dupliquer_blocs_signes Then
                chaine_select_tbl_f_s = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & _
                                   " order by SFSE_CODE"
            ElseIf dupliquer_blocs_non_signes Then
                chaine_select_tbl_f_s = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & _
                                   " and SFSE_SIGNEE = False" & _
                                   " order by SFSE_CODE"
            Else
                chaine_select_tbl_f_s = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & _
                                   " and SFSE_SIGNEE = True" & _
                                   " order by SFSE_CODE"
            End If
            rs_f_s = db.OpenRecordset(chaine_select_tbl_f_s, RecordsetTypeEnum.dbOpenDynaset)
            While Not rs_f_s.EOF
                rs_f_d.AddNew()
                rs_f_d.Fields("SFSE_CODE_STOCK").Value = DupliquerStockage
                rs_f_d.Fields("SFSE_SIGNEE").Value = rs_f_s.Fields("SFSE_SIGNEE").Value
                rs_f_d.Fields("SFSE_SSVBLOC").Value = rs_f_s.Fields("SFSE_SSVBLOC").Value
                rs_f_d.Update()
                rs_f_s.MoveNext()
            End While
            rs_f_s.Close()
            rs_f_s = Nothing
        End If


        rs_t_d.Close()
        rs_t_d = Nothing
        rs_f_d.Close()
        rs_f_d = Nothing
        rs_t_s.Close()
        rs_t_s = Nothing
    End Function

    ''' <summary>
    ''' Builds a copy of an unsigned invoice for degraded mode and returns the new code. A true
    ''' dupliquer_blocs_signes, or a missing source header, returns 0 with nothing written. The
    ''' header is copied column by column as in DupliquerStockage. The unsigned blocs are always
    ''' copied, with a bloc starting "001420" inserted when the source has none before the first
    ''' later bloc.
    ''' </summary>
    Function DupliquerStockageversdegrade(db As DAO.Database, racine_table As String, no_origine As Integer, dupliquer_blocs_non_signes As Boolean, dupliquer_blocs_signes As Boolean) As Integer
        Dim rs_t_s As DAO.Recordset = Nothing, rs_t_d As DAO.Recordset = Nothing, rs_f_d As DAO.Recordset = Nothing
        Dim chaine_select_tbl_f_s As String, rs_f_s As DAO.Recordset

        If dupliquer_blocs_signes = True Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : on ne peut dupliquer vers dégradé que si pas signé", vbCritical, "TransCAM")
            DupliquerStockageversdegrade = 0
            Exit Function
        End If

        rs_t_s = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no_origine, RecordsetTypeEnum.dbOpenSnapshot)
        If rs_t_s.EOF Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : stockage no " & no_origine & " non trouvé", vbCritical, "TransCAM")
            DupliquerStockageversdegrade = 0
            rs_t_s.Close()
            rs_t_s = Nothing
            Exit Function
        End If


        rs_t_d = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = 0", RecordsetTypeEnum.dbOpenDynaset)
        rs_f_d = db.OpenRecordset("select * from " & racine_table & "_FSE where SFSE_CODE = 0", RecordsetTypeEnum.dbOpenDynaset)

        rs_t_d.AddNew()
        DupliquerStockageversdegrade = rs_t_d.Fields("SDES_CODE").Value

        rs_t_d.Fields("SDES_CODE_PRATICIEN").Value = rs_t_s.Fields("SDES_CODE_PRATICIEN").Value
        rs_t_d.Fields("SDES_DATFSE").Value = rs_t_s.Fields("SDES_DATFSE").Value
        rs_t_d.Fields("SDES_NOPATIENT").Value = rs_t_s.Fields("SDES_NOPATIENT").Value
        rs_t_d.Fields("SDES_NOMPATIENT").Value = rs_t_s.Fields("SDES_NOMPATIENT").Value
        rs_t_d.Fields("SDES_PRENOMPATIENT").Value = rs_t_s.Fields("SDES_PRENOMPATIENT").Value
        rs_t_d.Fields("SDES_NOSECU").Value = rs_t_s.Fields("SDES_NOSECU").Value
        rs_t_d.Fields("SDES_ALDFSE").Value = rs_t_s.Fields("SDES_ALDFSE").Value
        rs_t_d.Fields("SDES_ACCFSE").Value = rs_t_s.Fields("SDES_ACCFSE").Value
        rs_t_d.Fields("SDES_TPAMO").Value = rs_t_s.Fields("SDES_TPAMO").Value
        rs_t_d.Fields("SDES_TPCOMP").Value = rs_t_s.Fields("SDES_TPCOMP").Value
        rs_t_d.Fields("SDES_LIEUEXEC").Value = rs_t_s.Fields("SDES_LIEUEXEC").Value
        rs_t_d.Fields("SDES_CARNETM").Value = rs_t_s.Fields("SDES_CARNETM").Value
        rs_t_d.Fields("SDES_ATNBJOURS").Value = rs_t_s.Fields("SDES_ATNBJOURS").Value
        rs_t_d.Fields("SDES_ATDATEFIN").Value = rs_t_s.Fields("SDES_ATDATEFIN").Value
        rs_t_d.Fields("SDES_DATPRES").Value = rs_t_s.Fields("SDES_DATPRES").Value
        rs_t_d.Fields("SDES_IDPRESCRIPTEUR").Value = rs_t_s.Fields("SDES_IDPRESCRIPTEUR").Value
        rs_t_d.Fields("SDES_IDPRESCRIPTION").Value = rs_t_s.Fields("SDES_IDPRESCRIPTION").Value
        rs_t_d.Fields("SDES_NOFSEANN").Value = rs_t_s.Fields("SDES_NOFSEANN").Value
        rs_t_d.Fields("SDES_DATEFSEANN").Value = rs_t_s.Fields("SDES_DATEFSEANN").Value
        rs_t_d.Fields("SDES_NOM_PRESCRIPT").Value = rs_t_s.Fields("SDES_NOM_PRESCRIPT").Value
        rs_t_d.Fields("SDES_TYPE_FSE").Value = rs_t_s.Fields("SDES_TYPE_FSE").Value
        rs_t_d.Fields("SDES_FSE_SIGNEE").Value = rs_t_s.Fields("SDES_FSE_SIGNEE").Value
        rs_t_d.Fields("SDES_REGROUP_LOT").Value = rs_t_s.Fields("SDES_REGROUP_LOT").Value
        rs_t_d.Fields("SDES_NO_LOT").Value = rs_t_s.Fields("SDES_NO_LOT").Value
        rs_t_d.Fields("SDES_TRANS_EN_COURS").Value = rs_t_s.Fields("SDES_TRANS_EN_COURS").Value
        rs_t_d.Fields("SDES_TRANS_DEMANDEE").Value = rs_t_s.Fields("SDES_TRANS_DEMANDEE").Value
        rs_t_d.Fields("SDES_DATE_DEMANDE").Value = rs_t_s.Fields("SDES_DATE_DEMANDE").Value
        rs_t_d.Fields("SDES_TRANSMISE").Value = rs_t_s.Fields("SDES_TRANSMISE").Value
        rs_t_d.Fields("SDES_DATE_TRANS").Value = rs_t_s.Fields("SDES_DATE_TRANS").Value
        rs_t_d.Fields("SDES_ARL").Value = rs_t_s.Fields("SDES_ARL").Value
        rs_t_d.Fields("SDES_DATE_ARL").Value = rs_t_s.Fields("SDES_DATE_ARL").Value
        rs_t_d.Fields("SDES_ACCEPTEE").Value = rs_t_s.Fields("SDES_ACCEPTEE").Value
        rs_t_d.Fields("SDES_IDENT_PS").Value = rs_t_s.Fields("SDES_IDENT_PS").Value
        rs_t_d.Fields("SDES_CLE_IDENT_PS").Value = rs_t_s.Fields("SDES_CLE_IDENT_PS").Value
        rs_t_d.Fields("SDES_NO_SITU").Value = rs_t_s.Fields("SDES_NO_SITU").Value
        rs_t_d.Fields("SDES_NO_EMETTEUR").Value = rs_t_s.Fields("SDES_NO_EMETTEUR").Value
        rs_t_d.Fields("SDES_NOM_PRAT").Value = rs_t_s.Fields("SDES_NOM_PRAT").Value
        rs_t_d.Fields("SDES_RAISON_SOCIALE").Value = rs_t_s.Fields("SDES_RAISON_SOCIALE").Value
        rs_t_d.Fields("SDES_CENTREINFO").Value = rs_t_s.Fields("SDES_CENTREINFO").Value
        rs_t_d.Fields("SDES_ANNULEE").Value = rs_t_s.Fields("SDES_ANNULEE").Value
        rs_t_d.Fields("SDES_ANCIEN_NO_LOT").Value = rs_t_s.Fields("SDES_ANCIEN_NO_LOT").Value
        rs_t_d.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_TYPE_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_CLE_IDENT_STRUCTURE").Value = rs_t_s.Fields("SDES_CLE_IDENT_STRUCTURE").Value
        rs_t_d.Fields("SDES_TYPE_FACTURE").Value = rs_t_s.Fields("SDES_TYPE_FACTURE").Value
        rs_t_d.Fields("SDES_EMPLACEMENT_FACTURE").Value = rs_t_s.Fields("SDES_EMPLACEMENT_FACTURE").Value
        rs_t_d.Fields("SDES_NO_FSE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_FSE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_NO_DRE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_DRE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_NO_FACTURE_ASSOCIEE").Value = rs_t_s.Fields("SDES_NO_FACTURE_ASSOCIEE").Value
        rs_t_d.Fields("SDES_IDREMPLACANT").Value = rs_t_s.Fields("SDES_IDREMPLACANT").Value
        rs_t_d.Fields("SDES_TYPE_FLUX").Value = rs_t_s.Fields("SDES_TYPE_FLUX").Value
        rs_t_d.Fields("SDES_ETAT_TLA").Value = rs_t_s.Fields("SDES_ETAT_TLA").Value
        rs_t_d.Fields("SDES_NO_FACT_TLA").Value = rs_t_s.Fields("SDES_NO_FACT_TLA").Value
        rs_t_d.Fields("SDES_NO_SERIE_TLA").Value = rs_t_s.Fields("SDES_NO_SERIE_TLA").Value
        rs_t_d.Fields("SDES_NB_CHARG_TLA").Value = rs_t_s.Fields("SDES_NB_CHARG_TLA").Value
        rs_t_d.Update()

        ' The flag stays False until the first bloc whose six-character prefix is "001420" or
        ' higher has been handled. After that, no check is made and no bloc is inserted.
        Dim premier_bloc_1420_telecharge As Boolean = False
        chaine_select_tbl_f_s = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & _
                           " and SFSE_SIGNEE = False" & _
                           " order by SFSE_CODE"

        rs_f_s = db.OpenRecordset(chaine_select_tbl_f_s, RecordsetTypeEnum.dbOpenDynaset)


        While Not rs_f_s.EOF

            If Not (premier_bloc_1420_telecharge) Then
                ' Blocs of six characters or fewer, or null ones through videsinull, are not
                ' examined, but they are still copied below.
                If Len(videsinull(rs_f_s.Fields("SFSE_SSVBLOC"))) > 6 Then
                    If Mid(videsinull(rs_f_s.Fields("SFSE_SSVBLOC")), 1, 6) = "001420" Then
                        premier_bloc_1420_telecharge = True

                    ElseIf Mid(videsinull(rs_f_s.Fields("SFSE_SSVBLOC")), 1, 6) > "001420" Then

                        'premier bloc téléchargé : on insère le bloc 1420
                        rs_f_d.AddNew()
                        rs_f_d.Fields("SFSE_CODE_STOCK").Value = DupliquerStockageversdegrade
                        rs_f_d.Fields("SFSE_SIGNEE").Value = rs_f_s.Fields("SFSE_SIGNEE").Value
                        ' The inserted bloc takes the signed flag of the current source row, which
                        ' is False because only unsigned blocs are selected.
                        rs_f_d.Fields("SFSE_SSVBLOC").Value = "001420<#F>0<#F><#F><#F>"
                        rs_f_d.Update()
                        premier_bloc_1420_telecharge = True

                    End If
                End If
            End If


            ' Every source bloc is copied as it is, after any inserted bloc, so the order is
            ' preserved.
            rs_f_d.AddNew()
            rs_f_d.Fields("SFSE_CODE_STOCK").Value = DupliquerStockageversdegrade
            rs_f_d.Fields("SFSE_SIGNEE").Value = rs_f_s.Fields("SFSE_SIGNEE").Value
            rs_f_d.Fields("SFSE_SSVBLOC").Value = rs_f_s.Fields("SFSE_SSVBLOC").Value
            rs_f_d.Update()
            rs_f_s.MoveNext()


        End While
        rs_f_s.Close()
        rs_f_s = Nothing

        rs_t_d.Close()
        rs_t_d = Nothing
        rs_f_d.Close()
        rs_f_d = Nothing
        rs_t_s.Close()
        rs_t_s = Nothing
    End Function

    ''' <summary>
    ''' Deletes the blocs of one storage code that have the given signed state. A lTypeDeGroupe of 0
    ''' deletes all of them; any other value deletes only the blocs whose parsed TypeDeGroupe equals
    ''' it. The header row is not touched.
    ''' </summary>
    Sub StockageSupprimerGroupe(db As DAO.Database, racine_table As String, lCodeStockage As Integer, bSigne As Boolean, _
                                lTypeDeGroupe As Integer)
        Dim strSQL As String, rs_fse As DAO.Recordset, strSigne As String, bloc As New GroupeSV

        'Signé ou non signé
        If bSigne Then
            strSigne = "true"
        Else
            strSigne = "false"
        End If

        strSQL = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & lCodeStockage & " and SFSE_SIGNEE = " & strSigne & " order by sfse_code"
        rs_fse = db.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
        While Not rs_fse.EOF
            ' The same GroupeSV is reused for each row, so its fields are cleared before the next
            ' buffer is loaded. Otherwise, values from the previous bloc could affect the type
            ' test.
            bloc.SupprimerChamps()
            bloc.Buffer = rs_fse.Fields("SFSE_SSVBLOC").Value
            'Tous les types de groupes ou un donné
            If lTypeDeGroupe = 0 Then
                'Supprimer tous les groupes
                rs_fse.Delete()
            ElseIf bloc.TypeDeGroupe = lTypeDeGroupe Then
                ' Deleting the current row leaves the recordset on a deleted position. MoveNext
                ' then goes on to the following row, so every selected bloc is still visited.
                rs_fse.Delete()
            End If
            rs_fse.MoveNext()
        End While
        rs_fse.Close()
        rs_fse = Nothing

    End Sub

End Module
