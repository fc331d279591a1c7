/*
 * Builds parts of an HL7 CDA XML document with System.Xml, every element in the hl7Uri namespace.
 * creerEntete writes the header elements in a fixed order and picks template ids from the shared
 * fields _butCDA, codeTypeDocument and _typeDoc. creerPersonneDansEntity and creerAdresse fill in
 * a person's address, name, gender and birth data. ajouterSignesVitaux adds a vital-signs section
 * whose narrative table and coded observations point at each other through matching ID and
 * reference values. creerDocumentNoteDeVaccination sets _butCDA and assembles a whole vaccination
 * note from shared builders, and the small creer* helpers make code, templateId and id elements,
 * some returned detached for the caller to place.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using DMPLibrary.Tools;
using DMPLibrary.VIHF;
using System.Linq;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        /// <summary>
        /// Builds a component/section subtree fully detached and attaches it to elt only as the
        /// very last step, so elt gains nothing if a step throws midway. The section holds the same
        /// measures twice: a narrative table filled through getSigneVital lookups by code, and an
        /// organizer whose observations come from iterating synthese.signesVitaux directly. Both
        /// use the same four codes, and each observation's text/reference names the ID of its table
        /// content, e.g. code 8302-2 gives reference "#taille", matching the content whose ID is
        /// "taille".
        /// </summary>
        private void ajouterSignesVitaux(XmlDocument document, XmlElement elt, CDAReader.clPathologies synthese)
        {
            XmlElement component3 = document.CreateElement("component", hl7Uri);
            XmlElement section12 = document.CreateElement("section", hl7Uri);
            XmlElement el;
            el = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.16");
            section12.AppendChild(el);
            el = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.25");
            section12.AppendChild(el);
            el = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.1.5.3.2");
            section12.AppendChild(el);
            el = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.75");
            section12.AppendChild(el);
            XmlElement id13 = document.CreateElement("id", hl7Uri);
            XmlAttribute att = document.CreateAttribute("root");
            // A new GUID is formatted as 36 hyphenated hex characters and upper-cased, so the
            // section id differs on every call. The organizer and each observation below get their
            // own fresh GUID the same way.
            att.Value = Guid.NewGuid().ToString().ToUpper();
            id13.Attributes.Append(att);
            section12.AppendChild(id13);
            // All four strings are non-empty, so creerCodeElement writes code, displayName,
            // codeSystem and codeSystemName.
            creerCodeElement(document, section12, "8716-3", "Signes vitaux", "2.16.840.1.113883.6.1", "LOINC", "code");
            XmlElement title2 = document.CreateElement("title", hl7Uri);
            title2.InnerText = "Signes vitaux";
            section12.AppendChild(title2);
            // The text element holds the human-readable table. It is appended to the section only
            // after all rows are built, and before the entry, which keeps text ahead of entry in
            // the output.
            XmlElement text = document.CreateElement("text", hl7Uri);

            XmlElement table2 = document.CreateElement("table", hl7Uri);
            XmlElement thead2 = document.CreateElement("thead", hl7Uri);

            XmlElement tr2 = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, tr2, "th", "Mesures", "center");
            thead2.AppendChild(tr2);
            table2.AppendChild(thead2);
            // indexReferenceText is a shared instance counter. This method only increments it:
            // once here for the table and once for each observation emitted below.
            indexReferenceText++;
            XmlElement tbody2 = document.CreateElement("tbody", hl7Uri);

            tr2 = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, tr2, "td", "Poids", "");
            XmlElement content3 = document.CreateElement("td", hl7Uri);
            XmlElement content = document.CreateElement("content", hl7Uri);
            XmlAttribute atCont = document.CreateAttribute("ID");
            atCont.Value = "poids";
            content.Attributes.Append(atCont);
            // The comma-to-dot Replace turns a decimal such as "72,5" into "72.5". This row is
            // written even when getSigneVital returns an empty string, which leaves an empty
            // content element.
            content.InnerText = getSigneVital("29463-7", synthese.signesVitaux).Replace(",", ".");
            content3.AppendChild(content);
            tr2.AppendChild(content3);
            tbody2.AppendChild(tr2);


            tr2 = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, tr2, "td", "Taille", "");
            XmlElement content4 = document.CreateElement("td", hl7Uri);
            content = document.CreateElement("content", hl7Uri);
            atCont = document.CreateAttribute("ID");
            atCont.Value = "taille";
            content.Attributes.Append(atCont);
            content.InnerText = getSigneVital("8302-2", synthese.signesVitaux).Replace(",",".");
            content4.AppendChild(content);
            tr2.AppendChild(content4);
            tbody2.AppendChild(tr2);

            tr2 = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, tr2, "td", "Périmètre crânien", "");
            XmlElement content5 = document.CreateElement("td", hl7Uri);
            content = document.CreateElement("content", hl7Uri);
            atCont = document.CreateAttribute("ID");
            atCont.Value = "crane";
            content.Attributes.Append(atCont);
            content.InnerText = getSigneVital("8287-5", synthese.signesVitaux).Replace(",", ".");
            content5.AppendChild(content);
            tr2.AppendChild(content5);
            tbody2.AppendChild(tr2);

            // Unlike weight, height and head circumference, the IMC row is added only when the
            // looked-up value is non-empty, so an absent value produces no row at all.
            string val = getSigneVital("39156-5", synthese.signesVitaux).Replace(",", ".");
            if (val.Length  > 0)
            {
                tr2 = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, tr2, "td", "Index de masse corporelle (IMC)", "");
                XmlElement content7 = document.CreateElement("td", hl7Uri);
                content = document.CreateElement("content", hl7Uri);
                atCont = document.CreateAttribute("ID");
                atCont.Value = "imc";
                content.Attributes.Append(atCont);
                content.InnerText = val;
                content7.AppendChild(content);
                tr2.AppendChild(content7);
                tbody2.AppendChild(tr2);
            }
            table2.AppendChild(tbody2);
            text.AppendChild(table2);
            section12.AppendChild(text);

            // One entry wraps a single organizer that groups every matching observation of the
            // loop below.
            XmlElement entry5 = document.CreateElement("entry", hl7Uri);
            XmlElement organizer = document.CreateElement("organizer", hl7Uri);
            att = document.CreateAttribute("classCode");
            att.Value = "CLUSTER";
            organizer.Attributes.Append(att);
            att = document.CreateAttribute("moodCode");
            att.Value = "EVN";
            organizer.Attributes.Append(att);
            XmlElement temp = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.32");
            organizer.AppendChild(temp);
            temp = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.35");
            organizer.AppendChild(temp);
            temp = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13.1");
            organizer.AppendChild(temp);
            temp = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.49");
            organizer.AppendChild(temp);
            id13 = document.CreateElement("id", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = Guid.NewGuid().ToString().ToUpper();
            id13.Attributes.Append(att);
            organizer.AppendChild(id13);
            creerCodeElement(document, organizer, "85353-1", "Signes vitaux", "2.16.840.1.113883.6.1", "LOINC", "code");

            XmlElement statusCode2 = document.CreateElement("statusCode", hl7Uri);
            att = document.CreateAttribute("code");
            att.Value = "completed";
            statusCode2.Attributes.Append(att);
            organizer.AppendChild(statusCode2);
            XmlElement effectiveTime3 = document.CreateElement("effectiveTime", hl7Uri);
            att = document.CreateAttribute("value");
            // The organizer date is the current local date as eight digits (year, month, day), not
            // a date taken from the measures themselves.
            att.Value = DateTime.Now.ToString("yyyyMMdd");
            effectiveTime3.Attributes.Append(att);
            organizer.AppendChild(effectiveTime3);


            // Observations follow the list order. Signs with any other code are skipped, and a
            // code present twice yields two observations whose references name the same narrative
            // ID.
            foreach (var signe in synthese.signesVitaux)
            {
                if (signe.codePatho == "29463-7" || signe.codePatho == "8302-2" || signe.codePatho == "8287-5" || signe.codePatho == "39156-5")
                {
                    XmlElement component = document.CreateElement("component", hl7Uri);
                    att = document.CreateAttribute("typeCode");
                    att.Value = "COMP";
                    component.Attributes.Append(att);
                    XmlElement observation = document.CreateElement("observation", hl7Uri);
                    att = document.CreateAttribute("classCode");
                    att.Value = "OBS";
                    observation.Attributes.Append(att);
                    att = document.CreateAttribute("moodCode");
                    att.Value = "EVN";
                    observation.Attributes.Append(att);

                    XmlElement templateID3 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.31");
                    observation.AppendChild(templateID3);
                    XmlElement templateID4 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
                    observation.AppendChild(templateID4);
                    XmlElement templateID5 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13.2");
                    observation.AppendChild(templateID5);
                    XmlElement templateID6 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.50");
                    observation.AppendChild(templateID6);

                    XmlElement id14 = document.CreateElement("id", hl7Uri);
                    XmlAttribute hl7u = document.CreateAttribute("root");
                    hl7u.Value = Guid.NewGuid().ToString().ToUpper();
                    id14.Attributes.Append(hl7u);
                    observation.AppendChild(id14);
                    // The code and displayName come from the sign itself; an empty nomPatho just
                    // drops the displayName attribute, because creerCodeElementRet skips empty
                    // strings.
                    creerCodeElement(document, observation, signe.codePatho, signe.nomPatho, "2.16.840.1.113883.6.1", "LOINC", "code");

                    XmlElement text2 = document.CreateElement("text", hl7Uri);
                    XmlElement reference = document.CreateElement("reference", hl7Uri);
                    att = document.CreateAttribute("value");
                    // Maps each accepted code to the ID set on its narrative content above. These
                    // strings must stay in step with the atCont values, or the reference points at
                    // no element in the table.
                    switch (signe.codePatho)
                    {
                        case "29463-7":
                            att.Value = "#poids";
                            break;
                        case "8302-2":
                            att.Value = "#taille";
                            break;
                        case "8287-5":
                            att.Value = "#crane";
                            break;
                        case "39156-5":
                            att.Value = "#imc";
                            break;
                        default:
                            att.Value = "#unknown";
                            break;
                    }
                    indexReferenceText++;
                    reference.Attributes.Append(att);
                    text2.AppendChild(reference);
                    observation.AppendChild(text2);

                    XmlElement statusCode3 = document.CreateElement("statusCode", hl7Uri);
                    att = document.CreateAttribute("code");
                    att.Value = "completed";
                    statusCode3.Attributes.Append(att);
                    observation.AppendChild(statusCode3);

                    // creerEffectiveTime is passed two empty strings and false; what it writes for
                    // those arguments is decided inside that helper.
                    XmlElement effectiveTime = creerEffectiveTime(document, "", "", false);
                    observation.AppendChild(effectiveTime);

                    XmlElement value = document.CreateElement("value", hl7Uri);
                    // The attribute is created with the XML Schema instance namespace URI so the
                    // serializer declares the xsi prefix. PQ is the HL7 physical-quantity data
                    // type.
                    att = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    att.Value = "PQ";
                    value.Attributes.Append(att);
                    att = document.CreateAttribute("value");
                    // etat is copied as given apart from the comma-to-dot change, e.g. "1,75"
                    // becomes "1.75".
                    att.Value = signe.etat.Replace(",", ".");
                    value.Attributes.Append(att);
                    observation.AppendChild(value);
                    component.AppendChild(observation);
                    organizer.AppendChild(component);
                }
            }
            entry5.AppendChild(organizer);
            section12.AppendChild(entry5);
            component3.AppendChild(section12);
            // component3 is the only node appended to elt; everything built above is reachable
            // only through it.
            elt.AppendChild(component3);
        }

        /// <summary>
        /// Builds a complete vaccination note as a new XmlDocument. _butCDA is set to pourVaccin
        /// before creerDocumentCommun runs, because it is a shared instance field that builders
        /// such as creerEntete branch on, and it stays set after this method returns. The header
        /// parts are added to document1 in sequence (participant, reference document, optional
        /// related document, componentOf) before the body component. The single vaccination record
        /// is wrapped in a one-element list to fit ajoutNoteDeVaccination.
        /// </summary>
        public XmlDocument creerDocumentNoteDeVaccination(CDAReader.clTraitementAuLongCours donneesVaccination, DateTime dateEnvoi, List<CDAReader.annuaireSante> destinataires = null)
        {
            XmlDocument document = new XmlDocument();
            _butCDA = butCDA.pourVaccin;
            XmlElement document1 = creerDocumentCommun(document, dateEnvoi, destinataires, false, null);

            creerParticipant(document, document1);           
            // codeProfession stays empty unless the authenticated user is a doctor whose
            // profession code is "10", in which case "DR" is passed on to creerReferenceDocument.
            string codeProfession = "";
            // signataire
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
            {               
                codeProfession = "DR";
            }
            creerReferenceDocument(document, document1, codeProfession);
            // A related-document element is added only when ancienneInstanceDocumentId is
            // non-empty; an empty string skips it.
            if (ancienneInstanceDocumentId.Length > 0)
            {
                creerRelatedDocument(document, document1);
            }
            creerComponentOf(document, document1);

            XmlElement component = document.CreateElement("component", hl7Uri);
            XmlElement structuredBody = document.CreateElement("structuredBody", hl7Uri);
            List<CDAReader.clTraitementAuLongCours> synthese = new List<CDAReader.clTraitementAuLongCours>();
            synthese.Add(donneesVaccination);
            ajoutNoteDeVaccination(document, structuredBody, synthese);
            component.AppendChild(structuredBody);
            document1.AppendChild(component);
            // The root element is appended last, after all its children are attached, so the
            // document has no root while it is being built.
            document.AppendChild(document1);

            return document;
        }


        /// <summary>
        /// Appends a td cell whose ID attribute is the given reference, so a text/reference of "#x"
        /// can point at the cell with ID x. align is written only for a non-empty alignement, and
        /// the cell text is value exactly as given.
        /// </summary>
        private void creerContentIdTd(XmlDocument document, XmlElement parentElt, string reference, string value, string alignement = "")
        {
            XmlAttribute att;
            XmlElement elt = document.CreateElement("td", hl7Uri);
            if (alignement.Length > 0)
            {
                att = document.CreateAttribute("align");
                att.Value = alignement;
                elt.Attributes.Append(att);
            }
            att = document.CreateAttribute("ID");
            att.Value = reference;
            elt.Attributes.Append(att);            
            elt.InnerText = value;
            parentElt.AppendChild(elt);            
        }

        /// <summary>
        /// Returns a detached element named nomElement. code, displayName and codeSystemName are
        /// each written only when non-empty, while codeSystem is always written, even if empty. For
        /// ("8716-3", "Signes vitaux", "2.16.840.1.113883.6.1", "LOINC") the element gets all four
        /// attributes; with a code of "" it gets no code attribute. A null string in any of the
        /// three checked arguments throws NullReferenceException on Length.
        /// </summary>
        private XmlElement creerCodeElementRet(XmlDocument document, string code, string displayName, string codeSystem, string codeSystemName, string nomElement = "code")
        {
            XmlElement element = document.CreateElement(nomElement, hl7Uri);
            XmlAttribute att;
            if (code.Length > 0)
            {
                att = document.CreateAttribute("code");
                att.Value = code;
                element.Attributes.Append(att);
            }
            if (displayName.Length > 0)
            {
                att = document.CreateAttribute("displayName");
                att.Value = displayName;
                element.Attributes.Append(att);
            }
            att = document.CreateAttribute("codeSystem");
            att.Value = codeSystem;
            element.Attributes.Append(att);
            if (codeSystemName.Length > 0)
            {
                att = document.CreateAttribute("codeSystemName");
                att.Value = codeSystemName;
                element.Attributes.Append(att);
            }
            return element;
        }


        /// <summary>
        /// Produces the same element as creerCodeElementRet and appends it straight to parentElt,
        /// with attributes in the order code, displayName, codeSystem, codeSystemName.
        /// </summary>
        private void creerCodeElement(XmlDocument document, XmlElement parentElt, string code, string displayName, string codeSystem, string codeSystemName, string nomElement="code")
        {
            XmlElement element = creerCodeElementRet(document, code, displayName, codeSystem, codeSystemName, nomElement);
            parentElt.AppendChild(element);            
        }

        /// <summary>
        /// Resolves code, displayName and codeSystem through BaseService.creerRoleDeTableEtCode
        /// from the named table file and code, then writes all three unconditionally from the
        /// returned Role. codeSystemName is added only when non-empty. creerEntete uses it for the
        /// document type code and for confidentialityCode "N".
        /// </summary>
        private void creerCodeElementRole(XmlDocument document, XmlElement parentElt, string nomElement, string table, string code, string codeSystemName)
        {
            Role role = BaseService.creerRoleDeTableEtCode(table, code);
            XmlElement element = document.CreateElement(nomElement, hl7Uri);
            XmlAttribute att;
            att = document.CreateAttribute("code");
            att.Value = role.code;
            element.Attributes.Append(att);
            att = document.CreateAttribute("displayName");
            att.Value = role.displayName;
            element.Attributes.Append(att);
            att = document.CreateAttribute("codeSystem");
            att.Value = role.codeSystem;
            element.Attributes.Append(att);
            if (codeSystemName.Length > 0)
            {
                att = document.CreateAttribute("codeSystemName");
                att.Value = codeSystemName;
                element.Attributes.Append(att);
            }
            parentElt.AppendChild(element);
          
        }


        /// <summary>
        /// Returns a templateId element that is not yet attached. Every caller appends it itself,
        /// which lets creerEntete add an extension attribute first.
        /// </summary>
        XmlElement creerTemplateIdElement(XmlDocument document, string rootId)
        {
            XmlElement templateID3 = document.CreateElement("templateId", hl7Uri);
            XmlAttribute aem = document.CreateAttribute("root");
            aem.Value = rootId;
            templateID3.Attributes.Append(aem);
            return templateID3;
        }

        /// <summary>
        /// Builds an id element with only a root attribute and returns it unattached, as
        /// creerTemplateIdElement does.
        /// </summary>
        XmlElement creerIdElement(XmlDocument document, string rootId)
        {
            XmlElement id9 = document.CreateElement("id", hl7Uri);
            XmlAttribute aem = document.CreateAttribute("root");
            aem.Value = rootId;
            id9.Attributes.Append(aem);
            return id9;
        }



        /// <summary>
        /// Writes the CDA header children onto eltDoc in a fixed order: realmCode, typeId,
        /// templateIds, id, code, title, effectiveTime, confidentialityCode, languageCode, setId
        /// and versionNumber. Appending order is output order, and the CDA schema expects this
        /// sequence. The method reads the shared fields _butCDA, codeTypeDocument, _typeDoc,
        /// documentOid, instanceDocumentId, titreDocument, temps_cda and numeroVersion, so these
        /// must be set before it runs.
        /// </summary>
        private void creerEntete(XmlDocument document, XmlElement eltDoc, bool pourMssante = false)
        {
            XmlAttribute att;

            XmlElement realmCode = document.CreateElement("realmCode", hl7Uri);
            att = document.CreateAttribute("code");
            att.Value = "FR";
            realmCode.Attributes.Append(att);
            eltDoc.AppendChild(realmCode);

            XmlElement typeId = document.CreateElement("typeId", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = "2.16.840.1.113883.1.3";
            typeId.Attributes.Append(att);
            att = document.CreateAttribute("extension");
            att.Value = "POCD_HD000040";
            typeId.Attributes.Append(att);
            eltDoc.AppendChild(typeId);

            XmlElement templateId = document.CreateElement("templateId", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = "2.16.840.1.113883.2.8.2.1";
            templateId.Attributes.Append(att);
            att = document.CreateAttribute("assigningAuthorityName");
            att.Value = "HL7 France";
            templateId.Attributes.Append(att);
            eltDoc.AppendChild(templateId);


          
            // For pourMDE this extra templateId comes before the fixed templateId below. The MDE
            // branch further down still runs only if no codeTypeDocument case matches first.
            if (_butCDA == butCDA.pourMDE)
            {
                XmlElement templateId2 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.1.1");
                eltDoc.AppendChild(templateId2);
            }


            templateId = document.CreateElement("templateId", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = "1.2.250.1.213.1.1.1.1";
            templateId.Attributes.Append(att);
            att = document.CreateAttribute("assigningAuthorityName");
            att.Value = "Cadre InteropASIP";
            templateId.Attributes.Append(att);
            eltDoc.AppendChild(templateId);

            // Only one branch of this chain runs, and the codeTypeDocument tests come first. A
            // document whose codeTypeDocument is "SYNTH" gets the SYNTH template even when _butCDA
            // is pourCSE or pourMDE. The default branch runs only when no type code matches and
            // _butCDA is neither pourCSE nor pourMDE.
            if (codeTypeDocument == "SYNTH")
            {
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.2.250.1.213.1.1.1.13";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
            }
            else if (codeTypeDocument == "60591-5")
            {
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "2.16.840.1.113883.10.22.1.1";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.2.250.1.213.1.1.1.51";
                templateId.Attributes.Append(att);
                att = document.CreateAttribute("extension");
                att.Value = "2024.01";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
            }
            else if (codeTypeDocument == "87273-9")
            {

                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.3.6.1.4.1.19376.1.5.3.1.1.18.1.2";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.2.250.1.213.1.1.1.46";
                templateId.Attributes.Append(att);
                att = document.CreateAttribute("extension");
                att.Value = "2023.01";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
            }
            else if (codeTypeDocument == "96173-0")
            {
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.2.250.1.213.1.1.1.59";
                templateId.Attributes.Append(att);
                att = document.CreateAttribute("extension");
                att.Value = "2024.01";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);
            }
            else if (_butCDA == butCDA.pourCSE) 
            {



                XmlElement empID2 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.1.5");
                eltDoc.AppendChild(empID2);
                XmlElement empID3;
                // A _typeDoc of "CS9" selects the .5.2 template; any other value, including an
                // empty one, selects .5.3. Both get the same extension.
                if (_typeDoc == "CS9")
                {

                    empID3 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.1.5.2");
                }
                else
                {
                    empID3 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.1.5.3");
                }
                att = document.CreateAttribute("extension");               
                att.Value = "2025.01";  
                empID3.Attributes.Append(att);
                eltDoc.AppendChild(empID3);
            }
            else if (_butCDA == butCDA.pourMDE)
            { 
                XmlElement empID4 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.1.5");
                eltDoc.AppendChild(empID4);
                XmlElement empID5 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.1.5.4");
                att = document.CreateAttribute("extension");
                att.Value = "2023.01";
                empID5.Attributes.Append(att);
                eltDoc.AppendChild(empID5);
            }
            // creation par défaut
            else
            {
                templateId = document.CreateElement("templateId", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = "1.3.6.1.4.1.19376.1.2.20";
                templateId.Attributes.Append(att);
                att = document.CreateAttribute("assigningAuthorityName");
                att.Value = "IHE XDS-SD";
                templateId.Attributes.Append(att);
                eltDoc.AppendChild(templateId);

            }

            
            // There are two id layouts. With pourMssante everything goes into root; otherwise the
            // instance part moves to extension. With documentOid "7" and instanceDocumentId "42",
            // root ends in ".7.42.1" in the first case. In the second case root ends in ".7" and
            // extension is "42.1".
            if (pourMssante)
            {
                XmlElement id1 = document.CreateElement("id", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = BaseService.lps_oid + "." + documentOid + "." + instanceDocumentId + ".1";
                id1.Attributes.Append(att);
                eltDoc.AppendChild(id1);
            }
            else 
            {
                XmlElement id1 = document.CreateElement("id", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = BaseService.lps_oid + "." + documentOid;
                id1.Attributes.Append(att);
                att = document.CreateAttribute("extension");
                att.Value = instanceDocumentId + ".1";
                id1.Attributes.Append(att);
                eltDoc.AppendChild(id1);
            }


            // pourCSE always gets the fixed CERT_DECL code, whatever codeTypeDocument holds.
            // Otherwise a non-empty codeTypeDocument is resolved through the type-code table, and
            // an empty one leaves the header without a code element.
            if (_butCDA == butCDA.pourCSE)
            {
                creerCodeElement(document, eltDoc, "CERT_DECL", "Certificat, déclaration", "1.2.250.1.213.1.1.4.12", "", "code");
            }
            else if (codeTypeDocument.Length > 0)
            {
                creerCodeElementRole(document, eltDoc, "code", "JDV_J66-TypeCode-DMP.xml", codeTypeDocument, "LOINC");
            }

            XmlElement title1 = document.CreateElement("title", hl7Uri);
            title1.InnerText = titreDocument;
            eltDoc.AppendChild(title1);

            XmlElement effectiveTime1 = document.CreateElement("effectiveTime", hl7Uri);
            att = document.CreateAttribute("value");
            att.Value = temps_cda;
            effectiveTime1.Attributes.Append(att);
            eltDoc.AppendChild(effectiveTime1);
            // The confidentiality code is always "N", looked up in its table for displayName and
            // codeSystem. The empty codeSystemName omits that attribute.
            creerCodeElementRole(document, eltDoc, "confidentialityCode", "JDV_J58-ConfidentialityCode-DMP.xml", "N", "");
            XmlElement languageCode = document.CreateElement("languageCode", hl7Uri);
            att = document.CreateAttribute("code");
            att.Value = "fr-FR";
            languageCode.Attributes.Append(att);
            eltDoc.AppendChild(languageCode);

            // The setId root depends only on lps_oid and documentOid, not on instanceDocumentId.
            // It equals the id root of the non-pourMssante layout.
            XmlElement setId = document.CreateElement("setId", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = BaseService.lps_oid + "." + documentOid;
            setId.Attributes.Append(att);
            eltDoc.AppendChild(setId);

            // versionNumber is omitted when numeroVersion is zero or negative.
            if (numeroVersion > 0)
            {
                XmlElement versionNumber = document.CreateElement("versionNumber", hl7Uri);
                att = document.CreateAttribute("value");
                att.Value = numeroVersion.ToString();
                versionNumber.Attributes.Append(att);
                eltDoc.AppendChild(versionNumber);
            }

        }

        /// <summary>
        /// Appends the address to eltPatientRole first and the person element, named by
        /// typePersonne, after it, so addr precedes the person inside the role element. The person
        /// holds name, gender code, birth time and an optional birthplace. typePersonne is also
        /// passed to creerAdresse, where "relatedPerson" adds use="H".
        /// </summary>
        private void creerPersonneDansEntity(XmlDocument document, XmlElement eltPatientRole, CDAReader.clUnePersonne personne, string typePersonne)
        {
            creerAdresse(document, eltPatientRole, personne.adresse, typePersonne);

            XmlElement eltPatient = document.CreateElement(typePersonne, hl7Uri);
            XmlAttribute att;

            XmlElement name1 = document.CreateElement("name", hl7Uri);
            XmlElement given1 = document.CreateElement("given", hl7Uri);
            given1.InnerText = personne.prenom;
            name1.AppendChild(given1);
            // The first name is written twice from personne.prenom: once plain and once with
            // qualifier BR.
            XmlElement given2 = document.CreateElement("given", hl7Uri);
            att = document.CreateAttribute("qualifier");
            att.Value = "BR";
            given2.Attributes.Append(att);
            given2.InnerText = personne.prenom;
            name1.AppendChild(given2);
            // The family name falls back to nomUtilise when nom is null or has length zero.
            string nomcomplet = personne.nom;
            if (nomcomplet == null)
                nomcomplet = personne.nomUtilise;
            else if (nomcomplet.Length == 0)
                nomcomplet = personne.nomUtilise;

            XmlElement family = document.CreateElement("family", hl7Uri);
            att = document.CreateAttribute("qualifier");
            att.Value = "BR";
            family.Attributes.Append(att);
            family.InnerText = nomcomplet;
            name1.AppendChild(family);
            eltPatient.AppendChild(name1);
            XmlElement administrativeGenderCode = document.CreateElement("administrativeGenderCode", hl7Uri);
            att = document.CreateAttribute("code");
            // sexe and dateNaissanceStr are copied as given; no format check is made here.
            att.Value = personne.sexe;
            administrativeGenderCode.Attributes.Append(att);
            att = document.CreateAttribute("codeSystem");
            att.Value = "2.16.840.1.113883.5.1";
            administrativeGenderCode.Attributes.Append(att);
            eltPatient.AppendChild(administrativeGenderCode);
            XmlElement birthTime = document.CreateElement("birthTime", hl7Uri);
            att = document.CreateAttribute("value");
            att.Value = personne.dateNaissanceStr;
            birthTime.Attributes.Append(att);
            eltPatient.AppendChild(birthTime);

            //adresse de naissance
            if (personne.adresseNaissance != null)
            {
                // birthplace is emitted only for a non-null adresseNaissance. creerAdresse gets no
                // typePersonne here, so the birth address never carries use="H".
                XmlElement birthplace1 = document.CreateElement("birthplace", hl7Uri);
                XmlElement place = document.CreateElement("place", hl7Uri);
                creerAdresse(document, place, personne.adresseNaissance);
                birthplace1.AppendChild(place);
                eltPatient.AppendChild(birthplace1);
            }

            eltPatientRole.AppendChild(eltPatient);
        }

        // 2024 : Si aucune adresse necessaire on retourne une adresse avec le nullFlavor defini à NASK
        private void creerAdresse(XmlDocument document, XmlElement placeElt, CDAReader.adresseStruct adresse, string typePersonne = "")
        {
            XmlAttribute att;
            // Exactly one addr element is appended to placeElt on every path. The use attribute
            // for "relatedPerson" is set before the null check, so it appears even when only the
            // nullFlavor follows.
            XmlElement addr = document.CreateElement("addr", hl7Uri);
            if (typePersonne == "relatedPerson")
            {
                att = document.CreateAttribute("use");
                att.Value = "H";
                addr.Attributes.Append(att);
            }
            if (adresse == null)
            {
                //signifie pas d'adresse connue
                att = document.CreateAttribute("nullFlavor");
                att.Value = "NASK";
                addr.Attributes.Append(att);

            }
            else
            {

                // Each part is emitted only when non-empty, in the fixed order houseNumber,
                // streetName, postalCode, city, county, country. A null field throws
                // NullReferenceException on Length. An adresse whose fields are all empty yields a
                // bare addr with no children and no nullFlavor.
                if (adresse.numeroRue.Length > 0)
                {
                    XmlElement housenumber = document.CreateElement("houseNumber", hl7Uri);
                    housenumber.InnerText = adresse.numeroRue;
                    addr.AppendChild(housenumber);
                }
                if (adresse.rue.Length > 0)
                {
                    XmlElement rue = document.CreateElement("streetName", hl7Uri);
                    rue.InnerText = adresse.rue;
                    addr.AppendChild(rue);
                }
                if (adresse.cp.Length > 0)
                {
                    XmlElement postalCode = document.CreateElement("postalCode", hl7Uri);
                    postalCode.InnerText = adresse.cp;
                    addr.AppendChild(postalCode);
                }
                if (adresse.ville.Length > 0)
                {
                    XmlElement city = document.CreateElement("city", hl7Uri);
                    city.InnerText = adresse.ville;
                    addr.AppendChild(city);
                }
                if (adresse.lieuInsee.Length > 0)
                {
                    XmlElement county = document.CreateElement("county", hl7Uri);
                    county.InnerText = adresse.lieuInsee;
                    addr.AppendChild(county);
                }
                if (adresse.pays.Length > 0)
                {
                    XmlElement country = document.CreateElement("country", hl7Uri);
                    country.InnerText = adresse.pays;
                    addr.AppendChild(country);
                }

            }

            placeElt.AppendChild(addr);
        }


    }
}
