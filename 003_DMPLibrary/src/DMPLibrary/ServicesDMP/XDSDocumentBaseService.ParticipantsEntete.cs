/*
 * Builds the header sections of an HL7 CDA XML document: patient, treating physician participant,
 * author, custodian, recipients, legal authenticator, replaced-document link, documented service
 * event and encounter. Each creer* method creates its elements in the hl7Uri namespace through the
 * XmlDocument it receives and fills them from instance fields and from the
 * AuthentificationUtil_instance singleton. Most of them attach the finished subtree to eltDoc as
 * their last step, so the order in which the caller invokes them fixes the order of sections in
 * the output. creerAssignedEntity is shared by the legal authenticator and the service performer,
 * and creerOrganisation by the custodian and the performer's organization, while
 * creerEffectiveTime returns its element instead of appending it. Branches depend on _butCDA,
 * codeTypeDocument and whether the logged-in user is a physician (estMedecin).
 */
using System;
using System.Xml;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        //! \brief creerPatient creer le patient dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //!</li>
        //!</ul>
        //<recordTarget>
        //    <patientRole>
        //    <id extension="234567890123456789012345" root="42.666.666" />
        //    <id extension="242424242424242424" root="1.2.250.1.213.1.4.2" />
        //    <id extension="1.3.4.5.678.0" root="1.3.4" />
        private void creerPatient(XmlDocument document, XmlElement eltDoc)
        {
            // The whole recordTarget subtree is built detached and only attached to eltDoc at the
            // end, so if a step fails midway (for example the birth date Substring) nothing
            // partial is added to the document.
            XmlElement eltRecordTarget = document.CreateElement("recordTarget", hl7Uri);
            XmlAttribute eltAttr;

            //    <patientRole>
            XmlElement eltPatientRole = document.CreateElement("patientRole", hl7Uri);

            // Plain string equality, so classCode="PAT" is added only for the exact,
            // case-sensitive value "SYNTH"; every other document type leaves patientRole without
            // attributes.
            if (codeTypeDocument == "SYNTH")
            {
                eltAttr = document.CreateAttribute("classCode");
                eltAttr.Value = "PAT";
                eltPatientRole.Attributes.Append(eltAttr);
            }

            XmlElement eltId;

            //<id extension="234567890123456789012345" root="1.2.250.1.213.1.4.10" />  INS-C salle blanche
            if (patientInsOld.Length > 0)
            {
                // This first id is written only when patientInsOld is a non-empty string; an empty
                // value simply drops it, and the field must not be null because its Length is read
                // first.
                eltId = document.CreateElement("id", hl7Uri);
                eltAttr = document.CreateAttribute("extension");
                eltAttr.Value = patientInsOld;
                eltId.Attributes.Append(eltAttr);

                eltAttr = document.CreateAttribute("root");
                eltAttr.Value = oidINSC_Prod;
                eltId.Attributes.Append(eltAttr);
                eltPatientRole.AppendChild(eltId);
            }


            //<id extension="1.2.3.456.0" root="2.16.840.1.113883.4.6" />   <=> oidNIR
            {
                // Unlike the previous id, this one is always written, even when NIR_Assure is
                // empty, so patientRole always carries at least this id and the local one below.
                eltId = document.CreateElement("id", hl7Uri);
                eltAttr = document.CreateAttribute("extension");
                eltAttr.Value = NIR_Assure;
                eltId.Attributes.Append(eltAttr);

                eltAttr = document.CreateAttribute("root");
                // A per-patient root in _oidNIRPatient takes priority; only when it is empty does
                // the class-level oidNIR supply the root.
                if (_oidNIRPatient.Length > 0)
                {
                    eltAttr.Value = _oidNIRPatient;
                }
                else
                {
                    eltAttr.Value = oidNIR;
                }
                eltId.Attributes.Append(eltAttr);
                eltPatientRole.AppendChild(eltId);
            }

            //<id extension="1.3.4.5.678.0" root="1.3.4" />
            {
                eltId = document.CreateElement("id", hl7Uri);
                eltAttr = document.CreateAttribute("extension");
                // The extension is built from the software instance and the local patient id with
                // a literal ".2." between them, e.g. instanceLogiciel "A.B" and patient_id "42"
                // give "A.B.2.42", under root lps_oid.
                eltAttr.Value = instanceLogiciel + ".2." + patient_id;
                eltId.Attributes.Append(eltAttr);

                eltAttr = document.CreateAttribute("root");
                eltAttr.Value = lps_oid;
                eltId.Attributes.Append(eltAttr);
                eltPatientRole.AppendChild(eltId);
            }


            // The patient's identity, contact and birth data are gathered into a clUnePersonne so
            // that creerPersonneDansEntity, which receives it with the label "patient", can write
            // them under patientRole after the ids appended above.
            DMPLibrary.Tools.CDAReader.clUnePersonne pat = new DMPLibrary.Tools.CDAReader.clUnePersonne();
            pat.adresse = adressePatient;
            pat.tels = telsPatient;
            pat.sexe = sexePatient;
            pat.prenom = prenom_Beneficiaire;
            pat.nom = nom_Famille;
            pat.nomUtilise = nom_Usuel;
            // Only the first eight characters are kept, e.g. "19800215103000" becomes "19800215";
            // date_Naissance must be at least eight characters long or Substring throws
            // ArgumentOutOfRangeException.
            pat.dateNaissanceStr = date_Naissance.Substring(0, 8);


            // A fresh adresseStruct is assigned before its members are set, so the birth place
            // fields below fill a new structure rather than one left on pat.
            pat.adresseNaissance = new DMPLibrary.Tools.CDAReader.adresseStruct();
            pat.adresseNaissance.lieuInsee = codeLieuDeNaissance;
            pat.adresseNaissance.cp = codePostalNaissance;
            pat.adresseNaissance.ville = villeNaissance;


            // Called after the three id elements are appended, so the person data follows the ids
            // inside patientRole.
            creerPersonneDansEntity(document, eltPatientRole, pat, "patient");


            // patientRole goes into recordTarget only now, once ids and person data are complete,
            // and recordTarget is then appended as the last child of eltDoc.
            eltRecordTarget.AppendChild(eltPatientRole);
            eltDoc.AppendChild(eltRecordTarget);
        }

        //! \brief creerParticipant creer le medecin traitant dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //</participant>
        // <participant typeCode="INF">
        //    <functionCode code="PCP" codeSystem="2.16.840.1.113883.5.88" displayName="Médecin Traitant"/>
        //    <time xsi:type="IVL_TS" value="20130718"/>
        //    <associatedEntity classCode="PROV">
        //      <id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL^NOM^PRENOM"/>
        //            <addr nullFlavor="NASK"/>
        //      <telecom value="tel:..."/>
        //      <associatedPerson>
        //        <name>
        //          <given>PRENOM</given>
        //          <family>NOM</family>
        //        </name>
        //      </associatedPerson>
        //    </associatedEntity>
        //  </participant>
        private void creerParticipant(XmlDocument document, XmlElement eltDoc)
        {
            // Builds one participant element describing the treating physician from the logged-in
            // user's data; as with the other builders, it stays detached until the final
            // AppendChild.
            XmlAttribute eltAttr;


            XmlElement eltParticipant = document.CreateElement("participant", hl7Uri);

            //<participant typeCode="INF">
            eltAttr = document.CreateAttribute("typeCode");
            // typeCode and the functionCode values below are fixed constants; nothing in this
            // method varies them.
            eltAttr.Value = "INF";
            eltParticipant.Attributes.Append(eltAttr);

            XmlElement eltFunctionCode = document.CreateElement("functionCode", hl7Uri);

            //    <functionCode code="PCP" codeSystem="2.16.840.1.113883.5.88" displayName="Médecin Traitant"/>
            eltAttr = document.CreateAttribute("code");
            eltAttr.Value = "PCP";
            eltFunctionCode.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("codeSystem");
            eltAttr.Value = "2.16.840.1.113883.5.88";
            eltFunctionCode.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("displayName");
            eltAttr.Value = "Médecin Traitant";
            eltFunctionCode.Attributes.Append(eltAttr);
            eltParticipant.AppendChild(eltFunctionCode);



            XmlElement eltTime = document.CreateElement("time", hl7Uri);

            //    <time xsi:type="IVL_TS" value="20130718"/>
            eltAttr = document.CreateAttribute("xsi:type", "http://www.w3.org/2001/XMLSchema-instance");
            // The attribute was created with the XML Schema instance namespace URI, so the xsi
            // prefix is bound to that namespace when the document is written; the value comes from
            // temps_cda, the same timestamp used by the author, the authenticator and the service
            // event.
            eltAttr.Value = "IVL_TS";
            eltTime.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("value");
            eltAttr.Value = temps_cda;
            eltTime.Attributes.Append(eltAttr);
            eltParticipant.AppendChild(eltTime);


            XmlElement eltAssociatedEntity = document.CreateElement("associatedEntity", hl7Uri);

            //    <associatedEntity classCode="PROV">
            eltAttr = document.CreateAttribute("classCode");
            eltAttr.Value = "PROV";
            eltAssociatedEntity.Attributes.Append(eltAttr);

            XmlElement elt;

            //<id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL^NOM^PRENOM"/>
            elt = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            // Same root as the author and assignedEntity ids, so the participant's id can be
            // matched against the author's.
            eltAttr.Value = oidGestionDePersonnes;
            elt.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("extension");
            // A physician gets type_Id_National and id_National joined with no separator, e.g. "T"
            // and "123" give "T123"; any other user gets the name and first name appended with
            // '^', e.g. "T123^NOM^PRENOM".
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
            }
            else
            {
                eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National + "^" + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + "^" + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin;
            }
            elt.Attributes.Append(eltAttr);
            eltAssociatedEntity.AppendChild(elt);


            //            <addr nullFlavor="NASK"/>
            elt = document.CreateElement("addr", hl7Uri);
            // The address is never filled: it is always written with nullFlavor NASK.
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltAssociatedEntity.AppendChild(elt);

            //            <telecom value="tel:..."/>
            elt = document.CreateElement("telecom", hl7Uri);
            eltAttr = document.CreateAttribute("value");
            // All space characters are removed before the "tel:" prefix is added, e.g. "01 23 45"
            // becomes "tel:012345"; other separators are kept and telMedecin must not be null.
            eltAttr.Value = "tel:" + telMedecin.Replace(" ", "");
            elt.Attributes.Append(eltAttr);
            eltAssociatedEntity.AppendChild(elt);

            //      <associatedPerson>
            XmlElement eltAssociatedPerson = document.CreateElement("associatedPerson", hl7Uri);

            //        <name>
            XmlElement eltName = document.CreateElement("name", hl7Uri);

            //          <given>PRENOM</given>
            elt = document.CreateElement("given", hl7Uri);
            // Given and family names come from the same singleton fields as the '^' form of the id
            // extension, so both describe the same person.
            elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin;
            eltName.AppendChild(elt);
            //          <family>NOM</family>
            elt = document.CreateElement("family", hl7Uri);
            elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
            eltName.AppendChild(elt);

            // Assembly runs inside out: name into associatedPerson, that into associatedEntity,
            // then into participant, which is attached last.
            eltAssociatedPerson.AppendChild(eltName);

            eltAssociatedEntity.AppendChild(eltAssociatedPerson);


            eltParticipant.AppendChild(eltAssociatedEntity);
            eltDoc.AppendChild(eltParticipant);
        }

        //! \brief creerAuteur creer l'auteur du CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //    <author>
        //      <time value="20130718"/>
        //      <assignedAuthor>
        //        <id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL"/>
        //        <code code="M15_30" codeSystem="2.16.840.1.113883.2.8.11.1.37" displayName="..."/>
        //        <addr nullFlavor="NASK"/>
        //        <telecom nullFlavor="NASK"/>
        //        <assignedPerson>
        //          <name>
        //            <prefix>M</prefix>
        //            <given>PRENOM</given>
        //            <family>NOM</family>
        //            <suffix>DR</suffix>
        //          </name>
        //        </assignedPerson>
        //        <representedOrganization>
        //          <id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE"/>
        //          <name>NOM_STRUCTURE</name>
        //        </representedOrganization>
        //      </assignedAuthor>
        //    </author>
        private void creerAuteur(XmlDocument document, XmlElement eltDoc)
        {
            XmlElement eltAuthor = document.CreateElement("author", hl7Uri);
            XmlAttribute eltAttr;

            // Only the vaccination purpose sets typeCode AUT and contextControlCode OP on author;
            // for every other purpose the author element has no attributes.
            if (_butCDA == butCDA.pourVaccin)
            {
                eltAttr = document.CreateAttribute("typeCode");
                eltAttr.Value = "AUT";
                eltAuthor.Attributes.Append(eltAttr);

                eltAttr = document.CreateAttribute("contextControlCode");
                eltAttr.Value = "OP";
                eltAuthor.Attributes.Append(eltAttr);
            }



            XmlElement elt;

            //      <time value="20130718"/>
            elt = document.CreateElement("time", hl7Uri);
            eltAttr = document.CreateAttribute("value");
            // The author time is temps_cda, the same value used for the other header timestamps
            // built here.
            eltAttr.Value = temps_cda;
            elt.Attributes.Append(eltAttr);
            eltAuthor.AppendChild(elt);

            XmlElement eltAssignedAuthor = document.CreateElement("assignedAuthor", hl7Uri);


            //<id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL"/>
            XmlElement eltId = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            eltAttr.Value = oidGestionDePersonnes;
            eltId.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("extension");
            // Both branches produce type_Id_National followed directly by id_National, so the
            // author id does not depend on estMedecin, unlike the participant id.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
            }
            else
            {
                eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
            }
            eltId.Attributes.Append(eltAttr);
            eltAssignedAuthor.AppendChild(eltId);

            //        <code code="M15_30" codeSystem="2.16.840.1.113883.2.8.11.1.37" displayName="..."/>
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                // The specialty lookup first tries "G15_" + profession + "/" + savoirFaireRPPS,
                // e.g. profession "10" and savoirFaireRPPS "X" give "G15_10/X"; when that returns
                // null it retries with "G15_" + profession alone, e.g. "G15_10", and the resulting
                // role code is written as a code element.
                DMPLibrary.VIHF.Role roleAuth = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession + "/" + AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                if (roleAuth == null)
                {
                    roleAuth = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession);
                }
                creerCodeElementRole(document, eltAssignedAuthor, "code", "JDV_J56-AuthorSpecialty-DMP.xml", roleAuth.code, "");
            }
            else
            {
                // Users who are not physicians always get the fixed table code
                // "SECRETARIAT_MEDICAL" from the same value set.
                creerCodeElementRole(document, eltAssignedAuthor, "code", "JDV_J56-AuthorSpecialty-DMP.xml", "SECRETARIAT_MEDICAL", "");
            }


            //        <addr nullFlavor="NASK"/>
            elt = document.CreateElement("addr", hl7Uri);
            // Address and telecom are always written with nullFlavor NASK; the author's own
            // contact data is never emitted.
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltAssignedAuthor.AppendChild(elt);

            //        <telecom nullFlavor="NASK"/>
            elt = document.CreateElement("telecom", hl7Uri);
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltAssignedAuthor.AppendChild(elt);


            //        <assignedPerson>
            XmlElement eltAssignedPerson = document.CreateElement("assignedPerson", hl7Uri);

            //          <name>
            XmlElement eltName = document.CreateElement("name", hl7Uri);

            //            <prefix>M</prefix>
            elt = document.CreateElement("prefix", hl7Uri);
            // The prefix "M" is written for every author, physician or not.
            elt.InnerText = "M";
            eltName.AppendChild(elt);

            //            <given>PRENOM</given>
            elt = document.CreateElement("given", hl7Uri);
            elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin;
            eltName.AppendChild(elt);

            //            <family>NOM</family>
            elt = document.CreateElement("family", hl7Uri);
            elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
            eltName.AppendChild(elt);

            //            <suffix>DR</suffix>
            string suffix = "DR";
            // The suffix "DR" is added only when the user is a physician and profession equals the
            // string "10"; every other author name ends at family.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                if (AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                {
                    elt = document.CreateElement("suffix", hl7Uri);
                    elt.InnerText = suffix;
                    eltName.AppendChild(elt);
                }
            }

            eltAssignedPerson.AppendChild(eltName);

            eltAssignedAuthor.AppendChild(eltAssignedPerson);


            //        <representedOrganization>
            XmlElement eltRepresentedOrganization = document.CreateElement("representedOrganization", hl7Uri);

            //          <id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE"/>  
            XmlElement eltIdRepresentedOrganization = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            // The organization id uses oidOrganisation as root and the user's
            // identifiant_structure as extension, the same pair creerOrganisation writes.
            eltAttr.Value = oidOrganisation;
            eltIdRepresentedOrganization.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("extension");
            eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure;
            eltIdRepresentedOrganization.Attributes.Append(eltAttr);
            eltRepresentedOrganization.AppendChild(eltIdRepresentedOrganization);

            //          <name>NOM_STRUCTURE</name>
            XmlElement eltNameRepresentedOrganization = document.CreateElement("name", hl7Uri);
            // The organization name is the user's nomStructure, written as the element's text.
            eltNameRepresentedOrganization.InnerText = AuthentificationUtil.AuthentificationUtil_instance.nomStructure;
            eltRepresentedOrganization.AppendChild(eltNameRepresentedOrganization);



            eltAssignedAuthor.AppendChild(eltRepresentedOrganization);



            // assignedAuthor is complete only here; it goes into author, and author is appended to
            // eltDoc last.
            eltAuthor.AppendChild(eltAssignedAuthor);
            eltDoc.AppendChild(eltAuthor);
        }

        /// <summary>
        /// Writes the organization children straight into eltDoc without a wrapper, so the caller
        /// passes the wrapping element (representedCustodianOrganization or
        /// representedOrganization); classCode only decides whether a standardIndustryClassCode may
        /// be added and sets no attribute.
        /// </summary>
        private void creerOrganisation(XmlDocument document, XmlElement eltDoc, bool classCode)
        {
            XmlAttribute eltAttr;



            //<id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE" assigningAuthorityName="GIP-CPS"/>
            XmlElement elt = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            eltAttr.Value = oidOrganisation;
            elt.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("extension");
            eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure;
            elt.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("assigningAuthorityName");
            // assigningAuthorityName is a fixed string that sits alongside oidOrganisation and
            // identifiant_structure on every organization id written here.
            eltAttr.Value = "GIP-CPS";
            elt.Attributes.Append(eltAttr);
            eltDoc.AppendChild(elt);

            //<name>NOM_STRUCTURE</name> 
            elt = document.CreateElement("name", hl7Uri);
            // Name, telecom and addr follow the id in that order; telecom and addr are always
            // NASK.
            elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.nomStructure;
            eltDoc.AppendChild(elt);

            //<telecom nullFlavor="NASK"/>
            elt = document.CreateElement("telecom", hl7Uri);
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltDoc.AppendChild(elt);

            //<addr nullFlavor="NASK"/> 
            elt = document.CreateElement("addr", hl7Uri);
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltDoc.AppendChild(elt);

            // For the TROD purpose the industry code "DEPISTAGE" is always written, whatever
            // classCode says; otherwise a code is written only when classCode is true and
            // industryClassCode is non-empty. The custodian passes false, so it gets this element
            // only for TROD.
            if (_butCDA == butCDA.pourTROD)
            {
                //<standardIndustryClassCode code="R02" codeSystem="2.16.840.1.113883.5.99" displayName="cabinet de spécialistes médicaux non classé ailleurs" />
                creerCodeElementRole(document, eltDoc, "standardIndustryClassCode", "JDV_J62-PracticeSettingCode-DMP.xml", "DEPISTAGE", "");
            }
            else
            {
                //<standardIndustryClassCode code="R02" codeSystem="2.16.840.1.113883.5.99" displayName="cabinet de spécialistes médicaux non classé ailleurs" />
                if (classCode)
                {
                    if (AuthentificationUtil.AuthentificationUtil_instance.industryClassCode.Length > 0)
                    {
                        // The user's industryClassCode is looked up in the J62 practice-setting
                        // table and written as standardIndustryClassCode.
                        creerCodeElementRole(document, eltDoc, "standardIndustryClassCode", "JDV_J62-PracticeSettingCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.industryClassCode, "");
                    }
                }
            }
        }

        private void creerCustodian(XmlDocument document, XmlElement eltDoc)
        {
            // custodian wraps assignedCustodian, which wraps the organization element that
            // creerOrganisation fills.
            XmlElement eltCustodian = document.CreateElement("custodian", hl7Uri);

            //    <assignedCustodian>
            XmlElement eltAssignedCustodian = document.CreateElement("assignedCustodian", hl7Uri);

            //        <representedCustodianOrganization>
            XmlElement eltRepresentedCustodianOrganization = document.CreateElement("representedCustodianOrganization", hl7Uri);

            // false keeps the standardIndustryClassCode out of the custodian except for the TROD
            // purpose.
            creerOrganisation(document, eltRepresentedCustodianOrganization, false);


            //        </representedCustodianOrganization>
            eltAssignedCustodian.AppendChild(eltRepresentedCustodianOrganization);

            //    </assignedCustodian>
            eltCustodian.AppendChild(eltAssignedCustodian);
            // The three wrappers are joined inside out, and custodian is appended to eltDoc only
            // once its organization content exists.
            eltDoc.AppendChild(eltCustodian);
        }


        //! \brief creerInformationRecipient creer les destinataires dans le CDA
        //    <informationRecipient typeCode="PRCP">
        //      <intendedRecipient>
        //        <id root="1.2.250.1.71.4.2.1" extension="IDENTIFICATION_NATIONALE_PP"/>
        //        <telecom value="mailto:MAIL_MSSANTE"/>
        //        <informationRecipient>
        //          <name><given>PRENOM</given><family>NOM</family></name>
        //        </informationRecipient>
        //        <receivedOrganization>
        //          <id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE"/>
        //          <name>RAISON_SOCIALE</name>
        //        </receivedOrganization>
        //      </intendedRecipient>
        //    </informationRecipient>
        private void creerInformationRecipient(XmlDocument document, XmlElement eltDoc, System.Collections.Generic.List<Tools.CDAReader.annuaireSante> destinataires)
        {
            // elt and eltAttr are reused for every element and attribute built in the loop; each
            // value is attached before the variable is reassigned.
            XmlElement elt;
            XmlAttribute eltAttr;

            // Writes one informationRecipient per directory entry, in list order; an empty list
            // adds nothing, duplicates produce duplicate elements, and the list itself must not be
            // null.
            foreach (Tools.CDAReader.annuaireSante destinataire in destinataires)
            {
                XmlElement eltInformationRecipient = document.CreateElement("informationRecipient", hl7Uri);
                eltAttr = document.CreateAttribute("typeCode");
                eltAttr.Value = "PRCP";
                eltInformationRecipient.Attributes.Append(eltAttr);
                XmlElement eltIntendedRecipient = document.CreateElement("intendedRecipient", hl7Uri);

                // The person id is written only when IdentificationNationalePP is non-empty;
                // creerIdElement is given the root and the extension is added here.
                if (destinataire.IdentificationNationalePP.Length > 0)
                {
                    elt = creerIdElement(document, oidGestionDePersonnes);
                    eltAttr = document.CreateAttribute("extension");
                    eltAttr.Value = destinataire.IdentificationNationalePP;
                    elt.Attributes.Append(eltAttr);
                    eltIntendedRecipient.AppendChild(elt);
                }

                // The messaging address is written only when present, prefixed with "mailto:",
                // e.g. "a@b" becomes "mailto:a@b".
                if (destinataire.mailMsSante.Length > 0)
                {
                    elt = document.CreateElement("telecom", hl7Uri);
                    eltAttr = document.CreateAttribute("value");
                    eltAttr.Value = "mailto:" + destinataire.mailMsSante;
                    elt.Attributes.Append(eltAttr);
                    eltIntendedRecipient.AppendChild(elt);
                }

                // The inner element reuses the name informationRecipient and always holds a name
                // with given and family, even when both strings are empty.
                XmlElement eltPersonne = document.CreateElement("informationRecipient", hl7Uri);
                XmlElement eltName = document.CreateElement("name", hl7Uri);
                elt = document.CreateElement("given", hl7Uri);
                elt.InnerText = destinataire.prenom;
                eltName.AppendChild(elt);
                elt = document.CreateElement("family", hl7Uri);
                elt.InnerText = destinataire.nom;
                eltName.AppendChild(elt);
                eltPersonne.AppendChild(eltName);
                eltIntendedRecipient.AppendChild(eltPersonne);

                // The organisation is written only when the directory entry names one.
                if (destinataire.raisonSociale.Length > 0)
                {
                    XmlElement eltOrganisation = document.CreateElement("receivedOrganization", hl7Uri);
                    // Inside an organization that is written, the id appears only when
                    // identifiantStructure is non-empty, while the name element is always written.
                    if (destinataire.identifiantStructure.Length > 0)
                    {
                        elt = creerIdElement(document, oidOrganisation);
                        eltAttr = document.CreateAttribute("extension");
                        eltAttr.Value = destinataire.identifiantStructure;
                        elt.Attributes.Append(eltAttr);
                        eltOrganisation.AppendChild(elt);
                    }
                    elt = document.CreateElement("name", hl7Uri);
                    elt.InnerText = destinataire.raisonSociale;
                    eltOrganisation.AppendChild(elt);
                    eltIntendedRecipient.AppendChild(eltOrganisation);
                }

                // Each recipient is attached to eltDoc as soon as its intendedRecipient is
                // complete, so earlier entries are already in the document if a later one fails.
                eltInformationRecipient.AppendChild(eltIntendedRecipient);
                eltDoc.AppendChild(eltInformationRecipient);
            }
        }


        /// <summary>
        /// Builds the assignedEntity used by both the legal authenticator and the service
        /// performer; prefixAuteur feeds the name, bCreerOrganisation adds representedOrganization
        /// and nomSimplifie switches to a one-string name.
        /// </summary>
        private void creerAssignedEntity(XmlDocument document, XmlElement eltDoc, string prefixAuteur, bool bCreerOrganisation, bool nomSimplifie)
        {
            // Whether this entity is the service performer is read from the parent: only a parent
            // carrying typeCode="PRF" sets it, which creerReferenceDocument does before calling
            // here; legalAuthenticator has no typeCode, so it stays false there.
            bool estPerfomerDOC = false;

            // The attribute indexer returns null when typeCode is absent, so the null test must
            // come before Value is read.
            if (eltDoc.Attributes["typeCode"] != null)
            {
                if (eltDoc.Attributes["typeCode"].Value == "PRF")
                {
                    estPerfomerDOC = true;
                }
            }

            XmlAttribute eltAttr;

            XmlElement eltAssignedEntity = document.CreateElement("assignedEntity", hl7Uri);


            //<id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL"/>
            XmlElement eltId = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            eltAttr.Value = oidGestionDePersonnes;
            eltId.Attributes.Append(eltAttr);
            eltAttr = document.CreateAttribute("extension");
            // Only a performer built for a user who is not a physician uses
            // ident_medecin_effectuant_acte as the extension, unchanged; every other case writes
            // type_Id_National followed by id_National.
            if (estPerfomerDOC == true)
            {
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin == false)
                {
                    eltAttr.Value = ident_medecin_effectuant_acte;
                }
                else
                {
                    eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
                }
            }
            else
            {
                eltAttr.Value = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
            }
            eltId.Attributes.Append(eltAttr);

            eltAssignedEntity.AppendChild(eltId);

            XmlElement elt;

            //        <code code="M15_30" codeSystem="2.16.840.1.113883.2.8.11.1.37" displayName="..."/>
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                DMPLibrary.VIHF.Role roleAuth = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession + "/" + AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                if (roleAuth == null )
                {
                    roleAuth = creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession);
                }
                creerCodeElementRole(document, eltAssignedEntity, "code", "JDV_J56-AuthorSpecialty-DMP.xml", roleAuth.code, "");
            }
            else
            {
                if (estPerfomerDOC == false)
                {
                    creerCodeElementRole(document, eltAssignedEntity, "code", "JDV_J56-AuthorSpecialty-DMP.xml", "SECRETARIAT_MEDICAL", "");
                }
            }

            //        <addr nullFlavor="NASK"/>
            elt = document.CreateElement("addr", hl7Uri);
            // Address and telecom are always NASK, as for the author.
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltAssignedEntity.AppendChild(elt);

            //        <telecom nullFlavor="NASK"/>
            elt = document.CreateElement("telecom", hl7Uri);
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "NASK";
            elt.Attributes.Append(eltAttr);
            eltAssignedEntity.AppendChild(elt);


            //        <assignedPerson>
            XmlElement eltAssignedPerson = document.CreateElement("assignedPerson", hl7Uri);

            //          <name>
            XmlElement eltName = document.CreateElement("name", hl7Uri);

            // With nomSimplifie the name is one text node: a physician gives prefixAuteur, first
            // name and name joined by spaces, e.g. "DR P N"; creerAuthenticator and
            // creerReferenceDocument both pass false, so they take the structured branch below.
            if (nomSimplifie)
            {
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
                {
                    eltName.InnerText = prefixAuteur + " " + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + " " + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
                }
                else
                {
                    // Without physician status, a performer's simple name is "DR " followed by the
                    // acting physician's first name and name; otherwise the user's own names are
                    // used with no prefix.
                    if (estPerfomerDOC)
                    {
                        eltName.InnerText = "DR " + prenom_medecin_effectuant_acte + " " + nom_medecin_effectuant_acte;
                    }
                    else
                    {
                        eltName.InnerText = AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + " " + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
                    }
                }
            }
            else
            {
                // A performer always gets prefix "M" and suffix "DR"; its given and family names
                // are the user's when the user is a physician and the acting physician's
                // otherwise.
                if (estPerfomerDOC)
                {
                    //            <prefix>M</prefix>
                    elt = document.CreateElement("prefix", hl7Uri);
                    elt.InnerText = "M";
                    eltName.AppendChild(elt);

                    //            <given>PRENOM</given>
                    elt = document.CreateElement("given", hl7Uri);
                    elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.estMedecin ? AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin : prenom_medecin_effectuant_acte;
                    eltName.AppendChild(elt);

                    //            <family>NOM</family>
                    elt = document.CreateElement("family", hl7Uri);
                    elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.estMedecin ? AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin : nom_medecin_effectuant_acte;
                    eltName.AppendChild(elt);

                    //            <suffix>DR</suffix>
                    elt = document.CreateElement("suffix", hl7Uri);
                    elt.InnerText = "DR";
                    eltName.AppendChild(elt);
                }
                else
                {
                    //            <prefix>M</prefix>
                    elt = document.CreateElement("prefix", hl7Uri);
                    elt.InnerText = "M";
                    eltName.AppendChild(elt);

                    //            <given>PRENOM</given>
                    elt = document.CreateElement("given", hl7Uri);
                    elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin;
                    eltName.AppendChild(elt);

                    //            <family>NOM</family>
                    elt = document.CreateElement("family", hl7Uri);
                    elt.InnerText = AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
                    eltName.AppendChild(elt);

                    //            <suffix>DR</suffix>
                    if (prefixAuteur.Length > 0)
                    {
                        elt = document.CreateElement("suffix", hl7Uri);
                        elt.InnerText = prefixAuteur;
                        eltName.AppendChild(elt);
                    }
                }
            }
            eltAssignedPerson.AppendChild(eltName);

            eltAssignedEntity.AppendChild(eltAssignedPerson);


            // The performer passes true and gets an organization with a possible industry code;
            // the legal authenticator passes false and has none.
            if (bCreerOrganisation)
            {
                //        <representedOrganization>
                XmlElement eltRepresentedOrganization = document.CreateElement("representedOrganization", hl7Uri);

                //          <id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE"/>  
                creerOrganisation(document, eltRepresentedOrganization, true);
                // creerOrganisation is called with true, so the industry code can be added here
                // when industryClassCode is set or the purpose is TROD.
                eltAssignedEntity.AppendChild(eltRepresentedOrganization);
            }

            // assignedEntity is appended to the parent only after all its children, so it follows
            // whatever the caller added first, such as time, signatureCode or functionCode.
            eltDoc.AppendChild(eltAssignedEntity);
        }

         //! \brief creerAuthenticator creer le legalAuthenticator dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //! <legalAuthenticator>
        //!     <time value="20130726074155"/>
        //!     <signatureCode code="S"/>
        //    <assignedEntity>
        //      <id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL"/>
        //      <code code="M15_30" codeSystem="2.16.840.1.113883.2.8.11.1.37"/>
        //      <addr nullFlavor="NASK"/>
        //      <telecom nullFlavor="NASK"/>
        //      <assignedPerson>
        //        <name>
        //          <given>PRENOM</given>
        //          <family>NOM</family>
        //        </name>
        //      </assignedPerson>
        //     <representedOrganization>
        //   </representedOrganization>    On supprime le representedOrganization au niveau de l'authentificator
        //    </assignedEntity>
        // </legalAuthenticator>

        private void creerAuthenticator(XmlDocument document, XmlElement eltDoc, string prefixAuteur)
        {
            // The children go in a fixed order: time, signatureCode, then assignedEntity, which
            // creerAssignedEntity appends after the first two.
            XmlElement eltAuthenticator = document.CreateElement("legalAuthenticator", hl7Uri);
            XmlAttribute eltAttr;
            XmlElement elt;

            //     <time value="20130726074155"/>
            elt = document.CreateElement("time", hl7Uri);
            eltAttr = document.CreateAttribute("value");
            eltAttr.Value = temps_cda;
            elt.Attributes.Append(eltAttr);
            eltAuthenticator.AppendChild(elt);

            //     <signatureCode code="S"/>
            elt = document.CreateElement("signatureCode", hl7Uri);
            eltAttr = document.CreateAttribute("code");
            // The signature code is always "S", and the time is temps_cda like the other header
            // timestamps.
            eltAttr.Value = "S";
            elt.Attributes.Append(eltAttr);
            eltAuthenticator.AppendChild(elt);


            // No organization and a structured name; since legalAuthenticator has no typeCode, the
            // entity is built as a non-performer.
            creerAssignedEntity(document, eltAuthenticator, prefixAuteur, false, false);

            eltDoc.AppendChild(eltAuthenticator);
        }


        /// <summary>
        /// Returns a detached effectiveTime that the caller must append; low is always written, and
        /// high may be omitted.
        /// </summary>
        private XmlElement creerEffectiveTime(XmlDocument document, string low, string high, bool highObligatoire)
        {
            XmlElement eltEffectiveTime = document.CreateElement("effectiveTime", hl7Uri);
            XmlElement elt;

            XmlAttribute eltAttr;

            elt = document.CreateElement("low", hl7Uri);
            // An empty low is written as nullFlavor UNK rather than an empty value attribute.
            if (low.Length > 0)
            {
                eltAttr = document.CreateAttribute("value");
                eltAttr.Value = low;
                elt.Attributes.Append(eltAttr);
            }
            else
            {
                eltAttr = document.CreateAttribute("nullFlavor");
                eltAttr.Value = "UNK";
                elt.Attributes.Append(eltAttr);
            }
            eltEffectiveTime.AppendChild(elt);


            // high is accepted only when non-empty, different from low and numerically greater,
            // e.g. low "20161028" and high "20161030" pass, while equal strings are skipped.
            // Convert.ToUInt32 requires both to be digit strings no larger than 4294967295, so
            // eight-digit dates compare but fourteen-digit timestamps overflow.
            bool bHighOk = false;

            if (high.Length > 0)
            {
                if (low != high)
                {
                    if (Convert.ToUInt32(low) < Convert.ToUInt32(high))
                    {
                        bHighOk = true;
                    }
                }
            }

            if (bHighOk)
            {
                elt = document.CreateElement("high", hl7Uri);
                eltAttr = document.CreateAttribute("value");
                eltAttr.Value = high;
                elt.Attributes.Append(eltAttr);
                eltEffectiveTime.AppendChild(elt);
            }
            else
            {
                // When no usable high exists, highObligatoire decides between high with nullFlavor
                // NA and no high element at all.
                if (highObligatoire)
                {
                    elt = document.CreateElement("high", hl7Uri);
                    eltAttr = document.CreateAttribute("nullFlavor");
                    eltAttr.Value = "NA";
                    elt.Attributes.Append(eltAttr);
                    eltEffectiveTime.AppendChild(elt);
                }
            }
            return eltEffectiveTime;
        }


        //! \brief creerRelatedDocument creer la remplacé dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //<!-- Gestion des documents remplacés -->   (Choix d'utiliser un ParentDocument au lieu de ReplaceDocument car la balise ReplaceDocument est autorisée au niveau document)
        //    <relatedDocument typeCode="RPLC">
        //      <parentDocument>
        //        <id root="1.2.250.1.213.1.1.4.242.7999929006417.201512151012243335.9998.7"/>
        //      </parentDocument>
        //    </relatedDocument>



        // id = oid racine + "." + root de l'instanceId du document remplacé.1
        private void creerRelatedDocument(XmlDocument document, XmlElement eltDoc)
        {
            // Builds a single relatedDocument with typeCode RPLC whose parentDocument id points to
            // the replaced document instance.
            XmlAttribute eltAttr;
            //    <relatedDocument typeCode="RPLC">
            XmlElement eltRelatedDoc = document.CreateElement("relatedDocument", hl7Uri);
            eltAttr = document.CreateAttribute("typeCode");
            eltAttr.Value = "RPLC";
            eltRelatedDoc.Attributes.Append(eltAttr);


            //      <parentDocument>
            XmlElement eltParentDocument = document.CreateElement("parentDocument", hl7Uri);


            // The id always starts with lps_oid, a dot and documentOid, e.g. lps_oid "R" and
            // documentOid "D" give "R.D".
            string idRoot = lps_oid + "." + documentOid;

            //        <id root="1.2.250.1.213.1.1.4.242.7999929006417.201512151012243335.9998.7.1"/>
            XmlElement eltId = document.CreateElement("id", hl7Uri);
            eltAttr = document.CreateAttribute("root");
            string instanceIdDocRemplace = ancienneInstanceDocumentId;
            // The old instance id is trimmed only when it is longer than idRoot and starts with
            // it; the length test comes first so the Substring cannot run past its end, and any
            // other value is kept whole.
            if (ancienneInstanceDocumentId.Length>idRoot.Length)
            {
                if (ancienneInstanceDocumentId.Substring(0, idRoot.Length) == idRoot)
                {
                    // With '^' the last '^'-separated piece is kept, e.g. "R.D^X" gives "X";
                    // without it the second-to-last '.'-separated piece is kept, e.g. "R.D.5.1"
                    // gives "5".
                    if (ancienneInstanceDocumentId.Contains("^"))
                    {
                        string[] subs = ancienneInstanceDocumentId.Split('^');
                        instanceIdDocRemplace = subs[subs.Length - 1];
                    }
                    else
                    {
                        string[] subs = ancienneInstanceDocumentId.Split('.');
                        instanceIdDocRemplace = subs[subs.Length - 2];
                    }
                }
            }
            // The final root is idRoot, the extracted piece and ".1", so "R.D.5.1" comes out
            // unchanged as "R.D.5.1", and an id not starting with idRoot, e.g. "Z", gives
            // "R.D.Z.1".
            eltAttr.Value = idRoot + "." + instanceIdDocRemplace + ".1";
            eltId.Attributes.Append(eltAttr);
            eltParentDocument.AppendChild(eltId);

            eltRelatedDoc.AppendChild(eltParentDocument);

            eltDoc.AppendChild(eltRelatedDoc);
        }

        //! \brief creerReferenceDocument creer la documentationOf dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //    <documentationOf>
        //        <serviceEvent classCode="ACT">
        //          <code code="34117-2" displayName="Historique et clinique" codeSystem="2.16.840.1.113883.6.1" codeSystemName="LOINC"/>
        //          <effectiveTime>
        //            <low value="20161028"/>
        //            <high value="20161028"/>
        //          </effectiveTime>
        //          <performer typeCode="PRF">
        //            <functionCode nullFlavor="UNK"/>
        //            <assignedEntity>
        //              <id root="1.2.250.1.71.4.2.1" extension="ID_NATIONAL"/>
        //              <code codeSystem="2.16.840.1.113883.2.8.11.1.37" code="M15_11" displayName="Spécialiste"/>
        //              <addr nullFlavor="NASK"/>
        //              <telecom nullFlavor="NASK"/>
        //              <assignedPerson>
        //                <name>
        //                  <prefix>M</prefix>
        //                  <given>PRENOM</given>
        //                  <family>NOM</family>
        //                  <suffix>DR</suffix>
        //                </name>
        //              </assignedPerson>
        //              <representedOrganization>
        //                <id root="1.2.250.1.71.4.2.2" extension="IDENTIFIANT_STRUCTURE"/>
        //                <name>NOM_STRUCTURE</name>
        //              </representedOrganization>
        //            </assignedEntity>
        //          </performer>
        //        </serviceEvent>
        //      </documentationOf>

        private void creerReferenceDocument(XmlDocument document, XmlElement eltDoc, string prefixAuteur)
        {
            // Builds documentation of a single service event whose code depends on _butCDA and
            // whose performer is the logged-in user or the acting physician.
            XmlElement elt;
            XmlAttribute eltAttr;

            XmlElement eltDocumentionOf = document.CreateElement("documentationOf", hl7Uri);
            XmlElement eltServiceEvent = document.CreateElement("serviceEvent", hl7Uri);
            // Synthesis and IPS share the same LOINC code; vaccination also adds classCode ACT to
            // serviceEvent, TROD uses its own LOINC code and CSE a SNOMED CT code.
            if (_butCDA == butCDA.pourSynthese)
            {
                // PS
                //<code code="34117-2" displayName="Historique et clinique" codeSystem="2.16.840.1.113883.6.1" codeSystemName="LOINC"/>
                creerCodeElement(document, eltServiceEvent, "34117-2", "Historique et clinique", "2.16.840.1.113883.6.1", "LOINC", "code");
            }
            else if (_butCDA == butCDA.pourIPS)
            {
                creerCodeElement(document, eltServiceEvent, "34117-2", "Historique et clinique", "2.16.840.1.113883.6.1", "LOINC", "code");
            }
            else if (_butCDA == butCDA.pourVaccin)
            {
                eltAttr = document.CreateAttribute("classCode");
                eltAttr.Value = "ACT";
                eltServiceEvent.Attributes.Append(eltAttr);
                creerCodeElement(document, eltServiceEvent, "87273-9", "Note de vaccination", "2.16.840.1.113883.6.1", "LOINC", "code");

            }
            else if (_butCDA == butCDA.pourTROD)
            {
                creerCodeElement(document, eltServiceEvent, "96173-0", "Test rapide d'orientation diagnostique", "2.16.840.1.113883.6.1", "LOINC", "code");
            }
            else if (_butCDA == butCDA.pourCSE)
            {
                creerCodeElement(document, eltServiceEvent, "11429006", "consultation", "2.16.840.1.113883.6.96", "SNOMED CT", "code");
            }
            else
            {
                // Any other purpose writes a code only when codeMaladieCIM10 is non-empty, using
                // libelleMaladieCIM10 as the display name and an empty code system name; otherwise
                // serviceEvent has no code.
                if (codeMaladieCIM10.Length > 0)
                {
                    creerCodeElement(document, eltServiceEvent, codeMaladieCIM10, libelleMaladieCIM10, "2.16.840.1.113883.6.3", "", "code");
                }
            }

            //          <effectiveTime>
            XmlElement eltEffectiveTime = document.CreateElement("effectiveTime", hl7Uri);

            //            <low value="20161028"/>
            elt = document.CreateElement("low", hl7Uri);
            eltAttr = document.CreateAttribute("value");
            // low and high are both temps_cda, a single-instant interval; this bypasses
            // creerEffectiveTime, so high is always written and no numeric comparison is made.
            eltAttr.Value = temps_cda;
            elt.Attributes.Append(eltAttr);
            eltEffectiveTime.AppendChild(elt);

            //            <high value="20161028"/>
            elt = document.CreateElement("high", hl7Uri);
            eltAttr = document.CreateAttribute("value");
            eltAttr.Value = temps_cda;
            elt.Attributes.Append(eltAttr);
            eltEffectiveTime.AppendChild(elt);

            //          </effectiveTime>
            eltServiceEvent.AppendChild(eltEffectiveTime);

            //          <performer typeCode="PRF">
            XmlElement eltPerformer = document.CreateElement("performer", hl7Uri);
            // typeCode PRF must be on the performer before creerAssignedEntity runs, since that
            // method reads it to decide between performer and non-performer content.
            eltAttr = document.CreateAttribute("typeCode");
            eltAttr.Value = "PRF";
            eltPerformer.Attributes.Append(eltAttr);

            //            <functionCode nullFlavor="UNK"/>
            XmlElement eltFunctionCode = document.CreateElement("functionCode", hl7Uri);
            // The performer's function is always written as nullFlavor UNK.
            eltAttr = document.CreateAttribute("nullFlavor");
            eltAttr.Value = "UNK";
            eltFunctionCode.Attributes.Append(eltAttr);
            eltPerformer.AppendChild(eltFunctionCode);


            // true adds representedOrganization and false keeps the structured name with prefix,
            // given, family and suffix.
            creerAssignedEntity(document, eltPerformer , prefixAuteur, true, false);

            eltServiceEvent.AppendChild(eltPerformer);
            // The event is attached inside out: performer into serviceEvent, then into
            // documentationOf, which is appended to eltDoc last.
            eltDocumentionOf.AppendChild(eltServiceEvent);

            eltDoc.AppendChild(eltDocumentionOf);
        }

        //! \brief creerComponentOf creer le lieu dans le CDA
        //!
        //! \param document : Document XML
        //! \param eltDoc   : element XML
        //!
        //! \details
        //!<ul>
        //!<li> 
        //    <componentOf>
        //      <encompassingEncounter>
        //        <code code="AMB" displayName="Ambulatoire" codeSystem="2.16.840.1.113883.5.4"/>
        //        <effectiveTime>
        //          <low value="20161028"/>
        //        </effectiveTime>
        //        <location>
        //          <healthCareFacility>
        //            <code code="R02" codeSystem="2.16.840.1.113883.5.99" displayName="cabinet de spécialistes médicaux non classé ailleurs"/>
        //          </healthCareFacility>
        //        </location>
        //      </encompassingEncounter>
        //   </componentOf>


        private void creerComponentOf(XmlDocument document, XmlElement eltDoc)
        {
            XmlElement eltComponentOf = document.CreateElement("componentOf", hl7Uri);
            // The encounter code is always AMB, and its effectiveTime comes from
            // creerEffectiveTime with temps_cda as low, empty high and false, so only low is
            // written and no number conversion takes place.
            XmlElement eltEncompassingEncounter = document.CreateElement("encompassingEncounter", hl7Uri);

            //<code code="AMB" displayName="Ambulatoire" codeSystem="2.16.840.1.113883.5.4"/>
            creerCodeElement(document, eltEncompassingEncounter, "AMB", "Ambulatoire", "2.16.840.1.113883.5.4", "", "code");


            //          <effectiveTime>
            //            <low value="20161028"/>
            //          </effectiveTime>
            eltEncompassingEncounter.AppendChild(creerEffectiveTime(document, temps_cda, "", false));



            //        <location>
            XmlElement eltLocation = document.CreateElement("location", hl7Uri);

            //          <healthCareFacility>
            XmlElement eltHealthCareFacility = document.CreateElement("healthCareFacility", hl7Uri);


            //            <code code="R02" codeSystem="2.16.840.1.113883.5.99" displayName="cabinet de spécialistes médicaux non classé ailleurs"/>
            creerCodeElementRole(document, eltHealthCareFacility, "code", "JDV_J61-HealthcareFacilityTypeCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.secteurActiviteRPPS, "R02");

            // The facility code is the user's secteurActiviteRPPS looked up in the J61 table, with
            // "R02" as the last argument where the other calls in this class pass an empty string.
            eltLocation.AppendChild(eltHealthCareFacility);

            // location, encompassingEncounter and componentOf are joined in that order, and
            // componentOf is appended to eltDoc last.
            eltEncompassingEncounter.AppendChild(eltLocation);

            eltComponentOf.AppendChild(eltEncompassingEncounter);

            eltDoc.AppendChild(eltComponentOf);
        }
    }


}
