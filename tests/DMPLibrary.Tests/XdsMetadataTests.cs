/*
 * Tests that build an XDS document service against a temporary folder of JDV value-set tables,
 * then check the ebRIM submission request it produces and the CDA documents it generates.
 * Service() writes the tables, resets the static fields and the authentication singleton, fills in
 * a patient and document, and calls initialiserVariablesXDS(true) last. Because that state is
 * static and shared, the Collection attribute puts this class in a named xUnit collection, whose
 * classes do not run in parallel.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using DMPLibrary;
using DMPLibrary.DocumentRegistry_Service2;
using DMPLibrary.ServicesDMP;
using DMPLibrary.Tools;
using Xunit;

// The documents sent to the DMP (CDA) and their XDS metadata (ebRIM).
[Collection("Dossier de l'application")]
public class XdsMetadataTests {
    /// <summary>
    /// Classification scheme the first test uses to pick the format classification out of the
    /// document entry.
    /// </summary>
    const string FormatCode = "urn:uuid:a09d5840-386c-46f2-b5ad-9c3699a4309d";

    // The JDV tables the metadata codes are looked up in, with the codes used here.
    static void EcrireTable(string dossier, string table, params string[] codes) {
        // Each code becomes a Concept whose displayName repeats the code, all under one code
        // system; with no codes, as for J59 and J62, the ConceptList is empty.
        File.WriteAllText(Path.Combine(dossier, table), "<RetrieveValueSetResponse><ValueSet><ConceptList>" +
            string.Concat(codes.Select(c => "<Concept code=\"" + c + "\" codeSystem=\"1.2.250.1.213.1.1.4.99\" displayName=\"" + c + "\"/>")) +
            "</ConceptList></ValueSet></RetrieveValueSetResponse>");
    }

    static XDSDocumentBaseService Service() {
        // A fresh GUID in "N" form (32 hex digits) per call, so each test gets its own folder of
        // tables.
        string dossier = Path.Combine(Path.GetTempPath(), "dmp-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(Path.Combine(dossier, "tables"));
        string tables = Path.Combine(dossier, "tables");
        EcrireTable(tables, "JDV_J56-AuthorSpecialty-DMP.xml", "G15_10/SM26");
        EcrireTable(tables, "JDV_J57-ClassCode-DMP.xml", "11");
        EcrireTable(tables, "JDV_J58-ConfidentialityCode-DMP.xml", "N", "MASQUE_PS", "INVISIBLE_PATIENT");
        EcrireTable(tables, "JDV_J59-ContentTypeCode-DMP.xml");
        EcrireTable(tables, "JDV_J60-FormatCode-DMP.xml", "urn:ihe:iti:xds-sd:pdf:2008");
        EcrireTable(tables, "JDV_J61-HealthcareFacilityTypeCode-DMP.xml", "SA07");
        EcrireTable(tables, "JDV_J62-PracticeSettingCode-DMP.xml");
        EcrireTable(tables, "JDV_J66-TypeCode-DMP.xml", "11488-4");
        // Static fields are overwritten on every call, so each test starts from the values set
        // here rather than from an earlier test's.
        CommonServices.cheminInstanceApplication = dossier;
        BaseService.dico_roles.Clear();
        // Reappears as PID-7 in the sourcePatientInfo slot checked below.
        BaseService.date_Naissance = "19650223";

        // Singleton, so these doctor fields persist across tests until the next Service() call
        // sets them again.
        AuthentificationUtil auth = AuthentificationUtil.AuthentificationUtil_instance;
        auth.estMedecin = true;
        auth.type_Id_National = "8";
        auth.id_National = "10001234567";
        auth.nom_Patronymique_medecin = "LEFORT";
        auth.prenom_Usuel_medecin = "Paul";
        auth.nomStructure = "Cabinet Lefort";

        // documentPath ends in .pdf, which is what the format assertion relies on; the file itself
        // is never written.
        XDSDocumentBaseService service = new XDSDocumentBaseService {
            patientIns = "165022312345678", nom_Famille = "DURAND", prenom_Beneficiaire = "Marie", sexePatient = "F",
            instanceLogiciel = "1", titreDocument = "Compte rendu", commentaireDocument = "", classeDocument = "11",
            codeTypeDocument = "11488-4", documentPath = Path.Combine(dossier, "cr.pdf"), visibiliteDocument = new string[0],
        };
        service.initialiserVariablesXDS(true);
        return service;
    }

    [Fact]
    public void ANewDocumentIsSentWithItsSignatureInOneLot() {
        XDSDocumentBaseService service = Service();
        // Fixed submission date, so repeated runs build the same request.
        SubmitObjectsRequest req = service.createXDSb("", XDSDocumentBaseService.eChangeAttribut.Change_Rien, false, new DateTime(2024, 3, 15, 10, 0, 0));

        IdentifiableType[] objets = req.RegistryObjectList;
        // Expected order: submission set, document, signature, then three associations.
        Assert.Equal(6, objets.Length);
        string lot = Assert.IsType<RegistryPackageType>(objets[0]).id;
        ExtrinsicObjectType document = Assert.IsType<ExtrinsicObjectType>(objets[1]);
        Assert.Equal("Signature01", Assert.IsType<ExtrinsicObjectType>(objets[2]).id);
        // Cast throws if any of the last three objects is not an AssociationType1.
        AssociationType1[] liens = objets.Skip(3).Cast<AssociationType1>().ToArray();
        // The set holds the document and the signature, and the signature points back at the set;
        // the third link must be a signs association.
        Assert.Equal(new[] { lot + ">Document01", lot + ">Signature01", "Signature01>" + lot }, liens.Select(a => a.sourceObject + ">" + a.targetObject));
        Assert.EndsWith(":signs", liens[2].associationType);

        // The format follows the file's extension; the ids follow the document and the patient.
        ClassificationType format = document.Classification.Single(c => c != null && c.classificationScheme == FormatCode);
        Assert.Equal("urn:ihe:iti:xds-sd:pdf:2008", format.nodeRepresentation);
        Assert.Equal("1.2.250.1.213.1.1.4.99", format.Slot[0].ValueList.Value[0]);
        Assert.Equal(service.documentCDA_OID, document.ExternalIdentifier.Single(e => e.Name.LocalizedString[0].value == "XDSDocumentEntry.uniqueId").value);
        // The uniqueId is lps_oid, documentOid and instanceDocumentId joined by dots, followed by
        // ".1".
        Assert.Equal(BaseService.lps_oid + "." + service.documentOid + "." + service.instanceDocumentId + ".1", service.documentCDA_OID);
        // The first external identifier is the patient id: the INS, then the NIR OID as ISO
        // assigning authority, with type NH.
        Assert.Equal("165022312345678^^^&" + BaseService.oidNIR + "&ISO^NH", document.ExternalIdentifier[0].value);
        // The first name appears twice in PID-5.
        Assert.Equal(new[] { "PID-5|DURAND^Marie^Marie^^^^L", "PID-7|19650223", "PID-8|F" }, document.Slot.Single(s => s.name == "sourcePatientInfo").ValueList.Value);

        // The request goes on the wire as ebRIM.
        StringWriter sw = new StringWriter();
        // Serializing checks that the request actually reaches XML in the rim namespace, with the
        // counts matching the object list.
        new XmlSerializer(typeof(SubmitObjectsRequest)).Serialize(sw, req);
        XNamespace rim = EbXmlNamespaces.Rim;
        XElement xml = XElement.Parse(sw.ToString());
        Assert.Equal(2, xml.Descendants(rim + "ExtrinsicObject").Count());
        Assert.Equal(3, xml.Descendants(rim + "Association").Count());
    }

    static readonly XNamespace Hl7 = "urn:hl7-org:v3";

    /// <summary>
    /// Every list is empty except allergies, which holds the allergies passed in.
    /// </summary>
    static CDAReader.clPathologies Synthese(params CDAReader.clUneAllergie[] allergies) => new CDAReader.clPathologies {
        pathologies = new List<CDAReader.clUnePathologie>(), antecedantsMedicaux = new List<CDAReader.clUnePathologie>(),
        antecedantsChirurgicaux = new List<CDAReader.clUnePathologie>(), allergies = allergies.ToList(),
        facteursDeRisqueModeDeVie = new List<string>(), facteursDeRisqueProfessionnels = new List<string>(),
        antecedantsFamiliaux = new List<CDAReader.clUnePathologie>(), pointsDeVigilance = new List<string>(),
        traitementAuLongCours = new List<CDAReader.clTraitementAuLongCours>(), dispositifsMedicaux = new List<CDAReader.clUnePathologie>(),
    };

    // Each allergy's coded entry points to its own agent in the section's table.
    [Fact]
    public void EachAllergyOfASummaryPointsToItsOwnRowOfTheTable() {
        XElement cda = XElement.Parse(Service().creerDocumentSynthese(Synthese(
            new CDAReader.clUneAllergie { agent = "Amoxicilline", codeCis = "60234100" },
            new CDAReader.clUneAllergie { agent = "Aspirine", codeCis = "61123456" }), new DateTime(2024, 3, 15)).OuterXml);

        // Elements without an ID attribute become "", which never matches, so only allergy rows
        // are kept, in document order.
        var ids = cda.Descendants().Where(e => ((string)e.Attribute("ID") ?? "").StartsWith("allergie")).Select(e => "#" + (string)e.Attribute("ID"));
        var refs = cda.Descendants(Hl7 + "reference").Select(e => (string)e.Attribute("value")).Where(v => v.StartsWith("#allergie"));
        // Row ids are zero-padded to four digits and start at 0.
        Assert.Equal(new[] { "#allergie0000", "#allergie0001" }, ids);
        // Distinct keeps the first-seen order, so each row must be referenced, in row order, and
        // nothing else.
        Assert.Equal(ids, refs.Distinct());
    }

    // A patient summary without allergies: its default entry points to the row saying so.
    [Fact]
    public void ThePatientSummarysNoKnownAllergyEntryPointsToItsRow() {
        XElement cda = XElement.Parse(Service().creerDocumentIPS(Synthese(), new DateTime(2024, 3, 15)).OuterXml);

        // Single fails unless the document holds exactly one distinct allergy reference.
        string reference = cda.Descendants(Hl7 + "reference").Select(e => (string)e.Attribute("value")).Where(v => v.StartsWith("#allergie")).Distinct().Single();
        // Elements without an ID yield "#", which never equals the reference.
        Assert.Equal("aucune Allergie Connue", cda.Descendants().Single(e => "#" + (string)e.Attribute("ID") == reference).Value);
    }

    // A vaccination note that replaces an earlier one, whose instance id the service keeps as it is.
    [Fact]
    public void AVaccinationNoteReplacingAnEarlierOneIsBuilt() {
        XDSDocumentBaseService service = Service();
        // Marks the document as replacing the instance it currently has.
        service.ancienneInstanceDocumentId = service.instanceDocumentId;
        XElement cda = XElement.Parse(service.creerDocumentNoteDeVaccination(new CDAReader.clTraitementAuLongCours {
            medicament = "PRIORIX", code = "60234100", dateDebut = "20240315" }, new DateTime(2024, 3, 15)).OuterXml);

        // The id root is the GUID derived from lps_oid concatenated directly with
        // instanceDocumentId, with no separator, in upper case.
        Assert.Equal(XDSDocumentBaseService.GuidFromString(BaseService.lps_oid + service.instanceDocumentId).ToString().ToUpper(),
            (string)cda.Descendants(Hl7 + "substanceAdministration").Single().Element(Hl7 + "id").Attribute("root"));
    }
}
