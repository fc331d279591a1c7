/*
 * Builds three CDA body sections as System.Xml elements in the HL7 namespace held in hl7Uri:
 * current pathologies, medical history and surgical history. Each finished section is wrapped in a
 * component and appended to the supplied body element. Every builder renders a narrative table
 * first. It adds coded entries only when every item has a non-empty codePatho; otherwise the table
 * alone goes to the caller's main text element and no component is added. The _butCDA mode decides
 * whether an empty list skips the section and which extra templateIds and codes are written. All
 * builders share the instance counter indexReferenceText, which numbers the "#vsm" references, so
 * the order of calls decides which numbers each entry receives.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using static DMPLibrary.Tools.CDAReader;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService: BaseService
    {
        /**Ajoute la liste des pathologies en cours du patient à l'en-tête du document
         * Cette entête comporte une partie CodedEntries et une partie textuelle dont chaque paragraphe est représenté par le menu contextuel sous la forme d'un onglet du GridView
         * Les éléments du tableau ne sont pas actuellement triés.
         *
         * @param document : document XML représentant le CDA
         * @param bodyElt : élément XML CDA body
         * @param pathologies : menu contextuel parsé en objet C#
         */
        void ajouterPathologiesEnCours(XmlDocument document, XmlElement bodyElt, List<clUnePathologie> pathologies, XmlElement textEltPrincipal)
        {
            // An empty list ends the method before anything is created, so neither bodyElt nor
            // textEltPrincipal is touched and indexReferenceText does not move.
            if(pathologies.Count == 0)
            {//Si pas de pathologie en cours on n'affiche pas la section
                return;
            }

            XmlElement componentElt = document.CreateElement("component", hl7Uri);
            XmlElement sectionElt = document.CreateElement("section", hl7Uri);

            XmlElement templateId;
            //  templateId OID 2.16.840.1.113883.10.20.1.11 = “Problem Section”
            templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.11");
            sectionElt.AppendChild(templateId);
            //<templateId root="1.3.6.1.4.1.19376.1.5.3.1.3.6"/>
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.6");
            sectionElt.AppendChild(templateId);
            // The IPS-specific section templateId comes after the two generic ones; in every other
            // mode the section keeps only those two.
            if (_butCDA == butCDA.pourIPS)
            {
                //  <templateId root="1.2.250.1.213.1.1.2.132"/>
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.132");
                sectionElt.AppendChild(templateId);
            }

            // The section id root is a fixed constant, so every current-pathologies section
            // produced carries the same id value.
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute attribute;
            attribute = document.CreateAttribute("root");
            attribute.Value = "E52A7B75-3B12-44DF-80B3-3DEA64E25B4B";
            idElt.Attributes.Append(attribute);
            sectionElt.AppendChild(idElt);
            // creerCodeElement receives sectionElt as its parent and nothing is appended here
            // afterwards, whereas each creerTemplateIdElement result above has to be appended by
            // hand; the section code is LOINC 11450-4.
            creerCodeElement(document, sectionElt, "11450-4", "Liste des problèmes actifs", "2.16.840.1.113883.6.1", "LOINC");
            

            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Pathologie en cours";
            sectionElt.AppendChild(titleElt);

            //text
            XmlElement tableElt = document.CreateElement("table", hl7Uri);
            XmlElement theadElt = document.CreateElement("thead", hl7Uri);
            XmlElement rowElt = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, rowElt, "th", "Date", "");
            createBasicSubElement(document, rowElt, "th", "Type de l'observation", "");
            createBasicSubElement(document, rowElt, "th", "Pathologie", "");
            theadElt.AppendChild(rowElt);
            tableElt.AppendChild(theadElt);

            XmlElement tbodyElt = document.CreateElement("tbody", hl7Uri);
            // Starts true and turns false as soon as one pathology has an empty codePatho, so a
            // single uncoded item keeps the whole list out of the coded entries.
            bool codedEntierementRenseignee = true;
            foreach (clUnePathologie patho in pathologies)
            {
                if(patho.codePatho.Length == 0)
                {
                    codedEntierementRenseignee = false;
                }
                rowElt = document.CreateElement("tr", hl7Uri);
                // Row dates use day/month/year, e.g. 23 January 2021 gives "23/01/2021", while the
                // coded effectiveTime values further down use "20210123".
                createBasicSubElement(document, rowElt, "td", patho.datePatho.ToString("dd/MM/yyyy"), "");
                // The observation type column shows etat verbatim, so an empty etat gives an empty
                // cell here even though the coded entry falls back to a generic diagnostic code.
                createBasicSubElement(document, rowElt, "td", patho.etat, "");
                createBasicSubElement(document, rowElt, "td", patho.nomPatho, "");
                tbodyElt.AppendChild(rowElt);
            }
            tableElt.AppendChild(tbodyElt);

            // Coded case: the table goes into this section's own text element, and the section
            // carries on to its entries and is attached to bodyElt at the end.
            if (codedEntierementRenseignee == true)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                textElt.AppendChild(tableElt);
                sectionElt.AppendChild(textElt);
            }
            else
            {
                // Uncoded case: the table lands in the caller's main text element and the method
                // returns. The component and section built so far (templateIds, id, code, title)
                // never reach bodyElt, and no entries or reference numbers are produced.
                textEltPrincipal.AppendChild(tableElt);
                return;
            }

            //entries
            if (pathologies.Count > 0 & codedEntierementRenseignee == true)
            {
                //Seules les pathologies coded entièrement renseignées seront codées en entries
                XmlElement entryElt = document.CreateElement("entry", hl7Uri);
                // One act groups all pathologies; each pathology becomes an entryRelationship
                // inside this single act rather than a separate entry.
                XmlElement actElt = document.CreateElement("act", hl7Uri);
                attribute = document.CreateAttribute("classCode");
                attribute.Value = "ACT";
                actElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("moodCode");
                attribute.Value = "EVN";
                actElt.Attributes.Append(attribute);

                //<templateId root = "2.16.840.1.113883.10.20.1.27" />
                templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.27");
                actElt.AppendChild(templateId);

                //<templateId root = "1.3.6.1.4.1.19376.1.5.3.1.4.5.1" />
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.1");
                actElt.AppendChild(templateId);

                //<templateId root="1.3.6.1.4.1.19376.1.5.3.1.4.5.2"/>
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.2");
                actElt.AppendChild(templateId);
                // IPS mode adds one more templateId to the act, matching the extra section
                // templateId.
                if (_butCDA == butCDA.pourIPS)
                {
                    //<templateId root="1.2.250.1.213.1.1.3.39"/>
                    templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.39");
                    actElt.AppendChild(templateId);
                }


                //<id root="9606D53F-D758-4F1F-A1E6-225961A61F84"/>
                XmlElement idElt2 = document.CreateElement("id", hl7Uri);
                attribute = document.CreateAttribute("root");
                attribute.Value = "9606D53F-D758-4F1F-A1E6-225961A61F84";
                idElt2.Attributes.Append(attribute);
                actElt.AppendChild(idElt2);

                //<code nullFlavor="NA"/>
                XmlElement codeElt = document.CreateElement("code", hl7Uri);
                attribute = document.CreateAttribute("nullFlavor");
                attribute.Value = "NA";
                codeElt.Attributes.Append(attribute);
                actElt.AppendChild(codeElt);

                //<statusCode code="completed"/>
                XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                attribute = document.CreateAttribute("code");
                attribute.Value = "completed";
                statusCodeElt.Attributes.Append(attribute);
                actElt.AppendChild(statusCodeElt);

                // The act's start date comes from the first pathology in list order. Because the
                // list is not sorted, items dated 2020-05-01 and then 2018-03-10 give "20200501",
                // not the earlier date.
                XmlElement effectiveTimeElt = creerEffectiveTime(document, pathologies[0].datePatho.ToString("yyyyMMdd"), "", true);
                actElt.AppendChild(effectiveTimeElt);

                //entrys relationships
                foreach (clUnePathologie patho in pathologies)
                {
                    XmlElement entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
                    attribute = document.CreateAttribute("typeCode");
                    attribute.Value = "SUBJ";
                    entryRelationshipElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("inversionInd");
                    attribute.Value = "false";
                    entryRelationshipElt.Attributes.Append(attribute);

                    XmlElement observationElt = document.CreateElement("observation", hl7Uri);
                    attribute = document.CreateAttribute("classCode");
                    attribute.Value = "OBS";
                    observationElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("moodCode");
                    attribute.Value = "EVN";
                    observationElt.Attributes.Append(attribute);

                    //<templateId root="2.16.840.1.113883.10.20.1.28"/>
                    templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.28");
                    observationElt.AppendChild(templateId);

                    //<templateId root="1.3.6.1.4.1.19376.1.5.3.1.4.5"/>
                    templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5");
                    observationElt.AppendChild(templateId);

                    XmlElement idElt3 = document.CreateElement("id", hl7Uri);
                    XmlAttribute attribute2 = document.CreateAttribute("root");
                    // Each observation gets a new random GUID in upper case, so ids differ between
                    // runs even for identical input.
                    attribute2.Value = Guid.NewGuid().ToString().ToUpper();
                    idElt3.Attributes.Append(attribute2);
                    observationElt.AppendChild(idElt3);

                    // Without an etat the observation code is the generic "G-1009"/"Diagnostic"
                    // pair; with one, the code value is empty and etat is passed only as the
                    // display name.
                    if (patho.etat.Length == 0)
                    {//pas d'état renseigné
                        //Déclaration standard selon le CI-SIS
                        creerCodeElement(document, observationElt, "G-1009", "Diagnostic", "1.2.250.1.213.2.12", "SNOMED 3.5");
                    }
                    else
                    {
                        creerCodeElement(document, observationElt, "", patho.etat, "1.2.250.1.213.2.12", "SNOMED 3.5");
                    }
                    
                   // <text>
                   //     <reference value = "#vsm0080001" />
                   //</ text >
                    XmlElement textElt2 = document.CreateElement("text", hl7Uri);
                    XmlElement refElt = document.CreateElement("reference", hl7Uri);
                    attribute = document.CreateAttribute("value");
                    // The reference reads the counter without advancing it: with
                    // indexReferenceText at 7 it is "#vsm0007". PadLeft only pads, so 12345 stays
                    // "#vsm12345".
                    attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                    refElt.Attributes.Append(attribute);
                    textElt2.AppendChild(refElt);
                    observationElt.AppendChild(textElt2);

                    //  <statusCode code="completed"/>
                    XmlElement statusCodeElt2 = document.CreateElement("statusCode", hl7Uri);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "completed";
                    statusCodeElt2.Attributes.Append(attribute);
                    observationElt.AppendChild(statusCodeElt2);

                    // <effectiveTime>
                    //     <low value = "20210123"/>
                    //</ effectiveTime >
                    XmlElement effectiveTimeElt2 = creerEffectiveTime(document, patho.datePatho.ToString("yyyyMMdd"), "", true);
                    observationElt.AppendChild(effectiveTimeElt2);

                    // The value carries the diagnosis itself as a CD in the CIM10 code system,
                    // with nomPatho as its displayName.
                    XmlElement valueElt = document.CreateElement("value", hl7Uri); //Déclaration de la pathologie
                    attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    attribute.Value = "CD";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("code");
                    // Leading zeros are stripped from the code, so "00123" becomes "123". A code
                    // made only of zeros ends up empty even though it passed the non-empty check
                    // earlier.
                    attribute.Value = patho.codePatho.TrimStart(new char[] { '0' });
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = patho.nomPatho;
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "2.16.840.1.113883.6.3";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "CIM10";
                    valueElt.Attributes.Append(attribute);

                    //   <originalText
                    //    mediaType = "text/plain" >
                    //< reference value="#vsm0080001"/>
                    //  </ originalText >
                    XmlElement originalElt = document.CreateElement("originalText", hl7Uri);
                    attribute = document.CreateAttribute("mediaType");
                    attribute.Value = "text/plain";
                    originalElt.Attributes.Append(attribute);
                    refElt = document.CreateElement("reference", hl7Uri);
                    attribute = document.CreateAttribute("value");
                    // originalText reuses the number of the text reference above, and only then is
                    // the counter advanced. Each pathology therefore consumes exactly one number:
                    // with the counter at 7 both references are "#vsm0007", and the next pathology
                    // uses "#vsm0008".
                    attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                    indexReferenceText++;
                    refElt.Attributes.Append(attribute);
                    originalElt.AppendChild(refElt);
                    valueElt.AppendChild(originalElt);
                    observationElt.AppendChild(valueElt);

                    entryRelationshipElt.AppendChild(observationElt);
                    actElt.AppendChild(entryRelationshipElt);
                }

                entryElt.AppendChild(actElt);
                sectionElt.AppendChild(entryElt);
            }
            // Reached only in the coded case; the component is appended after whatever bodyElt
            // already holds, so the call order sets the section order.
            componentElt.AppendChild(sectionElt);
            bodyElt.AppendChild(componentElt);
        }

        /**Ajoute la liste des antécédents médicaux du patient au corps du document
         * Cette section comporte une partie CodedEntries et une partie textuelle
         * Les éléments du tableau ne sont pas actuellement triés.
         *
         * @param document : document XML représentant le CDA
         * @param bodyElt : élément XML CDA body
         * @param antecedents : liste des antécédents parsés en objet C#
         */
        void ajouterAntecedentsMedicaux(XmlDocument document, XmlElement bodyElt, List<clUnePathologie> antecedents, XmlElement textEltPrincipal)
        {
            // Medical history is skipped when empty only in CSE mode. In every other mode an empty
            // list still yields a section with a placeholder row and an act without observations.
            if (antecedents.Count == 0 && _butCDA == butCDA.pourCSE)
            {//Si pas d'antecedent médicaux on n'affiche pas la section uniquement pour le CSE
                return;
            }

            XmlElement componentElt = document.CreateElement("component", hl7Uri);
            XmlElement sectionElt = document.CreateElement("section", hl7Uri);

            XmlElement templateId;
            //<templateId root = "1.3.6.1.4.1.19376.1.5.3.1.3.8" />
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.8");
            sectionElt.AppendChild(templateId);
            // Here the extra section templateId belongs to CSE mode, not to IPS as in the
            // current-pathologies section.
            if (_butCDA == butCDA.pourCSE)
            {
                //  <templateId root="1.2.250.1.213.1.1.2.134"/>
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.134");
                sectionElt.AppendChild(templateId);
            }

            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute attribute;
            attribute = document.CreateAttribute("root");
            attribute.Value = "8EB396A9-79A4-4716-BF9D-38F5CE2652E3";
            idElt.Attributes.Append(attribute);
            sectionElt.AppendChild(idElt);
            // Section code is LOINC 11348-0 with its French display name.
            creerCodeElement(document, sectionElt, "11348-0", "Antécédents médicaux", "2.16.840.1.113883.6.1", "LOINC");

            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Antécédents médicaux";
            sectionElt.AppendChild(titleElt);

            //text
            XmlElement tableElt = document.CreateElement("table", hl7Uri);
            XmlElement theadElt = document.CreateElement("thead", hl7Uri);
            XmlElement rowElt = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, rowElt, "th", "Date");
            createBasicSubElement(document, rowElt, "th", "Type de l'observation");
            createBasicSubElement(document, rowElt, "th", "Pathologie");
            theadElt.AppendChild(rowElt);
            tableElt.AppendChild(theadElt);

            XmlElement tbodyElt = document.CreateElement("tbody", hl7Uri);
            bool codedEntierementRenseignee = true;
            // An empty list produces one placeholder row with "Pas d'antécédent connu" in the last
            // column. codedEntierementRenseignee stays true, so an empty list always takes the
            // coded path.
            if (antecedents.Count == 0)
            {
                rowElt = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, rowElt, "td", "");
                createBasicSubElement(document, rowElt, "td", "");
                createBasicSubElement(document, rowElt, "td", "Pas d'antécédent connu");
                tbodyElt.AppendChild(rowElt);
            }
            else
            {
                foreach (clUnePathologie patho in antecedents)
                {
                    if (patho.codePatho.Length == 0)
                    {
                        codedEntierementRenseignee = false;
                    }
                    rowElt = document.CreateElement("tr", hl7Uri);
                    createBasicSubElement(document, rowElt, "td", patho.datePatho.ToString("dd/MM/yyyy"));
                    createBasicSubElement(document, rowElt, "td", patho.etat);
                    createBasicSubElement(document, rowElt, "td", patho.nomPatho);
                    tbodyElt.AppendChild(rowElt);
                }
            }
            tableElt.AppendChild(tbodyElt);

            // Same split as for current pathologies: only a fully coded list keeps its table in
            // the section text. Otherwise the table moves to textEltPrincipal and nothing is added
            // to bodyElt.
            if (codedEntierementRenseignee == true)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                textElt.AppendChild(tableElt);
                sectionElt.AppendChild(textElt);
            }
            else
            {
                textEltPrincipal.AppendChild(tableElt);
                return;
            }



            // Always true when reached, since the uncoded case returned above.
            if (codedEntierementRenseignee == true)
            {
                //Seules les pathologies coded entièrement renseignées seront codées en entries
                XmlElement entryElt = document.CreateElement("entry", hl7Uri);
                XmlElement actElt = document.CreateElement("act", hl7Uri);
                attribute = document.CreateAttribute("classCode");
                attribute.Value = "ACT";
                actElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("moodCode");
                attribute.Value = "EVN";
                actElt.Attributes.Append(attribute);

                //<templateId root = "2.16.840.1.113883.10.20.1.27" />
                templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.27");
                actElt.AppendChild(templateId);

                //<templateId root = "1.3.6.1.4.1.19376.1.5.3.1.4.5.1" />
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.1");
                actElt.AppendChild(templateId);

                //<templateId root="1.3.6.1.4.1.19376.1.5.3.1.4.5.2"/>
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.2");
                actElt.AppendChild(templateId);
                // The act's extra templateId is written in CSE mode here, while the
                // current-pathologies act adds the same root in IPS mode.
                if (_butCDA == butCDA.pourCSE)
                {
                    //<templateId root="1.2.250.1.213.1.1.3.39"/>
                    templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.39");
                    actElt.AppendChild(templateId);
                }


                //<id root="9FEE9203-37FE-4B16-9B75-1E88D2F7E277"/>
                XmlElement idElt2 = document.CreateElement("id", hl7Uri);
                attribute = document.CreateAttribute("root");
                attribute.Value = "9FEE9203-37FE-4B16-9B75-1E88D2F7E277";
                idElt2.Attributes.Append(attribute);
                actElt.AppendChild(idElt2);

                //<code nullFlavor="NA"/>
                XmlElement codeElt = document.CreateElement("code", hl7Uri);
                attribute = document.CreateAttribute("nullFlavor");
                attribute.Value = "NA";
                codeElt.Attributes.Append(attribute);
                actElt.AppendChild(codeElt);

                //<statusCode code="completed"/>
                XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                attribute = document.CreateAttribute("code");
                attribute.Value = "completed";
                statusCodeElt.Attributes.Append(attribute);
                actElt.AppendChild(statusCodeElt);

                // Unlike current pathologies, the act's start date is the generation day from the
                // local clock (DateTime.Now), not an item's date, so an empty list still gets a
                // date.
                XmlElement effectiveTimeElt = creerEffectiveTime(document, DateTime.Now.ToString("yyyyMMdd"), "", true);
                actElt.AppendChild(effectiveTimeElt);

                // Each antecedent, together with its nested causes, is handed to
                // creerEntryRelationshipDePathologie. With an empty list the act keeps no
                // entryRelationship children.
                foreach (clUnePathologie patho in antecedents)
                {
                    creerEntryRelationshipDePathologie(document, actElt, patho);
                }


                entryElt.AppendChild(actElt);
                sectionElt.AppendChild(entryElt);
            }
            componentElt.AppendChild(sectionElt);
            bodyElt.AppendChild(componentElt);
        }


        /// <summary>
        /// Appends to the given parent one entryRelationship holding an observation for ant, then
        /// recurses into ant.causes so each cause becomes a nested entryRelationship inside that
        /// observation. With observationSimplePourCauses false it writes a diagnosis observation:
        /// SUBJ link, CIM10 value. With true it writes a cause observation: inverted CAUS link,
        /// CIM-11 code, boolean-typed value. Calls for causes always pass true, so nesting goes as
        /// deep as the causes lists do. Each call advances indexReferenceText by two for a
        /// diagnosis and by one for a cause.
        /// </summary>
        void creerEntryRelationshipDePathologie(XmlDocument document, XmlElement actElt, clUnePathologie ant, bool observationSimplePourCauses = false)
        {
            XmlElement entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
            XmlAttribute attribute;
            // Cause relationships are inverted CAUS links; diagnosis relationships are plain SUBJ
            // links, as in the current-pathologies builder.
            if (observationSimplePourCauses)
            {
                attribute = document.CreateAttribute("typeCode");
                attribute.Value = "CAUS";
                entryRelationshipElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("inversionInd");
                attribute.Value = "true";
                entryRelationshipElt.Attributes.Append(attribute);
            }
            else
            {
                attribute = document.CreateAttribute("typeCode");
                attribute.Value = "SUBJ";
                entryRelationshipElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("inversionInd");
                attribute.Value = "false";
                entryRelationshipElt.Attributes.Append(attribute);
            }

            XmlElement observationElt = document.CreateElement("observation", hl7Uri);
            attribute = document.CreateAttribute("classCode");
            attribute.Value = "OBS";
            observationElt.Attributes.Append(attribute);
            attribute = document.CreateAttribute("moodCode");
            attribute.Value = "EVN";
            observationElt.Attributes.Append(attribute);

            // The | operator binds tighter than &&, so this reads as CSE mode AND (etat equals
            // "Non" OR cause observation). Outside CSE mode no negationInd is written at all. In
            // CSE mode it is written for every cause and for diagnoses whose etat is exactly
            // "Non", and its value is always "false".
            if(_butCDA == butCDA.pourCSE && ant.etat == "Non" | observationSimplePourCauses)
            {
                attribute = document.CreateAttribute("negationInd");
                attribute.Value = "false";
                observationElt.Attributes.Append(attribute);
            }

            // The template set depends on the observation kind; the CSE-specific templateId is
            // added only to diagnosis observations.
            if (observationSimplePourCauses)
            {
                XmlElement templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
                observationElt.AppendChild(templateId);
                //  <templateId root="1.2.250.1.213.1.1.3.48"/>
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.48");
                observationElt.AppendChild(templateId);
            }
            else
            {
                XmlElement templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.28");
                observationElt.AppendChild(templateId);
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5");
                observationElt.AppendChild(templateId);
                if (_butCDA == butCDA.pourCSE)
                {
                    //<templateId root="1.2.250.1.213.1.1.3.37"/>
                    templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.37");
                    observationElt.AppendChild(templateId);
                }

            }


            XmlElement idElt3 = document.CreateElement("id", hl7Uri);
            XmlAttribute attribute2 = document.CreateAttribute("root");
            attribute2.Value = Guid.NewGuid().ToString().ToUpper();
            idElt3.Attributes.Append(attribute2);
            observationElt.AppendChild(idElt3);

            if (observationSimplePourCauses)
            {
                // A cause is coded from its own codePatho and nomPatho, with leading zeros removed
                // ("0042" becomes "42"), under the CIM-11 system name.
                creerCodeElement(document, observationElt, ant.codePatho.TrimStart(new char[] { '0' }), ant.nomPatho, "2.16.840.1.113883.6.347", "CIM-11");
            }
            else
            {
                // Diagnosis code choice: an empty etat gives the generic "G-1009" SNOMED 3.5 code
                // in every mode. A non-empty etat gives the fixed SNOMED CT 282291009 in CSE mode,
                // and in other modes an empty code with etat as display name.
                if (ant.etat.Length == 0)
                {//pas d'état renseigné
                    //Déclaration standard selon le CI-SIS
                    creerCodeElement(document, observationElt, "G-1009", "Diagnostic", "1.2.250.1.213.2.12", "SNOMED 3.5");
                }
                else
                {
                    if (_butCDA == butCDA.pourCSE)
                    {
                        creerCodeElement(document, observationElt, "282291009", "interprétation diagnostique", "2.16.840.1.113883.6.96", "SNOMED CT");
                    }
                    else
                    {
                        creerCodeElement(document, observationElt, "", ant.etat, "1.2.250.1.213.2.12", "SNOMED 3.5");
                    }
                }
            }

            // <text>
            //     <reference value = "#vsm0080001" />
            //</ text >
            XmlElement textElt2 = document.CreateElement("text", hl7Uri);
            XmlElement refElt = document.CreateElement("reference", hl7Uri);
            attribute = document.CreateAttribute("value");
            // Unlike the current-pathologies builder, the counter advances right after the text
            // reference, so the originalText below gets the next number. Starting at 5, the text
            // reference is "#vsm0005", originalText is "#vsm0006", and the counter ends at 7; a
            // cause observation consumes only one number.
            attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
            indexReferenceText++;
            refElt.Attributes.Append(attribute);
            textElt2.AppendChild(refElt);
            observationElt.AppendChild(textElt2);

            //  <statusCode code="completed"/>
            XmlElement statusCodeElt2 = document.CreateElement("statusCode", hl7Uri);
            attribute = document.CreateAttribute("code");
            attribute.Value = "completed";
            statusCodeElt2.Attributes.Append(attribute);
            observationElt.AppendChild(statusCodeElt2);

            // <effectiveTime>
            //     <low value = "20210123"/>
            //</ effectiveTime >
            XmlElement effectiveTimeElt2 = creerEffectiveTime(document, ant.datePatho.ToString("yyyyMMdd"), "", true);
            observationElt.AppendChild(effectiveTimeElt2);

            XmlElement valueElt = document.CreateElement("value", hl7Uri); //Déclaration de la pathologie
            if (observationSimplePourCauses)
            {
                // A cause's value is typed BL and takes etat verbatim as its value attribute;
                // nothing here converts etat, so whatever string it holds is written as the
                // boolean value.
                attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                attribute.Value = "BL";
                valueElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("value");
                attribute.Value = ant.etat;
                valueElt.Attributes.Append(attribute);
            }
            else
            {
                attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                attribute.Value = "CD";
                valueElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("code");
                attribute.Value = ant.codePatho.TrimStart(new char[] { '0' });
                valueElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("displayName");
                attribute.Value = ant.nomPatho;
                valueElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("codeSystem");
                attribute.Value = "2.16.840.1.113883.6.3";
                valueElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("codeSystemName");
                attribute.Value = "CIM10";
                valueElt.Attributes.Append(attribute);

                //   <originalText>
                //< reference value="#vsm0080001"/>
                //  </ originalText >
                XmlElement originalElt = document.CreateElement("originalText", hl7Uri);
                refElt = document.CreateElement("reference", hl7Uri);
                attribute = document.CreateAttribute("value");
                attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                indexReferenceText++;
                refElt.Attributes.Append(attribute);
                originalElt.AppendChild(refElt);
                valueElt.AppendChild(originalElt);


            }
            

            // The value is appended before the recursion below, so nested cause relationships
            // follow the value element inside the observation.
            observationElt.AppendChild(valueElt);
            

            // Each cause recurses with observationSimplePourCauses true, and its own causes
            // recurse in turn; every level appends into the observation built at its parent's
            // call.
            for(int i = 0; i < ant.causes.Count; i++)
            {
                creerEntryRelationshipDePathologie(document, observationElt, ant.causes[i], true);
            }

            // The observation is attached to its entryRelationship, and that to the parent, only
            // after all causes are nested, so the whole subtree is complete when it enters the
            // document.
            entryRelationshipElt.AppendChild(observationElt);
            actElt.AppendChild(entryRelationshipElt);
        }

        /**Ajoute un antecedent chirurgical à la section XML du document
         *
         *
         * @param document : document XML représentant le CDA
         * @param sectionElt : élément XML section des antécédents chirurgicaux
         * @param ant : antecedent parsé en objet C#
         */
        private void ajouterUnAntecedentChirurgical(
            XmlDocument document, 
            XmlElement sectionElt,
            clUnePathologie ant)
        {
            // Each surgical antecedent becomes its own entry holding one procedure, unlike medical
            // items, which share a single act.
            XmlElement entryElt = document.CreateElement("entry", hl7Uri);
            XmlElement procedureElt = document.CreateElement("procedure", hl7Uri);
            XmlAttribute attribute;
            attribute = document.CreateAttribute("classCode");
            attribute.Value = "PROC";
            procedureElt.Attributes.Append(attribute);
            attribute = document.CreateAttribute("moodCode");
            attribute.Value = "EVN";
            procedureElt.Attributes.Append(attribute);
            //<templateId root="1.3.6.1.4.1.19376.1.5.3.1.4.19"/>
            XmlElement templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.19");
            procedureElt.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.29");
            procedureElt.AppendChild(templateId);
            // IPS mode adds one extra templateId to the procedure.
            if (_butCDA == butCDA.pourIPS)
            {
                //<templateId root="1.2.250.1.213.1.1.3.62"/>
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.62");
                procedureElt.AppendChild(templateId);
            }
            //<id root="BF0E774B-8571-48C3-86FD-13101D110009"/>
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            attribute = document.CreateAttribute("root");
            attribute.Value = "BF0E774B-8571-48C3-86FD-13101D110009";
            idElt.Attributes.Append(attribute);
            procedureElt.AppendChild(idElt);

            // An empty nomPatho is treated as no information: the code becomes nullFlavor NI and
            // only a text reference follows. The variable idElt is reused for these code and text
            // elements.
            if(ant.nomPatho.Length == 0)
            {
                idElt = document.CreateElement("code", hl7Uri);
                attribute = document.CreateAttribute("nullFlavor");
                attribute.Value = "NI";
                idElt.Attributes.Append(attribute);
                procedureElt.AppendChild(idElt);

                idElt = document.CreateElement("text", hl7Uri);
                XmlElement textElt = document.CreateElement("reference", hl7Uri);
                attribute = document.CreateAttribute("value");
                // Both branches consume exactly one reference number, e.g. counter 9 gives
                // "#vsm0009" and leaves 10.
                attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                indexReferenceText++;
                textElt.Attributes.Append(attribute);
                idElt.AppendChild(textElt);
                procedureElt.AppendChild(idElt);
            }
            else
            {
                // With a name present, the code comes from codePatho with leading zeros removed,
                // in the CCAM code system.
                creerCodeElement(document, procedureElt, ant.codePatho.TrimStart(new char[] { '0' }), ant.nomPatho, "1.2.250.1.213.2.5", "CCAM");
                //<text>
                //   <reference value = "#vsm0080099" />
                //</ text >
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                XmlElement refElt = document.CreateElement("reference", hl7Uri);
                attribute = document.CreateAttribute("value");
                attribute.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                indexReferenceText++;
                refElt.Attributes.Append(attribute);
                textElt.AppendChild(refElt);
                procedureElt.AppendChild(textElt);
            }
            

            //  <statusCode code="completed"/>
            XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
            attribute = document.CreateAttribute("code");
            attribute.Value = "completed";
            statusCodeElt.Attributes.Append(attribute);
            procedureElt.AppendChild(statusCodeElt);

            //  <effectiveTime>
            //      <low value = "20210123"/>
            //  </ effectiveTime >

            if (ant.nomPatho.Length > 0)
            {
                XmlElement effectiveTimeElt = creerEffectiveTime(document, ant.datePatho.ToString("yyyyMMdd"), "", true);
                procedureElt.AppendChild(effectiveTimeElt);
            }
            

            entryElt.AppendChild(procedureElt);
            sectionElt.AppendChild(entryElt);
        }

        /// <summary>
        /// Builds the surgical history section. It is skipped when the list is empty, except in IPS
        /// mode, where an empty list yields a section flagged nullFlavor NI with a placeholder row
        /// and one nullFlavor procedure entry. Otherwise it follows the same table-then-entries
        /// split as the other builders and delegates each procedure entry to
        /// ajouterUnAntecedentChirurgical.
        /// </summary>
        void ajouterAntecedentsChirurgicaux(XmlDocument document, XmlElement bodyElt, List<clUnePathologie> antecedents, XmlElement textEltPrincipal)
        {
            if (antecedents.Count == 0 && _butCDA != butCDA.pourIPS)
            {//Si pas d'antecedent chirurgicaux on n'affiche pas la section sauf pour le cas IPS où il est obligatoire et peut être vide
                return;
            }

            XmlElement componentElt = document.CreateElement("component", hl7Uri);
            XmlElement sectionElt = document.CreateElement("section", hl7Uri);
            XmlAttribute attribute;
            // Only reachable with an empty list in IPS mode, because the check above returned for
            // empty lists in every other mode.
            if (antecedents.Count == 0)
            {//Dans le cas de l'IPS on la laisse mais en version nullFlavor
                attribute = document.CreateAttribute("nullFlavor");
                attribute.Value = "NI";
                sectionElt.Attributes.Append(attribute);
            }

            XmlElement templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.12");
            sectionElt.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.11");
            sectionElt.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.12");
            sectionElt.AppendChild(templateId);
            if (_butCDA == butCDA.pourIPS)
            {
                //  <templateId root="1.2.250.1.213.1.1.2.136"/>
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.136");
                sectionElt.AppendChild(templateId);
            }
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            attribute = document.CreateAttribute("root");
            attribute.Value = "6F7DBEC2-0E15-48F0-B61E-00B0753BFCAD";
            idElt.Attributes.Append(attribute);
            sectionElt.AppendChild(idElt);

            // Both modes emit LOINC 47519-4 and differ only in display name; the title below stays
            // "Antécédents Chirurgicaux" in both.
            if (_butCDA == butCDA.pourIPS)
            {
                //Historique des actes au lieu d'antécédents chirurgicaux car cette section est désignée historiquement comme l'historique des actes
                creerCodeElement(document, sectionElt, "47519-4", "Historique des actes", "2.16.840.1.113883.6.1", "LOINC");
            }
            else
            {
                //Pour le CSE
                creerCodeElement(document, sectionElt, "47519-4", "Antécédents chirurgicaux", "2.16.840.1.113883.6.1", "LOINC");
            }
            
            XmlElement titleElt = document.CreateElement("title", hl7Uri);
            titleElt.InnerText = "Antécédents Chirurgicaux";
            sectionElt.AppendChild(titleElt);

            //text
            XmlElement tableElt = document.CreateElement("table", hl7Uri);
            XmlElement theadElt = document.CreateElement("thead", hl7Uri);
            // This table has two columns, without the observation type column used in the medical
            // tables.
            XmlElement rowElt = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, rowElt, "th", "Date");
            createBasicSubElement(document, rowElt, "th", "Intervention");
            theadElt.AppendChild(rowElt);
            tableElt.AppendChild(theadElt);

            XmlElement tbodyElt = document.CreateElement("tbody", hl7Uri);
            bool codedEntierementRenseignee = true;
            // Placeholder row for the empty IPS case; codedEntierementRenseignee stays true, so
            // the section keeps its text and still gets an entry.
            if(antecedents.Count == 0)
            {
                //IPS dans le cas où la sectioin est vide on met une ligne pour le texte
                rowElt = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, rowElt, "td", "");
                createBasicSubElement(document, rowElt, "td", "Pas d'antécédent connu");
                tbodyElt.AppendChild(rowElt);
            }
            else
            {
                foreach (clUnePathologie patho in antecedents)
                {
                    // One surgical item with an empty codePatho sends the whole table to
                    // textEltPrincipal and drops the section and all its entries.
                    if (patho.codePatho.Length == 0)
                    {
                        codedEntierementRenseignee = false;
                    }
                    rowElt = document.CreateElement("tr", hl7Uri);
                    createBasicSubElement(document, rowElt, "td", patho.datePatho.ToString("dd/MM/yyyy"));
                    createBasicSubElement(document, rowElt, "td", patho.nomPatho);
                    tbodyElt.AppendChild(rowElt);
                }
            }
            
            tableElt.AppendChild(tbodyElt);

            if(codedEntierementRenseignee == true)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);
                textElt.AppendChild(tableElt);
                sectionElt.AppendChild(textElt);
            }
            else
            {
                // Early return: the section built so far, including any nullFlavor attribute,
                // never reaches bodyElt.
                textEltPrincipal.AppendChild(tableElt);
                return;
            }

            
            //entries
            if (codedEntierementRenseignee == true)
            {
                // The empty IPS case still gets one entry, built from a default-constructed
                // clUnePathologie. When its nomPatho is empty, ajouterUnAntecedentChirurgical
                // writes a nullFlavor code and no date.
                if(antecedents.Count == 0)
                {
                    clUnePathologie ant = new clUnePathologie();
                    ajouterUnAntecedentChirurgical(document, sectionElt, ant);
                }
                else
                {
                    // Entries are appended to sectionElt in list order, after the text element,
                    // and each advances indexReferenceText by one.
                    foreach (clUnePathologie ant in antecedents)
                    {
                        ajouterUnAntecedentChirurgical(document, sectionElt, ant);
                    }
                }
                
            }
            componentElt.AppendChild(sectionElt);
            bodyElt.AppendChild(componentElt);
        }
        /// <summary>
        /// Creates an element named eltName in the HL7 namespace with eltValue as its text and
        /// appends it to parentElt. InnerText escapes markup characters, so a value containing
        /// "&lt;" or "&amp;" is stored as text, not parsed as XML.
        /// </summary>
        void createBasicSubElement(XmlDocument document, XmlElement parentElt, string eltName, string eltValue, string alignement = "")
        {
            XmlElement eltCreated = document.CreateElement(eltName, hl7Uri);
            eltCreated.InnerText = eltValue;
            parentElt.AppendChild(eltCreated);
        }
    }
}
