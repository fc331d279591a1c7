using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using DMPLibrary;
using DMPLibrary.HabilitationService;
using DMPLibrary.ServicesDMP;
using DMPLibrary.SoapService;
using DMPLibrary.Tools;
using Xunit;

// 003's DMP services against the DMP stand-in (stubs/ServeurDMP), each test on a stand-in of its own
// whose first patient is the test Vitale card's (MARTIN PAUL), signed in with the test CPS card of
// stubs/native/cartes (PIN 1234) as the program signs in: its PKCS#11 module signs the assertions.
[Collection("Dossier de l'application")]
public class DmpServeurTests {
    const string Ins = "185037512345641";
    static readonly string racine = Racine();
    static readonly string sortie = AppDomain.CurrentDomain.BaseDirectory;

    static string Racine() {
        string d = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(d, "TransCAM.sln"))) d = Path.GetDirectoryName(d.TrimEnd('/'));
        return d;
    }

    static DmpServeurTests() {
        // The stand-in's certificate is this machine's DMP's (the README has the user trust it).
        string empreinte = new X509Certificate2(Path.Combine(racine, "stubs/ServeurDMP/serveur.pem")).GetCertHashString();
        ServicePointManager.ServerCertificateValidationCallback = (s, c, ch, e) => c.GetCertHashString() == empreinte;
        CommonServices.factory = new TLSi_AssertionLibrary.AssertionFactory();
        CommonServices.factory.initialize_cps_signature("CPS", "Log_SV", 0, 0, "1234");
    }

    // A stand-in with its own data, the services pointed at it, the value sets the program ships, the
    // card's certificates read, and the assertion for the card's patient signed by the card.
    static ServeurDMP.Serveur Demarrer() {
        string dossier = Path.Combine(Path.GetTempPath(), "dmp-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(Path.Combine(dossier, "tables"));
        foreach (string table in Directory.GetFiles(Path.Combine(racine, "004_TransCAM/src/setup/tables")))
            File.Copy(table, Path.Combine(dossier, "tables", Path.GetFileName(table)));
        CommonServices.cheminInstanceApplication = dossier;
        Directory.SetCurrentDirectory(dossier);
        BaseService.dico_roles.Clear();
        ServeurDMP.Serveur serveur = new ServeurDMP.Serveur(Path.Combine(sortie, "serveur.pfx"), "serveurdmp", Path.Combine(racine, "stubs/native/cartes"), Path.Combine(dossier, "dmp"));
        SoapServiceBase.DMP_Domain = "https://127.0.0.1:" + serveur.Demarrer(0) + "/si-dmp-server/v2/services";
        Assert.True(AuthentificationUtil.AuthentificationUtil_instance.loadCertificates(true, true));
        BaseService.useCPS = true;
        BaseService.date_Naissance = "19850317";
        BaseService.rafraichirVIHF(Ins);
        return serveur;
    }

    static Alimentation Envoi(string instance) {
        string pdf = Path.Combine(CommonServices.cheminInstanceApplication, instance + ".pdf");
        File.WriteAllBytes(pdf, System.Text.Encoding.ASCII.GetBytes("%PDF-1.4 compte rendu " + instance));
        Alimentation envoi = new Alimentation { patientIns = Ins, nom_Famille = "MARTIN", prenom_Beneficiaire = "PAUL", sexePatient = "M", instanceLogiciel = "1",
            titreDocument = "Compte rendu", commentaireDocument = "", classeDocument = "10", codeTypeDocument = "11488-4", documentPath = pdf,
            visibiliteDocument = new string[0], instanceDocumentId = instance };
        envoi.initialiserVariablesXDS(true);
        return envoi;
    }

    static tErreursDMP Envoyer(Alimentation envoi) {
        DateTime date = DateTime.UtcNow;
        return envoi.lancerService(envoi.loadCDADocument(envoi.documentPath, date), date);
    }

    static List<tDocumentInfos> Documents(Alimentation envoi, string statut, out tErreursDMP err) {
        err = default(tErreursDMP);
        return envoi.getDocumentsPatient(ref err, "", new List<string> { statut }, new List<string>(), eTypeRequeteRechercheAttribut.GetDocuments)
            .Where(d => d.oid == envoi.documentCDA_OID).ToList();
    }

    // Without the CPS card, the workstation's software certificates open with its own password, its ini's.
    [Fact]
    public void TheSoftwareCertificatesOpenWithTheWorkstationsPassword() {
        string dossier = Path.Combine(Path.GetTempPath(), "dmp-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(Path.Combine(dossier, "C:/certificats"));
        Directory.SetCurrentDirectory(dossier);
        CommonServices.cheminInstanceApplication = dossier;
        byte[] p12 = new X509Certificate2(Path.Combine(sortie, "serveur.pfx"), "serveurdmp", X509KeyStorageFlags.Exportable).Export(X509ContentType.Pkcs12, "motdepasseduposte");
        File.WriteAllBytes("C:/certificats/authentification.p12", p12);
        File.WriteAllBytes("C:/certificats/signature.p12", p12);
        File.WriteAllText("tcsoin.ini", "[DMP]\nmotdepassecertificats=motdepasseduposte\n");
        string ini = structures_publiques_generales.tcecini;
        structures_publiques_generales.tcecini = Path.Combine(dossier, "tcsoin.ini");
        try {
            Assert.True(new AuthentificationUtil().loadCertificates(false, true));
        } finally {
            structures_publiques_generales.tcecini = ini;
        }
    }

    [Fact]
    public void TheAuthorisationMakesThePractitionerTheTreatingDoctor() {
        ServeurDMP.Serveur serveur = Demarrer();
        CreationPatient dossier = new CreationPatient { patientIns = Ins };
        Assert.Equal(tStatutAutorisation.NON_EXISTE, dossier.getInfosPatient(BaseService.vihfElement).statutAutorisation);

        Assert.True(new SetAuthorization { patientIns = Ins }.launchExample(true, actionType.AJOUT, true, false));
        tInfosDMP infos = dossier.getInfosPatient(BaseService.vihfElement);
        Assert.Equal("DMPOk", infos.erreur.CodeErreur);
        Assert.Equal(tStatutDMP.ACTIF, infos.statutDMP);
        Assert.Equal(tStatutAutorisation.VALIDE, infos.statutAutorisation);
        Assert.True(infos.autorisationMedecinTraitant);
        // A patient the DMP does not have.
        Assert.Equal(tStatutDMP.NON_EXISTE, new CreationPatient { patientIns = "299999999999999" }.getInfosPatient(BaseService.vihfElement).statutDMP);
        Assert.Empty(Directory.GetFiles(".", "*.xml"));
        serveur.Arreter();
    }

    // The document feed: the CDA sent is found in the patient's record and read back, its PDF inside.
    [Fact]
    public void ADocumentSentToTheRecordIsFoundAndReadBack() {
        ServeurDMP.Serveur serveur = Demarrer();
        Alimentation envoi = Envoi("42");
        // Without the practitioner's authorisation the record refuses the document.
        Assert.Equal("DMPAuthorizationNotFound", Envoyer(envoi).CodeErreur);
        Assert.True(new SetAuthorization { patientIns = Ins }.launchExample(true, actionType.AJOUT, false, false));

        Assert.Equal("DMPOk", Envoyer(envoi).CodeErreur);
        tErreursDMP err;
        tDocumentInfos trouve = Documents(envoi, "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved", out err).Single();
        Assert.Equal("Compte rendu", trouve.nomDocument);

        CDAReader.CDAFile lu = CDAReader.getBinaryFileFromCDA(new MemoryStream(envoi.getDocumentDMPById(trouve.oid, trouve.repositoryId)));
        Assert.Equal("application/pdf", lu.typeFichier);
        Assert.Equal(File.ReadAllBytes(envoi.documentPath), lu.contenuFichier);
        Assert.Equal("Compte rendu", lu.titre);
        serveur.Arreter();
    }

    // A document the record stored is reported sent even when its reply can't be written in the
    // working folder (a folder stands where the file goes): reported failed, it would be sent twice.
    [Fact]
    public void ADocumentStoredIsReportedSentWhenItsReplyCannotBeWritten() {
        ServeurDMP.Serveur serveur = Demarrer();
        Assert.True(new SetAuthorization { patientIns = Ins }.launchExample(true, actionType.AJOUT, false, false));
        Alimentation envoi = Envoi("44");
        Directory.CreateDirectory(Path.Combine(CommonServices.cheminInstanceApplication, "responseAlimentation.xml"));
        File.WriteAllText("tcsoin.ini", "[DMP]\ntracexmlrq=1\n");
        string ini = structures_publiques_generales.tcecini;
        structures_publiques_generales.tcecini = Path.Combine(CommonServices.cheminInstanceApplication, "tcsoin.ini");
        try {
            Assert.Equal("DMPOk", Envoyer(envoi).CodeErreur);
        } finally {
            structures_publiques_generales.tcecini = ini;
        }
        tErreursDMP err;
        Assert.Single(Documents(envoi, "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved", out err));
        serveur.Arreter();
    }

    // The document sent and read back leaves none of the patient's data in the working folder's files.
    [Fact]
    public void ADocumentSentAndReadBackLeavesNoCopyInTheWorkingFolder() {
        ServeurDMP.Serveur serveur = Demarrer();
        Assert.True(new SetAuthorization { patientIns = Ins }.launchExample(true, actionType.AJOUT, false, false));
        Alimentation envoi = Envoi("45");
        Assert.Equal("DMPOk", Envoyer(envoi).CodeErreur);
        tErreursDMP err;
        tDocumentInfos trouve = Documents(envoi, "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved", out err).Single();
        Assert.NotNull(envoi.getDocumentDMPById(trouve.oid, trouve.repositoryId));

        Assert.Empty(Directory.GetFiles(".", "*.xml"));
        serveur.Arreter();
    }

    // The metadata update: an archived document leaves the approved ones, once only.
    [Fact]
    public void AnArchivedDocumentIsFoundAmongTheArchivedOnes() {
        ServeurDMP.Serveur serveur = Demarrer();
        Assert.True(new SetAuthorization { patientIns = Ins }.launchExample(true, actionType.AJOUT, false, false));
        Alimentation envoi = Envoi("43");
        Assert.Equal("DMPOk", Envoyer(envoi).CodeErreur);
        tErreursDMP err;
        tDocumentInfos document = Documents(envoi, "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved", out err).Single();

        Assert.Equal("DMPOk", envoi.lancerUpdateMetadonneesService(XDSDocumentBaseService.eChangeAttribut.Change_Archiver, document).CodeErreur);
        Assert.Empty(Documents(envoi, "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved", out err));
        Assert.Single(Documents(envoi, "urn:asip:ci-sis:2010:StatusType:Archived", out err));
        // It is no longer approved: archiving it again is refused.
        Assert.Equal("XDSMetadataUpdateError", envoi.lancerUpdateMetadonneesService(XDSDocumentBaseService.eChangeAttribut.Change_Archiver, document).CodeErreur);
        Assert.Empty(Directory.GetFiles(".", "*.xml"));
        serveur.Arreter();
    }

    [Fact]
    public void ThePatientSearchFindsTheCardsPatientByName() {
        ServeurDMP.Serveur serveur = Demarrer();
        Assert.True(new VerifierPatient { nom_Usuel = "MARTIN", prenom_Beneficiaire = "PAUL" }.rechercherPatient(true));
        Assert.False(new VerifierPatient { nom_Usuel = "DURAND", prenom_Beneficiaire = "MARIE" }.rechercherPatient(true));
        serveur.Arreter();
    }

    // The patient's name searched for is not left in the working folder.
    [Fact]
    public void ThePatientSearchLeavesNoRequestInTheWorkingFolder() {
        ServeurDMP.Serveur serveur = Demarrer();
        Assert.True(new VerifierPatient { nom_Usuel = "MARTIN", prenom_Beneficiaire = "PAUL" }.rechercherPatient(true));
        Assert.Empty(Directory.GetFiles(".", "*.xml"));
        serveur.Arreter();
    }
}
