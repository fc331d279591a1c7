/*
 * Queries the DMP services about a patient in two independent ways and reports each outcome as a
 * boolean. rechercherPatient builds an HL7v3 PRPA_IN201305UV02 query from the inherited nom_Usuel
 * and prenom_Beneficiaire through rechercherPatientHl7V3Message. It sends that query with
 * vihfElement and prints the address, names and birth date of each returned subject whose patient
 * is a person. verifierPatient calls findNIR with a NIR, date_Naissance and the parsed inherited
 * rang, and hands back the returned NIR through its ref argument. Both methods build their SOAP
 * client from the shared authentication certificate and can dump the raw response to XML when
 * SoapServiceBase.traces is set. Both turn any exception into false.
 */
using DMPLibrary.PatientCertifService;
using DMPLibrary.SoapService;
using DMPLibrary.Tools;
using static structures_publiques_generales;
using System;
using System.IO;
using System.Net.Http.Headers;
using System.Windows;
using System.Xml.Serialization;

namespace DMPLibrary.ServicesDMP
{
    public class VerifierPatient : BaseService
    {
        /// <summary>
        /// Returns true only when the service answers with response code "OK". A null query (both
        /// name parts empty), an error acknowledgement, any other code or any exception gives
        /// false. useCPS is not read.
        /// </summary>
        public bool rechercherPatient(Boolean useCPS)
        {
            try
            {
                // Creation du service
                RecherchePatientService recherchePatientService = new RecherchePatientService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
                Console.WriteLine("Service Rechercher Patient cree");

                // Generation du message HL7v3
                PRPA_IN201305UV02 RPSmessage = rechercherPatientHl7V3Message();

                // Sans nom ni prenom on ne peut pas faire de recherche patient
                if (RPSmessage == null)
                {
                    return false;
                }

                // Appel du service
                PRPA_IN201306UV02 response = recherchePatientService.recherchePatient(RPSmessage, vihfElement);

                // Serialisation du message XML
                XmlSerializer serializer_RP = new XmlSerializer(typeof(PRPA_IN201306UV02));
                // When traced, the file is overwritten on each call, in the current working
                // directory, and is written before the response is checked, so error replies are
                // kept too.
                if (SoapServiceBase.traces)
                {
                    using (var writer = new StreamWriter("reponseRechercherPatient.xml"))
                    {
                        serializer_RP.Serialize(writer, response);
                    }
                }

                // Interrogation retourne une erreur
                if (response.controlActProcess.queryAck.queryResponseCode == null)
                {
                    // erreur remontee par les web services du DMP
                    Console.WriteLine("Erreur de retour du service");
                    Console.WriteLine("Erreur DMP : " + response.acknowledgement[0].acknowledgementDetail[0].code.code);
                    Console.WriteLine(response.acknowledgement[0].acknowledgementDetail[0].text.Text[0]);
                    return false;
                }
                //patient existe au DMP
                else if (response.controlActProcess.queryAck.queryResponseCode.code == "OK")
                {
                    Console.WriteLine("existe");
                    // boucler sur les actes de enregistrement soumis par le requestor. En pratique un seul, mais la norme le permet.
                    for (int i = 0; i < response.controlActProcess.subject.Length; i++)
                    {
                        // on lit le patient du sujet
                        PRPA_MT201310UV02Patient nouveauPatient = response.controlActProcess.subject[i].registrationEvent.subject1.patient;
                        // This instance exists only for its runtime type. The exact type
                        // comparison means that an Item of any other type, including a derived
                        // one, is skipped silently.
                        PRPA_MT201310UV02Person isHuman = new PRPA_MT201310UV02Person();
                        if (nouveauPatient.Item.GetType() == isHuman.GetType())
                        {
                            isHuman = (PRPA_MT201310UV02Person)nouveauPatient.Item;

                            if (isHuman.addr != null)
                            {
                                // Reads only the first text of the first item of the first
                                // address. An empty array here throws, and the outer catch turns
                                // that into false.
                                string ville = isHuman.addr[0].Items[0].Text[0];
                                Console.WriteLine("Ville patient = " + ville);
                            }

                            if (isHuman.name != null)
                            {
                                // Takes the second and third parts of the first name, so the
                                // response is expected to carry at least three name parts. Fewer
                                // parts throw and end in false.
                                string prenom = isHuman.name[0].Items[1].Text[0];
                                Console.WriteLine("Prenom patient = " + prenom);
                                string nom = isHuman.name[0].Items[2].Text[0];
                                Console.WriteLine("Nom patient = " + nom);
                            }

                            string dateNaissance = isHuman.birthTime.value;
                            // The HL7 timestamp is reordered from yyyyMMdd to dd/MM/yyyy. For
                            // example, "19800215" gives "15" + "/" + "02" + "/" + "1980", which is
                            // "15/02/1980". A value shorter than 8 characters throws.
                            dateNaissance = dateNaissance.Substring(6, 2) + "/" + dateNaissance.Substring(4, 2) + "/" + dateNaissance.Substring(0, 4);
                            Console.WriteLine("Date de naissance patient = " + dateNaissance);
                        }
                    }
                    // True is returned once the response code is "OK", even if no subject held a
                    // person.
                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                // The exception is discarded without any output, so callers cannot tell a network
                // failure from a negative answer.
                return false;
            }
        }

        // Methode permettant de generer un message HL7v3
        public PRPA_IN201305UV02 rechercherPatientHl7V3Message()
        {
            PRPA_IN201305UV02 message = new PRPA_IN201305UV02();

            message.ITSVersion = "XML_1.0";
            II id_RP = new II();
            // The message id root is lps_oid with ".3" appended. The extension is a fresh random
            // UUID, so each generated message gets a distinct id.
            id_RP.root = lps_oid + ".3";
            id_RP.extension = UUID.randomUUID().getValue();
            message.id = id_RP;

            TS creationTime = new TS();
            // Only the local date is sent, with no time part. Two messages built on the same day
            // therefore carry the same creationTime.
            creationTime.value = DateTime.Now.ToString("yyyyMMdd");
            message.creationTime = creationTime;

            II interactionId = new II();
            interactionId.root = "2.16.840.1.113883.1.6";
            interactionId.extension = "PRPA_IN201305UV02";
            message.interactionId = interactionId;

            CS processingCode = new CS();
            processingCode.code = "P";
            message.processingCode = processingCode;

            CS processingModeCode = new CS();
            processingModeCode.code = "T";
            message.processingModeCode = processingModeCode;

            CS acceptAckCode = new CS();
            acceptAckCode.code = "AL";
            message.acceptAckCode = acceptAckCode;


            // The sender device is identified by lps_oid alone, with lps_nom as the software name.
            // The same lps_oid is reused as the queryId root below.
            MCCI_MT000100UV01Sender sender = new MCCI_MT000100UV01Sender();
            sender.typeCode = CommunicationFunctionType.SND;

            MCCI_MT000100UV01Device senderDevice = new MCCI_MT000100UV01Device();
            senderDevice.classCode = EntityClassDevice.DEV;
            senderDevice.determinerCode = EntityDeterminerSpecific.INSTANCE;

            II ids = new II();
            ids.root = lps_oid;
            senderDevice.id = new II[] { ids };
            SC softwareName = new SC();
            softwareName.Text = new string[] { lps_nom };
            senderDevice.softwareName = softwareName;

            sender.device = senderDevice;
            message.sender = sender;

            // The receiver device uses a fixed id root and the software name "DMP", independent of
            // any inherited field.
            MCCI_MT000100UV01Receiver receiver = new MCCI_MT000100UV01Receiver();
            receiver.typeCode = CommunicationFunctionType.RCV;
            MCCI_MT000100UV01Device receiverDevice = new MCCI_MT000100UV01Device();
            receiverDevice.classCode = EntityClassDevice.DEV;
            receiverDevice.determinerCode = EntityDeterminerSpecific.INSTANCE;
            II receiverIi = new II();
            receiverIi.root = "1.2.250.1.213.4.1.1.1";
            receiverDevice.id = new II[] { receiverIi };
            SC receiverSoftwareName = new SC();
            receiverSoftwareName.Text = new string[] { "DMP" };
            receiverDevice.softwareName = receiverSoftwareName;
            receiver.device = receiverDevice;
            message.receiver = new MCCI_MT000100UV01Receiver[] { receiver };


            PRPA_IN201305UV02QUQI_MT021001UV01ControlActProcess controlActProcess = new PRPA_IN201305UV02QUQI_MT021001UV01ControlActProcess();
            controlActProcess.classCode = ActClassControlAct.CACT;
            controlActProcess.moodCode = x_ActMoodIntentEvent.EVN;
            CD code = new CD();
            code.code = "PRPA_TE201305UV02";
            code.codeSystem = "2.16.840.1.113883.1.6";
            controlActProcess.code = code;

            PRPA_MT201306UV02QueryByParameter queryByParameter = new PRPA_MT201306UV02QueryByParameter();
            II queryId = new II();
            queryId.root = lps_oid;
            // Unlike the message id, the query id extension is instanceLogiciel. It stays the same
            // across calls from the same instance.
            queryId.extension = instanceLogiciel;
            queryByParameter.queryId = queryId;
            queryByParameter.statusCode = new CS();
            queryByParameter.statusCode.code = "new";


            PRPA_MT201306UV02ParameterList parameterList = new PRPA_MT201306UV02ParameterList();

            // The search carries exactly one name criterion holding one EN value, and its parts
            // are filled in below.
            parameterList.livingSubjectName = new PRPA_MT201306UV02LivingSubjectName[1];

            parameterList.livingSubjectName[0] = new PRPA_MT201306UV02LivingSubjectName();
            parameterList.livingSubjectName[0].value = new EN[1];
            parameterList.livingSubjectName[0].value[0] = new EN();

            parameterList.livingSubjectName[0].semanticsText = new ST();
            parameterList.livingSubjectName[0].semanticsText.Text = new string[1];
            parameterList.livingSubjectName[0].semanticsText.Text[0] = "LivingSubject.name";

            // cpt counts the non-empty name parts so the Items array is sized exactly. For
            // example, a non-empty nom_Usuel with an empty prenom_Beneficiaire gives cpt = 1 and a
            // one-slot array. Reading Length throws if either field is null.
            int cpt = 0;
            if (nom_Usuel.Length > 0)
            {
                cpt++;
            }
            if (prenom_Beneficiaire.Length > 0)
            {
                cpt++;
            }
            if (cpt == 0)
            {
                return null;
            }

            // cptInObject tracks the next free slot, so the family part, when present, always
            // comes before the given part. With only a given name, the given part lands at index
            // 0.
            parameterList.livingSubjectName[0].value[0].Items = new ENXP[cpt];
            int cptInObject = 0;
            if (nom_Usuel.Length > 0)
            {
                enfamily nomUsuel = new enfamily();
                nomUsuel.Text = new string[] { nom_Usuel };
                parameterList.livingSubjectName[0].value[0].Items[cptInObject] = nomUsuel;
                cptInObject++;
            }
            if (prenom_Beneficiaire.Length > 0)
            {
                engiven prenom = new engiven();
                prenom.Text = new string[] { prenom_Beneficiaire };
                parameterList.livingSubjectName[0].value[0].Items[cptInObject] = prenom;
                cptInObject++;
            }

            queryByParameter.parameterList = parameterList;

            controlActProcess.queryByParameter = queryByParameter;

            message.controlActProcess = controlActProcess;

            return message;
        }

        /// <summary>
        /// insc is assigned only when the status is "DMPOk"; on every other path the caller's value
        /// is left untouched. The NIR sent is nirPatient, and nirRetourne is passed to findNIR as a
        /// separate argument.
        /// </summary>
        public bool verifierPatient(ref string insc, string nirPatient, string nirRetourne) { 
            try
            {
                // Creer le service
                PatientCertifSoapService patientVIService = new PatientCertifSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
                Console.WriteLine("Service Patient cree");

                int rangInsinratifRetourne = 1;
                // The inherited rang must parse as an integer. Otherwise the method returns false
                // before any service call is made. The initial value 1 is overwritten by TryParse
                // in both outcomes.
                if (!int.TryParse(rang, out rangInsinratifRetourne))
                {
                    return false;
                }
                PatientCertifService.PatientCertificationResponse rep = patientVIService.findNIR(nirPatient, date_Naissance, rangInsinratifRetourne, nirRetourne, vihfElement);

                // Serialisation dans un fichier XML de la response
                
                XmlSerializer serializer_dmpbServices = new XmlSerializer(typeof(PatientCertifService.PatientCertificationResponse));
                // When traced, overwritten on each call and written before the status check, so
                // failed replies are kept as well.
                if (SoapServiceBase.traces)
                {
                    using (var writer = new StreamWriter("reponseVerifierPatient.xml"))
                    {
                        serializer_dmpbServices.Serialize(writer, rep);
                    }
                }

                // As in SetAuthorization, only the exact status "DMPOk" counts as success. Here a
                // failure is not shown to the user.
                if (rep.status == "DMPOk")
                {
                    // On récupère le nir du patient
                    Console.WriteLine("Nir individu = " + rep.nirIndividu);
                    insc = rep.nirIndividu;
                    return true;
                    
                }
                else
                {
                    return false;
                }
                
            }
            catch (Exception e)
            { 
                // Any exception, whether from client creation, the call or the trace file write,
                // yields false with nothing logged.
                return false;
            }
        }
    }
}
