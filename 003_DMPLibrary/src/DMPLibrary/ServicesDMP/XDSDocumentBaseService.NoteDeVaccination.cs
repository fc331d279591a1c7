/*
 * Builds the vaccination section of a CDA clinical document as XML, and the synthesis (CSE)
 * document that contains it. creerDocumentCSE sets the shared _butCDA mode to pourCSE and builds
 * the header through the common helpers. It then adds the body sections in a fixed order, one of
 * which comes from ajoutNoteDeVaccination. That method writes a narrative table, then one coded
 * substanceAdministration entry for each cell ID it recorded while writing the table, with
 * references pointing back to those IDs. Each entry ends with a comment sub-entry made by
 * creerCommentaireElement, and four ID lists must stay index-aligned with the input list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using DMPLibrary.VIHF;
using static DMPLibrary.Tools.CDAReader;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        /// <summary>
        /// Création de la partie Vaccination du document
        /// </summary>
        private void ajoutNoteDeVaccination(XmlDocument document, XmlElement elt, List<clTraitementAuLongCours> donneesVaccinations)
        {
            // FS is a title prefix put before the practitioner's name in the vaccinator cells. It
            // stays empty unless the logged-in profession code is "10", and here that test does
            // not also check estMedecin.
            string FS = "";
            if (AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                FS = "DR";

            // All elements are created in the hl7Uri namespace so they share the default namespace
            // of the CDA body. The component wraps the section and is appended to elt only at the
            // very end.
            XmlElement component = document.CreateElement("component", hl7Uri);
            XmlElement section   = document.CreateElement("section",   hl7Uri);

            // Modèle vaccination
            XmlElement templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.6");
            section.AppendChild(templateId);

            // Modèle suivi thérapeutique
            templateId = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.3.23");
            section.AppendChild(templateId);

            // Modèle spécifique
            templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.2.147");
            section.AppendChild(templateId);

            // Vaccination
            creerCodeElement(document, section, "11369-6", "Historique des vaccinations", "2.16.840.1.113883.6.1", "LOINC", "code");

            XmlElement title = document.CreateElement("title", hl7Uri);
            // The title follows the shared _butCDA mode: a single vaccination note (pourVaccin),
            // or the list inside a synthesis document such as the one built by creerDocumentCSE.
            if (_butCDA == butCDA.pourVaccin)
                title.InnerText = "Note de vaccination";
            else
                title.InnerText = "Vaccinations";

            section.AppendChild(title);
            XmlAttribute att;

            // *******************************************************
            //   Texte de la Section
            // *******************************************************

            XmlElement text = document.CreateElement("text", hl7Uri);

            // These four lists are filled in step with the table cells. Entry jj in the loop below
            // reads element jj of each list and element jj of donneesVaccinations, so exactly one
            // ID per input item must be added, in input order. vaccinIds holds the row or
            // dose-cell ID used by the entry text, datesIds the product-name ID used by the
            // vaccine code, exeRegionIds the region ID used by approachSiteCode, and DMProduitsIds
            // the status-cell ID used by the comment.
            List<string> vaccinIds         = new List<string>();
            List<string> datesIds          = new List<string>();         // Nom du vaccin
            List<string> exeRegionIds      = new List<string>();         // Lieu d'exécution de l'acte
            List<string> DMProduitsIds     = new List<string>();         // Commentaire (réaction éventuelle)

            // Le tableau doit contenir les colonnes suivantes :
            // - Produit, Date de l'acte, Doses, Statut du vaccin
            if (_butCDA == butCDA.pourVaccin)
            {
                // In note mode only the first item is read, so the list must hold at least one
                // element or this indexing throws. Further items are ignored, and since each ID
                // list gets one element, the entry loop builds just one entry.
                clTraitementAuLongCours donnees = donneesVaccinations[0];

                XmlElement list;
                XmlElement item;
                XmlElement content;

                // The product name is shown first, as a bold italic single-item list above the
                // table.
                list = document.CreateElement("list", hl7Uri);
                item = document.CreateElement("item", hl7Uri);
                content = document.CreateElement("content", hl7Uri);

                att = document.CreateAttribute("styleCode");
                att.Value = "BoldItalics";
                content.Attributes.Append(att);

                content.InnerText = donnees.medicament;

                item.AppendChild(content);
                list.AppendChild(item);
                text.AppendChild(list);

                XmlElement table;
                XmlElement thead;
                XmlElement tr;
                XmlElement tbody;

                table = document.CreateElement("table", hl7Uri);
                thead = document.CreateElement("thead", hl7Uri);
                tr    = document.CreateElement("tr",    hl7Uri);

                // Nine header columns. The body row below must append its cells in the same order:
                // date, name, administration type, lot, route, site, vaccinator, editor, comment.
                createBasicSubElement(document, tr, "th", "Date de l'acte",         "center");
                createBasicSubElement(document, tr, "th", "Nom du vaccin",          "center");
                createBasicSubElement(document, tr, "th", "Type d'administration",  "center");
                createBasicSubElement(document, tr, "th", "Numéro de lot",          "center");
                createBasicSubElement(document, tr, "th", "Voie d'administration",  "center");
                createBasicSubElement(document, tr, "th", "Site d'administration",  "center");
                createBasicSubElement(document, tr, "th", "Vaccinateur",            "center");
                createBasicSubElement(document, tr, "th", "Vaccin ajouté ou modifié par",   "center");
                createBasicSubElement(document, tr, "th", "Commentaire",            "center");

                thead.AppendChild(tr);
                table.AppendChild(thead);

                // Advances the shared indexReferenceText counter once per note; nothing else in
                // this method reads it.
                indexReferenceText++;

                tbody = document.CreateElement("tbody", hl7Uri);

                tr = document.CreateElement("tr", hl7Uri);

                att = document.CreateAttribute("ID");
                // Narrative IDs are new uppercase GUIDs prefixed with "uuid-", so each call
                // produces different IDs.
                string vaccinIdTd = "uuid-" + System.Guid.NewGuid().ToString().ToUpper();
                att.Value = vaccinIdTd;
                tr.Attributes.Append(att);

                // Date effective
                string dateen_clair = donnees.dateDebut.Length >= 8 ? donnees.dateDebut.Substring(6, 2) + "/" + donnees.dateDebut.Substring(4, 2) + "/" + donnees.dateDebut.Substring(0, 4) : donnees.dateDebut;
                // dateDebut is read as YYYYMMDD. With 8 or more characters it is rearranged to
                // DD/MM/YYYY by taking characters 6-7, then 4-5, then 0-3. Anything shorter is
                // printed unchanged.
                createBasicSubElement(document, tr, "td", dateen_clair);

                // Nom commercial du vaccin
                string dateIdTd = "uuid-" + System.Guid.NewGuid().ToString().ToUpper();
                // creerContentIdTd receives the ID that the manufacturedMaterial originalText
                // later references through datesIds.
                creerContentIdTd(document, tr, dateIdTd, donnees.medicament);

                // Type d'administration
                if (donnees.rangVaccination > 0)
                    createBasicSubElement(document, tr, "td", "Première vaccination - Rang : " + donnees.rangVaccination.ToString());
                else
                    createBasicSubElement(document, tr, "td", "Première vaccination");

                // Lot du vaccin
                createBasicSubElement(document, tr, "td", donnees.lotNumber);

                // Voie d'administration
                createBasicSubElement(document, tr, "td", donnees.route);

                // Région d'administration
                string regionIdTd = "uuid-" + System.Guid.NewGuid().ToString().ToUpper();
                // The region cell carries regionIdTd, which the approachSiteCode originalText
                // references through exeRegionIds. It is left-aligned, while the headers are
                // centred.
                creerContentIdTd(document, tr, regionIdTd, donnees.regionAdministration, "left");

                // Vaccinateur
                VIHF.Role r;
                // For a doctor, the vaccinator and editor columns both receive the same text: the
                // prefix, surname, first name, then the specialty display name with " - "
                // collapsed to "-".
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
                {
                    // The specialty is first looked up in the author specialty value set by
                    // profession plus RPPS know-how code. If that gives an empty display name, the
                    // lookup is retried with the profession code alone.
                    r = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession + "/" + AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                    if (r.displayName.Length == 0)
                        r = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession);

                    createBasicSubElement(document, tr, "td", FS + " " + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + " " + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + "-" + r.displayName.Replace(" - ", "-"));
                    createBasicSubElement(document, tr, "td", FS + " " + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + " " + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + "-" + r.displayName.Replace(" - ", "-"));
                }
                else
                {
                    // For a non-doctor user the role is the medical secretariat entry. The
                    // vaccinator column names the practitioner held in nom_medecin_effectuant_acte
                    // and prenom_medecin_effectuant_acte, while the editor column names the
                    // logged-in user with that role.
                    r = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "SECRETARIAT_MEDICAL");

                    createBasicSubElement(document, tr, "td", FS + " " + nom_medecin_effectuant_acte + " " + prenom_medecin_effectuant_acte);
                    createBasicSubElement(document, tr, "td", AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + " " + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + "-" + r.displayName.Replace(" - ", "-"));
                }

                // Statut du vaccin
                string vaccinStatutIdTd = "uuid-" + System.Guid.NewGuid().ToString().ToUpper();
                // The comment column holds reactionEventuelle and carries its own ID, so the
                // comment sub-entry built by creerCommentaireElement can reference it.
                XmlElement td = document.CreateElement("td", hl7Uri);
                att = document.CreateAttribute("ID");
                att.Value = vaccinStatutIdTd;
                td.Attributes.Append(att);
                td.InnerText = donnees.reactionEventuelle;
                tr.AppendChild(td);

                // Ajout de l'élément d'entrée en table
                tbody.AppendChild(tr);

                table.AppendChild(tbody);
                text.AppendChild(table);

               
                // On mémorise les identifiants de chaque cellule du tableau pour permettre
                // de référencer la note
                vaccinIds.Add(vaccinIdTd);
                datesIds.Add(dateIdTd);
                exeRegionIds.Add(regionIdTd);
                DMProduitsIds.Add(vaccinStatutIdTd);

            }
            else
            {
                XmlElement table;
                XmlElement thead;
                XmlElement tr;
                XmlElement tbody;

                table = document.CreateElement("table", hl7Uri);
                thead = document.CreateElement("thead", hl7Uri);
                tr    = document.CreateElement("tr",    hl7Uri);

                // In summary mode each row holds a vaccine name followed by its dose cells.
                createBasicSubElement(document, tr, "th", "Vaccin",       "center");
                createBasicSubElement(document, tr, "th", "1ère dose",    "center");
                createBasicSubElement(document, tr, "th", "2ème dose",    "center");
                createBasicSubElement(document, tr, "th", "Rappel",       "center");

                thead.AppendChild(tr);
                table.AppendChild(thead);

                tbody = document.CreateElement("tbody", hl7Uri);

                // Consecutive items with the same medicament are merged into one row. The inner
                // loop walks forward from i until the name changes, and i = j - 1 makes the outer
                // i++ resume at the first item of the next group. For names A, A, B: row A gets
                // cells vac0 and vac1, and row B gets vac2. A repeated name that is not adjacent
                // starts a new row.
                for (int i = 0; i < donneesVaccinations.Count; i++)
                {
                    // These stay empty in this mode, so the region and comment references built
                    // from them become a bare "#".
                    string vaccinIdTd         = "";
                    string regionIdTd         = "";
                    string vaccinStatutIdTd   = "";

                    tr = document.CreateElement("tr", hl7Uri);

                    // Nom du vaccin
                    createBasicSubElement(document, tr, "td", donneesVaccinations[i].medicament);

                    // On récupère les doses pour les ajouter dans les colonnes suivantes
                    int j = i;
                    // A row receives one dose cell per item in its group, whatever the group size.
                    for (; j < donneesVaccinations.Count; j++)
                    {
                        clTraitementAuLongCours donnees2 = donneesVaccinations[j];
                        if (donnees2.medicament != donneesVaccinations[i].medicament)
                            break;

                        XmlElement td = document.CreateElement("td", hl7Uri);
                        XmlElement content = document.CreateElement("content", hl7Uri);

                        att = document.CreateAttribute("ID");
                        // The ID uses the absolute index j, which is the item's position in
                        // donneesVaccinations and keeps the ID unique across rows.
                        vaccinIdTd = "vac" + j.ToString();
                        att.Value = vaccinIdTd;
                        content.Attributes.Append(att);

                        // Each dose cell shows only whether that item is valid: "Oui" or "Non".
                        content.InnerText = donnees2.valide ? "Oui" : "Non";

                        td.AppendChild(content);
                        tr.AppendChild(td);

                        // One ID per item, in item order, keeps the lists aligned with
                        // donneesVaccinations. The same vac ID serves both as the entry text
                        // reference and as the product-name reference.
                        vaccinIds.Add(vaccinIdTd);
                        datesIds.Add(vaccinIdTd);
                        exeRegionIds.Add(regionIdTd);
                        DMProduitsIds.Add(vaccinStatutIdTd);

                    }
                    i = j - 1;

                    tbody.AppendChild(tr);
                }

                table.AppendChild(tbody);
                text.AppendChild(table);
            }

            section.AppendChild(text);


            // *******************************************************
            //   Entrées
            // *******************************************************

            for (int jj = 0; jj < vaccinIds.Count; jj++)
            {
                // One coded entry is built per recorded ID. jj indexes both the ID lists and
                // donneesVaccinations, which relies on the one-ID-per-item rule kept above.
                XmlElement entry               = document.CreateElement("entry", hl7Uri);
                XmlElement substanceAdministrat= document.CreateElement("substanceAdministration", hl7Uri);

                // SBADM in event mood with negationInd false records an administration that took
                // place.
                att = document.CreateAttribute("classCode");   att.Value = "SBADM"; substanceAdministrat.Attributes.Append(att);
                att = document.CreateAttribute("moodCode");    att.Value = "EVN";   substanceAdministrat.Attributes.Append(att);
                att = document.CreateAttribute("negationInd"); att.Value = "false"; substanceAdministrat.Attributes.Append(att);

                // Suivi thérapeutique
                XmlElement templateIdSubstanceAdmin = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.24");
                substanceAdministrat.AppendChild(templateIdSubstanceAdmin);

                templateIdSubstanceAdmin = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.12");
                substanceAdministrat.AppendChild(templateIdSubstanceAdmin);

                templateIdSubstanceAdmin = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.45");
                substanceAdministrat.AppendChild(templateIdSubstanceAdmin);

                XmlElement id = document.CreateElement("id", hl7Uri);
                att = document.CreateAttribute("root");
                // The entry id root is a GUID derived from lps_oid plus a document identifier.
                // Without a previous instance ID, the current instanceDocumentId is used. The
                // value does not depend on jj, so every entry of one call gets the same root.
                if (ancienneInstanceDocumentId.Length > 0)
                {
                    string docid = ancienneInstanceDocumentId;

                    // L'id est un oid du lps
                    if (ancienneInstanceDocumentId.Length > lps_oid.Length && ancienneInstanceDocumentId.Substring(0, lps_oid.Length) == lps_oid)
                    {
                        // When the previous instance ID starts with lps_oid, the second-to-last
                        // dot-separated token is kept, and if it holds a caret, the piece after
                        // the first caret. For "<lps_oid>.12^34.1" this gives "34".
                        string[] toks = ancienneInstanceDocumentId.Split('.');
                        docid = toks[toks.Length - 2];
                        if (docid.Contains("^"))
                            docid = docid.Split('^')[1];
                    }

                    att.Value = GuidFromString(lps_oid + docid).ToString().ToUpper();
                }
                else
                    att.Value = GuidFromString(lps_oid + instanceDocumentId).ToString().ToUpper();

                id.Attributes.Append(att);
                substanceAdministrat.AppendChild(id);

                // Vaccination
                creerCodeElement(document, substanceAdministrat, "INITIMMUNIZ", "Première vaccination", "2.16.840.1.113883.5.4", "HL7:ActCode", "code");

                // Notes utiles
                XmlElement textsubSub       = document.CreateElement("text", hl7Uri);
                XmlElement REFERENCE        = document.CreateElement("reference", hl7Uri);
                // The entry text points to the narrative row in note mode, or to the dose cell in
                // summary mode, through vaccinIds.
                att = document.CreateAttribute("value"); att.Value = "#" + vaccinIds[jj]; REFERENCE.Attributes.Append(att);
                textsubSub.AppendChild(REFERENCE);
                substanceAdministrat.AppendChild(textsubSub);

                // Statut de l'élément
                XmlElement statusCode = document.CreateElement("statusCode", hl7Uri);
                att = document.CreateAttribute("code");  att.Value = "completed"; statusCode.Attributes.Append(att);
                substanceAdministrat.AppendChild(statusCode);

                // Date défini pour l'élément de vaccination
                XmlElement effectiveTime = document.CreateElement("effectiveTime", hl7Uri);

                // Dates longer than 8 characters are cut to their first 8. Lengths 1 to 8,
                // including exactly 8, are copied as they are. An empty date gives nullFlavor NAV.
                if (donneesVaccinations[jj].dateDebut.Length > 8) // Bon format
                {
                    att = document.CreateAttribute("value");
                    att.Value = donneesVaccinations[jj].dateDebut.Substring(0, 8);
                }
                else if (donneesVaccinations[jj].dateDebut.Length > 0)
                {
                    att = document.CreateAttribute("value");
                    att.Value = donneesVaccinations[jj].dateDebut;
                }
                else
                {
                    att = document.CreateAttribute("nullFlavor");
                    att.Value = "NAV";
                }
                effectiveTime.Attributes.Append(att);
                substanceAdministrat.AppendChild(effectiveTime);

                // La voie d'administration
                XmlElement routeCode = document.CreateElement("routeCode", hl7Uri);
                // A non-empty route is written as the code itself; an empty one becomes nullFlavor
                // NA.
                if (donneesVaccinations[jj].route.Length > 0)
                {
                    att = document.CreateAttribute("code");
                    att.Value = donneesVaccinations[jj].route;
                    routeCode.Attributes.Append(att);
                }
                else
                {
                    att = document.CreateAttribute("nullFlavor");
                    att.Value = "NA";
                    routeCode.Attributes.Append(att);
                }
                substanceAdministrat.AppendChild(routeCode);

                // Région de l'injection
                if (donneesVaccinations[jj].regionAdministration.Length > 0)
                {
                    // site d'administration
                    XmlElement approachSiteCode = document.CreateElement("approachSiteCode", hl7Uri);
                    // The site element is added only when region text exists. Its code is always
                    // "LD" from the HL7 administration-site system, and the free region text goes
                    // only into displayName.
                    att = document.CreateAttribute("code");
                    att.Value = "LD";
                    approachSiteCode.Attributes.Append(att);
                    att = document.CreateAttribute("codeSystem");
                    att.Value = "2.16.840.1.113883.5.1052";
                    approachSiteCode.Attributes.Append(att);
                    att = document.CreateAttribute("codeSystemName");
                    att.Value = "HumanSubstanceAdministrationSite";
                    approachSiteCode.Attributes.Append(att);
                    att = document.CreateAttribute("displayName");
                    att.Value = donneesVaccinations[jj].regionAdministration;
                    approachSiteCode.Attributes.Append(att);

                    // Note utiles
                    XmlElement originalText = document.CreateElement("originalText", hl7Uri);
                    XmlElement reference = document.CreateElement("reference", hl7Uri);
                    att = document.CreateAttribute("value");
                    // In summary mode exeRegionIds holds empty strings, so this reference is just
                    // "#".
                    att.Value = "#" + exeRegionIds[jj];
                    reference.Attributes.Append(att);
                    originalText.AppendChild(reference);
                    approachSiteCode.AppendChild(originalText);

                    substanceAdministrat.AppendChild(approachSiteCode);
                }

                // Quantité administrée
                XmlElement doseQuantity = document.CreateElement("doseQuantity", hl7Uri);
                att = document.CreateAttribute("value");
                // Commas in the text of quantiteMin are replaced by dots, so a value printed as
                // 0,5 is written as 0.5.
                att.Value = donneesVaccinations[jj].quantiteMin.ToString().Replace(",", ".");
                doseQuantity.Attributes.Append(att);
                substanceAdministrat.AppendChild(doseQuantity);

                // Vaccin administré
                XmlElement consumable = document.CreateElement("consumable", hl7Uri);
                att = document.CreateAttribute("typeCode");
                att.Value = "CSM";
                consumable.Attributes.Append(att);

                XmlElement manufacturedProduct = document.CreateElement("manufacturedProduct", hl7Uri);
                att = document.CreateAttribute("classCode");
                att.Value = "MANU";
                manufacturedProduct.Attributes.Append(att);

                XmlElement templateIdManufProduct = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.53");
                manufacturedProduct.AppendChild(templateIdManufProduct);

                templateIdManufProduct = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.7.2");
                manufacturedProduct.AppendChild(templateIdManufProduct);

                templateIdManufProduct = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.43");
                manufacturedProduct.AppendChild(templateIdManufProduct);


                XmlElement manufacturedMaterial = document.CreateElement("manufacturedMaterial", hl7Uri);

                // Le vaccin utilisé
                creerCodeElement(document, manufacturedMaterial, donneesVaccinations[jj].code.TrimStart('0'), donneesVaccinations[jj].medicament, "1.2.250.1.213.2.3.1", "CIS", "code");

                // Note utiles
                XmlElement originalTextSubSub   = document.CreateElement("originalText", hl7Uri);
                XmlElement ReferenceTextSubSub  = document.CreateElement("reference", hl7Uri);

                att = document.CreateAttribute("value");
                att.Value = "#" + datesIds[jj];

                ReferenceTextSubSub.Attributes.Append(att);
                originalTextSubSub.AppendChild(ReferenceTextSubSub);
                // manufacturedMaterial has no children before creerCodeElement, so FirstChild is
                // taken to be the CIS code element just added, and the originalText pointing at
                // the product-name ID is placed inside it. The CIS code has its leading zeros
                // trimmed, so 0061 becomes 61 and an all-zero code becomes empty.
                manufacturedMaterial.FirstChild.AppendChild(originalTextSubSub);

                // LastChild is read before name and lotNumberText are appended, so it is still
                // that same code element. The ATC and CIP translations are nested under it, and
                // moving those appends earlier would change which node is picked.
                XmlElement codeVaccin = (XmlElement)manufacturedMaterial.LastChild;
                
                // Classification ATC
                if (donneesVaccinations[jj].codeATC.Length > 0)
                    creerCodeElement(document, codeVaccin, donneesVaccinations[jj].codeATC.TrimStart('0'), donneesVaccinations[jj].libelleATC, "2.16.840.1.113883.6.73", "ATC", "translation");

                // Classification CIP
                if (donneesVaccinations[jj].codeForme.Length > 0)
                    creerCodeElement(document, codeVaccin, donneesVaccinations[jj].codeForme.TrimStart('0'), "", "1.2.250.1.213.2.3.2", "CIP", "translation");

                // En clair
                XmlElement name = document.CreateElement("name", hl7Uri);
                name.InnerText = donneesVaccinations[jj].medicament;
                manufacturedMaterial.AppendChild(name);

                // Numéro de lot
                XmlElement lotNumberText = document.CreateElement("lotNumberText", hl7Uri);
                lotNumberText.InnerText = donneesVaccinations[jj].lotNumber;
                manufacturedMaterial.AppendChild(lotNumberText);

                manufacturedProduct.AppendChild(manufacturedMaterial);
                consumable.AppendChild(manufacturedProduct);
                substanceAdministrat.AppendChild(consumable);

                // Auteur
                creerAuteur(document, substanceAdministrat);
                // creerAuteur must run first, because the AUT type and OP context control are set
                // on the first author element found anywhere under this substanceAdministration.
                XmlElement author = (XmlElement)substanceAdministrat.GetElementsByTagName("author")[0];
                att = document.CreateAttribute("typeCode");
                att.Value = "AUT";
                author.Attributes.Append(att);

                att = document.CreateAttribute("contextControlCode");
                att.Value = "OP";
                author.Attributes.Append(att);

                // Mise en place des valeurs du rang de vaccination
                XmlElement entryRelationship2 = document.CreateElement("entryRelationship", hl7Uri);
                att = document.CreateAttribute("typeCode");
                att.Value = "SUBJ";
                entryRelationship2.Attributes.Append(att);

                XmlElement observation = document.CreateElement("observation", hl7Uri);
                att = document.CreateAttribute("classCode");
                att.Value = "OBS";
                observation.Attributes.Append(att);
                att = document.CreateAttribute("moodCode");
                att.Value = "EVN";
                observation.Attributes.Append(att);

                // séquence de vaccination
                templateId = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.46");
                observation.AppendChild(templateId);

                // Modèle spécifique
                templateId = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.82");
                observation.AppendChild(templateId);

                // Rang de la vaccination
                creerCodeElement(document, observation, "30973-2", "Rang de la vaccination", "2.16.840.1.113883.6.1", "LOINC", "code");

                // Statut de l'observation
                XmlElement statusCodeEntry = document.CreateElement("statusCode", hl7Uri);
                att = document.CreateAttribute("code");
                att.Value = "completed";
                statusCodeEntry.Attributes.Append(att);
                observation.AppendChild(statusCodeEntry);

                // Valeur du rang
                XmlElement value = document.CreateElement("value", hl7Uri);
                // Creating the attribute with the XML Schema instance namespace makes the xsi
                // prefix bound to that namespace.
                att = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
                att.Value = "INT";
                value.Attributes.Append(att);
                att = document.CreateAttribute("value");
                // rangVaccination is written as is, so a rank of 0 is output as the value 0.
                att.Value = Convert.ToString(donneesVaccinations[jj].rangVaccination);
                value.Attributes.Append(att);

                observation.AppendChild(value);

                entryRelationship2.AppendChild(observation);

                substanceAdministrat.AppendChild(entryRelationship2);

                // Réaction éventuelle
                creerCommentaireElement(document, substanceAdministrat, donneesVaccinations[jj].reactionEventuelle, DMProduitsIds[jj]);

                // The comment sub-entry added above holds reactionEventuelle and references
                // DMProduitsIds[jj]. That element is an empty string in summary mode, so the
                // reference there is "#".
                entry.AppendChild(substanceAdministrat);
                
                section.AppendChild(entry);
            }

            // After all entries are built, the section becomes the only child of a new component,
            // which is appended to elt.
            component.AppendChild(section);
            elt.AppendChild(component);
        }

        /// <summary>
        /// Appends to parentElt a SUBJ entryRelationship holding an event act coded LOINC 48767-8.
        /// Its text carries the comment and a reference to "#" plus the given ID, followed by
        /// statusCode completed.
        /// </summary>
        public void creerCommentaireElement(XmlDocument document, XmlElement parentElt, string commentaire, string reference)
        {
            XmlElement subEntryCommentaire = document.CreateElement("entryRelationship", hl7Uri);
            XmlAttribute att;
            att = document.CreateAttribute("typeCode");
            att.Value = "SUBJ";
            subEntryCommentaire.Attributes.Append(att);

            XmlElement act = document.CreateElement("act", hl7Uri);
            att = document.CreateAttribute("classCode");
            att.Value = "ACT";
            act.Attributes.Append(att);
            att = document.CreateAttribute("moodCode");
            att.Value = "EVN";
            act.Attributes.Append(att);

            XmlElement templateIdContexte = creerTemplateIdElement(document, "2.16.840.1.113883.10.20.1.40");
            act.AppendChild(templateIdContexte);

            templateIdContexte = creerTemplateIdElement(document, "1.3.6.1.4.1.19376.1.5.3.1.4.2");
            act.AppendChild(templateIdContexte);

            templateIdContexte = creerTemplateIdElement(document, "1.2.250.1.213.1.1.3.32");
            act.AppendChild(templateIdContexte);

            creerCodeElement(document, act, "48767-8", "Commentaire", "2.16.840.1.113883.6.1", "LOINC", "code");

            XmlElement textCommentaire = document.CreateElement("text", hl7Uri);

            // Texte effectif du commentaire
            if (commentaire.Length > 0)
                textCommentaire.InnerText = commentaire;

            // An empty comment leaves the text element holding only the reference. A non-empty
            // comment is set first, so its text node comes before the reference element.
            XmlElement refTextCommentaire = document.CreateElement("reference", hl7Uri);
            att = document.CreateAttribute("value");
            att.Value = "#" + reference;
            refTextCommentaire.Attributes.Append(att);
            textCommentaire.AppendChild(refTextCommentaire);

            act.AppendChild(textCommentaire);

            XmlElement statusCodeCommentaire = document.CreateElement("statusCode", hl7Uri);
            att = document.CreateAttribute("code");
            att.Value = "completed";
            statusCodeCommentaire.Attributes.Append(att);
            act.AppendChild(statusCodeCommentaire);

            subEntryCommentaire.AppendChild(act);

            parentElt.AppendChild(subEntryCommentaire);
        }



        /// <summary>
        /// Création du du CSE
        /// </summary>
        public XmlDocument creerDocumentCSE(clPathologies synthese, DateTime dateEnvoi, bool avecAllergies, List<annuaireSante> destinataires = null)
        {
            XmlDocument document = new XmlDocument();

            // _butCDA is set before any section is built, so ajoutNoteDeVaccination takes its
            // summary-table branch for this document.
            _butCDA = butCDA.pourCSE;

            // Only non-null parents are passed to creerDocumentCommun, so the list may hold zero,
            // one or two people.
            List<clUnePersonne> p = new List<clUnePersonne>();
            if (synthese.parent1 != null)
                p.Add(synthese.parent1);
            if (synthese.parent2 != null)
                p.Add(synthese.parent2);

            _typeDoc = synthese.typeDoc;

            // creerDocumentCommun returns the root element that receives every header part and the
            // body. It is attached to the document only at the end.
            XmlElement elt = creerDocumentCommun(document, dateEnvoi, destinataires, false, p);
            creerParticipant(document, elt);

            string FS = "";
            // Unlike ajoutNoteDeVaccination, the DR prefix here requires both estMedecin and
            // profession "10".
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                FS = "DR";

            creerReferenceDocument(document, elt, FS);
            // A relatedDocument is written only when this document replaces a previous instance.
            if (ancienneInstanceDocumentId.Length > 0)
                creerRelatedDocument(document, elt);
            creerComponentOf(document, elt);

            XmlElement component;
            XmlElement structuredBody;

            component       = document.CreateElement("component", hl7Uri);
            structuredBody  = document.CreateElement("structuredBody", hl7Uri);

            // Body sections are appended in this order, which is the order they appear in the
            // output. Allergies are included only when avecAllergies is true.
            ajouterModeDeVieStructures(document, structuredBody, synthese.facteursDeRisqueModeDeVieStructures);
            ajouterAntecedentsMedicaux(document, structuredBody, synthese.antecedantsMedicaux, structuredBody);
            ajouterSignesVitaux(document, structuredBody, synthese);
            ajouterDeveloppementPsychomoteur(document, structuredBody, synthese);

            if (avecAllergies)
                ajouterAllergies(document, structuredBody, synthese.allergies, structuredBody);

            // synthese.vaccins feeds the summary table. An empty list gives a section with a
            // header-only table and no entries.
            ajoutNoteDeVaccination(document, structuredBody, synthese.vaccins);
            ajouterTraitementsStructures(document, structuredBody, synthese);
            ajouterPlanDeSoins(document, structuredBody, synthese);

            component.AppendChild(structuredBody);
            elt.AppendChild(component);

            // The root is appended last, after the body has been attached to it.
            document.AppendChild(elt);
            return document;

        }


    }

}
