' Decides at most once per day whether an automatic transmission should start, keeps the
' practitioner mailbox folder tree in place, reviews sent lots that still lack a positive
' acknowledgement, and reads a per-practitioner message text. All four read settings from the INI
' file named by tcecini through the profile API. The automatic send also writes back to the
' ParamEnv section, and the last-send timestamp it stores is what later calls check to avoid a
' second run on the same day. The lot review works on the ENVOI_LOT and stockage_DES tables of
' base_envoi. It may move a lot back to the to-send state, to manual handling, or to acknowledged,
' and it counts resends in trans_nblotsssarl. The folder routine reads practitioners from bdd and
' builds each one's subfolders under the general mailbox root.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module Transmit

    ''' <summary>
    ''' Runs only when envoiauto is non-zero, no send was recorded today, the configured hour has
    ''' passed and the current weekday is enabled. It then stamps the send time, presets a failure
    ''' result and opens the automatic send display.
    ''' </summary>
    Sub TransmissionAuto()

        ' Any error before the display call jumps to fin and ends the routine silently, with no
        ' result written.
        On Error GoTo fin

        Dim ll As Integer
        Dim choix As Short
        Dim txt As String
        Dim str2 As Integer
        Dim dateam As String
        Dim heuream As String
        Dim heurecourante As String
        Dim dateaujourdhui As String
        Dim jourdelasemaine As String
        Dim str22 As FixedLengthString = New FixedLengthString(255)

        'lecture du paramétrage en local
        choix = CShort(GetPrivateProfileint("ParamEnv", "envoiauto", 0, tcecini))

        ' Zero, or a missing key (default 0), disables automatic sending entirely.
        If choix = 0 Then Exit Sub

        'lecture de la date heure du dernier envoi
        ll = GetPrivateProfileString("ParamEnv", "dateheuredernierenvoi", "", str22.Value, 255, tcecini)

        If ll > 0 Then
            ' The stored value starts with the date written below as dd/mm/yyyy, so its first ten
            ' characters are compared with today's date in the same format; a match means today's
            ' run already happened.
            dateam = Trim(Microsoft.VisualBasic.Left(str22.Value, 10))
            dateaujourdhui = Support.Format(Today, "dd/mm/yyyy")
            If dateam = dateaujourdhui Then Exit Sub
        End If

        'lecture de l'heure prévue pour les envois
        ll = GetPrivateProfileString("ParamEnv", "heureenvoi", "23:00", str22.Value, 255, tcecini)
        ' Only the ll characters the API copied are kept, then normalised to hh:nn:ss; with no
        ' key, the default "23:00" becomes "23:00:00".
        heuream = Support.Format(Trim(Microsoft.VisualBasic.Left(str22.Value, ll)), "hh:nn:ss")

        ' Must be strictly later than the planned time; before it, nothing is read or written and
        ' a later call can still trigger the run.
        If TimeOfDay > CDate(heuream) Then ' l'heure des envois est dépassée...

            ' Format "w" gives 1 for Sunday through 7 for Saturday, matching the keys chosen
            ' below; each weekday flag defaults to 0, meaning disabled.
            jourdelasemaine = Support.Format(Today, "w")

            Select Case jourdelasemaine

                Case CStr(1)
                    'lecture de l'envoi autorisé pour le dimanche
                    choix = GetPrivateProfileint("ParamEnv", "envoidimanche", 0, tcecini)

                Case CStr(2)
                    'lecture de l'envoi autorisé pour le lundi
                    choix = GetPrivateProfileint("ParamEnv", "envoilundi", 0, tcecini)

                Case CStr(3)
                    'lecture de l'envoi autorisé pour le mardi
                    choix = GetPrivateProfileint("ParamEnv", "envoimardi", 0, tcecini)

                Case CStr(4)
                    'lecture de l'envoi autorisé pour le mercredi
                    choix = GetPrivateProfileint("ParamEnv", "envoimercredi", 0, tcecini)

                Case CStr(5)
                    'lecture de l'envoi autorisé pour le jeudi
                    choix = GetPrivateProfileint("ParamEnv", "envoijeudi", 0, tcecini)

                Case CStr(6)
                    'lecture de l'envoi autorisé pour le vendredi
                    choix = GetPrivateProfileint("ParamEnv", "envoivendredi", 0, tcecini)

                Case CStr(7)
                    'lecture de l'envoi autorisé pour le samedi
                    choix = GetPrivateProfileint("ParamEnv", "envoisamedi", 0, tcecini)

            End Select
            ' choix now holds the weekday flag, not the global switch read earlier.
            If choix = 0 Then Exit Sub

            heurecourante = Support.Format(Today, "dd/mm/yyyy") & " " & TimeOfDay
            ' Written before the send starts, so any later call today stops at the date check even
            ' if this send fails or is interrupted.
            str2 = WritePrivateProfileString("ParamEnv", "dateheuredernierenvoi", heurecourante, tcecini)

            'annule le résultat du dernier envoi pour qu'il n'existe pas de doute...
            txt = "Transmission annulée par l'utilisateur..."
            ' Together with dernierenvoiok set to 0 below, a send that never reports its own
            ' outcome leaves a cancelled, failed status rather than the previous run's result.
            str2 = WritePrivateProfileString("ParamEnv", "resultatdernierenvoi", txt, tcecini)
            txt = "0"
            str2 = WritePrivateProfileString("ParamEnv", "dernierenvoiok", txt, tcecini)


            ' From here errors are ignored, so a failure inside the display call does not undo the
            ' timestamp and status already written.
            On Error Resume Next

            interface_librairie.affiche_envoi_auto()

        End If
fin:

    End Sub

    ''' <summary>
    ''' Reads the names of five mailbox subfolders and the root path. It then creates the root and,
    ''' for every practitioner with both billing identifiers set, a practitioner folder with those
    ''' five subfolders inside it.
    ''' </summary>
    Sub TransVerifBAL()

        Dim nombalgen As String
        Dim nominboxbal, nomoutboxbal, noserrbal, nomdivbal, nomconvbal As String
        Dim chemintrans As String
        Dim strbalpath As FixedLengthString = New FixedLengthString(255)
        Dim strlu As FixedLengthString = New FixedLengthString(255)

        'lecture du chemin d'accès à la BAL
        strlu.Value = ""
        ' The buffer is cleared before each read, and only the ll characters returned are kept and
        ' trimmed. A trailing backslash is added when missing, so "In" becomes "In\" and the names
        ' can be appended directly to a path.
        Dim ll As Integer = GetPrivateProfileString("inbox", "balinpath", "In\", strlu.Value, 255, tcecini)
        nominboxbal = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strlu.Value, ll))
        If Microsoft.VisualBasic.Right(nominboxbal, 1) <> "\" Then
            nominboxbal = nominboxbal & "\"
        End If

        strlu.Value = ""
        ll = GetPrivateProfileString("outbox", "baloutpath", "Out\", strlu.Value, 255, tcecini)
        nomoutboxbal = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strlu.Value, ll))
        If Microsoft.VisualBasic.Right(nomoutboxbal, 1) <> "\" Then
            nomoutboxbal = nomoutboxbal & "\"
        End If

        strlu.Value = ""
        ll = GetPrivateProfileString("RSS", "balerrpath", "Err\", strlu.Value, 255, tcecini)
        noserrbal = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strlu.Value, ll))
        If Microsoft.VisualBasic.Right(noserrbal, 1) <> "\" Then
            noserrbal = noserrbal & "\"
        End If

        strlu.Value = ""
        ll = GetPrivateProfileString("RSS", "baldivpath", "Div\", strlu.Value, 255, tcecini)
        nomdivbal = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strlu.Value, ll))
        If Microsoft.VisualBasic.Right(nomdivbal, 1) <> "\" Then
            nomdivbal = nomdivbal & "\"
        End If

        strlu.Value = ""
        ll = GetPrivateProfileString("RSS", "balconvpath", "Conv\", strlu.Value, 255, tcecini)
        nomconvbal = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strlu.Value, ll))
        If Microsoft.VisualBasic.Right(nomconvbal, 1) <> "\" Then
            nomconvbal = nomconvbal & "\"
        End If

        ' The root gets the same trailing-backslash handling, so a value ending "\BAL" becomes one
        ' ending "\BAL\".
        ll = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", strbalpath.Value, 255, tcecini)
        nombalgen = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(strbalpath.Value, ll))
        If Microsoft.VisualBasic.Right(nombalgen, 1) <> "\" Then
            nombalgen = nombalgen & "\"
        End If
        ' The root is created first, and below, each practitioner folder is created before its
        ' subfolders, so every parent exists when its child is made.
        TransCreeBAL(nombalgen)

        'déterminer les dossiers des factures RSS
        Dim rspart As DAO.Recordset

        ' Only practitioners whose noidentfac and cleidentfac are both non-null are processed, so
        ' the concatenation below always has both parts.
        rspart = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null", DAO.RecordsetTypeEnum.dbOpenDynaset)

        While Not rspart.EOF

            'créer un sous dossier de la BAL nombalgen
            chemintrans = TransCheminBAL(rspart.Fields("noidentfac").Value & rspart.Fields("cleidentfac").Value, "T")
            ' Called with "A" for the same identifier; its return value is not used here.
            TransCheminBAL(rspart.Fields("noidentfac").Value & rspart.Fields("cleidentfac").Value, "A")

            TransCreeBAL(nombalgen & chemintrans)
            TransCreeBAL(nombalgen & chemintrans & nominboxbal)
            TransCreeBAL(nombalgen & chemintrans & nomoutboxbal)
            TransCreeBAL(nombalgen & chemintrans & noserrbal)
            TransCreeBAL(nombalgen & chemintrans & nomdivbal)
            TransCreeBAL(nombalgen & chemintrans & nomconvbal)

            rspart.MoveNext()
        End While
        rspart.Close()
        rspart = Nothing

    End Sub

    ''' <summary>
    ''' Reviews the given emitter's lots that still wait for an acknowledgement and are older than
    ''' the resend delay. Returns -1 when the whole set was processed, or 0 after an error, which is
    ''' reported through erreur.
    ''' </summary>
    Function TransTraiterLotsPraticienSansARL(ByRef noPrat As String) As Short

        ' Rows already updated before an error stay written; the handler only closes the
        ' recordsets.
        On Error GoTo Err_TransTraiterLotsPraticienSansARL

        Dim rslot As DAO.Recordset
        Dim requetesql As String
        Dim dateaujourdhui As Date
        Dim delaitest As Date
        Dim rsdf As DAO.Recordset
        Dim typeFSETest As String
        Dim ResultatVB As String
        Dim delaiARLProv As Short
        Dim ResultatVBtxt, ResultatVBtxt1 As String
        Dim nototal As String


        'calculer la date du jour de quotas jours avant la date du jour
        dateaujourdhui = Now

        ' Lots sent on or before this moment are due; for example, with iDelaiRetransSiPasARL at
        ' 5, only lots sent at least five days ago are selected.
        delaitest = DateAdd(DateInterval.Day, -iDelaiRetransSiPasARL, dateaujourdhui)

        'lecture du delai de retransmission des lots en cas de nonreception d'un ARL suite à la reception d'un ARL provisoire
        delaiARLProv = CShort(GetPrivateProfileint("ParamEnv", "DelaiARLProvisoire", 15, tcecini))
        ' Values outside 2 to 30 fall back to 15, so a setting of 1 or of 45 both give 15 days.
        If delaiARLProv < 2 Or delaiARLProv > 30 Then delaiARLProv = 15


        ' The date is in month-first format because it is embedded as a #...# literal in the Jet
        ' SQL below.
        ResultatVBtxt = Support.Format(delaitest, "m/d/yyyy h:nn:ss AM/PM")

        'sélectionner les lots à traiter
        requetesql = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_PROV," & _
                      "ENVOI_LOT.ENV_DATE_ARL_PROV, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_ARL," & _
                      " ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.NB_TRANS" & _
                      " FROM ENVOI_LOT" & _
                      " WHERE ((ENVOI_LOT.ENV_ETAT=3 OR ENVOI_LOT.ENV_ETAT=5 OR (ENVOI_LOT.ENV_ETAT=4 AND ENVOI_LOT.ENV_ACCEPTE = FALSE AND ENVOI_LOT.NB_TRANS >= " & iNbMaxTransLot & ")) AND ((ENVOI_LOT.ENV_DATE_ENVOI)<=#" & ResultatVBtxt & "#) AND ((ENVOI_LOT.ENV_NO_EMETTEUR)='" & Replace(noPrat, "'", "''") & "'));"
        ' States 3 and 5 are selected regardless of send count, but state 4 only when not accepted
        ' and already sent at least iNbMaxTransLot times. The emitter number has its single quotes
        ' doubled before being embedded.
        rslot = base_envoi.OpenRecordset(requetesql, DAO.RecordsetTypeEnum.dbOpenDynaset)

        'jusqu'à ce que l'on arrive à la fin du recordset ainsi obtenu
        While Not rslot.EOF

            ' Only the first stored row's type is used, and a lot with no stored row is treated as
            ' electronic ("E").
            rsdf = base_envoi.OpenRecordset("select SDES_TYPE_FSE from stockage_DES where SDES_NO_LOT = " & rslot.Fields("ENV_CODE").Value, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rsdf.EOF Then
                typeFSETest = "E"
            Else
                typeFSETest = rsdf.Fields("SDES_TYPE_FSE").Value
            End If
            rsdf.Close()
            rsdf = Nothing

            '  si FSE electroniques alors
            ' ou si FSE saisie alors
            If UCase(typeFSETest) = "E" Or UCase(typeFSETest) = "S" Or rslot.Fields("ENV_ARL_NO_LOT").Value = 0 Then

                'si le lot a été envoyé nb_max_trans fois
                If NullDonneZero(rslot.Fields("NB_TRANS")) >= iNbMaxTransLot Then

                    ' When the send limit is reached, the state change, the refusal of the lot's
                    ' FSE and the record Update happen in that order, and the error message for
                    ' the practitioner follows.
                    rslot.Edit()
                    'son statut passe à 'A Traiter Manuellement'
                    rslot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT

                    ' **** refuser dans HISTO FSE papier LE LOT REQUETE EN PARAMETRE SELON SON NUMERO ****
                    TransRefuserFSELot(CInt(rslot.Fields("ENV_CODE").Value))

                    rslot.Update()

                    'générer un msg d'erreur à l'attention du praticien (13)
                    ResultatVBtxt1 = "Vérifiez que votre caisse a bien reçu ce lot. Si ce n'est pas le cas, vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                    TransGenererErreurTraitement(0, CInt(rslot.Fields("ENV_CODE").Value), "Ce lot n'a toujours pas reçu d'ARL positif après " & NullDonneZero(rslot.Fields("NB_TRANS")) & " transmissions.", _
                    ResultatVBtxt1, DBNull.Value, DBNull.Value, DBNull.Value, "", "", "")
                ElseIf rslot.Fields("ENV_ARL_PROV").Value = True Then

                    ' A provisional acknowledgement with no date, or one still inside the
                    ' delaiARLProv window, leaves the lot unchanged; with 15 days, for example, a
                    ' provisional ARL dated 16 days ago escalates.
                    If Not IsDBNull(rslot.Fields("ENV_DATE_ARL_PROV").Value) Then

                        If DateAdd(DateInterval.Day, delaiARLProv, CDate(rslot.Fields("ENV_DATE_ARL_PROV").Value)) < Now Then

                            'générer un msg d'erreur à l'attention du praticien (13)
                            ResultatVBtxt1 = "Vérifiez que votre caisse a bien reçu ce lot. Si ce n'est pas le cas, vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                            TransGenererErreurTraitement(0, CInt(rslot.Fields("ENV_CODE").Value), "Ce lot n'a pas reçu d'ARL dans les " & CStr(delaiARLProv) & " jours qui ont suivi la réception d'un ARL provisoire", _
                            ResultatVBtxt1, DBNull.Value, DBNull.Value, DBNull.Value, "", "", "")

                            ' Here the error message is generated before the state change, the
                            ' reverse of the send-limit branch.
                            rslot.Edit()
                            'son statut passe à 'A Traiter Manuellement'
                            rslot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT

                            ' **** refuser dans HISTO FSE papier LE LOT REQUETE EN PARAMETRE SELON SON NUMERO ****
                            TransRefuserFSELot(CInt(rslot.Fields("ENV_CODE").Value))

                            rslot.Update()
                        End If


                    End If

                Else ' l'envoyer a nouveau à la caisse

                    ' With the limit not reached and no provisional ARL, the lot is queued for
                    ' another send and counted in trans_nblotsssarl.
                    rslot.Edit()
                    'son statut passe à 'A envoyer'
                    rslot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
                    trans_nblotsssarl += 1
                    rslot.Update()

                End If
            Else

                'le lot a ete accepte 
                rslot.Edit()
                'son statut passe à 'ARL RECU'
                rslot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
                ' ENV_DATE_ARL gets today's date only, while ENV_DATE_RECEPT_ARL gets the full
                ' current date and time.
                rslot.Fields("ENV_DATE_ARL").Value = Today()
                rslot.Fields("ENV_DATE_RECEPT_ARL").Value = Now()
                rslot.Fields("ENV_ACCEPTE").Value = True

                '******************************************************************************************
                'RECHERCHE STOCKAGE DES TEXTES A ENVOYER POUR MISE A JOUR ARL DES MESSAGES DE LOT ACCEPTE ET ARL RECU
                '******************************************************************************************

                nototal = "SELECT DISTINCTROW stockage_DES.SDES_ARL, stockage_DES.SDES_DATE_ARL, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_NO_LOT" & _
                          " From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & rslot.Fields("ENV_CODE").Value & "));"

                ' Every stored row for the lot is marked acknowledged and accepted, dated today,
                ' while the lot's own edit is still pending; the lot itself is saved after this
                ' loop.
                rsdf = base_envoi.OpenRecordset(nototal, DAO.RecordsetTypeEnum.dbOpenDynaset)
                While Not rsdf.EOF
                    rsdf.Edit()
                    rsdf.Fields("SDES_ARL").Value = True
                    rsdf.Fields("SDES_DATE_ARL").Value = Today()
                    rsdf.Fields("SDES_ACCEPTEE").Value = True
                    rsdf.Update()

                    rsdf.MoveNext()
                End While

                rslot.Update()
                rsdf.Close()
                rsdf = Nothing
            End If

            rslot.MoveNext()
        End While

        ' -1 is the Visual Basic value of True and signals success.
        TransTraiterLotsPraticienSansARL = -1

        Exit Function

Err_TransTraiterLotsPraticienSansARL:
        ' rsdf is set to Nothing after each close, so this only closes a recordset that was still
        ' open when the error happened.
        If Not rsdf Is Nothing Then rsdf.Close()
        If Not rslot Is Nothing Then rslot.Close()

        ResultatVB = "Erreur dans la fonction TransTraiterLotsPraticienSansARL"
        erreur(ResultatVB)
        TransTraiterLotsPraticienSansARL = 0
    End Function

    ''' <summary>
    ''' Returns the trimmed text stored in ParamEnv under msg_ followed by the practitioner number,
    ''' read into a 50-character buffer; renvoyerdefaut decides what an empty value gives.
    ''' </summary>
    Function TransLireMessagePraticien(ByRef noPrat As String, ByRef renvoyerdefaut As Boolean) As String

        On Error GoTo Err_TransLireMessagePraticien

        Dim ResultatVB As String
        Dim str1, nomclemsg As String
        Dim str3 As FixedLengthString = New FixedLengthString(50)


        nomclemsg = "msg_" & noPrat

        Dim ll As Integer = GetPrivateProfileString("ParamEnv", nomclemsg, "", str3.Value, 50, tcecini)
        str1 = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Left(str3.Value, ll))

        If Microsoft.VisualBasic.Len(str1) = 0 And renvoyerdefaut = True Then
            ' With no stored text and renvoyerdefaut True, the result is nomApplication followed
            ' by the version parts padded to 2, 2 and 5 digits; version 3.1.42 gives "03 01 00042"
            ' after the name.
            ResultatVB = nomApplication & " " & Support.Format(My.Application.Info.Version.Major, "00") & " " & Support.Format(My.Application.Info.Version.Minor, "00") & " " & Support.Format(My.Application.Info.Version.Revision, "00000")
            TransLireMessagePraticien = ResultatVB
        Else
            TransLireMessagePraticien = str1
        End If

        Exit Function

Err_TransLireMessagePraticien:
        ' Any error yields an empty string, the same result as an unset message with
        ' renvoyerdefaut False.
        TransLireMessagePraticien = ""
        Exit Function

    End Function


End Module
