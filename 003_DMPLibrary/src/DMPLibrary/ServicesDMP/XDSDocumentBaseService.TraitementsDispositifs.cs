/*
 * Builds the clinical body of an HL7 CDA document with System.Xml, creating every element in the
 * hl7Uri namespace. It produces sections for medical devices and long-term treatments, and whole
 * bodies for the IPS, synthesis, rapid-test and unstructured kinds. Each section pairs a readable
 * narrative table under text with coded entry elements. Entries point back to the narrative
 * through "#vsmNNNN" or "trodNNNN" reference values built from the shared counter
 * indexReferenceText, which each structured treatment and each rapid test advance. The shared
 * field _butCDA selects template ids, section codes and some attributes, so the same builders
 * yield several variants. ajoutDocumentIPS and ajoutDocumentSynthese call the section builders in
 * a fixed order, and that order is the order of the sections in the output.
 */
using System.Xml;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using System.Security.Cryptography;

using DMPLibrary.Tools;
using static DMPLibrary.Tools.CDAReader;
using System.ServiceModel;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        /// <summary>
        /// Adds one component/section to bodyElt listing the medical devices: template ids, a
        /// constant section id, the LOINC code, a title, a four-column narrative table, then one
        /// supply entry per device. The table and the entries are built from the same list in two
        /// passes, so row i and entry i describe the same item.
        /// </summary>
        private void ajouterDispositifsMedicaux(XmlDocument document, XmlElement bodyElt, clPathologies synthese)
        {
            var xmlElement = document.CreateElement("component", hl7Uri);
            var sectionElt = document.CreateElement("section", hl7Uri);
            // The three template ids are appended first, before the id, code and title, so they
            // lead the section.
            var sectionTemplateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.7");
            sectionElt.AppendChild(sectionTemplateIdElt);

            var templateId2Elt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.1.5.3.5");
            sectionElt.AppendChild(templateId2Elt);

            var templateId3Elt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.1");
            sectionElt.AppendChild(templateId3Elt);

            // This id is a constant, so every document built here carries the same id for this
            // section.
            var sectionIdElt = creerIdElement(document, "12DA3A06-18E7-40B7-9397-1FA5B1555684");
            sectionElt.AppendChild(sectionIdElt);

            creerCodeElement(document, sectionElt, "46264-8", "Dispositifs médicaux", "2.16.840.1.113883.6.1", "LOINC", "code");

            var sectionTitleElt = document.CreateElement("title", hl7Uri);
            sectionTitleElt.InnerText = "Dispositifs médicaux";
            sectionElt.AppendChild(sectionTitleElt);

            var tableElt = document.CreateElement("table", hl7Uri);
            var theadElt = document.CreateElement("thead", hl7Uri);
            var trElt = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, trElt, "th", "Date début", "");
            createBasicSubElement(document, trElt, "th", "Type de DM", "");
            createBasicSubElement(document, trElt, "th", "Id du DM", "");
            createBasicSubElement(document, trElt, "th", "Commentaire", "");
            theadElt.AppendChild(trElt);
            tableElt.AppendChild(theadElt);
            var tbodyELt = document.CreateElement("tbody", hl7Uri);
            // An empty list still yields one body row, with the text placed in the third column,
            // so the tbody is never empty.
            if (synthese.dispositifsMedicaux.Count == 0)
            {
                trElt = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, trElt, "td", "", "");
                createBasicSubElement(document, trElt, "td", "", "");
                createBasicSubElement(document, trElt, "td", "Pas d'antécédent connu", "");
                createBasicSubElement(document, trElt, "td", "", "");
                tbodyELt.AppendChild(trElt);
            }
            else
            {

                foreach (var item in synthese.dispositifsMedicaux)
                {
                    int longCode = item.codePatho.Length;
                    trElt = document.CreateElement("tr", hl7Uri);
                    // The table shows the start date day first, while the coded entry below writes
                    // it as yyyyMMdd.
                    createBasicSubElement(document, trElt, "td", item.datePatho.ToString("dd/MM/yyyy"), "");
                    createBasicSubElement(document, trElt, "td", item.nomPatho, "");
                    createBasicSubElement(document, trElt, "td", item.codePatho, "");
                    createBasicSubElement(document, trElt, "td", item.commentaire, "");
                    tbodyELt.AppendChild(trElt);
                }
            }
            tableElt.AppendChild(tbodyELt);
            var textElt = document.CreateElement("text", hl7Uri);
            textElt.AppendChild(tableElt);
            sectionElt.AppendChild(textElt);
            // Mirrors the table branch: with no device, a single entry is built from a freshly
            // constructed clUnePathologie, so the section still holds one coded entry next to the
            // placeholder row.
            if (synthese.dispositifsMedicaux.Count == 0)
            {
                clUnePathologie  antc = new clUnePathologie();
                ajouterDispositifMedical(document, sectionElt, antc);
            }
            else
            {
                foreach (var item in synthese.dispositifsMedicaux)
                {
                    ajouterDispositifMedical(document, sectionElt, item);
                }
            }

            xmlElement.AppendChild(sectionElt);
            bodyElt.AppendChild(xmlElement);
        }

        /// <summary>
        /// Appends one entry holding a supply act for a single device: two template ids, a fresh
        /// GUID id, a narrative reference, the start date as an IVL_TS effectiveTime, and a DEV
        /// participant whose playingDevice carries either the EMDN code or a null code. The
        /// reference value is built from indexReferenceText as it stands; this method does not
        /// advance the counter.
        /// </summary>
        private void ajouterDispositifMedical(XmlDocument document, XmlElement sectionElt, clUnePathologie ant)
        {
            // Entry Disposifit Médical
            var entryElt = document.CreateElement("entry", hl7Uri);
            var supplyElt = document.CreateElement("supply", hl7Uri);
            var typeCodeAttr = document.CreateAttribute("classCode");
            typeCodeAttr.Value = "SPLY";
            supplyElt.Attributes.Append(typeCodeAttr);
            typeCodeAttr = document.CreateAttribute("moodCode");
            typeCodeAttr.Value = "EVN";
            supplyElt.Attributes.Append(typeCodeAttr);
            var dmTemplateElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.34");
            supplyElt.AppendChild(dmTemplateElt);
            var synthD23TemplateElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.20");
            supplyElt.AppendChild(synthD23TemplateElt);
            var idElt = document.CreateElement("id", hl7Uri);
            var idRootAttr = document.CreateAttribute("root");
            // Guid.NewGuid().ToString() gives the hyphenated 36-character form, upper-cased here,
            // so each call produces a distinct id.
            idRootAttr.Value = Guid.NewGuid().ToString().ToUpper();
            idElt.Attributes.Append(idRootAttr);
            supplyElt.AppendChild(idElt);

            var textDmElt = document.CreateElement("text", hl7Uri);
            var refElt = document.CreateElement("reference", hl7Uri);
            typeCodeAttr = document.CreateAttribute("value");
            // PadLeft(4,'0') turns 7 into "#vsm0007". Larger values are not cut: 12345 gives
            // "#vsm12345".
            typeCodeAttr.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
            refElt.Attributes.Append(typeCodeAttr);
            textDmElt.AppendChild(refElt);
            supplyElt.AppendChild(textDmElt);

            var stElt = creerEffectiveTime(document, ant.datePatho.ToString("yyyyMMdd"), "", false);
            // CreateAttribute with a prefixed name and the schema-instance namespace writes
            // xsi:type and ties the xsi prefix to that namespace when the XML is written.
            typeCodeAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            typeCodeAttr.Value = "IVL_TS";
            stElt.Attributes.Append(typeCodeAttr);
            supplyElt.AppendChild(stElt);
            var participantElt = document.CreateElement("participant", hl7Uri);
            typeCodeAttr = document.CreateAttribute("typeCode");
            typeCodeAttr.Value = "DEV";
            participantElt.Attributes.Append(typeCodeAttr);
            var participantRoleElt = document.CreateElement("participantRole", hl7Uri);
            typeCodeAttr = document.CreateAttribute("classCode");
            typeCodeAttr.Value = "MANU";
            participantRoleElt.Attributes.Append(typeCodeAttr);

            var participantRoleIdElt = document.CreateElement("id", hl7Uri);
            // The role id is always declared unknown, through nullFlavor UNK.
            typeCodeAttr = document.CreateAttribute("nullFlavor");
            typeCodeAttr.Value = "UNK";
            participantRoleIdElt.Attributes.Append(typeCodeAttr);
            participantRoleElt.AppendChild(participantRoleIdElt);

            var playingDeviceElt = document.CreateElement("playingDevice", hl7Uri);
            typeCodeAttr = document.CreateAttribute("classCode");
            typeCodeAttr.Value = "DEV";
            playingDeviceElt.Attributes.Append(typeCodeAttr);
            typeCodeAttr = document.CreateAttribute("determinerCode");
            typeCodeAttr.Value = "INSTANCE";
            playingDeviceElt.Attributes.Append(typeCodeAttr);
            // An empty device name selects a code element with nullFlavor NA instead of a coded
            // value, so codePatho is not read in that case.
            if (ant.nomPatho.Length == 0)
            {
                var categoryElt = document.CreateElement("code", hl7Uri);
                typeCodeAttr = document.CreateAttribute("nullFlavor");
                typeCodeAttr.Value = "NA";
                categoryElt.Attributes.Append(typeCodeAttr);
                playingDeviceElt.AppendChild(categoryElt);
            }
            else
            {
                // The code, display name, code system OID and code system name are passed in that
                // order; the last argument names the element to create.
                creerCodeElement(document, playingDeviceElt, ant.codePatho, ant.nomPatho, "1.2.250.1.213.2.68", "EMDN", "code");

            }
            participantRoleElt.AppendChild(playingDeviceElt);
            participantElt.AppendChild(participantRoleElt);
            supplyElt.AppendChild(participantElt);
            entryElt.AppendChild(supplyElt);
            sectionElt.AppendChild(entryElt);
        }

        /// <summary>
        /// Wraps the treatments in an outer section with its own template id, constant id, LOINC
        /// code and title. It leaves the content to ajouterTraitementsStructures, which appends
        /// either an empty text element or a nested component/section inside this one.
        /// </summary>
        private void ajouterTraitementsAuLongCours(XmlDocument document, XmlElement bodyElt, clPathologies synthese)
        {
            var xmlElement = document.CreateElement("component", hl7Uri);
            var sectionElt = document.CreateElement("section", hl7Uri);
            var sectionTemplateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.32");
            sectionElt.AppendChild(sectionTemplateIdElt);
            var sectionIdElt = creerIdElement(document, "da4ef1bf-50f0-42e0-b96a-c7716e28b41c");
            sectionElt.AppendChild(sectionIdElt);
            creerCodeElement(document, sectionElt, "18776-5", "Plan de traitement", "2.16.840.1.113883.6.1", "LOINC", "code");
            var sectionTitleElt = document.CreateElement("title", hl7Uri);
            sectionTitleElt.InnerText = "Traitements au long cours";
            sectionElt.AppendChild(sectionTitleElt);

            // Passing sectionElt here nests the structured treatment section one level down,
            // whereas ajoutDocumentIPS passes the body itself.
            ajouterTraitementsStructures(document, sectionElt, synthese);
            xmlElement.AppendChild(sectionElt);
            bodyElt.AppendChild(xmlElement);
        }

        /// <summary>
        /// Builds a single text element that lists every long-term treatment as plain lines: the
        /// drug name, then the dosage flattened to one line when there is one, with br elements
        /// between items. An empty list produces an empty text element.
        /// </summary>
        private void ajouterTraitementsNonStructures(XmlDocument document, XmlElement sectionElt, clPathologies synthese)
        {
            var textElt = document.CreateElement("text", hl7Uri);
            var first = true;
            foreach (var item in synthese.traitementAuLongCours)
            {

                string medicament = item.medicament;
                if (item.posologie.Length > 0)
                {
                    var posologie = item.posologie;
                    // CRLF pairs are reduced to LF first so that each line break becomes exactly
                    // one space: "1 cp\r\nle soir" becomes "1 cp le soir" rather than getting two
                    // spaces.
                    posologie = posologie.Replace("\r\n", "\n");
                    posologie = posologie.Replace("\n", " ");
                    medicament += " " + posologie;
                }
                if (first)
                {
                    // Setting InnerText on the still-empty element creates its first text node.
                    // Later items must append nodes, because assigning InnerText again would
                    // replace everything already written.
                    textElt.InnerText = medicament;
                    first = false;
                }
                else
                {
                    var br = document.CreateElement("br", hl7Uri);
                    textElt.AppendChild(br);
                    textElt.AppendChild(document.CreateTextNode(medicament));
                }

            }

            sectionElt.AppendChild(textElt);
        }

        /// <summary>
        /// Appends one entry (typeCode DRIV) containing a substanceAdministration for one
        /// treatment. It holds template ids, a GUID id, the DRUG act code, a narrative reference,
        /// the status, a start/end interval, a daily period, the dose range, an unknown rate, an
        /// empty max dose, and the consumable with its CIS-coded product. Each call advances
        /// indexReferenceText by two: one for the entry text and one for the product's original
        /// text.
        /// </summary>
        private void ajouterTraitementStructure(XmlDocument document, XmlElement sectionSubElt, clTraitementAuLongCours traitementAuLongCours)
        {

            XmlAttribute attr;
            // Entry
            var entryElt = document.CreateElement("entry", hl7Uri);
            attr = document.CreateAttribute("typeCode");
            attr.Value = "DRIV";
            entryElt.Attributes.Append(attr);

            // Subsanceadministration
            var subsanceadministrationElt = document.CreateElement("substanceAdministration", hl7Uri);
            attr = document.CreateAttribute("classCode");
            attr.Value = "SBADM";
            subsanceadministrationElt.Attributes.Append(attr);
            attr = document.CreateAttribute("moodCode");
            attr.Value = "EVN";
            subsanceadministrationElt.Attributes.Append(attr);
            /*
            			<!-- Si le médicament est encore à prendre -->
            			negationInd="false"
            			
            			<!-- Si le médicament est à ne pas prendre -->
            			negationInd="true"            
            */
            attr = document.CreateAttribute("negationInd");
            // A treatment that is not valide is written with negationInd true, which records the
            // drug as not to be taken; a valid one gives false.
            attr.Value = traitementAuLongCours.valide ? "false" : "true";
            subsanceadministrationElt.Attributes.Append(attr);

            var templText = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.24");
            subsanceadministrationElt.AppendChild(templText);
            var templText2 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.7");
            subsanceadministrationElt.AppendChild(templText2);
            var templText3 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.7.1");
            subsanceadministrationElt.AppendChild(templText3);
            // The fourth template id is added only for the IPS and CSE variants; other variants
            // carry three.
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
            {
                var templText4 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.42");
                subsanceadministrationElt.AppendChild(templText4);
            }
            // Entry->Substanceadministration->Id
            var entryIdElt = document.CreateElement("id", hl7Uri);
            attr = document.CreateAttribute("root");
            // Each entry gets a fresh GUID in upper case, so every entry has its own id root.
            attr.Value = Guid.NewGuid().ToString().ToUpper();
            entryIdElt.Attributes.Append(attr);
            subsanceadministrationElt.AppendChild(entryIdElt);

            //  Entry->Substanceadministration->Code
            creerCodeElement(document, subsanceadministrationElt, "DRUG", "Médicament", "2.16.840.1.113883.5.4", "HL7:ActCode", "code");


            //  Entry->Substanceadministration->refrence value="#v4"
            var textElt1 = document.CreateElement("text", hl7Uri);
            var refElt = document.CreateElement("reference", hl7Uri);
            attr = document.CreateAttribute("value");
            // Reads the shared counter and then increments it. With indexReferenceText at 7, this
            // reference is "#vsm0007", the product's original text below gets "#vsm0008", and the
            // next caller starts at 9.
            attr.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
            indexReferenceText += 1;
            refElt.Attributes.Append(attr);
            textElt1.AppendChild(refElt);
            subsanceadministrationElt.AppendChild(textElt1);

            //  Entry->Substanceadministration->statusCode code="completed">
            var statusCodeElt = document.CreateElement("statusCode", hl7Uri);
            attr = document.CreateAttribute("code");

            //    <!-- Si le médicament a une date de fin -->
            //    <v4:statusCode code="completed"/>
            //
            //    <!-- Si le médicament n'a pas de date de fin -->
            //    <v4:statusCode code="active"/>
            attr.Value = "completed";

            statusCodeElt.Attributes.Append(attr);
            subsanceadministrationElt.AppendChild(statusCodeElt);

            // Entry->Substanceadministration->effectiveTime xsi:type="IVL_TS">
            string dateFin = "";
            // The end date is formatted as yyyyMMdd. The value 00010101, which a default DateTime
            // prints, is turned back into an empty string so the interval is written without an
            // end.
            if (traitementAuLongCours.dateFin != null)
            {
                dateFin = traitementAuLongCours.dateFin.ToString("yyyyMMdd");
                if (dateFin == "00010101") dateFin = "";
            }
            // dateDebut is passed as it is, without date formatting, unlike dateFin.
            var effectiveTime1 = creerEffectiveTime(document, traitementAuLongCours.dateDebut, dateFin, true);
            attr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            attr.Value = "IVL_TS";
            effectiveTime1.Attributes.Append(attr);
            subsanceadministrationElt.AppendChild(effectiveTime1);

            //  Entry->Substanceadministration->effectiveTime xsi:type="PIVL_TS" operator="A">   /period value="1" unit="d" />
            var effectiveTime2 = document.CreateElement("effectiveTime", hl7Uri);
            attr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            attr.Value = "PIVL_TS";
            effectiveTime2.Attributes.Append(attr);
            attr = document.CreateAttribute("operator");
            attr.Value = "A";
            effectiveTime2.Attributes.Append(attr);
            var periodElt = document.CreateElement("period", hl7Uri);
            attr = document.CreateAttribute("value");
            attr.Value = "1";
            periodElt.Attributes.Append(attr);
            attr = document.CreateAttribute("unit");
            attr.Value = "d";
            periodElt.Attributes.Append(attr);
            effectiveTime2.AppendChild(periodElt);
            subsanceadministrationElt.AppendChild(effectiveTime2);

            //  Entry->Substanceadministration->doseQuantity value="1">  <low value="1" />   <high value="1" />
            var doseQuantityElt = document.CreateElement("doseQuantity", hl7Uri);
            attr = document.CreateAttribute("value");
            // ToString uses the current culture, so under a French culture 1.5 prints as "1,5".
            // Replacing the comma yields "1.5", the dot form used for XML numbers. The
            // doseQuantity value and its low bound both come from quantiteMin.
            attr.Value = traitementAuLongCours.quantiteMin.ToString().Replace(",", ".");
            doseQuantityElt.Attributes.Append(attr);
            //     low value="1" />
            var lowElt = document.CreateElement("low", hl7Uri);
            attr = document.CreateAttribute("value");
            attr.Value = traitementAuLongCours.quantiteMin.ToString().Replace(",", ".");
            lowElt.Attributes.Append(attr);
            doseQuantityElt.AppendChild(lowElt);
            //     high value="1" />
            var highElt = document.CreateElement("high", hl7Uri);
            attr = document.CreateAttribute("value");
            attr.Value = traitementAuLongCours.quantiteMax.ToString().Replace(",", ".");
            highElt.Attributes.Append(attr);
            doseQuantityElt.AppendChild(highElt);
            subsanceadministrationElt.AppendChild(doseQuantityElt);


            //  Entry->Subsanceadministration->rateQuantity nullFlavor="NAV"
            var rateQuantityElt = document.CreateElement("rateQuantity", hl7Uri);
            attr = document.CreateAttribute("nullFlavor");
            attr.Value = "NAV";
            rateQuantityElt.Attributes.Append(attr);
            subsanceadministrationElt.AppendChild(rateQuantityElt);


            //  Entry->Subsanceadministration->maxDoseQuantity
            var maxDoseQuantityElt = document.CreateElement("maxDoseQuantity", hl7Uri);
            var numeratorElt = document.CreateElement("numerator", hl7Uri);
            maxDoseQuantityElt.AppendChild(numeratorElt);
            var denominatorElt = document.CreateElement("denominator", hl7Uri);
            maxDoseQuantityElt.AppendChild(denominatorElt);
            subsanceadministrationElt.AppendChild(maxDoseQuantityElt);

            //  Entry->Substanceadministration-> Consumable
            var consumableElt = document.CreateElement("consumable", hl7Uri);
            // The CSE variant leaves the consumable without a typeCode attribute; every other
            // variant writes CSM.
            if (_butCDA != butCDA.pourCSE)
            {
                attr = document.CreateAttribute("typeCode");
                attr.Value = "CSM";
                consumableElt.Attributes.Append(attr);
            }

            var manufacturedProductElt = document.CreateElement("manufacturedProduct", hl7Uri);
            var templText6 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.53");
            manufacturedProductElt.AppendChild(templText6);
            var templText7 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.7.2");
            manufacturedProductElt.AppendChild(templText7);
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
            {
                var templText8 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.43");
                manufacturedProductElt.AppendChild(templText8);
            }

            var manufacturedMaterialElt = document.CreateElement("manufacturedMaterial", hl7Uri);

            // Leading zeros are removed before coding: "00123456" becomes "123456". A code made
            // only of zeros becomes an empty string.
            var code = traitementAuLongCours.code.TrimStart(new char[] { '0' });  // Pour enlever les 0 en début de code.
            creerCodeElement(document, manufacturedMaterialElt, code, traitementAuLongCours.medicament, "1.2.250.1.213.2.3.1", "CIS", "code");

            //  Entry->Substanceadministration-> Consumable->ManufacturedProduct ->ManufacturedMaterial ->OriginalText
            var originalTextElt = document.CreateElement("originalText", hl7Uri);
            attr = document.CreateAttribute("mediaType");
            attr.Value = "text/plain";
            originalTextElt.Attributes.Append(attr);
            //  Entry->Substanceadministration-> Consumable->ManufacturedProduct ->ManufacturedMaterial ->OriginalText ->reference value="#v532">
            var refElt2 = document.CreateElement("reference", hl7Uri);
            attr = document.CreateAttribute("value");
            attr.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
            indexReferenceText += 1;
            refElt2.Attributes.Append(attr);
            originalTextElt.AppendChild(refElt2);

            // FirstChild is meant to be the code element appended just above to the still-empty
            // material element, so originalText ends up inside that code. This relies on
            // creerCodeElement adding its element as the first child.
            manufacturedMaterialElt.FirstChild.AppendChild(originalTextElt);

            // The name element depends on the variant: IPS writes the drug name, CSE writes an
            // empty name with nullFlavor NA, and any other variant omits it.
            if (_butCDA == butCDA.pourIPS)
            {
                var nameElt = document.CreateElement("name", hl7Uri);
                nameElt.InnerText = traitementAuLongCours.medicament;
                manufacturedMaterialElt.AppendChild(nameElt);
            }
            // Pour ANS, la tag name en NA (null)
            else if (_butCDA == butCDA.pourCSE)
            {
                var nameElt = document.CreateElement("name", hl7Uri);
                attr = document.CreateAttribute("nullFlavor");
                attr.Value = "NA";
                nameElt.Attributes.Append(attr);
                manufacturedMaterialElt.AppendChild(nameElt);
            }

            manufacturedProductElt.AppendChild(manufacturedMaterialElt);
            consumableElt.AppendChild(manufacturedProductElt);
            subsanceadministrationElt.AppendChild(consumableElt);

            entryElt.AppendChild(subsanceadministrationElt);
            sectionSubElt.AppendChild(entryElt);

        }

        /// <summary>
        /// Builds the structured treatment section and appends it, inside a new component, to
        /// sectionElt, which may be a structuredBody or an outer section. Outside IPS, an empty
        /// treatment list only adds an empty text element and returns. In IPS the full section is
        /// always built, with a placeholder row and one entry made from a blank
        /// clTraitementAuLongCours.
        /// </summary>
        private void ajouterTraitementsStructures(XmlDocument document, XmlElement sectionElt, clPathologies synthese)
        {
            if (synthese.traitementAuLongCours.Count == 0 && _butCDA != butCDA.pourIPS)
            {
                // A handle mais Pour Secure Exchange les sections sont obligatoires.
                var xtextElt = document.CreateElement("text", hl7Uri);
                sectionElt.AppendChild(xtextElt);
                return;
            }

            var xmlElement = document.CreateElement("component", hl7Uri);
            var sectionElt2 = document.CreateElement("section", hl7Uri);

            // The CSE variant codes this section as administered medications and gives it a title.
            // The other variants use the medication history code and a title marked nullFlavor
            // NAV, and IPS adds one more template id.
            if (_butCDA == butCDA.pourCSE)
            {
                var sectionTemplateIdElt = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.21");
                sectionElt2.AppendChild(sectionTemplateIdElt);
                var templateId2Elt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.145");
                sectionElt2.AppendChild(templateId2Elt);
                creerCodeElement(document, sectionElt2, "18610-6", "Traitements administrés", "2.16.840.1.113883.6.1", "LOINC", "code");
                var sectionTitleElt2 = document.CreateElement("title", hl7Uri);
                sectionTitleElt2.InnerText = "Médicaments administrés";
                sectionElt2.AppendChild(sectionTitleElt2);
            }
            else
            {
                var sectionTemplateIdElt = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.8");
                sectionElt2.AppendChild(sectionTemplateIdElt);
                var sectionTemplateIdElt2 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.19");
                sectionElt2.AppendChild(sectionTemplateIdElt2);
                if (_butCDA == butCDA.pourIPS)
                {
                    var templateId2Elt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.143");
                    sectionElt2.AppendChild(templateId2Elt);
                }
                creerCodeElement(document, sectionElt2, "10160-0", "Historique de la prise médicamenteuse", "2.16.840.1.113883.6.1", "LOINC", "code");

                var sectionTitleElt = document.CreateElement("title", hl7Uri);
                XmlAttribute attr = document.CreateAttribute("nullFlavor");
                attr.Value = "NAV";
                sectionTitleElt.Attributes.Append(attr);
                sectionElt2.AppendChild(sectionTitleElt);

            }

            // Section texte
            var textElt = document.CreateElement("text", hl7Uri);
            var tableElt3 = document.CreateElement("table", hl7Uri);

            var theadElt = document.CreateElement("thead", hl7Uri);
            var trElt = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, trElt, "th", "Date de début", "");
            createBasicSubElement(document, trElt, "th", "Date de fin", "");
            createBasicSubElement(document, trElt, "th", "Médicament", "");
            createBasicSubElement(document, trElt, "th", "Posologie", "");
            theadElt.AppendChild(trElt);
            tableElt3.AppendChild(theadElt);

            var tbodyELt = document.CreateElement("tbody", hl7Uri);
            // This branch runs with an empty list only in IPS. The row of four empty cells keeps
            // the tbody from being empty.
            if (synthese.traitementAuLongCours.Count == 0)
            {
                // Les div ne sont pas aceptées,
                trElt = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, trElt, "td", "", "");
                createBasicSubElement(document, trElt, "td", "", "");
                createBasicSubElement(document, trElt, "td", "", "");
                createBasicSubElement(document, trElt, "td", "", "");
                tbodyELt.AppendChild(trElt);
            }
            else
            {
                foreach (var item in synthese.traitementAuLongCours)
                {
                    // In the table a missing end date shows as "-", whereas the entry built later
                    // leaves it empty.
                    string dateFin = "-";
                    if (item.dateFin != null)
                    {
                        dateFin = item.dateFin.ToString("yyyyMMdd");
                        if (dateFin == "00010101") dateFin = "-";
                    }
                    trElt = document.CreateElement("tr", hl7Uri);
                    createBasicSubElement(document, trElt, "td", item.dateDebut, "");
                    createBasicSubElement(document, trElt, "td", dateFin, "");
                    createBasicSubElement(document, trElt, "td", item.medicament, "");
                    createBasicSubElement(document, trElt, "td", item.posologie, "");
                    tbodyELt.AppendChild(trElt);
                }

            }
            tableElt3.AppendChild(tbodyELt);

            textElt.AppendChild(tableElt3);
            sectionElt2.AppendChild(textElt);
            // Table rows and entries come from the same list in the same order. Each
            // ajouterTraitementStructure call moves indexReferenceText forward by two.
            if (synthese.traitementAuLongCours.Count == 0)
            {
                clTraitementAuLongCours traitementAuLongCoursT = new clTraitementAuLongCours();
                ajouterTraitementStructure(document, sectionElt2, traitementAuLongCoursT);
            }
            else
            {
                foreach (var item in synthese.traitementAuLongCours)
                {
                    ajouterTraitementStructure(document, sectionElt2, item);
                }
            }
            xmlElement.AppendChild(sectionElt2);
            sectionElt.AppendChild(xmlElement);
        }


        /// <summary>
        /// Assembles the IPS body: one structuredBody inside a component, filled by the section
        /// builders in the order called here, which is the order the sections take in the document.
        /// </summary>
        private void ajoutDocumentIPS(XmlDocument document, XmlElement eltDoc, clPathologies synthese)
        {
            var xmlElement = document.CreateElement("component", hl7Uri);
            var bodyElt = document.CreateElement("structuredBody", hl7Uri);
            var bodyTextElt = document.CreateElement("text", hl7Uri);

            ajouterPathologiesEnCours(document, bodyElt, synthese.pathologies, bodyTextElt);

            ajouterAntecedentsMedicaux(document, bodyElt, synthese.antecedantsMedicaux, bodyTextElt);

            ajouterAntecedentsChirurgicaux(document, bodyElt, synthese.antecedantsChirurgicaux, bodyTextElt);

            ajouterAllergies(document, bodyElt, synthese.allergies, bodyTextElt);

            // The body element is passed directly, so the treatment component is a direct child of
            // structuredBody. Because this is the IPS path, the section is built even when the
            // list is empty.
            ajouterTraitementsStructures(document, bodyElt, synthese);

            ajouterDispositifsMedicaux(document, bodyElt, synthese);

            ajouterPointsDeVigilance(document, bodyElt, synthese);

            ajouterModeDeVie(document, bodyElt, synthese.facteursDeRisqueModeDeVie);

            ajouterFacteursPro(document, bodyElt, synthese.facteursDeRisqueProfessionnels);

            ajouterAntecedentsFamiliaux(document, bodyElt, synthese.antecedantsFamiliaux);

            xmlElement.AppendChild(bodyElt);
            eltDoc.AppendChild(xmlElement);
        }


        /// <summary>
        /// Assembles the synthesis body from three builders in order: pathologies with risk
        /// factors, points of vigilance, then long-term treatments wrapped in their own outer
        /// section.
        /// </summary>
        private void ajoutDocumentSynthese(XmlDocument document, XmlElement eltDoc, clPathologies synthese)
        {
            var xmlElement = document.CreateElement("component", hl7Uri);
            var bodyElt = document.CreateElement("structuredBody", hl7Uri);

            ajouterPathologiesEnCoursEtFacteursDeRisque(document, bodyElt, synthese);

            ajouterPointsDeVigilance(document, bodyElt, synthese);

            ajouterTraitementsAuLongCours(document, bodyElt, synthese);


            xmlElement.AppendChild(bodyElt);
            eltDoc.AppendChild(xmlElement);
        }


        /// <summary>
        /// Builds the TROD body: one results section whose table lists every test, then one coded
        /// observation per test (LOINC test code, coded result, test time) pointing back to its
        /// result cell, with the test kit as device participant and the comment when there is one.
        /// </summary>
        private void ajoutDocumentTROD(XmlDocument document, XmlElement eltDoc, System.Collections.Generic.List<clTROD> trod)
        {
            XmlAttribute attr;
            var xmlElement = document.CreateElement("component", hl7Uri);
            var bodyElt = document.CreateElement("structuredBody", hl7Uri);
            var componentElt = document.CreateElement("component", hl7Uri);
            var sectionElt = document.CreateElement("section", hl7Uri);
            sectionElt.AppendChild(creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.28"));
            // The section id is a fresh GUID on every call, unlike the fixed ids of the device and
            // treatment sections.
            sectionElt.AppendChild(creerIdElement(document, Guid.NewGuid().ToString().ToUpper()));
            creerCodeElement(document, sectionElt, "30954-2", "Résultats d'examens", "2.16.840.1.113883.6.1", "LOINC", "code");
            createBasicSubElement(document, sectionElt, "title", "Tests rapides d'orientation diagnostique");

            var textElt = document.CreateElement("text", hl7Uri);
            var tableElt = document.CreateElement("table", hl7Uri);
            var theadElt = document.CreateElement("thead", hl7Uri);
            var trElt = document.CreateElement("tr", hl7Uri);
            // There are seven headers, and each test row below adds exactly seven cells in the
            // same order.
            foreach (string entete in new string[] { "Test", "Résultat", "Date", "Dispositif", "Lot", "Péremption", "Commentaire" })
                createBasicSubElement(document, trElt, "th", entete);
            theadElt.AppendChild(trElt);
            tableElt.AppendChild(theadElt);
            var tbodyElt = document.CreateElement("tbody", hl7Uri);
            // tbody is attached before the loop and filled in place, so an empty list yields a
            // header-only table and no entries.
            tableElt.AppendChild(tbodyElt);
            textElt.AppendChild(tableElt);
            sectionElt.AppendChild(textElt);

            foreach (clTROD test in trod)
            {
                // Each test takes one value of the shared counter. At 12 the reference is
                // "trod0012" and the comment cell uses "trod0012c". These ids carry no "#"; the
                // entry's reference adds it.
                string reference = "trod" + indexReferenceText.ToString().PadLeft(4, '0');
                indexReferenceText++;

                trElt = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, trElt, "td", test.libelleTROD);
                // The result cell receives the reference as its id, which is what the
                // observation's text reference targets.
                creerContentIdTd(document, trElt, reference, test.libelleResultat);
                createBasicSubElement(document, trElt, "td", test.dateTROD.ToString("dd/MM/yyyy HH:mm"));
                // Trim removes the joining space when either the maker or the reference is empty.
                createBasicSubElement(document, trElt, "td", (test.fabricant + " " + test.reference).Trim());
                createBasicSubElement(document, trElt, "td", test.numLot);
                createBasicSubElement(document, trElt, "td", test.datePeremption);
                // A null or empty comment gives a plain empty cell and no comment element in the
                // entry, so the "c" id exists only when something points to it.
                bool avecCommentaire = !string.IsNullOrEmpty(test.commentaire);
                if (avecCommentaire)
                    creerContentIdTd(document, trElt, reference + "c", test.commentaire);
                else
                    createBasicSubElement(document, trElt, "td", "");
                tbodyElt.AppendChild(trElt);

                var entryElt = document.CreateElement("entry", hl7Uri);
                var observationElt = document.CreateElement("observation", hl7Uri);
                attr = document.CreateAttribute("classCode");
                attr.Value = "OBS";
                observationElt.Attributes.Append(attr);
                attr = document.CreateAttribute("moodCode");
                attr.Value = "EVN";
                observationElt.Attributes.Append(attr);
                observationElt.AppendChild(creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13"));
                // The test's own id is kept when it has one; otherwise a fresh GUID is used.
                observationElt.AppendChild(creerIdElement(document, string.IsNullOrEmpty(test.id) ? Guid.NewGuid().ToString().ToUpper() : test.id));
                // A null code or label becomes an empty string before the code element is built.
                creerCodeElement(document, observationElt, test.codeLoinc ?? "", test.libelleTROD ?? "", "2.16.840.1.113883.6.1", "LOINC", "code");

                var textObsElt = document.CreateElement("text", hl7Uri);
                var refElt = document.CreateElement("reference", hl7Uri);
                attr = document.CreateAttribute("value");
                attr.Value = "#" + reference;
                refElt.Attributes.Append(attr);
                textObsElt.AppendChild(refElt);
                observationElt.AppendChild(textObsElt);

                var statusElt = document.CreateElement("statusCode", hl7Uri);
                attr = document.CreateAttribute("code");
                attr.Value = "completed";
                statusElt.Attributes.Append(attr);
                observationElt.AppendChild(statusElt);

                var effectiveTimeElt = document.CreateElement("effectiveTime", hl7Uri);
                attr = document.CreateAttribute("value");
                // The test time is written to the second as yyyyMMddHHmmss, while the table shows
                // it only to the minute.
                attr.Value = test.dateTROD.ToString("yyyyMMddHHmmss");
                effectiveTimeElt.Attributes.Append(attr);
                observationElt.AppendChild(effectiveTimeElt);

                // The result is coded in SNOMED CT and typed CD through xsi:type; here too, a null
                // code or label becomes an empty string.
                var valueElt = creerCodeElementRet(document, test.codeResultat ?? "", test.libelleResultat ?? "", "2.16.840.1.113883.6.96", "SNOMED CT", "value");
                attr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                attr.Value = "CD";
                valueElt.Attributes.Append(attr);
                observationElt.AppendChild(valueElt);

                // The test kit: its UDI as id, its maker and reference as model name.
                var participantElt = document.CreateElement("participant", hl7Uri);
                attr = document.CreateAttribute("typeCode");
                attr.Value = "DEV";
                participantElt.Attributes.Append(attr);
                var participantRoleElt = document.CreateElement("participantRole", hl7Uri);
                attr = document.CreateAttribute("classCode");
                attr.Value = "MANU";
                participantRoleElt.Attributes.Append(attr);
                // The UDI id is added only when the test carries one; otherwise participantRole
                // has no id child.
                if (!string.IsNullOrEmpty(test.codeUDI_TROD))
                {
                    var idElt = creerIdElement(document, "1.3.160");
                    attr = document.CreateAttribute("extension");
                    attr.Value = test.codeUDI_TROD;
                    idElt.Attributes.Append(attr);
                    participantRoleElt.AppendChild(idElt);
                }
                var deviceElt = document.CreateElement("playingDevice", hl7Uri);
                createBasicSubElement(document, deviceElt, "manufacturerModelName", (test.fabricant + " " + test.reference).Trim());
                participantRoleElt.AppendChild(deviceElt);
                participantElt.AppendChild(participantRoleElt);
                observationElt.AppendChild(participantElt);

                // The comment element refers to the same "c"-suffixed id as the comment cell built
                // above.
                if (avecCommentaire)
                    creerCommentaireElement(document, observationElt, "", reference + "c");

                entryElt.AppendChild(observationElt);
                sectionElt.AppendChild(entryElt);
            }

            componentElt.AppendChild(sectionElt);
            bodyElt.AppendChild(componentElt);
            xmlElement.AppendChild(bodyElt);
            eltDoc.AppendChild(xmlElement);
        }

        /// <summary>
        /// Builds an unstructured body: the file at path, base64-encoded, with the MIME type its
        /// extension gives (a .pdf is sent as application/pdf).
        /// </summary>
        private void ajoutDocumentNonStructure(XmlDocument document, XmlElement eltDoc, string path)
        {
            // The file goes into a nonXMLBody text element rather than a structuredBody.
            // File.ReadAllBytes reads the whole file into memory at once and throws if the path
            // cannot be read.
            var xmlElement = document.CreateElement("component", hl7Uri);
            var bodyElt = document.CreateElement("nonXMLBody", hl7Uri);
            var textElt = document.CreateElement("text", hl7Uri);
            XmlAttribute attr = document.CreateAttribute("mediaType");
            // Path.GetExtension keeps the leading dot, so getTypeFromExtension receives ".pdf"
            // rather than "pdf".
            attr.Value = getTypeFromExtension(System.IO.Path.GetExtension(path));
            textElt.Attributes.Append(attr);
            attr = document.CreateAttribute("representation");
            attr.Value = "B64";
            textElt.Attributes.Append(attr);
            // Base64 grows the content by a third, since every 3 bytes become 4 characters: a
            // 300-byte file becomes 400 characters.
            textElt.InnerText = Convert.ToBase64String(System.IO.File.ReadAllBytes(path));
            bodyElt.AppendChild(textElt);
            xmlElement.AppendChild(bodyElt);
            eltDoc.AppendChild(xmlElement);
        }
    }
}
