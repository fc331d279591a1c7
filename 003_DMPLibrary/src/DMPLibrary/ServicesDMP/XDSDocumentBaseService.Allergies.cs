/*
 * Builds the allergy section of a CDA document as XML in the HL7 namespace. ajouterAllergies
 * writes a human-readable table into the section's text, then calls ajouterAllergieCodifie once
 * per allergy to append a coded entry, or once with a new blank allergy when an IPS list is empty.
 * Both methods share the instance counter indexReferenceText. ajouterAllergies resets it to 0
 * before the table and again before the entries, so the table's content IDs ("allergie0000",
 * "allergie0001", ...) and the entries' "#allergie" references match by position. The _butCDA
 * setting picks one of three layouts: IPS, CSE or any other value. These differ in template ids,
 * codes, table shape and which sub-observations appear. Outside CSE, if any allergy has an empty
 * CIS code, only the table is written, into the caller's main text element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DMPLibrary.Tools;
using static DMPLibrary.Tools.CDAReader;
namespace DMPLibrary.ServicesDMP
{
    /// <summary>
    /// Documents du service XDS
    /// </summary>
    public partial class XDSDocumentBaseService : BaseService
    {
        #region Private Methods

        /// <summary>
        /// Appends one entry to sectionElt: an act wrapping an observation for the allergy all.
        /// Every reference it builds uses indexReferenceText, which it advances once, so calls must be
        /// made in the same order as the table rows. Every string field of all that is tested with
        /// .Length must be non-null.
        /// </summary>
        private void ajouterAllergieCodifie(XmlDocument document, XmlElement sectionElt, clUneAllergie all)
        {
            // The entry nests as entry > act > entryRelationship > observation. Each element is
            // created here but attached to its parent only at the end of the method, so the
            // finished entry joins sectionElt in one step.
            XmlElement entryElt = document.CreateElement("entry", hl7Uri);

            #region l'acte

            // The act is a wrapper concern around the observation. Its statusCode is fixed at
            // "active", while the inner observation and every sub-observation get "completed".
            XmlElement actElt = document.CreateElement("act", hl7Uri);

            XmlAttribute attribute = document.CreateAttribute("classCode");
            attribute.Value = "ACT";
            actElt.Attributes.Append(attribute);

            attribute = document.CreateAttribute("moodCode");
            attribute.Value = "EVN";
            actElt.Attributes.Append(attribute);

            // These three act template ids are written for every _butCDA value. The fourth is
            // added only for IPS and CSE.
            XmlElement templateIdElt0 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.27");
            actElt.AppendChild(templateIdElt0);

            XmlElement templateIdElt1 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.1");
            actElt.AppendChild(templateIdElt1);

            XmlElement templateIdElt2 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5.3");
            actElt.AppendChild(templateIdElt2);
            // The same IPS-or-CSE test recurs for the observation's extra template id and for the
            // section's extra template id in ajouterAllergies. Any other _butCDA value gets only
            // the common ids.
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
            {
                XmlElement templateIdElt3 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.40");
                actElt.AppendChild(templateIdElt3);
            }

            // The act id root is a constant, so every allergy entry's act carries the same id. The
            // inner observation gets a fresh GUID on each call instead.
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            attribute = document.CreateAttribute("root");
            attribute.Value = "50585CD7-A97B-40BD-A1D4-3651643AF8A7";
            idElt.Attributes.Append(attribute);
            actElt.AppendChild(idElt);

            // The act has no code of its own, so its code element carries only nullFlavor "NA".
            XmlElement codeElt = document.CreateElement("code", hl7Uri);
            attribute = document.CreateAttribute("nullFlavor");
            attribute.Value = "NA";
            codeElt.Attributes.Append(attribute);
            actElt.AppendChild(codeElt);

            XmlElement statusCodeElt = document.CreateElement("statusCode", hl7Uri);
            attribute = document.CreateAttribute("code");
            attribute.Value = "active";
            statusCodeElt.Attributes.Append(attribute);
            actElt.AppendChild(statusCodeElt);

            // The act's effectiveTime is built from empty begin and end strings with the flag
            // false. The observation's effectiveTime is built from the allergy's dates with the
            // flag true.
            XmlElement timeElt = creerEffectiveTime(document, "", "", false);
            actElt.AppendChild(timeElt);

            #endregion

            #region la relation
            // This SUBJ relationship with inversionInd "false" links the allergy observation to
            // the act as its subject.
            XmlElement entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
            attribute = document.CreateAttribute("typeCode");
            attribute.Value = "SUBJ";
            entryRelationshipElt.Attributes.Append(attribute);
            attribute = document.CreateAttribute("inversionInd");
            attribute.Value = "false";
            entryRelationshipElt.Attributes.Append(attribute);
            // The local entryRelationshipElt is reassigned further down for the manifestation,
            // severity, status and comment relationships. This alias keeps the first, outer
            // relationship, so that observationElt is wrapped in it at the end rather than in
            // whichever nested relationship was built last.
            XmlElement relationObservationElt = entryRelationshipElt;
            #endregion

            #region l'observation
            // The allergy observation itself. Its code, value and participant are chosen from
            // _butCDA and from which fields of all are empty.
            XmlElement observationElt = document.CreateElement("observation", hl7Uri);


            attribute = document.CreateAttribute("classCode");
            attribute.Value = "OBS";
            observationElt.Attributes.Append(attribute);

            attribute = document.CreateAttribute("moodCode");
            attribute.Value = "EVN";
            observationElt.Attributes.Append(attribute);

            // negationInd "false" asserts the allergy as present. No path in this method sets it
            // to "true".
            attribute = document.CreateAttribute("negationInd");
            attribute.Value = "false";
            observationElt.Attributes.Append(attribute);

            XmlElement templateIdEltO0 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.18");
            observationElt.AppendChild(templateIdEltO0);

            XmlElement templateIdEltO1 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.28");
            observationElt.AppendChild(templateIdEltO1);

            XmlElement templateIdEltO2 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5");
            observationElt.AppendChild(templateIdEltO2);

            XmlElement templateIdEltO3 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.6");
            observationElt.AppendChild(templateIdEltO3);
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
            {
                XmlElement templateIdEltO4 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.41");
                observationElt.AppendChild(templateIdEltO4);
            }

            // A new GUID, upper-cased, is generated on each call, so the observation id differs
            // from entry to entry, unlike the act id.
            XmlElement idEltO = document.CreateElement("id", hl7Uri);
            XmlAttribute attr = document.CreateAttribute("root");
            attr.Value = System.Guid.NewGuid().ToString().ToUpper();
            idEltO.Attributes.Append(attr);
            observationElt.AppendChild(idEltO);

            // The observation code comes from a three-way choice. IPS uses SNOMED CT 416098002
            // when typeAllergie is empty, or else typeAllergie as a display name with no code. CSE
            // always uses SNOMED CT 414285001. Any other value uses DALG from
            // ObservationIntoleranceType when typeAllergie is empty, or else the same free-text
            // form.
            if (_butCDA == butCDA.pourIPS)
            {
                if (all.typeAllergie.Length == 0)
                {
                    creerCodeElement(document, observationElt, "416098002", "allergie médicamenteuse", "2.16.840.1.113883.6.96", "SNOMED CT", "code");
                }
                else
                    creerCodeElement(document, observationElt, "", all.typeAllergie, "", "", "code");
            }
            else
                if (_butCDA == butCDA.pourCSE)
            {
                // For CSE, typeAllergie is not read at all. Every CSE entry gets this food-allergy
                // code whatever the allergy holds.
                creerCodeElement(document, observationElt, "414285001", "allergie alimentaire", "2.16.840.1.113883.6.96", "SNOMED CT", "code");

            }
            else
            {
                if (all.typeAllergie.Length == 0)
                {
                    // This is the default when no type is given: DALG, an HL7
                    // ObservationIntoleranceType code, with its display text.
                    creerCodeElement(document, observationElt, "DALG", "Allergie à un produit pharmaceutique", "2.16.840.1.113883.5.4", "ObservationIntoleranceType", "code");
                }
                else
                {
                    // A free-text type is written with empty code, codeSystem and codeSystemName
                    // arguments, so only the display name carries information.
                    creerCodeElement(document, observationElt, "", all.typeAllergie, "", "", "code");
                }
            }

            #region originalText de l'observation (ressource de texte)
            // The text element points back into the section's narrative table. Its reference must
            // equal a content ID that ajouterAllergies wrote for the same row.
            XmlElement textElt = document.CreateElement("text", hl7Uri);
            XmlElement referenceElt = document.CreateElement("reference", hl7Uri);
            attr = document.CreateAttribute("value");
            // The counter is padded to four digits. Index 2 gives "#allergie0002", which matches
            // the table cell with ID "allergie0002". Values of 10000 or more are not cut, so 12345
            // gives "#allergie12345".
            attr.Value = "#allergie" + indexReferenceText.ToString().PadLeft(4, '0');
            referenceElt.Attributes.Append(attr);
            textElt.AppendChild(referenceElt);
            observationElt.AppendChild(textElt);
            #endregion

            //status code
            XmlElement statusCodeEltO = document.CreateElement("statusCode", hl7Uri);
            // The observation records a finished statement, so its status is "completed", unlike
            // the act's "active".
            attribute = document.CreateAttribute("code");
            attribute.Value = "completed";
            statusCodeEltO.Attributes.Append(attribute);
            observationElt.AppendChild(statusCodeEltO);



            //effective time
            XmlElement timeEltO = creerEffectiveTime(document, all.dateDebut.ToString("yyyyMMdd"), all.dateFin.ToString("yyyyMMdd"), true);

            // The begin and end dates are formatted as yyyyMMdd here. The table in
            // ajouterAllergies shows the same two values as dd/MM/yyyy.
            observationElt.AppendChild(timeEltO);
            #region La valeur du code
            //le code de l'allergie
            XmlElement valueElt = document.CreateElement("value", hl7Uri);

            // This CreateAttribute overload takes a namespace URI, so the "xsi" prefix is bound to
            // the XML Schema instance namespace rather than kept as a plain attribute name.
            attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            attribute.Value = "CD";
            valueElt.Attributes.Append(attribute);

            // For CSE, the value carries only xsi:type and the originalText reference, with no
            // code, displayName or codeSystem attributes.
            if (_butCDA != butCDA.pourCSE)
            {
                // When diagnostic is empty, the value defaults to CIM10 code T78.3 with display
                // name "Urticaire".
                if (all.diagnostic.Length == 0)
                {
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "T78.3";
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = "Urticaire";
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "2.16.840.1.113883.6.3";
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "CIM10";
                    valueElt.Attributes.Append(attribute);
                }
                else
                {
                    // A free-text diagnostic is written with an empty code, the text as
                    // displayName and the CIM10 system, so the code system is named even though no
                    // code is given.
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = all.diagnostic;
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "2.16.840.1.113883.6.3";
                    valueElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "CIM10";
                    valueElt.Attributes.Append(attribute);
                }
            }

            // The value's originalText uses the same "#allergie" reference as the observation's
            // text element. Both are written before the counter advances.
            textElt = document.CreateElement("originalText", hl7Uri);
            referenceElt = document.CreateElement("reference", hl7Uri);
            attr = document.CreateAttribute("value");
            attr.Value = "#allergie" + indexReferenceText.ToString().PadLeft(4, '0');
            referenceElt.Attributes.Append(attr);
            textElt.AppendChild(referenceElt);

            valueElt.AppendChild(textElt);

            observationElt.AppendChild(valueElt);
            // The counter advances only here, once per call, after both "#allergie" references.
            // The later "#vsm" references therefore use the next number. For the first allergy,
            // the text refers to "#allergie0000" and the participant and status refer to
            // "#vsm0001".
            indexReferenceText++;
            #endregion
            // Everything from here to the end of the observation is skipped for CSE: the
            // participant, manifestation, severity, status and comment.
            if (_butCDA != butCDA.pourCSE)
            {
                #region le participant
                // The participant is a consumable (CSM) whose role is a manufactured material. Its
                // code identifies the allergen product by its CIS code.
                XmlElement participantElt = document.CreateElement("participant", hl7Uri);
                attribute = document.CreateAttribute("typeCode");
                attribute.Value = "CSM";
                participantElt.Attributes.Append(attribute);

                attribute = document.CreateAttribute("contextControlCode");
                attribute.Value = "OP";
                participantElt.Attributes.Append(attribute);

                XmlElement participantRoleElt = document.CreateElement("participantRole", hl7Uri);

                attribute = document.CreateAttribute("classCode");
                attribute.Value = "MANU";
                participantRoleElt.Attributes.Append(attribute);

                XmlElement playingEntityElt = document.CreateElement("playingEntity", hl7Uri);
                attribute = document.CreateAttribute("classCode");
                attribute.Value = "MMAT";
                playingEntityElt.Attributes.Append(attribute);

                attribute = document.CreateAttribute("determinerCode");
                attribute.Value = "INSTANCE";
                playingEntityElt.Attributes.Append(attribute);

                // Leading zeros are removed from the CIS code before it is written. "0061234"
                // becomes "61234", and "000" becomes an empty code. all.agent is used as the
                // display name.
                creerCodeElement(document, playingEntityElt, all.codeCis.TrimStart(new char[] { '0' }), all.agent, "1.2.250.1.213.2.3.1", "CIS", "code");
                textElt = document.CreateElement("originalText", hl7Uri);
                referenceElt = document.CreateElement("reference", hl7Uri);
                attr = document.CreateAttribute("value");
                // This reference uses the "#vsm" prefix and leaves the shared counter, which numbers
                // the allergies as the table does.
                attr.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                referenceElt.Attributes.Append(attr);
                textElt.AppendChild(referenceElt);
                // playingEntityElt has no children before creerCodeElement runs, so LastChild is
                // the last node that call appended to it. The originalText is placed inside that
                // node.
                playingEntityElt.LastChild.AppendChild(textElt);

                participantRoleElt.AppendChild(playingEntityElt);

                participantElt.AppendChild(participantRoleElt);
                participantElt.AppendChild(participantRoleElt);
                observationElt.AppendChild(participantElt);
                #endregion
                #region le commentaire ou manifestation
                // A manifestation relationship (MFST) is written only when the manifestation text
                // is non-empty. An empty string adds nothing.
                if (all.manifestation.Length > 0)
                {
                    entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
                    attribute = document.CreateAttribute("typeCode");
                    attribute.Value = "MFST";
                    entryRelationshipElt.Attributes.Append(attribute);

                    XmlElement commentElt = document.CreateElement("observation", hl7Uri);
                    attribute = document.CreateAttribute("classCode");
                    attribute.Value = "OBS";
                    commentElt.Attributes.Append(attribute);

                    attribute = document.CreateAttribute("moodCode");
                    attribute.Value = "EVN";
                    commentElt.Attributes.Append(attribute);

                    XmlElement templateIdEltCMT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.28");
                    commentElt.AppendChild(templateIdEltCMT);

                    templateIdEltCMT = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.5");
                    commentElt.AppendChild(templateIdEltCMT);

                    templateIdEltCMT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.54");
                    commentElt.AppendChild(templateIdEltCMT);

                    idElt = document.CreateElement("id", hl7Uri);
                    attribute = document.CreateAttribute("root");
                    attribute.Value = System.Guid.NewGuid().ToString().ToUpper();
                    idElt.Attributes.Append(attribute);
                    commentElt.AppendChild(idElt);
                    // The manifestation sub-observation is typed by the fixed code F-01250 from
                    // the "SNOMED 3.5" system.
                    creerCodeElement(document, commentElt, "F-01250", "Symptôme", "1.2.250.1.213.2.12", "SNOMED 3.5", "code");
                    statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "completed";
                    statusCodeElt.Attributes.Append(attribute);
                    commentElt.AppendChild(statusCodeElt);

                    // The manifestation reuses the parent allergy's begin and end dates in the
                    // same yyyyMMdd form.
                    timeElt = creerEffectiveTime(document, all.dateDebut.ToString("yyyyMMdd"), all.dateFin.ToString("yyyyMMdd"), true);
                    commentElt.AppendChild(timeElt);

                    valueElt = document.CreateElement("value", hl7Uri);
                    attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    attribute.Value = "CD";
                    valueElt.Attributes.Append(attribute);
                    // The manifestation text goes in as displayName with an empty code under the
                    // CIM10 system. The same shape is used for free-text diagnoses.
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = all.manifestation;
                    valueElt.Attributes.Append(attribute);


                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "2.16.840.1.113883.6.3";
                    valueElt.Attributes.Append(attribute);


                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "CIM10";
                    valueElt.Attributes.Append(attribute);
                    commentElt.AppendChild(valueElt);
                    entryRelationshipElt.AppendChild(commentElt);
                    observationElt.AppendChild(entryRelationshipElt);
                }//manifestation

                // The severity sub-observation is added only when severite is non-empty. Unlike
                // the manifestation, it has no effectiveTime.
                if (all.severite.Length > 0)
                {
                    entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
                    attribute = document.CreateAttribute("typeCode");
                    attribute.Value = "SUBJ";
                    entryRelationshipElt.Attributes.Append(attribute);
                    XmlElement commentElt = document.CreateElement("observation", hl7Uri);
                    attribute = document.CreateAttribute("classCode");
                    attribute.Value = "OBS";
                    commentElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("moodCode");
                    attribute.Value = "EVN";
                    commentElt.Attributes.Append(attribute);
                    XmlElement templateIdEltCMT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.55");
                    commentElt.AppendChild(templateIdEltCMT);

                    templateIdEltCMT = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.1");
                    commentElt.AppendChild(templateIdEltCMT);

                    idElt = document.CreateElement("id", hl7Uri);
                    attribute = document.CreateAttribute("root");
                    attribute.Value = System.Guid.NewGuid().ToString().ToUpper();
                    idElt.Attributes.Append(attribute);
                    commentElt.AppendChild(idElt);
                    // The severity observation is typed by ActCode SEV. Its value holds the
                    // free-text severity under the HL7 SeverityObservation system.
                    creerCodeElement(document, commentElt, "SEV", "Sévérité", "2.16.840.1.113883.5.4", "ActCode", "code");

                    statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "completed";
                    statusCodeElt.Attributes.Append(attribute);
                    commentElt.AppendChild(statusCodeElt);
                    valueElt = document.CreateElement("value", hl7Uri);
                    attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    attribute.Value = "CD";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = all.severite;
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "2.16.840.1.113883.5.1063";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "HL7:SeverityObservation";
                    valueElt.Attributes.Append(attribute);
                    commentElt.AppendChild(valueElt);
                    entryRelationshipElt.AppendChild(commentElt);
                    observationElt.AppendChild(entryRelationshipElt);
                }//severite
                #endregion
                #region le Statut
                //status
                entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
                // The status relationship (REFR) is always added outside CSE, even when statut is
                // empty, because empty statuses fall back to a default value.
                attribute = document.CreateAttribute("typeCode");
                attribute.Value = "REFR";
                entryRelationshipElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("inversionInd");
                attribute.Value = "false";
                entryRelationshipElt.Attributes.Append(attribute);
                XmlElement statusElt = document.CreateElement("observation", hl7Uri);
                attribute = document.CreateAttribute("classCode");
                attribute.Value = "OBS";
                statusElt.Attributes.Append(attribute);
                attribute = document.CreateAttribute("moodCode");
                attribute.Value = "EVN";
                statusElt.Attributes.Append(attribute);
                XmlElement templateIdEltSTT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.57");
                statusElt.AppendChild(templateIdEltSTT);

                templateIdEltSTT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.50");
                statusElt.AppendChild(templateIdEltSTT);

                templateIdEltSTT = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.1.1");
                statusElt.AppendChild(templateIdEltSTT);
                // Only IPS adds this extra template id to the status observation. CSE never
                // reaches this block.
                if (_butCDA == butCDA.pourIPS)
                {
                    XmlElement templateIdElt = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.30");
                    statusElt.AppendChild(templateIdElt);
                }

                // The status observation is typed by LOINC 33999-4. Its text refers to the same
                // "#vsm" number as the participant.
                creerCodeElement(document, statusElt, "33999-4", "Status", "2.16.840.1.113883.6.1", "LOINC", "code");

                textElt = document.CreateElement("text", hl7Uri);
                referenceElt = document.CreateElement("reference", hl7Uri);
                attr = document.CreateAttribute("value");
                // Another "#vsm" reference, which leaves the shared counter as it is.
                attr.Value = "#vsm" + indexReferenceText.ToString().PadLeft(4, '0');
                referenceElt.Attributes.Append(attr);
                textElt.AppendChild(referenceElt);
                statusElt.AppendChild(textElt);

                statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                attribute = document.CreateAttribute("code");
                attribute.Value = "completed";
                statusCodeElt.Attributes.Append(attribute);
                statusElt.AppendChild(statusCodeElt);

                valueElt = document.CreateElement("value", hl7Uri);
                // The status value is a CE. Its code is fixed per layout, and only displayName
                // follows statut. IPS uses "active" in HL7 condition-clinical, and other layouts
                // use G-A397 in "SNOMED 3.5".
                if (_butCDA == butCDA.pourIPS)
                {
                    // With an empty IPS status, displayName defaults to "Actif". A non-empty
                    // statut replaces only the display text, and the code stays "active".
                    if (all.statut.Length == 0)
                    {
                        attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                        attribute.Value = "CE";
                        valueElt.Attributes.Append(attribute);
                        attribute = document.CreateAttribute("code");
                        attribute.Value = "active";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("displayName");
                        attribute.Value = "Actif";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystem");
                        attribute.Value = "2.16.840.1.113883.4.642.1.1074";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystemName");
                        attribute.Value = "HL7:condition-clinical";
                        valueElt.Attributes.Append(attribute);

                    }//status null
                    else
                    {
                        attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                        attribute.Value = "CE";
                        valueElt.Attributes.Append(attribute);
                        attribute = document.CreateAttribute("code");
                        attribute.Value = "active";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("displayName");
                        attribute.Value = all.statut;
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystem");
                        attribute.Value = "2.16.840.1.113883.4.642.1.1074";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystemName");
                        attribute.Value = "HL7:condition-clinical";
                        valueElt.Attributes.Append(attribute);

                    }// status non null



                }//ips
                else
                {
                    // Outside IPS, an empty status defaults to display name "Intermittent". A
                    // non-empty statut again changes only displayName, and the code stays G-A397.
                    if (all.statut.Length == 0)
                    {
                        attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                        attribute.Value = "CE";
                        valueElt.Attributes.Append(attribute);
                        attribute = document.CreateAttribute("code");
                        attribute.Value = "G-A397";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("displayName");
                        attribute.Value = "Intermittent";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystem");
                        attribute.Value = "1.2.250.1.213.2.12";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystemName");
                        attribute.Value = "SNOMED 3.5";
                        valueElt.Attributes.Append(attribute);
                    }// status null
                    else
                    {
                        attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                        attribute.Value = "CE";
                        valueElt.Attributes.Append(attribute);
                        attribute = document.CreateAttribute("code");
                        attribute.Value = "G-A397";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("displayName");
                        attribute.Value = all.statut;
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystem");
                        attribute.Value = "1.2.250.1.213.2.12";
                        valueElt.Attributes.Append(attribute);

                        attribute = document.CreateAttribute("codeSystemName");
                        attribute.Value = "SNOMED 3.5";
                        valueElt.Attributes.Append(attribute);

                    }// status non null
                }
                statusElt.AppendChild(valueElt);
                entryRelationshipElt.AppendChild(statusElt);
                observationElt.AppendChild(entryRelationshipElt);




                #endregion
                #region le Commentaire
                // The comment observation is added only when commentaire is non-empty. It is typed
                // by LOINC 48767-8.
                if (all.commentaire.Length > 0)
                {
                    entryRelationshipElt = document.CreateElement("entryRelationship", hl7Uri);
                    attribute = document.CreateAttribute("typeCode");
                    attribute.Value = "SUBJ";
                    entryRelationshipElt.Attributes.Append(attribute);
                    XmlElement commentElt = document.CreateElement("observation", hl7Uri);
                    attribute = document.CreateAttribute("classCode");
                    attribute.Value = "OBS";
                    commentElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("moodCode");
                    attribute.Value = "EVN";
                    commentElt.Attributes.Append(attribute);
                    XmlElement templateIdEltCMT = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.40");
                    commentElt.AppendChild(templateIdEltCMT);

                    templateIdEltCMT = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.2");
                    commentElt.AppendChild(templateIdEltCMT);

                    idElt = document.CreateElement("id", hl7Uri);
                    attribute = document.CreateAttribute("root");
                    attribute.Value = System.Guid.NewGuid().ToString().ToUpper();
                    idElt.Attributes.Append(attribute);
                    commentElt.AppendChild(idElt);
                    creerCodeElement(document, commentElt, "48767-8", "Annotation Comment", "2.16.840.1.113883.6.1", "LOINC", "code");
                    statusCodeElt = document.CreateElement("statusCode", hl7Uri);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "completed";
                    statusCodeElt.Attributes.Append(attribute);
                    commentElt.AppendChild(statusCodeElt);
                    valueElt = document.CreateElement("value", hl7Uri);
                    attribute = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                    attribute.Value = "CD";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("code");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("displayName");
                    attribute.Value = all.commentaire;
                    valueElt.Attributes.Append(attribute);
                    // The comment is free text under no coding system, so codeSystem and
                    // codeSystemName are written as empty attributes.
                    attribute = document.CreateAttribute("codeSystem");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);
                    attribute = document.CreateAttribute("codeSystemName");
                    attribute.Value = "";
                    valueElt.Attributes.Append(attribute);
                    commentElt.AppendChild(valueElt);
                    entryRelationshipElt.AppendChild(commentElt);
                    observationElt.AppendChild(entryRelationshipElt);
                }//commentaire
                #endregion
            }
            #endregion
            // The elements are assembled inside-out: observation into the outer SUBJ relationship,
            // relationship into the act, act into the entry, entry into the section. Each call
            // therefore adds exactly one entry to sectionElt, after those already there.
            relationObservationElt.AppendChild(observationElt);
            actElt.AppendChild(relationObservationElt);
            entryElt.AppendChild(actElt);
            sectionElt.AppendChild(entryElt);
        }//ajouter allergie
        /// <summary>
        /// Writes the allergy section under bodyElt, or, if a CIS code is missing outside CSE,
        /// writes only the table into textEltPrincipal. IPS produces a section even with no
        /// allergies, while other layouts write nothing for a null or empty list.
        /// </summary>
        private void ajouterAllergies(XmlDocument document, XmlElement bodyElt, List<clUneAllergie> allergies, XmlElement textEltPrincipal)
        {
            //allergies peuvent étre null pour IPS
            if (_butCDA != butCDA.pourIPS)
            {
                // Outside IPS, a null or empty list ends the method before anything is created or
                // appended.
                if (allergies == null)
                    return;

                if (allergies.Count == 0)
                    return;
            }
            // For IPS, a null list is treated as empty, so the code below can read Count and use
            // foreach without further null checks.
            if (allergies == null)
                allergies = new List<clUneAllergie>();

            // component and section are appended to bodyElt only at the very end, after all
            // entries are built. The early return for missing CIS codes therefore leaves bodyElt
            // unchanged.
            XmlElement componentElt = document.CreateElement("component", hl7Uri);
            XmlElement sectionElt = document.CreateElement("section", hl7Uri);
            #region TemplateIDs
            XmlElement templateIdElt0 = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.2");
            sectionElt.AppendChild(templateIdElt0);

            XmlElement templateIdElt1 = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.13");
            sectionElt.AppendChild(templateIdElt1);
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
            {
                XmlElement templateIdElt2 = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.137");
                sectionElt.AppendChild(templateIdElt2);
            }
            #endregion
            // The section id root is a constant, so each call writes the same section id.
            XmlElement idElt = document.CreateElement("id", hl7Uri);
            XmlAttribute attribute = document.CreateAttribute("root");
            attribute.Value = "7649C5FA-A444-49A6-91E9-78D2E5880C67";
            idElt.Attributes.Append(attribute);
            sectionElt.AppendChild(idElt);

            //code
            if (_butCDA == butCDA.pourIPS || _butCDA == butCDA.pourCSE)
                creerCodeElement(document, sectionElt, "48765-2", "Allergies et hypersensibilités", "2.16.840.1.113883.6.1", "LOINC", "code");
            else
                creerCodeElement(document, sectionElt, "48765-2", "Allergies, réactions adverses, alertes", "2.16.840.1.113883.6.1", "LOINC", "code");

            //titre 
            bool chargeOK = true;
            // The table numbering starts at 0. Every row that gets an ID advances the counter
            // once, so row n carries "allergie" followed by n padded to four digits.
            indexReferenceText = 0;
            XmlElement TableArboElt;

            // The CSE table has a single row. Its first cell is a label, and each following cell
            // holds one allergy's agent. There is no header row and no per-field columns.
            if (_butCDA == butCDA.pourCSE)
            {
                XmlElement titltElt = document.CreateElement("title", hl7Uri);
                titltElt.InnerText = "Allergies et hypersensibilités";
                sectionElt.AppendChild(titltElt);
                TableArboElt = document.CreateElement("table", hl7Uri);
                //entete
                XmlElement tbodyTbl = document.CreateElement("tbody", hl7Uri);

                XmlElement thtrTbl = document.CreateElement("tr", hl7Uri);
                // This first cell is the row label and has no ID, so it does not consume a counter
                // value.
                createBasicSubElement(document, thtrTbl, "td", "Allergie alimentaire", "");
                // Each CSE allergy adds one cell whose content ID takes the current counter. With
                // two allergies, the IDs are "allergie0000" and "allergie0001".
                foreach (clUneAllergie all in allergies)
                {
                    //contenu
                    XmlElement tdtrTbl = document.CreateElement("td", hl7Uri);
                    XmlElement tdTbl = document.CreateElement("content", hl7Uri);
                    attribute = document.CreateAttribute("ID");
                    attribute.Value = "allergie" + indexReferenceText.ToString().PadLeft(4, '0');
                    tdTbl.Attributes.Append(attribute);
                    tdTbl.InnerText = all.agent;

                    tdtrTbl.AppendChild(tdTbl);
                    thtrTbl.AppendChild(tdtrTbl);
                    indexReferenceText++;
                }//boucle sur les allergies
                tbodyTbl.AppendChild(thtrTbl);
                TableArboElt.AppendChild(tbodyTbl);
            }
            else
            {
                //entete
                XmlElement titltElt = document.CreateElement("title", hl7Uri);
                // IPS and every layout other than CSE share this nine-column table.
                titltElt.InnerText = "Allergies, effets indésirables, alertes";
                sectionElt.AppendChild(titltElt);
                TableArboElt = document.CreateElement("table", hl7Uri);
                //entete
                XmlElement theadTbl = document.CreateElement("thead", hl7Uri);
                XmlElement thtrTbl = document.CreateElement("tr", hl7Uri);
                // The header order must match the cell order written for each row below: start
                // date, end date, type, diagnostic, manifestation, severity, agent, status,
                // comment.
                createBasicSubElement(document, thtrTbl, "th", "Date début", "");
                createBasicSubElement(document, thtrTbl, "th", "Date fin", "");
                createBasicSubElement(document, thtrTbl, "th", "Type d'allergie", "");
                createBasicSubElement(document, thtrTbl, "th", "Diagnostic", "");
                createBasicSubElement(document, thtrTbl, "th", "Manifestation", "");
                createBasicSubElement(document, thtrTbl, "th", "Sévérité", "");
                createBasicSubElement(document, thtrTbl, "th", "Agent", "");
                createBasicSubElement(document, thtrTbl, "th", "Statut", "");
                createBasicSubElement(document, thtrTbl, "th", "Commentaire", "");

                theadTbl.AppendChild(thtrTbl);
                TableArboElt.AppendChild(theadTbl);
                //ligne de tableau
                XmlElement tbody = document.CreateElement("tbody", hl7Uri);
                // Only IPS can reach this point with an empty list. It writes a single "aucune
                // Allergie Connue" row instead of allergy rows.
                if (allergies.Count == 0)
                {
                    XmlElement tdtrTbl = document.CreateElement("tr", hl7Uri);

                    // The placeholder row takes ID "allergie0000" without advancing the counter.
                    // The blank entry created later also refers to "#allergie0000".
                    creerContentIdTd(document, tdtrTbl, "allergie" + indexReferenceText.ToString().PadLeft(4, '0'), "aucune Allergie Connue");

                    tbody.AppendChild(tdtrTbl);
                }
                else
                    foreach (clUneAllergie all in allergies)
                    {
                        // A single allergy with an empty CIS code sets chargeOK to false for the
                        // whole list. Afterwards no coded entries are written and the section is
                        // not added. The CSE branch makes no such check.
                        if (all.codeCis.Length == 0)
                            chargeOK = false;
                        XmlElement tdtrTbl = document.CreateElement("tr", hl7Uri);

                        // The table shows dates as dd/MM/yyyy, while the coded entries use
                        // yyyyMMdd for the same values.
                        createBasicSubElement(document, tdtrTbl, "td", all.dateDebut.ToString("dd/MM/yyyy"), "");
                        createBasicSubElement(document, tdtrTbl, "td", all.dateFin.ToString("dd/MM/yyyy"), "");

                        createBasicSubElement(document, tdtrTbl, "td", all.typeAllergie, "");
                        createBasicSubElement(document, tdtrTbl, "td", all.diagnostic, "");
                        createBasicSubElement(document, tdtrTbl, "td", all.manifestation, "");
                        createBasicSubElement(document, tdtrTbl, "td", all.severite, "");

                        //contenu
                        XmlElement tdTbl = document.CreateElement("td", hl7Uri);
                        // Only the agent cell carries a content ID. That ID is what the coded
                        // entry's "#allergie" references point to.
                        XmlElement tdBisTbl = document.CreateElement("content", hl7Uri);
                        attribute = document.CreateAttribute("ID");
                        attribute.Value = "allergie" + indexReferenceText.ToString().PadLeft(4, '0');
                        tdBisTbl.Attributes.Append(attribute);
                        tdBisTbl.InnerText = all.agent;

                        tdTbl.AppendChild(tdBisTbl);
                        tdtrTbl.AppendChild(tdTbl);


                        createBasicSubElement(document, tdtrTbl, "td", all.statut, "");
                        createBasicSubElement(document, tdtrTbl, "td", all.commentaire, "");
                        tbody.AppendChild(tdtrTbl);
                        // The counter advances once per row, matching the single advance per call
                        // in ajouterAllergieCodifie.
                        indexReferenceText++;
                    }// boucle sur les allergies non vide

                TableArboElt.AppendChild(tbody);
            }

            // When every CIS code is present, the table goes into the section's own text element,
            // and the coded entries follow.
            if (chargeOK)
            {
                XmlElement textElt = document.CreateElement("text", hl7Uri);//mettre le texte dans la partie human readable
                #region contenu du tableau*
                textElt.AppendChild(TableArboElt);
                sectionElt.AppendChild(textElt);
                #endregion
            }
            else
            {
                // With a missing CIS code, the table is appended to the caller's main text
                // element, and the method returns. No section, component or coded entry is added
                // to bodyElt.
                textEltPrincipal.AppendChild(TableArboElt);
                return;
            }

            if (chargeOK)
            {
                // The counter is reset to 0 so that the coded entries, built in the same list
                // order as the table rows, reuse the same numbers. The third allergy's entry
                // refers to "#allergie0002", the ID of the third row.
                indexReferenceText = 0;
                if (allergies.Count == 0)
                {
                    // An empty IPS list still gets one coded entry, built from a new blank
                    // allergy, so its value falls back to the defaults chosen in
                    // ajouterAllergieCodifie.
                    clUneAllergie all = new clUneAllergie();
                    ajouterAllergieCodifie(document, sectionElt, all);
                }
                else
                {
                    // Entries are appended in list order, so each one's references line up with
                    // its table row.
                    foreach (clUneAllergie all in allergies)
                    {
                        ajouterAllergieCodifie(document, sectionElt, all);
                    }
                }
            }
            // The section is attached last, after its text and every entry are in place, and the
            // component is then appended after any existing children of bodyElt.
            componentElt.AppendChild(sectionElt);
            bodyElt.AppendChild(componentElt);
        }//ajouter les allergies

        #endregion
    }
}
