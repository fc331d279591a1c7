/*
 * Builds the CDA body sections for pathologies, antecedents, allergies, lifestyle, professional
 * and family risk factors, and points of vigilance, as elements in the hl7Uri namespace appended
 * under a caller-supplied body element. Each builder creates a component holding a section with
 * fixed template ids, a section id, a LOINC-labelled code and a title, then adds a narrative text
 * block and, for lifestyle and family history, structured entries.
 * ajouterPathologiesEnCoursEtFacteursDeRisque nests two of these sections inside its own and
 * passes them a shared narrative element that it keeps only if something was written into it. The
 * structured lifestyle builder keeps narrative ids and entry references in step through the shared
 * indexReferenceText counter.
 */
using static DMPLibrary.Tools.CDAReader;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService
    {
        /// <summary>
        /// Appends a component/section for current pathologies, medical and surgical antecedents
        /// and allergies under bodyElt, delegating each list to its own builder. Each builder
        /// receives both the new section and textEltPrincipal, so content can land in either place.
        /// The section is always appended, even when all four lists are empty.
        /// </summary>
        private void ajouterPathologiesEnCoursAtcdAll(XmlDocument document, XmlElement bodyElt, clPathologies synthese, XmlElement textEltPrincipal)
        {
            XmlElement component2Elt = document.CreateElement("component", hl7Uri);
            XmlElement secteurAnalyseElt = document.CreateElement("section", hl7Uri);
            // l'identifiant de template
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.30");
            secteurAnalyseElt.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = creerIdElement(document, "00B7A76C-094F-41FF-A358-773B36572D23");
            secteurAnalyseElt.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, secteurAnalyseElt, "34117-2", "Historique et physique", "2.16.840.1.113883.6.1", "", "code");
            // le titre du document
            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Pathologies en cours, antécédents et allergies";
            secteurAnalyseElt.AppendChild(titleElt);
            // Child count after the template id, id, code and title. It is compared below to find
            // out whether the four builders added anything to this section.
            int nbEnfantsAvant = secteurAnalyseElt.ChildNodes.Count;

            // When every list is empty the builders are skipped. When at least one list has items,
            // all four are called, so each builder must itself handle an empty list.
            if (synthese.pathologies.Count != 0 || synthese.antecedantsMedicaux.Count != 0 ||
                 synthese.antecedantsChirurgicaux.Count != 0 || synthese.allergies.Count != 0)
            {
                ajouterPathologiesEnCours(document, secteurAnalyseElt, synthese.pathologies, textEltPrincipal);
                ajouterAntecedentsMedicaux(document, secteurAnalyseElt, synthese.antecedantsMedicaux, textEltPrincipal);
                ajouterAntecedentsChirurgicaux(document, secteurAnalyseElt, synthese.antecedantsChirurgicaux, textEltPrincipal);
                ajouterAllergies(document, secteurAnalyseElt, synthese.allergies, textEltPrincipal);
            }
            // If nothing was added to the section, whether because all lists were empty or because
            // the builders wrote only into textEltPrincipal, an empty text element is appended so
            // the section still carries a text child.
            if (secteurAnalyseElt.ChildNodes.Count == nbEnfantsAvant)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                secteurAnalyseElt.AppendChild(textElt);
            }
            // The section goes into the component only after it is complete. The component is then
            // appended last, so it follows any earlier children of bodyElt.
            component2Elt.AppendChild(secteurAnalyseElt);
            bodyElt.AppendChild(component2Elt);
        }

        /// <summary>
        /// Checks loosely whether a string looks numeric, by character set only, not by parsing.
        /// Digits, '-', '.' and ',' are accepted in any order and any count. For example "12,5"
        /// gives true, "--" gives true and "12 kg" gives false because of the space and letters.
        /// Null or empty input gives false.
        /// </summary>
        public static bool IsNumeric(string str)
        {
            if (string.IsNullOrEmpty(str))
                return false;

            foreach (char c in str)
            {
                // char.IsDigit accepts any Unicode decimal digit, not only ASCII 0-9. One
                // character outside the allowed set ends the scan with false.
                if (!char.IsDigit(c) && c != '-' && c != '.' && c != ',')
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Builds the structured lifestyle section. A narrative table has one row per item, with
        /// the label and the result, and each result cell carries an ID "mdvN". One observation
        /// entry per item points back to that ID through a "#mdvN" reference. Both loops walk
        /// facteursModeDeVie in the same order and reset indexReferenceText to 0, so the Nth entry
        /// references the Nth row. An empty list produces no section at all.
        /// </summary>
        private void ajouterModeDeVieStructures(XmlDocument document, XmlElement bodyElt, List<clModeDeVie> facteursModeDeVie)
        {
            {
                // An empty list returns before anything is created, so bodyElt is left untouched.
                if (facteursModeDeVie.Count == 0)
                {
                    return;
                }
                XmlElement component3Elt = document.CreateElement("component", hl7Uri);
                XmlElement modeDeVieEltSection = document.CreateElement("section", hl7Uri);
                // l'identifiant de template
                XmlElement templateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.15");
                modeDeVieEltSection.AppendChild(templateIdElt);
                // l'identifiant de template 2
                templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.16");
                modeDeVieEltSection.AppendChild(templateIdElt);
                // l'identifiant de template 3
                templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.16.1");
                modeDeVieEltSection.AppendChild(templateIdElt);

                templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.141");
                modeDeVieEltSection.AppendChild(templateIdElt);

                // l'identifiant de partie du document
                XmlElement idElt = document.CreateElement("id", hl7Uri);
                // The id root is a fixed value, the same one ajouterModeDeVie uses for its
                // section.
                XmlAttribute rootAttr = document.CreateAttribute("root");
                rootAttr.Value = "D99F46A4-C196-44CC-9F77-CB034DF6D1AF";
                idElt.Attributes.Append(rootAttr);
                modeDeVieEltSection.AppendChild(idElt);
                // le code de type d'élément
                creerCodeElement(document, modeDeVieEltSection, "29762-2", "Habitus, Mode de vie", "2.16.840.1.113883.6.1",
                    "LOINC", "code");
                // le titre du document
                XmlElement modeDeViTitleElt = document.CreateElement("title", hl7Uri);
                modeDeViTitleElt.InnerText = "Mode de vie";
                modeDeVieEltSection.AppendChild(modeDeViTitleElt);

                // la partie texte
                XmlElement modeDeVieTextElt = document.CreateElement("text", hl7Uri);
                // Narrative part: text > table > tbody, with one tr per lifestyle item. Each row
                // has a td with the information label and a td whose content element holds the
                // result.
                XmlElement modeDeVieTableElt = document.CreateElement("table", hl7Uri);
                XmlElement modeDeVieTBodyElt = document.CreateElement("tbody", hl7Uri);
                // indexReferenceText is a shared member, not a local. It is reset here so the ids
                // start at mdv0 for this section regardless of earlier use.
                indexReferenceText = 0;
                foreach (clModeDeVie modeDeVie in facteursModeDeVie)
                {
                    XmlElement modeDeVieTrElt = document.CreateElement("tr", hl7Uri);
                    XmlElement modeDeVieTdElt = document.CreateElement("td", hl7Uri);

                    modeDeVieTdElt.InnerText = modeDeVie.information;

                    modeDeVieTrElt.AppendChild(modeDeVieTdElt);

                    modeDeVieTdElt = document.CreateElement("td", hl7Uri);

                    XmlElement modeDeVieContentElt = document.CreateElement("content", hl7Uri);
                    // The ID attribute is built from the counter. The first item gets "mdv0", the
                    // second "mdv1", and so on. The structured entries below rebuild the same
                    // strings with a leading '#'.
                    rootAttr = document.CreateAttribute("ID");

                    rootAttr.Value = "mdv" + indexReferenceText.ToString();
                    modeDeVieContentElt.Attributes.Append(rootAttr);
                    modeDeVieContentElt.InnerText = modeDeVie.resultat;

                    modeDeVieTdElt.AppendChild(modeDeVieContentElt);
                    modeDeVieTrElt.AppendChild(modeDeVieTdElt);

                    modeDeVieTBodyElt.AppendChild(modeDeVieTrElt);
                    indexReferenceText++;
                }
                // The table is attached to the section before any entry, so the text block
                // precedes the entries in document order.
                modeDeVieTableElt.AppendChild(modeDeVieTBodyElt);
                modeDeVieTextElt.AppendChild(modeDeVieTableElt);
                modeDeVieEltSection.AppendChild(modeDeVieTextElt);

                // la partie structurée
                indexReferenceText = 0;
                // Reset again so the entry references restart at #mdv0 and match the IDs assigned
                // in the narrative loop. Without this reset the references would continue from the
                // previous count and point at no content.
                foreach (clModeDeVie modeDeVie in facteursModeDeVie)
                {
                    XmlElement modeDeVieEntryElt = document.CreateElement("entry", hl7Uri);
                    XmlElement modeDeVieObsElt = document.CreateElement("observation", hl7Uri);

                    rootAttr = document.CreateAttribute("classCode");
                    rootAttr.Value = "OBS";
                    modeDeVieObsElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("moodCode");
                    rootAttr.Value = "EVN";
                    modeDeVieObsElt.Attributes.Append(rootAttr);

                    // Each observation carries four fixed template ids in this order, followed by
                    // its id, code, text, statusCode, effectiveTime and value.
                    templateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.33");
                    modeDeVieObsElt.AppendChild(templateIdElt);

                    templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
                    modeDeVieObsElt.AppendChild(templateIdElt);

                    templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13.4");
                    modeDeVieObsElt.AppendChild(templateIdElt);

                    templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.52");
                    modeDeVieObsElt.AppendChild(templateIdElt);

                    idElt = document.CreateElement("id", hl7Uri);
                    rootAttr = document.CreateAttribute("root");
                    // A fresh GUID, upper-cased, per observation. Entry ids therefore differ
                    // between two generations of the same data, unlike the fixed section id.
                    rootAttr.Value = Guid.NewGuid().ToString().ToUpper();
                    idElt.Attributes.Append(rootAttr);
                    modeDeVieObsElt.AppendChild(idElt);

                    // Every observation shares the same code, 11345-6, labelled "Autre élément
                    // social". The item itself is identified by the qualifier below, built from
                    // codeInformation and information in the code system labelled TA_ASIP.
                    XmlElement codeElt = document.CreateElement("code", hl7Uri);
                    rootAttr = document.CreateAttribute("code");
                    rootAttr.Value = "11345-6";
                    codeElt.Attributes.Append(rootAttr);
                    rootAttr = document.CreateAttribute("displayName");
                    rootAttr.Value = "Autre élément social";
                    codeElt.Attributes.Append(rootAttr);
                    rootAttr = document.CreateAttribute("codeSystem");
                    rootAttr.Value = "2.16.840.1.113883.6.1";
                    codeElt.Attributes.Append(rootAttr);
                    rootAttr = document.CreateAttribute("codeSystemName");
                    rootAttr.Value = "LOINC";
                    codeElt.Attributes.Append(rootAttr);
                    XmlElement qualifierElt = document.CreateElement("qualifier", hl7Uri);
                    creerCodeElement(document, qualifierElt, modeDeVie.codeInformation, modeDeVie.information, "1.2.250.1.213.1.1.4.322", "TA_ASIP", "value");
                    codeElt.AppendChild(qualifierElt);

                    modeDeVieObsElt.AppendChild(codeElt);

                    // The observation's text only references the narrative content by "#mdvN"
                    // rather than repeating the result text.
                    modeDeVieTextElt = document.CreateElement("text", hl7Uri);
                    XmlElement referenceElt = document.CreateElement("reference", hl7Uri);
                    rootAttr = document.CreateAttribute("value");
                    rootAttr.Value = "#mdv" + indexReferenceText.ToString();
                    referenceElt.Attributes.Append(rootAttr);

                    modeDeVieTextElt.AppendChild(referenceElt);
                    modeDeVieObsElt.AppendChild(modeDeVieTextElt);

                    XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    rootAttr = document.CreateAttribute("code");
                    rootAttr.Value = "completed";
                    statusCodeElt.Attributes.Append(rootAttr);
                    modeDeVieObsElt.AppendChild(statusCodeElt);

                    // effectiveTime is always emitted with nullFlavor NA. No date is taken from
                    // the item.
                    XmlElement effectiveTimeElt = document.CreateElement("effectiveTime", hl7Uri);
                    rootAttr = document.CreateAttribute("nullFlavor");
                    rootAttr.Value = "NA";
                    effectiveTimeElt.Attributes.Append(rootAttr);
                    modeDeVieObsElt.AppendChild(effectiveTimeElt);

                    // With no coded result, the result string is typed by inspection. With a coded
                    // result, it becomes a CD value (else branch). resultat is read through
                    // .Length here, so it must be non-null on this path or a
                    // NullReferenceException is thrown.
                    if (modeDeVie.codeResultat == null)
                    {
                        XmlElement valueElt = document.CreateElement("value", hl7Uri);
                        if (modeDeVie.resultat.Length > 0)
                        {
                            // The two codes PAT-059 and PAT-060 force a physical quantity with
                            // unit "wk", checked before any numeric test. For these codes the
                            // value is written as PQ even if resultat is not numeric.
                            if (modeDeVie.codeInformation == "PAT-059" || modeDeVie.codeInformation == "PAT-060")
                            {
                                rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                                rootAttr.Value = "PQ";
                                valueElt.Attributes.Append(rootAttr);
                                rootAttr = document.CreateAttribute("unit");
                                rootAttr.Value = "wk";
                                valueElt.Attributes.Append(rootAttr);
                            }
                            else if (IsNumeric(modeDeVie.resultat))
                            {
                                // Typed INT whenever IsNumeric accepts the text. Since IsNumeric
                                // allows '.', ',' and '-', a result such as "1,5" is also written
                                // as INT.
                                rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                                rootAttr.Value = "INT";
                                valueElt.Attributes.Append(rootAttr);
                            }
                            else
                            {
                                // Any other non-empty result, for example a yes/no answer, is
                                // typed BL and its text is copied unchanged into the value
                                // attribute.
                                rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                                rootAttr.Value = "BL";
                                valueElt.Attributes.Append(rootAttr);
                            }
                            // The raw result string becomes the value attribute for the PQ, INT
                            // and BL cases alike.
                            rootAttr = document.CreateAttribute("value");
                            rootAttr.Value = modeDeVie.resultat;
                            valueElt.Attributes.Append(rootAttr);
                        }
                        else
                        {
                            // An empty result yields a CD value with nullFlavor UNK and no value
                            // attribute.
                            rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                            rootAttr.Value = "CD";
                            valueElt.Attributes.Append(rootAttr);

                            rootAttr = document.CreateAttribute("nullFlavor");
                            rootAttr.Value = "UNK";
                            valueElt.Attributes.Append(rootAttr);
                        }
                        modeDeVieObsElt.AppendChild(valueElt);
                    }
                    else
                    {
                        // ORG-099 takes its coded result from the code system labelled PCS-INSEE.
                        // Every other code uses the one labelled TA_ASIP.
                        if (modeDeVie.codeInformation == "ORG-099")
                        {
                            codeElt = creerCodeElementRet(document, modeDeVie.codeResultat, modeDeVie.resultat, "1.2.250.1.213.2.13", "PCS-INSEE", "value");
                        }
                        else
                        {
                            codeElt = creerCodeElementRet(document, modeDeVie.codeResultat, modeDeVie.resultat, "1.2.250.1.213.1.1.4.322", "TA_ASIP", "value");
                        }
                        // codeElt is reassigned to the returned value element. The observation's
                        // code element was already appended above, so it is not affected. xsi:type
                        // CD is added after creation.
                        rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                        rootAttr.Value = "CD";
                        codeElt.Attributes.Append(rootAttr);

                        modeDeVieObsElt.AppendChild(codeElt);
                    }
                    // A referenced person adds a subject element after the value, with typeCode
                    // SBJ, two template ids and a relatedSubject of class PRS.
                    if (modeDeVie.personneReferencee != null)
                    {
                        XmlElement subjectElt = document.CreateElement("subject", hl7Uri);
                        rootAttr = document.CreateAttribute("typeCode");
                        rootAttr.Value = "SBJ";
                        subjectElt.Attributes.Append(rootAttr);
                        templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.15.2");
                        subjectElt.AppendChild(templateIdElt);
                        templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.60");
                        subjectElt.AppendChild(templateIdElt);
                        XmlElement relatedSubjectElt = document.CreateElement("relatedSubject", hl7Uri);
                        rootAttr = document.CreateAttribute("classCode");
                        rootAttr.Value = "PRS";
                        relatedSubjectElt.Attributes.Append(rootAttr);
                        // The display label is set only for MTH ("Mère") and FTH ("Père"). Any
                        // other codeSpecialite is still emitted as the code, with an empty display
                        // name.
                        string libelle = "";
                        if (modeDeVie.personneReferencee.codeSpecialite == "MTH")
                        {
                            libelle = "Mère";
                        }
                        else if (modeDeVie.personneReferencee.codeSpecialite == "FTH")
                        {
                            libelle = "Père";
                        }
                        creerCodeElement(document, relatedSubjectElt, modeDeVie.personneReferencee.codeSpecialite, libelle, "2.16.840.1.113883.5.111", "", "code");
                        subjectElt.AppendChild(relatedSubjectElt);
                        modeDeVieObsElt.AppendChild(subjectElt);
                    }

                    modeDeVieEntryElt.AppendChild(modeDeVieObsElt);
                    modeDeVieEltSection.AppendChild(modeDeVieEntryElt);

                    // Advanced once per entry, in the same place in the iteration as in the
                    // narrative loop, so entry N references mdvN.
                    indexReferenceText++;
                }
                component3Elt.AppendChild(modeDeVieEltSection);
                bodyElt.AppendChild(component3Elt);
            }
        }

        /// <summary>
        /// Unstructured lifestyle variant: the same fixed section id and LOINC code 29762-2 as
        /// ajouterModeDeVieStructures, but only two template ids, a different display name, and a
        /// narrative list of plain strings with no entries. An empty list adds nothing to bodyElt.
        /// </summary>
        private void ajouterModeDeVie(XmlDocument document, XmlElement bodyElt, List<string> facteursModeDeVie)
        {
            if (facteursModeDeVie.Count == 0)
            {
                return;
            }
            XmlElement component3Elt = document.CreateElement("component", hl7Uri);
            XmlElement modeDeVieEltSection = document.CreateElement("section", hl7Uri);
            // l'identifiant de template
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.16");
            modeDeVieEltSection.AppendChild(templateIdElt);
            // l'identifiant de template 2
            templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.16.1");
            modeDeVieEltSection.AppendChild(templateIdElt);

            // l'identifiant de partie du document
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute rootAttr = document.CreateAttribute("root");
            rootAttr.Value = "D99F46A4-C196-44CC-9F77-CB034DF6D1AF";
            idElt.Attributes.Append(rootAttr);
            modeDeVieEltSection.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, modeDeVieEltSection, "29762-2", "Historique social", "2.16.840.1.113883.6.1",
                "LOINC", "code");
            // le titre du document
            XmlElement modeDeViTitleElt = document.CreateElement("title", hl7Uri);
            modeDeViTitleElt.InnerText = "Mode de vie";
            modeDeVieEltSection.AppendChild(modeDeViTitleElt);
            // la partie texte
            XmlElement modeDeVieTextElt = document.CreateElement("text", hl7Uri);
            XmlElement modeDeVieListElt = document.CreateElement("list", hl7Uri);
            // One list item per string, in input order. InnerText stores the string as text, so
            // markup characters in it are escaped rather than parsed.
            foreach (string modeDeVie in facteursModeDeVie)
            {
                XmlElement modeDeVieItemElt = document.CreateElement("item", hl7Uri);
                modeDeVieItemElt.InnerText = modeDeVie;
                modeDeVieListElt.AppendChild(modeDeVieItemElt);
            }
            modeDeVieTextElt.AppendChild(modeDeVieListElt);
            modeDeVieEltSection.AppendChild(modeDeVieTextElt);
            component3Elt.AppendChild(modeDeVieEltSection);
            bodyElt.AppendChild(component3Elt);
        }

        /// <summary>
        /// Professional risk factors section: fixed template id, id and LOINC code 10161-8, with
        /// one paragraph per string in the text block and no structured entries. An empty list
        /// returns without appending anything.
        /// </summary>
        private void ajouterFacteursPro(XmlDocument document, XmlElement bodyElt, List<string> facteursPro)
        {
            if (facteursPro.Count == 0)
            {
                return;
            }
            XmlElement component4Elt = document.CreateElement("component", hl7Uri);
            XmlElement facteursProEltSection = document.CreateElement("section", hl7Uri);
            // l'identifiant des templates
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.1.5.3.1");
            facteursProEltSection.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute rootAttr = document.CreateAttribute("root");
            rootAttr.Value = "BC6A2067-884F-4D55-8B27-E8C2BE276F29";
            idElt.Attributes.Append(rootAttr);
            facteursProEltSection.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, facteursProEltSection, "10161-8", "Facteurs de risques professionnels", "2.16.840.1.113883.6.1",
                "LOINC", "code");
            // le titre du document
            XmlElement facteursProTitleElt = document.CreateElement("title", hl7Uri);
            facteursProTitleElt.InnerText = "Facteurs de risques professionnels";
            facteursProEltSection.AppendChild(facteursProTitleElt);
            // la partie texte
            XmlElement facteursProTextElt = document.CreateElement("text", hl7Uri);
            // The text block holds only paragraph children, one per factor, in list order.
            foreach (string facteurPro in facteursPro)
            {
                XmlElement facteurProParaElt = document.CreateElement("paragraph", hl7Uri);
                facteurProParaElt.InnerText = facteurPro;
                facteursProTextElt.AppendChild(facteurProParaElt);
            }
            facteursProEltSection.AppendChild(facteursProTextElt);
            component4Elt.AppendChild(facteursProEltSection);
            bodyElt.AppendChild(component4Elt);
        }

        /// <summary>
        /// Family history section. The narrative text has one paragraph per pathology name.
        /// Structured entries, one organizer holding one observation per antecedent, are added only
        /// when every antecedent has a non-empty codePatho. An empty list returns early and leaves
        /// bodyElt unchanged.
        /// </summary>
        private void ajouterAntecedentsFamiliaux(XmlDocument document, XmlElement bodyElt, List<clUnePathologie> antecedents)
        {
            if (antecedents.Count == 0)
            {
                return;
            }
            XmlElement component4Elt = document.CreateElement("component", hl7Uri);
            XmlElement antfamEltSection = document.CreateElement("section", hl7Uri);
            // l'identifiant des templates
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.14");
            antfamEltSection.AppendChild(templateIdElt);
            // l'identifiant de template 3
            templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.15");
            antfamEltSection.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute rootAttr = document.CreateAttribute("root");
            rootAttr.Value = "B6B00F3F-40A0-419F-847F-FDA1E0908EC8";
            idElt.Attributes.Append(rootAttr);
            antfamEltSection.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, antfamEltSection, "10157-6", "Historique des pathologies familiales", "2.16.840.1.113883.6.1", "LOINC",
                "code");
            // le titre du document
            XmlElement facteursProTitleElt = document.CreateElement("title", hl7Uri);
            facteursProTitleElt.InnerText = "Antécédents familiaux";
            antfamEltSection.AppendChild(facteursProTitleElt);
            // la partie texte
            XmlElement antfamTextElt = document.CreateElement("text", hl7Uri);
            // All-or-nothing switch. A single antecedent with an empty codePatho turns it off, and
            // then no entries are written for any antecedent, even the coded ones. The narrative
            // paragraphs are written either way.
            bool codageCim10 = true;
            foreach (clUnePathologie antecedent in antecedents)
            {
                // codePatho is read through .Length, so a null code throws rather than switching
                // the coding off.
                if (antecedent.codePatho.Length == 0)
                {
                    codageCim10 = false;
                }
                XmlElement facteurProParaElt = document.CreateElement("paragraph", hl7Uri);
                facteurProParaElt.InnerText = antecedent.nomPatho;
                antfamTextElt.AppendChild(facteurProParaElt);
            }
            antfamEltSection.AppendChild(antfamTextElt);
            // Entries are appended after the text element, keeping text before entries in the
            // section.
            if (codageCim10)
            {
                foreach (clUnePathologie antecedent in antecedents)
                {
                    // la partie structurée
                    XmlElement entryElt = document.CreateElement("entry", hl7Uri);
                    XmlElement organizerElt = document.CreateElement("organizer", hl7Uri);

                    rootAttr = document.CreateAttribute("classCode");
                    rootAttr.Value = "CLUSTER";
                    organizerElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("moodCode");
                    rootAttr.Value = "EVN";
                    organizerElt.Attributes.Append(rootAttr);

                    templateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.23");
                    organizerElt.AppendChild(templateIdElt);

                    templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.15");
                    organizerElt.AppendChild(templateIdElt);

                    XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    rootAttr = document.CreateAttribute("code");
                    rootAttr.Value = "completed";
                    statusCodeElt.Attributes.Append(rootAttr);
                    organizerElt.AppendChild(statusCodeElt);

                    XmlElement componentElt = document.CreateElement("component", hl7Uri);
                    XmlElement observationElt = document.CreateElement("observation", hl7Uri);

                    rootAttr = document.CreateAttribute("classCode");
                    rootAttr.Value = "OBS";
                    observationElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("moodCode");
                    rootAttr.Value = "EVN";
                    observationElt.Attributes.Append(rootAttr);

                    templateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.22");
                    observationElt.AppendChild(templateIdElt);

                    templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13.3");
                    observationElt.AppendChild(templateIdElt);

                    // The observation code is fixed, G-1009 "Diagnostic", in the code system
                    // labelled SNOMED 3.5. The antecedent's own code goes into the value element
                    // below.
                    creerCodeElement(document, observationElt, "G-1009", "Diagnostic", "1.2.250.1.213.2.12", "SNOMED 3.5",
                        "code");

                    statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    rootAttr = document.CreateAttribute("code");
                    rootAttr.Value = "completed";
                    statusCodeElt.Attributes.Append(rootAttr);
                    observationElt.AppendChild(statusCodeElt);

                    // The pathology date is formatted as a four-digit year, two-digit month and
                    // two-digit day with no separators, and passed to creerEffectiveTime.
                    XmlElement effectiveTimeElt = creerEffectiveTime(document, antecedent.datePatho.ToString("yyyyMMdd"), "", true);

                    observationElt.AppendChild(effectiveTimeElt);

                    XmlElement valueElt = document.CreateElement("value", hl7Uri);
                    rootAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    rootAttr.Value = "CE";
                    valueElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("code");
                    // Leading zeros are stripped from the stored code, so "0123" becomes "123". A
                    // code made only of zeros becomes an empty string.
                    rootAttr.Value = antecedent.codePatho.TrimStart('0');
                    valueElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("displayName");
                    rootAttr.Value = antecedent.nomPatho;
                    valueElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("codeSystem");
                    rootAttr.Value = "2.16.840.1.113883.6.3";
                    valueElt.Attributes.Append(rootAttr);

                    rootAttr = document.CreateAttribute("codeSystemName");
                    rootAttr.Value = "CIM10";
                    valueElt.Attributes.Append(rootAttr);

                    observationElt.AppendChild(valueElt);

                    componentElt.AppendChild(observationElt);

                    organizerElt.AppendChild(componentElt);

                    entryElt.AppendChild(organizerElt);

                    antfamEltSection.AppendChild(entryElt);
                }
            }

            component4Elt.AppendChild(antfamEltSection);
            bodyElt.AppendChild(component4Elt);
        }

        /// <summary>
        /// Risk factor section. It is always appended. When the lifestyle, professional and family
        /// lists are all empty, the text is a single list item saying there is nothing to report.
        /// Otherwise each non-empty list becomes its own captioned table in that fixed order. No
        /// structured entries are written.
        /// </summary>
        private void ajouterFacteursDeRisque(XmlDocument document, XmlElement bodyElt, clPathologies synthese)
        {
            XmlElement component2Elt = document.CreateElement("component", hl7Uri);
            XmlElement secteurAnalyseElt = document.CreateElement("section", hl7Uri);
            // l'identifiant de template
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.31");
            secteurAnalyseElt.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = creerIdElement(document, "56BFF75D-EA45-43AB-A2D4-B9A67CDEF8C0");
            secteurAnalyseElt.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, secteurAnalyseElt, "57207-3", "Facteurs de risque présents ou passés affectant l'état de santé et/ou une circonstance", "2.16.840.1.113883.6.1", "LOINC", "code");
            // le titre du document
            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Facteurs de risque";
            secteurAnalyseElt.AppendChild(titleElt);

            // Only these three lists decide between the placeholder and the tables. Other fields
            // of synthese play no part here.
            if (synthese.facteursDeRisqueModeDeVie.Count == 0 && synthese.facteursDeRisqueProfessionnels.Count == 0 &&
                synthese.antecedantsFamiliaux.Count == 0)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                XmlElement listElt = document.CreateElement("list", hl7Uri);
                XmlElement itemElt = document.CreateElement("item", hl7Uri);
                itemElt.InnerText = "Aucun Facteur de Risque Particulier à Signaler";
                listElt.AppendChild(itemElt);
                textElt.AppendChild(listElt);
                secteurAnalyseElt.AppendChild(textElt);
            }
            else
            {
                // One text element holds up to three tables. Each table is added only when its
                // list has items, so an empty list leaves no empty table behind.
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                if (synthese.facteursDeRisqueModeDeVie.Count > 0)
                {
                    XmlElement tableElt = document.CreateElement("table", hl7Uri);
                    XmlElement captionElt = document.CreateElement("caption", hl7Uri);
                    captionElt.InnerText = "Mode de vie";
                    tableElt.AppendChild(captionElt);
                    XmlElement tBodyElt = document.CreateElement("tbody", hl7Uri);
                    // All factors of a list go into one tr, one td per factor. Three factors give
                    // one row of three cells, not three rows.
                    XmlElement trElt = document.CreateElement("tr", hl7Uri);
                    foreach (string facteurDeRisqueModeDeVie in synthese.facteursDeRisqueModeDeVie)
                    {
                        XmlElement tdElt = document.CreateElement("td", hl7Uri);
                        tdElt.InnerText = facteurDeRisqueModeDeVie;
                        trElt.AppendChild(tdElt);
                    }
                    tBodyElt.AppendChild(trElt);
                    tableElt.AppendChild(tBodyElt);
                    textElt.AppendChild(tableElt);
                }
                if (synthese.facteursDeRisqueProfessionnels.Count > 0)
                {
                    XmlElement tableElt = document.CreateElement("table", hl7Uri);
                    XmlElement captionElt = document.CreateElement("caption", hl7Uri);
                    captionElt.InnerText = "Facteurs de risques professionnels";
                    tableElt.AppendChild(captionElt);
                    XmlElement tBodyElt = document.CreateElement("tbody", hl7Uri);
                    XmlElement trElt = document.CreateElement("tr", hl7Uri);
                    // Same single-row layout, filled from the professional factors list.
                    foreach (string facteurDeRisqueModeDeVie in synthese.facteursDeRisqueProfessionnels)
                    {
                        XmlElement tdElt = document.CreateElement("td", hl7Uri);
                        tdElt.InnerText = facteurDeRisqueModeDeVie;
                        trElt.AppendChild(tdElt);
                    }
                    tBodyElt.AppendChild(trElt);
                    tableElt.AppendChild(tBodyElt);
                    textElt.AppendChild(tableElt);
                }
                if (synthese.antecedantsFamiliaux.Count > 0)
                {
                    XmlElement tableElt = document.CreateElement("table", hl7Uri);
                    XmlElement captionElt = document.CreateElement("caption", hl7Uri);
                    captionElt.InnerText = "Antécédents familiaux";
                    tableElt.AppendChild(captionElt);
                    XmlElement tBodyElt = document.CreateElement("tbody", hl7Uri);
                    XmlElement trElt = document.CreateElement("tr", hl7Uri);
                    // The family table shows only nomPatho. Codes and dates are not written in
                    // this section.
                    foreach (clUnePathologie antecedentsFamiliaux in synthese.antecedantsFamiliaux)
                    {
                        XmlElement tdElt = document.CreateElement("td", hl7Uri);
                        tdElt.InnerText = antecedentsFamiliaux.nomPatho;
                        trElt.AppendChild(tdElt);
                    }
                    tBodyElt.AppendChild(trElt);
                    tableElt.AppendChild(tBodyElt);
                    textElt.AppendChild(tableElt);
                }
                secteurAnalyseElt.AppendChild(textElt);
            }
            component2Elt.AppendChild(secteurAnalyseElt);
            bodyElt.AppendChild(component2Elt);
        }

        /// <summary>
        /// Builds the outer summary section. It nests the pathologies/antecedents/allergies section
        /// and the risk factor section inside itself rather than in bodyElt. It also adds a shared
        /// narrative element placed directly after its title when the nested builders wrote into
        /// it.
        /// </summary>
        private void ajouterPathologiesEnCoursEtFacteursDeRisque(XmlDocument document, XmlElement bodyElt, clPathologies synthese)
        {
            XmlElement component2Elt = document.CreateElement("component", hl7Uri);
            XmlElement secteurAnalyseElt = document.CreateElement("section", hl7Uri);
            // l'identifiant de template
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.29");
            secteurAnalyseElt.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = creerIdElement(document, "5BD8E00D-FFD2-4D65-8899-6438FD974086");
            secteurAnalyseElt.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, secteurAnalyseElt, "46612-8", "Conclusions de synthèse", "2.16.840.1.113883.6.1", "", "code");
            // le titre du document
            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Pathologie en cours, antécédents, allergies et facteurs de risques";
            secteurAnalyseElt.AppendChild(titleElt);

            // Created detached and handed down so the nested builders can write narrative into it.
            // It is attached only afterwards, and only if it received children.
            XmlElement textEltPrincipal = document.CreateElement("text", hl7Uri);

            // secteurAnalyseElt is passed as the body, so the nested component lands inside this
            // section, after the title.
            ajouterPathologiesEnCoursAtcdAll(document, secteurAnalyseElt, synthese, textEltPrincipal);

            if (textEltPrincipal.ChildNodes.Count > 0)
            {
                // InsertAfter the title places the text before the nested component that was
                // already appended. A plain AppendChild here would put the narrative after it. An
                // empty text element is dropped entirely.
                secteurAnalyseElt.InsertAfter(textEltPrincipal, titleElt);
            }

            // Called after the insertion, so the risk factor component comes after both the text
            // and the pathologies component.
            ajouterFacteursDeRisque(document, secteurAnalyseElt, synthese);

            component2Elt.AppendChild(secteurAnalyseElt);
            bodyElt.AppendChild(component2Elt);
        }

        /// <summary>
        /// Points of vigilance section. It is always appended with a text element. The text holds a
        /// single-row table with one cell per point when there are any, and is left empty when
        /// there are none.
        /// </summary>
        private void ajouterPointsDeVigilance(XmlDocument document, XmlElement bodyElt, clPathologies synthese)
        {
            XmlElement component2Elt = document.CreateElement("component", hl7Uri);
            XmlElement secteurAnalyseElt = document.CreateElement("section", hl7Uri);
            // l'identifiant de template
            XmlElement templateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.27");
            secteurAnalyseElt.AppendChild(templateIdElt);
            // l'identifiant de partie du document
            XmlElement idElt = creerIdElement(document, "8EB396A9-79A4-4716-BF9D-38F5CE2652E3");
            secteurAnalyseElt.AppendChild(idElt);
            // le code de type d'élément
            creerCodeElement(document, secteurAnalyseElt, "30954-2", "Résultats d'examens", "2.16.840.1.113883.6.1", "LOINC", "code");
            // le titre du document
            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Points de vigilance";
            secteurAnalyseElt.AppendChild(titleElt);
            XmlElement textElt = document.CreateElement("text", hl7Uri);

            // The same single-row layout as the risk factor tables, without a caption.
            if (synthese.pointsDeVigilance.Count > 0)
            {
                XmlElement tableElt = document.CreateElement("table", hl7Uri);
                XmlElement tBodyElt = document.CreateElement("tbody", hl7Uri);
                XmlElement trElt = document.CreateElement("tr", hl7Uri);
                foreach (string pointDeVigilance in synthese.pointsDeVigilance)
                {
                    XmlElement tdElt = document.CreateElement("td", hl7Uri);
                    tdElt.InnerText = pointDeVigilance;
                    trElt.AppendChild(tdElt);
                }
                tBodyElt.AppendChild(trElt);
                tableElt.AppendChild(tBodyElt);
                textElt.AppendChild(tableElt);
            }
            // The text element is appended whether or not it received a table, so the section
            // always has a text child.
            secteurAnalyseElt.AppendChild(textElt);

            component2Elt.AppendChild(secteurAnalyseElt);
            bodyElt.AppendChild(component2Elt);
        }
    }
}
