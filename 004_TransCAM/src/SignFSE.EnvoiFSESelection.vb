' Builds transmission batches from the invoices ticked in the ListeFS grid. The ticked, signed
' rows of stockage_DES are flagged as in progress, then read back in batch-key order and fed one
' by one to the FISISV_ batch functions. Each finished batch is written to ENVOI_LOT, and its
' invoices are stamped with the new batch number. EnvoyerFSESelection alternates between closing
' the open batch and opening a new one whenever the key changes or the per-batch cap inimaxfse is
' reached. It relies on state not declared here (rsfse, ListeFS, codepinFSE, the wait form,
' profile settings in tcecini). FermerRecordsetsEnvoi is the shared cleanup for interrupted runs,
' and under Option Compare Text every string comparison here ignores case.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class SignFSE
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns -1 once every flagged invoice has been placed in a closed batch, and 0 on any cancel
    ''' or failure. Batches committed before a failure are kept, and the PIN dialog is shown once at
    ''' the start.
    ''' </summary>
    Public Function EnvoyerFSESelection() As Short
        ' Nonzero when the current batch's rows carry a previous batch number
        ' (SDES_ANCIEN_NO_LOT); it then sets NB_TRANS on the batch record.
        Dim VTCOLLECTIF As Integer
        ' SDES_TYPE_FACTURE of the batch's first row: 1 selects the invoice header blocks (st2,
        ' st8, st6), and any other value selects the DRE blocks (st10, st11, st7).
        Dim TypeLot As Short
        ' Invoice count announced in the batch header and stored in ENV_NBRE_FSE, capped at
        ' inimaxfse.
        Dim NbFSER As Integer
        ' Number of invoices added to the open batch; also the last used index of tabstk.
        Dim nfse As Short
        ' Buffers that receive the three structures FISISV_RecupStruct returns after a batch is
        ' closed: c1 to c3 for TypeLot 1 and c4 to c6 otherwise. c3 is twice as large because it
        ' holds the batch body saved in ENV_BLOC.
        Dim c1 As VB6.FixedLengthString
        Dim c2 As VB6.FixedLengthString
        Dim c3 As VB6.FixedLengthString
        Dim c4 As VB6.FixedLengthString
        Dim c5 As VB6.FixedLengthString
        Dim c6 As VB6.FixedLengthString
        ' Space-filled templates copied into the buffers before each FISISV_RecupStruct call, so
        ' each call starts from a blank buffer of the size it is given.
        Dim Lecture As String
        Dim Lecture2 As String
        ' Starts at -1 (True), so the PIN check before FISISV_TerminerLot runs only for the first
        ' batch closed.
        Dim DemandeAccord As Short
        Dim TypeEtabProFSE As String
        Dim CodeErreur As String = ""
        Dim ErrContexte As String = ""
        ' vtraces holds the key of the open batch and xvt the key of the current row. The key is
        ' SDES_REGROUP_LOT followed by SDES_ANCIEN_NO_LOT, upper-cased, so rows with the same
        ' grouping but different previous batch numbers go to different batches.
        Dim CodeRegroupLot, Codegroupe1, RegroupLot, Utilsiret, strsql, strsqlin As String
        Dim Rs, Rs2, Rslot, rsenv, rsslot, rsli As DAO.Recordset
        Dim CodeDRE As String
        ' Default workspace. When the TRANSACTIONS/Envoyerfseselection profile value is 1 (its
        ' default), the stockage_DES updates of each batch run inside one of its transactions.
        Dim ws As DAO.Workspace = DAODBEngine_definst.Workspaces(0)
        Dim DateActe As Date, DateAuj As Date
        Dim NoLot As Integer
        ' SDES_CODE values of the invoices in the open batch, stored from index 1 to nfse. It is
        ' sized inimaxfse + 1 because a batch is closed as soon as nfse reaches inimaxfse.
        Dim tabstk() As Integer
        Dim rtn As Integer
        ' Used only in health-centre mode, to add a type 15 group to the batch.
        Dim Grp As GroupeSV
        Dim st2 As InterfaceSSV.SSVBloc, st3 As InterfaceSSV.SSVBloc, st4 As InterfaceSSV.SSVBloc, st6 As InterfaceSSV.SSVBloc, st7 As InterfaceSSV.SSVBloc
        Dim st8 As InterfaceSSV.SSVBloc, st9 As InterfaceSSV.SSVBloc, st10 As InterfaceSSV.SSVBloc, st11 As InterfaceSSV.SSVBloc, st12 As InterfaceSSV.SSVBloc
        Dim bloc As String, vtraces As String, xvt As String, Saisie As String
        Dim RSIdent As String, TypeDeFluxAJouer As String
        Dim LGBlocEtablissement As Short
        Dim identP As String, IdentPraticien As String, Iomidjc As String
        Dim lRecordAffected As Integer
        Dim Lg2 As Integer
        ' Counter written into ErrContexte so a failure log names which stockage_DES row was being
        ' updated.
        Dim bb12 As Integer
        Dim retour As Integer
        ' Set only when the loop ends normally; the Finally block then leaves the recordsets open,
        ' and the success path closes them itself.
        Dim LotsTermines As Boolean = False
        rsenv = Nothing
        rsslot = Nothing
        RSIdent = ""
        bloc = ""
        ReDim tabstk(inimaxfse + 1)
        c1 = New VB6.FixedLengthString(64000)
        c2 = New VB6.FixedLengthString(64000)
        c3 = New VB6.FixedLengthString(128000)
        c4 = New VB6.FixedLengthString(64000)
        c5 = New VB6.FixedLengthString(64000)
        c6 = New VB6.FixedLengthString(64000)
        Lecture = New String(" "c, 64000)
        Lecture2 = New String(" "c, 128000)
        CodeDRE = ""
        CodeRegroupLot = ""
        Utilsiret = ""
        Codegroupe1 = ""
        RegroupLot = ""
        vtraces = ""
        xvt = ""
        TypeDeFluxAJouer = ""
        Grp = New GroupeSV
        TypeEtabProFSE = ""
        identP = ""
        IdentPraticien = ""
        Iomidjc = ""
        DemandeAccord = -1
        ' The caller's query timeout is kept here and put back before returning, because it is
        ' raised to 600 seconds for the long queries below.
        lRecordAffected = accesbd32.bdd.QueryTimeout
        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Début Envoyerfseselection")
        End If
        accesbd32.bdd.QueryTimeout = 600
        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Envoyerfseselection : apres set querytimeout")
        End If
        ' Flags left set by an earlier run that did not finish are cleared first, so only the rows
        ' ticked now are picked up by the batch query.
        Rs = bdd.OpenRecordset("select SDES_TRANS_EN_COURS from stockage_DES where SDES_TRANS_EN_COURS = true", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbSeeChanges)
        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Envoyerfseselection : apres selection trans en cours")
        End If
        ErrContexte = "AVANT UPDATE TRANS EN COURS"
        If Rs.RecordCount > 0 Then
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : avant update trans en cours")
            End If
            Do While Not Rs.EOF
                Rs.Edit()
                Rs.Fields("SDES_TRANS_EN_COURS").Value = False
                Rs.Update()
                Rs.MoveNext()
            Loop
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : apres update trans en cours")
            End If
            ' Lets the database engine finish its pending work so the cleared flags are seen by
            ' the queries that follow.
            DAODBEngine_definst.Idle()
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : apres idle")
            End If
        End If
        Rs.Close()
        Rs = Nothing
        Try
            ErrContexte = "AVANT CODE PIN 2"
            ' The dialog sets codepinFSE. A vbNullChar value means no code was given, and the
            ' function returns 0 before anything has been flagged.
            fcodepinFSE.ShowDialog()
            fcodepinFSE = Nothing
            If codepinFSE = vbNullChar Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                EnvoyerFSESelection = 0
                accesbd32.bdd.QueryTimeout = lRecordAffected
                Exit Function
            End If
            ErrContexte = "APRES CODE PIN AVANT FORMATTENTE"
            Formattente.Show()
            Formattente.Labattente.Text = "TransCAM .... Préparation des factures ...."
            ' Pumps pending window messages so the wait form is painted before the long work
            ' starts.
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : fin demande du code pin")
            End If
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            rsfse.MoveFirst()
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : préparation des fse sélectionnées")
            End If
            ErrContexte = "APRES MOVEFIRST AVANT EFFACEMENT TRANS EN COURS SUR FORM"
            ' Flags each ticked grid row (column 7 equal to "Oui") whose invoice is signed and of
            ' type E, I, S or G; other ticked rows are left out of the run. Column 0 holds the
            ' SDES_CODE that is located in rsfse with FindFirst, and rsfse is moved back to its
            ' first record after each row.
            For ii As Short = 0 To ListeFS.Rows.Count - 1
                If ListeFS.Rows(ii).Cells(7).Value = "Oui" Then
                    rsfse.FindFirst("SDES_CODE=" & Val(ListeFS.Rows(ii).Cells(0).Value))
                    If rsfse.Fields("SDES_FSE_SIGNEE").Value <> 0 And (rsfse.Fields("SDES_TYPE_FSE").Value = "E" Or rsfse.Fields("SDES_TYPE_FSE").Value = "I" Or rsfse.Fields("SDES_TYPE_FSE").Value = "S" Or rsfse.Fields("SDES_TYPE_FSE").Value = "G") Then
                        rsfse.Edit()
                        rsfse.Fields("SDES_TRANS_EN_COURS").Value = True
                        rsfse.Update()
                    End If
                    rsfse.MoveFirst()
                End If
            Next
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : fin préparation des fse sélectionnées")
            End If
            ' Block templates for the batch headers, each with its block type and field count.
            ' ReDim Fields(n) creates indices 0 to n, one slot more than FieldsCount.
            st2.Type = 7
            st2.FieldsCount = 2
            ReDim st2.Fields(2)
            st8.Type = 8
            st8.FieldsCount = 14
            ReDim st8.Fields(14)
            st6.Type = 6
            st6.FieldsCount = 1
            ReDim st6.Fields(1)
            st10.Type = 87
            st10.FieldsCount = 2
            ReDim st10.Fields(2)
            st11.Type = 88
            st11.FieldsCount = 11
            ReDim st11.Fields(11)
            st7.Type = 86
            st7.FieldsCount = 1
            ReDim st7.Fields(1)
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : selection envoi lot")
            End If
            ' Opened append-only: the function only adds batch records to ENVOI_LOT.
            Rslot = base_envoi.OpenRecordset("select * from ENVOI_LOT", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : fin selection envoi lot selection stockage")
            End If
            ErrContexte = "APRES RSLOT AVANT RSFSENV"
            ' Reads the flagged, signed invoices not yet in a batch (SDES_NO_LOT = 0) together
            ' with their stored blocks. The ORDER BY keeps rows of the same batch key together,
            ' which the loop relies on to find where a batch ends. The LEFT JOIN returns one row
            ' per stockage_FSE copy of an invoice, which is handled after MoveNext below.
            strsql = "SELECT DISTINCTROW * FROM stockage_DES LEFT JOIN stockage_FSE ON stockage_DES.SDES_CODE = stockage_FSE.SFSE_CODE_STOCK " & _
                "Where (((stockage_DES.SDES_NO_LOT) = 0) And ((stockage_DES.SDES_TRANS_EN_COURS) = Yes) And ((stockage_FSE.SFSE_SIGNEE) = Yes)) ORDER BY stockage_DES.SDES_REGROUP_LOT, SDES_ANCIEN_NO_LOT, stockage_DES.SDES_CODE;"
            Rs2 = bdd.OpenRecordset(strsql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : fin selection stockage")
            End If
            Codegroupe1 = ""
            TypeDeFluxAJouer = ""
            vtraces = ""
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : demande du code pin")
            End If
        Catch ex As Exception
            ' Any failure during preparation goes to FinEnvoi, which closes whatever recordsets
            ' are open and returns 0.
            GoTo FinEnvoi
        End Try
        Try
            If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                Log("Envoyerfseselection : début boucle fabrication lots")
            End If
            ' Each pass first closes the open batch if this row, or the end of data, ends it. It
            ' then opens a new batch if needed and adds the current row. Example with inimaxfse =
            ' 2 and keys A, A, A, B: rows 1 and 2 form batch one; row 3 closes it and opens batch
            ' two; row 4 closes batch two on the key change and opens batch three; the end of data
            ' closes batch three.
            Do While True
                ErrContexte = "APRES BOUCLE DO AVANT TEST EOF"
                If Not Rs2.EOF Then
                    RegroupLot = UCase(Rs2.Fields("SDES_REGROUP_LOT").Value)
                    xvt = UCase(Rs2.Fields("SDES_REGROUP_LOT").Value & NullDonneVide(Rs2.Fields("SDES_ANCIEN_NO_LOT")))
                Else
                    RegroupLot = ""
                    xvt = ""
                End If
                ErrContexte = "APRES TEST EOF AVANT TEST CHGT LOT"
                ' A batch is closed only when one is open (vtraces not empty) and one of three
                ' things holds: the data is exhausted, the row's key differs from the open batch's
                ' key, or the batch already holds inimaxfse invoices.
                If (Rs2.EOF And Len(vtraces) > 0) Or (Not Rs2.EOF And Len(vtraces) > 0 And (vtraces <> xvt Or nfse >= inimaxfse)) Then
                    ' When pasdelecteur is nonzero, the PIN passed to FISISV_TerminerLot is set to
                    ' vbNullChar. Otherwise a vbNullChar PIN ends the run, but only on the first
                    ' batch close, because DemandeAccord is then cleared.
                    If pasdelecteur <> 0 Then
                        codepinFSE = vbNullChar
                    Else
                        If DemandeAccord Then
                            If codepinFSE = vbNullChar Then
                                Formattente.Hide()
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            DemandeAccord = False
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    ErrContexte = "APRES 3 DOEVENTS AVANT TERMINERLOT"
                    If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                        Log("Envoyerfseselection : appel terminer lot")
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' Closes the batch built by the FISISV_CompleterLot calls, then waits
                    ' tempsattentelongapreslecteur seconds. A return of 1024 is logged and the
                    ' call is retried once; 36871 is reported to the user as a wrong SIRET in the
                    ' options.
                    rtn = FISISV_TerminerLot(G_resCPS, G_resVitale, codepinFSE)
                    System.Threading.Thread.Sleep(tempsattentelongapreslecteur * 1000)
                    If rtn = 1024 Then
                        Log("Erreur 1024 sur FISISV_TerminerLot")
                        rtn = FISISV_TerminerLot(G_resCPS, G_resVitale, codepinFSE)
                    End If
                    If rtn = 36871 Then
                        If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                        End If
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Formattente.Hide()
                        MsgBox("Le numéro SIRET défini dans vos options de transmission est erroné." & vbCrLf & "Vos factures n'ont pas pu être préparées." & vbCrLf & vbCrLf & "Vérifiez votre configuration (Dans le menu Paramètres/Transmission/Options...) et recommencez la préparation des factures.", MsgBoxStyle.Exclamation, "TransCAM")
                        EnvoyerFSESelection = 0
                        Exit Function
                    End If
                    ' Any other code that TrapSSVError treats as an error ends the run with 0; the
                    ' batch record has not been created yet at this point.
                    If TrapSSVError(rtn, -1, "") <> 0 Then
                        Log("Erreur rencontrée pendant terminer lot : " & rtn)
                        If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                        End If
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Formattente.Hide()
                        EnvoyerFSESelection = 0
                        Exit Function
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
                        Log("Envoyerfseselection : fin appel terminer lot")
                    End If
                    If TrapSSVError(rtn, -1, "") = 0 Then
                    Else
                        EnvoyerFSESelection = 0
                        If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                        End If
                        Formattente.Hide()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Function
                    End If
                    Try
                        ErrContexte = "APRES TERMINERLOT AVANT ADDNEW"
                        ' The new ENVOI_LOT record's ENV_CODE is read right after AddNew and kept
                        ' as NoLot, the batch number written into each stockage_DES row of this
                        ' batch.
                        Rslot.AddNew()
                        Rslot.Fields("ENV_ETAT").Value = 0
                        NoLot = Rslot.Fields("ENV_CODE").Value
                        If TypeLot = 1 Then
                            ErrContexte = "APRES ITYPELOT=1 AVANT RECUPSTRUCT"
                            ' The three structures are fetched by index 0, 1 and 2, and each fetch
                            ' must return its expected code (10, 13, then 11). Any other code is
                            ' passed to TrapSSVError and the run ends with 0.
                            c1.Value = Lecture
                            rtn = FISISV_RecupStruct(0, c1.Value, 64000)
                            If rtn <> 10 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                rtn = TrapSSVError(rtn, -1, "")
                                Log("Erreur sur recup structure 10 : " & rtn)
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    ws.Rollback()
                                End If
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            c2.Value = Lecture
                            rtn = FISISV_RecupStruct(1, c2.Value, 64000)
                            If rtn <> 13 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Log("Erreur sur recup structure 13 : " & rtn)
                                rtn = TrapSSVError(rtn, -1, "")
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    ws.Rollback()
                                End If
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            c3.Value = Lecture2
                            rtn = FISISV_RecupStruct(2, c3.Value, 128000)
                            If rtn <> 11 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Log("Erreur sur recup structure 11 : " & rtn)
                                rtn = TrapSSVError(rtn, -1, "")
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    ws.Rollback()
                                End If
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            Lg2 = Len(Trim(c3.Value))
                            ' st9 is the parsed structure 1 and st4 the parsed structure 0. The
                            ' emitter type and practitioner name are taken from the st8 header
                            ' already sent for this batch.
                            st9 = InterfaceSSV.SSVBuffer2Bloc(c2.Value)
                            st4 = InterfaceSSV.SSVBuffer2Bloc(c1.Value)
                            Rslot.Fields("ENV_REGROUP_FIC").Value = UCase(st4.Fields(0))
                            Rslot.Fields("ENV_IDENT_LOT").Value = Trim$(c2.Value)
                            Rslot.Fields("ENV_TYPE_EMETTEUR").Value = st8.Fields(5)
                            Rslot.Fields("ENV_NO_EMETTEUR").Value = Utilsiret
                            Rslot.Fields("ENV_BLOC").Value = Trim$(c3.Value)
                            Rslot.Fields("ENV_ETAT").Value = 1
                            Rslot.Fields("ENV_NBRE_FSE").Value = NbFSER
                            Rslot.Fields("ENV_NOM_PRAT").Value = st8.Fields(3)
                            Rslot.Fields("ENV_ARL_TYPE_EMET").Value = Val(st9.Fields(1))
                            Rslot.Fields("ENV_ARL_EMETTEUR").Value = st9.Fields(2)
                            Rslot.Fields("ENV_ARL_NO_LOT").Value = Val(st9.Fields(4))
                            Rslot.Fields("ENV_ARL_NO_LOT_DRE").Value = ""
                            Rslot.Fields("ENV_CENTREINFO").Value = RSIdent
                            Rslot.Fields("ENV_DATE_LOT").Value = Today
                            Rslot.Fields("ENV_SYNTAXE").Value = st9.Fields(0)
                            Rslot.Fields("ENV_DESTINATAIRE").Value = st9.Fields(3)
                            Rslot.Fields("ENV_TYPE_FLUX").Value = st9.Fields(5)
                            ' A flow type stored on the invoice, T or D, overrides the one
                            ' returned in st9.
                            If TypeDeFluxAJouer = "T" Or TypeDeFluxAJouer = "D" Then
                                Rslot.Fields("ENV_TYPE_FLUX").Value = TypeDeFluxAJouer
                            Else
                                Rslot.Fields("ENV_TYPE_FLUX").Value = st9.Fields(5)
                            End If
                            Rslot.Fields("ENV_VER_CDC").Value = st9.Fields(6)
                            Rslot.Fields("ENV_TYPE_FACTURE").Value = 1
                            If moderemplacement = 1 Then
                                Rslot.Fields("ENV_REMPLACEMENT").Value = True
                            Else
                                Rslot.Fields("ENV_REMPLACEMENT").Value = False
                            End If
                            Rslot.Fields("ENV_PREFIXE_SUJET").Value = st9.Fields(6)
                        Else
                            ErrContexte = "APRES ITYPELOT ELSE AVANT RECUPSTRUCT"
                            ' DRE batches expect codes 90, 93 and 91 from the same three fetches.
                            c4.Value = Lecture
                            rtn = FISISV_RecupStruct(0, c4.Value, 64000)
                            If rtn <> 90 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                rtn = TrapSSVError(rtn, -1, "")
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    ws.Rollback()
                                End If
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            c5.Value = Lecture
                            rtn = FISISV_RecupStruct(1, c5.Value, 64000)
                            If rtn <> 93 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                rtn = TrapSSVError(rtn, -1, "")
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            c6.Value = Lecture
                            rtn = FISISV_RecupStruct(2, c6.Value, 64000)
                            If rtn <> 91 Then
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                rtn = TrapSSVError(rtn, -1, "")
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    ws.Rollback()
                                End If
                                Formattente.Hide()
                                EnvoyerFSESelection = 0
                                Exit Function
                            End If
                            ' st12 (structure 1) supplies the addressing fields, and the batch
                            ' body fetched into c6 is stored in ENV_BLOC.
                            st12 = InterfaceSSV.SSVBuffer2Bloc(c5.Value)
                            st3 = InterfaceSSV.SSVBuffer2Bloc(c4.Value)
                            Rslot.Fields("ENV_REGROUP_FIC").Value = UCase(st3.Fields(0))
                            Rslot.Fields("ENV_IDENT_LOT").Value = Trim$(c5.Value)
                            Rslot.Fields("ENV_TYPE_EMETTEUR").Value = st11.Fields(5)
                            Rslot.Fields("ENV_NO_EMETTEUR").Value = Utilsiret
                            Rslot.Fields("ENV_BLOC").Value = Trim(c6.Value)
                            Rslot.Fields("ENV_ETAT").Value = 1
                            Rslot.Fields("ENV_NBRE_FSE").Value = NbFSER
                            Rslot.Fields("ENV_NOM_PRAT").Value = st11.Fields(3)
                            Rslot.Fields("ENV_ARL_TYPE_EMET").Value = 0
                            Rslot.Fields("ENV_ARL_EMETTEUR").Value = st12.Fields(0)
                            Rslot.Fields("ENV_ARL_NO_LOT").Value = 0
                            Rslot.Fields("ENV_ARL_NO_LOT_DRE").Value = st12.Fields(2)
                            Rslot.Fields("ENV_VER_CDC").Value = st12.Fields(6)
                            If TypeDeFluxAJouer = "T" Or TypeDeFluxAJouer = "D" Then
                                Rslot.Fields("ENV_TYPE_FLUX").Value = TypeDeFluxAJouer
                            Else
                                Rslot.Fields("ENV_TYPE_FLUX").Value = st12.Fields(5)
                            End If
                            Rslot.Fields("ENV_DATE_LOT").Value = Today
                            Rslot.Fields("ENV_CENTREINFO").Value = RSIdent
                            Rslot.Fields("ENV_DRE_ORG_COMP").Value = st12.Fields(1)
                            ' Characters 5 and 6 of st12 field 3 choose the destination format.
                            ' Example for a field 3 of "DRE.IP.001.9": the code is "IP",
                            ' characters 8 to 10 give "001", and ENV_ARL_NO_DEST becomes
                            ' "IP001000000000". For other codes it is st12 field 1, then
                            ' characters 16 to 18 of field 3, then "0".
                            CodeRegroupLot = Mid(st12.Fields(3), 5, 2)
                            Select Case CodeRegroupLot
                                Case "IP", "NR", "SA"
                                    Rslot.Fields("ENV_ARL_NO_DEST").Value = CodeRegroupLot & Mid(st12.Fields(3), 8, 3) & "000000000"
                                Case Else
                                    Rslot.Fields("ENV_ARL_NO_DEST").Value = st12.Fields(1) & Mid(st12.Fields(3), 16, 3) & "0"
                            End Select
                            ' In test mode with centre "349", the address is rewritten to
                            ' "DRE.<code>.001.9" for IP, NR, SA, MA, SP and OR, and to
                            ' "DRE.9999999999.001.9" for any other code. The domain becomes
                            ' "cnda." plus domainedefaut. ENV_ARL_NO_DEST was computed before this
                            ' and keeps the returned address.
                            If (RSStest And RSScentretest = "349") Then
                                CodeRegroupLot = Mid(st12.Fields(3), 5, 2)
                                Select Case CodeRegroupLot
                                    Case "IP"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case "NR"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case "SA"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case "MA"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case "SP"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case "OR"
                                        st12.Fields(3) = "DRE." & CodeRegroupLot & ".001.9"
                                    Case Else
                                        st12.Fields(3) = "DRE.9999999999.001.9"
                                End Select
                                st12.Fields(4) = "cnda." & domainedefaut
                            End If
                            ' Debug option that lets the address and domain be typed in. An empty
                            ' answer, including Cancel, keeps the default shown.
                            If GetPrivateProfileint("FORCAGE_DEBUG", "forcage_dest", 0, tcecini) Then
                                Saisie = InputBox("FORCAGE : entrez ENV_DRE_ADRESSE" & vbCrLf & "[Défaut : " & st12.Fields(3) & "]")
                                If Len(Saisie) Then
                                    st12.Fields(3) = Saisie
                                End If
                                Saisie = InputBox("FORCAGE : entrez ENV_DRE_DOMAINE" & vbCrLf & "[Défaut : " & st12.Fields(4) & "]")
                                If Len(Saisie) Then
                                    st12.Fields(4) = Saisie
                                End If
                            End If
                            Rslot.Fields("ENV_DRE_ADRESSE").Value = st12.Fields(3)
                            Rslot.Fields("ENV_DRE_DOMAINE").Value = st12.Fields(4)
                            Rslot.Fields("ENV_TYPE_FACTURE").Value = 2
                            If moderemplacement = 1 Then
                                Rslot.Fields("ENV_REMPLACEMENT").Value = True
                            Else
                                Rslot.Fields("ENV_REMPLACEMENT").Value = False
                            End If
                            Rslot.Fields("ENV_PREFIXE_SUJET").Value = st12.Fields(6)
                        End If
                        ErrContexte = "AVANT NBTRANSVALUE"
                        ' NB_TRANS is set to 1 only for batches whose rows carry a previous batch
                        ' number.
                        If VTCOLLECTIF <> 0 Then
                            Rslot.Fields("NB_TRANS").Value = 1
                        End If
                        ErrContexte = "APRES NBTRANSVALUE AVANT UPDATE"
                        Rslot.Update()
                        ErrContexte = "APRES UPDATE AVANT RECHERCHE FSE A METTRE EN COURS"
                    Catch ex3 As Exception
                        Log("Envoyerfseselection : erreur lors de l'enregistrement du lot ")
                        ' A failure while writing the batch record goes to FinErreurLot. The
                        ' Finally block closes the recordsets on the way out, and
                        ' FermerRecordsetsEnvoi cancels the pending AddNew.
                        GoTo FinErreurLot
                    End Try
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ErrContexte = "APRES UPDATE AVANT BEGINTRANS FSE A METTRE EN COURS"
                    ' When the profile setting is 1, the stockage_DES updates of this batch run in
                    ' one transaction and are committed or rolled back together.
                    If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                        ws.BeginTrans()
                    End If
                    ' Builds the IN list from tabstk(1..nfse), which always holds at least one
                    ' code here because a batch is opened only just before its first row is added.
                    ' Example: codes 12, 15 and 20 give "in(12,15,20)".
                    strsqlin = "select * from stockage_des where sdes_code in("
                    For idx As Short = 1 To nfse
                        strsqlin = strsqlin & IIf(idx = 1, tabstk(idx), "," & tabstk(idx))
                    Next
                    strsqlin = strsqlin & ")"
                    ErrContexte = "APRES BEGINTRANS AVANT OPENRECORDSET FSE A METTRE EN COURS"
                    Dim rsfsex As DAO.Recordset
                    rsfsex = bdd.OpenRecordset(strsqlin, DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbSeeChanges)
                    ErrContexte = "APRES  OPENRECORDSET AVANT BOUCLE FSE A METTRE EN COURS"
                    bb12 = 0
                    ' Each invoice of the batch gets the batch number and moves from in progress
                    ' to requested. Clearing SDES_TRANS_EN_COURS also drops it from the COMBIEN
                    ' count taken when the next batch with the same key is opened.
                    Do While Not rsfsex.EOF
                        bb12 = bb12 + 1
                        ErrContexte = "DANS BOUCLE FSE A METTRE EN COURS AU NUMERO " & bb12
                        rsfsex.Edit()
                        rsfsex.Fields("SDES_NO_LOT").Value = NoLot
                        rsfsex.Fields("SDES_TRANS_EN_COURS").Value = False
                        rsfsex.Fields("SDES_TRANS_DEMANDEE").Value = True
                        rsfsex.Fields("SDES_DATE_DEMANDE").Value = Today & " " & TimeOfDay
                        rsfsex.Update()
                        rsfsex.MoveNext()
                    Loop
                    ErrContexte = "APRES BOUCLE FSE A METTRE EN COURS AVANT CLOSE"
                    rsfsex.Close()
                    rsfsex = Nothing
                    ErrContexte = "APRES  CLOSE FSE A METTRE EN COURS AVANT COMMITTRANS"
                    ' tabstk is cleared before the next batch starts filling it.
                    ReDim tabstk(inimaxfse + 1)
                    If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                        ws.CommitTrans(1)
                    End If
                    ErrContexte = "APRES COMMITTRANS FSE EN COURS AVANT IDLE"
                    Formattente.Labattente.Text = "TransCAM .. Préparation du lot .." & NoLot & " terminée"
                    DAODBEngine_definst.Idle()
                    System.Threading.Thread.Sleep(tempsattentelongapreslecteur / 2)
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                ' The loop ends normally when the data is exhausted (the last batch was closed
                ' just above) or when rsfse is at BOF. This is the only way to reach the -1
                ' return.
                If Rs2.EOF Or rsfse.BOF Then
                    LotsTermines = True
                    Exit Do
                End If
                ' Opens a new batch on the first row, on a key change, or after the previous batch
                ' was closed for reaching inimaxfse.
                If vtraces <> xvt Or nfse >= inimaxfse Then
                    ' Invoices without SDES_TYPE_FACTURE cannot be batched; the user is told, and
                    ' the run ends through FinErreurLot.
                    If IsDBNull(Rs2.Fields("SDES_TYPE_FACTURE").Value) Then
                        MsgBox("Erreur dans la préparation : la facture numéro " & Rs2.Fields("SDES_CODE").Value & " a été créée avec une version 1.3.xx de TransCAM (Cahier des Charges SESAM-Vitale 1.31) et ne peut pas être mise en lots. " & "Vous devez annuler cette facture et la traiter manuellement avant de refaire une préparation des factures.", MsgBoxStyle.Critical, "TransCAM")
                        GoTo FinErreurLot
                    End If
                    TypeLot = CShort(Rs2.Fields("SDES_TYPE_FACTURE").Value)
                    ErrContexte = "APRES NOUVEAU LOT AVANT NBRFSE=0"
                    nfse = 0
                    Codegroupe1 = UCase(Rs2.Fields("SDES_REGROUP_LOT").Value)
                    TypeDeFluxAJouer = NullDonneVide(Rs2.Fields("SDES_TYPE_FLUX"))
                    vtraces = UCase(Rs2.Fields("SDES_REGROUP_LOT").Value & NullDonneVide(Rs2.Fields("SDES_ANCIEN_NO_LOT")))
                    VTCOLLECTIF = CInt(NullDonneZero(Rs2.Fields("SDES_ANCIEN_NO_LOT")))
                    RSIdent = NullDonneVide(Rs2.Fields("SDES_CENTREINFO"))
                    ' Counts the flagged invoices sharing this batch key, to announce the batch
                    ' size. Rows whose previous batch number is null or 0 are counted together,
                    ' matching how NullDonneZero treats them in the key.
                    If NullDonneZero(Rs2.Fields("SDES_ANCIEN_NO_LOT")) = 0 Then
                        rsli = bdd.OpenRecordset("SELECT stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT, Count(stockage_DES.SDES_CODE) AS COMBIEN From stockage_DES " &
                                                  "GROUP BY stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT " &
                                                  "HAVING (((stockage_DES.SDES_REGROUP_LOT)='" & Replace(Codegroupe1, "'", "''") & "') AND ((stockage_DES.SDES_TRANS_EN_COURS)=True) AND (stockage_des.SDES_ANCIEN_NO_LOT IS NULL OR stockage_des.SDES_ANCIEN_NO_LOT = 0))", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    Else
                        rsli = bdd.OpenRecordset("SELECT stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT, Count(stockage_DES.SDES_CODE) AS COMBIEN From stockage_DES " &
                                                  "GROUP BY stockage_DES.SDES_REGROUP_LOT, stockage_DES.SDES_TRANS_EN_COURS, stockage_DES.SDES_ANCIEN_NO_LOT " &
                                                  "HAVING (((stockage_DES.SDES_REGROUP_LOT)='" & Replace(Codegroupe1, "'", "''") & "') AND ((stockage_DES.SDES_TRANS_EN_COURS)=True) AND stockage_des.SDES_ANCIEN_NO_LOT = " & NullDonneZero(Rs2.Fields("SDES_ANCIEN_NO_LOT")) & ")", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    End If
                    ' The count is capped at inimaxfse. Example with 250 flagged invoices of one
                    ' key and inimaxfse = 100: the first batch announces 100. Once it is committed
                    ' its rows are no longer flagged, so the second batch counts 150 and announces
                    ' 100, and the third counts and announces 50.
                    NbFSER = rsli.Fields("COMBIEN").Value
                    If NbFSER >= inimaxfse Then
                        NbFSER = inimaxfse
                    End If
                    rsli.Close()
                    rsli = Nothing
                    ErrContexte = "APRES CLOSE YENACOMBIEN AVANT COMMENCERLOT"
                    ' Starts a new batch in the FISISV_ library. The header blocks below are then
                    ' added with FISISV_CompleterLot before any invoice.
                    rtn = FISISV_CommencerLot()
                    ' In health-centre mode the practitioner must be of type TE with a non-empty
                    ' identP. A type 15 group of identP, IdentPraticien and Iomidjc is then added
                    ' first. Otherwise the user is told to complete the transmission settings and
                    ' the run ends with 0.
                    If modecentredesante Then
                        If RecupererTypePraticien(NullDonneVide(Rs2.Fields("SDES_IDENT_PS")) & NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_PS")), TypeEtabProFSE, identP, IdentPraticien, Iomidjc) = "TE" Then
                            If Len(identP) > 0 Then
                                Grp.SupprimerChamps()
                                Grp.TypeDeGroupe = 15
                                Grp.AjouterChamp(identP)
                                Grp.AjouterChamp(IdentPraticien)
                                Grp.AjouterChamp(Iomidjc)
                                rtn = FISISV_CompleterLot(Grp.Buffer, CInt(Grp.Taillebuffer))
                                If TrapSSVError(rtn, -1, "") <> 0 Then
                                    EnvoyerFSESelection = 0
                                    If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                    End If
                                    Formattente.Hide()
                                    Me.Cursor = System.Windows.Forms.Cursors.Default
                                    Exit Function
                                End If
                                System.Threading.Thread.Sleep(tempsattentelongapreslecteur / 2)
                            Else
                                EnvoyerFSESelection = 0
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                End If
                                Formattente.Hide()
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                MsgBox("La catégorie d'Etablissement ou de Centre de Soins de ce praticien n'est pas définie." & vbCrLf & "Vous devez définir cette information dans la fenêtre 'Paramètres de transmission'.", MsgBoxStyle.Exclamation, "TransCAM")
                                Exit Function
                            End If
                        Else
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            MsgBox("Votre type de Professionnel de Santé n'est pas 'Etablissement ou Centre de Soins'." & vbCrLf & "Vous devez définir cette information dans la fenêtre 'Paramètres de transmission'.", MsgBoxStyle.Exclamation, "TransCAM")
                            Exit Function
                        End If
                    End If
                    If TypeLot = 1 Then
                        ErrContexte = "APRES ITYPELOT=1 AVANT CREATION BLOCS"
                        ' In replacement mode, the sender block uses the replacing practitioner
                        ' and the header uses the replaced one, including field 0 of
                        ' situcps(situec). Otherwise both come from the invoice.
                        If moderemplacement <> 0 Then
                            st2.Fields(0) = identremplacant
                            st2.Fields(1) = cleidentremplacant
                        Else
                            st2.Fields(0) = NullDonneVide(Rs2.Fields("SDES_IDENT_PS"))
                            st2.Fields(1) = NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_PS"))
                        End If
                        st8.Fields(0) = "TRNW3C020209"
                        If moderemplacement <> 0 Then
                            st8.Fields(1) = identremplace
                            st8.Fields(2) = cleidentremplace
                            st8.Fields(3) = nomremplace
                            st8.Fields(4) = situcps(situec).Fields(0)
                        Else
                            st8.Fields(1) = NullDonneVide(Rs2.Fields("SDES_IDENT_PS"))
                            st8.Fields(2) = NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_PS"))
                            ' The situation number is sent as a single character; a null or 0
                            ' value becomes Chr(1).
                            If NullDonneZero(Rs2.Fields("SDES_NO_SITU")) = 0 Then
                                st8.Fields(4) = Chr(1)
                            Else
                                st8.Fields(4) = Chr(Rs2.Fields("SDES_NO_SITU").Value)
                            End If
                            ' The practitioner name in the header is the company name when one is
                            ' stored, else SDES_NOM_PRAT.
                            If Len(Trim(NullDonneVide(Rs2.Fields("SDES_RAISON_SOCIALE")))) = 0 Then
                                st8.Fields(3) = Rs2.Fields("SDES_NOM_PRAT").Value
                            Else
                                st8.Fields(3) = Rs2.Fields("SDES_RAISON_SOCIALE").Value
                            End If
                        End If
                        If moderemplacement = 1 Then
                            st8.Fields(5) = RecupererTypePraticien(Rs2.Fields("SDES_NO_EMETTEUR").Value, TypeEtabProFSE, identP, IdentPraticien, Iomidjc)
                        Else
                            st8.Fields(5) = RecupererTypePraticien(st8.Fields(1) & st8.Fields(2), TypeEtabProFSE, identP, IdentPraticien, Iomidjc)
                        End If
                        ' When the practitioner type is "SI", field 6 and the emitter number later
                        ' saved in ENV_NO_EMETTEUR take TypeEtabProFSE as it stands after
                        ' RecupererTypePraticien. Otherwise both come from SDES_NO_EMETTEUR, with
                        ' field 6 prefixed by five zeros.
                        If st8.Fields(5) = "SI" Then
                            st8.Fields(6) = TypeEtabProFSE
                            Utilsiret = TypeEtabProFSE
                        Else
                            st8.Fields(6) = "00000" & NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR"))
                            Utilsiret = NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR"))
                        End If
                        ' Batch date as yyyymmdd followed by "0000".
                        st8.Fields(7) = VB6.Format(Today, "yyyymmdd") & "0000"
                        st8.Fields(8) = "7"
                        ' The batch number comes from RecupNoLot, keyed by the first eight
                        ' characters of the emitter number in replacement mode or by the
                        ' practitioner identifier otherwise. A result of 0 means no number was
                        ' obtained and ends the run.
                        If moderemplacement = 1 Then
                            If Len(NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR"))) >= 8 Then
                                LGBlocEtablissement = RecupNoLot(Mid(Rs2.Fields("SDES_NO_EMETTEUR").Value, 1, 8), rsslot)
                            Else
                                LGBlocEtablissement = RecupNoLot(NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR")), rsslot)
                            End If
                        Else
                            LGBlocEtablissement = RecupNoLot(NullDonneVide(Rs2.Fields("SDES_IDENT_PS")), rsslot)
                        End If
                        If LGBlocEtablissement = 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            MsgBox("Erreur de récupération du numéro de lot : contactez le support technique TransCAM", MsgBoxStyle.Exclamation, "TransCAM")
                            Exit Function
                        End If
                        st8.Fields(9) = LGBlocEtablissement
                        st8.Fields(10) = NbFSER
                        st8.Fields(11) = Trim(NullDonneVide(Rs2.Fields("SDES_TYPE_IDENT_STRUCTURE")))
                        st8.Fields(12) = Trim(NullDonneVide(Rs2.Fields("SDES_IDENT_STRUCTURE")))
                        st8.Fields(13) = Trim(NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_STRUCTURE")))
                        ' Without a structure identifier, the header falls back to type "9", the
                        ' practitioner identifier prefixed with six zeros, and the practitioner
                        ' key.
                        If st8.Fields(12) = "" Then
                            st8.Fields(11) = "9"
                            st8.Fields(12) = "000000" & st8.Fields(1)
                            st8.Fields(13) = st8.Fields(2)
                        End If
                        ' An invoice dated after today cannot go into a batch dated today. Only
                        ' when encoursagrement is nonzero may the user accept it with OK;
                        ' otherwise the run ends with 0.
                        DateActe = VB6.Format(Rs2.Fields("SDES_DATFSE").Value, "dd/mm/yyyy")
                        DateAuj = Today
                        If DateActe > DateAuj Then
                            Dim reponse As MsgBoxResult
                            Dim RepNon As Boolean = True
                            If encoursagrement <> 0 Then
                                reponse = MsgBox("Attention la facture numéro " & Rs2.Fields("SDES_CODE").Value & " a une  date supérieure à la date du lot !", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "TransCAM")
                                If reponse = MsgBoxResult.Ok Then
                                    RepNon = False
                                End If
                            End If
                            If RepNon Then
                                EnvoyerFSESelection = 0
                                If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                                End If
                                Formattente.Hide()
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                MsgBox("Impossible d'intégrer la facture numéro " & Rs2.Fields("SDES_CODE").Value & " dans un lot : la date de cette FSE serait supérieure à la date du lot !", MsgBoxStyle.Exclamation, "TransCAM")
                                Exit Function
                            End If
                        End If
                        ErrContexte = "APRES TEST DATE LOT AVANT COMPLETERLOT"
                        ' Header blocks are sent in the order sender (st2), batch header (st8),
                        ' then grouping (st6), and any error stops the run.
                        bloc = InterfaceSSV.SSVBloc2Buffer(st2)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                        ErrContexte = "APRES COMPLETERLOT AVANT COMPLETERLOT BLOC 8"
                        bloc = InterfaceSSV.SSVBloc2Buffer(st8)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                        ErrContexte = "APRES COMPLETERLOT AVANT COMPLETERLOT REGROUP LOT"
                        st6.Fields(0) = UCase$(NullDonneVide(Rs2.Fields("SDES_REGROUP_LOT")))
                        bloc = InterfaceSSV.SSVBloc2Buffer(st6)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                    Else
                        ErrContexte = "APRES MODE DRE AVANT FABRICATION BLOCS"
                        If moderemplacement <> 0 Then
                            st10.Fields(0) = identremplacant
                            st10.Fields(1) = cleidentremplacant
                        Else
                            st10.Fields(0) = NullDonneVide(Rs2.Fields("SDES_IDENT_PS"))
                            st10.Fields(1) = NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_PS"))
                        End If
                        st11.Fields(0) = "TRNW3C020209"
                        If moderemplacement <> 0 Then
                            st11.Fields(1) = identremplace
                            st11.Fields(2) = cleidentremplace
                            st11.Fields(3) = nomremplace
                            st11.Fields(4) = situcps(situec).Fields(0)
                        Else
                            st11.Fields(1) = NullDonneVide(Rs2.Fields("SDES_IDENT_PS"))
                            st11.Fields(2) = NullDonneVide(Rs2.Fields("SDES_CLE_IDENT_PS"))
                            If NullDonneZero(Rs2.Fields("SDES_NO_SITU")) = 0 Then
                                st11.Fields(4) = Chr(1)
                            Else
                                st11.Fields(4) = Chr(Rs2.Fields("SDES_NO_SITU").Value)
                            End If
                            If Len(Trim(NullDonneVide(Rs2.Fields("SDES_RAISON_SOCIALE")))) = 0 Then
                                st11.Fields(3) = Rs2.Fields("SDES_NOM_PRAT").Value
                            Else
                                st11.Fields(3) = Rs2.Fields("SDES_RAISON_SOCIALE").Value
                            End If
                        End If
                        If moderemplacement = 1 Then
                            st11.Fields(5) = RecupererTypePraticien(Rs2.Fields("SDES_NO_EMETTEUR").Value, TypeEtabProFSE, identP, IdentPraticien, Iomidjc)
                        Else
                            st11.Fields(5) = RecupererTypePraticien(st11.Fields(1) & st11.Fields(2), TypeEtabProFSE, identP, IdentPraticien, Iomidjc)
                        End If
                        If st11.Fields(5) = "SI" Then
                            st11.Fields(6) = TypeEtabProFSE
                            Utilsiret = TypeEtabProFSE
                        Else
                            st11.Fields(6) = "00000" & NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR"))
                            Utilsiret = NullDonneVide(Rs2.Fields("SDES_NO_EMETTEUR"))
                        End If
                        st11.Fields(7) = VB6.Format(Today, "yyyymmdd") & "0000"
                        st11.Fields(8) = "7"
                        If moderemplacement = 1 Then
                            ' DRE batch numbers come from RecupNoLotDRE, and an empty result ends
                            ' the run.
                            CodeDRE = RecupNoLotDRE(NullDonneVide(Strings.Left(Rs2.Fields("SDES_NO_EMETTEUR").Value, 8)))
                        Else
                            CodeDRE = RecupNoLotDRE(NullDonneVide(Rs2.Fields("SDES_IDENT_PS")))
                        End If
                        If CodeDRE = "" Then
                            EnvoyerFSESelection = 0
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            MsgBox("Erreur de récupération du numéro de lot DRE: contactez le support technique TransCAM", MsgBoxStyle.Exclamation, "TransCAM")
                            Exit Function
                        End If
                        st11.Fields(9) = CodeDRE
                        st11.Fields(10) = NbFSER
                        DateActe = VB6.Format(Rs2.Fields("SDES_DATFSE").Value, "dd/mm/yyyy")
                        DateAuj = Today
                        ' For DRE batches a future date always ends the run, with no option to
                        ' accept it.
                        If DateActe > DateAuj Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            MsgBox("Impossible d'intégrer la DRE numéro " & Rs2.Fields("SDES_CODE").Value & " dans un lot : la date de cette DRE serait supérieure à la date du lot !", MsgBoxStyle.Exclamation, "TransCAM")
                            Exit Function
                        End If
                        ErrContexte = "APRES TEST DATE AVANT COMPLETERLOT"
                        ' DRE header blocks are sent in the order st10, st11, then st7.
                        bloc = InterfaceSSV.SSVBloc2Buffer(st10)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                        bloc = InterfaceSSV.SSVBloc2Buffer(st11)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                        st7.Fields(0) = UCase$(NullDonneVide(Rs2.Fields("SDES_REGROUP_LOT")))
                        bloc = InterfaceSSV.SSVBloc2Buffer(st7)
                        rtn = FISISV_CompleterLot(bloc, Len(bloc))
                        If TrapSSVError(rtn, -1, "") <> 0 Then
                            EnvoyerFSESelection = 0
                            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                            End If
                            Formattente.Hide()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Function
                        End If
                    End If
                End If
                ErrContexte = "APRES COMPLETERLOT AVANT MIDJC FSE"
                ' The invoice's stored block from stockage_FSE is passed through midjc and then
                ' added to the open batch.
                bloc = midjc(Rs2.Fields("SFSE_SSVBLOC").Value, 1, Len(Rs2.Fields("SFSE_SSVBLOC").Value))
                Dim astr2() As Byte = System.Text.Encoding.ASCII.GetBytes(bloc)
                ErrContexte = "APRES MIDJC FSE AVANT COMPLETERLOT"
                rtn = FISISV_CompleterLot(bloc, Len(bloc))
                If TrapSSVError(rtn, -1, "") <> 0 Then
                    EnvoyerFSESelection = 0
                    If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                    End If
                    Formattente.Hide()
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    Exit Function
                End If
                ' The invoice is counted, and its SDES_CODE is kept so the batch close can stamp
                ' it.
                nfse = nfse + 1
                tabstk(nfse) = Rs2.Fields("SDES_CODE").Value
                Formattente.Labattente.Text = "TransCAM .. fin mise en lot de la facture .." & tabstk(nfse)
                Dim CodeStock As Integer
                ' When stockage_FSE holds the same invoice twice, the LEFT JOIN yields consecutive
                ' rows with the same SFSE_CODE_STOCK. The row right after is logged and skipped,
                ' so the invoice is not added twice.
                CodeStock = Rs2.Fields("SFSE_CODE_STOCK").Value
                Rs2.MoveNext()
                If Not Rs2.EOF Then
                    If CodeStock = Rs2.Fields("SFSE_CODE_STOCK").Value Then
                        Log("FSE en double dans stockage_FSE CODE_STOCK = " & CodeStock)
                        Rs2.MoveNext()
                    End If
                End If
                ErrContexte = "APRES MOVENEXT AVANT LOOP"
            Loop
        Catch ex As Exception
            ' An unexpected error is logged with the last ErrContexte step and ends in
            ' FinEnvoiLot.
            CodeErreur = ex.Message
            GoTo FinEnvoiLot
        Finally
            ' Finally also runs for every Exit Function inside the loop, so those paths still
            ' close the recordsets and restore the query timeout. On normal completion the code
            ' below does this instead.
            If Not LotsTermines Then
                FermerRecordsetsEnvoi(Rs2, Rslot, rsslot, lRecordAffected)
            End If
        End Try
        Formattente.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Success path: the recordsets are closed here because the Finally block skipped them.
        EnvoyerFSESelection = -1
        Rs2.Close()
        Rs2 = Nothing
        Rslot.Close()
        Rslot = Nothing
        If Not rsslot Is Nothing Then
            rsslot.Close()
            rsslot = Nothing
        End If
        accesbd32.bdd.QueryTimeout = lRecordAffected
        If GetPrivateProfileint("options", "debuglog", 0, tcecini) = 1 Then
            Log("Fin Envoyerfseselection")
        End If
        Exit Function
FinEnvoiLot:
        ' The Rollback sits in an empty Catch because a transaction may not be open when the error
        ' occurred.
        Formattente.Hide()
        Log("Erreur EnvoyerfseSelection : " & ErrContexte & "   " & CodeErreur)
        If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
            Try
                ws.Rollback()
            Catch ex4 As Exception
            End Try
        End If
        ' Lengthens the wait after reader calls by 2 seconds and saves it in the profile, so the
        ' next run waits longer. A value of 4 becomes 6, and it stops growing once it reaches 12
        ' or more.
        If tempsattentelongapreslecteur < 12 Then
            tempsattentelongapreslecteur = tempsattentelongapreslecteur + 2
            retour = WritePrivateProfileString("Options", "tempsattentelongapreslecteur", CStr(tempsattentelongapreslecteur), tcecini)
        End If
FinEnvoi:
        ' Reached from the first Try or by falling through from FinEnvoiLot. FermerRecordsetsEnvoi
        ' sets its ByRef arguments to Nothing, so when the Finally block has already closed them
        ' this call only restores the timeout.
        FermerRecordsetsEnvoi(Rs2, Rslot, rsslot, lRecordAffected)
        Formattente.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        EnvoyerFSESelection = 0
        Exit Function
' Reached when the batch record cannot be written or an invoice has no type. The Finally block has
' already closed the recordsets, and any open transaction is rolled back.
FinErreurLot:
        Formattente.Hide()
        Try
            If GetPrivateProfileint("TRANSACTIONS", "Envoyerfseselection", 1, tcecini) = 1 Then
                ws.Rollback()
            End If
        Catch ex5 As Exception
        End Try
        Me.Cursor = System.Windows.Forms.Cursors.Default
        EnvoyerFSESelection = 0
    End Function
    ' Closes the recordsets still open after an interrupted run and puts back the previous
    ' query timeout.
    Private Sub FermerRecordsetsEnvoi(ByRef Rs2 As DAO.Recordset, ByRef Rslot As DAO.Recordset, ByRef rsslot As DAO.Recordset, ByVal AncienTimeout As Integer)
        If Not Rslot Is Nothing Then
            ' A pending AddNew or Edit, such as a batch record started when the failure occurred,
            ' is cancelled before closing.
            If Rslot.EditMode <> DAO.EditModeEnum.dbEditNone Then
                Rslot.CancelUpdate()
            End If
            Rslot.Close()
            Rslot = Nothing
        End If
        ' Each recordset is checked for Nothing because the run can stop before it is opened. The
        ' ByRef parameters set the caller's variables to Nothing, which makes a second call
        ' harmless.
        If Not Rs2 Is Nothing Then
            Rs2.Close()
            Rs2 = Nothing
        End If
        If Not rsslot Is Nothing Then
            rsslot.Close()
            rsslot = Nothing
        End If
        ' Restores the timeout saved at the start of EnvoyerFSESelection.
        accesbd32.bdd.QueryTimeout = AncienTimeout
    End Sub
End Class
