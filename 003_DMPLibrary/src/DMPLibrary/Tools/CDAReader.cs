/*
 * Parses CDA clinical documents from XML into CDAFile and its nested classes, reads the action
 * type out of submission metadata, and renders a CDA to HTML or PDF through an XSL stylesheet.
 * getBinaryFileFromCDA loads the XML, finds the ClinicalDocument element (either at the top level
 * or wrapped in stylesheet/Contenu) and hands it to traiterCDA. traiterCDA first indexes every
 * ID-bearing element under text nodes into the static dictTextReferences, then walks the header
 * and the body. Body sections are sent by their section code to chargeSynthese, chargeEntryBio or
 * chargerSubstanceAdministration, whose helpers resolve #references through that dictionary. Load
 * failures are logged to CDA.log and come back as null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Xsl;
using System.Linq;

namespace DMPLibrary.Tools
{
    /// <summary>
    /// Every method works on its own locals except dictTextReferences. That dictionary is the one
    /// piece of static state, and each call to traiterCDA replaces it.
    /// </summary>
    public static class CDAReader
    {
        // Static Dict used to build the "text" of the CDA in a 1 dim list to find them easier
        private static Dictionary<string, string> dictTextReferences;


        /// <summary>
        /// Convenience entry that opens a file by path and parses it with getBinaryFileFromCDA.
        /// Parse errors are caught inside that method and come back as null, so when the file
        /// opens, execution always reaches the Close call below.
        /// </summary>
        public static CDAReader.CDAFile getBinaryFileFromCDAStr(string cdaFilePath)
        {
            // FileMode.Open throws if the path does not exist or cannot be opened, and nothing
            // here catches that exception, so it reaches the caller.
            FileStream fs = File.Open(cdaFilePath, FileMode.Open);
            CDAReader.CDAFile cdaCharge = getBinaryFileFromCDA(fs);
            fs.Close();
            return cdaCharge;
        }

        /// <summary>
        /// Recursively visits a node and all of its descendants. For every element with an ID
        /// attribute, it stores that value together with the element's InnerXml in
        /// dictTextReferences. Text and comment nodes have null Attributes; the first test skips
        /// them, but their children are still visited. Dictionary.Add throws on an ID seen twice in
        /// the same document. That exception rises through traiterCDA to getBinaryFileFromCDA,
        /// which logs it and returns null.
        /// </summary>
        private static void addToDict(XmlNode textNode)
        {
            if (textNode.Attributes != null)
            {
                XmlAttribute attr = textNode.Attributes["ID"];
                if (attr != null)
                {
                    dictTextReferences.Add(attr.Value, textNode.InnerXml);
                }
            }
            foreach (XmlNode node in textNode.ChildNodes)
            {
                addToDict(node);
            }
        }

        /// <summary>
        /// Turns a CDA addr element into an adresseStruct by one of two routes. When no
        /// streetAddressLine child exists, it uses the structured parts. Otherwise it tries to
        /// split the free-text lines heuristically. Each recognised child overwrites the value from
        /// an earlier one of the same name, so a repeated element keeps its last occurrence, and
        /// unknown children are ignored.
        /// </summary>
        private static CDAReader.adresseStruct lireAdresse(XmlNode addrNode)
        {
            string numeroRue = "";
            string nomRue = "";
            string unitId = "";
            string postalCode = "";
            string lieuInsee = "";
            string city = "";
            string country = "";
            // Free-text lines are collected in document order, because the split below relies on
            // position: the last line is expected to hold the postal code and town, and the one
            // before it the street.
            List<string> streetAddressLines = new List<string>();
            foreach (XmlNode addrSubNode in addrNode.ChildNodes)
            {
                if (addrSubNode.LocalName == "houseNumber")
                {
                    numeroRue = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "streetName")
                {
                    nomRue = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "unitID")
                {
                    unitId = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "postalCode")
                {
                    postalCode = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "county")
                {
                    lieuInsee = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "city")
                {
                    city = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "country")
                {
                    country = addrSubNode.InnerText;
                }
                else if (addrSubNode.LocalName == "streetAddressLine")
                {
                    streetAddressLines.Add(addrSubNode.InnerText);
                }
            }
            CDAReader.adresseStruct adr = new CDAReader.adresseStruct();
            String adrAff = "";
            // Structured route. rue joins house number and street name with a space, so when both
            // are missing rue is a single space. A unitID goes on a second line of rue. Example:
            // houseNumber 12, streetName X and unitID B give rue "12 X\nB".
            if (streetAddressLines.Count == 0)
            {
                adr.rue = numeroRue + " " + nomRue;
                adrAff = numeroRue + " " + nomRue;
                if (unitId.Length > 0)
                {
                    adrAff += " " + unitId;
                    adr.rue += "\n" + unitId;
                }
                // Postal code and the county value are both copied as given, even when empty.
                // lieuInsee is filled from the county element.
                adr.cp = postalCode;
                adr.lieuInsee = lieuInsee;
                if (postalCode.Length > 0)
                {
                    adrAff += " " + postalCode;
                }
                else if (lieuInsee.Length > 0)
                {
                    adrAff += " " + lieuInsee;
                }
                // city is copied into ville whether or not it is empty.
                adr.ville = city;
                adrAff += " " + city;
                if (country.Length > 0)
                {
                    adrAff += " " + country;
                }
            }
            else
            {
                // Si des bouts d'adresse, je les concats puis je tente de faire un partage automatique du cp et de la ville
                for (int i = 0; i < streetAddressLines.Count; i++)
                {
                    if (i > 0)
                    {
                        adrAff += " ";
                    }
                    adrAff += streetAddressLines[i];
                }

                // Free-text route. At least two lines are needed, and the last line's first word
                // must parse as an int. With a single line, or when the first word is not numeric,
                // cp, ville, rue and nom all keep their empty defaults.
                if (streetAddressLines.Count >= 2)
                {
                    // Splitting on single spaces means that a double space yields an empty word.
                    // Such an empty word would join ville as an extra space, or make the numeric
                    // test fail if it came first.
                    string[] lastArValues = streetAddressLines[streetAddressLines.Count - 1].Split(' ');
                    int intTest;
                    // Example: lines "A", "3 X" and "12345 TOWN NAME" give cp "12345", ville "TOWN
                    // NAME", rue "3 X" and nom "A". The postal code goes through int parsing and
                    // back, so "01234" comes out as "1234".
                    if (lastArValues.Length >= 2 && int.TryParse(lastArValues[0], out intTest))
                    {
                        // c'est bon, on essais de parser
                        adr.cp = System.Convert.ToString(intTest);
                        adr.ville = lastArValues[1];
                        for (int i = 2; i < lastArValues.Length; i++) // Je concat tous les mots si plusieurs mots pour le lieu
                        {
                            adr.ville += " " + lastArValues[i];
                        }
                        adr.rue = streetAddressLines[streetAddressLines.Count - 2];
                        // nom is taken from the first line only when there are three or more
                        // lines. With exactly two lines, the first line is already used as rue.
                        if (streetAddressLines.Count > 2)
                        {
                            adr.nom = streetAddressLines[0];
                        }
                    }
                }
            }
            return adr;
        }

        // convertit un nodeXML de personne en personne
        private static CDAReader.clUnePersonne chargerPersonEntity(XmlNode participantNode)
        {
            // Fills a clUnePersonne from a role element such as patientRole, assignedAuthor,
            // relatedEntity, associatedEntity or assignedEntity by scanning its direct children.
            // Later children of the same kind overwrite earlier ones, except telecom values, which
            // accumulate in tels. chargerRencontre and chargeEntryBio reuse this method for
            // performers, participants and authors.
            CDAReader.clUnePersonne personne = new CDAReader.clUnePersonne();
            foreach (XmlNode subNode in participantNode.ChildNodes)
            {
                // Only an id whose root matches one of the four person-identifier roots held in
                // ServicesDMP.BaseService is kept, and its root is stored in idOrganisation. Any
                // other root, or a missing extension, leaves id empty. A later organisation id
                // rewrites idOrganisation.
                if (subNode.LocalName == "id")
                {
                    string uin = "";
                    if (subNode.Attributes["root"] != null)
                    {
                        uin = subNode.Attributes["root"].Value;
                    }
                    if (subNode.Attributes["extension"] != null)
                    {
                        if (uin == ServicesDMP.BaseService.oidNIR_Prod || uin == ServicesDMP.BaseService.oidNIR_Test || uin == ServicesDMP.BaseService.oidNIA || uin == ServicesDMP.BaseService.oidGestionDePersonnes)
                        {
                            personne.id = subNode.Attributes["extension"].Value;
                            personne.idOrganisation = uin;
                        }
                    }
                }
                else if (subNode.LocalName == "code")
                {
                    // personne
                    if (subNode.Attributes["code"] != null)
                    {
                        // codeSpecialite takes the role's own code attribute. If there are several
                        // code children, the last one wins.
                        personne.codeSpecialite = subNode.Attributes["code"].Value;
                    }
                }
                else if (subNode.LocalName == "telecom")
                {
                    if (subNode.Attributes["value"] != null)
                    {
                        // Every telecom value is kept in order, whatever its kind, so tels can mix
                        // phone, fax and mail URIs as they appear in the XML.
                        personne.tels.Add(subNode.Attributes["value"].Value);
                    }
                }
                else if (subNode.LocalName == "addr")
                {
                    // personne
                    personne.adresse = lireAdresse(subNode);
                }
                else if (subNode.LocalName == "associatedPerson" || subNode.LocalName == "relatedPerson" || subNode.LocalName == "patient" || subNode.LocalName == "guardianPerson" || subNode.LocalName == "assignedPerson")
                {
                    // The nested person element carries the names, birth data and gender. Only its
                    // direct children are examined, and the same code serves the patient, an
                    // assigned author, a guardian and related persons.
                    foreach (XmlNode assosPersonSubNode in subNode.ChildNodes)
                    {
                        if (assosPersonSubNode.LocalName == "name")
                        {
                            foreach (XmlNode nameNode in assosPersonSubNode.ChildNodes)
                            {
                                string qualifor = "";
                                // Children of name that are not elements, such as text or
                                // comments, have null Attributes, so that is checked before
                                // qualifier is read.
                                if (nameNode.Attributes != null && nameNode.Attributes["qualifier"] != null)
                                {
                                    qualifor = nameNode.Attributes["qualifier"].Value;
                                }
                                // A given part qualified BR goes to prenom and one qualified CL
                                // goes to prenomUtilise. Any other given part goes to prenoms, and
                                // if prenom is still empty, the first word of prenoms becomes
                                // prenom. Example: an unqualified given "X Y" with no earlier BR
                                // part sets prenoms "X Y" and prenom "X". Every part has curly
                                // apostrophes replaced by straight ones.
                                if (nameNode.LocalName == "given")
                                {
                                    if (qualifor == "BR")
                                    {
                                        personne.prenom = nameNode.InnerText.Replace("’", "'");
                                    }
                                    else if (qualifor == "CL")
                                    {
                                        personne.prenomUtilise = nameNode.InnerText.Replace("’", "'");
                                    }
                                    else
                                    {
                                        personne.prenoms = nameNode.InnerText.Replace("’", "'");
                                        if (personne.prenom.Length == 0)
                                        {
                                            string[] lettures = personne.prenoms.Split(' ');
                                            personne.prenom = lettures[0];
                                        }
                                    }
                                }
                                // A family part qualified BR goes to nom; any other family part,
                                // including one with no qualifier, goes to nomUtilise.
                                if (nameNode.LocalName == "family")
                                {
                                    if (qualifor == "BR")
                                    {
                                        personne.nom = nameNode.InnerText.Replace("’", "'");
                                    }
                                    else
                                    {
                                        personne.nomUtilise = nameNode.InnerText.Replace("’", "'");
                                    }
                                }
                            }
                            // These fallbacks run after every part of one name element has been
                            // read, so the order of given and family elements does not change
                            // them. Example: a single unqualified family "X" sets nomUtilise "X",
                            // and this step then copies it into nom.
                            if (personne.nom.Length == 0)
                            {
                                personne.nom = personne.nomUtilise;
                            }
                            if (personne.prenoms.Length == 0)
                            {
                                personne.prenoms = personne.prenom;
                            }
                            if (personne.prenom.Length == 0)
                            {
                                personne.prenom = personne.prenomUtilise;
                            }
                        }
                        else if (assosPersonSubNode.LocalName == "birthTime")
                        {
                            if (assosPersonSubNode.Attributes["value"] != null)
                            {
                                // The stored birth date is text in dd/MM/yyyy form. A compact
                                // value shorter than eight characters makes
                                // formatDateDeNaissanceCDA throw, and that exception aborts the
                                // whole document.
                                personne.dateNaissanceStr = CDAReader.formatDateDeNaissanceCDA(assosPersonSubNode.Attributes["value"].Value).ToString("dd/MM/yyyy");
                            }
                        }
                        else if (assosPersonSubNode.LocalName == "birthPlace")
                        {
                            // A birthPlace always replaces adresseNaissance with a new object.
                            // Only lieuInsee is filled, from place/addr/county, and every other
                            // field stays empty.
                            personne.adresseNaissance = new CDAReader.adresseStruct();
                            foreach (XmlNode placeNode in assosPersonSubNode.ChildNodes)
                            {
                                if (placeNode.LocalName == "place")
                                {
                                    foreach (XmlNode addrPlaceNode in placeNode.ChildNodes)
                                    {
                                        if (addrPlaceNode.LocalName == "addr")
                                        {
                                            foreach (XmlNode countyNode in addrPlaceNode.ChildNodes)
                                            {
                                                if (countyNode.LocalName == "county")
                                                {
                                                    personne.adresseNaissance.lieuInsee = countyNode.InnerText;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else if (assosPersonSubNode.LocalName == "administrativeGenderCode")
                        {
                            // Reading the code attribute has no null check, so a gender element
                            // without code throws. When no gender element is present, sexe keeps
                            // its default "F".
                            personne.sexe = assosPersonSubNode.Attributes["code"].Value;
                        }
                    }
                }
                else if (subNode.LocalName == "scopingOrganization" || subNode.LocalName == "representedOrganization" || subNode.LocalName == "playingEntity")
                {
                    // personne
                    foreach (XmlNode organSubNode in subNode.ChildNodes)
                    {
                        // These organisation children come from scopingOrganization,
                        // representedOrganization or playingEntity and describe the structure the
                        // person acts for.
                        if (organSubNode.LocalName == "name")
                        {
                            personne.nomOrganisation = organSubNode.InnerText;
                        }
                        else if (organSubNode.LocalName == "id")
                        {
                            // idOrganisation is reset and rebuilt as "/" followed by the
                            // extension, which discards any root stored earlier from a person id.
                            // Example: extension 123 gives "/123", and with no extension the field
                            // ends up empty.
                            personne.idOrganisation = "";
                            if (organSubNode.Attributes["extension"] != null)
                            {
                                personne.idOrganisation = personne.idOrganisation + "/" + organSubNode.Attributes["extension"].Value;
                            }
                        }
                        else if (organSubNode.LocalName == "addr")
                        {
                            // The organisation address is kept apart from the personal address, so
                            // both can be present on the same person.
                            personne.adresseOrganisation = lireAdresse(organSubNode);
                        }
                    }
                }
            }
            return personne;
        }

        // charge l'entête et le corps d'un ClinicalDocument
        private static CDAReader.CDAFile traiterCDA(ref XmlDocument xmlDocument, XmlNode node)
        {
            // The dictionary is rebuilt from every element named text anywhere in the document
            // before the header walk starts. This order matters because chargeTexteReference and
            // chargeCommentaireDeAct look references up while sections are parsed.
            // GetElementsByTagName compares qualified names, so unprefixed text elements are the
            // ones found.
            dictTextReferences = new Dictionary<string, string>();
            foreach (XmlNode textNode in xmlDocument.GetElementsByTagName("text"))
            {
                foreach (XmlNode textSubNode in textNode.ChildNodes)
                {
                    addToDict(textSubNode);
                }
            }
            // Only variables, media, vaccinations and codeActesRealises get lists here.
            // pathologies is created by chargeSynthese for summary documents only and otherwise
            // stays null. Person fields stay null when their header element is absent.
            CDAReader.CDAFile cdaRet = new CDAReader.CDAFile();
            cdaRet.variables = new List<CDAReader.var_biologie>();
            cdaRet.media = new List<CDAReader.mediaFile>();
            cdaRet.vaccinations = new List<CDAReader.clTraitementAuLongCours>();
            cdaRet.codeActesRealises = new List<string>();
            // Only the direct children of ClinicalDocument are visited, in document order. Later
            // branches rely on that order, for instance the body test on codeTypeCDA.
            foreach (XmlNode headerNode in node.ChildNodes)
            {
                // The first id fixes idCDARoot because the emptiness test fails from then on, so
                // later ids are ignored. A setId overwrites the root wherever it appears. If that
                // setId has no extension, the extension taken from id is kept next to the setId
                // root. A missing root attribute throws.
                if (headerNode.LocalName == "id")
                {
                    if (cdaRet.idCDARoot.Length == 0)
                    {
                        cdaRet.idCDARoot = headerNode.Attributes["root"].Value;
                        if (headerNode.Attributes["extension"] != null)
                        {
                            cdaRet.idCDAExtension = headerNode.Attributes["extension"].Value;
                        }
                    }
                }
                else if (headerNode.LocalName == "setId")
                {
                    cdaRet.idCDARoot = headerNode.Attributes["root"].Value;
                    if (headerNode.Attributes["extension"] != null)
                    {
                        cdaRet.idCDAExtension = headerNode.Attributes["extension"].Value;
                    }
                }
                else if (headerNode.LocalName == "title")
                {
                    cdaRet.titre = headerNode.InnerText;
                }
                else if (headerNode.LocalName == "versionNumber")
                {
                    // versionNumber, code and effectiveTime are read without attribute checks, so
                    // a missing value or code attribute aborts the parse and getBinaryFileFromCDA
                    // returns null.
                    cdaRet.numeroVersion = headerNode.Attributes["value"].Value;
                }
                else if (headerNode.LocalName == "code")
                {
                    cdaRet.codeTypeCDA = headerNode.Attributes["code"].Value;
                }
                else if (headerNode.LocalName == "effectiveTime")
                {
                    // getDateDeValue accepts either exactly eight digits or a full timestamp with
                    // a UTC offset; any other length throws.
                    cdaRet.dateCDA = getDateDeValue(headerNode.Attributes["value"].Value);
                }
                else if (headerNode.LocalName == "inFulfillmentOf")
                {
                    foreach (XmlNode orderNode in headerNode.ChildNodes)
                    {
                        if (orderNode.LocalName == "order")
                        {
                            foreach (XmlNode orderSubNode in orderNode.ChildNodes)
                            {
                                if (orderSubNode.LocalName == "id")
                                {
                                    cdaRet.identifiantPrescription = orderSubNode.Attributes["root"].Value;
                                    if (orderSubNode.Attributes["extension"] != null)
                                    {
                                        cdaRet.identifiantPrescription = cdaRet.identifiantPrescription + "." + orderSubNode.Attributes["extension"].Value;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (headerNode.LocalName == "recordTarget")
                {
                    foreach (XmlNode patientRoleNode in headerNode.ChildNodes)
                    {
                        if (patientRoleNode.LocalName == "patientRole")
                        {
                            // The patient is built from the patientRole. The same children are
                            // then scanned again for a guardian, which sits one level deeper under
                            // patient, and for the INS identifier.
                            cdaRet.patient = chargerPersonEntity(patientRoleNode);
                            foreach (XmlNode patientRoleSubNode in patientRoleNode.ChildNodes)
                            {
                                if (patientRoleSubNode.LocalName == "patient")
                                {
                                    foreach (XmlNode patientSubNode in patientRoleSubNode.ChildNodes)
                                    {
                                        if (patientSubNode.LocalName == "guardian")
                                        {
                                            cdaRet.guardienPatient = chargerPersonEntity(patientSubNode);
                                        }
                                    }
                                }
                                else if (patientRoleSubNode.LocalName == "id")
                                {
                                    // root is read without a null check. The extension is required
                                    // once the root matches one of the two INS roots.
                                    if (patientRoleSubNode.Attributes["root"].Value == ServicesDMP.BaseService.oidINSC_Prod || patientRoleSubNode.Attributes["root"].Value == ServicesDMP.BaseService.oidINSC_Test)
                                    {
                                        cdaRet.insPatient = patientRoleSubNode.Attributes["extension"].Value;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (headerNode.LocalName == "author")
                {
                    foreach (XmlNode authorSubNode in headerNode.ChildNodes)
                    {
                        if (authorSubNode.LocalName == "assignedAuthor")
                        {
                            // If the header holds several author elements, each one overwrites
                            // auteur, so the last assignedAuthor is kept.
                            cdaRet.auteur = chargerPersonEntity(authorSubNode);
                        }
                    }
                }
                else if (headerNode.LocalName == "informant")
                {
                    foreach (XmlNode informantSubNode in headerNode.ChildNodes)
                    {
                        if (informantSubNode.LocalName == "relatedEntity")
                        {
                            cdaRet.medecinReferentDuPatient = chargerPersonEntity(informantSubNode);
                        }
                    }
                }
                else if (headerNode.LocalName == "participant")
                {
                    // typeCode is required on every header participant. REF fills the prescriber
                    // and datePrescription. DIST or PRF fills personnePrelevement and
                    // datePrelevement. Dates are kept as the raw CDA value strings, with no
                    // conversion.
                    if (headerNode.Attributes["typeCode"].Value == "REF")
                    {
                        foreach (XmlNode participantSubNode in headerNode.ChildNodes)
                        {
                            if (participantSubNode.LocalName == "time")
                            {
                                foreach (XmlNode timeNode in participantSubNode.ChildNodes)
                                {
                                    if (timeNode.LocalName == "high")
                                    {
                                        cdaRet.datePrescription = timeNode.Attributes["value"].Value;
                                    }
                                }
                            }
                            if (participantSubNode.LocalName == "associatedEntity")
                            {
                                cdaRet.prescripteur = chargerPersonEntity(participantSubNode);
                            }
                        }
                    }
                    if (headerNode.Attributes["typeCode"].Value == "DIST" || headerNode.Attributes["typeCode"].Value == "PRF")
                    {
                        foreach (XmlNode participantSubNode in headerNode.ChildNodes)
                        {
                            if (participantSubNode.LocalName == "time")
                            {
                                foreach (XmlNode timeNode in participantSubNode.ChildNodes)
                                {
                                    if (timeNode.LocalName == "high")
                                    {
                                        cdaRet.datePrelevement = timeNode.Attributes["value"].Value;
                                    }
                                }
                            }
                            if (participantSubNode.LocalName == "associatedEntity")
                            {
                                cdaRet.personnePrelevement = chargerPersonEntity(participantSubNode);
                            }
                        }
                    }
                }
                else if (headerNode.LocalName == "documentationOf")
                {
                    foreach (XmlNode serviceEventNode in headerNode.ChildNodes)
                    {
                        if (serviceEventNode.LocalName == "serviceEvent")
                        {
                            foreach (XmlNode serviceEventSubNode in serviceEventNode.ChildNodes)
                            {
                                if (serviceEventSubNode.LocalName == "code" && serviceEventSubNode.Attributes["code"] != null)
                                {
                                    // Every serviceEvent code is collected in document order and
                                    // duplicates are kept. A code element without a code attribute
                                    // is skipped.
                                    cdaRet.codeActesRealises.Add(serviceEventSubNode.Attributes["code"].Value);
                                }
                            }
                        }
                    }
                }
                else if (headerNode.LocalName == "component")
                {
                    // Summary documents are detected by codeTypeCDA, which must come from a code
                    // element earlier in the header. They are loaded by chargeSynthese first, and
                    // then still go through the generic walk below, so their text blocks also
                    // reach contenuHTML.
                    if (cdaRet.codeTypeCDA == "SYNTH" || cdaRet.codeTypeCDA == "60591-5" || cdaRet.codeTypeCDA == "74207-2")
                    {
                        chargeSynthese(ref cdaRet, headerNode);
                    }
                    // This is declared once per body, not once per section, so it holds the last
                    // section code seen in document order. An entry is matched against its own
                    // section's code only when that code element comes before the entry; otherwise
                    // the previous section's code still applies.
                    string codeSectionEnCours = "";
                    foreach (XmlNode bodyNode in headerNode.ChildNodes)
                    {
                        if (bodyNode.LocalName == "structuredBody")
                        {
                            foreach (XmlNode compoNode in bodyNode.ChildNodes)
                            {
                                if (compoNode.LocalName == "component")
                                {
                                    foreach (XmlNode sectionNode in compoNode.ChildNodes)
                                    {
                                        if (sectionNode.LocalName == "section")
                                        {
                                            foreach (XmlNode sectionSubNode in sectionNode.ChildNodes)
                                            {
                                                if (sectionSubNode.LocalName == "component")
                                                {
                                                    // Entries in nested subsections go to chargeEntryBio
                                                    // whatever the subsection's code is.
                                                    foreach (XmlNode subSectionNode in sectionSubNode.ChildNodes)
                                                    {
                                                        if (subSectionNode.LocalName == "section")
                                                        {
                                                            foreach (XmlNode subSectionSubNode in subSectionNode.ChildNodes)
                                                            {
                                                                if (subSectionSubNode.LocalName == "text")
                                                                {
                                                                    // contenuHTML receives raw InnerXml. Every text
                                                                    // block, whether from a section or a subsection,
                                                                    // replaces the previous one, so the last block in
                                                                    // document order is the one kept.
                                                                    cdaRet.contenuHTML = subSectionSubNode.InnerXml;
                                                                }
                                                                if (subSectionSubNode.LocalName == "entry")
                                                                {
                                                                    chargeEntryBio(ref cdaRet, subSectionSubNode);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                                if (sectionSubNode.LocalName == "entry")
                                                {
                                                    if (codeSectionEnCours == "11369-6")
                                                    {
                                                        // Each substanceAdministration in a section coded
                                                        // 11369-6 becomes a separate clTraitementAuLongCours
                                                        // appended to vaccinations.
                                                        foreach (XmlNode entrySubNode in sectionSubNode.ChildNodes)
                                                        {
                                                            if (entrySubNode.LocalName == "substanceAdministration")
                                                            {
                                                                CDAReader.clTraitementAuLongCours vaccination = new CDAReader.clTraitementAuLongCours();
                                                                chargerSubstanceAdministration(ref vaccination, entrySubNode);
                                                                cdaRet.vaccinations.Add(vaccination);
                                                            }
                                                        }
                                                    }
                                                    else if (codeSectionEnCours == "18725-2" || codeSectionEnCours == "18723-7" || codeSectionEnCours == "18719-5" || codeSectionEnCours == "18748-4")
                                                    {
                                                        // Entries from sections coded 18725-2, 18723-7,
                                                        // 18719-5, 18748-4 or 55107-7 are all read as result
                                                        // entries by chargeEntryBio.
                                                        chargeEntryBio(ref cdaRet, sectionSubNode);
                                                    }
                                                    else if (codeSectionEnCours == "55107-7")
                                                    {
                                                        chargeEntryBio(ref cdaRet, sectionSubNode);
                                                    }
                                                }
                                                if (sectionSubNode.LocalName == "text")
                                                {
                                                    cdaRet.contenuHTML = sectionSubNode.InnerXml;
                                                }
                                                if (sectionSubNode.LocalName == "code" && sectionSubNode.Attributes["code"] != null)
                                                {
                                                    // A section code element without a code attribute
                                                    // leaves codeSectionEnCours unchanged, so the
                                                    // earlier code keeps routing the following entries.
                                                    codeSectionEnCours = sectionSubNode.Attributes["code"].Value;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else if (bodyNode.LocalName == "nonXMLBody")
                        {
                            foreach (XmlNode nonXMLBodySubNode in bodyNode.ChildNodes)
                            {
                                // Only the first child of nonXMLBody is read, because of the
                                // break. That child must be an element with a mediaType attribute
                                // and base64 text. A comment node or a missing attribute in that
                                // position throws, and Convert.FromBase64String throws on invalid
                                // base64.
                                string typeFichier = nonXMLBodySubNode.Attributes["mediaType"].Value;
                                byte[] contenuFichier = Convert.FromBase64String(nonXMLBodySubNode.InnerText);
                                cdaRet.typeFichier = typeFichier;
                                cdaRet.contenuFichier = contenuFichier;
                                break;
                            }
                        }
                    }
                }
            }
            return cdaRet;
        }

        /// <summary>
        /// Accepts either a slashed date, parsed with the current culture, or a compact yyyyMMdd
        /// value. In the compact case, characters after the eighth are ignored, so a value with a
        /// time part still works. A slashed date later than now is moved back a hundred years. A
        /// compact value shorter than eight characters throws ArgumentOutOfRangeException.
        /// </summary>
        public static DateTime formatDateDeNaissanceCDA(string dateNaissanceCDA)
        {
            // date texte 19650223 , date 23/02/1965
            if (dateNaissanceCDA.Contains("/"))
            {
                DateTime dateTest = System.DateTime.Parse(dateNaissanceCDA);
                if (dateTest > DateTime.Now)
                {
                    // conversion date de naissance cassée
                    return dateTest.AddYears(-100);
                }
                else
                    return dateTest;
            }
            else
                return DateTime.ParseExact(dateNaissanceCDA.Substring(6, 2) + "/" + dateNaissanceCDA.Substring(4, 2) + "/" + dateNaissanceCDA.Substring(0, 4), "dd/MM/yyyy", null);
        }

        /// <summary>
        /// Renders CDA bytes into the application's temp folder and returns the path of the output.
        /// The bytes are written to testCDA.xml. A stylesheet is then chosen from the document's
        /// own xml-stylesheet instruction, or cda_asip.xsl by default, and compiled with document()
        /// enabled. The output goes to result.html, or to result.pdf when CDA-FO.xsl produces an
        /// iframe holding a base64 payload. The file names are fixed, so each call overwrites the
        /// files left by the previous one.
        /// </summary>
        public static string createFichierTempFromCDA(byte[] bt)
        {
            string RepertoireBase = structures_publiques_generales.cheminRessourcesApplication + "/temp/";

            string fichierXMLTemp = RepertoireBase + "testCDA.xml";
            if (File.Exists(fichierXMLTemp))
            {
                File.Delete(fichierXMLTemp);
            }
            string fichierCDA = "cda_asip.xsl";
            string resultCDA = RepertoireBase + fichierCDA;
            string extResult = "html";

            // The bytes are decoded as ASCII only to search for the stylesheet instruction and its
            // href. Non-ASCII bytes become question marks, which does not affect finding these
            // ASCII markers.
            string VersionCDA = Encoding.ASCII.GetString(bt);
            int posStylesheet = VersionCDA.IndexOf("<?xml-stylesheet");
            if (posStylesheet > 0)
            {
                int posTypeStr = VersionCDA.IndexOf("href", posStylesheet);
                if (posTypeStr > 0)
                {
                    // This moves the position onto the opening quote after href=. Example: href
                    // found at 40 gives 40 + 6 - 1 = 45. LireEntreCaracteres then returns
                    // everything from that quote through the closing quote, so href="cda.xsl"
                    // yields typeStr "\"cda.xsl\"".
                    posTypeStr = posTypeStr + "href=\"".Length - 1;
                    string typeStr = CDAReader.LireEntreCaracteres(ref VersionCDA, ref posTypeStr, "\"", "\"");
                    int posSlash = typeStr.LastIndexOf("/");
                    int posAntiSlash = typeStr.LastIndexOf("\\");
                    if (posSlash < posAntiSlash) { posSlash = posAntiSlash; }
                    // With no slash or backslash, posSlash points at the closing quote. The
                    // substring from 1 with length posSlash - 1 then drops both quotes:
                    // "\"cda.xsl\"" (length 9) gives Substring(1, 7) = "cda.xsl".
                    if (posSlash == -1) { posSlash = typeStr.Length - 1; }
                    string reste = typeStr.Substring(1, posSlash - 1);
                    // The named stylesheet is used only when its resolved path stays inside the
                    // temp folder and the file exists there. Failing that, an href mentioning
                    // CDA-FO.xsl switches to the local copy of that file if it exists. Otherwise
                    // the default cda_asip.xsl is used.
                    if (estDansRepertoire(RepertoireBase, RepertoireBase + reste) && File.Exists(RepertoireBase + reste))
                    {
                        fichierCDA = reste;
                        resultCDA = RepertoireBase + reste;
                    }
                    else if (typeStr.Contains("CDA-FO.xsl"))
                    {
                        if (File.Exists(RepertoireBase + "CDA-FO.xsl"))
                        {
                            fichierCDA = "CDA-FO.xsl";
                            resultCDA = RepertoireBase + "CDA-FO.xsl";
                        }
                    }
                }
            }

            // document() is turned on so the stylesheet can load extra files. The XmlUrlResolver
            // resolves those files, and any includes, relative to the stylesheet's location. The
            // true argument compiles the transform with debug information.
            XsltSettings xslt = new XsltSettings();
            xslt.EnableDocumentFunction = true;//for calling document() function 
            XmlUrlResolver doc = new XmlUrlResolver();
            XslCompiledTransform t = new XslCompiledTransform(true);
            string nomFichierXML = RepertoireBase + "testCDA.xml";
            // The input is written byte for byte with FileMode.Create, so any older content is
            // truncated. The transform then reads it back from this path, not from memory.
            using (FileStream fs = new FileStream(nomFichierXML, FileMode.Create))
            {
                fs.Write(bt, 0, bt.Length);
            }

            string templateCDA = RepertoireBase + "testCDA.xml";
            string nomFichierResult = RepertoireBase + "result." + extResult;
            t.Load(resultCDA, xslt, doc);
            // The name check ignores case. Only CDA-FO output is captured in memory, because its
            // result has to be examined before anything is written.
            if (fichierCDA.ToUpper() == "CDA-FO.XSL")
            {
                using (StringWriter result = new StringWriter())
                {
                    using (XmlWriter writer = XmlWriter.Create(result, t.OutputSettings))
                    {
                        t.Transform(templateCDA, writer);
                    }
                    string resultXml = result.ToString();
                    XmlDocument xj2 = new XmlDocument();
                    xj2.LoadXml(resultXml);
                    // comme le result nous donne du html avec un iframe (en plus du js), on extrait l'encodage base64 du resultat du xsl et on en fait un PDF
                    XmlNamespaceManager nsmgr = new XmlNamespaceManager(xj2.NameTable);
                    nsmgr.AddNamespace("xhtml", "http://www.w3.org/1999/xhtml");
                    // The XHTML namespace is registered under a prefix because XPath 1.0 cannot
                    // match elements in a default namespace without one.
                    XmlNode iFrameNode = xj2.SelectSingleNode("//xhtml:iframe", nsmgr);
                    if (iFrameNode != null)
                    {
                        string iframeSrc = iFrameNode.Attributes["src"].Value;
                        // 7 is the length of "base64,", so the substring starts at the first
                        // character of the payload. The decoded bytes are written as result.pdf,
                        // and that path replaces the HTML path as the return value.
                        string stringEncodee = iframeSrc.Substring(iframeSrc.IndexOf("base64,") + 7);
                        byte[] btFileFinal = Convert.FromBase64String(stringEncodee);
                        nomFichierResult = RepertoireBase + "result.pdf";
                        StreamUtil.ExporterDataDansFichier(btFileFinal, nomFichierResult);
                    }
                    else
                    {
                        // Without an iframe, the transformed markup itself is written as UTF-8 to
                        // result.html.
                        StreamUtil.ExporterDataDansFichier(Encoding.UTF8.GetBytes(resultXml), nomFichierResult);
                    }
                }
            }
            else
            {
                // Every other stylesheet writes straight to result.html through the path overload
                // of Transform.
                t.Transform(templateCDA, nomFichierResult);
            }

            return nomFichierResult;
        }
        /// <summary>
        /// Resolves both paths with Path.GetFullPath, which collapses . and .. segments and
        /// normalises separators. It then tests whether the candidate starts with the base plus a
        /// trailing separator, ignoring case. The trailing separator stops a sibling folder such as
        /// temp2 from matching temp. Example: base C:\app\temp\ and candidate C:\app\temp\..\x.xsl
        /// resolve to C:\app\x.xsl, which gives false. Any path GetFullPath rejects also gives
        /// false.
        /// </summary>
        private static bool estDansRepertoire(string repertoireBase, string chemin)
        {
            try
            {
                string baseComplete = Path.GetFullPath(repertoireBase);
                if (!baseComplete.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    baseComplete += Path.DirectorySeparatorChar;
                }
                string cheminComplet = Path.GetFullPath(chemin);
                return cheminComplet.StartsWith(baseComplete, StringComparison.OrdinalIgnoreCase);
            }
            catch (System.Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Returns the text from pos through the next carFin, with both ends included, and moves
        /// pos onto that carFin. When no carFin follows, it returns the rest of the text and pos
        /// becomes -1. If a carDebut appears before that carFin, the loop recurses from it and
        /// searches again further on. With identical delimiters, as in the only call here, both
        /// searches find the same index and the loop is skipped.
        /// </summary>
        private static string LireEntreCaracteres(ref string texte, ref int pos, string carDebut, string carFin)
        {
            string Resultat = "";
            int i = texte.IndexOf(carFin, pos + 1);
            int n = texte.IndexOf(carDebut, pos + 1);
            while (n > 0 && n < i)
            {
                Resultat = LireEntreCaracteres(ref texte, ref n, carDebut, carFin);
                if (n < 0)
                {
                    i = -1;
                    break;
                }
                i = texte.IndexOf(carFin, n + 1);
                int j = texte.IndexOf(carDebut, n + 1);
                if (j > n)
                    n = j;
            }
            if (i < 0)
                Resultat = texte.Substring(pos);
            else
                Resultat = texte.Substring(pos, 1 + i - pos);
            pos = i;
            return Resultat;
        }
        /// <summary>
        /// Reads up to 98 bytes as Latin-1 to look for the stylesheet instruction with an empty
        /// href. When it is found, the stream stays where the read stopped, so XmlDocument.Load
        /// starts after those bytes; otherwise it is rewound to the start. Position is assigned, so
        /// the stream must be seekable. If no ClinicalDocument is found, the result is a CDAFile
        /// with only variables created. Any exception is logged and returns null.
        /// </summary>
        public static CDAReader.CDAFile getBinaryFileFromCDA(System.IO.Stream strFile)
        {
            try
            {
                byte[] octReadHeader;
                octReadHeader = new byte[255];
                int lenHeader = 98;
                strFile.Position = 0; //Be sure to start at the beginning of the Stream!
                strFile.Read(octReadHeader, 0, lenHeader);

                if (System.Text.Encoding.GetEncoding("iso8859-1").GetString(octReadHeader).Contains("<?xml-stylesheet type=\"text/xsl\" href=\"#\"?>"))
                {
                    // offseter de ce header vide
                    // avec xsl header dans un document bien construit bien L'ENTETE CORRECTE : <?xml-stylesheet type="text/xsl" href="#"?>
                }
                else
                {
                    strFile.Position = 0; //on ne saute rien et on lit directement à partir du flux
                }
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.Load(strFile);
                CDAReader.CDAFile cdaRet = new CDAReader.CDAFile();
                cdaRet.variables = new List<CDAReader.var_biologie>();
                // Top-level nodes are checked for both layouts. A direct ClinicalDocument and one
                // nested under stylesheet/Contenu are both handled, and if both occur, the later
                // match replaces the result.
                foreach (XmlNode node in xmlDocument.ChildNodes)
                {
                    // enveloppe XML dans le FORMA direct du serveur
                    if (node.LocalName == "stylesheet")
                    {
                        foreach (XmlNode subNode1 in node.ChildNodes)
                        {
                            if (subNode1.LocalName == "Contenu")
                            {
                                foreach (XmlNode subNode2 in subNode1.ChildNodes)
                                {
                                    if (subNode2.LocalName == "ClinicalDocument")
                                    {
                                        cdaRet = CDAReader.traiterCDA(ref xmlDocument, subNode2);
                                    }
                                }
                            }
                        }
                    }
                    // XML direct
                    if (node.LocalName == "ClinicalDocument")
                    {
                        cdaRet = traiterCDA(ref xmlDocument, node);
                    }
                }

                return cdaRet;
            }
            catch (System.Exception ex)
            {
                Log("chargerFichierCDA" + ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }

        /// <summary>
        /// Uses the same header handling as getBinaryFileFromCDA, then walks SubmitObjectsRequest,
        /// RegistryObjectList and ExtrinsicObject. It looks for a Slot whose name contains
        /// extraMetadataSlot and returns the text of the last Value under that slot's ValueList as
        /// typeAction. typeAction stays empty when no such slot exists, and errors are logged and
        /// return null.
        /// </summary>
        public static CDAReader.CDAMetadonnees getBinaryFileFromCDAMetaData(System.IO.Stream strFile)
        {
            // seul le type d'action (ajout, mask) est utile
            try
            {
                byte[] octReadHeader;
                octReadHeader = new byte[255];
                int lenHeader = 98;
                strFile.Position = 0; //Be sure to start at the beginning of the Stream!
                strFile.Read(octReadHeader, 0, lenHeader);

                if (System.Text.Encoding.GetEncoding("iso8859-1").GetString(octReadHeader).Contains("<?xml-stylesheet type=\"text/xsl\" href=\"#\"?>"))
                {
                    // offseter de ce header vide
                    // avec xsl header dans un document bien construit bien L'ENTETE CORRECTE : <?xml-stylesheet type="text/xsl" href="#"?>
                }
                else
                {
                    strFile.Position = 0; //on ne saute rien et on lit directement à partir du flux
                }
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.Load(strFile);
                var cdaMeta = new CDAReader.CDAMetadonnees();

                // ChildNodes is enumerated as object and each item is cast back with as.
                // XmlNodeList only yields XmlNode items, so the casts succeed.
                foreach (var node in xmlDocument.ChildNodes)
                {
                    // enveloppe XML dans le FORMA direct du serveur
                    if ((node as XmlNode).LocalName == "SubmitObjectsRequest")
                    {
                        foreach (var subNode1 in (node as XmlNode).ChildNodes)
                        {
                            if ((subNode1 as XmlNode).LocalName == "RegistryObjectList")
                            {
                                foreach (var subNode2 in (subNode1 as XmlNode).ChildNodes)
                                {
                                    if ((subNode2 as XmlNode).LocalName == "ExtrinsicObject")
                                    {
                                        foreach (var subNode3 in (subNode2 as XmlNode).ChildNodes)
                                        {
                                            // ACTION envoyée ici
                                            if ((subNode3 as XmlNode).LocalName == "Slot" && (subNode3 as XmlNode).Attributes["name"].Value.Contains("extraMetadataSlot"))
                                            {
                                                foreach (var subNode4 in (subNode3 as XmlNode).ChildNodes)
                                                {
                                                    if ((subNode4 as XmlNode).LocalName == "ValueList")
                                                    {
                                                        foreach (var subNode5 in (subNode4 as XmlNode).ChildNodes)
                                                        {
                                                            if ((subNode5 as XmlNode).LocalName == "Value")
                                                            {
                                                                cdaMeta.typeAction = (subNode5 as XmlNode).InnerText;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                return cdaMeta;
            }
            catch (System.Exception ex)
            {
                Log("chargerFichierCDA" + ex.Message + "\n" + ex.StackTrace);
                return null;
            }
        }
        /// <summary>
        /// Appends the message to CDA.log in the application instance folder, and FileMode.Append
        /// creates the file if it is missing. The text is written exactly as given, with nothing
        /// added between entries.
        /// </summary>
        private static void Log(string str)
        {
            FileStream fluxErr = new FileStream(CommonServices.cheminInstanceApplication + "/CDA.log", FileMode.Append);
            using (StreamWriter mdp = new StreamWriter(fluxErr))
            {
                mdp.Write(str);
            }
            fluxErr.Close();
        }
        /// <summary>
        /// Extracts plain strings from a narrative text block. Each td cell of table/tbody/tr is
        /// added untrimmed, in document order, and each paragraph is added trimmed. Only those
        /// exact nesting levels are read, so a table without tbody, or a paragraph nested inside
        /// another element, contributes nothing. Example: a table with two rows of two cells,
        /// followed by one paragraph, yields five strings.
        /// </summary>
        private static List<string> chargerSectionNonCodee(XmlNode sectionNode)
        {
            List<string> valeurs = new List<string>();
            foreach (XmlNode sectionSubNode in sectionNode.ChildNodes)
            {
                if (sectionSubNode.LocalName == "table")
                {
                    foreach (XmlNode tableSubNode in sectionSubNode.ChildNodes)
                    {
                        if (tableSubNode.LocalName == "tbody")
                        {
                            foreach (XmlNode tbodySubNode in tableSubNode.ChildNodes)
                            {
                                if (tbodySubNode.LocalName == "tr")
                                {
                                    foreach (XmlNode trSubNode in tbodySubNode.ChildNodes)
                                    {
                                        if (trSubNode.LocalName == "td")
                                        {
                                            valeurs.Add(trSubNode.InnerText);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else if (sectionSubNode.LocalName == "paragraph")
                {
                    valeurs.Add(sectionSubNode.InnerText.Trim());
                }
            }
            return valeurs;
        }

        /// <summary>
        /// Processes one section of a summary document. The latest code element seen decides how
        /// the text, entry and sub-section children that follow it are routed. Because routing
        /// depends on document order, children placed before the code element are routed with an
        /// empty code.
        /// </summary>
        private static void chargeSection(ref CDAFile cdaRet, XmlNode compoSubNode)
        {
            string codeSubSubSectionEnCours = "";

            foreach (XmlNode compoSubSubNode in compoSubNode.ChildNodes)
            {
                if (compoSubSubNode.LocalName == "code")
                {
                    // The section code attribute is required here. Code 18776-5 hands the whole
                    // section to chargePlanDeSoins and returns at once, so the section's remaining
                    // children are not examined by this loop.
                    codeSubSubSectionEnCours = compoSubSubNode.Attributes["code"].Value;
                    if (codeSubSubSectionEnCours == "18776-5")
                    {
                        chargePlanDeSoins(ref cdaRet, compoSubNode);
                        return;
                    }
                }
                else if (compoSubSubNode.LocalName == "text")
                {
                    if (codeSubSubSectionEnCours == "44944-7")
                    {
                        // These targets are lists created by chargeSynthese, which must run before
                        // this method.
                        cdaRet.pathologies.pointsDeVigilance.AddRange(chargerSectionNonCodee(compoSubSubNode));
                    }
                    else if (codeSubSubSectionEnCours == "10161-8")
                    {
                        cdaRet.pathologies.facteursDeRisqueProfessionnels.AddRange(chargerSectionNonCodee(compoSubSubNode));
                    }
                }
                else if (compoSubSubNode.LocalName == "entry")
                {
                    if (codeSubSubSectionEnCours == "30954-2")
                    {
                        // chargeEntryBio adds to cdaRet.variables and cdaRet.media. traiterCDA
                        // creates both lists before it calls chargeSynthese, so they exist at this
                        // point.
                        chargeEntryBio(ref cdaRet, compoSubSubNode);
                    }
                    else
                    {
                        // Every child of the entry is passed on, including non-element nodes.
                        // chargeSectionEntry ignores any name it does not recognise.
                        foreach (XmlNode compoSubSubSubNode in compoSubSubNode.ChildNodes)
                        {
                            chargeSectionEntry(ref cdaRet, codeSubSubSectionEnCours, compoSubSubSubNode);
                        }
                    }
                }
                else if (compoSubSubNode.LocalName == "component")
                {
                    foreach (XmlNode compoSubComponentSubNode in compoSubSubNode.ChildNodes)
                    {
                        if (compoSubComponentSubNode.LocalName == "section")
                        {
                            // A nested section recurses with its own code variable, so a
                            // sub-section's code does not leak back into the parent's routing.
                            chargeSection(ref cdaRet, compoSubComponentSubNode);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates every list in a fresh clPathologies before the walk, because chargeSection and
        /// its helpers append to these lists without null checks.
        /// facteursDeRisqueModeDeVieStructures, vaccins and the non-list members stay null.
        /// traiterCDA calls this once per body component, so a second component replaces whatever
        /// the first one gathered.
        /// </summary>
        private static void chargeSynthese(ref CDAFile cdaRet, XmlNode clinicalNode)
        {
            cdaRet.pathologies = new clPathologies();
            cdaRet.pathologies.pointsDeVigilance = new List<string>();
            cdaRet.pathologies.facteursDeRisqueModeDeVie = new List<string>();
            cdaRet.pathologies.facteursDeRisqueProfessionnels = new List<string>();
            cdaRet.pathologies.pathologies = new List<clUnePathologie>();
            cdaRet.pathologies.traitementAuLongCours = new List<clTraitementAuLongCours>();
            cdaRet.pathologies.allergies = new List<clUneAllergie>();
            cdaRet.pathologies.antecedantsChirurgicaux = new List<clUnePathologie>();
            cdaRet.pathologies.antecedantsFamiliaux = new List<clUnePathologie>();
            cdaRet.pathologies.antecedantsMedicaux = new List<clUnePathologie>();
            cdaRet.pathologies.effetsIndesirables = new List<clUneAllergie>();
            cdaRet.pathologies.dispositifsMedicaux = new List<clUnePathologie>();
            cdaRet.pathologies.statutFonctionel = new List<clUnePathologie>();
            cdaRet.pathologies.signesVitaux = new List<clUnePathologie>();
            cdaRet.pathologies.grossesses = new List<clUnePathologie>();
            cdaRet.pathologies.directivesAnticipees = new List<clUnePathologie>();
            cdaRet.pathologies.planDeSoins = new List<clPlanDeSoin>();
            foreach (XmlNode compoNode in clinicalNode.ChildNodes)
            {
                if (compoNode.LocalName == "structuredBody")
                {
                    foreach (XmlNode compoSubNode in compoNode.ChildNodes)
                    {
                        if (compoSubNode.LocalName == "component")
                        {
                            foreach (XmlNode section in compoSubNode.ChildNodes)
                            {
                                if (section.LocalName == "section")
                                {
                                    chargeSection(ref cdaRet, section);
                                }
                            }
                        }
                    }
                }
            }
        }

        private static void chargePlanDeSoins(ref CDAFile cdaRet, XmlNode entrySubNode)
        {
            // Builds one clPlanDeSoin from a whole section and appends it to
            // cdaRet.pathologies.planDeSoins. Each entry's substanceAdministration, observation,
            // procedure and encounter children are sorted into the plan's lists.
            clPlanDeSoin planDeSoins = new clPlanDeSoin();
            planDeSoins.traitementMedicamenteux = new List<clTraitementAuLongCours>();
            planDeSoins.actes = new List<clUnePathologie>();
            planDeSoins.VaccinsRecommandes = new List<clTraitementAuLongCours>();
            planDeSoins.Rencontres = new List<clRencontre>();
            planDeSoins.demandeDExamensOuDeSuivi = new List<clUnePathologie>();
            foreach (XmlNode compoSubSubSubNode in entrySubNode.ChildNodes)
            {
                if (compoSubSubSubNode.LocalName == "entry")
                {
                    foreach (XmlNode compoSubSubSubSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        if (compoSubSubSubSubNode.LocalName == "substanceAdministration")
                        {
                            var traitementPlanAuLongCours = new clTraitementAuLongCours();
                            chargerSubstanceAdministration(ref traitementPlanAuLongCours, compoSubSubSubSubNode);
                            // A substance administration is kept only when its id root equals one
                            // of two fixed GUID strings. The first goes to traitementMedicamenteux
                            // and the second to VaccinsRecommandes; any other root, or no id at
                            // all, drops the item.
                            if (traitementPlanAuLongCours.id == "AADC9C14-F1CA-4177-B2C8-A5178D5B3CA0")
                            {
                                planDeSoins.traitementMedicamenteux.Add(traitementPlanAuLongCours);
                            }
                            else if (traitementPlanAuLongCours.id == "41DAC707-8A98-47B7-B600-AC63D8002142")
                            {
                                planDeSoins.VaccinsRecommandes.Add(traitementPlanAuLongCours);
                            }
                        }
                        else if (compoSubSubSubSubNode.LocalName == "observation")
                        {
                            // Observations and procedures are read with the code 18776-5, so
                            // chargerPathoDeObservation takes codePatho and nomPatho from their
                            // own code element. Both code and displayName are therefore required.
                            var observationSub = chargerPathoDeObservation("18776-5", compoSubSubSubSubNode);
                            planDeSoins.demandeDExamensOuDeSuivi.Add(observationSub);
                        }
                        else if (compoSubSubSubSubNode.LocalName == "procedure")
                        {
                            var observationSub = chargerPathoDeObservation("18776-5", compoSubSubSubSubNode);
                            planDeSoins.actes.Add(observationSub);
                        }
                        else if (compoSubSubSubSubNode.LocalName == "encounter")
                        {
                            var observationSub = chargerRencontre(compoSubSubSubSubNode);
                            planDeSoins.Rencontres.Add(observationSub);
                        }
                    }
                }
            }
            cdaRet.pathologies.planDeSoins.Add(planDeSoins);
        }

        private static clUneAllergie chargeAllergie(XmlNode actNode)
        {
            // Reads an allergy from the entryRelationship of an act in section 48765-2, looking at
            // each observation child. Dates that are absent keep the default DateTime.Now set by
            // clUneAllergie. An effectiveTime value that is not exactly yyyyMMdd makes ParseExact
            // throw, which aborts the whole document.
            var allergie = new clUneAllergie();
            foreach (XmlNode actSubNode in actNode.ChildNodes)
            {
                if (actSubNode.LocalName == "observation")
                {
                    foreach (XmlNode observationSubNode in actSubNode.ChildNodes)
                    {
                        if (observationSubNode.LocalName == "code")
                        {
                            allergie.typeAllergie = observationSubNode.Attributes["displayName"].Value;
                        }
                        else if (observationSubNode.LocalName == "effectiveTime")
                        {
                            foreach (XmlNode subTimeNode in observationSubNode.ChildNodes)
                            {
                                if (subTimeNode.LocalName == "low")
                                {
                                    if (subTimeNode.Attributes["value"] != null) allergie.dateDebut = DateTime.ParseExact(subTimeNode.Attributes["value"].Value, "yyyyMMdd", null);
                                }
                                else if (subTimeNode.LocalName == "high")
                                {
                                    if (subTimeNode.Attributes["value"] != null) allergie.dateFin = DateTime.ParseExact(subTimeNode.Attributes["value"].Value, "yyyyMMdd", null);
                                }
                            }
                        }
                        else if (observationSubNode.LocalName == "participant")
                        {
                            foreach (XmlNode participantNode in observationSubNode.ChildNodes)
                            {
                                if (participantNode.LocalName == "participantRole")
                                {
                                    foreach (XmlNode participantRoleNode in participantNode.ChildNodes)
                                    {
                                        if (participantRoleNode.LocalName == "playingEntity")
                                        {
                                            foreach (XmlNode playingRoleNode in participantRoleNode.ChildNodes)
                                            {
                                                if (playingRoleNode.LocalName == "code")
                                                {
                                                    // The playing entity's code must carry both
                                                    // displayName and code. They become the agent and
                                                    // codeCis, and the last one found wins.
                                                    allergie.agent = playingRoleNode.Attributes["displayName"].Value;
                                                    allergie.codeCis = playingRoleNode.Attributes["code"].Value;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else if (observationSubNode.LocalName == "value")
                        {
                            if (observationSubNode.Attributes["displayName"] != null) allergie.diagnostic = observationSubNode.Attributes["displayName"].Value;
                        }
                        else if (observationSubNode.LocalName == "entryRelationship")
                        {
                            foreach (XmlNode observationRelationshipSubNode in observationSubNode.ChildNodes)
                            {
                                if (observationRelationshipSubNode.LocalName == "observation")
                                {
                                    foreach (XmlNode observationSubSubNode in observationRelationshipSubNode.ChildNodes)
                                    {
                                        if (observationSubSubNode.LocalName == "value")
                                        {
                                            // The kind of a nested value is decided by the
                                            // typeCode of the outer entryRelationship, which is
                                            // therefore required. MFST and SUBJ values are joined
                                            // with line breaks, so two MFST values A and B give
                                            // manifestation "A\nB". REFR keeps only the last
                                            // statut.
                                            if (observationSubNode.Attributes["typeCode"].Value == "MFST")
                                            {
                                                if (allergie.manifestation.Length > 0) allergie.manifestation += "\n";
                                                allergie.manifestation += observationSubSubNode.Attributes["displayName"].Value;
                                            }
                                            else if (observationSubNode.Attributes["typeCode"].Value == "SUBJ")
                                            {
                                                if (allergie.severite.Length > 0) allergie.severite += "\n";
                                                allergie.severite += observationSubSubNode.Attributes["displayName"].Value;
                                            }
                                            else if (observationSubNode.Attributes["typeCode"].Value == "REFR")
                                            {
                                                allergie.statut = observationSubSubNode.Attributes["displayName"].Value;
                                            }
                                        }
                                    }
                                }
                                else if (observationRelationshipSubNode.LocalName == "act")
                                {
                                    foreach (XmlNode actSubSubNode in observationRelationshipSubNode.ChildNodes)
                                    {
                                        if (actSubSubNode.LocalName == "value")
                                        {
                                            // A comment act inside the relationship supplies
                                            // commentaire from its value's displayName; a later
                                            // act replaces an earlier one.
                                            allergie.commentaire = actSubSubNode.Attributes["displayName"].Value;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return allergie;
        }

        /// <summary>
        /// Routes one clinical statement of a summary section to a list in cdaRet.pathologies,
        /// choosing first by element name and then by the enclosing section's code. Combinations
        /// without a branch are parsed or skipped and never stored. For example, an act under a
        /// section other than 48765-2, 11450-4 or 11348-0 is read by chargerPathoDeObservation and
        /// then discarded.
        /// </summary>
        private static void chargeSectionEntry(ref CDAFile cdaRet, string codeSubSubSectionEnCours, XmlNode entrySubNode)
        {
            if (entrySubNode.LocalName == "act")
            {
                foreach (XmlNode actSubNode in entrySubNode.ChildNodes)
                {
                    if (actSubNode.LocalName == "entryRelationship")
                    {
                        if (codeSubSubSectionEnCours == "48765-2")
                        {
                            clUneAllergie allergie = chargeAllergie(actSubNode);
                            cdaRet.pathologies.allergies.Add(allergie);
                        }
                        else
                        {
                            // If the relationship holds no observation, an empty clUnePathologie
                            // dated at creation time is still added. If it holds several, the last
                            // one wins.
                            clUnePathologie patho = new clUnePathologie();
                            foreach (XmlNode observationNode in actSubNode.ChildNodes)
                            {
                                if (observationNode.LocalName == "observation")
                                {
                                    patho = chargerPathoDeObservation(codeSubSubSectionEnCours, observationNode);
                                }
                            }
                            if (codeSubSubSectionEnCours == "11450-4")
                            {
                                cdaRet.pathologies.pathologies.Add(patho);
                            }
                            if (codeSubSubSectionEnCours == "11348-0")
                            {
                                cdaRet.pathologies.antecedantsMedicaux.Add(patho);
                            }
                        }
                    }
                }
            }
            else if (entrySubNode.LocalName == "procedure")
            {
                // A procedure goes to antecedantsChirurgicaux whatever the section code is. Using
                // 47519-4 makes chargerPathoDeObservation read the name from the procedure's own
                // code element.
                var patho = chargerPathoDeObservation("47519-4", entrySubNode);
                cdaRet.pathologies.antecedantsChirurgicaux.Add(patho);
            }
            else if (entrySubNode.LocalName == "observation")
            {
                if (codeSubSubSectionEnCours == "29762-2")
                {
                    // Builds one line per observation: the code's displayName, followed by the
                    // value text in parentheses when that text is not empty. Example: displayName
                    // X and value Y give "X(Y)"; an empty value gives just "X".
                    string observation = "";
                    foreach (XmlNode observationSubNode in entrySubNode.ChildNodes)
                    {
                        if (observationSubNode.LocalName == "code")
                        {
                            observation = observationSubNode.Attributes["displayName"].Value;
                        }
                        else if (observationSubNode.LocalName == "value")
                        {
                            if (observationSubNode.InnerText.Length > 0)
                            {
                                observation += "(" + observationSubNode.InnerText + ")";
                            }
                        }
                    }
                    cdaRet.pathologies.facteursDeRisqueModeDeVie.Add(observation);
                }
                else if (codeSubSubSectionEnCours == "44939-7")
                {
                    // Builds one adverse effect per observation. Unlike chargeAllergie, MFST here
                    // replaces manifestation instead of appending to it, and the SUBJ values are
                    // told apart by the nested observation's own code.
                    var allergie = new clUneAllergie();
                    foreach (XmlNode observationSubNode in entrySubNode.ChildNodes)
                    {
                        if (observationSubNode.LocalName == "code")
                        {
                            allergie.typeAllergie = observationSubNode.Attributes["displayName"].Value;
                        }
                        else if (observationSubNode.LocalName == "effectiveTime")
                        {
                            allergie.dateDebut = getDateDeEffectiveTime(observationSubNode);
                        }
                        else if (observationSubNode.LocalName == "entryRelationship")
                        {
                            // COMP relationships carry the suspected medicine. Its name and code
                            // are read through chargerSubstanceAdministration and then copied into
                            // agent and codeCis.
                            if (observationSubNode.Attributes["typeCode"].Value == "COMP")
                            {
                                foreach (XmlNode observationStructureSubNode in observationSubNode.ChildNodes)
                                {
                                    if (observationStructureSubNode.LocalName == "substanceAdministration")
                                    {
                                        var medicamentAIso = new clTraitementAuLongCours();
                                        chargerSubstanceAdministration(ref medicamentAIso, observationStructureSubNode);
                                        allergie.agent = medicamentAIso.medicament;
                                        allergie.codeCis = medicamentAIso.code;
                                    }
                                }
                            }
                            else
                            {
                                foreach (XmlNode observationStructureSubNode in observationSubNode.ChildNodes)
                                {
                                    // codeObservation is reset for each nested statement. A value
                                    // is recognised only when its code element comes before it in
                                    // the same observation, for example GEN-318 followed by value
                                    // sets diagnostic.
                                    string codeObservation = "";
                                    if (observationStructureSubNode.LocalName == "observation")
                                    {
                                        foreach (XmlNode observationSubSubNode in observationStructureSubNode.ChildNodes)
                                        {
                                            if (observationSubSubNode.LocalName == "code")
                                            {
                                                codeObservation = observationSubSubNode.Attributes["code"].Value;
                                            }
                                            else if (observationSubSubNode.LocalName == "value")
                                            {
                                                if (observationSubNode.Attributes["typeCode"].Value == "MFST")
                                                {
                                                    allergie.manifestation = observationSubSubNode.Attributes["displayName"].Value;
                                                }
                                                else if (observationSubNode.Attributes["typeCode"].Value == "SUBJ")
                                                {
                                                    if (codeObservation == "GEN-318")
                                                    {
                                                        allergie.diagnostic = observationSubSubNode.Attributes["displayName"].Value;
                                                    }
                                                    else if (codeObservation == "94030-4")
                                                    {
                                                        allergie.severite = observationSubSubNode.Attributes["displayName"].Value;
                                                    }
                                                    else if (codeObservation == "GEN-319")
                                                    {
                                                        allergie.statut = observationSubSubNode.Attributes["displayName"].Value;
                                                    }
                                                }
                                                else if (observationSubNode.Attributes["typeCode"].Value == "REFR")
                                                {
                                                    allergie.statut = observationSubSubNode.Attributes["displayName"].Value;
                                                }
                                            }
                                        }
                                    }
                                    else if (observationStructureSubNode.LocalName == "act")
                                    {
                                        foreach (XmlNode actSubSubNode in observationStructureSubNode.ChildNodes)
                                        {
                                            if (actSubSubNode.LocalName == "value")
                                            {
                                                allergie.commentaire = actSubSubNode.Attributes["displayName"].Value;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    cdaRet.pathologies.effetsIndesirables.Add(allergie);
                }
                else if (codeSubSubSectionEnCours == "10162-6")
                {
                    var patho = chargerPathoDeObservation(codeSubSubSectionEnCours, entrySubNode);
                    cdaRet.pathologies.grossesses.Add(patho);
                }
                else if (codeSubSubSectionEnCours == "42348-3")
                {
                    var patho = chargerPathoDeObservation(codeSubSubSectionEnCours, entrySubNode);
                    cdaRet.pathologies.directivesAnticipees.Add(patho);
                }
            }

            else if (entrySubNode.LocalName == "organizer")
            {
                // Each component of the organizer yields one clUnePathologie, stored by section
                // code. A component without an observation still adds an empty entry to the list
                // chosen for that code.
                foreach (XmlNode observationOrganizerNode in entrySubNode.ChildNodes)
                {
                    if (observationOrganizerNode.LocalName == "component")
                    {
                        var patho = new clUnePathologie();
                        foreach (XmlNode observationNode in observationOrganizerNode.ChildNodes)
                        {
                            if (observationNode.LocalName == "observation")
                            {
                                patho = chargerPathoDeObservation(codeSubSubSectionEnCours, observationNode);
                            }
                        }
                        if (codeSubSubSectionEnCours == "47420-5")
                        {
                            cdaRet.pathologies.statutFonctionel.Add(patho);
                        }
                        else if (codeSubSubSectionEnCours == "10157-6")
                        {
                            cdaRet.pathologies.antecedantsFamiliaux.Add(patho);
                        }
                        else if (codeSubSubSectionEnCours == "8716-3")
                        {
                            cdaRet.pathologies.signesVitaux.Add(patho);
                        }
                    }
                }
            }
            else if (entrySubNode.LocalName == "substanceAdministration")
            {
                // Long-term treatments are kept only when a medicine name was found. posologie is
                // built from quantiteMin and periodUnit. Example: 2 with unit d gives "2 par d",
                // and with no period element the default unit gives "2 par N". Convert.ToString
                // uses the current culture, so 1.5 appears as "1,5" where the comma is the decimal
                // separator.
                if (codeSubSubSectionEnCours == "10160-0")
                {
                    var patho = new clTraitementAuLongCours();
                    chargerSubstanceAdministration(ref patho, entrySubNode);
                    if (patho.medicament != "")
                    {
                        patho.posologie = System.Convert.ToString(patho.quantiteMin) + " par " + patho.periodUnit;
                        cdaRet.pathologies.traitementAuLongCours.Add(patho);
                    }
                }
            }
            else if (entrySubNode.LocalName == "supply")
            {
                if (codeSubSubSectionEnCours == "46264-8")
                {
                    clUnePathologie patho;
                    // A supply in section 46264-8 is read as a medical device and stored as a
                    // clUnePathologie in dispositifsMedicaux.
                    patho = chargeDispositifMedical(entrySubNode);
                    cdaRet.pathologies.dispositifsMedicaux.Add(patho);
                }
            }
        }

        // charge une rencontre (encounter) du plan de soins : date, exécutant, lieu et commentaire

        private static clRencontre chargerRencontre(XmlNode componentSubSubNode)
        {
            // Every child of performer and participant is passed to chargerPersonEntity, and each
            // call replaces the previous result, so the last child determines executant or lieu. A
            // comment act only gives text when it is coded 48767-8, which chargeCommentaireDeAct
            // checks.
            clRencontre rencontre = new clRencontre();
            foreach (XmlNode compoSubSubSubNode in componentSubSubNode.ChildNodes)
            {
                if (compoSubSubSubNode.LocalName == "effectiveTime")
                {
                    rencontre.date = getDateDeEffectiveTime(compoSubSubSubNode);
                }
                else if (compoSubSubSubNode.LocalName == "performer")
                {
                    foreach (XmlNode compoSubPerformedSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        clUnePersonne personne = chargerPersonEntity(compoSubPerformedSubNode);
                        rencontre.executant = personne;
                    }
                }
                else if (compoSubSubSubNode.LocalName == "participant")
                {
                    foreach (XmlNode compoSubPerformedSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        clUnePersonne personne = chargerPersonEntity(compoSubPerformedSubNode);
                        rencontre.lieu = personne;
                    }
                }
                else if (compoSubSubSubNode.LocalName == "entryRelationship")
                {
                    foreach (XmlNode compoSubSubSubSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        if (compoSubSubSubSubNode.LocalName == "act")
                        {
                            rencontre.commentaire = chargeCommentaireDeAct(compoSubSubSubSubNode);
                        }
                    }
                }
            }
            return rencontre;
        }

        // charge un component équivalent d'entry dans la section pour un CDA enregistré

        private static clUnePathologie chargerPathoDeObservation(string codeSubSubSectionEnCours, XmlNode componentSubSubNode)
        {
            // Fills a clUnePathologie from an observation or procedure, and the section code
            // decides which child supplies the name. For the codes listed in the first test, the
            // statement's own code gives codePatho and nomPatho. For other sections, the value
            // element gives them, and the code's displayName becomes etat, except in section
            // 11348-0, where the code is ignored.
            clUnePathologie retour = new clUnePathologie();
            foreach (XmlNode compoSubSubSubNode in componentSubSubNode.ChildNodes)
            {
                if (compoSubSubSubNode.LocalName == "code")
                {
                    if (codeSubSubSectionEnCours == "8716-3" || codeSubSubSectionEnCours == "10162-6" || codeSubSubSectionEnCours == "42348-3" || codeSubSubSectionEnCours == "18776-5" || codeSubSubSectionEnCours == "47519-4" || codeSubSubSectionEnCours == "47420-5")
                    {
                        // code and displayName are required here. A text referenced under the
                        // code, found through originalText and its reference, then replaces the
                        // short displayName whenever it is non-empty.
                        retour.codePatho = compoSubSubSubNode.Attributes["code"].Value;
                        retour.nomPatho = compoSubSubSubNode.Attributes["displayName"].Value;
                        // chargement du descriptif Long du diag et pas de la valeur minimale du diag donc on test le Nm dans tous les cas
                        string refNom = chargeTexteReference(compoSubSubSubNode);
                        if (refNom.Length > 0)
                        {
                            retour.nomPatho = refNom;
                        }
                    }
                    else if (codeSubSubSectionEnCours != "11348-0")
                    { // si c pas un antécédant perso le code qui suit est pour l'état de la patho si vrai
                        retour.etat = compoSubSubSubNode.Attributes["displayName"].Value;
                    }
                }
                else if (compoSubSubSubNode.LocalName == "effectiveTime")
                {
                    // An effectiveTime with no usable value makes getDateDeEffectiveTime return
                    // DateTime.MinValue. That value replaces the creation-time default of
                    // datePatho.
                    retour.datePatho = getDateDeEffectiveTime(compoSubSubSubNode);
                }
                else if (compoSubSubSubNode.LocalName == "value")
                {
                    if (codeSubSubSectionEnCours == "8716-3" || codeSubSubSectionEnCours == "42348-3" || codeSubSubSectionEnCours == "10162-6" || codeSubSubSectionEnCours == "47420-5")
                    {
                        // For these sections the value carries a measurement or state. A value
                        // attribute is preferred over displayName, and with neither present etat
                        // stays unchanged.
                        if (compoSubSubSubNode.Attributes["value"] != null)
                        {
                            retour.etat = compoSubSubSubNode.Attributes["value"].Value;
                        }
                        else if (compoSubSubSubNode.Attributes["displayName"] != null)
                        {
                            retour.etat = compoSubSubSubNode.Attributes["displayName"].Value;
                        }
                    }
                    else
                    {
                        // Here a referenced text is used only when no displayName gave a name,
                        // unlike the code branch above, where the referenced text always wins.
                        if (compoSubSubSubNode.Attributes["code"] != null)
                        {
                            retour.codePatho = compoSubSubSubNode.Attributes["code"].Value;
                            retour.nomPatho = compoSubSubSubNode.Attributes["displayName"].Value;
                        }
                        string refNom = chargeTexteReference(compoSubSubSubNode);
                        if (retour.nomPatho.Length == 0 && refNom.Length > 0)
                        {
                            retour.nomPatho = refNom;
                        }
                    }
                }
                else if (compoSubSubSubNode.LocalName == "entryRelationship")
                {
                    foreach (XmlNode compoSubSubSubSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        if (compoSubSubSubSubNode.LocalName == "act")
                        {
                            // on veut le contenu d'une entrée 
                            retour.commentaire = chargeCommentaireDeAct(compoSubSubSubSubNode);
                        }
                        else if (compoSubSubSubSubNode.LocalName == "observation")
                        {
                            // codeEntry must be read before the value in the same observation. SEV
                            // sets severite, 33999-4 sets etat, and any other code leaves both
                            // untouched.
                            string codeEntry = "";
                            foreach (XmlNode compoSubSubSubSubSubNode in compoSubSubSubSubNode.ChildNodes)
                            {
                                if (compoSubSubSubSubSubNode.LocalName == "code")
                                {
                                    codeEntry = compoSubSubSubSubSubNode.Attributes["code"].Value;
                                }
                                else if (compoSubSubSubSubSubNode.LocalName == "value")
                                {
                                    if (codeEntry == "SEV")
                                    {
                                        retour.severite = compoSubSubSubSubSubNode.Attributes["displayName"].Value;
                                    }
                                    else if (codeEntry == "33999-4")
                                    {
                                        retour.etat = compoSubSubSubSubSubNode.Attributes["displayName"].Value;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (compoSubSubSubNode.LocalName == "act")
                {
                    // A direct act child replaces the comment only when it yields text, so an
                    // empty act does not erase a comment found earlier.
                    string commentaires = chargeCommentaireDeAct(compoSubSubSubNode);
                    if (commentaires.Length > 0)
                    {
                        retour.commentaire = commentaires;
                    }
                }
            }
            return retour;
        }

        private static clUnePathologie chargeDispositifMedical(XmlNode entrySubNode)
        {
            // Reads a supply statement as a device. effectiveTime gives the date,
            // participant/participantRole/playingDevice/code gives the code and name, with any
            // referenced text taking over the name, and an act inside an entryRelationship gives
            // the comment.
            clUnePathologie retour = new clUnePathologie();
            foreach (XmlNode compoSubSubSubNode in entrySubNode.ChildNodes)
            {
                if (compoSubSubSubNode.LocalName == "effectiveTime")
                {
                    retour.datePatho = getDateDeEffectiveTime(compoSubSubSubNode);
                }
                else if (compoSubSubSubNode.LocalName == "participant")
                {
                    foreach (XmlNode compoSubSubSubPaticipant in compoSubSubSubNode.ChildNodes)
                    {
                        if (compoSubSubSubPaticipant.LocalName == "participantRole")
                        {
                            foreach (XmlNode compoSubSubSubPaticipantRole in compoSubSubSubPaticipant.ChildNodes)
                            {
                                if (compoSubSubSubPaticipantRole.LocalName == "playingDevice")
                                {
                                    foreach (XmlNode compoSubSubSubPaticipantRolePlayingDevice in compoSubSubSubPaticipantRole.ChildNodes)
                                    {
                                        if (compoSubSubSubPaticipantRolePlayingDevice.LocalName == "code")
                                        {
                                            retour.nomPatho = compoSubSubSubPaticipantRolePlayingDevice.Attributes["displayName"].Value;
                                            retour.codePatho = compoSubSubSubPaticipantRolePlayingDevice.Attributes["code"].Value;
                                            // chargement du descriptif Long du diag et pas de la valeur minimale du diag donc on test le Nm dans tous les cas
                                            string refNom = chargeTexteReference(compoSubSubSubPaticipantRolePlayingDevice);
                                            if (refNom.Length > 0)
                                            {
                                                retour.nomPatho = refNom;
                                            }
                                        }
                                    }

                                }
                            }
                        }
                    }
                }
                else if (compoSubSubSubNode.LocalName == "entryRelationship")
                {
                    foreach (XmlNode compoSubSubSubSubNode in compoSubSubSubNode.ChildNodes)
                    {
                        if (compoSubSubSubSubNode.LocalName == "act")
                        {
                            // on veut le contenu d'une entrée 
                            retour.commentaire = chargeCommentaireDeAct(compoSubSubSubSubNode);
                        }
                    }
                }
            }
            return retour;
        }

        // charge un bloc CDA d'administration de traitement : médicament ou vaccin

        private static void chargerSubstanceAdministration(ref clTraitementAuLongCours traitement, XmlNode entrySubNode)
        {
            // Fills the clTraitementAuLongCours supplied by the caller from a
            // substanceAdministration element. The same reader therefore serves vaccinations,
            // long-term treatments, care-plan items and the medicines behind adverse effects.
            // Children are read in document order, so later ones overwrite earlier ones.
            foreach (XmlNode traitementSubNode in entrySubNode.ChildNodes)
            {
                if (traitementSubNode.LocalName == "id")
                {
                    // root is required on id. chargePlanDeSoins compares this value against fixed
                    // identifiers to sort items.
                    traitement.id = traitementSubNode.Attributes["root"].Value;
                }
                if (traitementSubNode.LocalName == "routeCode")
                {
                    if (traitementSubNode.Attributes["displayName"] != null)
                    {
                        traitement.route = traitementSubNode.Attributes["displayName"].Value;
                    }
                }
                else if (traitementSubNode.LocalName == "approachSiteCode")
                {
                    if (traitementSubNode.Attributes["displayName"] != null)
                    {
                        traitement.regionAdministration = traitementSubNode.Attributes["displayName"].Value;
                    }
                }
                else if (traitementSubNode.LocalName == "doseQuantity")
                {
                    if (traitementSubNode.Attributes["value"] != null)
                    {
                        string val = traitementSubNode.Attributes["value"].Value.Replace(".", ",");
                        traitement.quantiteMin = System.Convert.ToDouble(val);
                        traitement.quantiteMax = traitement.quantiteMin;
                    }
                    else
                    {
                        foreach (XmlNode doseQuantiteySubNode in traitementSubNode.ChildNodes)
                        {
                            // For a range, low sets both min and max, and high then raises max. A
                            // range with only low therefore ends with max equal to min, for
                            // example low 1 and high 3 give 1 and 3.
                            if (doseQuantiteySubNode.LocalName == "low")
                            {
                                if (doseQuantiteySubNode.Attributes["value"] != null)
                                {
                                    traitement.quantiteMin = System.Convert.ToDouble(doseQuantiteySubNode.Attributes["value"].Value.Replace(".", ","));
                                    traitement.quantiteMax = traitement.quantiteMin;
                                }
                                if (doseQuantiteySubNode.Attributes["unit"] != null)
                                {
                                    traitement.uniteMin = doseQuantiteySubNode.Attributes["unit"].Value;
                                }
                            }
                            else if (doseQuantiteySubNode.LocalName == "high")
                            {
                                if (doseQuantiteySubNode.Attributes["value"] != null)
                                {
                                    traitement.quantiteMax = System.Convert.ToDouble(doseQuantiteySubNode.Attributes["value"].Value.Replace(".", ","));
                                }
                                if (doseQuantiteySubNode.Attributes["unit"] != null)
                                {
                                    traitement.uniteMax = doseQuantiteySubNode.Attributes["unit"].Value;
                                }
                            }
                        }
                    }
                }
                else if (traitementSubNode.LocalName == "effectiveTime")
                {
                    if (traitementSubNode.ChildNodes.Count == 0) // Cas où l'action de vaccination date d'une seule date concernant plusieurs vaccins
                    {
                        // If the first six characters are digits, the value is rewritten from
                        // yyyyMMdd order into dd/MM/yyyy text; otherwise the raw value is kept.
                        if (traitementSubNode.Attributes["value"] != null)
                        {
                            traitement.dateDebut = traitementSubNode.Attributes["value"].Value;
                            int test;
                            if (traitement.dateDebut.Length >= 6 && int.TryParse(traitement.dateDebut.Substring(0, 6), out test))
                            {
                                traitement.dateDebut = traitement.dateDebut.Substring(6, 2) + "/" + traitement.dateDebut.Substring(4, 2) + "/" + traitement.dateDebut.Substring(0, 4);
                            }
                        }
                    }
                    else
                    {
                        // Inside a structured effectiveTime, period takes an integer value and a
                        // required unit. low becomes dd/MM/yyyy text, while high becomes a
                        // DateTime. Both dates must be exactly yyyyMMdd or ParseExact throws.
                        foreach (XmlNode subTimeNode in traitementSubNode.ChildNodes)
                        {
                            if (subTimeNode.LocalName == "period")
                            {
                                if (subTimeNode.Attributes["value"] != null)
                                {
                                    traitement.period = System.Convert.ToInt32(subTimeNode.Attributes["value"].Value);
                                    traitement.periodUnit = subTimeNode.Attributes["unit"].Value;
                                }
                            }
                            else if (subTimeNode.LocalName == "low")
                            {
                                if (subTimeNode.Attributes["value"] != null)
                                {
                                    traitement.dateDebut = DateTime.ParseExact(subTimeNode.Attributes["value"].Value, "yyyyMMdd", null).ToString("dd/MM/yyyy");
                                }
                            }
                            else if (subTimeNode.LocalName == "high")
                            {
                                if (subTimeNode.Attributes["value"] != null) traitement.dateFin = DateTime.ParseExact(subTimeNode.Attributes["value"].Value, "yyyyMMdd", null);
                            }
                        }
                    }
                }
                else if (traitementSubNode.LocalName == "consumable")
                {
                    foreach (XmlNode compoSubSubSubSubNode in traitementSubNode.ChildNodes)
                    {
                        if (compoSubSubSubSubNode.LocalName == "manufacturedProduct")
                        {
                            foreach (XmlNode compoSubSubSubSubSubNode in compoSubSubSubSubNode.ChildNodes)
                            {
                                if (compoSubSubSubSubSubNode.LocalName == "manufacturedMaterial")
                                {
                                    foreach (XmlNode manufacturedMaterialSubNode in compoSubSubSubSubSubNode.ChildNodes)
                                    {
                                        if (manufacturedMaterialSubNode.LocalName == "code")
                                        {
                                            if (manufacturedMaterialSubNode.Attributes["displayName"] != null)
                                            {
                                                // The name comes from displayName, or from the
                                                // referenced text when displayName is missing. The
                                                // code attribute gives code before any translation
                                                // is considered.
                                                traitement.medicament = manufacturedMaterialSubNode.Attributes["displayName"].Value;
                                            }
                                            if (manufacturedMaterialSubNode.Attributes["code"] != null)
                                            {
                                                traitement.code = manufacturedMaterialSubNode.Attributes["code"].Value;
                                            }
                                            string refNom = chargeTexteReference(manufacturedMaterialSubNode);
                                            if (traitement.medicament == "")
                                            {
                                                traitement.medicament = refNom;
                                            }

                                            // Ajout des codes CIP et A5 DMP
                                            foreach (XmlNode codeSubNode in manufacturedMaterialSubNode.ChildNodes)
                                            {
                                                if (codeSubNode.LocalName == "translation")
                                                {
                                                    string refNomTranslation = chargeTexteReference(codeSubNode);
                                                    if (traitement.medicament == "")
                                                    {
                                                        traitement.medicament = refNomTranslation;
                                                    }
                                                    // A coded translation whose codeSystemName is CIP
                                                    // replaces code. Any other coded translation fills
                                                    // codeForme, and fills code only while code is still
                                                    // empty. A translation with nullFlavor or without
                                                    // code clears forme and codeForme. A coded
                                                    // translation must carry codeSystemName, or reading
                                                    // it throws.
                                                    if (codeSubNode.Attributes["nullFlavor"] == null && codeSubNode.Attributes["code"] != null)
                                                    {
                                                        if (codeSubNode.Attributes["displayName"] != null)
                                                        {
                                                            traitement.forme = codeSubNode.Attributes["displayName"].Value;
                                                        }
                                                        if (codeSubNode.Attributes["code"] != null)
                                                        {
                                                            if (codeSubNode.Attributes["codeSystemName"].Value == "CIP")
                                                            {
                                                                traitement.code = codeSubNode.Attributes["code"].Value;
                                                            }
                                                            else
                                                            {
                                                                traitement.codeForme = codeSubNode.Attributes["code"].Value;
                                                                if (traitement.code == "")
                                                                {
                                                                    traitement.code = traitement.codeForme;
                                                                }
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        traitement.forme = "";
                                                        traitement.codeForme = "";
                                                    }
                                                }
                                            }
                                        }
                                        else if (manufacturedMaterialSubNode.LocalName == "lotNumberText")
                                        {
                                            traitement.lotNumber = manufacturedMaterialSubNode.InnerText;
                                        }
                                        else if (manufacturedMaterialSubNode.LocalName == "formCode")
                                        {
                                            // formCode must carry a code attribute. It sets both
                                            // units, overwriting any unit taken from a
                                            // doseQuantity range read earlier.
                                            traitement.uniteMin = manufacturedMaterialSubNode.Attributes["code"].Value;
                                            traitement.uniteMax = traitement.uniteMin;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else if (traitementSubNode.LocalName == "performer")
                {
                    // informations sur le Vaccinateur
                    foreach (XmlNode performNode in traitementSubNode.ChildNodes)
                    {
                        if (performNode.LocalName == "assignedEntity")
                        {
                            foreach (XmlNode assignedEntNode in performNode.ChildNodes)
                            {
                                if (assignedEntNode.LocalName == "telecom")
                                {
                                    // A telecom without nullFlavor must carry value. The last such
                                    // telecom becomes telVaccinateur.
                                    if (assignedEntNode.Attributes["nullFlavor"] == null)
                                    {
                                        traitement.telVaccinateur = assignedEntNode.Attributes["value"].Value;
                                    }
                                }
                                else if (assignedEntNode.LocalName == "assignedPerson")
                                {
                                    foreach (XmlNode assignedPersNode in assignedEntNode.ChildNodes)
                                    {
                                        if (assignedPersNode.LocalName == "name")
                                        {
                                            string nom = "";
                                            string prenoms = "";
                                            foreach (XmlNode nameNode in assignedPersNode.ChildNodes)
                                            {
                                                if (nameNode.LocalName == "given")
                                                {
                                                    prenoms = nameNode.InnerText;
                                                }
                                                else if (nameNode.LocalName == "family")
                                                {
                                                    nom = nameNode.InnerText;
                                                }
                                            }
                                            // The name is formatted with the family name
                                            // uppercased and the given name lowercased. Example:
                                            // family ab and given CD give "AB cd"; a missing part
                                            // leaves an empty string around the space.
                                            traitement.vaccinateur = nom.ToUpper() + " " + prenoms.ToLower();
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else if (traitementSubNode.LocalName == "entryRelationship")
                {
                    // d'autres observations comme le rang de vaccination
                    foreach (XmlNode entryRelationshipSubNode in traitementSubNode.ChildNodes)
                    {
                        if (entryRelationshipSubNode.LocalName == "act")
                        {
                            traitement.commentaire = chargeCommentaireDeAct(entryRelationshipSubNode);
                        }
                        else if (entryRelationshipSubNode.LocalName == "observation")
                        {
                            // The code must come before the value in the same observation. Code
                            // 30973-2 followed by a value sets rangVaccination, and
                            // Convert.ToInt32 throws if that value is not an integer.
                            string typeObservationThyraide = "";
                            foreach (XmlNode observationNode in entryRelationshipSubNode.ChildNodes)
                            {
                                if (observationNode.LocalName == "code")
                                {
                                    typeObservationThyraide = observationNode.Attributes["code"].Value;
                                }
                                else if (observationNode.LocalName == "value")
                                {
                                    if (typeObservationThyraide == "30973-2")
                                    {
                                        traitement.rangVaccination = System.Convert.ToInt32(observationNode.Attributes["value"].Value);
                                    }
                                }
                                else if (observationNode.LocalName == "text")
                                {
                                    traitement.reactionEventuelle = observationNode.InnerText;
                                }
                                else if (observationNode.LocalName == "effectiveTime")
                                {
                                    traitement.dateReactionEventuelle = getDateDeEffectiveTime(observationNode);
                                }
                            }
                        }
                    }
                }
            }
        }

        // datation des éléments selon des méthodes utilisées plusieurs fois

        private static DateTime getDateDeValue(string valeur)
        {
            // Exactly eight characters are read as yyyyMMdd. Any other length must be a full
            // timestamp with seconds followed by a UTC offset, otherwise FormatException is thrown
            // and aborts the document.
            if (valeur.Length == 8)
            {
                return DateTime.ParseExact(valeur, "yyyyMMdd", null);
            }
            else
            {
                return DateTime.ParseExact(valeur, "yyyyMMddHHmmsszzz", null);
            }
        }
        /// <summary>
        /// Takes the value attribute when the node has no children. Otherwise it takes the value of
        /// the last low child. When neither exists, it returns the default DateTime, which is
        /// DateTime.MinValue, so an effectiveTime holding only high gives MinValue.
        /// </summary>
        private static DateTime getDateDeEffectiveTime(XmlNode observationNode)
        {
            DateTime retour;
            retour = new DateTime();
            if (observationNode.ChildNodes.Count == 0)
            {
                if (observationNode.Attributes["value"] != null) retour = getDateDeValue(observationNode.Attributes["value"].Value);
            }
            else
            {
                foreach (XmlNode timeNode in observationNode.ChildNodes)
                {
                    if (timeNode.LocalName == "low")
                    {
                        if (timeNode.Attributes["value"] != null) retour = getDateDeValue(timeNode.Attributes["value"].Value);
                    }
                }
            }
            return retour;
        }

        /// <summary>
        /// Builds a new var_biologie from one observation and hands it back through tb. If tb
        /// already held an earlier result, that earlier result is first appended to
        /// cdaRet.variables as it is. This is how several observations in one act are flushed one
        /// by one, leaving the last one for the caller to pass to traiteTB.
        /// </summary>
        private static void chargeObservationPourBiologie(ref CDAFile cdaRet, XmlNode componentSubSubNode, ref var_biologie tb)
        {
            if (tb != null) // ici on initialise une variable de biologie (un predicat objet) sera totalement chargé plus tard quand l'iteration de noeuds trouvera une valeur
            {
                cdaRet.variables.Add(tb);
            }
            tb = new var_biologie();
            foreach (XmlNode observationSubNode in componentSubSubNode.ChildNodes)
            {
                if (observationSubNode.LocalName == "code")
                {
                    if (observationSubNode.Attributes["code"] != null)
                    {
                        tb.codeVariable = observationSubNode.Attributes["code"].Value;
                    }
                    if (observationSubNode.Attributes["displayName"] != null)
                    {
                        tb.libelleVariable = observationSubNode.Attributes["displayName"].Value;
                    }
                }
                else if (observationSubNode.LocalName == "value")
                {

                    // Each value becomes a uneUniteVariable, using the value attribute or else the
                    // inner text, plus an optional unit. Each translation under it adds one more
                    // variant, and that translation must carry a value attribute.
                    uneUniteVariable uniteVar = new uneUniteVariable();
                    if (observationSubNode.Attributes["value"] != null)
                    {
                        uniteVar.valeurVariable = observationSubNode.Attributes["value"].Value;
                    }
                    else
                    {
                        uniteVar.valeurVariable = observationSubNode.InnerText;
                    }
                    if (observationSubNode.Attributes["unit"] != null)
                    {
                        uniteVar.uniteVariable = observationSubNode.Attributes["unit"].Value;
                    }
                    tb.uniteVariable.Add(uniteVar);
                    // charge la deuxieme valer d'analyse quand elle existe
                    foreach (XmlNode observationValueSubNode in observationSubNode.ChildNodes)
                    {
                        if (observationValueSubNode.LocalName == "translation")
                        {
                            var uniteVariableAlt = new uneUniteVariable();
                            uniteVariableAlt.valeurVariable = observationValueSubNode.Attributes["value"].Value;
                            if (observationValueSubNode.Attributes["code"] != null)
                            {
                                uniteVariableAlt.uniteVariable = observationValueSubNode.Attributes["code"].Value;
                            }
                            tb.uniteVariable.Add(uniteVariableAlt);
                        }
                    }
                }
                // ici le résultat est toujours anormal si le code interpretation contient HH, AA ou LL
                else if (observationSubNode.LocalName == "interpretationCode")
                {
                    if (observationSubNode.Attributes["code"] != null)
                    {
                        tb.indicAnormalite = observationSubNode.Attributes["code"].Value;
                        if (tb.indicAnormalite == "HH" || tb.indicAnormalite == "AA" || tb.indicAnormalite == "LL")
                        {
                            // A critical interpretation code sets criticite to 2 for the whole
                            // document. traiteTB writes 1 only while criticite is still 0, so 2 is
                            // not lowered afterwards.
                            cdaRet.criticite = 2;
                        }
                    }
                }
                else if (observationSubNode.LocalName == "entryRelationship")
                {
                    foreach (XmlNode observationStructureSubNode in observationSubNode.ChildNodes)
                    {
                        if (observationStructureSubNode.LocalName == "observation")
                        {
                            foreach (XmlNode subObservationSubNode in observationStructureSubNode.ChildNodes)
                            {
                                if (subObservationSubNode.LocalName == "value")
                                {
                                    if (subObservationSubNode.Attributes["value"] != null)
                                    {
                                        // The previous result goes into the first variant. The
                                        // value element must therefore come before this
                                        // entryRelationship, or index 0 does not exist and the
                                        // access throws.
                                        tb.uniteVariable[0].oldValeurVariable = subObservationSubNode.Attributes["value"].Value;
                                    }
                                }
                                else if (subObservationSubNode.LocalName == "interpretationCode")
                                {
                                    if (subObservationSubNode.Attributes["code"] != null)
                                    {
                                        string iPC = subObservationSubNode.Attributes["code"].Value;
                                        if (iPC == "HH" || iPC == "AA" || iPC == "LL")
                                        {
                                            cdaRet.criticite = 2;
                                        }
                                    }
                                }
                            }
                        }
                        else if (observationStructureSubNode.LocalName == "act")
                        {
                            // A comment act yields text only when it is coded 48767-8. A later act
                            // replaces an earlier comment.
                            tb.commentaire = chargeCommentaireDeAct(observationStructureSubNode);
                        }
                    }
                }
                else if (observationSubNode.LocalName == "referenceRange")
                {
                    foreach (XmlNode observationStructureSubNode in observationSubNode.ChildNodes)
                    {
                        if (observationStructureSubNode.LocalName == "observationRange")
                        {
                            foreach (XmlNode observationStructureRangeSubNode in observationStructureSubNode.ChildNodes)
                            {
                                if (observationStructureRangeSubNode.LocalName == "value")
                                {
                                    foreach (XmlNode observationRangeSubNode in observationStructureRangeSubNode.ChildNodes)
                                    {
                                        if (observationRangeSubNode.LocalName == "low")
                                        {
                                            // Reference bounds go into variant 0, and their
                                            // translations go into variant 1. Variant 1 exists
                                            // only when the value itself had a translation, and
                                            // low and high must carry a value attribute.
                                            tb.uniteVariable[0].lowRef = observationRangeSubNode.Attributes["value"].Value;
                                            foreach (XmlNode observationRangeSubSubNode in observationRangeSubNode.ChildNodes)
                                            {
                                                if (observationRangeSubSubNode.LocalName == "translation")
                                                {
                                                    tb.uniteVariable[1].lowRef = observationRangeSubSubNode.Attributes["value"].Value;
                                                }
                                            }
                                        }
                                        if (observationRangeSubNode.LocalName == "high")
                                        {
                                            tb.uniteVariable[0].highRef = observationRangeSubNode.Attributes["value"].Value;
                                            foreach (XmlNode observationRangeSubSubNode in observationRangeSubNode.ChildNodes)
                                            {
                                                if (observationRangeSubSubNode.LocalName == "translation")
                                                {
                                                    tb.uniteVariable[1].highRef = observationRangeSubSubNode.Attributes["value"].Value;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only text and originalText nodes yield anything. When the first child is a reference,
        /// its value with a leading # removed is looked up in dictTextReferences. Example: #r1,
        /// where element r1 holds &lt;b&gt;x&lt;/b&gt;, returns "&lt;b&gt;x&lt;/b&gt;". An unknown
        /// id returns empty; without a reference, the node's own InnerXml is returned. An empty
        /// value attribute makes Substring throw.
        /// </summary>
        private static string chargeTexteAvecReference(XmlNode commentaireNode)
        {
            string retour = "";
            if (commentaireNode.LocalName == "text" || commentaireNode.LocalName == "originalText")
            {
                bool valeurRetrouveeMaisPasDansLeBonFormat = false;
                if (commentaireNode.FirstChild != null && commentaireNode.FirstChild.LocalName == "reference")
                {
                    valeurRetrouveeMaisPasDansLeBonFormat = true;
                    string valueAttribut = commentaireNode.FirstChild.Attributes["value"].Value;
                    string valueAttributDetag = valueAttribut;
                    if (valueAttribut.Substring(0, 1) == "#")
                    {
                        valueAttributDetag = valueAttribut.Substring(1, valueAttribut.Length - 1);
                    }
                    if (dictTextReferences.ContainsKey(valueAttributDetag))
                    {
                        retour = dictTextReferences[valueAttributDetag];
                    }
                }
                if (retour == "")
                {
                    if (valeurRetrouveeMaisPasDansLeBonFormat)
                    {
                        retour = retour;
                    }
                    else
                    {
                        retour = commentaireNode.InnerXml;
                    }
                }
            }
            return retour;
        }

        /// <summary>
        /// Scans the direct children and returns the non-empty text from the last text or
        /// originalText child. Other children give nothing, so the result is empty when no such
        /// child resolves.
        /// </summary>
        private static string chargeTexteReference(XmlNode organizerNode)
        {
            string retour = "";
            foreach (XmlNode textOrOrgNode in organizerNode.ChildNodes)
            {
                string texte = chargeTexteAvecReference(textOrOrgNode);
                if (texte.Length > 0)
                {
                    retour = texte;
                }
            }
            return retour;
        }

        /// <summary>
        /// Returns the act's text only when the act has a code child with code 48767-8; any other
        /// act yields empty even if it carries text. Among several text children, the last
        /// non-empty one wins. A code child without a code attribute throws.
        /// </summary>
        private static string chargeCommentaireDeAct(XmlNode componentSubSubNode)
        {
            bool uniquementSiCommentaire = false; // précaution inutile en théorie
            string commentaires = "";
            foreach (XmlNode actionSubNode in componentSubSubNode.ChildNodes)
            {
                if (actionSubNode.LocalName == "code")
                {
                    if (actionSubNode.Attributes["code"].Value == "48767-8")
                    {
                        uniquementSiCommentaire = true;
                    }
                }
                else if (actionSubNode.LocalName == "text" || actionSubNode.LocalName == "originalText")
                {
                    string texte = chargeTexteAvecReference(actionSubNode);
                    if (texte.Length > 0)
                    {
                        commentaires = texte;
                    }
                }

            }
            if (uniquementSiCommentaire)
            {
                return commentaires;
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Does nothing for a null tb; otherwise it always appends tb to cdaRet.variables. The
        /// range check runs only while criticite is 0, and the first variant outside its bounds
        /// sets criticite to 1. Example: value 12 with low 4 and high 10 gives 1. An empty or
        /// non-numeric value or bound makes Convert throw; the catch stops checking the remaining
        /// variants, and tb is still stored.
        /// </summary>
        private static void traiteTB(ref CDAFile cdaRet, var_biologie tb)
        {
            if (tb != null)
            {
                // en cas de valeur biologique hors norme => 
                if (cdaRet.criticite == 0)
                {
                    try
                    {
                        for (int i = 0; i < tb.uniteVariable.Count; i++)
                        {
                            double valueAControler = System.Convert.ToDouble(tb.uniteVariable[i].valeurVariable.Replace(".", ","));
                            double valueMiMa = System.Convert.ToDouble(tb.uniteVariable[i].lowRef.Replace(".", ","));
                            double valueMiHa = System.Convert.ToDouble(tb.uniteVariable[i].highRef.Replace(".", ","));
                            if (valueAControler < valueMiMa || valueAControler > valueMiHa)
                            {
                                cdaRet.criticite = 1; // criticité élevée ou basse
                                break;
                            }
                        }
                    }
                    catch (System.Exception)
                    {
                    }
                }
                cdaRet.variables.Add(tb);
            }
        }

        // variante d'un organizer biologique

        private static void chargeEntryBio(ref CDAFile cdaRet, XmlNode sectionSubNode)
        {
            // Reads result entries in two layouts. In the first, an organizer's component
            // observations each become one result tagged with the organizer's performer and
            // author. In the second, an act's entryRelationship holds an organizer or bare
            // observations. An organizer coded 55107-7 produces captions instead of results: each
            // value displayName becomes the title of the observationMedia items that follow it.
            foreach (XmlNode entrySubSubNode in sectionSubNode.ChildNodes)
            {
                if (entrySubSubNode.LocalName == "organizer")
                {
                    string nomVariableEncours = "";
                    // --------------------------------------------------- organizer
                    string codeSubNodeResultGroup = "";
                    // executant and auteur are assigned as the loop reaches the performer and
                    // author elements. Only components that come after those elements in document
                    // order receive them, and earlier components get null.
                    clUnePersonne executant = null;
                    clUnePersonne auteur = null;
                    foreach (XmlNode organizerSubNode in entrySubSubNode.ChildNodes)
                    {
                        if (organizerSubNode.LocalName == "code")
                        {
                            codeSubNodeResultGroup = organizerSubNode.Attributes["code"].Value;
                        }
                        else if (organizerSubNode.LocalName == "performer")
                        {
                            foreach (XmlNode performerSubSubNode in organizerSubNode.ChildNodes)
                            {

                                if (performerSubSubNode.LocalName == "assignedEntity")
                                {
                                    executant = chargerPersonEntity(performerSubSubNode);
                                }
                            }
                        }
                        else if (organizerSubNode.LocalName == "author")         // Auteur du resultat
                        {
                            foreach (XmlNode authorSubNode in organizerSubNode.ChildNodes)
                            {
                                if (authorSubNode.LocalName == "assignedAuthor")
                                {
                                    auteur = chargerPersonEntity(authorSubNode);
                                }
                            }
                        }
                        else if (organizerSubNode.LocalName == "component")
                        {
                            // --------------------------------------------------- organizer>component
                            foreach (XmlNode organizerComponentSubNode in organizerSubNode.ChildNodes)
                            {
                                if (organizerComponentSubNode.LocalName == "observation")
                                {
                                    // VARIABLE
                                    if (codeSubNodeResultGroup == "55107-7")
                                    {
                                        // subentête
                                        foreach (XmlNode observationSubNode in organizerComponentSubNode.ChildNodes)
                                        {
                                            if (observationSubNode.LocalName == "value")
                                            {
                                                if (observationSubNode.Attributes["displayName"] != null)
                                                {
                                                    nomVariableEncours = observationSubNode.Attributes["displayName"].Value;
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // tb starts null, so chargeObservationPourBiologie stores
                                        // nothing before building the new result. traiteTB then
                                        // range-checks it and stores it.
                                        var_biologie tb = null;
                                        chargeObservationPourBiologie(ref cdaRet, organizerComponentSubNode, ref tb);
                                        tb.auteur = auteur;
                                        tb.executant = executant;

                                        traiteTB(ref cdaRet, tb);
                                    }
                                }
                                else if (organizerComponentSubNode.LocalName == "observationMedia")
                                {
                                    foreach (XmlNode mediaSubNode in organizerComponentSubNode.ChildNodes)
                                    {
                                        if (mediaSubNode.LocalName == "value")
                                        {
                                            // mediaType is required and the text must be valid
                                            // base64. The title is the latest caption, or empty
                                            // when no caption came first.
                                            string typeFichier = mediaSubNode.Attributes["mediaType"].Value;
                                            byte[] contenuFichier = Convert.FromBase64String(mediaSubNode.InnerText);

                                            mediaFile media = new mediaFile();
                                            media.typeFichier = typeFichier;
                                            media.titre = nomVariableEncours;
                                            media.contenuFichier = contenuFichier;
                                            cdaRet.media.Add(media);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else if (entrySubSubNode.LocalName == "act")
                {                           // commentaire sur l'acte
                                            // --------------------------------------------------- act
                    foreach (XmlNode actNode in entrySubSubNode.ChildNodes)
                    {
                        if (actNode.LocalName == "code")
                        {
                            if (actNode.Attributes["code"] != null)
                            {
                                string valAttr = actNode.Attributes["code"].Value;
                            }
                            if (actNode.Attributes["displayName"] != null)
                            {
                                string valAttr = actNode.Attributes["displayName"].Value;
                            }
                        }
                        if (actNode.LocalName == "entryRelationship")
                        {
                            // --------------------------------------------------- act>entryRelationship
                            var_biologie tb = null;
                            foreach (XmlNode organizerSubNode in actNode.ChildNodes)
                            {
                                if (organizerSubNode.LocalName == "organizer")
                                {
                                    // --------------------------------------------------- act>entryRelationship>organizer
                                    // la ref du prélèvement date de prelevement identifiant de prelevement

                                    foreach (XmlNode actSubNode in organizerSubNode.ChildNodes)
                                    {
                                        if (actSubNode.LocalName == "code")
                                        {
                                            if (actSubNode.Attributes["code"] != null)
                                            {
                                                string val = actSubNode.Attributes["code"].Value;
                                                string valLibelle = actSubNode.Attributes["displayName"].Value;
                                            }
                                            // The result of this call is discarded, so the
                                            // organizer's code affects nothing stored.
                                            chargeTexteReference(actSubNode);
                                        }
                                        else if (actSubNode.LocalName == "component")
                                        {
                                            // --------------------------------------------------- act>entryRelationship>organizer>component
                                            foreach (XmlNode compoSubNode in actSubNode.ChildNodes)
                                            {
                                                if (compoSubNode.LocalName == "observation")
                                                {
                                                    chargeObservationPourBiologie(ref cdaRet, compoSubNode, ref tb);
                                                }
                                                else if (compoSubNode.LocalName == "act")
                                                {
                                                    string commentaires = chargeCommentaireDeAct(compoSubNode);
                                                    if (commentaires.Length > 0)
                                                    {
                                                        // Comments are appended with a leading semicolon.
                                                        // commentaire starts null, and null plus ";" gives
                                                        // ";", so comments a and b give ";a;b".
                                                        cdaRet.commentaire = cdaRet.commentaire + ";" + commentaires;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                else if (organizerSubNode.LocalName == "observation")
                                {
                                    chargeObservationPourBiologie(ref cdaRet, organizerSubNode, ref tb);
                                }
                            }

                            traiteTB(ref cdaRet, tb);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Plain container of identity, address and contact strings. Every field starts as an empty
        /// string, so readers need no null checks.
        /// </summary>
        public class annuaireSante
        {
            public string IdentificationNationalePP = "";
            public string identifiantStruct = "";
            public string raisonSociale = "";
            public string nom = "";
            public string prenom = "";
            public string adresse = "";
            public string rue = "";
            public string cp = "";
            public string ville = "";
            public string titre = "";
            public string tel = "";
            public string tel2 = "";
            public string telecopie = "";
            public string mail = "";
            public string mailMsSante = "";
            public string secteurActivite = "";
            public string specialite = "";
            public string savoirFaire = "";
            public string siret = "";
            public string categorie = "";
            public string identifiantStructure = "";
        }
        /// <summary>
        /// One result: the code and label come from the observation's code element, the abnormality
        /// flag from interpretationCode, and the comment from a coded act. executant and auteur are
        /// filled only on the organizer path of chargeEntryBio.
        /// </summary>
        public class var_biologie
        {
            public clUnePersonne executant;
            public clUnePersonne auteur;
            public string statutResult = "";
            public string indicAnormalite = ""; //HH LL hyper/hypo
            public string typeResult = "";
            public string codeVariable = ""; // code type MESURES.VARIABALE
            public string libelleVariable = ""; // libelle type MESURES.VARIABLE
            /// <summary>
            /// Index 0 holds the main value and later entries hold its translations. Reference
            /// bounds are written into indexes 0 and 1, in that order.
            /// </summary>
            public List<uneUniteVariable> uniteVariable = new List<uneUniteVariable>(); // faut parser en plusieurs
            public string commentaire = "";
        }
        /// <summary>
        /// The value and bounds are kept as text exactly as found. traiteTB converts them to double
        /// only when it checks the range.
        /// </summary>
        public class uneUniteVariable
        {
            public int numForme;
            public string valeurVariable = "";
            public string uniteVariable = "";
            public string lowRef = ""; // dans le id referenceRange/observationRange/value/low
            public string highRef = "";
            public string oldValeurVariable = "";
        }
        public class clUnePathologie
        {
            /// <summary>
            /// Defaults to the creation time. An effectiveTime replaces it, even with
            /// DateTime.MinValue when no value is found.
            /// </summary>
            public DateTime datePatho = DateTime.Now;
            public string etat = ""; // etat de la patho : initiale ?, latente, aigue, active, en cours, resolue, traitee, terminee
            public string codePatho = "";
            public string nomPatho = "";
            public string severite = "";
            public string commentaire = "";
            public List<clUnePathologie> causes = new List<clUnePathologie>();
        }
        /// <summary>
        /// lireAdresse fills nom, rue, cp, lieuInsee and ville.
        /// </summary>
        public class adresseStruct
        {
            public string nom = "";
            public string numeroRue = "";
            public string rue = "";
            public string cp = "";
            public string lieuInsee = "";
            public string ville = "";
            public string pays = "";
        }
        public class clUnePersonne
        {
            /// <summary>
            /// The addresses stay null until the matching addr or birthPlace element is read, so
            /// callers must test them before use.
            /// </summary>
            public adresseStruct adresseNaissance = null;
            public adresseStruct adresse = null;
            public adresseStruct adresseOrganisation = null;
            public string id = ""; // subNodes id attribute extension pour type NIR ou NIA 
            public string codeSpecialite = ""; // code attribute node code
            public List<string> tels = new List<string>();
            public string nom = "";
            public string prenom = "";
            public string prenoms = "";
            public string nomUtilise = "";
            public string prenomUtilise = "";
            public string dateNaissanceStr = "";
            public string idOrganisation = ""; //subNodes id
            public string nomOrganisation = ""; //subNodes name
            /// <summary>
            /// Defaults to F whenever no administrativeGenderCode is read.
            /// </summary>
            public string sexe = "F";
        }

        public class clUneAllergie
        {
            /// <summary>
            /// Both dates default to the creation time when the source gives no effectiveTime
            /// bound.
            /// </summary>
            public DateTime dateDebut = DateTime.Now;
            public DateTime dateFin = DateTime.Now;
            public string typeAllergie = "";
            public string diagnostic = "";
            public string manifestation = "";
            public string severite = "";
            public string agent = "";
            public string statut = "";
            public string codeCis = ""; // code attribut extension de la partie codeCIS (pas sûr que ça soit vraiment CIS)
            public string commentaire = "";
        }
        public class clTraitementAuLongCours
        {
            /// <summary>
            /// Holds dd/MM/yyyy text when the source value was recognised as a date, otherwise the
            /// raw value; dateFin, by contrast, is a DateTime.
            /// </summary>
            public string dateDebut = "";
            public string id;
            public DateTime dateFin;
            public string posologie;
            public string medicament = "";
            public string code = "";
            public string codeATC = "";
            public string libelleATC = "";
            public string forme = "";
            public string codeForme = "";
            public int period;
            /// <summary>
            /// This default shows up in posologie when no period element gives a unit.
            /// </summary>
            public string periodUnit = "N";
            public double quantiteMin;
            public double quantiteMax;
            public string uniteMin = "";
            public string uniteMax = "";
            public string route = "";
            public string regionAdministration = "";
            public string lotNumber = "";
            public DateTime dateReactionEventuelle; // sur les vaccins
            public string reactionEventuelle = "";
            /// <summary>
            /// Stays at 1 unless an observation coded 30973-2 supplies a rank.
            /// </summary>
            public int rangVaccination = 1;
            public string vaccinateur = "";
            public string telVaccinateur = "";
            public string commentaire = "";
            public bool valide = true;
        }
        public class clTROD
        {
            public string id;
            public string libelleResultat;
            public string libelleTROD;
            public string codeUDI_TROD;
            public string codeLoinc;
            public string codeResultat;
            public string fabricant;
            public string reference;
            public string numLot;
            public string datePeremption;
            public string commentaire;
            public DateTime dateTROD = DateTime.Now;
        }

        // rencontres prévues du plan de soins
        public class clRencontre
        {
            /// <summary>
            /// chargerRencontre sets both from the last child of performer and participant
            /// respectively.
            /// </summary>
            public clUnePersonne executant;
            public clUnePersonne lieu;
            public DateTime date;
            public string commentaire = "";
            public bool valide = true;
        }

        public class clPlanDeSoin
        {
            /// <summary>
            /// chargePlanDeSoins creates all five lists before filling them.
            /// </summary>
            public List<clTraitementAuLongCours> traitementMedicamenteux;
            public List<clUnePathologie> demandeDExamensOuDeSuivi;
            public List<clUnePathologie> actes;
            public List<clRencontre> Rencontres;
            public List<clTraitementAuLongCours> VaccinsRecommandes;
        }

        public class clDeveloppementPSM
        {
            public Boolean troubleRepere = false;
            public Boolean orientationPCO = false;
            public int nbMoisAcquisitionMarche = 0;
        }

        public class clModeDeVie
        {
            public string information; // displayname loinc
            public string codeInformation; // code loinc
            public string resultat;
            public string codeResultat; // code loinc Résultat
            public clUnePersonne personneReferencee = null;  // pour HAS
        }

        /// <summary>
        /// chargeSynthese creates most of these lists. facteursDeRisqueModeDeVieStructures and
        /// vaccins, along with the non-list members, are not created there.
        /// </summary>
        public class clPathologies
        {
            public string contenuHTML;
            public List<clUnePathologie> pathologies;
            public List<clUnePathologie> antecedantsMedicaux;
            public List<clUnePathologie> antecedantsChirurgicaux;
            public List<clUneAllergie> allergies;
            public List<clUneAllergie> effetsIndesirables;
            public List<string> facteursDeRisqueModeDeVie;
            public List<clModeDeVie> facteursDeRisqueModeDeVieStructures;
            public List<string> facteursDeRisqueProfessionnels;
            public List<clUnePathologie> antecedantsFamiliaux;
            public List<string> pointsDeVigilance;
            public List<clTraitementAuLongCours> traitementAuLongCours;
            public List<clTraitementAuLongCours> vaccins;
            public List<clUnePathologie> dispositifsMedicaux;
            public List<clUnePathologie> statutFonctionel;
            public List<clUnePathologie> signesVitaux;
            public List<clUnePathologie> grossesses;
            public List<clUnePathologie> directivesAnticipees;
            public List<clPlanDeSoin> planDeSoins;
            public clDeveloppementPSM troublesPsychomoteurEtDeveloppement;
            public clUnePersonne parent1;
            public clUnePersonne parent2;
            public string typeDoc; // si CDA = PSM
        }

        public class mediaFile
        {
            /// <summary>
            /// Holds the bytes decoded from the base64 text of an observationMedia value.
            /// typeFichier keeps its mediaType, and titre keeps the caption in force at that point.
            /// </summary>
            public byte[] contenuFichier;
            public string typeFichier = "";
            public string titre = "";
        }

        public class CDAMetadonnees
        {
            /// <summary>
            /// Filled from the last Value of the extraMetadataSlot slot, and empty when no such
            /// slot exists.
            /// </summary>
            public string typeAction = "";
        }

        public class CDAFile
        {
            /// <summary>
            /// Starts empty so traiterCDA can tell the first id from later ones.
            /// </summary>
            public string idCDARoot = "";
            public string idCDAExtension;
            public string titre = "";
            public string codeTypeCDA;
            public string numeroVersion;
            public DateTime dateCDA;
            public string identifiantPrescription;
            public byte[] contenuFichier;
            public List<mediaFile> media;
            public string contenuHTML;
            public List<string> codeActesRealises;
            /// <summary>
            /// variables, media, vaccinations and codeActesRealises are created by traiterCDA.
            /// pathologies is created only for summary documents.
            /// </summary>
            public List<var_biologie> variables;
            public string typeFichier;
            public clUnePersonne patient;
            public clUnePersonne guardienPatient;
            public clUnePersonne auteur;
            public string insPatient;
            public clUnePersonne prescripteur;
            public string datePrescription;
            public string datePrelevement;
            public clUnePersonne personnePrelevement;
            public clUnePersonne personneExecutant;
            public clUnePersonne medecinReferentDuPatient;
            public clPathologies pathologies;
            public List<clTraitementAuLongCours> vaccinations;
            /// <summary>
            /// 0 means nothing was flagged. 1 means traiteTB found a value outside its reference
            /// bounds. 2 means a critical interpretation code was read; only a value of 0 can be
            /// raised to 1.
            /// </summary>
            public short criticite;
            /// <summary>
            /// Starts null. Comments appended by chargeEntryBio each begin with a semicolon.
            /// </summary>
            public string commentaire;
        }
    }
}
