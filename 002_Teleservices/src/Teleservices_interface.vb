Option Compare Text

Imports System.IO

''' <summary>
''' Contrats que le programme hôte implémente pour la bibliothèque des téléservices : accès à ses
''' données (patients, praticiens, base sesam32), affichage et journal (Teleservices_interface) ;
''' dossier patient des logiciels médicaux (Teleservices_interface_dossier_patient) ; réception des
''' messages et des documents (Communication_Interface).
''' </summary>
Public Interface Teleservices_interface
    ''' <summary>
    ''' Finds a patient by social security number, birth date and rank, all given as strings.
    ''' Returns the patient structure that the card-reading code also uses.
    ''' </summary>
    Function getInfosPatientBaseSelection(numSecu As String, dateNaissance As String, rang As String) As structures_publiques_cartevitale.donnpatass
    Function getSesam32() As DAO.Database
    Sub fermerApplication()
    Function getSerialNumber() As String
    ''' <summary>
    ''' Takes a NIR and returns one as strings; any transformation is left to the host.
    ''' </summary>
    Function trtNIRChange(nir As String) As String
    Function GetLibelleSpecialite(codespecia As Integer) As String
    ''' <summary>
    ''' The Boolean result reports whether the host applied the line.
    ''' </summary>
    Function appliquerLigneNGAP(ligne As String) As Boolean
    Function getListePraticiens() As List(Of structures_publiques_generales.infoPraticien)
    Function getInfosPraticien(idPraticien As String) As structures_publiques_generales.infoPraticien
    Function getInfosPraticienCourant() As structures_publiques_generales.infoPraticien
    Function getIdentifiantPraticienCourant(identtableprat As Integer) As String
    ''' <summary>
    ''' Returns the current patient as an Integer. validerDocumentsRecusPatient and
    ''' EnvoyerVSM_DMP_Patient take a String id, so callers must convert between them.
    ''' </summary>
    Function getIdentifiantPatientCourant() As Integer
    Function getRecordsetPatientCourant() As DAO.Recordset
    Function getMessageRecu(numMess As Integer) As structures_publiques_generales.messageRecuCommun
    Function getInfosPatientCourant() As structures_publiques_cartevitale.donnpatass
    Function getInfosPatientBaseIdent(identPatient As Integer) As structures_publiques_cartevitale.donnpatass
    Function getPieceJustificativeAMC() As String
    Sub ajouteLogApplication(message As String)
    ''' <summary>
    ''' Optional defaults are part of the interface. Calls through it get Erreur and an empty title
    ''' unless given, and in VB an implementation must declare the same defaults.
    ''' </summary>
    Sub afficherPopUp(message As String, Optional type As PopupErreurType = PopupErreurType.Erreur, Optional titre As String = "")
    ''' <summary>
    ''' Returns the user's choice as an Integer rather than a typed result, so callers compare it
    ''' numerically.
    ''' </summary>
    Function AfficherPopUpWithStyle(message As String, Optional type As PopupErreurType = PopupErreurType.Erreur, Optional style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional titre As String = "") As Integer
End Interface

Public Interface Teleservices_interface_dossier_patient
    Function getBasePatientSoftwareDirectory() As String
    Sub chargerInformationsMedecinDeIni()
    Function LireCPS_DossierPatient(codePorteur As String) As Boolean
    Function getConfigIniMsSante() As String
    ''' <summary>
    ''' Returns an Integer patient number and takes the birth date as a string. CreerPatient takes
    ''' it as a Date instead.
    ''' </summary>
    Function getNumPatient(nomNaissance As String, nomUtilise As String, prenom As String, dateNaissance As String, nir As String) As Integer
    Function CreerPatient(nom As String, prenom As String, dateNaissance As Date, nomUtilise As String, sexe As Integer, dateCreation As Date, dateModification As Date, nir As String) As Integer
    Function getRecordsetPatient(idPatient As Integer) As DAO.Recordset
    Function getHprimDatabase() As DAO.Database
    Function getHprimDirectory() As String
    Function getInfosDocument(idTable As Integer, index As Integer) As infosDocument
    Function getNomFichierCorrespondance(idCorrespondance As Integer) As String
    ''' <summary>
    ''' To go from a CIP13 code to a CIS, call this method and pass its result to getCisFromCip7.
    ''' </summary>
    Function getCip7FromCip13(cip13 As String) As String
    Function getCisFromCip7(cip7 As String) As String
    Sub validerDocumentsRecusPatient(idPatient As String)
    Sub EnvoyerVSM_DMP_Patient(idPatient As String)
    Sub Envoyer_FichierCDA_DMP(fichier As String, titre As String, type As typeDocumentDMP, idDocument As Integer, typeDoc As DMPLibrary.VIHF.Role, idPatient As String)
End Interface

Public Interface Communication_Interface
    Sub setMedecin(identifiantMedecin As String)
    ''' <summary>
    ''' Reports cancellation through the ByRef annule flag, apart from the returned string, so
    ''' callers must check both.
    ''' </summary>
    Function chargerFichierCDA(memPJ As MemoryStream, folderPath As String, emetteur As String, ByRef annule As Boolean) As String
    Sub saveVariablesBio(cdaFile As DMPLibrary.Tools.CDAReader.CDAFile, numPatient As Integer)
    Sub ajouteHistoriqueCDAPatientInconnu(folderPath As String, objet As String, emetteur As String, infosPatient As Structures_publiques_services.INDIVIDU_INS)
    Sub ajouteHistoriqueCDAPatientInconnuDeCDA(fichier As String)
    Sub majHistoriqueDocument(patientInconnu As String)
    ''' <summary>
    ''' Takes the doctor and patient identifiers as strings and the attachments as Object, so the
    ''' implementation decides which types it accepts.
    ''' </summary>
    Function ajouterPiecesJointesDossierPatient(avecXML As Boolean, pj As Object, identifiantMedecin As String, idPatient As String, nomNaissance As String, nomUtilise As String, prenom As String, dateNaissance As String) As Boolean
End Interface
