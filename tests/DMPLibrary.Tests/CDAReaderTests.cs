/*
 * Feeds CDA XML built in memory to CDAReader.getBinaryFileFromCDA and checks what it reads back.
 * Document wraps each test's body in one shared header, patient and author, and Lire sets the
 * static application folder before every read. The tests cover a base64 PDF body, a structured
 * body, a vaccination entry with a dose range, and a truncated document.
 */
using System;
using System.IO;
using System.Text;
using DMPLibrary.ServicesDMP;
using DMPLibrary.Tools;
using Xunit;

/// <summary>
/// xUnit runs the tests of one collection one after another; the tests in this collection all set
/// the same static CommonServices.cheminInstanceApplication.
/// </summary>
[Collection("Dossier de l'application")]
public class CDAReaderTests {
    const string Hl7 = "urn:hl7-org:v3";

    static CDAReader.CDAFile Lire(string xml) {
        // The static folder is set to the temp directory on every read, since other tests in the
        // collection point it elsewhere.
        CommonServices.cheminInstanceApplication = Path.GetTempPath();
        using (MemoryStream ms = new MemoryStream(Encoding.UTF8.GetBytes(xml)))
            return CDAReader.getBinaryFileFromCDA(ms);
    }

    /// <summary>
    /// The patient carries two ids: the INSC-rooted one is expected as insPatient and the
    /// NIR-rooted one as patient.id. The names marked BR are the birth names; the SP family name
    /// and the unqualified given name are the other two.
    /// </summary>
    static string Document(string corps) =>
        "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" +
        "<ClinicalDocument xmlns=\"" + Hl7 + "\">" +
        "<id root=\"1.2.250.1.999\" extension=\"DOC-42\"/>" +
        "<code code=\"11488-4\"/>" +
        "<title>Compte rendu de consultation</title>" +
        "<effectiveTime value=\"20240315\"/>" +
        "<versionNumber value=\"2\"/>" +
        "<recordTarget><patientRole>" +
        "<id root=\"" + BaseService.oidINSC_Prod + "\" extension=\"1650223123456\"/>" +
        "<id root=\"" + BaseService.oidNIR_Prod + "\" extension=\"165022312345678\"/>" +
        "<addr><houseNumber>12</houseNumber><streetName>rue des Lilas</streetName><postalCode>75011</postalCode><city>Paris</city></addr>" +
        "<patient><name><given qualifier=\"BR\">Marie</given><given>Marie Claire</given><family qualifier=\"BR\">Durand</family><family qualifier=\"SP\">Martin</family></name>" +
        "<birthTime value=\"19650223\"/></patient>" +
        "</patientRole></recordTarget>" +
        "<author><assignedAuthor><id root=\"" + BaseService.oidGestionDePersonnes + "\" extension=\"810001234567\"/>" +
        "<assignedPerson><name><given>Paul</given><family>Lefort</family></name></assignedPerson></assignedAuthor></author>" +
        corps +
        "</ClinicalDocument>";

    [Fact]
    public void ReadsTheHeaderThePatientTheAuthorAndTheAttachedFile() {
        // The PDF travels as base64 text in a nonXMLBody with representation B64, and must come
        // back as the same bytes with the mediaType as its type.
        byte[] pdf = Encoding.ASCII.GetBytes("%PDF-1.4 compte rendu");
        CDAReader.CDAFile cda = Lire(Document(
            "<component><nonXMLBody><text mediaType=\"application/pdf\" representation=\"B64\">" +
            Convert.ToBase64String(pdf) + "</text></nonXMLBody></component>"));

        Assert.NotNull(cda);
        Assert.Equal("1.2.250.1.999", cda.idCDARoot);
        Assert.Equal("DOC-42", cda.idCDAExtension);
        Assert.Equal("Compte rendu de consultation", cda.titre);
        Assert.Equal("11488-4", cda.codeTypeCDA);
        Assert.Equal("2", cda.numeroVersion);
        // effectiveTime "20240315" is read as yyyyMMdd and gives 15 March 2024.
        Assert.Equal(new DateTime(2024, 3, 15), cda.dateCDA);
        Assert.Equal("1650223123456", cda.insPatient);

        Assert.Equal("Durand", cda.patient.nom);
        // The BR family name gives nom and the SP one gives nomUtilise.
        Assert.Equal("Martin", cda.patient.nomUtilise);
        Assert.Equal("Marie", cda.patient.prenom);
        Assert.Equal("Marie Claire", cda.patient.prenoms);
        // birthTime "19650223" comes back as the string "23/02/1965", day first.
        Assert.Equal("23/02/1965", cda.patient.dateNaissanceStr);
        Assert.Equal("165022312345678", cda.patient.id);
        Assert.Equal("75011", cda.patient.adresse.cp);
        Assert.Equal("Paris", cda.patient.adresse.ville);

        Assert.Equal("Lefort", cda.auteur.nom);
        Assert.Equal("Paul", cda.auteur.prenom);
        Assert.Equal("810001234567", cda.auteur.id);

        Assert.Equal("application/pdf", cda.typeFichier);
        Assert.Equal(pdf, cda.contenuFichier);
    }

    [Fact]
    public void ReadsTheBiologyResultsOfAStructuredBody() {
        // A structuredBody section's narrative text is expected in contenuHTML, and with no
        // nonXMLBody there are no file bytes.
        CDAReader.CDAFile cda = Lire(Document(
            "<component><structuredBody><component><section>" +
            "<code code=\"18719-5\"/><text><paragraph>Biochimie</paragraph></text>" +
            "</section></component></structuredBody></component>"));

        Assert.NotNull(cda);
        Assert.Contains("Biochimie", cda.contenuHTML);
        Assert.Null(cda.contenuFichier);
    }

    [Fact]
    public void ReadsAVaccinationGivenInHalfDoses() {
        // The dose's low and high values become the minimum and maximum quantities, with the unit
        // taken from low. The administration date "20240110" is expected as "10/01/2024".
        CDAReader.CDAFile cda = Lire(Document(
            "<component><structuredBody><component><section>" +
            "<code code=\"11369-6\"/><text><paragraph>Vaccinations</paragraph></text>" +
            "<entry><substanceAdministration classCode=\"SBADM\" moodCode=\"EVN\">" +
            "<effectiveTime value=\"20240110\"/>" +
            "<doseQuantity><low value=\"0.5\" unit=\"mL\"/><high value=\"1.5\" unit=\"mL\"/></doseQuantity>" +
            "</substanceAdministration></entry>" +
            "</section></component></structuredBody></component>"));

        Assert.NotNull(cda);
        CDAReader.clTraitementAuLongCours vaccination = Assert.Single(cda.vaccinations);
        Assert.Equal(0.5, vaccination.quantiteMin);
        Assert.Equal(1.5, vaccination.quantiteMax);
        Assert.Equal("mL", vaccination.uniteMin);
        Assert.Equal("10/01/2024", vaccination.dateDebut);
    }

    [Fact]
    public void AnUnreadableDocumentGivesNull() {
        // A truncated document that cannot be parsed yields null rather than an exception.
        Assert.Null(Lire("<ClinicalDocument xmlns=\"" + Hl7 + "\"><title>tronqué"));
    }
}
