' Keeps invoices in two DAO tables whose names come from a caller-supplied prefix. Each invoice
' has one header row in prefix_DES, keyed by SDES_CODE, and block rows in prefix_FSE that point
' back to it through SFSE_CODE_STOCK and carry an SFSE_SIGNEE flag. CreerStockage must run first,
' because Stocker and the duplication functions attach blocks using the SDES_CODE it returns. The
' signing functions send the unsigned blocks to the external FISISV_ routines, then swap in the
' signed block row and update the header inside DAO transactions. On failure they raise the shared
' reader wait time tempsattentelongapreslecteur and save it to the ini file named by tcecini.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Windows.Forms
Module Stockage

    '   Structure utilisée pour créer une en-tête de stockage (pour l'écran et l'enregistrement)
    Public Structure descsto
        ''' <summary>
        ''' CreerStockage copies each member into the SDES_ column with the closest name. Members
        ''' without a width attribute, such as identps or nomprat, get no length limit here.
        ''' nomprescrip is cut to its 27-character width before it is written.
        ''' </summary>
        Public datfse As Date
        Public nopatient As Integer
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=27)> Public nompatient As String
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=27)> Public prenompatient As String
        <VBFixedString(13), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=13)> Public nosecu As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public aldfse As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public accfse As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public tpamo As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public tpcomp As String
        Public lieuexec As Short
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public carnetm As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Public atnbjours As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Public atdatefin As String
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Public datpres As String
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Public idprescripteur As String
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=15)> Public idprescription As String
        Public nofseann As Integer
        Public datefseann As Date
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=27)> Public nomprescrip As String
        Public codepraticien As Integer
        Public fsesignee As Short
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public typefs As String
        Public identps As String
        Public cleidentps As String
        Public nositu As Short
        Public noemetteur As String
        Public nomprat As String
        Public raisonsoc As String
        Public centreinfo As String
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Public type_ident_structure As String
        <VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=14)> Public ident_structure As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public cle_ident_structure As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public type_facture As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Public emplacement_facture As String
        Public no_facture_associee As Integer
        Public no_fse_associee As Integer
        Public no_dre_associee As Integer
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Public idremplacant As String

        ''' <summary>
        ''' The members from type_de_flux to nb_charg_tla are written only when the table prefix is
        ''' not brouillon. The other members are written for every prefix.
        ''' </summary>
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public type_de_flux As String
        Public etat_tla As Short
        Public no_fact_tla As Integer
        Public no_serie_tla As String
        Public nb_charg_tla As Short

        ''' <summary>
        ''' Unlike the flux fields above, these two members are written for every prefix, brouillon
        ''' included.
        ''' </summary>
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public TRIBORDEREAU As String
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public NAISSBENEF As String
    End Structure
    Public sto_param As descsto, sto_fse As descsto
    ''' <summary>
    ''' ds is passed by value, so the truncation of nomprescrip below changes only the local copy,
    ''' never the caller's structure. When an error occurs before the result is assigned, erreur is
    ''' called and the function returns the Integer default 0, which callers read as failure.
    ''' </summary>
    Function CreerStockage(ByRef db As DAO.Database, ByVal racine_table As String, ByVal ds As descsto) As Integer

        ' FONCTION D'ENREGISTREMENT  D'UN STOCKAGE VIERGE
        ' RECOIT : la table DES et la description du stockage
        ' RENVOIE : le numero de stockage si succès, 0 si échec

        '--------------------------------------------------------------------------------

        On Error GoTo L0

        Dim tr As Integer
        Dim t_des As DAO.Recordset
        ' The header table is opened as a table-type recordset. The new header row is added and
        ' committed through it, with one Update at the end.
        t_des = db.OpenRecordset(racine_table & "_DES", DAO.RecordsetTypeEnum.dbOpenTable)
        t_des.AddNew()
        ' Every new header starts in lot 0, not requested for transmission, with no ARL and
        ' unsigned. The signed flag set here is overwritten a few lines below by ds.fsesignee.
        t_des.Fields("sdes_no_lot").Value = 0
        t_des.Fields("sdes_trans_demandee").Value = False
        t_des.Fields("sdes_arl").Value = False
        t_des.Fields("sdes_fse_signee").Value = False

        t_des.Fields("sdes_datfse").Value = ds.datfse
        t_des.Fields("SDES_NOPATIENT").Value = ds.nopatient
        t_des.Fields("sdes_nompatient").Value = ds.nompatient
        t_des.Fields("sdes_prenompatient").Value = ds.prenompatient
        t_des.Fields("SDES_NOSECU").Value = ds.nosecu
        t_des.Fields("SDES_aldfse").Value = ds.aldfse
        t_des.Fields("SDES_accfse").Value = ds.accfse
        t_des.Fields("sdes_tpamo").Value = ds.tpamo
        t_des.Fields("sdes_tpcomp").Value = ds.tpcomp

        t_des.Fields("SDES_lieuexec").Value = ds.lieuexec
        t_des.Fields("SDES_carnetm").Value = ds.carnetm
        t_des.Fields("SDES_atdatefin").Value = ds.atdatefin
        t_des.Fields("SDES_atnbjours").Value = ds.atnbjours

        t_des.Fields("SDES_datpres").Value = ds.datpres
        t_des.Fields("SDES_idprescripteur").Value = ds.idprescripteur
        t_des.Fields("SDES_idprescription").Value = ds.idprescription
        t_des.Fields("SDES_nofseann").Value = ds.nofseann
        t_des.Fields("SDES_datefseann").Value = ds.datefseann
        ' The name is cut to the 27-character width of the structure member. For example, a
        ' 30-character prescriber name keeps only its first 27 characters.
        If ds.nomprescrip.Length > 27 Then ds.nomprescrip = Mid(ds.nomprescrip, 1, 27)
        t_des.Fields("sdes_nom_prescript").Value = ds.nomprescrip
        t_des.Fields("SDES_CODE_PRATICIEN").Value = ds.codepraticien
        ' This replaces the False written at the start with the caller's Short value. Under Option
        ' Strict Off the Short value goes into the Boolean column as it is.
        t_des.Fields("sdes_fse_signee").Value = ds.fsesignee
        t_des.Fields("SDES_TYPE_FSE").Value = ds.typefs
        ' DONNEES POUR FACTURATION INFORMATISEE
        t_des.Fields("SDES_IDENT_PS").Value = ds.identps
        t_des.Fields("SDES_CLE_IDENT_PS").Value = ds.cleidentps
        t_des.Fields("SDES_NOM_PRAT").Value = ds.nomprat
        t_des.Fields("SDES_NO_SITU").Value = ds.nositu
        t_des.Fields("SDES_NO_EMETTEUR").Value = ds.noemetteur
        t_des.Fields("SDES_RAISON_SOCIALE").Value = ds.raisonsoc
        t_des.Fields("SDES_CENTREINFO").Value = ds.centreinfo

        ' Option Compare Text makes this comparison ignore case. A prefix of "Brouillon" or
        ' "BROUILLON" therefore also skips the structure, invoice-link and flux fields.
        If racine_table <> "brouillon" Then
            ' Ne pas insérer ces champs dans la table Brouillon (sinon BUG C++ ....)
            t_des.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = ds.type_ident_structure
            t_des.Fields("SDES_IDENT_STRUCTURE").Value = ds.ident_structure
            t_des.Fields("SDES_CLE_IDENT_STRUCTURE").Value = ds.cle_ident_structure
            t_des.Fields("SDES_type_facture").Value = ds.type_facture
            t_des.Fields("SDES_emplacement_facture").Value = ds.emplacement_facture
            t_des.Fields("SDES_no_fse_associee").Value = ds.no_fse_associee
            t_des.Fields("SDES_no_dre_associee").Value = ds.no_dre_associee
            t_des.Fields("SDES_no_facture_associee").Value = ds.no_facture_associee
            t_des.Fields("SDES_idremplacant").Value = ds.idremplacant
            ' DONNEES POUR FLUX TLA ET CERTIFIE
            t_des.Fields("SDES_TYPE_FLUX").Value = ds.type_de_flux
            t_des.Fields("SDES_ETAT_TLA").Value = ds.etat_tla
            t_des.Fields("SDES_NO_FACT_TLA").Value = ds.no_fact_tla
            ' If no serial number was set on the structure, 0 is written. Any other string,
            ' including a short one, is stored unchanged.
            If ds.no_serie_tla Is Nothing Then
                t_des.Fields("SDES_NO_SERIE_TLA").Value = 0
            Else
                t_des.Fields("SDES_NO_SERIE_TLA").Value = ds.no_serie_tla
            End If

            t_des.Fields("SDES_NB_CHARG_TLA").Value = ds.nb_charg_tla
        End If

        ' New headers always start with an empty SDES_ABSENCEORDO, whatever the structure holds.
        t_des.Fields("SDES_ABSENCEORDO").Value = ""

        t_des.Fields("SDES_TRIBORDEREAU").Value = ds.TRIBORDEREAU
        t_des.Fields("SDES_NAISSBENEF").Value = ds.NAISSBENEF
        ' The new key is read after AddNew and before Update commits the row. This is the number
        ' that is returned and that Stocker later needs as SFSE_CODE_STOCK.
        tr = t_des.Fields("sdes_code").Value
        t_des.Update()
        t_des.Close()
        t_des = Nothing
        CreerStockage = tr
        ' This check runs after Update, so the header row is removed again before 0 is
        ' returned here.
        If tr > 999999999 Then
            MsgBox("Impossible de stocker la feuille de soins : numéro de FSE supérieur à 999999999." & vbCrLf & "Vous devez créer une deuxième base de données TransCAM.", MsgBoxStyle.Critical, "TransCAM")
            CreerStockage = 0
            ' SupprimerStockage deletes the header and any _FSE rows with this code. A header
            ' created a moment ago has no blocks yet, so only the header row is affected.
            SupprimerStockage(db, racine_table, tr)
            Exit Function
        End If
        ' Without this exit, a successful call would fall through into L0 and report an error.
        Exit Function
L0:
        ' The result stays 0 if the error happened before the header code was assigned. The partly
        ' filled recordset is not closed here.
        erreur("Erreur dans la fonction CreerStockage")
    End Function

    '----------------------------------------------------------------------------------------------------------

    Function SupprimerStockage(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no_stockage As Integer) As Short

        '   FONCTION DE SUPPRESSION D'UN STOCKAGE
        '   RECOIT : la table des stockages et le no du stockage à effacer
        '   RENVOIE : un booleen, vrai si pas d'erreur

        '--------------------------------------------------------------------------------------------------

        Log("Suppression stockage " & racine_table & " identifiant : " & Trim(Str(no_stockage)))

        On Error GoTo L0
        ' The header is deleted before its blocks, in two separate statements with no transaction.
        ' If the second delete raises an error, the header is already gone and L0 only reports the
        ' error.
        db.Execute("delete from " & racine_table & "_DES where SDES_CODE = " & no_stockage)
        db.Execute("delete from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_stockage)
        ' Under Option Strict Off, True assigned to a Short becomes -1. On error the result stays
        ' 0, so callers must test for nonzero and not for 1.
        SupprimerStockage = True

        Exit Function
L0:
        erreur("Erreur dans la fonction SupprimerStockage")
    End Function

    '--------------------------------------------------------------------------------------------------------------
    Function Stocker(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no_stockage As Integer, ByVal tabssv() As InterfaceSSV.SSVBloc) As Short
        On Error GoTo L0
        Dim i As Short
        Dim tdet As DAO.Recordset
        tdet = db.OpenRecordset(racine_table & "_FSE", DAO.RecordsetTypeEnum.dbOpenDynaset)

        i = 0
        ' The loop stops at the first element whose Type is 0. The array must hold such a
        ' terminator, as RecupererStockage writes. For example, blocks at indexes 0 to 2 with Type
        ' 0 at index 3 produce three rows.
        Do While tabssv(i).Type
            tdet.AddNew()
            tdet.Fields("sfse_code_stock").Value = no_stockage
            ' Blocks stored here are always unsigned. Signed versions are added only by the
            ' signing functions, which tell the two apart with this flag.
            tdet.Fields("SFSE_SIGNEE").Value = False
            ' The block is turned into text for the sfse_ssvbloc column. RecupererStockage turns
            ' it back with SSVBuffer2Bloc.
            tdet.Fields("sfse_ssvbloc").Value = InterfaceSSV.SSVBloc2Buffer(tabssv(i))
            tdet.Update()
            i = i + 1
        Loop
        tdet.Close()
        tdet = Nothing
        ' True becomes -1 in the Short result. Any error on the way leaves 0, and the rows
        ' inserted before the error stay in the table.
        Stocker = True

        Exit Function
L0:
        erreur("Erreur dans la fonction Stocker")
    End Function

    '--------------------------------------------------------------------------------------------------------------
    Function RecupererStockage(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no_stockage As Integer, ByRef tabssv() As InterfaceSSV.SSVBloc) As Short

        '   FONCTION DE RECUPERATION D'UN STOCKAGE
        '   RECOIT : la table reseau, la table des stockages et le no de stockage.
        '   RENVOIE : la table des stockages

        '------------------------------------------------------------------------------

        On Error GoTo L0

        Dim j As Short, tmpquery As String, tsfse As DAO.Recordset
        ' There is no SFSE_SIGNEE filter, so signed and unsigned rows of the stockage are both
        ' returned, sorted by SFSE_CODE.
        tmpquery = "SELECT DISTINCTROW SFSE_SSVBLOC From " & racine_table & "_FSE Where SFSE_CODE_STOCK = " & no_stockage & " ORDER BY SFSE_CODE"
        tsfse = db.OpenRecordset(tmpquery, DAO.RecordsetTypeEnum.dbOpenForwardOnly)
        j = 0
        Do While tsfse.EOF = False
            ' tabssv is never resized, so the caller must size it for every row plus the
            ' terminator. For example, 5 stored rows fill indexes 0 to 4 and the terminator goes
            ' at index 5.
            tabssv(j) = SSVBuffer2Bloc(tsfse.Fields("sfse_ssvbloc").Value)
            j = j + 1
            tsfse.MoveNext()
        Loop
        ' The zero Type marks the end of the list. Stocker and other loops that walk the array
        ' rely on it to stop.
        tabssv(j).Type = 0
        tsfse.Close()
        tsfse = Nothing
        ' True becomes -1 in the Short result. If an error occurs, the function returns 0 and
        ' tabssv may be partly filled.
        RecupererStockage = True

        Exit Function
L0:
        erreur("Erreur dans la fonction RecupererStockage")
    End Function

    '--------------------------------------------------------------------------------------------------------------
    Function SecuriserFactureStockee(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no As Integer) As Boolean

        '   UTILITE : signer une FSE stockée sur la carte Vitale
        '   RECOIT  : no : le no de la facture à signer
        '   RENVOIE  : -1 : succès
        '              0 : échec

        '---------------------------------------------------------------------------------------------------------------------------------
        Dim RepCalc As Integer, resstr As String, PS As New GroupeSV
        Dim t_prat As DAO.Recordset, i As Integer
        Dim t_des As DAO.Recordset, t_sfse As DAO.Recordset
        ' The practitioner is looked up in the global bdd database, not in db. Its noidentfac and
        ' cleidentfac fields are joined to form the identifier passed when the invoice is secured.
        t_prat = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If t_prat.EOF Then
            MsgBox("Fonction SecuriserFactureStockee: enregistrement praticien courant non trouvé", MsgBoxStyle.Critical, "TransCAM")
            t_prat.Close()
            t_prat = Nothing
            Return False
        End If
        t_des = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Only the signed block row is read. If several match, the first row the dynaset returns
        ' is used, and it is also the row that is later deleted and replaced.
        t_sfse = db.OpenRecordset("select * from " & racine_table & "_FSE where sfse_code_stock = " & no & " and SFSE_SIGNEE = true", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Or evaluates both sides, so both recordsets are open at this point. If either is empty,
        ' all three recordsets are closed and False is returned.
        If t_des.EOF Or t_sfse.EOF Then
            MsgBox("Fonction SecuriserFactureStockee: Impossible de trouver la facture à sécuriser dans le stockage", MsgBoxStyle.Critical, "TransCAM")
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' The reader steps run in a fixed order: start the input zone, complete it with the stored
        ' block, secure it, then fetch the result. Each failure reported by TrapSSVError closes
        ' the three recordsets and returns False.
        RepCalc = FISISV_TLA_CommencerZoneEntree()
        If TrapSSVError(RepCalc, -1, "") Then
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        PS.Buffer = t_sfse.Fields("SFSE_SSVBLOC").Value
        ' Only the four group types listed in the message are accepted. Any other stored structure
        ' stops the process before anything is sent to the reader.
        If PS.TypeDeGroupe <> 151 And PS.TypeDeGroupe <> 154 And PS.TypeDeGroupe <> 161 And PS.TypeDeGroupe <> 164 Then
            MsgBox("Fonction SecuriserFactureStockee: structure récupérée différente de 151, 154, 161 ou 164", MsgBoxStyle.Critical, "TransCAM")
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' The same buffer that was just type-checked is sent, together with the size GroupeSV
        ' reports for it.
        RepCalc = FISISV_TLA_CompleterZoneEntree(PS.Buffer, PS.Taillebuffer)
        If TrapSSVError(RepCalc, -1, "") Then
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' Chr turns the numeric situation code into a single character. The practitioner's
        ' identifier and key are joined into one string with no separator.
        RepCalc = FISISV_TLA_SecuriserFacture(G_resCPS, G_resVitale, codepin, Chr(situec), t_prat.Fields("noidentfac").Value & t_prat.Fields("cleidentfac").Value)
        If TrapSSVError(RepCalc, -1, "") Then
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' The wait is given in seconds, so a setting of 6 pauses 6000 ms before the result is
        ' fetched.
        System.Threading.Thread.Sleep(tempsattentelongapreslecteur * 1000)
        ' The buffer is filled with 32000 spaces so the call has room to write into it. The value
        ' RecupStruct returns identifies the structure it produced.
        resstr = New String(" "c, 32000)
        RepCalc = FISISV_RecupStruct(0, resstr, 32000)
        ' Only the two structure types named in the message are accepted. Anything else leaves the
        ' database unchanged and returns False.
        If RepCalc <> 150 And RepCalc <> 160 Then
            MsgBox("Structure récupérée différente de 150 ou 160 dans SecuriserFactureStockee()", MsgBoxStyle.Critical, "Erreur RecupStruct")
            SecuriserFactureStockee = False
            t_prat.Close()
            t_prat = Nothing
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' The error handler is armed only from here on. Earlier failures are caught only by the
        ' explicit checks above, and the rollback in L0 only covers work done inside this
        ' transaction.
        DAODBEngine_definst.BeginTrans()
        On Error GoTo L0
        PS.Buffer = resstr
        ' The previous signed row is deleted and a new one added with the fresh structure. The
        ' replacement becomes visible only when CommitTrans runs.
        t_sfse.Delete()
        t_sfse.AddNew()
        t_sfse.Fields("SFSE_CODE_STOCK").Value = no
        t_sfse.Fields("SFSE_SIGNEE").Value = True
        ' Trim strips the space padding left in the 32000-character buffer before the block is
        ' stored.
        t_sfse.Fields("SFSE_SSVBLOC").Value = Trim(resstr)
        t_des.Edit()
        t_des.Fields("SDES_TYPE_FSE").Value = "E"
        ' The header is switched to type E, and the lot grouping value is taken from the returned
        ' structure and upper-cased.
        t_des.Fields("SDES_REGROUP_LOT").Value = UCase(PS(0))
        ' The header and the block row are updated inside the same transaction, so the commit
        ' applies both changes together.
        t_des.Update()
        t_sfse.Update()
        DAODBEngine_definst.CommitTrans()
        t_prat.Close()
        t_prat = Nothing
        t_des.Close()
        t_des = Nothing
        t_sfse.Close()
        t_sfse = Nothing
        Return True
L0:
        erreur("Erreur dans la fonction SecuriserFactureStockee")
        ' Rollback undoes the delete and insert made in the transaction. The recordsets opened
        ' earlier are not closed on this path.
        DAODBEngine_definst.Rollback()
        ' The wait grows by 2 seconds per failure while it is below 12, so 4 becomes 6, 8, 10 and
        ' then 12 and stays there. A value of 11 becomes 13. The new value is saved to the ini
        ' file, so later runs wait longer.
        If tempsattentelongapreslecteur < 12 Then
            tempsattentelongapreslecteur += 2
            WritePrivateProfileString("Options", "tempsattentelongapreslecteur", tempsattentelongapreslecteur, tcecini)
        End If
        Return False
    End Function

    '--------------------------------------------------------------------------------------------------------------

    Function DefinirEmplacement(ByVal type_fse As String) As String
        ' Only "T" maps to "TLA". Every other value, including unknown or empty types, maps to
        ' "PDT". Under Option Compare Text a lowercase "t" also gives "TLA".
        Select Case type_fse
            Case "S" : Return "PDT"
            Case "T" : Return "TLA"
            Case "E" : Return "PDT"
            Case "D" : Return "PDT"
            Case "G" : Return "PDT"
            Case Else : Return "PDT"
        End Select
    End Function

    ''' <summary>
    ''' The block text is parsed and its fourth field, at index 3, is returned. SignerFSEStockee
    ''' uses that field as the act code.
    ''' </summary>
    Function getActeBloc1610(ByVal bloc1610 As String) As String
        Return SSVBuffer2Bloc(bloc1610).Fields(3)
    End Function

    ''' <summary>
    ''' The function returns a replacement code for acts whose prestation is in the RESPS general
    ''' group. Any other act code is returned unchanged.
    ''' </summary>
    Function getActeAnonymise(ByVal acteOriginal As String) As String
        Dim tb As DAO.Recordset
        ' Doubling apostrophes keeps a code that contains a quote from breaking the SQL literal.
        ' The query text is kept in the shared variable sqlstr.
        sqlstr = "select * from prestations where code='" & Replace(acteOriginal, "'", "''") & "'"
        tb = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' A recordset that is both at BOF and at EOF is empty. Otherwise only its first row is
        ' checked.
        If Not (tb.EOF And tb.BOF) Then
            ' Under Option Compare Text the RESPS test ignores case. A match returns the detail
            ' group code in place of the original act.
            If videsinull(tb.Fields("groupefonctgeneral")) = "RESPS" Then
                getActeAnonymise = tb.Fields("groupefonctdetail").Value
                tb.Close()
                tb = Nothing
                Exit Function
            End If
            tb.Close()
            tb = Nothing
        Else
            tb.Close()
            tb = Nothing
        End If
        ' This result is used when no prestation row exists or its general group is not RESPS. The
        ' caller sees no change and leaves reservePS alone.
        Return acteOriginal
    End Function

    ''' <summary>
    ''' reservePS is set to True only when the code actually changes, and it is never cleared here,
    ''' so the caller must start it at False. Replace acts on the whole block text: if act ABC maps
    ''' to XYZ, every ABC in the block becomes XYZ.
    ''' </summary>
    Function AnonymiserLesActesDeLaFacture(bloc1610 As String, acteBloc As String, ByRef reservePS As Boolean) As String
        Dim acteAnonymise As String
        acteAnonymise = getActeAnonymise(acteBloc)
        ' Under Option Compare Text this test ignores case, so a replacement that differs only in
        ' letter case is treated as unchanged.
        If acteBloc <> acteAnonymise Then
            reservePS = True
            Return bloc1610.Replace(acteBloc, acteAnonymise)
        End If
        Return bloc1610
    End Function


    ''' <summary>
    ''' Returns -1 at the normal end and after the FSE's "not stored" warning. Returns 0 when the
    ''' reader call, the structure check, the DRE's copy or the save fails.
    ''' </summary>
    Function SignerFSEStockee(ByRef db As DAO.Database, ByVal racine_table As String, ByVal no As Integer) As Short

        ' UTILITE : signer et securiser une FSE préalablement stockée.
        ' RECOIT : db : la base de donnees TCE contenant le ou les stockages.
        '          no : le no de stockage d'une FSE.
        ' FONCTIONNEMENT : en DB0 on remplacé le champ signé par le bloc signe et le champ non signe par sa structure.

        '------------------------------------------------------------------------------------------------------------------

        Dim ss As Integer, IndiceFacture As Integer, pss As String, boucle As Short
        Dim titre, message, style, reponse As Object, taille As Integer, PaternitePS As Boolean = False
        Dim saisieTypeFse, saisieTypeFacture As String
        ' The 64000-character buffer receives the structures returned after signing. The same size
        ' is passed to each RecupStruct call.
        Dim resstr As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(64000), CompteErreur As Short = 0
        Dim ChampsActes As String = ""
' A 4096 reply to TerminerFSE jumps back here once, with PaternitePS set. Both recordsets are
' reopened and the whole FSE sequence starts again from CommencerFSE.
SignerFacture1:
        Dim t_des As DAO.Recordset, t_sfse As DAO.Recordset

        t_des = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' The unsigned blocks are read in SFSE_CODE order, which is the order they are passed to
        ' CompleterFSE.
        t_sfse = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & no & ") order by SFSE_CODE", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Because t_sfse selects only unsigned rows, a stockage that holds only signed blocks also
        ' takes this path.
        If t_des.EOF Or t_sfse.EOF Then
            'Aucun bloc non signé dans le stockage
            titre = "Signature d'une FSE"
            style = MsgBoxStyle.Exclamation
            message = "La FSE N° " & no & " n'a pas été stockée. Cette FSE ne peut pas être signée. Il est conseillé de la supprimer."
            reponse = MsgBox(message, style, titre)
            SignerFSEStockee = -1
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        ' One CommencerFSE session gathers every CompleterFSE call below, and TerminerFSE signs
        ' the lot. A failure here returns 0 before any block is sent.
        ss = FISISV_CommencerFSE()
        If TrapSSVError(ss, -1, "") Then
            SignerFSEStockee = 0
            t_des.Close()
            t_des = Nothing
            t_sfse.Close()
            t_sfse = Nothing
            Exit Function
        End If
        Do While Not t_sfse.EOF
            pss = t_sfse.Fields("SFSE_SSVBLOC").Value

            ' For blocks starting with 001610, the act code read from field 3 is swapped for its
            ' anonymised form. Only the copy sent to CompleterFSE changes; the stored row keeps
            ' the original text.
            If Left(pss, 6) = "001610" Then
                Dim _reservePS As Boolean = False
                Dim _acte As String = getActeBloc1610(pss)
                If CompteErreur < 9 Then
                    If Not ChampsActes.Contains(_acte) Then
                        If CompteErreur = 0 Then
                            ChampsActes = _acte
                        Else
                            ChampsActes = ChampsActes & "," & _acte
                        End If
                        CompteErreur += 1
                    End If
                End If

                pss = AnonymiserLesActesDeLaFacture(pss, _acte, _reservePS)
            End If

            ' The length is measured after anonymisation, because the replacement code can change
            ' the block's length.
            taille = Len(pss)
            ss = FISISV_CompleterFSE(pss, taille)
            If TrapSSVError(ss, -1, "") Then
                SignerFSEStockee = 0
                t_des.Close()
                t_des = Nothing
                t_sfse.Close()
                t_sfse = Nothing
                Exit Function
            End If
            t_sfse.MoveNext()
        Loop
        ' A nonzero FORCAGE_DEBUG value in the ini file opens two prompts that override the stored
        ' types before signing. An empty answer has Len 0, which counts as False, so the stored
        ' value is kept.
        If GetPrivateProfileint("FORCAGE_DEBUG", "forcage_type", 0, tcecini) Then
            saisieTypeFse = InputBox("FORCAGE : entrez SDES_TYPE_FSE" & vbCrLf _
                         & "(S)ans vitale, (T)LA, (E)lectronique, (D)ésynchronisée, dé(G)radée, (I)ris " _
                         & vbCrLf & "[Défaut : " & t_des.Fields("SDES_TYPE_FSE").Value & "]")
            ' The FSE type is upper-cased before it is stored, while the invoice type below is
            ' stored exactly as typed.
            If Len(saisieTypeFse) Then
                t_des.Edit()
                t_des.Fields("SDES_TYPE_FSE").Value = UCase(saisieTypeFse)
                t_des.Update()
            End If
            saisieTypeFacture = InputBox("FORCAGE : entrez SDES_TYPE_FACTURE" & vbCrLf _
                         & "1=FSE, 2=DRE, 3=FSE+DRE" _
                         & vbCrLf & "[Défaut : " & t_des.Fields("SDES_TYPE_FACTURE").Value & "]")
            If Len(saisieTypeFacture) Then
                t_des.Edit()
                t_des.Fields("SDES_TYPE_FACTURE").Value = saisieTypeFacture
                t_des.Update()
            End If
        End If

        Select Case t_des.Fields("SDES_TYPE_FSE").Value
            Case "S"
                IndiceFacture = 1
            Case "T"
                IndiceFacture = 2
            Case "E"
                IndiceFacture = 3
            Case "D"
                IndiceFacture = 4
            Case "G"
                IndiceFacture = 5
            Case Else
                IndiceFacture = 0
        End Select

        'L'appel de la fonction avec une chaîne de longueur 700 plante (Mem leak)
        'Elle plante aussi si la partie de code suivante est déplacée avant CommencerFSE

        ss = FISISV_TerminerFSE(G_resCPS, G_resVitale, codepin, t_des.Fields("SDES_type_facture").Value, IndiceFacture)

        ' When TerminerFSE returns a code in this range, the signing carries on as a success after
        ' the warning, which is shown at most once per day.
        If (ss >= 65025) And (ss <= 65279) Then
            'Les certificats sont périmés, mais la facture est quand même signée
            Dim resm, MessageCertificat As String
            resm = Space(255)
            ' The call returns the number of characters it copied, and Left keeps only those to
            ' drop the space padding. A missing key gives an empty text, which IsDate rejects, so
            ' the message is shown the first time.
            ss = GetPrivateProfileString("messagecertificat", "dernieredatemessage", "", resm, 255, tcecini)
            MessageCertificat = Trim(Left(resm, ss))
            ' The stored value is text written as dd/MM/yyyy. If it equals today's date in the
            ' same format, the warning is skipped until the next day.
            If IsDate(MessageCertificat) Then
                If Format(Now, "dd/MM/yyyy") <> MessageCertificat Then
                    'Le message est donc ré-affiché
                    MsgBox("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour" & vbCrLf & "Veuillez contacter votre éditeur ou votre distributeur")
                    WritePrivateProfileString("messagecertificat", "dernieredatemessage", Format(Now, "dd/MM/yyyy"), tcecini)
                End If
            Else
                'Premier affichage du message : il est donc affiché et la date sauvegardée
                MsgBox("Les certificats de chiffrement utilisés sont périmés et doivent être mis à jour" & vbCrLf & "Veuillez contacter votre éditeur ou votre distributeur")
                WritePrivateProfileString("messagecertificat", "dernieredatemessage", Format(Now, "dd/MM/yyyy"), tcecini)
            End If
            ss = 0
        Else
            'Lecture de la réponse de la centrale de signature
            If ss = 58128 Then
                ' This code is passed to TrapSSVError only to be reported. Its result is ignored
                ' and signing continues as if it had succeeded.
                TrapSSVError(ss, -1, "")
                ss = 0
            ElseIf ss = 4096 Then
                'En cas d'erreur de la centrale de signature
                Log("Erreur 4096 lors de la signature de la facture " & no & IIf(PaternitePS, "", " 2eme fois"))
                ' Both recordsets are closed before the jump because SignerFacture1 reopens them.
                ' A second 4096 reply returns 0 instead of retrying again.
                t_sfse.Close() : t_sfse = Nothing
                t_des.Close() : t_des = Nothing
                If PaternitePS Then
                    SignerFSEStockee = 0
                    Exit Function
                Else
                    PaternitePS = True
                    GoTo SignerFacture1
                End If
            ElseIf TrapSSVError(ss, -1, "") Then
                SignerFSEStockee = 0
                t_sfse.Close()
                t_sfse = Nothing
                t_des.Close()
                t_des = Nothing
                Exit Function
            End If
        End If

        ' Only the unsigned-block recordset is closed. t_des stays open, because the header is
        ' updated after the signed block is saved.
        t_sfse.Close()
        t_sfse = Nothing

        ' The DAO cache is refreshed, then the code waits twice the reader delay before rereading
        ' the _FSE table. For example, a setting of 6 waits 12000 ms.
        DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
        System.Threading.Thread.Sleep(tempsattentelongapreslecteur * 2000)
        Dim recsfse2 As DAO.Recordset
        ' Any signed block left by an earlier signing of this stockage is deleted, so only one
        ' signed row remains after the new one is added.
        recsfse2 = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = True AND SFSE_CODE_STOCK = " & no & ")", DAO.RecordsetTypeEnum.dbOpenDynaset)

        '  effacer la facture signee si elle existe
        If Not recsfse2.EOF Then
            While Not recsfse2.EOF
                recsfse2.Delete()
                recsfse2.MoveNext()
            End While
        End If
        recsfse2.Close()
        recsfse2 = Nothing

        'Ajout de DoEvents pour éviter la corruption mémoire ...
        For boucle = 0 To 100
            ' The loop runs 101 times, from 0 to 100, letting Windows process pending messages
            ' between the reader calls and the database writes.
            Application.DoEvents()
        Next boucle

        ' PaternitePS is now reused as the retry flag of the save loop below, so it has to start
        ' at False.
        PaternitePS = False

        ' Index 0 fetches the first signed structure into a fresh buffer of spaces. No transaction
        ' has begun yet, so a rejected structure exits with 0 and needs no rollback.
        resstr.Value = New String(" "c, 64000)
        ss = FISISV_RecupStruct(0, resstr.Value, 64000)
        If ss <> 150 And ss <> 151 And ss <> 152 And ss <> 160 And ss <> 161 And ss <> 162 Then
            MsgBox("Structure récupérée différente de 150, 151, 152, 160, 161 ou 162 dans SignerFSEStockee()", MsgBoxStyle.Critical, "Erreur RecupStruct")
            Log("Structure récupérée différente de 150, 151, 152, 160, 161 ou 162 dans SignerFSEStockee()")
            SignerFSEStockee = 0
            t_des.Close()
            t_des = Nothing
            GoTo SortieSignerStockee
        End If

        Dim ceriSTRUCT As InterfaceSSV.SSVBloc
        ' Field 0 of this structure is the lot grouping criterion. It is written to
        ' SDES_REGROUP_LOT after its length is checked.
        ceriSTRUCT = InterfaceSSV.SSVBuffer2Bloc(resstr.Value)
        ' The new signed row is added through this recordset. Its SFSE_SIGNEE is set to True, even
        ' though the query that opened it selects unsigned rows.
        recsfse2 = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & no & ") order by SFSE_CODE", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' The loop runs at most twice. Success leaves through Exit While, a first failure in the
        ' inner Try restarts it with PaternitePS set, and a second failure goes to the error
        ' handler.
        While True

            Try
                Try

                    ' On the second pass the code waits again, then rolls back the transaction
                    ' begun on the first pass. If that rollback throws, the error is only logged.
                    If PaternitePS = True Then
                        Try
                            System.Threading.Thread.Sleep(tempsattentelongapreslecteur * 2000)
                            ' The TRANSACTIONS key defaults to 1, so transactions are on unless
                            ' the ini file sets another value. The key is read again at every use,
                            ' so the file must not change during the call.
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
                    ' Only the AddNew and field assignments are retried. Update and everything
                    ' after it are outside the inner Try, so their errors go straight to the
                    ' handler.
                    recsfse2.AddNew()
                    recsfse2.Fields("sfse_code_stock").Value = no
                    recsfse2.Fields("SFSE_SIGNEE").Value = True
                    recsfse2.Fields("sfse_ssvbloc").Value = Trim(resstr.Value)
                Catch ex As Exception
                    Log("Erreur sur Stockage_Fse no = " & no & " exception = " & ex.Message & IIf(PaternitePS, " 2e fois", ""))
                    If PaternitePS Then
                        GoTo ErrorHandlerSignerFSEStockée
                    Else
                        PaternitePS = True
                        Continue While
                    End If
                End Try

                recsfse2.Update()
                t_des.Edit()
                t_des.Fields("SDES_FSE_SIGNEE").Value = True

                ' A criterion longer than 71 characters only raises the message. The value is
                ' still written to the header and the save goes on.
                If Len(ceriSTRUCT.Fields(0)) > 71 Then
                    MsgBox("ERREUR SYSTEME : Le Critère de Regroupement par Lots (CRL) renvoyé par les API Sesam-Vitale fait plus de 71 caractères. Impossible de signer la FSE. Contactez le support technique TransCAM.", MsgBoxStyle.Critical, "TransCAM - SignerFSEStockee")
                End If
                t_des.Fields("SDES_REGROUP_LOT").Value = UCase(ceriSTRUCT.Fields(0))
                ' The location is derived from the stored type: "TLA" for T and "PDT" for
                ' everything else.
                t_des.Fields("SDES_EMPLACEMENT_FACTURE").Value = DefinirEmplacement(t_des.Fields("SDES_TYPE_FSE").Value)
                t_des.Update()

                ' Type 3 means FSE plus DRE. The DRE is split into its own stockage with its own
                ' signed block, and the two headers are linked.
                If t_des.Fields("SDES_type_facture").Value = "3" Then
                    DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
                    resstr.Value = New String(" "c, 64000)
                    ' Index 1 fetches the second structure produced by the signing. Only the three
                    ' types listed below are accepted; otherwise the transaction is rolled back
                    ' and 0 is returned.
                    ss = FISISV_RecupStruct(1, resstr.Value, 64000)

                    If ss <> 160 And ss <> 161 And ss <> 162 Then
                        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                            DAODBEngine_definst.Rollback()
                        End If
                        MsgBox("Structure récupérée différente de 160, 161 ou 162 dans SignerFSEStockee()", MsgBoxStyle.Critical, "Erreur RecupStruct")
                        SignerFSEStockee = 0
                        recsfse2.Close()
                        recsfse2 = Nothing
                        t_des.Close()
                        t_des = Nothing
                        GoTo SortieSignerStockee
                    End If
                    ceriSTRUCT = InterfaceSSV.SSVBuffer2Bloc(resstr.Value)
                    ' With True and False, the header and only the unsigned blocks are copied
                    ' under a new SDES_CODE. The DRE therefore starts unsigned, and its signed
                    ' block is added below.
                    Dim No_DRE As Integer = DupliquerStockage(db, racine_table, no, True, False)
                    'Ajout de DoEvents pour éviter la corruption mémoire ...
                    For boucle = 0 To 100
                        Application.DoEvents()
                    Next boucle

                    Dim RecTD As DAO.Recordset = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & No_DRE, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    Dim RecsfseTD As DAO.Recordset = db.OpenRecordset("select * from " & racine_table & "_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & No_DRE & ") order by SFSE_CODE", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' If the copy cannot be read back, the transaction is rolled back. The five
                    ' open recordsets are closed and 0 is returned.
                    If RecTD.EOF Or RecsfseTD.EOF Then
                        titre = "Signature d'une DRE"
                        style = MsgBoxStyle.Exclamation
                        message = "La DRE N° " & No_DRE & " n'a pas été stockée. Cette DRE ne peut pas être signée. Il est conseillé de la supprimer."
                        reponse = MsgBox(message, style, titre)
                        SignerFSEStockee = 0
                        RecTD.Close()
                        RecTD = Nothing
                        RecsfseTD.Close()
                        RecsfseTD = Nothing
                        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                            DAODBEngine_definst.Rollback()
                        End If
                        recsfse2.Close()
                        recsfse2 = Nothing
                        t_des.Close()
                        t_des = Nothing
                        Exit Function
                    End If
                    ' For example, when FSE 120 is split, its copy 121 becomes type 2 with
                    ' NO_FSE_ASSOCIEE 120. Then 120 becomes type 1 with NO_DRE_ASSOCIEE 121.
                    RecTD.Edit()
                    RecTD.Fields("SDES_type_facture").Value = "2"
                    RecTD.Fields("SDES_REGROUP_LOT").Value = UCase(ceriSTRUCT.Fields(0))
                    RecTD.Fields("SDES_NO_FSE_ASSOCIEE").Value = no
                    RecTD.Fields("SDES_NO_DRE_ASSOCIEE").Value = 0
                    RecTD.Update()
                    t_des.Edit()
                    t_des.Fields("SDES_type_facture").Value = "1"
                    t_des.Fields("SDES_NO_FSE_ASSOCIEE").Value = 0
                    t_des.Fields("SDES_NO_DRE_ASSOCIEE").Value = No_DRE
                    t_des.Update()
                    Application.DoEvents()
                    ' The DRE's signed block is the trimmed second structure. It is added
                    ' alongside the unsigned blocks copied into the DRE stockage.
                    RecsfseTD.AddNew()
                    Application.DoEvents()
                    RecsfseTD.Fields("sfse_code_stock").Value = No_DRE
                    RecsfseTD.Fields("SFSE_SIGNEE").Value = True
                    RecsfseTD.Fields("sfse_ssvbloc").Value = Trim(resstr.Value)
                    RecsfseTD.Update()
                    ' A commit failure goes to the handler, which rolls back the whole save,
                    ' including the FSE header changes made earlier.
                    If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                        Try
                            DAODBEngine_definst.CommitTrans()
                        Catch ex As Exception
                            GoTo ErrorHandlerSignerFSEStockée
                        End Try
                    End If
                    RecsfseTD.Close()
                    RecsfseTD = Nothing
                    RecTD.Close()
                    RecTD = Nothing
                Else
                    If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
                        Try
                            DAODBEngine_definst.CommitTrans()
                        Catch ex As Exception
                            GoTo ErrorHandlerSignerFSEStockée
                        End Try
                    End If
                End If
            Catch ex As Exception
                GoTo ErrorHandlerSignerFSEStockée
            End Try

            Exit While
        End While

        ' Errors while closing are ignored, because the signature is already committed at this
        ' point. The result is set to -1 afterwards.
        Try
            Application.DoEvents()
            DAODBEngine_definst.Idle()
            Application.DoEvents()
            recsfse2.Close()
            recsfse2 = Nothing
            t_des.Close()
            t_des = Nothing

        Catch ex As Exception
        End Try
        SignerFSEStockee = -1

' This label is reached from the structure checks, which have already set the result to 0 and
' closed what they opened.
SortieSignerStockee:
        Exit Function

' Errors in the save loop end here. The function returns 0, rolls back and ignores a rollback that
' fails, then raises the reader wait by 2 seconds up to 12, as SecuriserFactureStockee does.
ErrorHandlerSignerFSEStockée:

        SignerFSEStockee = 0
        If GetPrivateProfileint("TRANSACTIONS", "Signerfsestockee", 1, tcecini) = 1 Then
            Try
                DAODBEngine_definst.Rollback()
            Catch
            End Try
        End If
        If tempsattentelongapreslecteur < 12 Then
            tempsattentelongapreslecteur += 2
            WritePrivateProfileString("Options", "tempsattentelongapreslecteur", tempsattentelongapreslecteur, tcecini)
        End If

    End Function

    '--------------------------------------------------------------------------------------------------------------
    Function DupliquerStockage(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no_origine As Integer, ByVal dupliquer_blocs_non_signes As Boolean, ByVal dupliquer_blocs_signes As Boolean) As Integer

        '   UTILITE : dupliquer une FACTURE SIGNEE STOCKEE ou pas, le réseau reste le même et la facture aussi
        '   RECOIT : no_origine : le no de la facture à dupliquer
        '   RENVOIE : 0 : échec
        '             le no de stockage de la facture

        '------------------------------------------------------------------------------------------------------------------

        Dim no_dupliq As Integer, rex As DAO.Recordset, rexsql As String
        ' With no error handler, any DAO error during the copy goes back to the caller. In
        ' SignerFSEStockee it is caught by the surrounding Try.
        Dim t_des As DAO.Recordset, t_sfse As DAO.Recordset
        Dim t_orig As DAO.Recordset = Nothing
        ' The source header is opened as a read-only snapshot, because it is only read.
        t_orig = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no_origine, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If t_orig.EOF Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : stockage no " & no_origine & " non trouvé", MsgBoxStyle.Critical, "TransCAM")
            DupliquerStockage = 0
            t_orig.Close()
            t_orig = Nothing
            Exit Function
        End If
        t_des = Nothing
        t_sfse = Nothing
        ' These criteria select no existing row as long as no code equals 0. The two recordsets
        ' are used only to insert the copy.
        t_des = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        t_sfse = db.OpenRecordset("select * from " & racine_table & "_FSE where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        t_des.AddNew()
        ' The new key is read right after AddNew, before Update. It becomes SFSE_CODE_STOCK for
        ' the copied blocks and the value returned.
        no_dupliq = t_des.Fields("SDES_CODE").Value
        t_des.Fields("SDES_CODE_PRATICIEN").Value = t_orig.Fields("SDES_CODE_PRATICIEN").Value
        t_des.Fields("SDES_DATFSE").Value = t_orig.Fields("SDES_DATFSE").Value
        t_des.Fields("SDES_NOPATIENT").Value = t_orig.Fields("SDES_NOPATIENT").Value
        t_des.Fields("SDES_NOMPATIENT").Value = t_orig.Fields("SDES_NOMPATIENT").Value
        t_des.Fields("SDES_PRENOMPATIENT").Value = t_orig.Fields("SDES_PRENOMPATIENT").Value
        t_des.Fields("SDES_NOSECU").Value = t_orig.Fields("SDES_NOSECU").Value
        t_des.Fields("SDES_ALDFSE").Value = t_orig.Fields("SDES_ALDFSE").Value
        t_des.Fields("SDES_ACCFSE").Value = t_orig.Fields("SDES_ACCFSE").Value
        t_des.Fields("SDES_TPAMO").Value = t_orig.Fields("SDES_TPAMO").Value
        t_des.Fields("SDES_TPCOMP").Value = t_orig.Fields("SDES_TPCOMP").Value
        t_des.Fields("SDES_LIEUEXEC").Value = t_orig.Fields("SDES_LIEUEXEC").Value
        t_des.Fields("SDES_CARNETM").Value = t_orig.Fields("SDES_CARNETM").Value
        t_des.Fields("SDES_ATNBJOURS").Value = t_orig.Fields("SDES_ATNBJOURS").Value
        t_des.Fields("SDES_ATDATEFIN").Value = t_orig.Fields("SDES_ATDATEFIN").Value
        t_des.Fields("SDES_DATPRES").Value = t_orig.Fields("SDES_DATPRES").Value
        t_des.Fields("SDES_IDPRESCRIPTEUR").Value = t_orig.Fields("SDES_IDPRESCRIPTEUR").Value
        t_des.Fields("SDES_IDPRESCRIPTION").Value = t_orig.Fields("SDES_IDPRESCRIPTION").Value
        t_des.Fields("SDES_NOFSEANN").Value = t_orig.Fields("SDES_NOFSEANN").Value
        t_des.Fields("SDES_DATEFSEANN").Value = t_orig.Fields("SDES_DATEFSEANN").Value
        t_des.Fields("SDES_NOM_PRESCRIPT").Value = t_orig.Fields("SDES_NOM_PRESCRIPT").Value
        t_des.Fields("SDES_TYPE_FSE").Value = t_orig.Fields("SDES_TYPE_FSE").Value
        ' The signed state, lot, transmission flags and dates are copied unchanged, so the
        ' duplicate starts in the same state as the source. Callers change what must differ, as
        ' SignerFSEStockee does for the DRE.
        t_des.Fields("SDES_FSE_SIGNEE").Value = t_orig.Fields("SDES_FSE_SIGNEE").Value
        t_des.Fields("SDES_REGROUP_LOT").Value = t_orig.Fields("SDES_REGROUP_LOT").Value
        t_des.Fields("SDES_NO_LOT").Value = t_orig.Fields("SDES_NO_LOT").Value
        t_des.Fields("SDES_TRANS_EN_COURS").Value = t_orig.Fields("SDES_TRANS_EN_COURS").Value
        t_des.Fields("SDES_TRANS_DEMANDEE").Value = t_orig.Fields("SDES_TRANS_DEMANDEE").Value
        t_des.Fields("SDES_DATE_DEMANDE").Value = t_orig.Fields("SDES_DATE_DEMANDE").Value
        t_des.Fields("SDES_TRANSMISE").Value = t_orig.Fields("SDES_TRANSMISE").Value
        t_des.Fields("SDES_DATE_TRANS").Value = t_orig.Fields("SDES_DATE_TRANS").Value
        t_des.Fields("SDES_ARL").Value = t_orig.Fields("SDES_ARL").Value
        t_des.Fields("SDES_DATE_ARL").Value = t_orig.Fields("SDES_DATE_ARL").Value
        t_des.Fields("SDES_ACCEPTEE").Value = t_orig.Fields("SDES_ACCEPTEE").Value
        t_des.Fields("SDES_IDENT_PS").Value = t_orig.Fields("SDES_IDENT_PS").Value
        t_des.Fields("SDES_CLE_IDENT_PS").Value = t_orig.Fields("SDES_CLE_IDENT_PS").Value
        t_des.Fields("SDES_NO_SITU").Value = t_orig.Fields("SDES_NO_SITU").Value
        t_des.Fields("SDES_NO_EMETTEUR").Value = t_orig.Fields("SDES_NO_EMETTEUR").Value
        t_des.Fields("SDES_NOM_PRAT").Value = t_orig.Fields("SDES_NOM_PRAT").Value
        t_des.Fields("SDES_RAISON_SOCIALE").Value = t_orig.Fields("SDES_RAISON_SOCIALE").Value
        t_des.Fields("SDES_CENTREINFO").Value = t_orig.Fields("SDES_CENTREINFO").Value
        t_des.Fields("SDES_ANNULEE").Value = t_orig.Fields("SDES_ANNULEE").Value
        t_des.Fields("SDES_ANCIEN_NO_LOT").Value = t_orig.Fields("SDES_ANCIEN_NO_LOT").Value
        ' insérer nouveaux champs SDES_TYPE_FACTURE et SDES_EMPLACEMENT_FACTURE insérés dans la base oubliés lors de la mise à jour
        t_des.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_TYPE_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_CLE_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_CLE_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_TYPE_FACTURE").Value = t_orig.Fields("SDES_TYPE_FACTURE").Value
        t_des.Fields("SDES_EMPLACEMENT_FACTURE").Value = t_orig.Fields("SDES_EMPLACEMENT_FACTURE").Value
        ' nouvelles facture 2007 avec DRE
        t_des.Fields("SDES_NO_FSE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_FSE_ASSOCIEE").Value
        t_des.Fields("SDES_NO_DRE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_DRE_ASSOCIEE").Value
        t_des.Fields("SDES_NO_FACTURE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_FACTURE_ASSOCIEE").Value
        t_des.Fields("SDES_IDREMPLACANT").Value = t_orig.Fields("SDES_IDREMPLACANT").Value
        '  NOUVELLES DONNEES EN VERSION 5
        t_des.Fields("SDES_TYPE_FLUX").Value = t_orig.Fields("SDES_TYPE_FLUX").Value
        t_des.Fields("SDES_ETAT_TLA").Value = t_orig.Fields("SDES_ETAT_TLA").Value
        t_des.Fields("SDES_NO_FACT_TLA").Value = t_orig.Fields("SDES_NO_FACT_TLA").Value
        t_des.Fields("SDES_NO_SERIE_TLA").Value = t_orig.Fields("SDES_NO_SERIE_TLA").Value
        t_des.Fields("SDES_NB_CHARG_TLA").Value = t_orig.Fields("SDES_NB_CHARG_TLA").Value
        ' The header is saved before any block is copied, so a failure while copying blocks leaves
        ' a header with only some or none of its blocks.
        t_des.Update()
        ' Both flags copy all blocks, one flag selects only unsigned or only signed rows, and
        ' neither copies the header alone.
        If dupliquer_blocs_non_signes Or dupliquer_blocs_signes Then
            If dupliquer_blocs_non_signes And dupliquer_blocs_signes Then
                rexsql = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & " order by SFSE_CODE"
            ElseIf dupliquer_blocs_non_signes Then
                rexsql = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & " and SFSE_SIGNEE = False order by SFSE_CODE"
            Else
                rexsql = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & " and SFSE_SIGNEE = True order by SFSE_CODE"
            End If
            rex = db.OpenRecordset(rexsql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do Until rex.EOF
                t_sfse.AddNew()
                t_sfse.Fields("SFSE_CODE_STOCK").Value = no_dupliq
                ' Each copied row keeps its own signed flag, so copying both kinds keeps the
                ' signed and unsigned rows apart.
                t_sfse.Fields("SFSE_SIGNEE").Value = rex.Fields("SFSE_SIGNEE").Value
                t_sfse.Fields("SFSE_SSVBLOC").Value = rex.Fields("SFSE_SSVBLOC").Value
                t_sfse.Update()
                rex.MoveNext()
            Loop
            rex.Close()
            rex = Nothing
        End If

        t_des.Close()
        t_des = Nothing
        t_sfse.Close()
        t_sfse = Nothing
        t_orig.Close()
        t_orig = Nothing
        ' The copy gets a new code. Nothing here links it to the source, so the association fields
        ' keep the source's values.
        DupliquerStockage = no_dupliq

    End Function
    '---------------------------------------------------------------------------------------------------------------------------------------------------
    Function DupliquerStockageversdegrade(ByVal db As DAO.Database, ByVal racine_table As String, ByVal no_origine As Integer, ByVal dupliquer_blocs_non_signes As Boolean, ByVal dupliquer_blocs_signes As Boolean) As Integer

        '   UTILITE : dupliquer une FACTURE SIGNEE STOCKEE en deux, le réseau reste le même et la facture aussi
        '             le no est attribué par le STOCKAGE
        '   RECOIT : no_origine : le no de la facture à dupliquer
        '             dupliquer_blocs_non_signes : True si on veut les blocs non signés
        '             dupliquer_blocs_dignes : True si on veut les blocs signés
        '   RENVOIE : 0 : échec
        '             le no du stockage créé
        '--------------------------------------------------------------------------------------------------------------
        Dim no_dupliq As Integer, rex As DAO.Recordset
        Dim dre_present As Boolean
        Dim rexsql As String
        Dim t_des As DAO.Recordset, t_sfse As DAO.Recordset
        Dim t_orig As DAO.Recordset = Nothing
        ' This check runs before any database access. Asking for signed blocks returns 0 and
        ' creates nothing.
        If dupliquer_blocs_signes Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : on ne peut dupliquer vers dégradé que si pas signé", MsgBoxStyle.Critical, "TransCAM")
            DupliquerStockageversdegrade = 0
            Exit Function
        End If
        ' The header is copied field by field, exactly as in DupliquerStockage, before the blocks
        ' are handled.
        t_orig = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = " & no_origine, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If t_orig.EOF Then
            MsgBox("ERREUR GRAVE dans la fonction DupliquerStockage : stockage no " & no_origine & " non trouvé", MsgBoxStyle.Critical, "TransCAM")
            DupliquerStockageversdegrade = 0
            t_orig.Close()
            t_orig = Nothing
            Exit Function
        End If
        t_des = Nothing
        t_sfse = Nothing
        t_des = db.OpenRecordset("select * from " & racine_table & "_DES where SDES_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        t_sfse = db.OpenRecordset("select * from " & racine_table & "_FSE where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        t_des.AddNew()
        no_dupliq = t_des.Fields("SDES_CODE").Value
        t_des.Fields("SDES_CODE_PRATICIEN").Value = t_orig.Fields("SDES_CODE_PRATICIEN").Value
        t_des.Fields("SDES_DATFSE").Value = t_orig.Fields("SDES_DATFSE").Value
        t_des.Fields("SDES_NOPATIENT").Value = t_orig.Fields("SDES_NOPATIENT").Value
        t_des.Fields("SDES_NOMPATIENT").Value = t_orig.Fields("SDES_NOMPATIENT").Value
        t_des.Fields("SDES_PRENOMPATIENT").Value = t_orig.Fields("SDES_PRENOMPATIENT").Value
        t_des.Fields("SDES_NOSECU").Value = t_orig.Fields("SDES_NOSECU").Value
        t_des.Fields("SDES_ALDFSE").Value = t_orig.Fields("SDES_ALDFSE").Value
        t_des.Fields("SDES_ACCFSE").Value = t_orig.Fields("SDES_ACCFSE").Value
        t_des.Fields("SDES_TPAMO").Value = t_orig.Fields("SDES_TPAMO").Value
        t_des.Fields("SDES_TPCOMP").Value = t_orig.Fields("SDES_TPCOMP").Value
        t_des.Fields("SDES_LIEUEXEC").Value = t_orig.Fields("SDES_LIEUEXEC").Value
        t_des.Fields("SDES_CARNETM").Value = t_orig.Fields("SDES_CARNETM").Value
        t_des.Fields("SDES_ATNBJOURS").Value = t_orig.Fields("SDES_ATNBJOURS").Value
        t_des.Fields("SDES_ATDATEFIN").Value = t_orig.Fields("SDES_ATDATEFIN").Value
        t_des.Fields("SDES_DATPRES").Value = t_orig.Fields("SDES_DATPRES").Value
        t_des.Fields("SDES_IDPRESCRIPTEUR").Value = t_orig.Fields("SDES_IDPRESCRIPTEUR").Value
        t_des.Fields("SDES_IDPRESCRIPTION").Value = t_orig.Fields("SDES_IDPRESCRIPTION").Value
        t_des.Fields("SDES_NOFSEANN").Value = t_orig.Fields("SDES_NOFSEANN").Value
        t_des.Fields("SDES_DATEFSEANN").Value = t_orig.Fields("SDES_DATEFSEANN").Value
        t_des.Fields("SDES_NOM_PRESCRIPT").Value = t_orig.Fields("SDES_NOM_PRESCRIPT").Value
        t_des.Fields("SDES_TYPE_FSE").Value = t_orig.Fields("SDES_TYPE_FSE").Value
        t_des.Fields("SDES_FSE_SIGNEE").Value = t_orig.Fields("SDES_FSE_SIGNEE").Value
        t_des.Fields("SDES_REGROUP_LOT").Value = t_orig.Fields("SDES_REGROUP_LOT").Value
        t_des.Fields("SDES_NO_LOT").Value = t_orig.Fields("SDES_NO_LOT").Value
        t_des.Fields("SDES_TRANS_EN_COURS").Value = t_orig.Fields("SDES_TRANS_EN_COURS").Value
        t_des.Fields("SDES_TRANS_DEMANDEE").Value = t_orig.Fields("SDES_TRANS_DEMANDEE").Value
        t_des.Fields("SDES_DATE_DEMANDE").Value = t_orig.Fields("SDES_DATE_DEMANDE").Value
        t_des.Fields("SDES_TRANSMISE").Value = t_orig.Fields("SDES_TRANSMISE").Value
        t_des.Fields("SDES_DATE_TRANS").Value = t_orig.Fields("SDES_DATE_TRANS").Value
        t_des.Fields("SDES_ARL").Value = t_orig.Fields("SDES_ARL").Value
        t_des.Fields("SDES_DATE_ARL").Value = t_orig.Fields("SDES_DATE_ARL").Value
        t_des.Fields("SDES_ACCEPTEE").Value = t_orig.Fields("SDES_ACCEPTEE").Value
        t_des.Fields("SDES_IDENT_PS").Value = t_orig.Fields("SDES_IDENT_PS").Value
        t_des.Fields("SDES_CLE_IDENT_PS").Value = t_orig.Fields("SDES_CLE_IDENT_PS").Value
        t_des.Fields("SDES_NO_SITU").Value = t_orig.Fields("SDES_NO_SITU").Value
        t_des.Fields("SDES_NO_EMETTEUR").Value = t_orig.Fields("SDES_NO_EMETTEUR").Value
        t_des.Fields("SDES_NOM_PRAT").Value = t_orig.Fields("SDES_NOM_PRAT").Value
        t_des.Fields("SDES_RAISON_SOCIALE").Value = t_orig.Fields("SDES_RAISON_SOCIALE").Value
        t_des.Fields("SDES_CENTREINFO").Value = t_orig.Fields("SDES_CENTREINFO").Value
        t_des.Fields("SDES_ANNULEE").Value = t_orig.Fields("SDES_ANNULEE").Value
        t_des.Fields("SDES_ANCIEN_NO_LOT").Value = t_orig.Fields("SDES_ANCIEN_NO_LOT").Value
        ' insérer nouveaux champs SDES_TYPE_FACTURE et SDES_EMPLACEMENT_FACTURE insérés dans la base oubliés lors de la mise à jour
        t_des.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_TYPE_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_CLE_IDENT_STRUCTURE").Value = t_orig.Fields("SDES_CLE_IDENT_STRUCTURE").Value
        t_des.Fields("SDES_TYPE_FACTURE").Value = t_orig.Fields("SDES_TYPE_FACTURE").Value
        t_des.Fields("SDES_EMPLACEMENT_FACTURE").Value = t_orig.Fields("SDES_EMPLACEMENT_FACTURE").Value
        ' nouvelles facture 2007 avec DRE
        t_des.Fields("SDES_NO_FSE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_FSE_ASSOCIEE").Value
        t_des.Fields("SDES_NO_DRE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_DRE_ASSOCIEE").Value
        t_des.Fields("SDES_NO_FACTURE_ASSOCIEE").Value = t_orig.Fields("SDES_NO_FACTURE_ASSOCIEE").Value
        t_des.Fields("SDES_IDREMPLACANT").Value = t_orig.Fields("SDES_IDREMPLACANT").Value
        '  NOUVELLES DONNEES EN VERSION 5
        t_des.Fields("SDES_TYPE_FLUX").Value = t_orig.Fields("SDES_TYPE_FLUX").Value
        t_des.Fields("SDES_ETAT_TLA").Value = t_orig.Fields("SDES_ETAT_TLA").Value
        t_des.Fields("SDES_NO_FACT_TLA").Value = t_orig.Fields("SDES_NO_FACT_TLA").Value
        t_des.Fields("SDES_NO_SERIE_TLA").Value = t_orig.Fields("SDES_NO_SERIE_TLA").Value
        t_des.Fields("SDES_NB_CHARG_TLA").Value = t_orig.Fields("SDES_NB_CHARG_TLA").Value
        t_des.Update()

        ' dre_present becomes True once a 001420 block has been seen or the fixed one inserted, so
        ' at most one block is inserted.
        dre_present = False
        rexsql = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & no_origine & " and SFSE_SIGNEE = False order by SFSE_CODE"
        rex = db.OpenRecordset(rexsql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Only unsigned blocks are copied. For example, blocks starting 001100, 001320 and 001610
        ' are copied as 001100 and 001320, then the fixed 001420 block, then 001610.
        Do Until rex.EOF
            If Not dre_present Then
                ' Blocks of six characters or fewer skip the prefix test but are still copied
                ' below.
                If Len(videsinull(rex.Fields("SFSE_SSVBLOC"))) > 6 Then
                    If Mid(videsinull(rex.Fields("SFSE_SSVBLOC")), 1, 6) = "001420" Then
                        dre_present = True
                    ElseIf Mid(videsinull(rex.Fields("SFSE_SSVBLOC")), 1, 6) > "001420" Then
                        t_sfse.AddNew()
                        t_sfse.Fields("SFSE_CODE_STOCK").Value = no_dupliq
                        t_sfse.Fields("SFSE_SIGNEE").Value = rex.Fields("SFSE_SIGNEE").Value
                        ' The fixed 001420 block is inserted just before the first block with a
                        ' higher prefix, with the signed flag of that source row, which is False.
                        t_sfse.Fields("SFSE_SSVBLOC").Value = "001420<#F>0<#F><#F><#F>"
                        t_sfse.Update()
                        dre_present = True
                    End If
                End If
            End If
            ' Every source row is copied after any inserted block, so the original blocks all keep
            ' their order.
            t_sfse.AddNew()
            t_sfse.Fields("SFSE_CODE_STOCK").Value = no_dupliq
            t_sfse.Fields("SFSE_SIGNEE").Value = rex.Fields("SFSE_SIGNEE").Value
            t_sfse.Fields("SFSE_SSVBLOC").Value = rex.Fields("SFSE_SSVBLOC").Value
            t_sfse.Update()
            rex.MoveNext()
        Loop
        rex.Close()
        rex = Nothing

        t_des.Close()
        t_des = Nothing
        t_sfse.Close()
        t_sfse = Nothing
        t_orig.Close()
        t_orig = Nothing
        ' Like DupliquerStockage, this returns the new code. Failures without a message raise DAO
        ' errors back to the caller.
        DupliquerStockageversdegrade = no_dupliq

    End Function


    '--------------------------------------------------------------------------------------------------------------
    Sub StockageSupprimerGroupe(ByVal db As DAO.Database, ByVal racine_table As String, ByVal lCodeStockage As Integer, ByVal bSigne As Boolean, ByVal lTypeDeGroupe As Integer)

        '   UTILITE     : supprime un bloc dans le stockage selon le type du groupe.
        '   RECOIT      : lCodeStockage : identifiant du stockage
        '                 bSigne : true si bloc signé
        '                 lTypeDeGroupe : 0 pour supprimer tous les blocs, ou ident du groupe
        '   RENVOIE     : rien

        '-------------------------------------------------------------------------------------

        Dim GrpSV As New GroupeSV
        Dim reqstock As String, recstock As DAO.Recordset
        Dim ss As String, iok As Boolean

        ' The flag becomes a literal true or false in the SQL, so only rows in one signed state
        ' are looked at.
        If bSigne Then
            ss = "true"
        Else
            ss = "false"
        End If

        ' The rows are read in SFSE_CODE order and parsed one at a time into GrpSV to get their
        ' group type.
        reqstock = "select * from " & racine_table & "_FSE where SFSE_CODE_STOCK = " & lCodeStockage & " and SFSE_SIGNEE = " & ss & " order by sfse_code"
        recstock = db.OpenRecordset(reqstock, DAO.RecordsetTypeEnum.dbOpenDynaset)

        Do While Not recstock.EOF

            GrpSV.SupprimerChamps()
            GrpSV.Buffer = recstock.Fields("SFSE_SSVBLOC").Value

            ' A type of 0 deletes every row in the chosen signed state. Any other value deletes
            ' only the rows whose parsed group type matches.
            If lTypeDeGroupe = 0 Then
                iok = True
            Else
                iok = (GrpSV.TypeDeGroupe = lTypeDeGroupe)
            End If

            If iok Then
                ' After Delete, MoveNext moves past the deleted row, so one pass of the loop
                ' covers every row.
                recstock.Delete()
            End If

            recstock.MoveNext()

        Loop

        recstock.Close()
        recstock = Nothing
    End Sub

End Module
