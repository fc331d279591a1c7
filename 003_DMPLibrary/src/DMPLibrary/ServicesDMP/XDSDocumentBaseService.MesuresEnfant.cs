/*
 * Builds HL7 CDA XML for a child-measures document, using XmlDocument elements in the hl7Uri
 * namespace. Two private builders each append one section component to a given parent: a care-plan
 * section with narrative rows and one encounter entry per meeting, and a psychomotor-development
 * section with boolean and month-count observations. In each builder the human-readable table is
 * built first and its cells get ID attributes, and the coded entries that follow point back to
 * those IDs through text/reference values prefixed with "#". The public builder sets the shared
 * _butCDA field, assembles the common document parts through helper calls, and fills the
 * structured body with vital signs. A lookup helper returns a vital sign's state by its code.
 */
using static DMPLibrary.Tools.CDAReader;
using System;
using System.Collections.Generic;
using System.Xml;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        /// <summary>
        /// Appends to eltDoc a component whose section lists the meetings of the first care plan in
        /// synthese. synthese.planDeSoins must hold at least one plan, or the [0] index throws. A
        /// plan with no Rencontres still yields a section with templates, code, title, an empty
        /// table body and no entries. Only planDeSoins[0] is read, so any later plans are ignored.
        /// </summary>
        private void ajouterPlanDeSoins(XmlDocument document, XmlElement eltDoc, clPathologies synthese)
        {
            XmlElement component = document.CreateElement("component", hl7Uri);
            XmlElement section = document.CreateElement("section", hl7Uri);

            // templates CDA
            XmlElement templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.10");
            section.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.36");
            section.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.158");
            section.AppendChild(templateId);

            // The last argument here is "code", while the encounter qualifier further down passes
            // "value" to the same helper.
            creerCodeElement(document, section, "18776-5", "Plan de soins", "2.16.840.1.113883.6.1", "LOINC", "code");

            XmlElement title = document.CreateElement("title", hl7Uri);
            title.InnerText = "Plan de soins";
            section.AppendChild(title);

            XmlElement txt = document.CreateElement("text", hl7Uri);

            XmlElement tbody;
            XmlElement tr, td, content;
            XmlAttribute att;

            XmlElement table = document.CreateElement("table", hl7Uri);
            // indexReferenceText is a counter on the instance, raised once per table in both
            // section builders of this file.
            indexReferenceText++;
            tbody = document.CreateElement("tbody", hl7Uri);

            // Each meeting gives one row with its place name and a Oui/Non validity cell, plus a
            // second row when it has a comment. The cell IDs use the loop index, so the entry loop
            // below must walk the same list in the same order to reference them.
            for (int i = 0; i < synthese.planDeSoins[0].Rencontres.Count; i++)
            {
                tr = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, tr, "td", synthese.planDeSoins[0].Rencontres[i].lieu.nom, "");
                td = document.CreateElement("td", hl7Uri);
                content = document.CreateElement("content", hl7Uri);
                att = document.CreateAttribute("ID");
                // Format "00" pads the index to at least two digits: i = 3 gives "plan-03", i = 12
                // gives "plan-12", and i = 123 gives "plan-123", so IDs stay unique within the
                // section.
                att.Value = "plan-" + i.ToString("00");
                content.Attributes.Append(att);
                if (synthese.planDeSoins[0].Rencontres[i].valide)
                    content.InnerText = "Oui";
                else
                    content.InnerText = "Non";
                td.AppendChild(content);
                tr.AppendChild(td);
                tbody.AppendChild(tr);

                // commentaire must not be null, because .Length is read. An empty string skips the
                // comment row, and the same test guards the comment reference in the entry loop,
                // which keeps narrative and entries in step.
                if (synthese.planDeSoins[0].Rencontres[i].commentaire.Length > 0)
                {
                    tr = document.CreateElement("tr", hl7Uri);
                    // string.Contains is an ordinal, case-sensitive match anywhere in the place
                    // name. Only names holding that exact phrase get the PMI label; every other
                    // name gets "Commentaire".
                    if (synthese.planDeSoins[0].Rencontres[i].lieu.nom.Contains("Lien avec le médecin de PMI"))
                        createBasicSubElement(document, tr, "td", "Informations éventuelles pour le service de PMI", "");
                    else
                        createBasicSubElement(document, tr, "td", "Commentaire", "");
                    td = document.CreateElement("td", hl7Uri);
                    content = document.CreateElement("content", hl7Uri);
                    att = document.CreateAttribute("ID");
                    // For i = 3 this gives "plan-03-commentaire", the same target later passed to
                    // creerCommentaireElement.
                    att.Value = "plan-" + i.ToString("00") + "-commentaire";
                    content.Attributes.Append(att);
                    content.InnerText = synthese.planDeSoins[0].Rencontres[i].commentaire;
                    td.AppendChild(content);
                    tr.AppendChild(td);
                    tbody.AppendChild(tr);
                }
            }

            table.AppendChild(tbody);
            txt.AppendChild(table);
            // The table is attached before any entry is built, so the section keeps the CDA child
            // order of templateId, code, title, text, then entries.
            section.AppendChild(txt);

            // This second pass over the same Rencontres list builds one entry per meeting, in the
            // same order as the table rows.
            for (int i = 0; i < synthese.planDeSoins[0].Rencontres.Count; i++)
            {
                XmlElement entry = document.CreateElement("entry", hl7Uri);
                // The typeCode attribute is left out only when _butCDA is pourCSE. For any other
                // value, including pourMDE set by the public builder, the entry carries DRIV.
                if (_butCDA != butCDA.pourCSE)
                {
                    att = document.CreateAttribute("typeCode");
                    att.Value = "DRIV";
                    entry.Attributes.Append(att);
                }
                // The encounter is completed before it is wrapped in its entry and added to the
                // section.
                XmlElement encounter = document.CreateElement("encounter", hl7Uri);
                att = document.CreateAttribute("classCode");
                att.Value = "ENC";
                encounter.Attributes.Append(att);
                att = document.CreateAttribute("moodCode");
                att.Value = "ARQ";
                encounter.Attributes.Append(att);

                templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.25");
                encounter.AppendChild(templateId);
                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.14");
                encounter.AppendChild(templateId);
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.58");
                encounter.AppendChild(templateId);

                XmlElement xmlId = document.CreateElement("id", hl7Uri);
                att = document.CreateAttribute("root");
                // A new uppercase GUID is drawn for each encounter, so ids differ between entries
                // and change each time the document is generated.
                att.Value = Guid.NewGuid().ToString().ToUpper();
                xmlId.Attributes.Append(att);
                encounter.AppendChild(xmlId);

                XmlElement xmlCode = document.CreateElement("code", hl7Uri);
                att = document.CreateAttribute("code");
                att.Value = "AMB";
                xmlCode.Attributes.Append(att);
                att = document.CreateAttribute("displayName");
                att.Value = "Ambulatoire (hors établissement)";
                xmlCode.Attributes.Append(att);
                att = document.CreateAttribute("codeSystem");
                att.Value = "2.16.840.1.113883.5.4";
                xmlCode.Attributes.Append(att);

                XmlElement qualifier = document.CreateElement("qualifier", hl7Uri);
                // The qualifier sits inside the encounter's code element. Its code pair comes from
                // the meeting's lieu organisation fields rather than from a fixed value.
                creerCodeElement(document, qualifier, synthese.planDeSoins[0].Rencontres[i].lieu.idOrganisation, 
                                    synthese.planDeSoins[0].Rencontres[i].lieu.nomOrganisation, "1.2.250.1.213.1.1.4.322", 
                                    "TA_ASIP", "value");
                xmlCode.AppendChild(qualifier);
                encounter.AppendChild(xmlCode);

                creerEffectiveTime(document, "", "", false);

                XmlElement xmltxt13 = document.CreateElement("text", hl7Uri);
                XmlElement reference = document.CreateElement("reference", hl7Uri);
                att = document.CreateAttribute("value");
                // The "#" prefix makes this a reference to the content ID set in the table row,
                // e.g. "#plan-03" for the fourth meeting.
                att.Value = "#plan-" + i.ToString("00");
                reference.Attributes.Append(att);
                xmltxt13.AppendChild(reference);
                encounter.AppendChild(xmltxt13);
            
                // No time or priority is read from the meeting; both elements are written with
                // nullFlavor UNK.
                XmlElement xmleffectiveTime = document.CreateElement("effectiveTime", hl7Uri);
                att = document.CreateAttribute("nullFlavor");
                att.Value = "UNK";
                xmleffectiveTime.Attributes.Append(att);
                encounter.AppendChild(xmleffectiveTime);
            
                XmlElement priorityCode = document.CreateElement("priorityCode", hl7Uri);
                att = document.CreateAttribute("nullFlavor");
                att.Value = "UNK";
                priorityCode.Attributes.Append(att);
                encounter.AppendChild(priorityCode);

                // This uses the same condition as the narrative comment row, so the reference
                // passed here always has a matching content ID in the table.
                if (synthese.planDeSoins[0].Rencontres[i].commentaire.Length > 0)
                {
                    creerCommentaireElement(document, encounter, "", "plan-" + i.ToString("00") + "-commentaire");
                }

                entry.AppendChild(encounter);
                section.AppendChild(entry);
            }

            // The finished section is attached last, so each call adds one component to eltDoc;
            // calling twice adds a second care-plan section.
            component.AppendChild(section);
            eltDoc.AppendChild(component);
        }

        /// <summary>
        /// Appends a psychomotor-development section holding a narrative table and one to three
        /// observations. The neurodevelopment finding is always written. Unless typeDoc is "CS9",
        /// walking-acquired is also written, and the age at walking is added when the month count
        /// is positive.
        /// </summary>
        private void ajouterDeveloppementPsychomoteur(XmlDocument document, XmlElement eltDoc, clPathologies synthese)
        {
            XmlElement component = document.CreateElement("component", hl7Uri);
            XmlElement section = document.CreateElement("section", hl7Uri);

            // templates CDA
            XmlElement templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.7.3.1.1.13.4");
            section.AppendChild(templateId);

            templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.161");
            section.AppendChild(templateId);

            // Unlike the care-plan section, this section gets its own fresh uppercase GUID id,
            // placed after the templateIds and before the code.
            XmlElement xmlId = document.CreateElement("id", hl7Uri);
            XmlAttribute att = document.CreateAttribute("root");
            att.Value = Guid.NewGuid().ToString().ToUpper();
            xmlId.Attributes.Append(att);
            section.AppendChild(xmlId);

            creerCodeElement(document, section, "xx-MCH-PsychoMDev", "Développement psychomoteur", "2.16.840.1.113883.6.1", "LOINC", "code");

            XmlElement title = document.CreateElement("title", hl7Uri);
            title.InnerText = "Développement psychomoteur";
            section.AppendChild(title);


            XmlElement txt = document.CreateElement("text", hl7Uri);

            XmlElement tbody;
            XmlElement tr, td, content;
            XmlElement table = document.CreateElement("table", hl7Uri);
            indexReferenceText++;
            tbody = document.CreateElement("tbody", hl7Uri);

            // diagnostic neurodéveloppement
            tr = document.CreateElement("tr", hl7Uri);
            createBasicSubElement(document, tr, "td", "Repérage troubles du neurodéveloppements", "");
            td = document.CreateElement("td", hl7Uri);
            content = document.CreateElement("content", hl7Uri);
            att = document.CreateAttribute("ID");
            att.Value = "trouble_neurodeveloppement";
            content.Attributes.Append(att);
            // There are three outcomes: troubleRepere false gives "non"; true with orientationPCO
            // gives the orientation sentence; true without it gives "oui".
            if (synthese.troublesPsychomoteurEtDeveloppement.troubleRepere)
            {
                if (synthese.troublesPsychomoteurEtDeveloppement.orientationPCO)
                    content.InnerText = "Orientation vers une plateforme de coordination et d'orientation";
                else
                    content.InnerText = "oui";
            }
            else
                content.InnerText = "non";
            td.AppendChild(content);
            tr.AppendChild(td);
            tbody.AppendChild(tr);

            // "CS9" documents get no walking rows. This test is repeated for the entries below,
            // and both must stay identical or a reference would point to a missing ID.
            if (synthese.typeDoc != "CS9")
            {
                // marche acquise ?
                tr = document.CreateElement("tr", hl7Uri);
                createBasicSubElement(document, tr, "td", "Marche acquise", "");
                td = document.CreateElement("td", hl7Uri);
                content = document.CreateElement("content", hl7Uri);
                att = document.CreateAttribute("ID");
                att.Value = "marche";
                content.Attributes.Append(att);
                // Walking counts as acquired only when nbMoisAcquisitionMarche is above zero. A
                // count of 0 or below gives "Non" and no age row; 11 gives "Oui" and an age row.
                if (synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche > 0)
                    content.InnerText = "Oui";
                else
                    content.InnerText = "Non";
                td.AppendChild(content);
                tr.AppendChild(td);
                tbody.AppendChild(tr);

                // si marche acquise, age acquisition ?
                if (synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche > 0)
                {
                    tr = document.CreateElement("tr", hl7Uri);
                    createBasicSubElement(document, tr, "td", "Age de la marche acquise", "");
                    td = document.CreateElement("td", hl7Uri);
                    content = document.CreateElement("content", hl7Uri);
                    att = document.CreateAttribute("ID");
                    att.Value = "ageMarche";
                    content.Attributes.Append(att);
                    // Convert.ToString writes the month count with no unit, e.g. "11"; the unit
                    // appears only in the coded value.
                    content.InnerText = Convert.ToString(synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche);
                    td.AppendChild(content);
                    tr.AppendChild(td);
                    tbody.AppendChild(tr);
                }
            }

            table.AppendChild(tbody);
            txt.AppendChild(table);
            section.AppendChild(txt);

            // entries
            XmlElement entry = document.CreateElement("entry", hl7Uri);
            // This first entry is written for every document type, matching the neurodevelopment
            // row, which is always present. Its typeCode is always DRIV here, unlike the care-plan
            // entries.
            att = document.CreateAttribute("typeCode");
            att.Value = "DRIV";
            entry.Attributes.Append(att);

            XmlElement observation = document.CreateElement("observation", hl7Uri);
            att = document.CreateAttribute("classCode");
            att.Value = "OBS";
            observation.Attributes.Append(att);
            att = document.CreateAttribute("moodCode");
            att.Value = "EVN";
            observation.Attributes.Append(att);

            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
            observation.AppendChild(templateId);
            templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.48");
            observation.AppendChild(templateId);

            xmlId = document.CreateElement("id", hl7Uri);
            att = document.CreateAttribute("root");
            att.Value = Guid.NewGuid().ToString().ToUpper();
            xmlId.Attributes.Append(att);
            observation.AppendChild(xmlId);

            creerCodeElement(document, observation, "MED-1274", "Repérage troubles du neurodéveloppement", "1.2.250.1.213.1.1.4.322", "TA_ASIP", "code");

            XmlElement xmltxt = document.CreateElement("text", hl7Uri);
            XmlElement reference = document.CreateElement("reference", hl7Uri);
            att = document.CreateAttribute("value");
            att.Value = "#trouble_neurodeveloppement";
            reference.Attributes.Append(att);
            xmltxt.AppendChild(reference);
            observation.AppendChild(xmltxt);

            XmlElement elt = document.CreateElement("statusCode", hl7Uri);
            att = document.CreateAttribute("code");
            att.Value = "completed";
            elt.Attributes.Append(att);
            observation.AppendChild(elt);

            XmlElement value = document.CreateElement("value", hl7Uri);
            // Creating the attribute with a prefix and a namespace URI puts xsi:type in the XML
            // Schema instance namespace, which CDA uses to type the value element; BL marks a
            // boolean.
            att = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            att.Value = "BL";
            value.Attributes.Append(att);
            // The coded value carries only troubleRepere as "true" or "false". orientationPCO
            // changes the narrative text alone.
            if (synthese.troublesPsychomoteurEtDeveloppement.troubleRepere)
            {
                att = document.CreateAttribute("value");
                att.Value = "true";
                value.Attributes.Append(att);
            }
            else
            {
                att = document.CreateAttribute("value");
                att.Value = "false";
                value.Attributes.Append(att);
            }
            observation.AppendChild(value);
            entry.AppendChild(observation);
            section.AppendChild(entry);

            // This must mirror the "CS9" test on the narrative block above, so "#marche" is
            // written only when that row exists.
            if (synthese.typeDoc != "CS9")
            {
                // marche acquise ?
                entry = document.CreateElement("entry", hl7Uri);
                att = document.CreateAttribute("typeCode");
                att.Value = "DRIV";
                entry.Attributes.Append(att);

                observation = document.CreateElement("observation", hl7Uri);
                att = document.CreateAttribute("classCode");
                att.Value = "OBS";
                observation.Attributes.Append(att);
                att = document.CreateAttribute("moodCode");
                att.Value = "EVN";
                observation.Attributes.Append(att);

                templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
                observation.AppendChild(templateId);
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.48");
                observation.AppendChild(templateId);

                xmlId = document.CreateElement("id", hl7Uri);
                att = document.CreateAttribute("root");
                att.Value = Guid.NewGuid().ToString().ToUpper();
                xmlId.Attributes.Append(att);
                observation.AppendChild(xmlId);

                creerCodeElement(document, observation, "MED-200", "Marche acquise", "1.2.250.1.213.1.1.4.322", "TA_ASIP", "code");

                xmltxt = document.CreateElement("text", hl7Uri);
                reference = document.CreateElement("reference", hl7Uri);
                att = document.CreateAttribute("value");
                att.Value = "#marche";
                reference.Attributes.Append(att);
                xmltxt.AppendChild(reference);
                observation.AppendChild(xmltxt);

                // The observation date is today's local date from DateTime.Now, formatted as eight
                // digits: year, month, day.
                creerEffectiveTime(document, DateTime.Now.ToString("yyyyMMdd"), "", false);

                elt = document.CreateElement("statusCode", hl7Uri);
                att = document.CreateAttribute("code");
                att.Value = "completed";
                elt.Attributes.Append(att);
                observation.AppendChild(elt);

                value = document.CreateElement("value", hl7Uri);
                att = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                att.Value = "BL";
                value.Attributes.Append(att);
                // The boolean matches the narrative Oui/Non: it is true exactly when
                // nbMoisAcquisitionMarche is above zero.
                att = document.CreateAttribute("value");
                if (synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche > 0)
                    att.Value = "true";
                else
                    att.Value = "false";
                value.Attributes.Append(att);
                observation.AppendChild(value);
                entry.AppendChild(observation);
                section.AppendChild(entry);

                // si marche acquise, age acquisition ?
                if (synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche > 0)
                {
                    entry = document.CreateElement("entry", hl7Uri);
                    att = document.CreateAttribute("typeCode");
                    att.Value = "DRIV";
                    entry.Attributes.Append(att);

                    observation = document.CreateElement("observation", hl7Uri);
                    att = document.CreateAttribute("classCode");
                    att.Value = "OBS";
                    observation.Attributes.Append(att);
                    att = document.CreateAttribute("moodCode");
                    att.Value = "EVN";
                    observation.Attributes.Append(att);

                    templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.13");
                    observation.AppendChild(templateId);
                    templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.48");
                    observation.AppendChild(templateId);

                    xmlId = document.CreateElement("id", hl7Uri);
                    att = document.CreateAttribute("root");
                    att.Value = Guid.NewGuid().ToString().ToUpper();
                    xmlId.Attributes.Append(att);
                    observation.AppendChild(xmlId);

                    // The age observation reuses the templates and layout of the walking one. It
                    // differs in code, in reference, and in a PQ value instead of BL.
                    creerCodeElement(document, observation, "MED-201", "Âge de la marche acquise", "1.2.250.1.213.1.1.4.322", "TA_ASIP", "code");

                    xmltxt = document.CreateElement("text", hl7Uri);
                    reference = document.CreateElement("reference", hl7Uri);
                    att = document.CreateAttribute("value");
                    att.Value = "#ageMarche";
                    reference.Attributes.Append(att);
                    xmltxt.AppendChild(reference);
                    observation.AppendChild(xmltxt);

                    creerEffectiveTime(document, DateTime.Now.ToString("yyyyMMdd"), "", false);

                    elt = document.CreateElement("statusCode", hl7Uri);
                    att = document.CreateAttribute("code");
                    att.Value = "completed";
                    elt.Attributes.Append(att);
                    observation.AppendChild(elt);

                    value = document.CreateElement("value", hl7Uri);
                    att = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    // A physical quantity in unit "mo", with the month count as value, e.g. 14
                    // becomes value="14" unit="mo".
                    att.Value = "PQ";
                    value.Attributes.Append(att);
                    att = document.CreateAttribute("value");
                    att.Value = synthese.troublesPsychomoteurEtDeveloppement.nbMoisAcquisitionMarche.ToString();
                    value.Attributes.Append(att);
                    att = document.CreateAttribute("unit");
                    att.Value = "mo";
                    value.Attributes.Append(att);

                    observation.AppendChild(value);
                    entry.AppendChild(observation);
                    section.AppendChild(entry);
                }
            }

            // The section is attached only once it is complete, adding one component to eltDoc per
            // call.
            component.AppendChild(section);
            eltDoc.AppendChild(component);
        }

        /// <summary>
        /// Builds a complete child-measures CDA document and returns it; the structured body
        /// receives only what ajouterSignesVitaux adds. destinataires defaults to null and is
        /// passed unchanged to creerDocumentCommun.
        /// </summary>
        public XmlDocument creerDocumentMesuresDeLEnfant(clPathologies synthese, DateTime dateEnvoi,
                                                            List<annuaireSante> destinataires = null)
        {
            XmlDocument document = new XmlDocument();
            // _butCDA is an instance field set before any helper runs, so everything in this build
            // that reads it sees pourMDE. The value stays on the instance after the call returns.
            _butCDA = butCDA.pourMDE;
            XmlElement eltDoc = creerDocumentCommun(document, dateEnvoi, destinataires);
            creerParticipant(document, eltDoc);
            string usrType = "";
            // usrType stays empty unless the signed-in user is a doctor with profession "10"; only
            // then is "DR" passed to creerReferenceDocument.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin &&
                AuthentificationUtil.AuthentificationUtil_instance.profession == "10")	// 10 == médecin traitant
            {
                usrType = "DR";
            }
            creerReferenceDocument(document, eltDoc, usrType);
            // ancienneInstanceDocumentId must not be null, because .Length is read. A non-empty
            // value adds the related-document element; an empty one skips it.
            if (ancienneInstanceDocumentId.Length > 0)
            {
                creerRelatedDocument(document, eltDoc);
            }
            creerComponentOf(document, eltDoc);
            // The body is filled before it is attached, and eltDoc is appended to the document
            // last, making it the single root element.
            XmlElement component = document.CreateElement("component", hl7Uri);
            XmlElement structuredBody = document.CreateElement("structuredBody", hl7Uri);

            ajouterSignesVitaux(document, structuredBody, synthese);

            component.AppendChild(structuredBody);
            eltDoc.AppendChild(component);
            document.AppendChild(eltDoc);

            return document;
        }

        /// <summary>
        /// Scans the list in order and returns etat from the first item whose codePatho equals
        /// code, using ordinal == comparison. With duplicate codes the first one wins. An unmatched
        /// code or an empty list gives "", and a null list throws at the foreach.
        /// </summary>
        string getSigneVital(string code, List<clUnePathologie> signesVitaux)
        {
            foreach (clUnePathologie monAllergie in signesVitaux)
            {
                if (monAllergie.codePatho == code)
                {
                    return monAllergie.etat;
                }
            }
            return "";
        }
    }
}
