' Manages portable TLA card readers: registering a reader in the TLA table, checking that the
' connected reader still matches its registration, deciding which TLA functions a practitioner may
' use, and unloading beneficiaries and invoices into the database before erasing them from the
' reader. Each reader exchange follows the same pattern: a FISISV_TLA_* command, sometimes a
' single retry when it returns 1024, then FISISV_RecupStruct calls that read numbered result
' structures into a GroupeSV until -4 comes back. The unloading routines share the module-level
' TLA_RetourVisite_* counters. TLA_RetourVisite resets these counters, runs the routines in a
' fixed order and reads the counters to build its summary.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Module TLAmod
    ''' <summary>
    ''' Configuration taken from the first four characters of the identTLA column. TLA_ConfigTLA
    ''' sets it for one registered reader and TLA_Config for all non-deleted readers.
    ''' eConfigTLA_130_140 is produced only by TLA_Config, when both the SV13 and the SV14 prefixes
    ''' are present.
    ''' </summary>
    Public Enum eConfigTLA
        eConfigTLA_NADA = 0
        eConfigTLA_130 = 1
        eConfigTLA_130_140 = 2
        eConfigTLA_140 = 3
    End Enum

    ''' <summary>
    ''' Caption of the message boxes raised by registration, verification and header writing; the
    ''' unloading routines use their own fixed caption instead.
    ''' </summary>
    Private Const TLA_TITRE As String = "TransCAM - Identification TLA"

    ''' <summary>
    ''' Values of the SDES_ETAT_TLA column: TLA_DechargerFacturesPdT selects storages in state 1 and
    ''' writes 2 once an invoice comes back from the reader. When an invoice has to be loaded again
    ''' it writes the literal 0, which equals TLA_ETAT_A_CHARGER.
    ''' </summary>
    Public Const TLA_ETAT_A_CHARGER As Short = 0
    Public Const TLA_ETAT_CHARGEE As Short = 1
    Public Const TLA_ETAT_DECHARGEE As Short = 2

    ''' <summary>
    ''' Passed to every FISISV_TLA_IdentifierTLA call in this module, whether the reader is being
    ''' registered, verified, displayed or queried for its type or serial.
    ''' </summary>
    Public Const TLA_VERSIONCDC As String = "SV140200"

    ''' <summary>
    ''' Counters for the last visit-return run. Each unloading routine increments its own counters,
    ''' and its error handler sets them back to 0. TLA_RetourVisite and
    ''' TLA_DechargementBeneficiaires zero them first and read them afterwards for the closing
    ''' message. They are private, so only this module changes them.
    ''' </summary>
    Private TLA_RetourVisite_fse_pdt_secur As Integer
    Private TLA_RetourVisite_fse_pdt_part_secur As Integer
    Private TLA_RetourVisite_dre_pdt_secur As Integer
    Private TLA_RetourVisite_dre_pdt_part_secur As Integer
    Private TLA_RetourVisite_fse_tla_secur As Integer
    Private TLA_RetourVisite_dre_tla_secur As Integer
    Private TLA_RetourVisite_fse_pdt_a_recharger As Integer
    Private TLA_RetourVisite_dre_pdt_a_recharger As Integer
    Private TLA_RetourVisite_beneficiaires As Integer

    Public IdentTLAconnecte As New GroupeSV

    'generer une erreur si la version du programme lecteur n'est pas la bonne, eventuellement le signaler
    Public Function TLA_LireType() As Integer

        Dim ret As Integer
        Dim IdentTLA As New GroupeSV
        Dim res As String
        Dim donnees As String
        Dim res2 As String
        Dim nbposs As Short

        ' Identifies the connected reader. When the call returns 1024, the code waits
        ' tempsattentelongapreslecteur, logs and retries exactly once. A second failure then
        ' reaches TrapSSVError in the Else branch, and the function returns 0.
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        If ret = 1024 Then
            Wait(tempsattentelongapreslecteur)
            Log("Erreur 1024 dans FISISV_TLA_IdentifierTLA dans liretype")
            ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        ' This pause runs after every identification, including a successful first attempt, before
        ' structure 0 is read.
        Wait(tempsattentelongapreslecteur)

        If ret = 0 Then
            res = New String(" ", 1000)
            ' Structure 0 is read into a 1000-character buffer filled with spaces. Its return
            ' value is not checked before the buffer is parsed into fields.
            ret = FISISV_RecupStruct(0, res, 1000)

            ' ------------ A SUPPRESSION ---------------------------
            IdentTLA.SupprimerChamps()
            IdentTLA.Buffer = res
            ' ------------ FIN DE A SUPPRESSION 

            If GetPrivateProfileint("FORCAGE_DEBUG", "typeTLA", 0, tcecini) Then
                IdentTLA.Champ(3) = InputBox("FORCAGE : entrez le type de TLA" + vbCrLf _
                                             + "[Défaut : " + IdentTLA.Champ(3) + "]", "FORCAGE", IdentTLA.Champ(3))
            End If

            ' Val turns field 3 into a number, so '5' gives 5 and text with no leading digits
            ' gives 0. TLA_AfficherInfo and TLA_RetourVisite compare this result with 5 to decide
            ' about TLA invoices.
            Return Val(IdentTLA.Champ(3))
        Else
            TrapSSVError(ret)
            Return 0
        End If

    End Function

    'retourne les fonctions que l'on a le droit d'utiliser avec un identifiant TLA donné
    '2 = toutes
    '1 = toutes sauf PdT
    '0 = aucune
    Public Function TLA_FonctionsAutorisees(ByVal idprat As Integer, ByVal bAvecVerifTLA As Boolean, ByVal bAvecVerifPraticien As Boolean) As Short
        Dim ret As Integer

        Dim rs As DAO.Recordset
        Dim regles As String
        Dim spe As Object
        Dim zzz As String
        Dim IdentTLA As New GroupeSV

        regles = ""
        zzz = ""
        ' Without modeTLA the level is 0, and neither the reader nor the database is consulted.
        If Not modeTLA Then
            TLA_FonctionsAutorisees = 0
            Exit Function
        End If

        ' With bAvecVerifTLA the connected reader must also be registered and unchanged.
        ' TLA_Verifier shows its own message and returns 0 when it is not, which ends the check
        ' here.
        If bAvecVerifTLA Then
            If TLA_Verifier() = 0 Then
                TLA_FonctionsAutorisees = 0
                Exit Function
            End If
        End If

        ' An unknown idps gives level 0. Because the level is then not above 0, the reader type
        ' check at the end is skipped as well.
        rs = bdd.OpenRecordset("select specialite from praticien where idps = " & idprat)

        If rs.EOF Then
            TLA_FonctionsAutorisees = 0

        ElseIf GetPrivateProfileint("general", "toutTLA", 0, tcecini) Then
            TLA_FonctionsAutorisees = 2

        Else
            ' Under Option Compare Text these are textual string comparisons. Each listed
            ' specialty gets level 0 before any rule lookup.
            spe = rs.Fields("specialite").Value

            'Tous les praticiens non vérifiés par le CDC cités ci-dessous sont exclus du TLA
            If spe = "06" _
            OrElse spe = "18" _
            OrElse spe = "19" _
            OrElse spe = "36" _
            OrElse spe = "37" _
            OrElse spe = "38" _
            OrElse spe = "44" _
            OrElse spe = "45" _
            OrElse spe = "74" _
            OrElse spe = "76" _
            OrElse spe = "78" _
            Then
                TLA_FonctionsAutorisees = 0

            'regles pour les chirurgiens-dentistes
            ElseIf spe = "21" Then
                TLA_FonctionsAutorisees = 2

            Else
                ' For other specialties, the letter returned by dettypps sets the level: A gives
                ' 2, R gives 1, and H, B or any other value gives 0.
                regles = dettypps(rs.Fields("specialite").Value)

                Select Case regles
                    Case "H"
                        TLA_FonctionsAutorisees = 0

                    Case "A"
                        TLA_FonctionsAutorisees = 2

                    Case "B"
                        TLA_FonctionsAutorisees = 0

                    Case "R"
                        TLA_FonctionsAutorisees = 1

                    Case Else
                        '0H autorisés en attendant le risque
                        TLA_FonctionsAutorisees = 0
                End Select
            End If
        End If

        rs.Close()
        rs = Nothing

        ' When asked, the reader type (field 3 of the identification) can only lower the level.
        ' From a base of 2, type 1 or 4 gives 0 and types 2, 3 and 5 keep 2. From a base of 1,
        ' types 1 and 3 keep 1 and types 2, 4 and 5 give 0. Types outside 1 to 5 leave the level
        ' unchanged.
        If bAvecVerifPraticien And TLA_FonctionsAutorisees > 0 Then

            ' Test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement)
            ' --------------------------------------
            ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
            ' Same single retry on 1024 as in TLA_LireType. Any failure remaining after the retry
            ' sets the level to 0 through the Else branch below.
            If ret = 1024 Then
                Wait(tempsattentelongapreslecteur)
                Log("Erreur " & CStr(ret) & " lors de FISISV_TLA_IdentifierTLA")
                ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
            End If
            Wait(tempsattentelongapreslecteur)

            If ret = 0 Then
                zzz = New String(" ", 1000)
                ret = FISISV_RecupStruct(0, zzz, 1000)
                IdentTLA.SupprimerChamps()
                IdentTLA.Buffer = zzz

                ' Same FORCAGE_DEBUG/typeTLA override as in TLA_LireType, applied before the type
                ' rules so that a forced type can be tested against them.
                If GetPrivateProfileint("FORCAGE_DEBUG", "typeTLA", 0, tcecini) Then
                    IdentTLA.Champ(3) = InputBox("FORCAGE : entrez le type de TLA" + vbCrLf _
                                                 + "[Défaut : " + IdentTLA.Champ(3) + "]", "FORCAGE", IdentTLA.Champ(3))
                End If

                'pour la règle bizarre sur les odontologistes
                'R : praticien restreint
                Select Case Val(IdentTLA.Champ(3))
                    Case 1
                        If TLA_FonctionsAutorisees <> 1 Then TLA_FonctionsAutorisees = 0
                    Case 2
                        If TLA_FonctionsAutorisees <> 2 Then TLA_FonctionsAutorisees = 0
                    Case 3
                        'aucun effet
                    Case 4
                        TLA_FonctionsAutorisees = 0
                    Case 5
                        If TLA_FonctionsAutorisees <> 2 Then TLA_FonctionsAutorisees = 0
                End Select
            Else
                TrapSSVError(ret)
                TLA_FonctionsAutorisees = 0
            End If
        End If

    End Function

    'cette fonction est appellée pour charger les donnees relatives a un TLA lors de son ajout
    'les données du TLA sont dans le lecteur branché
    Public Function TLA_CreerNouveau() As Integer
        ' Return codes: 0 registered; 1 same serial already registered; 2 FSE header not
        ' initialised, either declined or failed; 3 no serial number; 4 numbering range already
        ' used; 5 reader software changed; 6 software below SV13; 7 not a TLA reader. Any other
        ' value is whatever TrapSSVError returns.
        Dim ret As Integer
        Dim fs As Short
        Dim res As String
        Dim rs As DAO.Recordset
        Dim IdentTLA As New GroupeSV

        Dim bidentique As Boolean
        Dim zz As String

        '-------------------------------------------------------------------------------------------------------------------------
        ' test de la CdC du TLA pour vérifier son identification 
        '-------------------------------------------------------------------------------------------------------------------------
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        ' 61569 and 61522 get the handling their messages describe. Any other result, including 0,
        ' falls through to the second identification below.
        If ret = 61569 Then
            MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf _
                 & "le lecteur connecté ne semble pas être un lecteur TLA.", _
                   MsgBoxStyle.Exclamation, TLA_TITRE)
            TLA_CreerNouveau = 7
            Exit Function

        ElseIf ret = 61522 Then
            ' Détermination de la plus petite tranche "libre" pour la cohérence des données en cas d'utilisations multiples
            fs = TLA_RechercherEnteteNoFseMax()

            ' The proposed range is one above the highest enteteNumeroFse stored, deleted readers
            ' included. With a stored maximum of 12, fs is 13 and the user is offered
            ' [013000001-013999999].
            If MsgBox("L'entête FSE n'a pas été initialisée sur ce TLA." & vbCrLf & vbCrLf _
                & "Voulez-vous attribuer à ce TLA la tranche de " & vbCrLf _
                & "numérotation [" & VB6.Format(fs, "000") & "000001-" & VB6.Format(fs, "000") & "999999] ?", _
                     MsgBoxStyle.Question + MsgBoxStyle.YesNo, TLA_TITRE) = MsgBoxResult.Yes Then

                ' The header is written as a single group of type 200. Its one field is a fixed
                ' byte prefix followed by the range on three digits. TLA_DefinirTrancheFSE builds
                ' the same group.
                IdentTLA.SupprimerChamps()
                IdentTLA.TypeDeGroupe = 200
                IdentTLA.AjouterChamp(Chr(0) & Chr(0) & Chr(160) & Chr(5) & Chr(128) & Chr(3) & VB6.Format(fs, "000"))

                ' Initialisation du cycle de lecture/écriture
                ret = FISISV_TLA_CommencerZoneEntree()
                ' Writing takes three ordered calls: open the input zone, fill it with the group
                ' buffer and its size, then run the load command. Each result goes to
                ' TrapSSVError, but only the load result decides whether registration continues.
                TrapSSVError(ret)

                ' Complètement de la zone d'entrée du TLA
                ret = FISISV_TLA_CompleterZoneEntree(IdentTLA.Buffer, IdentTLA.Taillebuffer)
                TrapSSVError(ret)

                ' Lancement de la commande de chargement du TLA
                ret = FISISV_TLA_ChargerDonneesTLA(G_resVitale)
                TrapSSVError(ret)

                If ret = 0 Then
                    'transaction sans problème, on enregistre le tla
                Else
                    MsgBox("TransCAM n'a pas pu initialiser l'entête FSE sur ce TLA." & vbCrLf _
                         & "Essayez de procéder à cette initialisation manuellement." & vbCrLf _
                         & vbCrLf _
                         & "Il est conseillé d'utiliser la valeur : " & VB6.Format(fs, "000"), _
                               MsgBoxStyle.Exclamation, TLA_TITRE)
                    ' retour à la saisie de la situation si la centrale existe 
                    TLA_CreerNouveau = 2
                    Exit Function
                End If
            Else
                ' Code 2 is returned both when the user refuses the proposed range and when the
                ' write fails. In both cases nothing is stored in the TLA table.
                TLA_CreerNouveau = 2
                Exit Function
            End If
        End If

        ' Test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement)
        ' --------------------------------------
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        ' -- en cas de FIS_TLA_ASSISTANCE_REQUISE -- --------------------------------------------------------------
        If ret = 1024 Then
            ' Identification is repeated in every case, so a header written above is part of the
            ' structures read next. Here 1024 is retried once after a DoEvents loop instead of a
            ' timed wait.
            For i As Integer = 1 To 10000
                System.Windows.Forms.Application.DoEvents()
            Next
            Log("Erreur 1024 sur FISISV_TLA_IdentifierTLA")
            ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If

        'recuperer le no de serie
        If ret = 0 Then
            zz = New String(" ", 1000)
            ret = FISISV_RecupStruct(0, zz, 1000)
            IdentTLA.SupprimerChamps()
            IdentTLA.Buffer = zz

            ' When the reader gives no serial number, a non-zero FORCAGE_DEBUG/SerieTLA value is
            ' used instead, formatted without padding, so 42 becomes '42'. Otherwise a blank
            ' serial is rejected just below with code 3.
            If IdentTLA.Champ(2) = "" Then

                If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) Then
                    IdentTLA.Champ(2) = Format(GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini), "####0")
                End If

            End If

            If Len(Trim(IdentTLA.Champ(2))) = 0 Then
                MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf _
                     & "Son numéro de série n'est pas défini.", _
                       MsgBoxStyle.Exclamation, TLA_TITRE)
                Return 3
            End If
        Else
            ' Failure after the retry returns TrapSSVError's own result for that code, which the
            ' caller receives as the registration result.
            Return TrapSSVError(ret)
        End If

        'verifier si ce tla n'est pas deja configuré
        rs = bdd.OpenRecordset("select * from TLA where supprime = false and numeroSerie = '" & Replace(IdentTLA.Champ(2), "'", "''") & "'")

        ' Only non-deleted rows are checked for a duplicate serial, with single quotes doubled for
        ' the SQL literal. Field 0 is compared with identTLA and field 1 with versionLogiciel, the
        ' columns they are stored in at the end.
        If Not rs.EOF Then
            ' Same serial with a different identification or version returns code 5. Same serial
            ' with identical data returns code 1.
            If rs.Fields("identTLA").Value <> IdentTLA.Champ(0) _
            Or rs.Fields("versionLogiciel").Value <> IdentTLA.Champ(1) Then
                MsgBox("Le logiciel lecteur de ce TLA a changé." & vbCrLf _
                     & "Vous devez supprimer l'ancien TLA de votre système " & vbCrLf _
                     & "avant d'ajouter le nouveau.", _
                           MsgBoxStyle.Exclamation, TLA_TITRE)
                rs.Close()
                Return 5
            Else
                MsgBox("Un TLA avec le même numéro de série (" & IdentTLA.Champ(2) & ") a déjà été configuré.", _
                       MsgBoxStyle.Exclamation, TLA_TITRE)
                rs.Close()
                Return 1
            End If
        End If
        rs.Close()

        'verifier si le no d'entete fse n'est pas déja utilisé
        zz = Val(Trim(IdentTLA.Champ(4)))
        ' Field 4 is the FSE range. Unlike the serial check, this query does not filter on
        ' supprime, so a range held by a deleted reader still blocks registration with code 4.
        rs = bdd.OpenRecordset("select * from TLA where enteteNumeroFse = " & zz)
        If Not rs.EOF Then
            MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf _
                 & "La tranche de numérotation [" & VB6.Format(zz, "000") & "000001-" & VB6.Format(zz, "000") & "999999]" & vbCrLf _
                 & "est déjà utilisée par un autre TLA.", vbExclamation, TLA_TITRE)
            rs.Close()
            Return 4
        End If


        'AFFICHER UN MESSAGE S'IL MANQUE UN CHAMP
        'SI ON N'A PAS LES DEUX CHAMPS COMP, ON EST SUR LE VIEUX PBT, ON REFUSE
        If Left(IdentTLA.Champ(0), 4) < "SV13" Then
            ' Reached when the first four characters sort below 'SV13' under Option Compare Text,
            ' for example 'SV12'. The reader is refused with code 6.
            MsgBox("Impossible de prendre en compte ce TLA : " & vbCrLf _
                 & "Cette version de TransCAM nécessite un TLA de version 1.40 ou supérieure.", _
                   MsgBoxStyle.Exclamation, TLA_TITRE)
            rs.Close()
            Return 6
        End If

        ' An 'SV13' prefix passes the check above but lands here: the reader is accepted with a
        ' warning about electronic refund requests. 'SV14' and above skip this message.
        If Left(IdentTLA.Champ(0), 4) < "SV14" Then
            MsgBox("La version du logiciel de ce TLA est inférieure à 1.40." & vbCrLf _
                 & vbCrLf _
                 & "TransCAM peut utiliser ce TLA, mais il ne vous sera pas possible de " & vbCrLf _
                 & "réaliser des Demandes de Remboursement Electroniques (DRE)." & vbCrLf _
                 & vbCrLf _
                 & "Nous vous recommandons d'effectuer la mise à jour de votre TLA" & vbCrLf _
                 & "en version 1.40. Contactez le fournisseur de votre matériel" & vbCrLf _
                 & "pour savoir comment effectuer cette mise à jour.", _
                    MsgBoxStyle.Exclamation, TLA_TITRE)
        End If

        ' The recordset from the range query matched nothing and is reused to append the new row.
        ' Fields 0 to 5 go to these columns in order, and the range is stored as a number, so
        ' '013' is stored as 13.
        rs.AddNew()
        rs.Fields("identTLA").Value = IdentTLA.Champ(0)
        rs.Fields("versionLogiciel").Value = IdentTLA.Champ(1)
        rs.Fields("numeroSerie").Value = IdentTLA.Champ(2)
        rs.Fields("typeFonct").Value = IdentTLA.Champ(3)
        rs.Fields("enteteNumeroFse").Value = Val(Trim(IdentTLA.Champ(4)))
        rs.Fields("nbreIdentFact").Value = IdentTLA.Champ(5)

        rs.Update()
        rs.Close()
        rs = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Returns one above the highest enteteNumeroFse in the whole TLA table, deleted rows included,
    ''' so a deleted reader's range is not proposed again. A maximum of 12 gives 13. When the table
    ''' is empty the aggregate value is Null, and it goes through NullDonneZero before 1 is added.
    ''' </summary>
    Public Function TLA_RechercherEnteteNoFseMax() As Short
        ' Déterminer la plus grande tranche existante
        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select max(enteteNumeroFse) as MAXFSE from TLA")
        If rs.EOF Then
            TLA_RechercherEnteteNoFseMax = 1
        Else
            TLA_RechercherEnteteNoFseMax = NullDonneZero(rs.Fields("MAXFSE")) + 1
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Soft delete: the row is kept with supprime set to True. Lookups filtered on supprime = false
    ''' then skip it, while the range check and the maximum still count it. An unknown code changes
    ''' nothing.
    ''' </summary>
    Public Sub TLA_Supprimer(ByVal notla As Integer)
        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from tla where codeTLA = " & notla)
        If Not rs.EOF Then
            rs.Edit()
            rs.Fields("supprime").Value = True
            rs.Update()
        End If
        rs.Close()
        rs = Nothing
    End Sub

    'retourne le codetla identifiant les donnees du TLA dans la base de données si le TLA a ete configuré sans erreur
    'sinon retourne 0
    Public Function TLA_Verifier() As Integer
        Dim ret As Integer
        Dim rs As DAO.Recordset
        Dim zz As String
        Dim zzz As String
        Dim IdentTLA As New GroupeSV

        ' Without modeTLA the result is 0 and the reader is not queried.
        If Not modeTLA Then
            TLA_Verifier = 0
            Exit Function
        End If


        '	Ajout surcharge ECL 020: Insertion d'un délai
        Wait(2)

        ' Test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement)
        ' --------------------------------------
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        ' One retry after a timed wait when the call returns 1024. The fixed Wait(2) above runs on
        ' every verification, so each caller pays that pause.
        If ret = 1024 Then
            Wait(tempsattentelongapreslecteur)
            Log("Erreur 1024 lors de FISISV_TLA_IdentifierTLA dans verifier")
            ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        Wait(tempsattentelongapreslecteur)

        ' Any non-zero result gives 0. Only codes other than 1024, 61569 and 61522 go to
        ' TrapSSVError followed by a generic message, so 1024 and 61569 end the check without any
        ' message.
        If ret <> 0 Then
            If ret = 1024 Then
                ' on continue
            ElseIf ret = 61569 Then
                ' Simplement pour éviter le message de TrapSSVError
            ElseIf ret = 61522 Then
                'Ca m'étonnerait que ça vienne !
                MsgBox("TransCAM ne peut pas prendre en compte ce TLA car son entête FSE n'a pas été initialisée.", MsgBoxStyle.Exclamation, TLA_TITRE)
            Else
                TrapSSVError(ret)
                MsgBox("Impossible de prendre en compte ce TLA : une erreur SESAM-Vitale a été rencontrée.", MsgBoxStyle.Exclamation, TLA_TITRE)
            End If
            TLA_Verifier = 0
            Exit Function
        End If

        'recuperer le no de serie
        zz = New String(" ", 1000)
        ' The structure read is not checked. A missing serial may be replaced by the
        ' FORCAGE_DEBUG/SerieTLA override, as in TLA_CreerNouveau.
        ret = FISISV_RecupStruct(0, zz, 1000)
        IdentTLA.SupprimerChamps()
        IdentTLA.Buffer = zz
        If IdentTLA.Champ(2) = "" Then

            If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) Then
                IdentTLA.Champ(2) = Format(GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini), "####0")
            End If

        End If

        'verifier si ce tla est bien dans la bdd de Transcam
        rs = bdd.OpenRecordset("select * from TLA where supprime = false and numeroSerie = '" & Replace(IdentTLA.Champ(2), "'", "''") & "'")
        ' The registered row must match identification, software version and FSE range, in that
        ' order, and the first mismatch decides the message. The range is compared as a number, so
        ' a stored 13 matches a field '013'. On success the non-zero codeTLA is returned, and
        ' callers test it against 0.
        If Not rs.EOF Then

            'verifier que l'identification est identique
            If rs.Fields("identTLA").Value <> IdentTLA.Champ(0) _
            Or rs.Fields("versionLogiciel").Value <> IdentTLA.Champ(1) Then
                MsgBox("TransCAM ne peut pas prendre en compte ce TLA car le logiciel lecteur de ce TLA a changé.", MsgBoxStyle.Exclamation, TLA_TITRE)
                TLA_Verifier = 0

            ElseIf rs.Fields("enteteNumeroFse").Value <> Val(IdentTLA.Champ(4)) Then
                MsgBox("TransCAM ne peut pas prendre en compte ce TLA car sa tranche de numérotation FSE a été modifiée depuis sa configuration.", MsgBoxStyle.Exclamation, TLA_TITRE)
                TLA_Verifier = 0

            Else
                TLA_Verifier = rs.Fields("codeTLA").Value
            End If

        Else 'le tla n'a pas été configuré
            MsgBox("TransCAM ne peut pas prendre en compte ce TLA car il n'a pas été configuré.", MsgBoxStyle.Exclamation, TLA_TITRE)
            TLA_Verifier = 0

        End If


        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Builds a text report on the connected reader and on each practitioner stored in it, then
    ''' shows the report modally in frmInfo. Unlike the identifications elsewhere, this one has no
    ''' retry on 1024.
    ''' </summary>
    Public Sub TLA_AfficherInfo()
        Dim i As Short
        Dim ret As Integer
        Dim nbpraticiens As Integer
        Dim praticien As New GroupeSV
        Dim res As String
        Dim IdentTLA As New GroupeSV
        Dim rs As DAO.Recordset
        Dim tranche As Short

        res = ""
        Dim infos As String
        infos = ""

        '-------------------------------------------------------------------------------------------------------------------------
        ' test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement
        '-------------------------------------------------------------------------------------------------------------------------
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        ' TrapSSVError is called whatever the result. On failure the sub returns right after it,
        ' without showing the form.
        TrapSSVError(ret)
        If ret <> 0 Then
            Exit Sub
        End If

        res = New String(" ", 1000)
        ret = FISISV_RecupStruct(0, res, 1000)

        ' Identification du lecteur ok


        IdentTLA.SupprimerChamps()
        IdentTLA.Buffer = res

        infos = infos & "Informations sur le TLA : " & vbCrLf
        infos = infos & vbTab & "Numéro d'identification du TLA : " & IdentTLA.Champ(0) & vbCrLf
        infos = infos & vbTab & "Numéro de version du logiciel TLA : " & IdentTLA.Champ(1) & vbCrLf
        infos = infos & vbTab & "Numéro de série : " & IdentTLA.Champ(2) & vbCrLf
        infos = infos & vbTab & "Type fonctionnel : " & IdentTLA.Champ(3)
        infos = infos & " (" & TLA_LibelleTypeFonctionnel(IdentTLA.Champ(3)) & ")"
        infos = infos & vbCrLf

        tranche = Val(IdentTLA.Champ(4))
        ' The range is formatted on three digits at both ends, so a field of 13 shows
        ' [013000001-013999999].
        infos = infos & vbTab & "Tranche de numérotation FSE : [" & VB6.Format(IdentTLA.Champ(4), "000") & "000001-" & VB6.Format(IdentTLA.Champ(4), "000") & "999999]" & vbCrLf

        infos = infos & vbTab & "Nombre de praticiens mémorisés : " & IdentTLA.Champ(5) & vbCrLf

        ' Field 5 gives the number of practitioner structures. They are read as structures 1 to
        ' that number, so 0 or a non-numeric field skips the loop.
        nbpraticiens = Val(IdentTLA.Champ(5))

        For i = 1 To nbpraticiens
            res = New String(" ", 1000)
            ' Only structures with a positive return are reported. Fields 0 and 1 hold the billing
            ' identifier and its key, which are matched against noidentfac and cleidentfac to find
            ' the practitioner's name.
            ret = FISISV_RecupStruct(i, res, 1000)
            If ret > 0 Then
                IdentTLA.SupprimerChamps()
                IdentTLA.Buffer = res
                infos = infos & vbCrLf
                rs = bdd.OpenRecordset("select * from praticien where noidentfac = '" & Replace(IdentTLA.Champ(0), "'", "''") & "' and cleidentfac = '" & Replace(IdentTLA.Champ(1), "'", "''") & "'")
                If rs.EOF Then
                    infos = infos & "Praticien " & i & " (" & IdentTLA.Champ(0) & IdentTLA.Champ(1) & ") : " & vbCrLf
                Else
                    infos = infos & rs.Fields("nomps").Value & " " & rs.Fields("prenomps").Value & " (" & IdentTLA.Champ(0) & IdentTLA.Champ(1) & ") : " & vbCrLf
                    ' Called with bAvecVerifTLA False and bAvecVerifPraticien True. This call and
                    ' TLA_LireType each send their own identification command to the reader while
                    ' the report is being built. Level 2 with reader type 5 is reported as
                    ' everything except TLA invoices, which matches the test in TLA_RetourVisite.
                    Select Case TLA_FonctionsAutorisees(rs.Fields("idps").Value, False, True)
                        Case 2
                            If TLA_LireType() <> 5 Then
                                infos = infos & vbTab & "Fonctions TLA autorisées  : Toutes" & vbCrLf
                            Else
                                infos = infos & vbTab & "Fonctions TLA autorisées  : Toutes sauf factures TLA" & vbCrLf
                            End If
                        Case 1
                            infos = infos & vbTab & "Fonctions TLA autorisées  : Toutes sauf fonctions PdT" & vbCrLf
                        Case 0
                            infos = infos & vbTab & "Fonctions TLA autorisées  : Aucune" & vbCrLf
                    End Select
                End If
                rs.Close()
                rs = Nothing
                ' Fields 2 to 10 are per-practitioner counters. Field 7 is not displayed here, but
                ' TLA_CompterInfosStockees adds it up.
                infos = infos & vbTab & "Données bénéficiaires stockées : " & IdentTLA.Champ(2) & vbCrLf
                infos = infos & vbTab & "FSE créées sur le TLA : " & IdentTLA.Champ(3) & vbCrLf
                infos = infos & vbTab & "FSE PdT (Poste de Travail) : " & IdentTLA.Champ(4) & vbCrLf
                infos = infos & vbTab & "FSE PdT sécurisées : " & IdentTLA.Champ(5) & vbCrLf
                infos = infos & vbTab & "FSE PdT partiellement sécurisées : " & IdentTLA.Champ(6) & vbCrLf
                infos = infos & vbTab & "DRE PdT : " & IdentTLA.Champ(8) & vbCrLf
                infos = infos & vbTab & "DRE PdT sécurisées : " & IdentTLA.Champ(9) & vbCrLf
                infos = infos & vbTab & "DRE PdT partiellement sécurisées : " & IdentTLA.Champ(10) & vbCrLf
            End If
        Next

        frmInfo.Text = "Informations sur le TLA connecté"
        frmInfo.Texte.Text = infos
        frmInfo.ShowDialog()

    End Sub

    ''' <summary>
    ''' Writes the FSE header group to the connected reader with the same three calls as
    ''' TLA_CreerNouveau. tranche is only read and is formatted on three digits, so 7 becomes '007'.
    ''' A failed load call shows the value to enter manually, and nothing is reported back to the
    ''' caller.
    ''' </summary>
    Public Sub TLA_DefinirTrancheFSE(ByRef tranche As Short)
        Dim ret As Integer
        Dim IdentTLA As New GroupeSV

            ' Préparation du champ d'entête FSE
            IdentTLA.SupprimerChamps()
            IdentTLA.TypeDeGroupe = 200
            IdentTLA.AjouterChamp(Chr(0) & Chr(0) & Chr(160) & Chr(5) & Chr(128) & Chr(3) & VB6.Format(tranche, "000"))

            ' Initialisation du cycle de lecture/écriture
            ret = FISISV_TLA_CommencerZoneEntree()
            TrapSSVError(ret)

            ' Complètement de la zone d'entrée du TLA
            ret = FISISV_TLA_CompleterZoneEntree(IdentTLA.Buffer, IdentTLA.Taillebuffer)
            TrapSSVError(ret)

            ' Lancement de la commande de chargement du TLA
            ret = FISISV_TLA_ChargerDonneesTLA(G_resVitale)
            TrapSSVError(ret)

            If ret = 0 Then
                'transaction sans problème, on enregistre le tla
            Else
                MsgBox("TransCAM n'a pas pu initialiser l'entête FSE sur ce TLA." & vbCrLf _
                     & "Essayez de procéder à cette initialisation manuellement." & vbCrLf _
                     & vbCrLf _
                     & "Il est conseillé d'utiliser la valeur : " & VB6.Format(tranche, "000"), _
                       MsgBoxStyle.Exclamation, TLA_TITRE)
            End If


    End Sub

    ''' <summary>
    ''' Maps the functional type to a label through Val, so '3' and '03' both give the combined
    ''' label. Any other value, such as 5 or an empty string, is returned as the raw text it was
    ''' given.
    ''' </summary>
    Public Function TLA_LibelleTypeFonctionnel(ByVal typefonct As String) As String
        Select Case Val(typefonct)
            Case 1
                TLA_LibelleTypeFonctionnel = "Prescripteurs"
            Case 2
                TLA_LibelleTypeFonctionnel = "Auxilliaires Médicaux"
            Case 3
                TLA_LibelleTypeFonctionnel = "Prescripteurs & Auxilliaires Médicaux"
            Case 4
                TLA_LibelleTypeFonctionnel = "Pharmaciens"
            Case Else
                TLA_LibelleTypeFonctionnel = typefonct
        End Select
    End Function

    ' Identifie le TLA connecté, retourne son codeTLA ou 0
    Public Function TLA_IdentifierCourant() As Integer
        ' Returns the codeTLA of the non-deleted row that matches all four reader values:
        ' identification, version, serial and range. It returns 0 and logs when no row matches,
        ' and -1 when identification fails or the lookup raises an error. There is no retry on
        ' 1024 here.
        Dim ret As Integer
        Dim res As String
        Dim IdentTLA As New GroupeSV
        Dim noserie As String
        Dim rs As DAO.Recordset
        rs = Nothing

        ' Test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        If ret = 0 Then

            res = New String(" ", 1000)
            ret = FISISV_RecupStruct(0, res, 1000)

            IdentTLA.SupprimerChamps()
            IdentTLA.Buffer = res

            If IdentTLA.Champ(2) = "" Then

                If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) Then
                    IdentTLA.Champ(2) = Format(GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini), "####0")
                End If

            End If

            ' Errors from the query onward go to Bug. It shows the four values read from the
            ' reader in a critical message and returns -1.
            On Error GoTo Bug
            rs = bdd.OpenRecordset("select * from tla" _
                                   & " where supprime = false" _
                                   & " and identTLA = '" & Replace(IdentTLA.Champ(0), "'", "''") & "'" _
                                   & " and versionLogiciel = '" & Replace(IdentTLA.Champ(1), "'", "''") & "'" _
                                   & " and numeroSerie = '" & Replace(IdentTLA.Champ(2), "'", "''") & "'" _
                                   & " and enteteNumeroFse = " & Val(IdentTLA.Champ(4)))
            ' The range is compared numerically through Val in the query, so field '013' matches a
            ' stored 13.
            If rs.EOF Then
                TLA_IdentifierCourant = 0
                Log("TLA non trouvé : '" & IdentTLA.Champ(0) _
                    & "' versionlog : '" & IdentTLA.Champ(1) _
                    & "'  numeroSerie = '" & IdentTLA.Champ(2) _
                    & "'  enteteNumeroFse = '" & Val(IdentTLA.Champ(4)) _
                    & "'")
            Else
                TLA_IdentifierCourant = rs.Fields("codeTLA").Value
            End If
            rs.Close()
            rs = Nothing
        Else
            Return (-1)
        End If

        Exit Function
Bug:
        noserie += "Erreur : impossible d'identifier le TLA connecté, il a probablement renvoyé des informations incorrectes." & vbCrLf
        noserie += "Vous devez impérativement corrigez le paramétrage de ce TLA avant de l'utiliser." & vbCrLf & vbCrLf
        noserie += "Identification : " & IdentTLA.Champ(0) & vbCrLf
        noserie += "Version logiciel : " & IdentTLA.Champ(1) & vbCrLf
        noserie += "Numéro de série : " & IdentTLA.Champ(2) & vbCrLf
        noserie += "Entête FSE : " & IdentTLA.Champ(4) & vbCrLf

        MsgBox(noserie, MsgBoxStyle.Critical)
        TLA_IdentifierCourant = -1
    End Function

    ''' <summary>
    ''' Classifies one registered reader, deleted or not, from the first four characters of
    ''' identTLA, made case-insensitive by UCase. 'SV13' gives eConfigTLA_130 and 'SV14' gives
    ''' eConfigTLA_140. Any other prefix gives eConfigTLA_NADA, as does an unknown id, which is also
    ''' logged.
    ''' </summary>
    Public Function TLA_ConfigTLA(ByRef id As Integer) As eConfigTLA
        Dim rs As DAO.Recordset
        TLA_ConfigTLA = eConfigTLA.eConfigTLA_NADA

        rs = bdd.OpenRecordset("select * from TLA where codeTLA =" & id)
        If rs.EOF = False Then
            If Left(UCase(rs.Fields("identtla").Value), 4) = "SV13" Then
                TLA_ConfigTLA = eConfigTLA.eConfigTLA_130
            End If

            If Left(UCase(rs.Fields("identtla").Value), 4) = "SV14" Then
                TLA_ConfigTLA = eConfigTLA.eConfigTLA_140
            End If
        Else
            Log("CONFIG TLA NON TROUVE : " & Trim(Str(id)))
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Adds fields 3 and 7 over every practitioner structure of the connected reader. For example,
    ''' two practitioners with values (3, 1) and (0, 2) give 6. Neither the identification result
    ''' nor structure 0 is checked before field 5 is used as the loop bound.
    ''' </summary>
    Public Function TLA_CompterInfosStockees() As Integer
        Dim i As Short
        Dim ret As Integer
        Dim nbpraticiens As Integer
        Dim res As String
        Dim IdentTLA As New GroupeSV

        '-------------------------------------------------------------------------------------------------------------------------
        ' test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement
        '-------------------------------------------------------------------------------------------------------------------------
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        res = New String(" ", 1000)
        ret = FISISV_RecupStruct(0, res, 1000)

        ' Identification du lecteur ok

        IdentTLA.SupprimerChamps()
        IdentTLA.Buffer = res

        TLA_CompterInfosStockees = 0
        nbpraticiens = Val(IdentTLA.Champ(5))

        For i = 1 To nbpraticiens
            res = New String(" ", 1000)
            ret = FISISV_RecupStruct(i, res, 1000)
            If ret > 0 Then
                IdentTLA.SupprimerChamps()
                IdentTLA.Buffer = res

                TLA_CompterInfosStockees += Val(IdentTLA.Champ(3))
                TLA_CompterInfosStockees += Val(IdentTLA.Champ(7))
            End If
        Next

    End Function

    ''' <summary>
    ''' Runs a full visit return for one practitioner. It unloads beneficiaries first, then PdT
    ''' invoices when the practitioner's level is 2, then TLA invoices unless the reader type is 5,
    ''' and finally shows a summary built from the counters. The praticien row is read with the
    ''' global identtableprat, while nops, nofact and noserietla are passed on to the unloading
    ''' routines.
    ''' </summary>
    Public Sub TLA_RetourVisite(ByVal nops As Integer, ByVal nofact As String, ByVal noserietla As String, ByVal bAvecSuppression As Boolean)
        Dim res As String
        Dim rs As DAO.Recordset
        Dim typetla As Short
        rs = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat)

        ' All counters are zeroed so the summary reflects this run only. Each unloading routine
        ' also zeroes its own counters on error, so a failed step shows 0 rather than partial
        ' counts.
        TLA_RetourVisite_fse_pdt_secur = 0
        TLA_RetourVisite_fse_pdt_part_secur = 0
        TLA_RetourVisite_dre_pdt_secur = 0
        TLA_RetourVisite_dre_pdt_part_secur = 0
        TLA_RetourVisite_fse_tla_secur = 0
        TLA_RetourVisite_dre_tla_secur = 0
        TLA_RetourVisite_fse_pdt_a_recharger = 0
        TLA_RetourVisite_dre_pdt_a_recharger = 0
        TLA_RetourVisite_beneficiaires = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The shared VITALE state is cleared and benec reset before and after the run, because the
        ' beneficiary unloading fills that state for each beneficiary.
        enleve_vitale()
        benec = 0

        ' The 1.40 rights constants are the default. TLA_DechargerDonneesBeneficiaires may switch
        ' to the other set after reading its first structure.
        ChargerConstCommeDroitsVitaleUnQuarante()
        Log("Démarrage de la procédure de retour visite TLA, PS =" & nofact & ", NoSérie=" & noserietla)

        'Décharge des donnees bénéficiaires
        TLA_DechargerDonneesBeneficiaires(nofact, bAvecSuppression)

        'Decharge des factures du PdT
        If TLA_FonctionsAutorisees(rs.Fields("idps").Value, False, True) = 2 Then

            ' TLA_FonctionsAutorisees is evaluated here and twice more for the summary, each time
            ' with the reader type check, so each call sends its own identification to the reader.
            TLA_DechargerFacturesPdT(nops, nofact, noserietla, bAvecSuppression)

        End If

        'Decharge des factures du TLA
        If TLA_LireType() <> 5 Then
            ' TLA_LireType sends one more identification. Reader type 5 skips the unloading of
            ' invoices created on the reader.
            TLA_DechargerFacturesTLA(nops, nofact, noserietla, bAvecSuppression)
        End If

        Log("Fin de la procédure de retour visite TLA")

        enleve_vitale()
        benec = 0

        initnoufds()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        res = ""

        res = "Traitement de retour visite terminé : " & vbCrLf & vbCrLf


        ' The PdT lines appear only for level 2, the same condition that decided whether PdT
        ' invoices were unloaded.
        If TLA_FonctionsAutorisees(rs.Fields("idps").Value, False, True) = 2 Then
            res = res & "FSE PdT signées : " & TLA_RetourVisite_fse_pdt_secur & vbCrLf
            res = res & "DRE PdT signées : " & TLA_RetourVisite_dre_pdt_secur & vbCrLf
            res = res & vbCrLf
            res = res & "FSE PdT pré-signées : " & TLA_RetourVisite_fse_pdt_part_secur & vbCrLf
            res = res & "DRE PdT pré-signées : " & TLA_RetourVisite_dre_pdt_part_secur & vbCrLf
            res = res & vbCrLf
        End If

        res = res & "FSE TLA signées : " & TLA_RetourVisite_fse_tla_secur & vbCrLf
        res = res & vbCrLf

        If TLA_FonctionsAutorisees(rs.Fields("idps").Value, False, True) = 2 Then
            res = res & "FSE PdT à recharger dans le TLA : " & TLA_RetourVisite_fse_pdt_a_recharger & vbCrLf
            res = res & "DRE PdT à recharger dans le TLA : " & TLA_RetourVisite_dre_pdt_a_recharger & vbCrLf
            res = res & vbCrLf
        End If

        res = res & "Données bénéficiaires : " & TLA_RetourVisite_beneficiaires & vbCrLf
        res = res & vbCrLf

        MsgBox(res, MsgBoxStyle.Information, "TransCAM")
        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Unloads only beneficiary data, with the same card-state clearing, cursor handling and rights
    ''' constants as TLA_RetourVisite. Its message reports TLA_RetourVisite_beneficiaires alone.
    ''' </summary>
    Public Sub TLA_DechargementBeneficiaires(ByVal nops As Integer, ByRef nofact As String, _
                                             ByRef noserietla As String, ByRef bAvecSuppression As Boolean)
        Dim res As String

        TLA_RetourVisite_beneficiaires = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        enleve_vitale()
        benec = 0

        ChargerConstCommeDroitsVitaleUnQuarante()
        Log("Démarrage de la procédure de déchargement des bénéficiaires, PS =" & nofact & ", NoSérie=" & noserietla)

        'Décharge des donnees bénéficiaires
        TLA_DechargerDonneesBeneficiaires(nofact, bAvecSuppression)

        Log("Fin de la procédure de déchargement des bénéficiaires")

        enleve_vitale()
        benec = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        res = ""

        res = "Traitement de déchargement des bénéficiaires terminé : " & vbCrLf & vbCrLf

        res = res & "Données bénéficiaires : " & TLA_RetourVisite_beneficiaires & vbCrLf
        res = res & vbCrLf

        MsgBox(res, MsgBoxStyle.Information, "TransCAM")

    End Sub

    ''' <summary>
    ''' Sends the beneficiary unload command and walks the returned structures. It creates or
    ''' updates one patient per beneficiary, together with its complementary data. When
    ''' bAvecSuppression is set, it then erases the beneficiary area of the reader. Errors outside
    ''' the per-patient loop jump to Bug, which zeroes the beneficiary counter.
    ''' </summary>
    Public Sub TLA_DechargerDonneesBeneficiaires(ByVal nofact As String, ByVal bAvecSuppression As Boolean)

        Dim ret, i As Integer
        Dim res As String
        Dim IdentTLA As New GroupeSV

        Dim donneesCompTLA() As SSVBloc
        Dim tabss As Short
        Dim ind As Short
        Dim i_nfds As Short

        ' ----------------- DECHARGEMENT DES DONNEES BENEFICIAIRES -----------------------

        On Error GoTo Bug

        ' Lancement de la commande de déchargement de données bénéficiaires
        ret = FISISV_TLA_DechargerBeneficiaires(G_resCPS, G_resVitale, codepin, nofact)
        ' On 1024 the command is repeated once after a DoEvents loop. If the command still fails
        ' after that, the sub returns at the Else branch without touching the counter.
        If ret = 1024 Then
            For i = 1 To 10000
                System.Windows.Forms.Application.DoEvents()
            Next i
            ret = FISISV_TLA_DechargerBeneficiaires(G_resCPS, G_resVitale, codepin, nofact)
        End If
        TrapSSVError(ret)

        Wait(tempsattentelongapreslecteur)

        If ret = 0 Then

            'parcourir le buffer
            tabss = 0
            ' tabss counts structures from 0 until a read returns -4. The return for structure 0
            ' picks the rights constants: 40 selects ChargerConstCommeDroitsVitale, and any other
            ' value keeps the 1.40 set.
            Do
                ' Récupération des informations lues
                res = New String(" ", 32000)
                ret = FISISV_RecupStruct(tabss, res, 32000)

                If tabss = 0 Then
                    If ret = 40 Then
                        ChargerConstCommeDroitsVitale()
                    Else
                        ChargerConstCommeDroitsVitaleUnQuarante()
                    End If
                End If

                If ret = -4 Then
                    ' Fin de la lecture TabSs
                Else
                    IdentTLA.Buffer = res

                    ' Only a group of type 101 or 40 starts a set. TLA_TraiterUnBeneficiaire reads
                    ' forward from that index on its own, while this loop still steps through the
                    ' following structures one at a time and ignores their other group types.
                    If IdentTLA.TypeDeGroupe = 101 Or IdentTLA.TypeDeGroupe = 40 Then
                        'on se met sur la carte vitale pour stocker temporairement les données reçues
                        ind = 0

                        ' The complementary-data array is reset to one unused slot 0 and ind to 0.
                        ' TLA_TraiterUnBeneficiaire appends from index 1 and leaves ind equal to
                        ' the number of blocks collected.
                        ReDim donneesCompTLA(0)

                        If TLA_TraiterUnBeneficiaire(tabss, donneesCompTLA, ind) Then
                            ' indbvit is the number of beneficiary blocks
                            ' TLA_TraiterUnBeneficiaire loaded. Only beneficiaries with more than
                            ' 10 fields are written to the patient base.
                            For i_nfds = 1 To indbvit
                                ' Error trapping is off around each patient write, so a failure
                                ' there goes to the caller instead of zeroing the counter.
                                ' Trapping to Bug is restored at the end of each pass.
                                On Error GoTo 0
                                If VITALE.benef(i_nfds).FieldsCount > 10 Then
                                    rechercher_patient_vitale(i_nfds)
                                    ' VITALE_MODE_TLA is set only while the patient is created or
                                    ' updated, and cleared right after.
                                    VITALE_MODE_TLA = True
                                    If dyna_patient.EOF Then
                                        Log("Déchargement bénéficiaire : " & VITALE.benef(i_nfds).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(i_nfds).Fields(VITALE_PRENOM) & " (Création)")
                                        creer_patient(i_nfds)
                                    Else
                                        Log("Déchargement bénéficiaire : " & dyna_patient.Fields("nomassu").Value & " " & dyna_patient.Fields("prenomassu").Value & " (Mise à jour)")
                                        misajour_patient(i_nfds)
                                    End If
                                    ' TLA_MAJ_DonneesComp then receives the whole set's
                                    ' complementary blocks for each written beneficiary, and works
                                    ' on dyna_patient as the patient calls above left it.
                                    VITALE_MODE_TLA = False

                                    'maj donneescomp
                                    TLA_MAJ_DonneesComp(donneesCompTLA, ind)
                                End If
                                On Error GoTo Bug
                            Next

                        End If
                        ' Counted for every set start that is reached, including those where
                        ' TLA_TraiterUnBeneficiaire returned False.
                        TLA_RetourVisite_beneficiaires += 1

                    End If

                End If
                tabss = tabss + 1
            Loop Until ret = -4

        Else

            Exit Sub

        End If

        ' Efface le TLA sur la CdC
        If bAvecSuppression Then

            Wait(tempsattentelongapreslecteur)
            ' The erase needs the CPS check. -1 (card removed) and -2 (new card refused) jump to
            ' Bug and zero the counter; 0 and 1 continue to the erase.
            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf _
                           & "Veuillez réintroduire la bonne carte", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case 0
                Case 1
            End Select

            ' Erases the beneficiary area ('BEN') of the reader. The result is not checked and is
            ' not retried.
            ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "BEN")
            Wait(tempsattentelongapreslecteur)
        Else
            ' Without bAvecSuppression the beneficiaries stay on the reader, and only this warning
            ' is shown.
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerDonneesBeneficiaires")
        End If

        Exit Sub
Bug:
        If Err.Number Then
            Erreur("Erreur rencontrée dans la fonction TLA_DechargerDonneesBeneficiaires")
        End If
        TLA_RetourVisite_beneficiaires = 0

    End Sub

    ''' <summary>
    ''' Writes one beneficiary's complementary TLA data. It flags dyna_patient as recovered and
    ''' deletes the patient's periodecodecouv rows. It then rebuilds those rows from blocks 41 and
    ''' 106 and copies context fields from blocks 42 or 110. Slot 0 of donneesCompTLA is skipped:
    ''' the loop runs from 1 to nbdonneesCompTLA.
    ''' </summary>
    Public Sub TLA_MAJ_DonneesComp(ByVal donneesCompTLA() As SSVBloc, ByVal nbdonneesCompTLA As Short)
        Dim i, j, k As Short
        Dim idpatient As Integer
        Dim rs As DAO.Recordset

        ' 02-2007 : Modif select status
        dyna_patient.MoveFirst()
        ' dyna_patient is moved to its first record, so the row edited is the first one of the
        ' current patient result set. The edit and the period inserts share this DAO transaction.
        DAODBEngine_definst.BeginTrans()
        dyna_patient.Edit()
        dyna_patient.Fields("tla_recup").Value = True
        ' Gestion des droits complémentaires
        idpatient = dyna_patient.Fields("identifiant").Value
        'Suppress data on periodecodeCouverture table
        base_patient.Execute("delete from periodecodecouv where idpatient = " & idpatient)
        ' Earlier periods are deleted just above, so afterwards the table holds only the periods
        ' from this unload. Querying id = 0 gives an empty recordset that is used only to append
        ' rows.
        rs = base_patient.OpenRecordset("select * from periodecodecouv where id = 0")

        For i = 1 To nbdonneesCompTLA
            Select Case donneesCompTLA(i).Type
                ' Type 41 holds three counted lists. Field 9 counts pairs to skip, the next field
                ' counts more pairs to skip, and the field after that counts four-field periods
                ' (start, end, codeald, codesitu). With field 9 = 1, field 12 = 0 and field 13 =
                ' 2, periods are read from fields 14–17 and 18–21.
                Case 41
                    j = 9
                    For k = 1 To CInt(donneesCompTLA(i).Fields(j))
                        j += 2
                    Next k
                    j += 1
                    For k = 1 To CInt(donneesCompTLA(i).Fields(j))
                        j += 2
                    Next k
                    j += 1
                    For k = 1 To CInt(donneesCompTLA(i).Fields(j))
                        rs.AddNew()
                        rs.Fields("idpatient").Value = idpatient
                        j += 1
                        rs.Fields("datedebut").Value = DateSSV2Date(donneesCompTLA(i).Fields(j))
                        j += 1
                        rs.Fields("datefin").Value = DateSSV2Date(donneesCompTLA(i).Fields(j))
                        j += 1
                        rs.Fields("codeald").Value = donneesCompTLA(i).Fields(j)
                        j += 1
                        rs.Fields("codesitu").Value = donneesCompTLA(i).Fields(j)
                        rs.Update()
                    Next k
                ' Types 42 and 110 fill the same seven context columns from fields 0 to 6. Type 42
                ' clears tla_zoneamc, while 110 copies it from field 7. When both are present, the
                ' later block in the array wins.
                Case 42
                    dyna_patient.Fields("tla_datelecture").Value = DateSSV2Date(donneesCompTLA(i).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(i).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(i).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = DateSSV2Date(donneesCompTLA(i).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = DateSSV2Date(donneesCompTLA(i).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = DateSSV2Date(donneesCompTLA(i).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(i).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = ""
                Case 110
                    dyna_patient.Fields("tla_datelecture").Value = DateSSV2Date(donneesCompTLA(i).Fields(0))
                    dyna_patient.Fields("tla_typecontexte").Value = donneesCompTLA(i).Fields(1)
                    dyna_patient.Fields("tla_accidentdc").Value = donneesCompTLA(i).Fields(2)
                    dyna_patient.Fields("tla_dateaccdc").Value = DateSSV2Date(donneesCompTLA(i).Fields(3))
                    dyna_patient.Fields("tla_datemater").Value = DateSSV2Date(donneesCompTLA(i).Fields(4))
                    dyna_patient.Fields("tla_dateacctrav").Value = DateSSV2Date(donneesCompTLA(i).Fields(5))
                    dyna_patient.Fields("tla_noacctrav").Value = donneesCompTLA(i).Fields(6)
                    dyna_patient.Fields("tla_zoneamc").Value = donneesCompTLA(i).Fields(7)
                ' Type 106 adds exactly one period, taken from fields 0 to 3, with dates converted
                ' by DateSSV2Date.
                Case 106
                    ' Mise à jour des droits complémantaire sur nouvelle note 'periodecodecouv'
                    rs.AddNew()
                    rs.Fields("idpatient").Value = idpatient
                    rs.Fields("datedebut").Value = DateSSV2Date(donneesCompTLA(i).Fields(0))
                    rs.Fields("datefin").Value = DateSSV2Date(donneesCompTLA(i).Fields(1))
                    rs.Fields("codeald").Value = donneesCompTLA(i).Fields(2)
                    rs.Fields("codesitu").Value = donneesCompTLA(i).Fields(3)
                    rs.Update()
            End Select

        Next

        ' The patient edit opened before the loop is saved only here, just before the commit, so
        ' the flag, the context fields and the periods are committed together.
        dyna_patient.Update()
        DAODBEngine_definst.CommitTrans()
        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Brings back to the PC every workstation invoice that was loaded into this reader for
    ''' practitioner nops. Each invoice is sent back to the reader, and the reply says whether it
    ''' was fully signed, partially signed or not processed. All database changes share one
    ''' transaction, which is committed only when the erase step is reached and is rolled back
    ''' otherwise.
    ''' </summary>
    Public Sub TLA_DechargerFacturesPdT(ByRef nops As Integer, ByRef nofact As String, ByRef noserietla As String, ByRef bAvecSuppression As Boolean)

        Dim dernier, ret As Integer
        Dim res As String
        Dim rsstockage As DAO.Recordset
        Dim rsstockagefse As DAO.Recordset
        Dim fseSSV As New GroupeSV
        Dim fsebloc As New GroupeSV

        rsstockagefse = Nothing
        Dim nostocks(0) As Integer

        'mettre les factures déchargées en suivi complet
        DAODBEngine_definst.BeginTrans()

        ' From here on, any error jumps to Bug, which rolls back the transaction opened just
        ' above.
        On Error GoTo Bug

        ' ----------------- DECHARGEMENT DES FACTURES DU PDT -----------------------

        ' Factures du PdT chargées dans ce TLA
        rsstockage = bdd.OpenRecordset("select * from stockage_des where SDES_CODE_PRATICIEN = " & nops _
                                       & " and SDES_EMPLACEMENT_FACTURE = 'TLA' and SDES_ETAT_TLA = 1 and SDES_NO_SERIE_TLA = '" & Replace(noserietla, "'", "''") _
                                       & "' and SDES_ANNULEE = False")

        ' The storages looped over are those for this practitioner whose invoice sits on a TLA, in
        ' state 1 (TLA_ETAT_CHARGEE), with this reader's serial and not cancelled.
        Do While Not rsstockage.EOF

            ' Only the signed blocks of the storage are considered, in sfse_code order.
            rsstockagefse = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & rsstockage.Fields("SDES_CODE").Value & " and SFSE_SIGNEE = true order by sfse_code")

            Do While Not rsstockagefse.EOF

                fseSSV.Buffer = rsstockagefse.Fields("SFSE_SSVBLOC").Value

                ' Only blocks of group type 156 or 166 are pushed to the reader's input zone
                ' before the unload command, which then works on that invoice.
                If fseSSV.TypeDeGroupe = 156 Or fseSSV.TypeDeGroupe = 166 Then

                    ' Initialisation du cycle de lecture/écriture
                    ret = FISISV_TLA_CommencerZoneEntree()

                    ' Complètement de la zone d'entrée du TLA
                    ret = FISISV_TLA_CompleterZoneEntree(fseSSV.Buffer, fseSSV.Taillebuffer)

                    ' Lancement de la commande de déchargement des factures du PdT
                    ret = FISISV_TLA_DechargerFacturesPdT(G_resCPS, G_resVitale, codepin, nofact)
                    ' On 1024 the command is repeated once after a DoEvents loop.
                    If ret = 1024 Then

                        For i As Integer = 1 To 10000
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        ret = FISISV_TLA_DechargerFacturesPdT(G_resCPS, G_resVitale, codepin, nofact)

                    End If
                    TrapSSVError(ret)

                    Wait(tempsattentelongapreslecteur)

                    ' Any non-zero result after the retry aborts the whole run through Bug, which
                    ' rolls back every storage already handled.
                    If ret = 0 Then

                        ' Récupération des informations lues
                        res = New String(" ", 32000)
                        ret = FISISV_RecupStruct(0, res, 32000)

                        ' -4 on structure 0 means no reply, handled in the Else branch as an
                        ' invoice to reload. 153/163 are the fully signed replies and 154/164 the
                        ' partially signed ones; 153 and 154 count as FSE, 163 and 164 as DRE. Any
                        ' other value changes nothing.
                        If ret <> -4 Then

                            Select Case ret

                                Case 153, 163

                                    ' The stored groups of this storage are removed (last argument
                                    ' 0) before the new signed block is appended. The storage
                                    ' moves to state 2, at location PDT, with the lot from field 1
                                    ' and the TLA invoice number from field 3.
                                    fseSSV.Buffer = res

                                    'update ou ajout dans bdd
                                    rsstockage.Edit()

                                    ' Si la fse a été stockée
                                    StockageSupprimerGroupe(bdd, "stockage", rsstockage.Fields("sdes_code").Value, True, 0)

                                    rsstockage.Fields("SDES_REGROUP_LOT").Value = UCase(fseSSV.Champ(1))
                                    rsstockage.Fields("SDES_NO_FACT_TLA").Value = Val(fseSSV.Champ(3))
                                    rsstockage.Fields("SDES_ETAT_TLA").Value = TLA_ETAT_DECHARGEE
                                    rsstockage.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"

                                    rsstockage.Fields("SDES_TYPE_FSE").Value = "E"
                                    rsstockage.Update()

                                    fsebloc.SupprimerChamps()

                                    ' The new block has type 150 for an FSE or 160 for a DRE. It
                                    ' holds field 1, the lot, followed by field 0.
                                    If ret = 153 Then
                                        fsebloc.TypeDeGroupe = 150
                                        TLA_RetourVisite_fse_pdt_secur += 1
                                        Log("Déchargement FSE PdT sécurisée : " & Val(fseSSV.Champ(3)))
                                    Else
                                        fsebloc.TypeDeGroupe = 160
                                        TLA_RetourVisite_dre_pdt_secur += 1
                                        Log("Déchargement DRE PdT sécurisée : " & Val(fseSSV.Champ(3)))
                                    End If

                                    fsebloc.AjouterChamp(fseSSV.Champ(1))
                                    fsebloc.AjouterChamp(fseSSV.Champ(0))

                                    rsstockagefse.AddNew()

                                    rsstockagefse.Fields("SFSE_CODE_STOCK").Value = rsstockage.Fields("SDES_CODE").Value
                                    rsstockagefse.Fields("SFSE_SIGNEE").Value = True
                                    rsstockagefse.Fields("SFSE_SSVBLOC").Value = Trim(fsebloc.Buffer)
                                    rsstockagefse.Update()

                                    ' nostocks grows by one for each unloaded storage, starting at
                                    ' index 1, because slot 0 is there from the declaration.
                                    dernier = UBound(nostocks) + 1
                                    ReDim Preserve nostocks(dernier)
                                    nostocks(dernier) = rsstockage.Fields("SDES_CODE").Value

                                Case 154, 164

                                    ' Partially signed: the reply itself is stored trimmed as a
                                    ' signed block, and SDES_TYPE_FSE becomes 'D' instead of 'E'.
                                    fseSSV.Buffer = res

                                    'update ou ajout dans bdd
                                    rsstockage.Edit()

                                    'le stockage doit toujours exister
                                    StockageSupprimerGroupe(bdd, "stockage", rsstockage.Fields("sdes_code").Value, True, 0)

                                    rsstockage.Fields("SDES_REGROUP_LOT").Value = UCase(fseSSV.Champ(1))
                                    rsstockage.Fields("SDES_NO_FACT_TLA").Value = Val(fseSSV.Champ(3))
                                    rsstockage.Fields("SDES_ETAT_TLA").Value = TLA_ETAT_DECHARGEE
                                    rsstockage.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"
                                    rsstockage.Fields("SDES_TYPE_FSE").Value = "D"
                                    rsstockage.Update()

                                    If ret = 154 Then
                                        Log("Déchargement FSE PdT partiellement sécurisée : " & Val(fseSSV.Champ(3)))
                                        TLA_RetourVisite_fse_pdt_part_secur += 1
                                    Else
                                        Log("Déchargement DRE PdT partiellement sécurisée : " & Val(fseSSV.Champ(3)))
                                        TLA_RetourVisite_dre_pdt_part_secur += 1
                                    End If

                                    rsstockagefse.AddNew()

                                    rsstockagefse.Fields("SFSE_CODE_STOCK").Value = rsstockage.Fields("SDES_CODE").Value
                                    rsstockagefse.Fields("SFSE_SIGNEE").Value = True
                                    rsstockagefse.Fields("SFSE_SSVBLOC").Value = Trim(res)
                                    rsstockagefse.Update()

                                    dernier = UBound(nostocks) + 1
                                    ReDim Preserve nostocks(dernier)

                                    'le numero de stockage
                                    nostocks(dernier) = rsstockage.Fields("SDES_CODE").Value

                            End Select

                        Else
                            ' La facture n'a pas été traitée sur le TLA : elle est à recharger
                            rsstockage.Edit()
                            ' Not processed on the reader: the storage goes back to state 0 with
                            ' no serial and no TLA invoice number, and its 156 and 166 blocks are
                            ' removed so it can be loaded again. The counter used depends on the
                            ' type of the block that was sent.
                            rsstockage.Fields("SDES_ETAT_TLA").Value = 0
                            rsstockage.Fields("SDES_NO_SERIE_TLA").Value = ""
                            rsstockage.Fields("SDES_NO_FACT_TLA").Value = 0
                            rsstockage.Update()

                            StockageSupprimerGroupe(bdd, "stockage", rsstockage.Fields("sdes_code").Value, True, 156)
                            StockageSupprimerGroupe(bdd, "stockage", rsstockage.Fields("sdes_code").Value, True, 166)

                            If fseSSV.TypeDeGroupe = 156 Then
                                Log("FSE non sécurisée à recharger : " & rsstockage.Fields("SDES_CODE").Value)
                                TLA_RetourVisite_fse_pdt_a_recharger += 1
                            Else
                                Log("DRE non sécurisée à recharger : " & rsstockage.Fields("SDES_CODE").Value)
                                TLA_RetourVisite_dre_pdt_a_recharger += 1
                            End If
                        End If

                    Else
                        GoTo Bug
                    End If

                End If

                rsstockagefse.MoveNext()
            Loop
            rsstockagefse.Close()
            rsstockagefse = Nothing

            rsstockage.MoveNext()
        Loop

        ' Efface le TLA sur la CdC
        If bAvecSuppression Then

            ' The CPS check must pass before the commit. -1 or -2 jump to Bug and roll everything
            ' back.
            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf _
                           & "vous devez saisir un code porteur valide", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case 0
                Case 1
            End Select


            'valider la transaction 
            DAODBEngine_definst.CommitTrans()

            ' The commit above comes before this erase, so the unloaded invoices stay in the
            ' database even if erasing the 'PDT' area fails. That result is not checked after its
            ' single retry.
            ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "PDT")

            If ret = 1024 Then
                For i As Integer = 1 To 10000
                    System.Windows.Forms.Application.DoEvents()
                Next
                ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "PDT")
            End If

            Wait(tempsattentelongapreslecteur)

        Else
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesPdT")
            ' Without the erase everything is rolled back, so the storages stay in state 1 while
            ' the invoices remain on the reader.
            DAODBEngine_definst.Rollback()
        End If


        rsstockage.Close()
        rsstockage = Nothing

        If Not IsNothing(rsstockagefse) Then
            rsstockagefse.Close()
            rsstockagefse = Nothing
        End If

        Exit Sub
Bug:
        If Err.Number Then
            Erreur("Erreur rencontrée dans la fonction TLA_DechargerFacturesPdT")
        End If
        ' The message is shown only when Err.Number is set, so jumps from the CPS check show only
        ' their own message. In every case the transaction is rolled back and all PdT counters are
        ' zeroed.
        DAODBEngine_definst.Rollback()
        TLA_RetourVisite_fse_pdt_a_recharger = 0
        TLA_RetourVisite_dre_pdt_a_recharger = 0
        TLA_RetourVisite_fse_pdt_secur = 0
        TLA_RetourVisite_dre_pdt_secur = 0
        TLA_RetourVisite_fse_pdt_part_secur = 0
        TLA_RetourVisite_dre_pdt_part_secur = 0
    End Sub

    ''' <summary>
    ''' Returns the reader's serial number, or the FORCAGE_DEBUG/SerieTLA override when the reader
    ''' gives none. It returns an empty string if identification still fails after one retry. A
    ''' DoEvents loop runs before the first call and again before the retry.
    ''' </summary>
    Public Function TLA_RecupererNoSerie() As String
        Dim ret, i As Integer
        Dim IdentTLA As New GroupeSV
        Dim res As String

        ' attente
        for i = 1 to 10000
            system.windows.forms.Application.DoEvents
        next


        ' Test de la CdC du TLA pour identifier précisément son type et le mode de fonctionnement
        ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)

        If ret = 1024 Then
            for i = 1 to 10000
                system.windows.forms.Application.DoEvents
            next
            ret = FISISV_TLA_IdentifierTLA(G_resVitale, TLA_VERSIONCDC)
        End If
        TrapSSVError(ret)

        If ret <> 0 Then
            Return ""
        End If

        Wait(tempsattentelongapreslecteur)

        res = New String(" ", 1000)
        ret = FISISV_RecupStruct(0, res, 1000)

        ' Identification du lecteur ok
        ' ------------ A SUPPRESSION ---------------------------
        IdentTLA.SupprimerChamps()
        IdentTLA.Buffer = res

        ' ------------ FIN DE A SUPPRESSION 
        If IdentTLA.Champ(2) = "" Then

            If GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini) Then
                IdentTLA.Champ(2) = Format(GetPrivateProfileint("FORCAGE_DEBUG", "SerieTLA", 0, tcecini), "####0")
            End If

        End If
        Return IdentTLA.Champ(2)
    End Function

    ''' <summary>
    ''' Unloads the invoices created on the reader itself. Each one is translated by the reader into
    ''' SSV structures and stored as a new storage for practitioner nops, together with its blocks.
    ''' The reader's 'TLA' area is then erased. All inserts share one transaction, started once at
    ''' least one invoice is found and committed just before the erase.
    ''' </summary>
    Public Sub TLA_DechargerFacturesTLA(ByVal nops As Integer, ByVal nofact As String, ByVal noserietla As String, ByVal bAvecSuppression As Boolean)

        Dim ret, dernier, k As Integer
        Dim i, j As Short
        Dim res2 As String
        Dim rsadestinataire As DAO.Recordset
        Dim rsstockage As DAO.Recordset
        Dim rsstockagefse As DAO.Recordset
        Dim rsadestinataire2 As DAO.Recordset
        Dim fseSSV As New GroupeSV
        Dim fseSSVNv As New GroupeSV
        Dim fsebloc As New GroupeSV
        Dim descsto As descsto
        Dim nostocks(0) As Integer
        Dim num_fse_ssv As Integer
        Dim orgadest As String
        Dim centreinfo As String
        Dim res As String
        Dim datestring As String

        Dim nofses() As String
        Dim nbfses As Integer

        orgadest = ""
        centreinfo = ""

        rsstockage = Nothing
        rsadestinataire2 = Nothing
        rsstockagefse = Nothing
        rsadestinataire = Nothing


        nofses = Nothing
        nbfses = 0

        ' ----------------- DECHARGEMENT DES FACTURES DU TLA (TLA du PdT) -----------------------
        On Error GoTo Bug

        ' Lancement de la commande de déchargement des FSE du TLA
        ret = FISISV_TLA_DechargerFseTLA(G_resCPS, G_resVitale, codepin, nofact)
        ' On failure of this command only a log line is written and the counter is zeroed, in the
        ' Else branch at the end.
        TrapSSVError(ret)

        Wait(tempsattentelongapreslecteur)

        descsto = Nothing

        If ret = 0 Then
            i = 0

            ' First pass: structures returning 72 are invoice descriptors, stored trimmed in
            ' nofses from index 1. Other returns are skipped until -4.
            Do
                ' Récupération des informations lues
                res2 = New String(" ", 64000)
                ret = FISISV_RecupStruct(i, res2, 64000)

                Select Case ret
                    Case 72
                        nbfses += 1
                        ReDim Preserve nofses(nbfses)
                        nofses(nbfses) = Trim(res2)
                End Select
                i += 1
            Loop Until ret = -4


            Log("Déchargement factures TLA pour le praticien " & nofact & " : " & nbfses & " factures récupérées")

            If (nbfses > 0) Then

                ' A single append-only recordset serves every stockage_fse insert and is closed
                ' only at the end.
                rsstockagefse = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)

                DAODBEngine_definst.BeginTrans()

                ' For each descriptor, field 4 (the regime, converted by CInt) and fields 5 and 6
                ' (managing fund and centre) are turned into orgadest and centreinfo. An empty
                ' output means the triplet was not resolved.
                For i = 1 To nbfses

                    'recupérer les no d'identification du facurier
                    fseSSV.Buffer = nofses(i)

                    'récupérer caisse et centre gestionnaire
                    'attention : il peut y avoir des centres gest biffés par la CPAM
                    TLA_RechercheOrgadest(CInt(fseSSV.Champ(4)), fseSSV.Champ(5), fseSSV.Champ(6), orgadest, centreinfo)

                    ' Et les mettre dans le bloc
                    fseSSVNv.SupprimerChamps()
                    ' Group 73 sent for translation holds field 1, then orgadest or '000' when it
                    ' was not resolved, then field 0.
                    fseSSVNv.TypeDeGroupe = 73
                    fseSSVNv.AjouterChamp(fseSSV.Champ(1))

                    If Len(orgadest) = 0 Then
                        fseSSVNv.AjouterChamp("000")
                    Else
                        fseSSVNv.AjouterChamp(orgadest)
                    End If

                    fseSSVNv.AjouterChamp(fseSSV.Champ(0)) 'numero de fse de la cpam

                    ' ------------------------------------------------------------------------
                    ' Construction de la FSE ayant nécessité des prestations -
                    ' ------------------------------------------------------------------------

                    ' Initialisation du cycle de lecture/écriture
                    ret = FISISV_TLA_CommencerZoneEntree()

                    ' Complètement de la zone d'entrée du TLA
                    ret = FISISV_TLA_CompleterZoneEntree(fseSSVNv.Buffer, fseSSVNv.Taillebuffer)

                    ' Lancement de la commande de sécurisation
                    ret = FISISV_TLA_TraduireFSE()
                    ' A translation error goes through Bug, which rolls back every invoice already
                    ' stored in this run.
                    TrapSSVError(ret)

                    If ret = 0 Then

                        ' Duplicate check on the TLA invoice number (field 2) across all storages,
                        ' whatever the reader or practitioner. A duplicate only triggers the
                        ' message in the Else branch: nothing is stored, yet the invoice is erased
                        ' from the reader with the others.
                        rsadestinataire = bdd.OpenRecordset("select * from stockage_des where SDES_NO_FACT_TLA = " & Val(fseSSV.Champ(2)), DAO.RecordsetTypeEnum.dbOpenSnapshot)

                        If rsadestinataire.EOF Then
                            ' descsto carries only cleidentps = '0'. The other columns of the
                            ' freshly created storage are filled field by field below.
                            descsto.cleidentps = "0"
                            ' création du stockage
                            num_fse_ssv = CreerStockage(bdd, "stockage", descsto)

                            Wait(3)
                            rsstockage = bdd.OpenRecordset("select * from stockage_des where SDES_CODE = " & num_fse_ssv)
                            rsstockage.Edit()
                            rsstockage.Fields("SDES_CODE_PRATICIEN").Value = nops

                            rsstockage.Fields("SDES_TYPE_FSE").Value = "E"
                            rsstockage.Fields("SDES_FSE_SIGNEE").Value = True
                            ' Indicatif "facture TLA"
                            rsstockage.Fields("SDES_ANNULEE").Value = False
                            rsstockage.Fields("SDES_TYPE_FACTURE").Value = "1"
                            rsstockage.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"
                            rsstockage.Fields("SDES_ETAT_TLA").Value = 0
                            rsstockage.Fields("SDES_NO_FACT_TLA").Value = Val(fseSSV.Champ(2))

                            Log("Déchargement FSE TLA sécurisée : " & Val(fseSSV.Champ(2)))

                            rsstockage.Fields("SDES_NO_SERIE_TLA").Value = noserietla
                            rsstockage.Fields("SDES_NB_CHARG_TLA").Value = 0

                            If Len(centreinfo) = 0 Then
                                rsstockage.Fields("SDES_CENTREINFO").Value = "000"
                            Else
                                rsstockage.Fields("SDES_CENTREINFO").Value = centreinfo
                            End If

                            rsadestinataire2 = bdd.OpenRecordset("select * from praticien where idps = " & nops, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If Not rsadestinataire2.EOF Then
                                rsstockage.Fields("SDES_IDENT_PS").Value = rsadestinataire2.Fields("noidentfac").Value
                                rsstockage.Fields("SDES_CLE_IDENT_PS").Value = rsadestinataire2.Fields("cleidentfac").Value
                                ' A missing or zero situation number is stored as 1. In
                                ' replacement mode the emitter is identremplace with its key;
                                ' otherwise it is the practitioner's own billing identifier and
                                ' key.
                                If NullDonneZero(rsadestinataire2.Fields("numerosituation")) = 0 Then
                                    rsstockage.Fields("SDES_NO_SITU").Value = 1
                                Else
                                    rsstockage.Fields("SDES_NO_SITU").Value = rsadestinataire2.Fields("numerosituation").Value
                                End If

                                'reprendre idenfac ou remplacé : discorde avec les autres transferts du stockage vers la fse
                                'pour assurer la coherence avec et sans le tla
                                If moderemplacement Then
                                    rsstockage.Fields("SDES_NO_EMETTEUR").Value = identremplace & cleidentremplace
                                Else
                                    rsstockage.Fields("SDES_NO_EMETTEUR").Value = rsadestinataire2.Fields("noidentfac").Value & rsadestinataire2.Fields("cleidentfac").Value
                                End If
                                rsstockage.Fields("SDES_NOM_PRAT").Value = rsadestinataire2.Fields("nomps").Value
                                rsstockage.Fields("SDES_RAISON_SOCIALE").Value = rsadestinataire2.Fields("raisonsocstruc").Value
                                rsstockage.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("typidentstruc").Value
                                rsstockage.Fields("SDES_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("noidentstruc").Value
                                rsstockage.Fields("SDES_CLE_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("cleidentstruc").Value
                            End If
                            rsadestinataire2.Close()
                            rsadestinataire2 = Nothing
                            'pour chaque poste de travail on regarde si on annule ou non
                            If Len(orgadest) = 0 Or Len(centreinfo) = 0 Then
                                ' An unresolved regime/fund/centre triplet still creates the
                                ' storage, but marked cancelled and to be handled manually.
                                MsgBox("Un triplet régime/caisse/centre gestionnaire invalide (" & fseSSV.Champ(4) & " / " & fseSSV.Champ(5) & " / " & fseSSV.Champ(6) & ") a été rencontré pendant le déchargement de la FSE numéro " & rsstockage.Fields("sdes_code").Value & ". Cette FSE doit être traitée manuellement.", MsgBoxStyle.Exclamation, "TransCAM")
                                rsstockage.Fields("SDES_ANNULEE").Value = True
                                rsstockage.Fields("SDES_ATRAITERMAN").Value = True
                            End If

                            ' Second pass over the translation result. Return 6 gives the
                            ' upper-cased lot and the flow type at its 21st character. 1110 gives
                            ' the invoice date from field 2, read as YYYYMMDD. 1130 leads to a
                            ' patient lookup. Every structure except 6 is stored as an unsigned
                            ' block.
                            j = 0
                            Do
                                ' Décodage retour de et mettre la fse dedans !
                                res = New String(" ", 64000)

                                ret = FISISV_RecupStruct(j, res, 64000)

                                If ret <> -4 Then
                                    fsebloc.Buffer = res
                                    Select Case ret
                                        Case 6
                                            rsstockage.Fields("SDES_REGROUP_LOT").Value = UCase(fsebloc.Champ(0))
                                            rsstockage.Fields("SDES_TYPE_FLUX").Value = Mid(fsebloc.Champ(0), 21, 1)
                                        Case 1110
                                            ' The date is rebuilt as DD/MM/YYYY text before CDate,
                                            ' so the conversion follows the system date settings.
                                            rsstockage.Fields("SDES_DATFSE").Value = CDate(Mid(fsebloc.Champ(2), 7, 2) & "/" & Mid(fsebloc.Champ(2), 5, 2) & "/" & Left(fsebloc.Champ(2), 4))
                                        Case 1130
                                            datestring = Left(fsebloc.Champ(3), 8)

                                            ' Looks up the patient by insurance number, the first
                                            ' 8 characters of field 3 and the rank from field 4.
                                            ' When no patient matches, patient number 0 is stored.
                                            rsadestinataire2 = base_patient.OpenRecordset("select * from patient where secuassu = '" & Replace(fsebloc.Champ(1), "'", "''") & "' and datelunaire = '" & Replace(datestring, "'", "''") & "' and ranggem = '" & Replace(fsebloc.Champ(4), "'", "''") & "'")
                                            If Not rsadestinataire2.EOF Then
                                                rsstockage.Fields("SDES_NOPATIENT").Value = rsadestinataire2.Fields("identifiant").Value
                                                rsstockage.Fields("SDES_NOMPATIENT").Value = rsadestinataire2.Fields("nom").Value
                                                rsstockage.Fields("SDES_PRENOMPATIENT").Value = rsadestinataire2.Fields("prenom").Value
                                                rsstockage.Fields("SDES_NOSECU").Value = rsadestinataire2.Fields("secuassu").Value
                                            Else
                                                rsstockage.Fields("SDES_NOPATIENT").Value = 0
                                            End If
                                            rsadestinataire2.Close()
                                            rsadestinataire2 = Nothing

                                        Case 1310

                                    End Select

                                    ' STOCKER DANS LA BDD suivi fse et lot
                                    If ret = 6 Then
                                        ' ras
                                    Else
                                        rsstockagefse.AddNew()
                                        rsstockagefse.Fields("SFSE_CODE_STOCK").Value = num_fse_ssv
                                        rsstockagefse.Fields("SFSE_SIGNEE").Value = False
                                        rsstockagefse.Fields("SFSE_SSVBLOC").Value = Trim(res)
                                        rsstockagefse.Update()
                                    End If

                                End If

                                j += 1

                            Loop Until ret = -4


                            'Mettre la fse dans le bloc SSV 
                            fsebloc.SupprimerChamps()
                            ' A signed group 150 is appended last, holding the lot from structure
                            ' 6 and field 0, the same layout TLA_DechargerFacturesPdT stores for
                            ' an FSE.
                            fsebloc.TypeDeGroupe = 150

                            fsebloc.AjouterChamp(rsstockage.Fields("SDES_REGROUP_LOT").Value)
                            fsebloc.AjouterChamp(fseSSV.Champ(0))


                            ' Et le stocker dans la base de données
                            rsstockagefse.AddNew()
                            rsstockagefse.Fields("SFSE_CODE_STOCK").Value = num_fse_ssv
                            rsstockagefse.Fields("SFSE_SIGNEE").Value = True
                            rsstockagefse.Fields("SFSE_SSVBLOC").Value = fsebloc.Buffer
                            rsstockagefse.Update()

                            rsstockage.Update()
                            rsstockage.Close()
                            rsstockage = Nothing

                            ' nostocks receives each new storage code from index 1. These codes
                            ' are passed on only after a successful erase.
                            dernier = UBound(nostocks) + 1
                            ReDim Preserve nostocks(dernier)
                            nostocks(dernier) = num_fse_ssv
                            TLA_RetourVisite_fse_tla_secur += 1

                        Else
                            ' La fse a déjà été déchargée sur ce poste de travail :
                            ' Simplement ignorée.
                            MsgBox("La facture numéro " & Val(fseSSV.Champ(2)) & " existe déjà sur votre poste de travail." & vbCrLf & "Cette facture ne peut pas être prise en compte et sera effacée du TLA." & vbCrLf & vbCrLf _
                                   & "(Si la tranche de numérotation de votre TLA a été entièrement utilisée," & vbCrLf _
                                   & "Vous devez paramétrer votre TLA pour utiliser une autre tranche de numérotation)", _
                                   MsgBoxStyle.Exclamation, "TransCAM")

                        End If
                        rsadestinataire.Close()
                        rsadestinataire = Nothing
                    Else
                        ' Erreur de décodage des données récupérées
                        Log("Erreur retour de traduirefse : " & ret)
                        GoTo Bug

                    End If

                Next


            Else
                ' With no invoice found no transaction was started, so the nbfses test below
                ' returns before the erase step.
                Log("FISISV_TLA_DechargerFseTLA : rien à décharger")
            End If

        Else
            Log("Erreur retour de FISISV_TLA_DechargerFseTLA : " & ret)
            TLA_RetourVisite_fse_tla_secur = 0
            Exit Sub
        End If

        'efface le tla
        If nbfses = 0 Then
            'le tla n'avait pas été traité par le pdt
            Exit Sub

        End If

        If bAvecSuppression Then

            ' On attend : afin de laisser le temps à l'utilisateur de retirer la CPS du porteur.
            For k = 1 To 1000000
                System.Windows.Forms.Application.DoEvents()
            Next

            ' The CPS check must pass before the commit. -1 or -2 jump to Bug and roll back every
            ' stored invoice.
            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf _
                           & "vous devez saisir un code porteur valide", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case 0
                Case 1
            End Select



            Wait(tempsattentelongapreslecteur)

            'efface le tla
            Log("Effacement des factures du TLA ... avant commit")
            ' Committed before the erase, so the stored invoices remain even if the erase fails.
            ' In that case only the summary counter is zeroed.
            DAODBEngine_definst.CommitTrans()
            Log("Effacement des factures du TLA ... après commit")

            If Not (rsstockagefse Is Nothing) Then
                Log("close du rsbloc")
                rsstockagefse.Close()
                rsstockagefse = Nothing
            End If

            ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")

            If ret = 1024 Then
                Log("Erreur au retour de EffacerTLA : " & ret)
                Wait(tempsattentelongapreslecteur)
                ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")
            End If

            ' The erase is retried once after a timed wait when it returns 1024. Any remaining
            ' non-zero result keeps the invoices and skips the follow-up calls.
            If ret <> 0 Then
                Log("Erreur au retour de EffacerTLA : " & ret)
                MsgBox("Erreur au retour de EffacerTLA : " & ret & vbCrLf & "Les feuilles de soins sont conservées")
                ' Ici, on met une recette si des FSE ont été déchargées, SINON on n'a pas fait tout le travail (ou pas tout à fait ?!?!?)
                TLA_RetourVisite_fse_tla_secur = 0
            Else
                ' Only after a successful erase are the stored codes passed to savfse2035 and,
                ' when the ini key general/enregregfsetla is set, to enregregfsetla.
                Log("Mise à jour vers Ag2035")
                ' MAJ des datas dans Ag2035 1/2
                For k = 1 To UBound(nostocks)
                    savfse2035(nostocks(k), 2)
                Next
                If GetPrivateProfileint("general", "enregregfsetla", 0, tcecini) Then
                    For k = 1 To UBound(nostocks)
                        enregregfsetla(nostocks(k))
                    Next k
                End If

            End If

            Wait(tempsattentelongapreslecteur)

        Else
            Log("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesTLA")
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesTLA")
            ' Without the erase the transaction is rolled back, so the invoices stay only on the
            ' reader.
            DAODBEngine_definst.Rollback()
        End If

        If Not (rsstockage Is Nothing) Then
            rsstockage.Close()
            rsstockage = Nothing
        End If
        If Not (rsadestinataire Is Nothing) Then
            rsadestinataire.Close()
            rsadestinataire = Nothing
        End If
        If Not (rsstockagefse Is Nothing) Then
            rsstockagefse.Close()
            rsstockagefse = Nothing
        End If

        Exit Sub
Bug:
        ' The message appears only when Err.Number is set. The append recordset is closed, the
        ' transaction rolled back and the TLA counters zeroed.
        If Err.Number Then
            Erreur("Erreur rencontrée dans la fonction TLA_DechargerFacturesTLA")
        End If

        If Not (rsstockagefse Is Nothing) Then
            rsstockagefse.Close()
            rsstockagefse = Nothing
        End If
        DAODBEngine_definst.Rollback()
        TLA_RetourVisite_fse_tla_secur = 0
        TLA_RetourVisite_dre_tla_secur = 0


    End Sub


    ''' <summary>
    ''' Variant of TLA_DechargerFacturesTLA with these differences. The transaction starts before
    ''' the unload command. Without bAvecSuppression an invoice is stored even if its number already
    ''' exists. A translation failure rolls back and returns directly. stockage_fse is reopened for
    ''' each structure. The erase step runs even when no invoice was found, and the commit follows
    ''' the erase whatever its result.
    ''' </summary>
    Public Sub JCTLA_DechargerFacturesTLA(ByVal nops As Integer, ByVal nofact As String, ByVal noserietla As String, ByVal bAvecSuppression As Boolean)

        Dim ret, dernier, k As Integer
        Dim i As Short
        Dim res2 As String
        Dim rsadestinataire As DAO.Recordset
        Dim rsstockage As DAO.Recordset
        Dim rsstockagefse As DAO.Recordset
        Dim rsadestinataire2 As DAO.Recordset
        Dim fseSSV As New GroupeSV
        Dim fseSSVNv As New GroupeSV
        Dim fsebloc As New GroupeSV
        Dim descsto As descsto
        Dim nostocks(0) As Integer
        Dim num_fse_ssv As Integer
        Dim orgadest As String
        Dim centreinfo As String
        Dim res As String
        Dim datestring As String
        Dim ir, ir2 As Integer

        Dim nofses() As String
        Dim nbfses As Integer

        orgadest = ""
        centreinfo = ""

        rsstockage = Nothing
        rsadestinataire2 = Nothing
        rsstockagefse = Nothing
        rsadestinataire = Nothing

        nofses = Nothing
        nbfses = 0

        'mettre les factures déchargées en suivi complet
        DAODBEngine_definst.BeginTrans()

        ' Errors from here on go to Bug, which rolls back the transaction opened just above.
        On Error GoTo Bug

        ' ----------------- DECHARGEMENT DES FACTURES DU TLA (TLA du PdT) -----------------------
        ' Lancement de la commande de déchargement des FSE du TLA
        ret = FISISV_TLA_DechargerFseTLA(G_resCPS, G_resVitale, codepin, nofact)
        TrapSSVError(ret)

        Wait(tempsattentelongapreslecteur)

        descsto = Nothing

        If ret = 0 Then

            i = 0

            Do
                ' Récupération des informations lues
                res2 = New String(" ", 64000)
                ret = FISISV_RecupStruct(i, res2, 64000)

                Select Case ret
                    Case 72
                        nbfses += 1
                        ReDim Preserve nofses(nbfses)
                        nofses(nbfses) = Trim(res2)
                End Select
                i += 1
            Loop Until ret = -4

            Log("Déchargement factures TLA : " & nbfses & " factures récupérées")

            For ir = 1 To nbfses

                ' This inner loop runs once for each descriptor.
                For ir2 = 1 To 1

                    'recupérer les no d'identification du facurier
                    fseSSV.Buffer = nofses(ir)

                    'récupérer caisse et centre gestionnaire
                    'attention : il peut y avoir des centres gest biffés par la CPAM
                    TLA_RechercheOrgadest(CInt(fseSSV.Champ(4)), fseSSV.Champ(5), fseSSV.Champ(6), orgadest, centreinfo)

                    ' Et les mettre dans le bloc
                    fseSSVNv.SupprimerChamps()
                    fseSSVNv.TypeDeGroupe = 73
                    fseSSVNv.AjouterChamp(fseSSV.Champ(1))
                    If Len(orgadest) = 0 Then
                        fseSSVNv.AjouterChamp("000")
                    Else
                        fseSSVNv.AjouterChamp(orgadest)
                    End If
                    fseSSVNv.AjouterChamp(fseSSV.Champ(0)) 'numero de fse de la cpam


                    ' ------------------------------------------------------------------------
                    ' Construction de la FSE ayant nécessité des prestations -
                    ' ------------------------------------------------------------------------

                    ' Initialisation du cycle de lecture/écriture
                    ret = FISISV_TLA_CommencerZoneEntree()

                    ' Complètement de la zone d'entrée du TLA
                    ret = FISISV_TLA_CompleterZoneEntree(fseSSVNv.Buffer, fseSSVNv.Taillebuffer)

                    ' Lancement de la commande de sécurisation
                    ret = FISISV_TLA_TraduireFSE()
                    TrapSSVError(ret)


                    If ret = 0 Then

                        rsadestinataire = bdd.OpenRecordset("select * from stockage_des where SDES_NO_FACT_TLA = " & Val(fseSSV.Champ(2)))

                        ' The duplicate test is bypassed when bAvecSuppression is False, so a run
                        ' without erase creates another storage for a number already stored.
                        If rsadestinataire.EOF Or bAvecSuppression = False Then

                            descsto.cleidentps = "0"
                            ' création du stockage
                            num_fse_ssv = CreerStockage(bdd, "stockage", descsto)

                            rsstockage = bdd.OpenRecordset("select * from stockage_des where SDES_CODE = " & num_fse_ssv)
                            rsstockage.Edit()
                            rsstockage.Fields("SDES_CODE_PRATICIEN").Value = nops

                            rsstockage.Fields("SDES_TYPE_FSE").Value = "E"
                            rsstockage.Fields("SDES_FSE_SIGNEE").Value = True
                            ' Indicatif "facture TLA"
                            rsstockage.Fields("SDES_ANNULEE").Value = False
                            rsstockage.Fields("SDES_TYPE_FACTURE").Value = "1"
                            rsstockage.Fields("SDES_EMPLACEMENT_FACTURE").Value = "PDT"
                            rsstockage.Fields("SDES_ETAT_TLA").Value = 0
                            rsstockage.Fields("SDES_NO_FACT_TLA").Value = Val(fseSSV.Champ(2))

                            Log("Déchargement FSE TLA sécurisée : " & Val(fseSSV.Champ(2)))

                            rsstockage.Fields("SDES_NO_SERIE_TLA").Value = noserietla
                            rsstockage.Fields("SDES_NB_CHARG_TLA").Value = 0

                            If Len(centreinfo) = 0 Then
                                rsstockage.Fields("SDES_CENTREINFO").Value = "000"
                            Else
                                rsstockage.Fields("SDES_CENTREINFO").Value = centreinfo
                            End If

                            rsadestinataire2 = bdd.OpenRecordset("select * from praticien where idps = " & nops, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If Not rsadestinataire2.EOF Then
                                rsstockage.Fields("SDES_IDENT_PS").Value = rsadestinataire2.Fields("noidentfac").Value
                                rsstockage.Fields("SDES_CLE_IDENT_PS").Value = rsadestinataire2.Fields("cleidentfac").Value
                                If NullDonneZero(rsadestinataire2.Fields("numerosituation")) = 0 Then
                                    rsstockage.Fields("SDES_NO_SITU").Value = 1
                                Else
                                    rsstockage.Fields("SDES_NO_SITU").Value = rsadestinataire2.Fields("numerosituation").Value
                                End If

                                'reprendre idenfac ou remplacé : discorde avec les autres transferts du stockage vers la fse
                                'pour assurer la coherence avec et sans le tla
                                If moderemplacement Then
                                    rsstockage.Fields("SDES_NO_EMETTEUR").Value = identremplace & cleidentremplace
                                Else
                                    rsstockage.Fields("SDES_NO_EMETTEUR").Value = rsadestinataire2.Fields("noidentfac").Value & rsadestinataire2.Fields("cleidentfac").Value
                                End If
                                rsstockage.Fields("SDES_NOM_PRAT").Value = rsadestinataire2.Fields("nomps").Value
                                rsstockage.Fields("SDES_RAISON_SOCIALE").Value = rsadestinataire2.Fields("raisonsocstruc").Value
                                rsstockage.Fields("SDES_TYPE_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("typidentstruc").Value
                                rsstockage.Fields("SDES_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("noidentstruc").Value
                                rsstockage.Fields("SDES_CLE_IDENT_STRUCTURE").Value = rsadestinataire2.Fields("cleidentstruc").Value
                            End If
                            rsadestinataire2.Close()
                            rsadestinataire2 = Nothing
                            'pour chaque poste de travail on regarde si on annule ou non
                            If Len(orgadest) = 0 Or Len(centreinfo) = 0 Then
                                MsgBox("Un triplet régime/caisse/centre gestionnaire invalide (" & fseSSV.Champ(4) & " / " & fseSSV.Champ(5) & " / " & fseSSV.Champ(6) & ") a été rencontré pendant le déchargement de la FSE numéro " & rsstockage.Fields("sdes_code").Value & ". Cette FSE doit être traitée manuellement.", MsgBoxStyle.Exclamation, "TransCAM")
                                rsstockage.Fields("SDES_ANNULEE").Value = True
                                rsstockage.Fields("SDES_ATRAITERMAN").Value = True
                            End If

                            ' Reuses i, whose first pass over the descriptors is finished. The
                            ' read buffer here is 32000 characters instead of 64000.
                            i = 0
                            Do
                                ' Décodage retour de et mettre la fse dedans !
                                res = New String(" ", 32000)

                                ret = FISISV_RecupStruct(i, res, 32000)

                                If ret <> -4 Then
                                    fsebloc.Buffer = res
                                    Select Case ret
                                        Case 6
                                            rsstockage.Fields("SDES_REGROUP_LOT").Value = UCase(fsebloc.Champ(0))
                                            rsstockage.Fields("SDES_TYPE_FLUX").Value = Mid(fsebloc.Champ(0), 21, 1)
                                        Case 1110
                                            rsstockage.Fields("SDES_DATFSE").Value = CDate(Mid(fsebloc.Champ(2), 7, 2) & "/" & Mid(fsebloc.Champ(2), 5, 2) & "/" & Left(fsebloc.Champ(2), 4))
                                        Case 1130
                                            datestring = Left(fsebloc.Champ(3), 8)

                                            rsadestinataire2 = base_patient.OpenRecordset("select * from patient where secuassu = '" & Replace(fsebloc.Champ(1), "'", "''") & "' and datelunaire = '" & Replace(datestring, "'", "''") & "' and ranggem = '" & Replace(fsebloc.Champ(4), "'", "''") & "'")
                                            If Not rsadestinataire2.EOF Then
                                                rsstockage.Fields("SDES_NOPATIENT").Value = rsadestinataire2.Fields("identifiant").Value
                                                rsstockage.Fields("SDES_NOMPATIENT").Value = rsadestinataire2.Fields("nom").Value
                                                rsstockage.Fields("SDES_PRENOMPATIENT").Value = rsadestinataire2.Fields("prenom").Value
                                                rsstockage.Fields("SDES_NOSECU").Value = rsadestinataire2.Fields("secuassu").Value
                                            Else
                                                rsstockage.Fields("SDES_NOPATIENT").Value = 0
                                            End If
                                            rsadestinataire2.Close()
                                            rsadestinataire2 = Nothing

                                        Case 1310

                                    End Select


                                    ' STOCKER DANS LA BDD suivi fse et lot
                                    If Not (rsstockagefse Is Nothing) Then rsstockagefse.Close()
                                    ' The stockage_fse recordset is closed and reopened for each
                                    ' structure. The last one opened also receives the final
                                    ' signed block before it is closed.
                                    rsstockagefse = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)

                                    If ret = 6 Then
                                        ' ras
                                    Else

                                        rsstockagefse.AddNew()
                                        rsstockagefse.Fields("SFSE_CODE_STOCK").Value = num_fse_ssv
                                        rsstockagefse.Fields("SFSE_SIGNEE").Value = False
                                        rsstockagefse.Fields("SFSE_SSVBLOC").Value = Trim(res)
                                        rsstockagefse.Update()

                                    End If
                                End If

                                i += 1

                            Loop Until ret = -4

                            'Mettre la fse dans le bloc SSV 
                            fsebloc.SupprimerChamps()
                            fsebloc.TypeDeGroupe = 150

                            fsebloc.AjouterChamp(rsstockage.Fields("SDES_REGROUP_LOT").Value)
                            fsebloc.AjouterChamp(fseSSV.Champ(0))

                            ' Et le stocker dans la base de données
                            rsstockagefse.AddNew()
                            rsstockagefse.Fields("SFSE_CODE_STOCK").Value = num_fse_ssv
                            rsstockagefse.Fields("SFSE_SIGNEE").Value = True
                            rsstockagefse.Fields("SFSE_SSVBLOC").Value = fsebloc.Buffer
                            rsstockagefse.Update()
                            rsstockagefse.Close()
                            rsstockagefse = Nothing
                            rsstockage.Update()
                            rsstockage.Close()
                            rsstockage = Nothing

                            dernier = UBound(nostocks) + 1
                            ReDim Preserve nostocks(dernier)
                            nostocks(dernier) = num_fse_ssv
                            TLA_RetourVisite_fse_tla_secur += 1

                        Else
                            ' La fse a déjà été déchargée sur ce poste de travail :
                            ' Simplement ignorée.
                        End If
                        rsadestinataire.Close()
                        rsadestinataire = Nothing
                    Else
                        ' Erreur de décodage des données récupérées
                        TLA_RetourVisite_fse_tla_secur = 0
                        DAODBEngine_definst.Rollback()
                        Exit Sub
                    End If

                Next

            Next

        Else
            ' Unload command failure: nothing was stored, the transaction is rolled back and the
            ' counter is zeroed.
            TLA_RetourVisite_fse_tla_secur = 0
            DAODBEngine_definst.Rollback()
            Exit Sub

        End If


        'efface le tla
        If bAvecSuppression Then

            ' On attend : afin de laisser le temps à l'utilisateur de retirer la CPS du porteur.
            For k = 1 To 1000000
                System.Windows.Forms.Application.DoEvents()
            Next k

            Select Case EchangeCPSok()
                Case -1
                    MsgBox("La CPS a été retirée du lecteur", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case -2
                    MsgBox("Impossible de prendre en compte le changement de CPS :" & vbCrLf _
                           & "vous devez saisir un code porteur valide", _
                           MsgBoxStyle.Exclamation, "TransCAM")
                    GoTo Bug
                Case 0
                Case 1
            End Select



            Wait(tempsattentelongapreslecteur)

            ' Efface le TLA sur la CdC
            ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")

            ' The erase is retried once after a timed wait when it returns 1024.
            If ret = 1024 Then
                Log("Erreur au retour de EffacerTLA : " & ret)
                Wait(tempsattentelongapreslecteur)
                ret = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, nofact, "TLA")
            End If

            ' Commits in both outcomes. On erase failure the invoices are kept on the PC, the
            ' summary counter is zeroed and the follow-up calls are skipped.
            If ret <> 0 Then
                Log("Erreur au retour de EffacerTLA : " & ret)
                DAODBEngine_definst.CommitTrans()
                MsgBox("Erreur au retour de EffacerTLA : " & ret & vbCrLf & "Les feuilles de soins sont conservées")
                ' Ici, on met une recette si des FSE ont été déchargées, SINON on n'a pas fait tout le travail (ou pas tout à fait ?!?!?)
                TLA_RetourVisite_fse_tla_secur = 0
            Else

                DAODBEngine_definst.CommitTrans()

                ' Décalage de mise à jour vers Ag2035 (2/2) - Lancement de la mise à jour de Ag2035
                For k = 1 To UBound(nostocks)
                    savfse2035(nostocks(k), 2)
                Next
                If GetPrivateProfileint("general", "enregregfsetla", 0, tcecini) Then
                    For k = 1 To UBound(nostocks)
                        enregregfsetla(nostocks(k))
                    Next k
                End If

            End If

            Wait(tempsattentelongapreslecteur)

        Else
            Log("ATTENTION : Pas d'effacement du TLA dans JCTLA_DechargerFacturesTLA")
            MsgBox("ATTENTION : Pas d'effacement du TLA dans TLA_DechargerFacturesTLA")
            DAODBEngine_definst.Rollback()

        End If

        If Not (rsstockage Is Nothing) Then
            rsstockage.Close()
            rsstockage = Nothing
        End If
        If Not (rsadestinataire Is Nothing) Then
            rsadestinataire.Close()
            rsadestinataire = Nothing
        End If

        Exit Sub
Bug:
        If Err.Number Then
            Erreur("Erreur rencontrée dans la fonction TLA_DechargerFacturesTLA")
        End If

        DAODBEngine_definst.Rollback()
        TLA_RetourVisite_fse_tla_secur = 0
        TLA_RetourVisite_dre_tla_secur = 0

    End Sub

    ''' <summary>
    ''' Resolves orgadest and centreinfo for a regime/fund/centre triplet by borrowing the shared
    ''' VITALE state. It clears that state, loads just the three fields, runs chorgadest(False) and
    ''' copies VITALE.orgadest and VITALE.centreinfo out. The outputs are emptied first, so callers
    ''' read an empty output as unresolved. VITALE and benec are cleared again before returning.
    ''' </summary>
    Public Sub TLA_RechercheOrgadest(ByRef code_regime As Integer, ByRef caisse_gestionnaire As String, ByRef centre_gestionnaire As String, ByRef output_orgadest As String, ByRef output_centreinfo As String)

        Dim q As Short

        ' The Fields array is sized to the largest of the three field indices, so each assignment
        ' below stays in range.
        q = VITALE_CODE_REGIME
        If VITALE_CAISSE_GESTIONNAIRE > q Then q = VITALE_CAISSE_GESTIONNAIRE
        If VITALE_CENTRE_GESTIONNAIRE > q Then q = VITALE_CENTRE_GESTIONNAIRE
        enleve_vitale()
        benec = 1
        VITALE.assure.FieldsCount = q
        ReDim VITALE.assure.Fields(0 To VITALE.assure.FieldsCount)

        VITALE.assure.Fields(VITALE_CODE_REGIME) = code_regime
        VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = caisse_gestionnaire
        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = centre_gestionnaire

        VITALE.orgadest = ""
        VITALE.centreinfo = ""
        chorgadest(False)

        output_orgadest = VITALE.orgadest
        output_centreinfo = VITALE.centreinfo

        enleve_vitale()
        benec = 0

    End Sub

    ''' <summary>
    ''' Reads one assuré and its beneficiaries, starting at structure noStruct, into the shared
    ''' VITALE state, with indbvit counting beneficiaries. It also appends complementary blocks 106,
    ''' 42 and 110 to donneesCompTLA after index nbdonneesCompTLA. It returns True at the end of the
    ''' structures or at the next assuré block, and False on any error.
    ''' </summary>
    Public Function TLA_TraiterUnBeneficiaire(ByRef noStruct As Short, ByRef donneesCompTLA() As SSVBloc, ByRef nbdonneesCompTLA As Short) As Boolean
        Dim j As Short
        Dim ret As Integer
        Dim res As String
        Dim IdentTLA As New GroupeSV


        ' ----------------- Traitement d'un bénéficiaire ------------------------
        ' Remarque : Récupération des informations de facturation éventuelles
        'Multi 030
        On Error GoTo Bug

        ' indbvit and VITALE are reset, so each call starts from an empty card and beneficiaries
        ' of an earlier set are not kept.
        ret = 0
        indbvit = 0
        VITALE.Initialize()

        ' Traitement de l'Assuré et de ses bénéficiaires.
        j = noStruct


        '  ---------------------------------------------------------------------------------------
        ' Bénéficaires multiples agent SSV 010
        Dim deux_assures As Boolean = False

        Do
            ' Récupération des informations lues
            res = New String(" ", 64000)
            ret = FISISV_RecupStruct(j, res, 64000)

            ' The first assuré block sets deux_assures, and ret is forced to 0 below so the loop
            ' continues. The next assuré block is not loaded and ends the loop. For structures
            ' assuré, beneficiary, 106, assuré, the first three are read and the loop stops at the
            ' fourth.
            If (ret = VITALE_NO_BLOC_ASSURE) And deux_assures = True Then
                'On ne recharge pas infos assuré mais seulement enfants si 2eme porteur ayant droit,
                'si accident de travail D1 declaré chez CDC à faire
            ElseIf ret <> -4 Then
                IdentTLA.Buffer = res
                Select Case IdentTLA.TypeDeGroupe
                    Case VITALE_NO_BLOC_ASSURE
                        VITALE.assure = SSVBuffer2Bloc(res)
                    Case 102
                        VITALE.amofamille = SSVBuffer2Bloc(res)
                    Case 103
                        VITALE.accidenttravail = SSVBuffer2Bloc(res)
                    Case VITALE_NO_BLOC_BENEFICIAIRE
                        indbvit += 1
                        VITALE.benef(indbvit) = SSVBuffer2Bloc(res)
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0
                        'TLA
                        If IdentTLA.TypeDeGroupe = 41 Then
                            nbdonneesCompTLA += 1
                            ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                            donneesCompTLA(nbdonneesCompTLA) = SSVBuffer2Bloc(res)
                        End If

                    Case 105
                        ' A trimmed block of exactly 11 characters resets the period count instead
                        ' of adding a period. Block 108 follows the same rule for mutual-insurance
                        ' periods.
                        If Len(Trim(res)) = 11 Then
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo += 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = SSVBuffer2Bloc(res)
                        End If

                        'Multi 030.A
                    Case 106
                        ' Block 106 is stored twice: once among the beneficiary's periods in
                        ' VITALE, and once in the TLA list that TLA_MAJ_DonneesComp turns into
                        ' periodecodecouv rows.
                        VITALE.cbenef(indbvit).nbpercc += 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = SSVBuffer2Bloc(res)
                        'TLA
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = SSVBuffer2Bloc(res)

                    Case 107
                        VITALE.cbenef(indbvit).nbmutuelle += 1
                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = SSVBuffer2Bloc(res)
                    Case 108
                        If Len(Trim(res)) = 11 Then
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle += 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = SSVBuffer2Bloc(res)
                        End If

                    Case 109
                        VITALE.cbenef(indbvit).nbdonneescomp += 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = SSVBuffer2Bloc(res)

                        'TLA
                    Case 42
                        ' Blocks 42 and 110 go only to the TLA list. TLA_MAJ_DonneesComp copies
                        ' their context fields into the patient row.
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = SSVBuffer2Bloc(res)
                    Case 110
                        nbdonneesCompTLA += 1
                        ReDim Preserve donneesCompTLA(nbdonneesCompTLA)
                        donneesCompTLA(nbdonneesCompTLA) = SSVBuffer2Bloc(res)

                    Case 111
                        VITALE.cbenef(indbvit).rufcomp = SSVBuffer2Bloc(res)

                End Select

            End If

            ' Bénéficaires multiples agent SSV 010
            'gestion des 2 boucles Do 'for'

            If deux_assures = False And ret = VITALE_NO_BLOC_ASSURE Then
                ' Setting ret to 0 keeps the first assuré block from satisfying the loop's exit
                ' test.
                deux_assures = True
                ret = 0
            End If

            ' FIN multi C0207
            j += 1
        Loop Until (ret = -4) Or (ret = VITALE_NO_BLOC_ASSURE)

        Return True

Bug:
        Return False
    End Function

    ''' <summary>
    ''' Scans every non-deleted reader. Only SV13 gives eConfigTLA_130, only SV14 gives
    ''' eConfigTLA_140, and both give eConfigTLA_130_140. Neither, including an empty table, gives
    ''' eConfigTLA_NADA.
    ''' </summary>
    Public Function TLA_Config() As eConfigTLA
        Dim rs As DAO.Recordset
        Dim config130 As Boolean
        Dim config140 As Boolean

        rs = bdd.OpenRecordset("select * from TLA where supprime = false")

        Do While Not rs.EOF
            If Left(UCase(rs.Fields("identtla").Value), 4) = "SV13" Then
                config130 = True
            End If
            If Left(UCase(rs.Fields("identtla").Value), 4) = "SV14" Then
                config140 = True
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        If config130 And Not config140 Then
            Return eConfigTLA.eConfigTLA_130
        ElseIf config130 And config140 Then
            Return eConfigTLA.eConfigTLA_130_140
        ElseIf config140 And Not config130 Then
            Return eConfigTLA.eConfigTLA_140
        Else
            Return eConfigTLA.eConfigTLA_NADA
        End If

    End Function

    ''' <summary>
    ''' Checks the CPS in the reader. It returns -1 when the presence test returns -1, and 0 when
    ''' the test returns 1, after copying codepin into codepin2. When the test returns 0 it asks for
    ''' a code through fcodepin2 and returns 1 if codepin2OK is set, -2 otherwise. Any other test
    ''' result leaves the default 0. Callers accept 0 and 1.
    ''' </summary>
    Public Function EchangeCPSok() As Short
        Const ECHANGE_CPS_ANNULE As Short = -2
        Const ECHANGE_CPS_OUI As Short = 1
        Const ECHANGE_CPS_NON As Short = 0
        Dim savepointeur As System.Windows.Forms.Cursor
        Dim point As System.Windows.Forms.Cursor
        Dim ret As Integer

        ' The current cursor is saved here and restored after the final wait, so the caller's
        ' cursor survives the dialog.
        point = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Verifie que la CPS n'a pas été échangée (avant chaque nouveau traitement TLA)
        ret = 0
        ret = FISISV_TestPresenceCPS(G_resCPS)

        Select Case ret

            Case -1
                EchangeCPSok = -1

            Case 1
                codepin2 = codepin
                EchangeCPSok = ECHANGE_CPS_NON

            Case 0
                Wait(tempsattentelongapreslecteur)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                fcodepin2.ShowDialog()
                fcodepin2 = Nothing
                If Not codepin2OK Then EchangeCPSok = ECHANGE_CPS_ANNULE Else EchangeCPSok = ECHANGE_CPS_OUI

            Case Else
        End Select

        Wait(tempsattentelongapreslecteur)
        System.Windows.Forms.Cursor.Current = point


    End Function

    '-------------------------------------------------------------------------------------
    Public Function CPSCS_EstOK() As Boolean
        ' The CPS is checked only in centre-de-santé mode, when the parameter CENTREDESANTE is
        ' '1'. The CPS check must then return 0 or 1, and the holder must also be a listed
        ' practitioner. Outside that mode the result is True without touching the reader.
        If LireParametre(bdd, "CENTREDESANTE", "") = "1" Then

            Select Case EchangeCPSok()
                Case 0, 1
                    If CPS_Praticiens_OK() Then
                        CPSCS_EstOK = True
                    Else
                        MsgBox("Mode Centre de Santé :" & vbCrLf & vbCrLf _
                        & "Cette CPS n'est pas définie dans la liste des praticiens : " & vbCrLf _
                        & "L'opération demandée est impossible avec cette CPS.", MsgBoxStyle.Exclamation, "TransCAM")
                        CPSCS_EstOK = False
                    End If
                Case Else
                    MsgBox("Mode Centre de Santé :" & vbCrLf & vbCrLf _
                    & "Impossible de vérifier la CPS présente dans le lecteur : " & vbCrLf _
                    & "Abandon de l'opération.", MsgBoxStyle.Exclamation, "TransCAM")
                    CPSCS_EstOK = False
            End Select
        Else
            CPSCS_EstOK = True
        End If

    End Function

    '------------------------------------------------------------------------
    'Cette fonction vérifie si le porteur de la CPS est un des praticiens de 
    'la liste de PS de la base de données de votre applicatif (CPS_Ok).
    '-----------------------------------------------------------------
    Public Function CPS_Praticiens_OK() As Boolean
        ' Reads the CPS with codepin2 and compares its holder with the praticien table. Returns
        ' False when the read fails. Returns True when no qualifying billing identifier is found,
        ' and otherwise True only if a row matches the identifier, name and first name.
        Dim i_nfds As GroupeSV, nomprat, prenomprat, noipspraticien, datestring, lieunaissprat As String
        Dim cleidentfac As String
        Dim resCPS, infoCPS As String
        Dim rsadestinataire As DAO.Recordset
        Dim retour As Integer
        Dim Requete As String
        Dim nopsCdS As GroupeSV
        Dim i As Short

        Requete = ""
        noipspraticien = ""
        nomprat = ""
        prenomprat = ""
        resCPS = ""
        i_nfds = New GroupeSV

        'echange avec  la carte : recup des champs de la cps
        retour = FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(codepin2))

        ' lireCartePS follows a successful first read, and also follows the single retry on 1024
        ' whatever that retry returns.
        If retour = 0 Then
            lireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
        End If
        If retour = 1024 Then
            Wait(tempsattentelongapreslecteur)
            retour = FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
            lireCartePS(G_resCPS, G_resVitale, CStr(codepin2))
        End If

        TrapSSVError(retour, -1, "CPS_Praticiens_OK")

        If retour = 0 Then
            i = 0
            Do
                resCPS = New String(" ", 65000)
                retour = FISISV_RecupStruct(i, resCPS, 65000)

                ' Structure 1 gives the name and first name (fields 5 and 6), upper-cased by
                ' ucasejc. Structure 2 qualifies only when fields 12 to 15 and the third character
                ' of field 8 have the tested values; its field 8 is then kept, and retour is set
                ' to -4 to end the loop early.
                Select Case retour
                    Case 1
                        ' --------------------------------------------------------------------------------------
                        ' Type 35 Identification du professionnel de Santé (types 00 01)
                        ' --------------------------------------------------------------------------------------
                        i_nfds.Buffer = resCPS
                        nomprat = ucasejc(i_nfds.Champ(5))
                        prenomprat = ucasejc(i_nfds.Champ(6))

                    Case 2
                        ' --------------------------------------------------------------------------------------
                        ' Type 40 Identifiant facturier (Type 02 - 00 seulement)
                        ' --------------------------------------------------------------------------------------
                        i_nfds.Buffer = resCPS
                        ' 02-2006 : Test adresse pour vraie CPS de praticien (centre de santé)
                        If i_nfds.Champ(13) = "99" And i_nfds.Champ(14) = "99" And i_nfds.Champ(12) = "9" And i_nfds.Champ(15) = "09" And Mid(i_nfds.Champ(8), 3, 1) = "0" Then
                            noipspraticien = i_nfds.Champ(8)
                            retour = -4
                        End If
                        ' retour <> -1 car on ne lit que des données sécurisée
                End Select
                i += 1
            Loop Until (retour = -4)

            'verifier que le praticien provenant de la cps fait bien parti des praticiens du logiciel
            If noipspraticien = "" Then
                ' No qualifying identifier means the card is accepted without a database lookup.
                CPS_Praticiens_OK = True
            Else
                ' Quotes are doubled in the three literals. The name and first name are compared
                ' as ucasejc produced them, together with noidentfac.
                Requete = "SELECT  * From praticien WHERE noidentfac='" & Replace(noipspraticien, "'", "''") & "' and nomps='" & Replace(nomprat, "'", "''") & "' and prenomps='" & Replace(prenomprat, "'", "''") & "'"
                rsadestinataire = bdd.OpenRecordset(Requete)

                If rsadestinataire.EOF Then
                    CPS_Praticiens_OK = False
                Else
                    CPS_Praticiens_OK = True
                End If
                rsadestinataire.Close()
                rsadestinataire = Nothing

            End If

        Else
            CPS_Praticiens_OK = False
        End If

        Wait(tempsattentelongapreslecteur)

    End Function

End Module
