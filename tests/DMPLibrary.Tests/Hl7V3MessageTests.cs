/*
 * Builds the patient search and record creation messages with VerifierPatient and CreationPatient.
 * It serialises them with XmlSerializer, then checks element names, attributes and order in the
 * HL7 v3 namespace with LINQ to XML.
 */
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using DMPLibrary.ServicesDMP;
using Xunit;

// The HL7v3 patient messages the DMP services send, as they go on the wire.
public class Hl7V3MessageTests {
    static readonly XNamespace Hl7 = "urn:hl7-org:v3";

    /// <summary>
    /// Serialising to a string and parsing it back gives an XElement tree that the assertions can
    /// query by namespace.
    /// </summary>
    static XElement Serialiser<T>(T message) {
        StringWriter sw = new StringWriter();
        new XmlSerializer(typeof(T)).Serialize(sw, message);
        return XElement.Parse(sw.ToString());
    }

    [Fact]
    public void ThePatientQueryCarriesTheIdentityItSearchesFor() {
        // The message root, interaction id and sender device id are checked before the searched
        // name.
        XElement msg = Serialiser(new VerifierPatient { nom_Usuel = "DURAND", prenom_Beneficiaire = "Marie" }.rechercherPatientHl7V3Message());

        Assert.Equal(Hl7 + "PRPA_IN201305UV02", msg.Name);
        Assert.Equal("XML_1.0", (string)msg.Attribute("ITSVersion"));
        Assert.Equal("PRPA_IN201305UV02", (string)msg.Element(Hl7 + "interactionId").Attribute("extension"));
        Assert.Equal(BaseService.lps_oid, (string)msg.Element(Hl7 + "sender").Element(Hl7 + "device").Element(Hl7 + "id").Attribute("root"));
        Assert.Equal("RCV", (string)msg.Element(Hl7 + "receiver").Attribute("typeCode"));
        XElement name = msg.Descendants(Hl7 + "livingSubjectName").Single().Element(Hl7 + "value");
        // The order is checked too: family comes before given in the name value.
        Assert.Equal(new[] { "family", "given" }, name.Elements().Select(e => e.Name.LocalName));
        Assert.Equal("DURAND", (string)name.Element(Hl7 + "family"));
        Assert.Equal("Marie", (string)name.Element(Hl7 + "given"));

        // Without a name there is nothing to search for.
        Assert.Null(new VerifierPatient { nom_Usuel = "", prenom_Beneficiaire = "" }.rechercherPatientHl7V3Message());
    }

    [Fact]
    public void TheRecordCreationSendsTheConsentAsATypedBoolean() {
        // The arguments are the patient id, the gender code and the family name, and each is
        // expected at its place under patient.
        XElement msg = Serialiser(new CreationPatient().createPatientHl7V3Message("165022312345678", "F", "DURAND"));

        XElement patient = msg.Descendants(Hl7 + "patient").Single();
        Assert.Equal("165022312345678", (string)patient.Element(Hl7 + "id").Attribute("extension"));
        XElement person = patient.Element(Hl7 + "patientPerson");
        Assert.Equal("F", (string)person.Element(Hl7 + "administrativeGenderCode").Attribute("code"));
        // The first family element carries the BR qualifier.
        Assert.Equal("BR", (string)person.Element(Hl7 + "name").Elements(Hl7 + "family").First().Attribute("qualifier"));
        XElement consent = patient.Elements(Hl7 + "subjectOf").First().Element(Hl7 + "administrativeObservation").Element(Hl7 + "value");
        // The consent value must be typed xsi:type="BL" with the literal "true", not just hold
        // text.
        Assert.Equal("BL", (string)consent.Attribute(XNamespace.Get("http://www.w3.org/2001/XMLSchema-instance") + "type"));
        Assert.Equal("true", (string)consent.Attribute("value"));
    }
}
