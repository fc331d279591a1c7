/*
 * Talks to the DMP SOAP services about one patient. It can request a patient access, fetch a list
 * of patients from a start date, and query the status of a patient's dossier, turning each reply
 * into a boolean or a tInfosDMP. Every request builds a fresh client from
 * AuthentificationUtil.AuthentificationUtil_instance.authCertificate and sends it. When
 * SoapServiceBase.traces is set, the reply is written to an XML file, and then the status codes
 * are mapped. getInfosPatient first calls getInfoDMP_Hl7V3Message, which reads members such as
 * patientIns, lps_oid and debugMode, so those must be set beforehand. createPatientHl7V3Message
 * only returns a registration message for the caller to send.
 */
using DMPLibrary.Tools;
using System;
using System.Windows;
using System.Windows.Forms;
#pragma warning disable 1591

namespace DMPLibrary.ServicesDMP
{
    /// <summary>
    /// Uses members it does not declare: vihfElement, lps_oid, lps_nom, debugMode, patientIns and
    /// oidNIR, plus the static BaseService.oidOrganisation. The instance methods read them when
    /// they run, so they must be filled before any request is built or sent.
    /// </summary>
    public class CreationPatient : BaseService
    {
        // Transforme le statut du DMP en chaine lisible par l'utilisateur
        public static String getTextFromStatut(tStatutDMP statutDmp)
        {
            // Maps each of the three named statuses to a French label. Any other value, such as an
            // integer cast to the enum, falls to the default and yields an empty string.
            // getInfosPatient prints this label straight to the console, so such a value prints a
            // blank line.
            switch(statutDmp) {
                case tStatutDMP.ACTIF:
                    return "DMP Patient actif";
                case tStatutDMP.SUPPRIME:
                    return "DMP Patient fermé";
                case tStatutDMP.NON_EXISTE:
                    return "Le DMP n'existe pas";
                default:
                    return "";
            }
        }

        /// <summary>
        /// getInfosPatient uses this to print the authorisation status. Four named statuses map to
        /// labels and any other value gives an empty string. getInfosPatient leaves
        /// statutAutorisation untouched for an unrecognised server code, so whatever the field held
        /// before is what gets printed.
        /// </summary>
        public static string getAutorisationText(tStatutAutorisation statutAutorisation)
        {
            switch (statutAutorisation)
            {
                case tStatutAutorisation.VALIDE:
                    return "Autorisation Valide";
                case tStatutAutorisation.NON_EXISTE:
                    return "Pas d'Autorisation existante";
                case tStatutAutorisation.INTERDIT:
                    return "Blocage d'Accès (PS uniquement)";
                case tStatutAutorisation.EXPIRE:
                    return "Autorisation Ayant Pris Fin";
                default:
                    return "";
            }
        }

        // Créé un accès CPS pour un patient en particulier
        public Boolean creerAccesPatient(Boolean useCPS, DMPLibrary.PatientsSpecificService.otpChannelTypeEnum channel, string canal)
        {

            tInfosDMP infosDmp = new tInfosDMP();
            infosDmp.erreur = new tErreursDMP();

            try
            {
                // A new client is built on every call from the singleton's authCertificate. Any
                // exception here, such as one from a null singleton, goes to the catch below and
                // the method returns false.
                DMPLibrary.SoapService.PatientSpecificSoapService patientSpecificSoapService = new DMPLibrary.SoapService.PatientSpecificSoapService(
                    AuthentificationUtil.AuthentificationUtil_instance.authCertificate);

                System.Console.WriteLine("Service Patient cree");

                // channel and canal are passed through as given, together with the member
                // vihfElement. This method takes no such element as an argument, unlike
                // getInfosPatient, so vihfElement must already be set for the current request.
                DMPLibrary.PatientsSpecificService.PatientAccessResponse resPatientAccess = patientSpecificSoapService.createPatientAccess(
                    channel, canal, vihfElement);

                //Serialisation pour logger la reponse
                System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(DMPLibrary.PatientsSpecificService.PatientAccessResponse));
                // When traced, the response is written as a relative file in the current directory
                // and overwritten on every call, so only the last reply is kept.
                if (DMPLibrary.SoapService.SoapServiceBase.traces)
                {
                    // The serializer is created whether or not tracing is on; only the file write
                    // depends on the traces flag.
                    using (System.IO.StreamWriter writer = new System.IO.StreamWriter("reponseCreatePatientAccess.xml"))
                    {
                        x.Serialize(writer, resPatientAccess);
                    }
                }

                // A created or existing access counts as success. DMPPatientNotFound and any other
                // status, including an unrecognised one, return false.
                if (resPatientAccess.status == "DMPPatientNotFound")
                {
                    return false;
                }
                else if (resPatientAccess.status == "DMPPatientAccessAlreadyExists")
                {
                    return true;
                }
                else if (resPatientAccess.status == "DMPOk")
                {
                    return true;
                }

                return false;
            }
            catch (System.Exception)     
            {
            }

            // Reached only through the catch. Any exception gives false: from creating the client,
            // the call itself, serialising the trace, or reading status on a null response.
            // Callers therefore cannot tell such a failure apart from DMPPatientNotFound.
            return false;
        }

        /*
         * get patient list back on a specified date
         */

        public Boolean getListePatientDocDeposeDepuisDateDate(Boolean useCPS, String datedebut, ref DMPLibrary.PatientsSpecificService.PatientListData[] patientList, DMPLibrary.PatientsSpecificService.dateTypeEnum typeRecherche)
        {
            tInfosDMP infosDmp = new tInfosDMP();
            infosDmp.erreur = new tErreursDMP();

            try
            {
                // Same client setup as creerAccesPatient, built from the same certificate
                // singleton on every call.
                DMPLibrary.SoapService.PatientSpecificSoapService patientSpecificSoapService = new DMPLibrary.SoapService.PatientSpecificSoapService(
                    AuthentificationUtil.AuthentificationUtil_instance.authCertificate);

                System.Console.WriteLine("Service Patient cree");

                // datedebut is forwarded as a string with no parsing or format check here, so its
                // format is whatever the service accepts. typeRecherche and the member vihfElement
                // are passed along unchanged.
                DMPLibrary.PatientsSpecificService.PatientListDataResponse resPatientAccess = patientSpecificSoapService.patientListF(
                    datedebut, vihfElement,typeRecherche);

                //Serialisation pour logger la reponse
                System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(DMPLibrary.PatientsSpecificService.PatientListDataResponse));
                // When traced, this method writes to the same file name as creerAccesPatient, so
                // each of the two calls overwrites the other's log.
                if (DMPLibrary.SoapService.SoapServiceBase.traces)
                {
                    using (System.IO.StreamWriter writer = new System.IO.StreamWriter("reponseCreatePatientAccess.xml"))
                    {
                        x.Serialize(writer, resPatientAccess);
                    }
                }

                // The list is copied into the ref argument before the status is checked. The
                // caller therefore receives the response's patientlistData, possibly null, even
                // when the method then returns false. Only an exception before this assignment
                // leaves the caller's array as it was.
                patientList = resPatientAccess.patientlistData;

                // This is the same mapping as in creerAccesPatient: DMPOk and
                // DMPPatientAccessAlreadyExists give true and every other status gives false. A
                // DMPOk reply with an empty or null list still returns true, so callers must check
                // the array itself.
                if (resPatientAccess.status == "DMPPatientNotFound")
                {
                    return false;
                }
                else if (resPatientAccess.status == "DMPPatientAccessAlreadyExists")
                {
                    return true;
                }
                else if (resPatientAccess.status == "DMPOk")
                {
                    return true;
                }


                return false;
            }
            catch (System.Exception) { }

            // Any exception lands here and returns false. If it was thrown after the assignment
            // above, patientList already holds the response's list.
            return false;
        }

        /*
         *  returns informations about a patient's dmp
         */

        public tInfosDMP getInfosPatient(System.Xml.XmlElement vihfElt)
        {
            // erreur is created up front so that the status branches and the catch can write
            // CodeErreur and LibelleErreur without a null check.
            tInfosDMP infosDmp = new tInfosDMP();
            infosDmp.erreur = new tErreursDMP();

            try
            {
                // Create DMPMessage
                DMPLibrary.SoapService.PRPA_IN201307UV02 msg = getInfoDMP_Hl7V3Message();

                // Unlike the other two requests, this one uses PatientSoapService and the element
                // passed in as vihfElt, not the member vihfElement.
                DMPLibrary.SoapService.PatientSoapService patientSoapService = new DMPLibrary.SoapService.PatientSoapService(
                    AuthentificationUtil.AuthentificationUtil_instance.authCertificate);

                System.Console.WriteLine("Service Patient cree");

                DMPLibrary.SoapService.PRPA_IN201308UV02 resInfos = patientSoapService.getInfosDMP(msg, vihfElt);

                //Serialisation pour logger la reponse
                System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(DMPLibrary.SoapService.PRPA_IN201308UV02));
                // Traced replies go to their own file, reponseGetInfos.xml, which is overwritten
                // on each call.
                if (DMPLibrary.SoapService.SoapServiceBase.traces)
                {
                    using (System.IO.StreamWriter writer = new System.IO.StreamWriter("reponseGetInfos.xml"))
                    {
                        x.Serialize(writer, resInfos);
                    }
                }

                // CodeErreur starts as DMPOk. It is replaced only by a failed acknowledgement, an
                // unknown status code or an exception. When queryResponseCode is null below, the
                // method only writes to the console and returns with DMPOk and statutDMP
                // unchanged.
                infosDmp.erreur.CodeErreur = "DMPOk";
                // Retrieve Data
                for (int i = 0; i < resInfos.acknowledgement.Length; i++)
                {
                    // The first acknowledgement whose typeCode is not AA stops all further
                    // processing. Its type name becomes CodeErreur, and the first text line of
                    // each of its details is appended after a newline. For example, details with
                    // texts A and B give LibelleErreur "\nA\nB". A null acknowledgement array,
                    // detail array or text throws, and the catch reports it as DMPSystemError.
                    if (resInfos.acknowledgement[i].typeCode != DMPLibrary.SoapService.AcknowledgementType.AA)
                    {
                        infosDmp.erreur.CodeErreur = resInfos.acknowledgement[i].typeCode.ToString();
                        infosDmp.erreur.LibelleErreur = "";

                        for (int k = 0; k < resInfos.acknowledgement[i].acknowledgementDetail.Length; k++)
                            infosDmp.erreur.LibelleErreur += "\n" + resInfos.acknowledgement[i].acknowledgementDetail[k].text.Text[0];

                        return infosDmp;
                    }
                }

                // A reply without queryResponseCode is only logged, using the first
                // acknowledgement's first detail. If those elements are absent, the access throws
                // and the catch turns it into DMPSystemError.
                if (resInfos.controlActProcess.queryAck.queryResponseCode == null)
                {
                    System.Console.WriteLine("Erreur de retour du service");
                    System.Console.WriteLine("Erreur DMP : " + resInfos.acknowledgement[0].acknowledgementDetail[0].code.code);
                    System.Console.WriteLine(resInfos.acknowledgement[0].acknowledgementDetail[0].text.Text[0]);
                }
                else
                {
                    // OK means a dossier was found, and the patient status code then decides the
                    // outcome. NF maps to NON_EXISTE. Any other response code is reported as
                    // DMPSystemError with the code in the label.
                    if (resInfos.controlActProcess.queryAck.queryResponseCode.code == "OK")
                    {

                        System.Console.WriteLine("DMP existe");
                        // Only the first subject and its registration event are read; further
                        // subjects in the reply are ignored. A missing subject, patient or id
                        // array throws into the catch.
                        DMPLibrary.SoapService.PRPA_MT201303UV02Patient patient = resInfos.controlActProcess.subject[0].registrationEvent.subject1.patient;
                        string patientId = patient.id[0].extension;

                        // active and terminated are the only patient status codes handled. The
                        // comparison is case-sensitive, so any other spelling takes the final else
                        // and becomes DMPSystemError.
                        if (patient.statusCode.code == "active")
                        {
                            infosDmp.statutDMP = tStatutDMP.ACTIF;
                            System.Console.WriteLine(getTextFromStatut(infosDmp.statutDMP));

                            //On gere les autorisations
                            for (int i = 0; i < resInfos.attentionLine.Length; i++)
                            {
                                // Every attention line is scanned in order and later lines
                                // overwrite earlier ones, so if AUTORISATION appears twice the
                                // last one wins. Lines with other keywords are skipped. These
                                // authorisation fields are filled only for an active dossier.
                                if (resInfos.attentionLine[i].keyWordText.code == "AUTORISATION")
                                {
                                    // The value is cast to CV for AUTORISATION and to BL for
                                    // STATUT_MT. A value of another type throws
                                    // InvalidCastException, which the catch reports as
                                    // DMPSystemError. A CV code other than the four listed leaves
                                    // statutAutorisation as it was.
                                    DMPLibrary.SoapService.CV cvAutorisation = (DMPLibrary.SoapService.CV)resInfos.attentionLine[i].value;
                                    if (cvAutorisation.code == "VALIDE")
                                        infosDmp.statutAutorisation = tStatutAutorisation.VALIDE;
                                    else if (cvAutorisation.code == "EXPIRE")
                                        infosDmp.statutAutorisation = tStatutAutorisation.EXPIRE;
                                    else if (cvAutorisation.code == "INTERDIT")
                                        infosDmp.statutAutorisation = tStatutAutorisation.INTERDIT;
                                    else if (cvAutorisation.code == "NON_EXISTE")
                                        infosDmp.statutAutorisation = tStatutAutorisation.NON_EXISTE;

                                    System.Console.WriteLine(getAutorisationText(infosDmp.statutAutorisation));
                                }
                                else if (resInfos.attentionLine[i].keyWordText.code == "STATUT_MT")
                                {
                                    DMPLibrary.SoapService.BL blMT = (DMPLibrary.SoapService.BL)resInfos.attentionLine[i].value;
                                    // true sets autorisationMedecinTraitant and any other value
                                    // clears it. When no STATUT_MT line is present, the field
                                    // keeps whatever value tInfosDMP starts with.
                                    if (blMT.value == true)
                                    {
                                        infosDmp.autorisationMedecinTraitant = true;

                                        System.Console.WriteLine("Autorisation de type MT");
                                    }
                                    else 
                                    {
                                        infosDmp.autorisationMedecinTraitant = false;

                                        System.Console.WriteLine("Autorisation Simple");
                                    }
                                }
                            }
                        }
                        else if (patient.statusCode.code == "terminated")
                        {
                            // A terminated dossier fills infosFermeture. The closing date is the
                            // registration event's effectiveTime value, copied as sent, and the
                            // reason is the code of the first reasonOf entry. A missing reasonOf
                            // or effectiveTime throws into the catch, which discards the status
                            // already set.
                            infosDmp.statutDMP = tStatutDMP.SUPPRIME;
                            System.Console.WriteLine(getTextFromStatut(infosDmp.statutDMP));

                            infosDmp.infosFermeture = new tFermeture();
                            infosDmp.infosFermeture.dateFermeture = resInfos.controlActProcess.subject[0].registrationEvent.effectiveTime.value;
                            infosDmp.infosFermeture.raisonFermeture = resInfos.controlActProcess.reasonOf[0].detectedIssueEvent.code.code;

                            // The detail text is optional. Both text and its Text array are
                            // checked before the first element is read, so detailRaisonFermeture
                            // stays null when either is absent, and the console output below skips
                            // the detail line.
                            if (resInfos.controlActProcess.reasonOf[0].detectedIssueEvent.text != null && resInfos.controlActProcess.reasonOf[0].detectedIssueEvent.text.Text != null)
                            {
                                infosDmp.infosFermeture.detailRaisonFermeture = resInfos.controlActProcess.reasonOf[0].detectedIssueEvent.text.Text[0];
                            }

                            System.Console.WriteLine("Fermé le " + infosDmp.infosFermeture.dateFermeture);
                            System.Console.WriteLine("Raison de la fermeture " + infosDmp.infosFermeture.raisonFermeture);
                            if (infosDmp.infosFermeture.detailRaisonFermeture != null)
                            {
                                System.Console.WriteLine("Detail de la fermeture " + infosDmp.infosFermeture.detailRaisonFermeture);
                            }
                        }
                        else
                        {
                            // An unknown patient status leaves statutDMP at its initial value and
                            // puts the received code into LibelleErreur.
                            infosDmp.erreur.CodeErreur = "DMPSystemError";
                            infosDmp.erreur.LibelleErreur = "code statut DMP inconnu : " + patient.statusCode.code;

                            System.Console.WriteLine("code statut DMP inconnu : " + patient.statusCode.code);
                        }
                    }
                    else if (resInfos.controlActProcess.queryAck.queryResponseCode.code == "NF")
                    {
                        // NF is a normal outcome rather than an error: CodeErreur stays DMPOk and
                        // only statutDMP changes.
                        infosDmp.statutDMP = tStatutDMP.NON_EXISTE;
                        System.Console.WriteLine(getTextFromStatut(infosDmp.statutDMP));
                    }
                    else
                    {
                        infosDmp.erreur.CodeErreur = "DMPSystemError";
                        infosDmp.erreur.LibelleErreur = "code inconnu : " + resInfos.controlActProcess.queryAck.queryResponseCode.code;

                        System.Console.WriteLine("code inconnu : " + resInfos.controlActProcess.queryAck.queryResponseCode.code);
                    }
                }

            }
            catch (System.Exception e)
            {
                // Exception messages are chained up to two levels deep. The outer message comes
                // first, then " : " and the inner one, then a newline and the inner exception's
                // own inner message. For example, messages A, B and C give "A : B\nC"; deeper
                // levels are dropped.
                infosDmp.erreur.CodeErreur = "DMPSystemError";
                infosDmp.erreur.LibelleErreur = e.Message;
                if (e.InnerException != null)
                {
                    infosDmp.erreur.LibelleErreur += " : " + e.InnerException.Message;
                    if (e.InnerException.InnerException != null)
                    {
                        infosDmp.erreur.LibelleErreur += "\n" + e.InnerException.InnerException.Message;
                    }
                }

                return infosDmp;
            }

            // Exceptions raised inside the try are turned into DMPSystemError rather than passed
            // on. Callers read erreur.CodeErreur first and statutDMP second.
            return infosDmp;

        }
        /*
         * Constructs Get Patient Data HL7v3 PRPA_IN201307UV02 Message
         */
        public DMPLibrary.SoapService.PRPA_IN201307UV02 getInfoDMP_Hl7V3Message()
        {

            // Builds the existence-check query that getInfosPatient sends, as a new message object
            // on each call. The header fields are set first, then the sender and receiver devices,
            // then a controlActProcess that holds the query parameters. It reads lps_oid, lps_nom,
            // debugMode, patientIns and oidNIR at call time.
            DMPLibrary.SoapService.PRPA_IN201307UV02 msg = new DMPLibrary.SoapService.PRPA_IN201307UV02();
            msg.ITSVersion = "XML_1.0";

            DMPLibrary.SoapService.II id = new DMPLibrary.SoapService.II();
            // The message id root is lps_oid with ".3" appended, so lps_oid 1.2.3 gives 1.2.3.3.
            // The extension is a new random UUID, so each call gets its own id.
            id.root = lps_oid + ".3";
            id.extension = UUID.randomUUID().getValue();
            msg.id = id;

            DMPLibrary.SoapService.TS creationTime = new DMPLibrary.SoapService.TS();
            // creationTime is UTC with seconds: 14 digits for year, month, day, hour, minute and
            // second, so 09:05:03 UTC ends in 090503. The leading @ is only a verbatim-identifier
            // marker and has no effect.
            creationTime.value = @System.DateTime.UtcNow.ToString("yyyyMMddHHmmss");
            msg.creationTime = creationTime;

            DMPLibrary.SoapService.II interactionId = new DMPLibrary.SoapService.II();
            interactionId.root = "2.16.840.1.113883.1.6";
            interactionId.extension = "PRPA_IN201307UV02";
            msg.interactionId = interactionId;

            DMPLibrary.SoapService.CS valProcessingCode = new DMPLibrary.SoapService.CS();
            // debugMode switches processingCode between D and P. createPatientHl7V3Message always
            // sends P whatever debugMode holds.
            if (debugMode)
                valProcessingCode.code = "D";
            else
                valProcessingCode.code = "P";

            msg.processingCode = valProcessingCode;

            DMPLibrary.SoapService.CS processingModeCode = new DMPLibrary.SoapService.CS();
            processingModeCode.code = "T";
            msg.processingModeCode = processingModeCode;

            DMPLibrary.SoapService.CS valAcceptAckCode = new DMPLibrary.SoapService.CS();
            valAcceptAckCode.code = "AL";
            msg.acceptAckCode = valAcceptAckCode;

            DMPLibrary.SoapService.MCCI_MT000100UV01Sender sender = new DMPLibrary.SoapService.MCCI_MT000100UV01Sender();
            sender.typeCode = DMPLibrary.SoapService.CommunicationFunctionType.SND;
            DMPLibrary.SoapService.MCCI_MT000100UV01Device senderdevice = new DMPLibrary.SoapService.MCCI_MT000100UV01Device();
            senderdevice.classCode = DMPLibrary.SoapService.EntityClassDevice.DEV;
            senderdevice.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            DMPLibrary.SoapService.II senderId = new DMPLibrary.SoapService.II();
            // The sender device is identified by lps_oid without the ".3" suffix used for message
            // ids, and it is named by lps_nom.
            senderId.root = lps_oid;
            senderdevice.id = new DMPLibrary.SoapService.II[] { senderId };
            DMPLibrary.SoapService.SC softwareName = new DMPLibrary.SoapService.SC();
            softwareName.Text = new string[] { lps_nom };
            senderdevice.softwareName = softwareName;
            sender.device = senderdevice;
            msg.sender = sender;

            DMPLibrary.SoapService.MCCI_MT000100UV01Receiver receiver = new DMPLibrary.SoapService.MCCI_MT000100UV01Receiver();
            receiver.typeCode = DMPLibrary.SoapService.CommunicationFunctionType.RCV;
            DMPLibrary.SoapService.MCCI_MT000100UV01Device receiverdevice = new DMPLibrary.SoapService.MCCI_MT000100UV01Device();
            receiverdevice.classCode = DMPLibrary.SoapService.EntityClassDevice.DEV;
            receiverdevice.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            DMPLibrary.SoapService.II receiverId = new DMPLibrary.SoapService.II();
            // The receiver id root and the software name DMP are fixed literals, identical to
            // those in createPatientHl7V3Message, so a change here should be mirrored there.
            receiverId.root = "1.2.250.1.213.4.1.1.1";
            receiverdevice.id = new DMPLibrary.SoapService.II[] { receiverId };
            DMPLibrary.SoapService.SC softwareName2 = new DMPLibrary.SoapService.SC();
            softwareName2.Text = new string[] { "DMP" };
            receiverdevice.softwareName = softwareName2;
            receiver.device = receiverdevice;
            msg.receiver = new DMPLibrary.SoapService.MCCI_MT000100UV01Receiver[] { receiver };

            // controlActProcess
            DMPLibrary.SoapService.PRPA_IN201307UV02QUQI_MT021001UV01ControlActProcess controlActProcess = new DMPLibrary.SoapService.PRPA_IN201307UV02QUQI_MT021001UV01ControlActProcess();
            controlActProcess.classCode = DMPLibrary.SoapService.ActClassControlAct.CACT;
            controlActProcess.moodCode = DMPLibrary.SoapService.x_ActMoodIntentEvent.EVN;

            // reasonCode
            DMPLibrary.SoapService.CE reasonCode = new DMPLibrary.SoapService.CE();
            // reasonCode TEST_EXST, with its French display name, marks this request as a dossier
            // existence test rather than a creation.
            reasonCode.code = "TEST_EXST";
            reasonCode.codeSystem = "1.2.250.1.213.1.1.4.11";
            reasonCode.displayName = "Test d'existence de dossier";
            controlActProcess.reasonCode = new DMPLibrary.SoapService.CE[] { reasonCode };

            // querrySubject
            DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject1 querySubject = new DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject1();
            // querySubject is filled with a type code and contextConductionInd false.
            querySubject.typeCode = DMPLibrary.SoapService.ActRelationshipHasSubject.SUBJ;
            querySubject.contextConductionInd = false;

            // queryByParameter 
            controlActProcess.queryByParameter = new DMPLibrary.SoapService.PRPA_MT201307UV02QueryByParameter();

            controlActProcess.queryByParameter.queryId = new DMPLibrary.SoapService.II();
            controlActProcess.queryByParameter.queryId.root = lps_oid + ".3";
            // The query id follows the same root rule as the message id but gets its own UUID, so
            // queryId and msg.id always differ.
            controlActProcess.queryByParameter.queryId.extension = UUID.randomUUID().getValue();

            controlActProcess.queryByParameter.statusCode = new DMPLibrary.SoapService.CS();
            controlActProcess.queryByParameter.statusCode.code = "new";

            controlActProcess.queryByParameter.parameterList = new DMPLibrary.SoapService.PRPA_MT201307UV02ParameterList();
            // Exactly one patient identifier holding one II value is sent. Both arrays are sized 1
            // and filled before their fields are set.
            controlActProcess.queryByParameter.parameterList.patientIdentifier = new DMPLibrary.SoapService.PRPA_MT201307UV02PatientIdentifier[1];
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0] = new DMPLibrary.SoapService.PRPA_MT201307UV02PatientIdentifier();
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].value = new DMPLibrary.SoapService.II[1];
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].value[0] = new DMPLibrary.SoapService.II();
            // The identifier root depends on patientIns. When it equals that exact literal string,
            // a fixed OID root is used, and otherwise oidNIR; either way, patientIns is the
            // extension.
            if (patientIns == "255069999999934")
            {
                controlActProcess.queryByParameter.parameterList.patientIdentifier[0].value[0].root = "1.2.250.1.213.1.4.11";  // Oid=1.2.250.1.213.1.4.11 pour INS, 1.2.250.1.213.1.4.2  pour NIR
            }
            else
            {
                controlActProcess.queryByParameter.parameterList.patientIdentifier[0].value[0].root = oidNIR;  // Oid=1.2.250.1.213.1.4.11 pour INS, 1.2.250.1.213.1.4.2  pour NIR
            }

            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].value[0].extension = patientIns;
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].semanticsText = new DMPLibrary.SoapService.ST();
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].semanticsText.Text = new string[1];
            // semanticsText names the parameter that the identifier fills, with the text
            // Patient.id.
            controlActProcess.queryByParameter.parameterList.patientIdentifier[0].semanticsText.Text[0] = "Patient.id";

            msg.controlActProcess = controlActProcess;

            return msg;
        }


        /*
         * Constructs Query HL7v3 PRPA_IN201311UV02MFMI_MT700721UV01 Message
         */
        public DMPLibrary.SoapService.PRPA_IN201311UV02 createPatientHl7V3Message(string patientNir, string sexePatient, string nom_Usuel)
        {

            // Builds a dossier-creation registration request. Only patientNir, sexePatient and
            // nom_Usuel come from the arguments. Every other demographic, contact, author and
            // organisation value below is a fixed literal, so two calls differ only in those three
            // fields, the generated id and the dates.
            DMPLibrary.SoapService.PRPA_IN201311UV02 msg = new DMPLibrary.SoapService.PRPA_IN201311UV02();
            msg.ITSVersion = "XML_1.0";

            DMPLibrary.SoapService.II id = new DMPLibrary.SoapService.II();
            id.root = lps_oid + ".3";
            // As in getInfoDMP_Hl7V3Message, the id root is lps_oid plus ".3", with a fresh UUID
            // as the extension.
            id.extension = UUID.randomUUID().getValue();
            msg.id = id;

            DMPLibrary.SoapService.TS creationTime = new DMPLibrary.SoapService.TS();
            // Unlike the query message, creationTime here is the local date only, 8 digits as
            // yyyyMMdd. Observation 1's effectiveTime uses the UTC date, so near midnight the two
            // can name different days.
            creationTime.value = DateTime.Now.ToString("yyyyMMdd");
            msg.creationTime = creationTime;

            DMPLibrary.SoapService.II interactionId = new DMPLibrary.SoapService.II();
            interactionId.root = "2.16.840.1.113883.1.6";
            interactionId.extension = "PRPA_IN201311UV02";
            msg.interactionId = interactionId;

            DMPLibrary.SoapService.CS valProcessingCode = new DMPLibrary.SoapService.CS();
            // processingCode is fixed to P and ignores debugMode.
            valProcessingCode.code = "P"; // P
            msg.processingCode = valProcessingCode;

            DMPLibrary.SoapService.CS processingModeCode = new DMPLibrary.SoapService.CS();
            processingModeCode.code = "T";
            msg.processingModeCode = processingModeCode;

            DMPLibrary.SoapService.CS valAcceptAckCode = new DMPLibrary.SoapService.CS();
            valAcceptAckCode.code = "AL";
            msg.acceptAckCode = valAcceptAckCode;

            DMPLibrary.SoapService.MCCI_MT000100UV01Sender sender = new DMPLibrary.SoapService.MCCI_MT000100UV01Sender();
            sender.typeCode = DMPLibrary.SoapService.CommunicationFunctionType.SND; // SND
            DMPLibrary.SoapService.MCCI_MT000100UV01Device senderdevice = new DMPLibrary.SoapService.MCCI_MT000100UV01Device();
            senderdevice.classCode = DMPLibrary.SoapService.EntityClassDevice.DEV;
            senderdevice.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            DMPLibrary.SoapService.II senderId = new DMPLibrary.SoapService.II();
            senderId.root = lps_oid; // OID Editeur LPS
            senderdevice.id = new DMPLibrary.SoapService.II[] { senderId };
            DMPLibrary.SoapService.SC softwareName = new DMPLibrary.SoapService.SC();
            softwareName.Text = new string[] { lps_nom };
            senderdevice.softwareName = softwareName;
            sender.device = senderdevice;
            msg.sender = sender;

            DMPLibrary.SoapService.MCCI_MT000100UV01Receiver receiver = new DMPLibrary.SoapService.MCCI_MT000100UV01Receiver();
            receiver.typeCode = DMPLibrary.SoapService.CommunicationFunctionType.RCV; // RCV
            DMPLibrary.SoapService.MCCI_MT000100UV01Device receiverdevice = new DMPLibrary.SoapService.MCCI_MT000100UV01Device();
            receiverdevice.classCode = DMPLibrary.SoapService.EntityClassDevice.DEV;
            receiverdevice.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            DMPLibrary.SoapService.II receiverId = new DMPLibrary.SoapService.II();
            receiverId.root = "1.2.250.1.213.4.1.1.1";
            receiverdevice.id = new DMPLibrary.SoapService.II[] { receiverId };
            DMPLibrary.SoapService.SC softwareName2 = new DMPLibrary.SoapService.SC();
            softwareName2.Text = new string[] { "DMP" };
            receiverdevice.softwareName = softwareName2;
            receiver.device = receiverdevice;
            msg.receiver = new DMPLibrary.SoapService.MCCI_MT000100UV01Receiver[] { receiver };

            // controlActProcess
            DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01ControlActProcess controlActProcess = new DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01ControlActProcess();
            controlActProcess.classCode = DMPLibrary.SoapService.ActClassControlAct.CACT;
            controlActProcess.moodCode = DMPLibrary.SoapService.x_ActMoodIntentEvent.EVN;

            // reasonCode
            DMPLibrary.SoapService.CE reasonCode = new DMPLibrary.SoapService.CE();
            // CREA_RD uses the same code system as the query's TEST_EXST reason, with the French
            // display name for creating a dossier.
            reasonCode.code = "CREA_RD";
            reasonCode.codeSystem = "1.2.250.1.213.1.1.4.11";
            reasonCode.displayName = "Création de dossier";
            controlActProcess.reasonCode = new DMPLibrary.SoapService.CE[] { reasonCode };

            // subject
            DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject1 subject = new DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject1();
            subject.typeCode = DMPLibrary.SoapService.ActRelationshipHasSubject.SUBJ;
            subject.contextConductionInd = false;

            // registrationRequest
            DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01RegistrationRequest registrationRequest = new DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01RegistrationRequest();
            registrationRequest.classCode = DMPLibrary.SoapService.ActClassRegistration.REG;
            registrationRequest.moodCode = DMPLibrary.SoapService.ActMoodRequest.RQO;

            // registration status
            DMPLibrary.SoapService.CS statusCode = new DMPLibrary.SoapService.CS();
            // This one CS instance is assigned to both registrationRequest.statusCode and
            // dmpPatient.statusCode, so changing its code later changes both elements.
            statusCode.code = "active";
            registrationRequest.statusCode = statusCode;

            // subject of register
            DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject2 subject2 = new DMPLibrary.SoapService.PRPA_IN201311UV02MFMI_MT700721UV01Subject2();
            subject2.typeCode = DMPLibrary.SoapService.ParticipationTargetSubject.SBJ;

            // DMP Patient
            DMPLibrary.SoapService.PRPA_MT201301UV02Patient dmpPatient = new DMPLibrary.SoapService.PRPA_MT201301UV02Patient();
            DMPLibrary.SoapService.II dmpPatientId = new DMPLibrary.SoapService.II();
            // The patient is identified by oidNIR with patientNir as the extension. Unlike the
            // query message, there is no special case on the identifier's value.
            dmpPatientId.root = oidNIR;
            dmpPatientId.extension = patientNir;
            dmpPatient.id = new DMPLibrary.SoapService.II[] { dmpPatientId };
            dmpPatient.classCode = DMPLibrary.SoapService.RoleClassPatient.PAT;
            dmpPatient.statusCode = statusCode;

            // Object Demografic
            DMPLibrary.SoapService.PRPA_MT201301UV02Person ObjDemografic = new DMPLibrary.SoapService.PRPA_MT201301UV02Person();
            ObjDemografic.classCode = DMPLibrary.SoapService.EntityClass.PSN;
            ObjDemografic.determinerCode = DMPLibrary.SoapService.EntityDeterminer.INSTANCE;
            DMPLibrary.SoapService.CE admGenderCode = new DMPLibrary.SoapService.CE();
            // sexePatient is sent as the administrative gender code without any check here, so the
            // caller must pass a code the service accepts.
            admGenderCode.code = sexePatient;
            ObjDemografic.administrativeGenderCode = admGenderCode;

            DMPLibrary.SoapService.PN pn = new DMPLibrary.SoapService.PN();
            DMPLibrary.SoapService.enprefix prefix = new DMPLibrary.SoapService.enprefix();
            prefix.Text = new string[] { "Mlle" };
            // The four name parts go in a fixed order: prefix, then the family name from nom_Usuel
            // qualified BR, then a second family name qualified SP, then the given name. The array
            // is sized to exactly these four, so adding a part means growing it.
            pn.Items = new DMPLibrary.SoapService.ENXP[4];
            pn.Items[0] = prefix;
            DMPLibrary.SoapService.enfamily family_bir = new DMPLibrary.SoapService.enfamily();
            family_bir.Text = new string[] { nom_Usuel };
            family_bir.qualifier = new DMPLibrary.SoapService.EntityNamePartQualifier[1];
            family_bir.qualifier[0] = DMPLibrary.SoapService.EntityNamePartQualifier.BR;
            pn.Items[1] = family_bir;
            DMPLibrary.SoapService.enfamily family = new DMPLibrary.SoapService.enfamily();
            family.Text = new string[] { "MARTINQUARANTESIX" };
            family.qualifier = new DMPLibrary.SoapService.EntityNamePartQualifier[1];
            family.qualifier[0] = DMPLibrary.SoapService.EntityNamePartQualifier.SP;
            pn.Items[2] = family;
            DMPLibrary.SoapService.engiven given = new DMPLibrary.SoapService.engiven();
            given.Text = new string[] { "Mariequasix" };
            pn.Items[3] = given;
            ObjDemografic.name = new DMPLibrary.SoapService.PN[] { pn };

            // The home telephone, birth date and address below are fixed literals, not arguments.
            DMPLibrary.SoapService.TEL tel = new DMPLibrary.SoapService.TEL();
            tel.use = new DMPLibrary.SoapService.TelecommunicationAddressUse[1];
            tel.use[0] = DMPLibrary.SoapService.TelecommunicationAddressUse.HP;
            tel.value = "tel:0102030405";
            ObjDemografic.telecom = new DMPLibrary.SoapService.TEL[] { tel };

            DMPLibrary.SoapService.TS dateNaissance = new DMPLibrary.SoapService.TS();
            // The patient's birthTime is an 8-digit yyyyMMdd string.
            dateNaissance.value = "19760414";
            ObjDemografic.birthTime = dateNaissance;

            DMPLibrary.SoapService.AD addr = new DMPLibrary.SoapService.AD();
            DMPLibrary.SoapService.adxpstreetAddressLine rue = new DMPLibrary.SoapService.adxpstreetAddressLine();
            rue.Text = new string[] { "1, rue du Chat qui Peche" };
            // The address array holds exactly four parts in order: street line, postal code, city
            // and country.
            addr.Items = new DMPLibrary.SoapService.ADXP[4];
            addr.Items[0] = rue;
            DMPLibrary.SoapService.adxppostalCode codePostal = new DMPLibrary.SoapService.adxppostalCode();
            codePostal.Text = new string[] { "75005" };
            addr.Items[1] = codePostal;
            DMPLibrary.SoapService.adxpcity ville = new DMPLibrary.SoapService.adxpcity();
            ville.Text = new string[] { "Paris" };
            addr.Items[2] = ville;
            DMPLibrary.SoapService.adxpcountry pays = new DMPLibrary.SoapService.adxpcountry();
            pays.Text = new string[] { "France" };
            addr.Items[3] = pays;
            ObjDemografic.addr = new DMPLibrary.SoapService.AD[] { addr };

            //contact party
            DMPLibrary.SoapService.PRPA_MT201301UV02ContactParty contactparty = new DMPLibrary.SoapService.PRPA_MT201301UV02ContactParty();
            // The contact party carries a COCT_MT030207UV07Person with its own three-part name and
            // birth time, attached through the Item choice property.
            contactparty.classCode = DMPLibrary.SoapService.RoleClassContact.CON;
            DMPLibrary.SoapService.CE codeCon = new DMPLibrary.SoapService.CE();
            codeCon.code = "CARTE_SESAM_VITALE";
            codeCon.codeSystem = "1.2.250.1.213.4.1.2.5";

            DMPLibrary.SoapService.COCT_MT030207UV07Person person = new DMPLibrary.SoapService.COCT_MT030207UV07Person();

            DMPLibrary.SoapService.PN pn2 = new DMPLibrary.SoapService.PN();
            DMPLibrary.SoapService.enfamily family_bir_pers = new DMPLibrary.SoapService.enfamily();
            family_bir_pers.Text = new string[] { "DURAND" };
            family_bir_pers.qualifier = new DMPLibrary.SoapService.EntityNamePartQualifier[1];
            family_bir_pers.qualifier[0] = DMPLibrary.SoapService.EntityNamePartQualifier.BR;
            pn2.Items = new DMPLibrary.SoapService.ENXP[3];
            pn2.Items[0] = family_bir_pers;
            DMPLibrary.SoapService.enfamily family_pers = new DMPLibrary.SoapService.enfamily();
            family_pers.Text = new string[] { "MARTINQUARANTESIX" };
            family_pers.qualifier = new DMPLibrary.SoapService.EntityNamePartQualifier[1];
            family_pers.qualifier[0] = DMPLibrary.SoapService.EntityNamePartQualifier.SP;
            pn2.Items[1] = family_pers;
            DMPLibrary.SoapService.engiven given_pers = new DMPLibrary.SoapService.engiven();
            given_pers.Text = new string[] { "Mariequasix" };
            pn2.Items[2] = given_pers;
            person.name = new DMPLibrary.SoapService.PN[] { pn2 };

            DMPLibrary.SoapService.TS dateNaissance_pers = new DMPLibrary.SoapService.TS();
            dateNaissance_pers.value = "780801";
            person.birthTime = dateNaissance_pers;
            contactparty.Item = person;

            // subject reference DMP Patient
            ObjDemografic.contactParty = new DMPLibrary.SoapService.PRPA_MT201301UV02ContactParty[] { contactparty };
            // The demographic person, with its contact party, becomes dmpPatient.Item, the
            // patient's person choice element.
            dmpPatient.Item = ObjDemografic;
           // providerOrganization
            DMPLibrary.SoapService.COCT_MT150003UV03Organization providerOrganization = new DMPLibrary.SoapService.COCT_MT150003UV03Organization();
            // providerOrganization carries only its class and determiner codes, with no id or
            // name.
            providerOrganization.classCode = DMPLibrary.SoapService.EntityClassOrganization.ORG;
            providerOrganization.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            dmpPatient.providerOrganization = providerOrganization;

            // observation 1
            DMPLibrary.SoapService.PRPA_MT201301UV02Subject4 subjectOf1 = new DMPLibrary.SoapService.PRPA_MT201301UV02Subject4();
            // Three administrative observations share one code system and structure. Consent to
            // opening the dossier is true, and opposition to break-glass access and opposition to
            // emergency access are both false.
            subjectOf1.typeCode = DMPLibrary.SoapService.ParticipationTargetSubject.SBJ;
            DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation observation1 = new DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation();
            observation1.classCode = DMPLibrary.SoapService.ActClassObservation.OBS;
            observation1.moodCode = DMPLibrary.SoapService.ActMood.EVN;
            DMPLibrary.SoapService.CD code1 = new DMPLibrary.SoapService.CD();
            code1.code = "CONSENTEMENT_OUVERTURE_DMP";
            code1.codeSystem = "1.2.250.1.213.4.1.2.3";
            code1.displayName = "Consentement a l'ouverture du DMP";
            observation1.code = code1;
            DMPLibrary.SoapService.BL value1 = new DMPLibrary.SoapService.BL();
            value1.value = true;
            // valueSpecified must be true, or XmlSerializer leaves the boolean value out of the
            // output. The other two observations set it for the same reason.
            value1.valueSpecified = true;
            observation1.value = value1;
            DMPLibrary.SoapService.SXCM_TS effectiveTime1 = new DMPLibrary.SoapService.SXCM_TS();
            // Only the consent observation carries an effectiveTime, today's UTC date as yyyyMMdd;
            // the two opposition observations have none.
            effectiveTime1.value = @System.DateTime.UtcNow.ToString("yyyyMMdd");
            observation1.effectiveTime = new DMPLibrary.SoapService.SXCM_TS[] { effectiveTime1 };
            subjectOf1.administrativeObservation = observation1;

            // observation 2
            DMPLibrary.SoapService.PRPA_MT201301UV02Subject4 subjectOf2 = new DMPLibrary.SoapService.PRPA_MT201301UV02Subject4();
            subjectOf2.typeCode = DMPLibrary.SoapService.ParticipationTargetSubject.SBJ;
            DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation observation2 = new DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation();
            observation2.classCode = DMPLibrary.SoapService.ActClassObservation.OBS;
            observation2.moodCode = DMPLibrary.SoapService.ActMood.EVN;
            DMPLibrary.SoapService.CD code2 = new DMPLibrary.SoapService.CD();
            code2.code = "OPPOSITION_BRIS_DE_GLACE";
            code2.codeSystem = "1.2.250.1.213.4.1.2.3";
            code2.displayName = "opposition au mode bris de glace";
            observation2.code = code2;
            DMPLibrary.SoapService.BL value2 = new DMPLibrary.SoapService.BL();
            value2.value = false;
            value2.valueSpecified = true;
            observation2.value = value2;
            subjectOf2.administrativeObservation = observation2;

            // observation 3
            DMPLibrary.SoapService.PRPA_MT201301UV02Subject4 subjectOf3 = new DMPLibrary.SoapService.PRPA_MT201301UV02Subject4();
            subjectOf3.typeCode = DMPLibrary.SoapService.ParticipationTargetSubject.SBJ;
            DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation observation3 = new DMPLibrary.SoapService.PRPA_MT201301UV02AdministrativeObservation();
            observation3.classCode = DMPLibrary.SoapService.ActClassObservation.OBS;
            observation3.moodCode = DMPLibrary.SoapService.ActMood.EVN;
            DMPLibrary.SoapService.CD code3 = new DMPLibrary.SoapService.CD();
            code3.code = "OPPOSITION_ACCES_URGENCE";
            code3.codeSystem = "1.2.250.1.213.4.1.2.3";
            code3.displayName = "opposition à l'accès au mode Urgence";
            observation3.code = code3;
            DMPLibrary.SoapService.BL value3 = new DMPLibrary.SoapService.BL();
            value3.value = false;
            value3.valueSpecified = true;
            observation3.value = value3;
            subjectOf3.administrativeObservation = observation3;

            // The observations are stored in order: consent, break-glass opposition, emergency
            // opposition. The array is sized to exactly these three.
            dmpPatient.subjectOf = new DMPLibrary.SoapService.PRPA_MT201301UV02Subject4[3];
            dmpPatient.subjectOf[0] = subjectOf1;
            dmpPatient.subjectOf[1] = subjectOf2;
            dmpPatient.subjectOf[2] = subjectOf3;

            // The nesting runs patient, subject2, registrationRequest, subject, controlActProcess,
            // msg. Each link only stores a reference, so the order of these assignments does not
            // change the resulting graph.
            subject2.patient = dmpPatient;
            registrationRequest.subject1 = subject2;

            // registrationRequest - Author - Organization_LPS- Author_person
            DMPLibrary.SoapService.MFMI_MT700721UV01Author2 author = new DMPLibrary.SoapService.MFMI_MT700721UV01Author2();
            // The author is an assigned entity with a fixed id, speciality code and name. It
            // represents an organisation whose id root is BaseService.oidOrganisation, with a
            // fixed extension.
            author.typeCode = DMPLibrary.SoapService.ParticipationAuthorOriginator.AUT;
            // author -assignedEntity
            DMPLibrary.SoapService.COCT_MT090003UV01AssignedEntity assignedEntity = new DMPLibrary.SoapService.COCT_MT090003UV01AssignedEntity();
            assignedEntity.classCode = DMPLibrary.SoapService.RoleClassAssignedEntity.ASSIGNED;
            DMPLibrary.SoapService.II assignedEntityId = new DMPLibrary.SoapService.II();
            assignedEntityId.root = "1.2.250.1.71.4.2.1";
            assignedEntityId.extension = "00B1022322";
            assignedEntity.id = new DMPLibrary.SoapService.II[] { assignedEntityId };
            DMPLibrary.SoapService.CE speciality = new DMPLibrary.SoapService.CE();
            speciality.code = "G15_10/SM04";
            speciality.displayName = "Cardiologie et maladies vasculaires (SM)";
            assignedEntity.code = speciality;
            DMPLibrary.SoapService.COCT_MT090003UV01Person person2 = new DMPLibrary.SoapService.COCT_MT090003UV01Person();
            person2.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            person2.classCode = DMPLibrary.SoapService.EntityClassPerson.PSN;
            DMPLibrary.SoapService.PN pn3 = new DMPLibrary.SoapService.PN();
            DMPLibrary.SoapService.enprefix prefix2 = new DMPLibrary.SoapService.enprefix();
            prefix2.Text = new string[] { "Dr." };
            pn3.Items = new DMPLibrary.SoapService.ENXP[3];
            pn3.Items[0] = prefix2;
            DMPLibrary.SoapService.enfamily family2 = new DMPLibrary.SoapService.enfamily();
            family2.Text = new string[] { "CARDIO-CH2232" };
            pn3.Items[1] = family2;
            DMPLibrary.SoapService.engiven given2 = new DMPLibrary.SoapService.engiven();
            given2.Text = new string[] { "FELIX" };
            pn3.Items[2] = given2;
            // person2.name is typed as EN[] but receives the PN built just above.
            person2.name = new DMPLibrary.SoapService.EN[] { pn3 };
            //author- AssignedEntity- Organization
            DMPLibrary.SoapService.COCT_MT150003UV03Organization representedOrganization = new DMPLibrary.SoapService.COCT_MT150003UV03Organization();
            representedOrganization.classCode = DMPLibrary.SoapService.EntityClassOrganization.ORG;
            representedOrganization.determinerCode = DMPLibrary.SoapService.EntityDeterminerSpecific.INSTANCE;
            DMPLibrary.SoapService.II organisationTitutaire = new DMPLibrary.SoapService.II();
            organisationTitutaire.root = BaseService.oidOrganisation;
            organisationTitutaire.extension = "00B102232200";
            representedOrganization.id = new DMPLibrary.SoapService.II[] { organisationTitutaire };
            DMPLibrary.SoapService.ON name = new DMPLibrary.SoapService.ON();
            name.Text = new string[] { "Cabinet Dr. CARDIO-CH2232" };
            representedOrganization.name = new DMPLibrary.SoapService.ON[] { name };
            DMPLibrary.SoapService.COCT_MT150003UV03ContactParty contactParty = new DMPLibrary.SoapService.COCT_MT150003UV03ContactParty();
            contactParty.classCode = DMPLibrary.SoapService.RoleClassContact.CON;
            // contactPerson is set to null explicitly, so the organisation's contact party carries
            // only its class code.
            contactParty.contactPerson = null;
            representedOrganization.contactParty = new DMPLibrary.SoapService.COCT_MT150003UV03ContactParty[] { contactParty };

            // insert into the message as a triple ChoiceElement
            assignedEntity.representedOrganization = representedOrganization;
            assignedEntity.Item = person2;
            author.assignedEntity = assignedEntity;
            registrationRequest.author = author;

            subject.registrationRequest = registrationRequest;

            controlActProcess.subject = subject;

            // The finished message is returned without being sent; the caller decides which
            // service receives it.
            msg.controlActProcess = controlActProcess;

            return msg;
        }
    }
}
