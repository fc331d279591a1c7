/*
 * Signs a small CDA with getXadesSignature and a PKCS#12 test certificate, then reloads the
 * returned bytes as XML. It checks that the root Id is the fourth argument and that the IHE
 * manifest has a reference to "urn:oid:" plus the first argument. That reference's digest must
 * equal getHashFromNode on the same CDA. Finally ExtendedSignedXml must verify the signature
 * against the certificate.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using DMPLibrary.IHEXades;
using DMPLibrary.ServicesDMP;
using Xunit;

// The signature that goes with a document sent to the DMP, as 003 builds it (getXadesSignature): its
// id, the IHE manifest that carries the document's digest, and a value that verifies. The XAdES
// properties themselves are stubs/Xades' output.
public class XadesSignatureTests {
    /// <summary>
    /// This is the XML-DSig namespace, bound to the "ds" prefix for the XPath queries.
    /// </summary>
    const string Dsig = "http://www.w3.org/2000/09/xmldsig#";

    // A self-signed certificate of a test practitioner with its RSA key (PKCS#12, password "test").
    const string CertificatDeTest =
        "MIIGIQIBAzCCBecGCSqGSIb3DQEHAaCCBdgEggXUMIIF0DCCAs8GCSqGSIb3DQEHBqCCAsAwggK8AgEAMIICtQYJKoZIhvcNAQcB" +
        "MBwGCiqGSIb3DQEMAQMwDgQI5lT86ZjuejYCAggAgIICiNc0+u+upmlmqW4VwNjVDe1o+IbpwyBcHmrh/wwnOd+hd75Me3y7dxB/" +
        "vKVRFgGMpO1a34qniDb6spmPZUrAJIShURNR/TzkWR8G74EDyg2jZN1WfVJiHgqcNpkje5GzoCzdOzmRn9F9lWNAqj72P5Y5C7wc" +
        "lUIr0QYZtU8CYdB/CxZadNGWcquLCGYHwi6C+c/4UmPOQQzJ2oUvix82q8HbbN2aOWMsq8knvU7V9hVr+V2zTnzo/4eZQYK12+r0" +
        "UjG+xojx2f7UpTuzo7bNnO4lbTjxMfE+8Ps/P4ZiYPD6pvNTAKRyiwaTcf/VyjUD3z0rB0wGbeQZckSrwYOmJaieoUGBYp6/Wu8I" +
        "MsDW+vRn3KAbh+6Y3v9ZGacw0eQsa7gMNwDp8QahGzouEU776K/DBweJteEB0hxjK8UW6YdVCYPGuYut/9J4TtPMor0C71hWIYcM" +
        "UJKmEHjMkMbzaqrWn80PzU8BSJ4+Y/hb8TJzWbmA4xPS3D7OGkGoVOXZi8T9+muXLEzcZz1ddWjY4i0OjXrkAQPPe5GG+xbQiF+E" +
        "g6u6rgf3Riq3tCh3DRWUE28mVFdA3VsbGtf33DaNMu7U/tloGOmb4iECJszLyUsll1tzBc/javooDkXbA3aIB16HqQsR3IIs0nQR" +
        "fuyjSl1dDvYqcjRPtopZARGLyNPuP1F3vK0cHQi702wyopVqv2+BlbbzsrdifdR48Zt/727+hKJzO8k4kYBMxxEl6Hov9mvh4ykZ" +
        "3IieqiNe0lSIAIhz+niE9RiUt9v5hFmEu4xu+yLRhE49sXOmStDppk4WvHXbucUIarAgJYxCGOotMqqKweQOdGQnMBm4m2Lt8A6Y" +
        "LGmZiFxwVDCCAvkGCSqGSIb3DQEHAaCCAuoEggLmMIIC4jCCAt4GCyqGSIb3DQEMCgECoIICpjCCAqIwHAYKKoZIhvcNAQwBAzAO" +
        "BAhrV+EB3+N1QAICCAAEggKAl68P216SraImMYTU8v6E3i5NMutZbv3MpTySC+WYeqNXmj5DzMNCGflgeE6LQqQ3GKbFTvM4Mwx4" +
        "027BIlAkxuUMxvIdmyvBjvXpE5vcdWP4QKPuPI8uIjPAel+YhIL6APL7krvXIjhK8vbd/s+/kQArWkY1sQa1vaxZ6kzPqF03IjaV" +
        "/egg7nsIlOgJ+6dd4RUmu8VkMccRPxQMjbRUUNziUBvyPmSP8tO+rcEpQYcklH36bn4gmppFW8a6x/voQ5qeRAoCTRSBTfZXKyfH" +
        "NUYC3J1rECFxFdHu3qHxFgkqM12y4KdHvfQtG+mTj4wB1JU8+scAMa0v/1uqWFL92ZaYZxobpqARcUmNRC4zo7oSHXVfOWQE8LSt" +
        "dm/xJSlCkp+ZLHbZP6FiFgJpPKJDdH1EYCUmMl4xQdiD/oOaFZ3o/ENzYLe8f5a7ppP7r54y207bC5C8deR0O6BJq2vKJlGVXPTw" +
        "fxNgbMsKSQYJwGckWFPxpO51kDpNVZyVgXSAHcvIxoXtTUIkRzOf5Kl4W8lS8ZWlX412e8eBKhBsYmbsd/bR9eRWZg6YTEG40ekJ" +
        "Sa9Db30PxHVlIBRPUkdbkugLSPD9e3puMkOOa3W/mrJtqD7oYhbWtOR+KDT53EmMMnDoqMaQVwtcajkovQoOL5dvY/0Wt015nhjj" +
        "JL35q5DuqgLtp/hIJpLMETeYzFyOFd7V33BadUF35qtRdru3gt4eVkGIBdqp+hbylwl3tMfrlDqx21E2V4TdDlu23hZahNfrQkdc" +
        "ilKjrbpxQP43yX4EKtl2i6/hkReonLJZKkv0QaQFIPY7mmwq0zerXz2izuc0npAIXSAdN9cbWZw5WDElMCMGCSqGSIb3DQEJFTEW" +
        "BBSIb9rGJEKfuEEsvZKA83/Zs7kDLzAxMCEwCQYFKw4DAhoFAAQU+Dgr08duG5vQUUjdzh7K1yxZbQoECJ8dKVM2KxKEAgIIAA==";

    [Fact]
    public void TheSignatureCoversTheDocumentThroughTheIheManifest() {
        // The key is loaded as exportable so it can be used to sign; the password is the one given
        // in the comment above.
        X509Certificate2 certificat = new X509Certificate2(Convert.FromBase64String(CertificatDeTest), "test", X509KeyStorageFlags.Exportable);
        XmlDocument cda = new XmlDocument();
        cda.LoadXml("<ClinicalDocument xmlns=\"urn:hl7-org:v3\"><title>Compte rendu</title></ClinicalDocument>");

        // The first OID becomes the manifest reference URI and the fourth becomes the signature's
        // Id.
        byte[] signature = Alimentation.getXadesSignature(cda, "1.2.3.4.1", "1.2.3.4.3", "1.2.3.4.4", certificat);

        // Whitespace is preserved because it is part of the signed content, and dropping it could
        // make verification fail.
        XmlDocument doc = new XmlDocument { PreserveWhitespace = true };
        doc.LoadXml(Encoding.UTF8.GetString(signature));
        XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
        ns.AddNamespace("ds", Dsig);
        Assert.Equal("1.2.3.4.4", doc.DocumentElement.GetAttribute("Id"));
        // The XPath selects the digest of the manifest reference whose URI points at the document
        // OID.
        XmlNode empreinteDocument = doc.SelectSingleNode("//ds:Manifest[@Id='IHEManifest']/ds:Reference[@URI='urn:oid:1.2.3.4.1']/ds:DigestValue", ns);
        // The expected digest is computed from the same XmlDocument, so the manifest must carry
        // exactly that hash in base64.
        Assert.Equal(Convert.ToBase64String(XDSDocumentBaseService.getHashFromNode(cda)), empreinteDocument.InnerText);

        // The signed XML is reloaded from the parsed root element, so verification reads only what
        // was returned.
        ExtendedSignedXml verif = new ExtendedSignedXml();
        verif.LoadXml(doc.DocumentElement);
        // The true argument asks for the signature value to be checked with the certificate's key,
        // without validating a chain for this self-signed certificate.
        Assert.True(verif.CheckSignature(certificat, true));
    }
}
