' Defines two plain data holders, a document reference and a received message, and an abstract
' base for DMP and INS teleservice access whose subclasses supply almost all network operations.
' The base itself keeps patients' INS identities in the StatutIns table of the shared DAO database
' dbaseDMP. Each read orders rows by DateVerif DESC, so the newest row always counts as the
' current state. enregistrePatientINS and setIndividuINS write rows, and rafraichirIndividusINS,
' getStatutIdentite and initVerifPatientINS read them back; they share the global
' INSservice.ins_assure and INSservice.ins_verif. Option Compare Text makes every string "=" below
' case-insensitive.
Option Compare Text
''' <summary>
''' Identifies a document by four keys: professional id, patient id, document date and title.
''' Several abstract members below take these same four values as separate arguments.
''' </summary>
Public Class infosDocument
    Public idPs As Integer
    Public idPatient As Integer
    Public dateDocument As DateTime
    Public titre As String
End Class
''' <summary>
''' Every String field starts as "", so callers can read Length without a null check. dateMessage is
''' left at the Date default.
''' </summary>
Public Class infosMessage
    Public numMess As String = ""
    Public traite As Boolean = False
    Public lu As Boolean = False
    Public identPatient As Long = 0
    Public nomNaissance As String = ""
    Public prenom As String = ""
    Public dateNaissance As String = ""
    Public nir As String = ""
    Public emetteur As String = ""
    Public destinataire As String = ""
    Public objet As String = ""
    Public uuid As String = ""
    Public contenu As String = ""
    Public id As String = ""
    Public fichier As String = ""
    Public criticite As Integer = 0
    Public typeMessage As String = ""
    Public typeCodeMessage As String = ""
    Public dateMessage As DateTime
    Public date_maj As String = ""
    Public commentaires As String = ""
    Public statut As String = ""
End Class
''' <summary>
''' Subclasses supply the teleservice transport through the MustOverride members. The concrete
''' members below depend on the globals dbaseDMP and INSservice being set before they are called.
''' </summary>
Public MustInherit Class Teleservice_interface_acces_dmp
    Public MustOverride ReadOnly Property teleservice As Structures_publiques_services.teleservice
    Public MustOverride Sub initialiserLeDossierPatient(ByVal idPatient As String, ByVal WithTimeOut As Boolean)
    Public MustOverride Function integrerLeDocument(ByVal doc As infosDocument, ByVal idPatient As String, ByVal sansAttendreReponse As Boolean, ByVal miseAJourDmp As Boolean, ByVal masquerAuxProfessionnels As Boolean, ByVal attente As Boolean) As Boolean
    Public MustOverride Function cacheDocumentAuDMP(ByVal doc As infosDocument) As Boolean
    Public MustOverride Function testerDossier() As Boolean
    Public MustOverride Function hasArchivageDocumentAExecuter(ByVal idPatient As String) As Boolean
    Public MustOverride Function archiveDocumentsDansLeDMP(ByVal idPatient As String, ByVal attendreEtreTermine As Boolean, ByVal ths As Threading.Thread) As Boolean
    ''' <summary>
    ''' text is passed ByRef, so an implementation can hand a string back to the caller besides the
    ''' Boolean result.
    ''' </summary>
    Public MustOverride Function integreDocumentDansLeDMP(ByVal idPatient As String, ByVal occurence As Integer, ByVal sansAttendreReponse As Boolean, ByRef text As String, ByVal attente As Boolean) As Boolean
    ''' <summary>
    ''' Unless overridden, the empty body returns Nothing, and setDMPParameter below does nothing.
    ''' </summary>
    Public Overridable Function getDMPParameter(ByVal parameter As String) As String
    End Function
    Public Overridable Sub setDMPParameter(ByVal parameter As String, ByVal value As String)
    End Sub
    Public MustOverride Function getPatientEtatApresOIDCheck(ByVal idPatient As String) As Structures_publiques_services.DMP_PATIENT_ETAT
    Public MustOverride Function getDMPInfosLoadOnIDPatient(ByVal idPatient As String) As infosDMPVB
    Public MustOverride Sub chargerDocuments()
    Public MustOverride Sub interrogerDmp(ByVal queryType As String, Optional ByVal ZoneCode As Integer = 0, Optional ByVal Specialite As String = "")
    Public MustOverride Function getListeProfessionnels() As List(Of Structures_publiques_services.USER_DMP_PUBLIC)
    Public MustOverride Function getHDS() As Structures_publiques_services.HDS
    Public MustOverride Function getListeDocuments() As List(Of Structures_publiques_services.ClasseDocument)
    Public MustOverride Function getDocument(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String) As String
    Public MustOverride Function getLastDocument(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String) As Structures_publiques_services.ClasseDocument
    Public MustOverride Sub majArmoire(ByVal texte As String)
    Public MustOverride Sub sauvegarderSonSavoirFaire(ByVal certificat As System.Security.Cryptography.X509Certificates.X509Certificate2)
    Public MustOverride Function getPatientEtatSimule() As EtatIns
    Public MustOverride Sub SimuleEtatINS(ByVal etatINS As EtatIns)
    Public MustOverride Function getIdPatientNumeroTeleservice(ByVal numeroPatientTeleservice As String) As String
    Public MustOverride Sub majPasswordDMP(ByVal newPass As String)
    Public MustOverride Sub majMailSupport(ByVal role As String)
    Public MustOverride Sub validerDocument(ByVal doc As infosDocument)
    Public MustOverride Function getDocuments(ByVal critere As Structures_publiques_services.GET_DOC, ByVal rechercheSurArmoire As Boolean) As List(Of Structures_publiques_services.ClasseDocument)
    Public MustOverride Sub modifierDateDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, dateManuelle As Date, titre As String, masquerAuxProfessionnels As Boolean)
    Public MustOverride Sub modifCentreDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, newIdCentre As Long)
    Public MustOverride Sub modifTitreDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titreActuel As String, nouveauTitre As String)
    Public MustOverride Sub annulerDepotDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, enAttente As Boolean, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    Public MustOverride Sub masquerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, masquerAuxProfessionnels As Boolean, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    Public MustOverride Function majPasswordINS() As Boolean
    Public MustOverride Sub supprimerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    Public MustOverride Sub accesDmpBrisGlace(idPatient As String, motifAcces As String, texte As String)
    Public MustOverride Sub restaurerDocumentDMP(idPs As Integer, idPatient As Integer, dateDocument As Date, titre As String, docEstDmpStructure As Boolean, plusieursOccurences As Boolean)
    Public MustOverride Sub RazCacheDMP(user As String)
    Public MustOverride Function ConsulterDossier(idPatient As Integer) As Boolean
    Public MustOverride Function recupererDocumentControler(ByVal infos As ClasseDocument) As String
    Public MustOverride Function verifierSignatureDmp(ByVal infos As ClasseDocument) As Boolean
    Public MustOverride Function verifierSignatureEnregistreeDmp(ByVal infos As ClasseDocument) As Boolean
    Public MustOverride Function initRechercheInsIndividu(texteRecherche As String, versAnnuaireSante As Boolean, retourService As Boolean, ByVal dateNaissance As Date, principalementSurPenelopeQualifie As Boolean) As List(Of Structures_publiques_services.INS)
    Public MustOverride Function getInsActifDansIns(texteAtrouver As String, typeRecherche As Structures_publiques_services.TypeInsTrouver, dateNaissance As Date) As List(Of Structures_publiques_services.INS)
    Public MustOverride Function purgerDemandeEnCours() As Boolean
    ''' <summary>
    ''' Stores the identity held in INSservice.ins_assure as a new StatutIns row. Missing traits are
    ''' first filled from the stored history. No row is written when the stored identity is already
    ''' qualified and matches, or when there is no INS to record.
    ''' </summary>
    Public Sub enregistrePatientINS(ByVal idPatient As String, ByVal retourService As Boolean)
        Dim etatIdentiteINS As Structures_publiques_services.statutIdentite = 0
        Dim newEtat As Structures_publiques_services.statutIdentite
        ' Loads the stored history newest first. Its values are compared and copied below, and it
        ' is passed to the change log at the end.
        Dim ins_infos As Structures_publiques_services.INDIVIDU_INS = getIndividusINS(idPatient)

        Try
            ' Fills ins_assure from the stored identity when no service result has been set.
            If IsNothing(INSservice.ins_assure) Then INSservice.ins_assure = ins_infos
            ' Utilise du nom de naissance pour savoir si on a cherché les infos INS de Penelope
            If IsNothing(INSservice.ins_assure.nom_naissance) Then
                INSservice.ins_assure.nom_naissance = ins_infos.nom_naissance
                INSservice.ins_assure.sexe = ins_infos.sexe
                INSservice.ins_assure.prenoms = ins_infos.prenoms
                INSservice.ins_assure.DateNaissance = ins_infos.DateNaissance
                INSservice.ins_assure.nom_utilise = ins_infos.nom_utilise
                INSservice.ins_assure.prenom = ins_infos.prenom
                INSservice.ins_assure.LieuNaissance = ins_infos.LieuNaissance
                INSservice.ins_assure.NirIndividu = ins_infos.NirIndividu
                INSservice.ins_assure.TypeValidation = ins_infos.TypeValidation
                INSservice.ins_assure.ins_histo = ins_infos.ins_histo
            End If
            ' ins_histo(0) is the newest row, so etatIdentiteINS holds the current stored status.
            ' It stays 0 when the patient has no rows.
            If ins_infos.ins_histo.Count > 0 Then
                etatIdentiteINS = ins_infos.ins_histo(0).statut
                ' A service result equal to a stored identity that is already qualified adds
                ' nothing. Any other case calls retirerVerifINS first, which does nothing in this
                ' base class unless overridden.
                If ins_infos.Equals(INSservice.ins_assure) And etatIdentiteINS = Structures_publiques_services.statutIdentite.Qualifiee Then Exit Sub
                retirerVerifINS(idPatient)
            End If
            ' TypeValidation goes through fonctionsCommunes.videsinothing before its Length is
            ' read. When it is empty and the call is not a service return, the stored
            ' TypeValidation from ins_infos is used instead.
            INSservice.ins_assure.TypeValidation = fonctionsCommunes.videsinothing(INSservice.ins_assure.TypeValidation)
            If INSservice.ins_assure.TypeValidation.Length = 0 And retourService = False Then INSservice.ins_assure.TypeValidation = fonctionsCommunes.videsinothing(ins_infos.TypeValidation)

            If IsNothing(INSservice.ins_assure) Then Exit Sub
            ' With no INS entry there is no identifier for the OID and InsC columns, so no row is
            ' written.
            If INSservice.ins_assure.ins_histo.Count = 0 Then Exit Sub
            Dim mydyna1 As DAO.Recordset
            mydyna1 = dbaseDMP.OpenRecordset("select * from StatutIns")
            mydyna1.AddNew()

            mydyna1.Fields("idPatient").Value = idPatient
            mydyna1.Fields("OID").Value = INSservice.ins_assure.ins_histo(0).OID
            ' InsC is the identifier and key joined as strings. For example, a 13-character
            ' identifier and a 2-character key give the 15-character value that
            ' initVerifPatientINS splits apart again.
            mydyna1.Fields("InsC").Value = INSservice.ins_assure.ins_histo(0).num_identifiant + INSservice.ins_assure.ins_histo(0).cle
            mydyna1.Fields("Nom").Value = INSservice.ins_assure.nom_naissance
            mydyna1.Fields("Prenoms").Value = INSservice.ins_assure.prenoms
            mydyna1.Fields("LieuNaissance").Value = INSservice.ins_assure.LieuNaissance
            mydyna1.Fields("DateVerif").Value = DateTime.Now
            mydyna1.Fields("Sexe").Value = INSservice.ins_assure.sexe
            mydyna1.Fields("NirIndividu").Value = (INSservice.ins_assure.ins_histo(0).num_identifiant + INSservice.ins_assure.ins_histo(0).cle)
            mydyna1.Fields("TypeValidation").Value = INSservice.ins_assure.TypeValidation
            ' The new status is Qualifiee when the level from getNiveauDocStr is at least 3 and
            ' the INSAutoValid key in tcecini is non-zero (it defaults to 1), or when the stored
            ' status is already 3. For example, level 2 with a stored status of 1 gives Recuperee.
            If (Form_INS_CHOIX.getNiveauDocStr(fonctionsCommunes.videsinothing(INSservice.ins_assure.TypeValidation)) >= 3 And GetPrivateProfileInt("general", "INSAutoValid", 1, tcecini) <> 0) Or etatIdentiteINS = 3 Then
                newEtat = Structures_publiques_services.statutIdentite.Qualifiee
            Else
                newEtat = Structures_publiques_services.statutIdentite.Recuperee
            End If
            mydyna1.Fields("StatutIns").Value = newEtat
            mydyna1.Update(1)
            mydyna1.Close()
            ' Moving from a stored status of -4 to Recuperee or Qualifiee also validates the
            ' documents already received for this patient.
            If etatIdentiteINS = -4 And (newEtat = Structures_publiques_services.statutIdentite.Recuperee Or newEtat = Structures_publiques_services.statutIdentite.Qualifiee) Then
                teleservices_dossier_patient.validerDocumentsRecusPatient(idPatient)
            End If
            ' Re-reads the table after the insert, so the log gets both the old and the new
            ' identity.
            Dim newIns As Structures_publiques_services.INDIVIDU_INS = rafraichirIndividusINS(idPatient)
            mOutils.logChangementStatut(ins_infos, newIns, idPatient)
        Catch ex As Exception
            ' Any failure, including one partway through the record write, is only shown to the
            ' user in a message box and is not raised further.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every StatutIns row of the patient, not only the newest. Delete does not advance the
    ''' cursor, so MoveNext follows each one.
    ''' </summary>
    Public Sub supprimePatientINS(ByVal numPatient As String)
        Dim mystr As String
        mystr = "select * from StatutIns where idPatient=" & Trim(Str(numPatient))
        Dim mydyna1 As DAO.Recordset
        mydyna1 = dbaseDMP.OpenRecordset(mystr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        While (Not mydyna1.EOF)
            mydyna1.Delete()
            mydyna1.MoveNext()
        End While
        mydyna1.Close()
    End Sub
    ''' <summary>
    ''' Saves traits entered locally as a Provisoire row. With no row, one is added. When the newest
    ''' row is already Provisoire, it is overwritten in place. When the newest row has a different
    ''' status, a new row is added, unless NIR, birth name, first names, birthplace and sex all
    ''' match, in which case nothing is written.
    ''' </summary>
    Public Sub setIndividuINS(idPatient As String, insInfos As Structures_publiques_services.INDIVIDU_INS)
        If idPatient.Length = 0 Then Exit Sub
        Try
            Dim lastRequest As String
            lastRequest = "select * from StatutIns where idPatient=" & Trim(Str(idPatient)) & " ORDER BY DateVerif DESC"
            Dim lsDb As DAO.Recordset
            lsDb = dbaseDMP.OpenRecordset(lastRequest, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If lsDb.EOF Then
                lsDb.AddNew()
            Else
                If lsDb.Fields("StatutIns").Value = Structures_publiques_services.statutIdentite.Provisoire Then
                    lsDb.Edit()
                Else

                    ' Under Option Compare Text these comparisons ignore case, so traits that
                    ' differ only in case count as unchanged and add no row.
                    If videsinull(lsDb.Fields("Nirindividu")) = insInfos.NirIndividu And videsinull(lsDb.Fields("Nom")) = insInfos.nom_naissance And videsinull(lsDb.Fields("Prenoms")) = insInfos.prenoms And videsinull(lsDb.Fields("LieuNaissance")) = insInfos.LieuNaissance And videsinull(lsDb.Fields("Sexe")) = insInfos.sexe Then
                        lsDb.Close()
                        Exit Sub
                    End If
                    lsDb.AddNew()
                End If
            End If
            lsDb.Fields("idpatient").Value = idPatient
            ' Each row written here is Provisoire, whatever the status of the row it replaces or
            ' follows.
            lsDb.Fields("statutins").Value = Structures_publiques_services.statutIdentite.Provisoire
            lsDb.Fields("Nirindividu").Value = insInfos.NirIndividu
            lsDb.Fields("Nom").Value = insInfos.nom_naissance
            lsDb.Fields("Prenoms").Value = insInfos.prenoms
            lsDb.Fields("LieuNaissance").Value = insInfos.LieuNaissance
            lsDb.Fields("Sexe").Value = insInfos.sexe
            lsDb.Fields("DateVerif").Value = DateTime.Now
            lsDb.Update(1)
            lsDb.Close()
            ' The result is discarded; the call only re-reads the table after the write.
            rafraichirIndividusINS(idPatient)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the newest row with status 1, 4 or -4 into INSservice.ins_verif, ready for a
    ''' verification request. When no such row exists, ins_verif keeps whatever it already held.
    ''' </summary>
    Public Overridable Sub initVerifPatientINS(ByVal numPatient As String)
        Dim mystr As String
        mystr = "select * from StatutIns where (StatutINS=1 or StatutINS=4 or StatutINS=-4) AND idPatient=" & Trim(Str(numPatient) & " ORDER BY DateVerif DESC")
        Dim mydynat As DAO.Recordset
        Try
            mydynat = dbaseDMP.OpenRecordset(mystr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not mydynat.EOF And Not mydynat.BOF Then

                Dim myvar As String = mydynat.Fields("Nom").Value
                If Not IsDBNull(myvar) Then INSservice.ins_verif.TraitsIdentiteIndividu.NomNaissance = myvar

                myvar = mydynat.Fields("Prenoms").Value
                If Not IsDBNull(myvar) Then INSservice.ins_verif.TraitsIdentiteIndividu.ListePrenom = myvar
                ' An empty birthplace is stored as Nothing rather than "" in the verification
                ' traits.
                INSservice.ins_verif.TraitsIdentiteIndividu.LieuNaissance = videsinull(mydynat.Fields("LieuNaissance"))
                If INSservice.ins_verif.TraitsIdentiteIndividu.LieuNaissance.Length = 0 Then INSservice.ins_verif.TraitsIdentiteIndividu.LieuNaissance = Nothing
                myvar = mydynat.Fields("Sexe").Value
                If Not IsDBNull(myvar) Then INSservice.ins_verif.TraitsIdentiteIndividu.Sexe = myvar
                Dim myins As String = mydynat.Fields("InsC").Value
                ' Splits InsC into identifier and key. A 15-character value gives the first 13
                ' characters as NumIdentifiant and the last 2 as Cle.
                Dim nirndividu As String = myins.Substring(0, myins.Length - 2)
                Dim cle As String = myins.Substring(13)
                INSservice.ins_verif.INSFourni.IdIndividu.NumIdentifiant = nirndividu
                INSservice.ins_verif.INSFourni.IdIndividu.Cle = cle
                INSservice.ins_verif.INSFourni.OID = mydynat.Fields("OID").Value


            End If

            mydynat.Close()
        Catch ex As Exception

        End Try
    End Sub
    Public MustOverride Sub effectuerDemandeVerifINS(ByVal idPatient As String, ByVal attendreLaReponse As Boolean, ByVal demandeManuelle As Boolean)
    Public MustOverride Sub effectuerDemandeRecuperationINS(ByVal idPatient As String, ByVal attendreLaReponse As Boolean, ByVal demandeManuelle As Boolean)
    Public MustOverride Function reverifierDemandeRecuperationINS(idPatient As String) As Boolean
    Public MustOverride Function analyseINSVerif(ByVal ret As Structures_publiques_services.response, ByVal idPatient As String, ByVal retourService As Boolean, ByVal demandeManuelle As Boolean) As System.Tuple(Of String, Boolean)
    Public MustOverride Function analyseINSReceive(ByVal ret As Structures_publiques_services.response, ByVal idPatient As String) As String
    ''' <summary>
    ''' With an empty body, getDateVerifINS returns the default Date and retirerVerifINS returns
    ''' False unless a subclass overrides them.
    ''' </summary>
    Public Overridable Function getDateVerifINS(ByVal idPatient As String) As Date
    End Function
    Public Overridable Function retirerVerifINS(ByVal idPatient As String) As Boolean
    End Function
    Public Overridable Function getSavoirFaire(ByVal certificat As System.Security.Cryptography.X509Certificates.X509Certificate2) As String
    End Function
    ''' <summary>
    ''' Returns the status and TypeValidation of the newest row. It returns (0, "") when there is no
    ''' database, no row, or an error, and the validation type is also cleared whenever the stored
    ''' status is 0.
    ''' </summary>
    Public Overridable Function getStatutIdentite(ByVal idPatient As String) As Tuple(Of Structures_publiques_services.statutIdentite, String)
        If dbaseDMP Is Nothing Then Return New Tuple(Of Structures_publiques_services.statutIdentite, String)(0, "")
        Dim rq As String = "select StatutIns,TypeValidation from StatutIns where idPatient=" & Trim(Str(idPatient)) & " ORDER BY DateVerif DESC"
        Try
            Dim mydyna1 = dbaseDMP.OpenRecordset(rq, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim statutIns As Structures_publiques_services.statutIdentite
            Dim typeVal As String = ""
            If Not mydyna1.EOF And Not mydyna1.BOF Then

                statutIns = mydyna1.Fields("StatutIns").Value
                typeVal = videsinull(mydyna1.Fields("TypeValidation"))
                If statutIns = 0 Then typeVal = ""
            End If
            mydyna1.Close()
            Return New Tuple(Of Structures_publiques_services.statutIdentite, String)(statutIns, typeVal)
        Catch ex As Exception
            Return New Tuple(Of Structures_publiques_services.statutIdentite, String)(0, "")
        End Try
    End Function
    ''' <summary>
    ''' With an empty body, setStatutIdentite returns False unless overridden.
    ''' </summary>
    Public Overridable Function setStatutIdentite(ByVal statut As Structures_publiques_services.statutIdentite, ByVal idPatient As String, Optional typeDoc As String = Nothing) As Boolean
    End Function
    ''' <summary>
    ''' Writes the error text into ErreurINS of the newest row only. Older rows are left alone, and
    ''' the call does nothing when the patient has no rows.
    ''' </summary>
    Public Overridable Sub setErreurIdentitePatient(ByVal idPatient As String, ByVal erreur As String, ByVal erreurDeVerification As Boolean)
        Dim rq As String = "select * from StatutIns where idPatient=" & Trim(Str(idPatient)) & " ORDER BY DateVerif DESC"
        Try
            Dim mydyna1 = dbaseDMP.OpenRecordset(rq, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not mydyna1.EOF And Not mydyna1.BOF Then

                mydyna1.Edit()
                mydyna1.Fields("ErreurINS").Value = erreur
                mydyna1.Update(1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public MustOverride Function getIdentitePatientMoteur(numero As String) As String
    Public MustOverride Function getMedecinCorrespondant(idPs As Integer) As String
    ''' <summary>
    ''' Default bodies do nothing: the Sub has no effect, and the functions below return False or
    ''' Nothing until a subclass overrides them.
    ''' </summary>
    Public Overridable Sub ajouterDocumentMsSante(dtLocal As DateTime, idTableDocument As String, idDocumentDansTable As String, destinataire As String, objet As String)
    End Sub
    Public Overridable Function estInsQualifiePourPatientADate(idPatient As Integer, dateRef As Date) As Boolean
    End Function
    Public Overridable Function getLibelleEtatMsSante(etat As Integer) As String
    End Function
    Public Overridable Function getLibelleEtat(ByVal etatDmp As Integer) As String
    End Function
    ''' <summary>
    ''' Same reading as rafraichirIndividusINS, but matched on the NirIndividu column instead of the
    ''' patient id. It returns an empty history when the database is missing or the query fails.
    ''' </summary>
    Public Overridable Function getIndividusINSDeINS(insPatient As String) As Structures_publiques_services.INDIVIDU_INS
        Dim ins_infos As New Structures_publiques_services.INDIVIDU_INS
        ins_infos.ins_histo = New List(Of Structures_publiques_services.INS)
        If dbaseDMP Is Nothing Then Return ins_infos
        Try

            Dim rq As String = "select * from StatutIns where NIRINDIVIDU='" & Trim(Str(insPatient)) & "' ORDER BY DateVerif DESC"

            Dim mydyna1 = dbaseDMP.OpenRecordset(rq, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ins_infos = rafraichirIndividusINSDeRecordset(mydyna1)
            mydyna1.Close()
        Catch ex As Exception
        End Try
        Return ins_infos
    End Function
    Public Overridable Function getIndividusINS(idPatient As String) As Structures_publiques_services.INDIVIDU_INS
        Return rafraichirIndividusINS(idPatient)
    End Function
    ''' <summary>
    ''' Builds one identity from rows sorted newest first. TypeValidation comes from the first row
    ''' only. Name, first names, sex and birthplace come from the first row whose Nom is not empty.
    ''' Each row adds one history entry unless an equal entry is already present.
    ''' </summary>
    Private Function rafraichirIndividusINSDeRecordset(ByRef mydyna1 As DAO.Recordset) As Structures_publiques_services.INDIVIDU_INS
        Dim ins_infos As New Structures_publiques_services.INDIVIDU_INS
        ins_infos.ins_histo = New List(Of Structures_publiques_services.INS)
        ins_infos.nom_naissance = ""
        Try

            If Not mydyna1.EOF Then
                ins_infos.TypeValidation = videsinull(mydyna1.Fields("TypeValidation"))


                While Not mydyna1.EOF
                    Dim ins As New Structures_publiques_services.INS
                    Dim insAvecCle As String = videsinull(mydyna1.Fields("NirIndividu"))
                    ' A row with status 0 contributes an empty identifier and key, even when a NIR
                    ' is stored in it.
                    If mydyna1.Fields("StatutINS").Value = 0 Then insAvecCle = ""
                    If videsinull(mydyna1.Fields("Nom")).Length > 0 And ins_infos.nom_naissance.Length = 0 Then
                        ins_infos.prenoms = videsinull(mydyna1.Fields("Prenoms"))
                        ins_infos.nom_naissance = videsinull(mydyna1.Fields("Nom"))
                        ins_infos.sexe = videsinull(mydyna1.Fields("Sexe"))
                        ins_infos.LieuNaissance = videsinull(mydyna1.Fields("LieuNaissance"))
                    End If
                    ' A 15-character value splits into a 13-character identifier and a 2-character
                    ' key. Values shorter than 13 characters give an empty identifier and key.
                    If insAvecCle.Length >= 13 Then
                        ins.num_identifiant = insAvecCle.Substring(0, insAvecCle.Length - 2)
                        ins.cle = insAvecCle.Substring(13)
                    Else
                        ins.num_identifiant = ""
                        ins.cle = ""
                    End If
                    ins.OID = videsinull(mydyna1.Fields("OID"))
                    ins.statut = mydyna1.Fields("StatutINS").Value
                    ins.dateVerif = mydyna1.Fields("DateVerif").Value
                    If Not ins_infos.ins_histo.Contains(ins) Then ins_infos.ins_histo.Add(ins)
                    ' While NirIndividu is still Nothing, it takes the first history entry. If the
                    ' newest row has status 0, that entry is empty, so NirIndividu becomes "" even
                    ' when older rows carry a number.
                    If ins_infos.NirIndividu Is Nothing AndAlso ins_infos.ins_histo.Count > 0 Then ins_infos.NirIndividu = ins_infos.ins_histo.First.num_identifiant & ins_infos.ins_histo.First.cle

                    mydyna1.MoveNext()
                End While

            End If

            Return ins_infos
        Catch ex As Exception
            Return ins_infos
        End Try

    End Function
    ''' <summary>
    ''' Reads all rows of the patient newest first. enregistrePatientINS relies on that order when
    ''' it treats ins_histo(0) as the current status. It returns an empty history when the database
    ''' is missing or the query fails.
    ''' </summary>
    Public Overridable Function rafraichirIndividusINS(idPatient As String) As Structures_publiques_services.INDIVIDU_INS
        Dim ins_infos As New Structures_publiques_services.INDIVIDU_INS
        ins_infos.ins_histo = New List(Of Structures_publiques_services.INS)
        If dbaseDMP Is Nothing Then Return ins_infos
        Try

            Dim rq As String = "select * from StatutIns where idPatient=" & Trim(Str(idPatient)) & " ORDER BY DateVerif DESC"

            Dim mydyna1 = dbaseDMP.OpenRecordset(rq, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ins_infos = rafraichirIndividusINSDeRecordset(mydyna1)
            mydyna1.Close()
        Catch ex As Exception
        End Try
        Return ins_infos
    End Function
    Public Overridable Function getBaseDirectory() As String
    End Function
    Public MustOverride Sub QuitterDMP()
End Class
