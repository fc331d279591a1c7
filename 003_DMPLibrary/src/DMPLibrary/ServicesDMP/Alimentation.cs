/*
 * Builds, sends and queries document submissions for one patient through XDS.b style SOAP
 * services. lancerService turns a CDA XML document into a two-part ProvideAndRegister request,
 * made of a XAdES signature and the document bytes, adds submission metadata from createXDSb and
 * posts it. lancerUpdateMetadonneesService first looks up the current registry row, fills in a
 * missing hash and size from the local CDA, then sends an update set. Registry searches are built
 * as stored-query slots by getDocumentInfos and parsed by readDocumentInfosFromResponse into
 * tDocumentInfos rows. Those rows land in the shared l_infosDocument and infosDocument fields, so
 * each call replaces the results of the previous one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Pkcs;
using Microsoft.Xades;
using System.Security.Cryptography.Xml;
using DMPLibrary.SoapService;
using System.IO;
using System.Xml.Serialization;
using DMPLibrary.VIHF;
using DMPLibrary.DocumentRegistry_Service2.DMPLibrary.SoapService;
using DMPLibrary.DocumentRegistry_Service2;
using DMPLibrary.Tools.ihe.exchangeServices;

namespace DMPLibrary.ServicesDMP
{
    /// <summary>
    /// Keeps per-operation state in inherited fields such as infosDocument, l_infosDocument and
    /// ancienneInstanceDocumentId. Search results are both returned and left in those fields, and
    /// the update path reads them back from there, so calls on one instance overwrite each other's
    /// results.
    /// </summary>
    public class Alimentation : XDSDocumentBaseService
    {
        private VIHF.VIHF vihf;
       
        /// <summary>
        /// Builds the request with two document parts in fixed order. Signature01 holds the XAdES
        /// signature bytes, or null when no signature certificate is configured. Document01 holds
        /// the UTF-8 bytes of the CDA's OuterXml. The submission metadata from createXDSb is
        /// attached afterwards.
        /// </summary>
        private ProvideAndRegisterDocumentSetRequestType creerRequete(bool useCPS,string Identifiant_Structure, XmlDocument documentCDA,DateTime dateEnvoi)
        {
            ProvideAndRegisterDocumentSetRequestType providRequete = new ProvideAndRegisterDocumentSetRequestType();
           
            providRequete.Document = new ProvideAndRegisterDocumentSetRequestTypeDocument[2];

            providRequete.Document[0] = new ProvideAndRegisterDocumentSetRequestTypeDocument();
            providRequete.Document[0].id = "Signature01";
            if (AuthentificationUtil.AuthentificationUtil_instance.signatureCertificate != null)
            {
                // The signature embeds getHashFromNode of this same documentCDA and references the
                // document and submission set OIDs, so the document must be final before this
                // call; editing it afterwards would make the signed hash disagree with the
                // Document01 bytes.
                providRequete.Document[0].Value = getXadesSignature(documentCDA, documentCDA_OID, submissionSet_OID, signature_OID, AuthentificationUtil.AuthentificationUtil_instance.signatureCertificate);
            }
            else
            {
                providRequete.Document[0].Value = null;
            }
            providRequete.Document[1] = new ProvideAndRegisterDocumentSetRequestTypeDocument();
            providRequete.Document[1].id = "Document01";
            // The document is sent as the serialized OuterXml of the loaded XmlDocument,
            // re-encoded as UTF-8, not as the bytes of the file it was read from.
            providRequete.Document[1].Value = Encoding.UTF8.GetBytes(documentCDA.OuterXml);


            // Metadata for a new submission is made with eChangeAttribut.Change_Rien and false as
            // third argument, whereas the update path passes the requested change and true;
            // dateEnvoi is passed through so it matches the time the caller gave.
            SubmitObjectsRequest submitXDSb = createXDSb(Identifiant_Structure,eChangeAttribut.Change_Rien,false,dateEnvoi,true);
            
            providRequete.SubmitObjectsRequest = submitXDSb;
            return providRequete;
        }

       

        /// <summary>
        /// Returns the uuid of the first row of a GetDocuments search asking for object references,
        /// or an empty string when the search gives no rows. The error status of the search is not
        /// passed back to the caller.
        /// </summary>
        public string getUuidDernierDocument(XmlElement vihfElt = null)
        {
            // Copied before searching because readDocumentInfosFromResponse compares each returned
            // unique id with lps_oid.documentOid.ancienneInstanceDocumentId.1; for example lps_oid
            // "A", documentOid "B" and instance "7" give "A.B.7.1".
            ancienneInstanceDocumentId = instanceDocumentId;
            DocumentUpdateSoapService docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
            if (vihfElt == null) vihfElt = vihfElement;
            // In the GetDocuments branch the slots hold only the patient id and the non-empty
            // filters, here none, so the oid built in this argument does not restrict the search;
            // it only labels nothing here, and the matching against ancienneInstanceDocumentId
            // happens while parsing.
            tErreursDMP err = getDocumentInfos(docUpdateSoapService, vihfElt, eChangeAttribut.Change_Rien, lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId + ".1", ref l_infosDocument, new List<string>(), new List<string>(), eTypeRequeteRechercheAttribut.GetDocuments, DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.ObjectRef,"","","",false);
            if(l_infosDocument.Count>0)
            {
                // When a row's unique id matched the expected one, its uuid is the registry
                // object's id; for other rows it is the ExternalIdentifier's id, so the first row
                // is not necessarily the matched one.
                return l_infosDocument[0].uuid;
            }
            return "";
        }


        /// <summary>
        /// Fetches one document's content through RetrieveDocumentSet, given its document unique id
        /// and repository id. It returns the bytes of the first DocumentResponse, or null when the
        /// response or its DocumentResponse array is null or empty, because the exception raised by
        /// the indexing is caught. Unlike the search paths, no VIHF refresh is done here.
        /// </summary>
        public byte[] getDocumentDMPById(string id, string repositoryId)
        {
            AlimentationSoapService alimentationSoapService = new AlimentationSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate, AuthentificationUtil.AuthentificationUtil_instance.estMedecin);
            DocumentRequest documentDMP = new DocumentRequest();

            documentDMP.DocumentUniqueId = id;
            documentDMP.RepositoryUniqueId = repositoryId;

            DocumentRequest[] documentDMPs = new DocumentRequest[1];
            documentDMPs[0] = documentDMP;

            // Uses the simple header built from the shared vihfElement, unlike the send path,
            // which builds a header for the ProvideAndRegisterDocumentSet-b action.
            alimentationSoapService.headerNew = SoapServiceBase.createHeaderSimpleNew(vihfElement);

            RetrieveDocumentSetResponseType responseDocument=alimentationSoapService.RetrieveDocumentSet(documentDMPs);
            try
            {
                return responseDocument.DocumentResponse[0].Document;
            }
            catch(Exception )
            {
                return null;
            }
        }

        /// <summary>
        /// Returns the previous version, next version and parent links of the entry whose uuid is
        /// oidDoc; err receives the status of the association query.
        /// </summary>
        public tAssociations getAssociationsDocument(ref tErreursDMP err, string oidDoc="")
        {
            ancienneInstanceDocumentId = instanceDocumentId;
            DocumentUpdateSoapService docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
            return getDocumentAssociations(docUpdateSoapService, vihfElement, oidDoc,ref err);
        }
        /// <summary>
        /// Runs any of the supported searches for the current patient and returns the parsed rows,
        /// which are also stored in l_infosDocument. typeDoc is a comma-separated list of type
        /// codes; err is replaced by the search status, which is PasDeDocumentTrouve when no row
        /// comes back and no blocking error code was returned.
        /// </summary>
        public List<tDocumentInfos> getDocumentsPatient(ref tErreursDMP err, string typeDoc, List<string> statutDocument, List<string> visibiliteDocument, eTypeRequeteRechercheAttribut typeRequete, DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType returnType = DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.LeafClass, string oidDoc="", string dateDebut="", string dateFin="",bool afficherMessagesDMP=false)
        {
            ancienneInstanceDocumentId = instanceDocumentId;
            DocumentUpdateSoapService docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
            err = getDocumentInfos(docUpdateSoapService, vihfElement, eChangeAttribut.Change_Rien,oidDoc, ref l_infosDocument,statutDocument,visibiliteDocument, typeRequete, returnType, typeDoc, dateDebut, dateFin, afficherMessagesDMP);
            return l_infosDocument;
        }

        /// <summary>
        /// Updates the metadata of an existing entry. It takes the caller's row when that row has a
        /// uuid, otherwise it searches for one by the status that getStatusAChercher gives for the
        /// change. It then makes sure hash and size are set, sends the update set built by
        /// createXDSb and turns the registry response into a tErreursDMP.
        /// </summary>
        public tErreursDMP lancerUpdateMetadonneesService(eChangeAttribut changement, tDocumentInfos infosDocLocal)
        {
            // A VIHF header more than one hour old is rebuilt for patientIns before any call reads
            // vihfElement; for example a header made at 10:00 UTC is rebuilt by a call at 11:01
            // UTC.
            if (BaseService.dateVIHF.AddHours(1) < DateTime.UtcNow)
                BaseService.rafraichirVIHF(patientIns);
            Console.WriteLine("\nDebut de l'alimentation d'un DMP avec un document");
            DocumentUpdateSoapService docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
            initialiserVariablesXDS(useCPS);
           
            // An empty uuid means the caller has no registry row yet, so one is searched with a
            // single status filter.
            if (infosDocLocal.uuid.Length==0)
            {
                List<string> statutDoc = new List<string>();
                statutDoc.Add(getStatusAChercher(changement));
                // A non-empty instance id is expanded to the full unique id, for example "7" with
                // lps_oid "A" and documentOid "B" gives "A.B.7.1"; an empty one is passed as is.
                string oid = ancienneInstanceDocumentId;
               if(ancienneInstanceDocumentId.Length>0)
                {
                    oid = lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId + ".1";
                }
                tErreursDMP err = getDocumentInfos(docUpdateSoapService, vihfElement, changement, oid, ref l_infosDocument, statutDoc, new List<string>(), eTypeRequeteRechercheAttribut.GetDocuments, DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.LeafClass,"","","",false);
                
                // With no row found, an empty row with null hash and zero size is used, which
                // makes the step below compute both values from the local document.
                if (l_infosDocument.Count > 0)
                {
                    infosDocument = l_infosDocument[0];
                }
                else
                {
                    infosDocument = new tDocumentInfos();
                    infosDocument.hash = null;
                    infosDocument.size = 0;
                }
                // The error is checked only after infosDocument was set, so even a failed search
                // replaces the previous row.
                if (err.CodeErreur != "DMPOk")
                {
                    return err;
                }
            }
            else
            {
                // The caller's row is taken as given, except that its status is overwritten with
                // the status expected for this change.
                infosDocument = infosDocLocal;
                infosDocument.status = getStatusAChercher(changement);
            }

            
            // One UTC timestamp is given to both the CDA loading and createXDSb so the two agree.
            DateTime dateEnvoi = DateTime.UtcNow;

            // Missing hash or size are taken from the locally loaded CDA: size is the UTF-8 byte
            // count of its OuterXml, and hash is getHashFromNode's bytes as uppercase hex without
            // dashes, so bytes 0x0A and 0xFF give "0AFF".
            if (infosDocument.hash==null ||  infosDocument.size == 0)
            {
                XmlDocument docCDA = loadCDADocument(documentPath, dateEnvoi, null, false);
                byte[] byteDocument = Encoding.UTF8.GetBytes(docCDA.OuterXml);
                byte[] hash = getHashFromNode(docCDA);

                
                infosDocument.hash = BitConverter.ToString(hash).Replace("-", "");
                infosDocument.size = byteDocument.Length;
            }
            
            // The update set carries the requested change and true as third argument, in contrast
            // to the new-submission request in creerRequete.
            SubmitObjectsRequest submitXDSb = createXDSb(AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure, changement, true, dateEnvoi, true);
            docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
            RegistryResponseType retourTypeDoc = docUpdateSoapService.UpdateDocumentSet(submitXDSb, vihfElement);
            return traiterErreurs(retourTypeDoc);
        }

        /// <summary>
        /// Turns a stored-query response into rows. With findByUniqueId set and exactly one child
        /// under the first element, a single row is made with the expected unique id built from
        /// ancienneInstanceDocumentId plus that child's id, lid and status; the status defaults to
        /// the one expected for changement. Otherwise each child of the first element becomes one
        /// row, filled from its Slots, Name, Description, VersionInfo, Classifications and
        /// ExternalIdentifiers.
        /// </summary>
        private List<tDocumentInfos> readDocumentInfosFromResponse(bool findByUniqueId,DMPLibrary.DocumentRegistry_Service2.AdhocQueryResponse rep, eChangeAttribut changement)
        {
            List<tDocumentInfos> retour = new List<tDocumentInfos>();
            // A total result count of zero returns the empty list before AllElements is read.
            if (Convert.ToInt32(rep.totalResultCount) == 0)
            {
                return retour;
            }
          
            // Only the first element of AllElements is read; its children are the registry
            // objects, one row each.
            XmlNode nodes = rep.AllElements[0];
            if(findByUniqueId && nodes.ChildNodes.Count==1)
            {
                tDocumentInfos ligne = new tDocumentInfos();
                ligne.oid = lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId + ".1";
                if(nodes.FirstChild.Attributes["status"]!=null)
                    ligne.status = nodes.FirstChild.Attributes["status"].Value;
                else ligne.status = getStatusAChercher(changement);
                // The child must carry an id attribute; a missing one makes this line throw.
                ligne.uuid = nodes.FirstChild.Attributes["id"].Value;

                if (nodes.FirstChild.Attributes["lid"] == null)
                    ligne.lid = "";
                else
                    ligne.lid = nodes.FirstChild.Attributes["lid"].Value;

                retour.Add(ligne);
                return retour;
            }
            foreach (XmlNode node in nodes.ChildNodes)
            {
                tDocumentInfos ligne = new tDocumentInfos();
                // The strings start empty so the visibility appends and the "N" default at the end
                // of the loop work.
                ligne.oid = "";
                ligne.uuid = "";
                ligne.visibilite = "";
                
                // The kind is taken from the element name: RegistryPackage rows are marked "Lot"
                // and Association rows "Association"; ExtrinsicObject rows keep their node, and
                // their class may be set later from a classification.
                if (node.Name.Contains("RegistryPackage"))
                {
                    ligne.classeDeDocument = "Lot";
                }

                if(node.Name.Contains("Association"))
                {
                    ligne.classeDeDocument = "Association";
                }
                if(node.Name.Contains("ExtrinsicObject"))
                {
                    ligne.nodeDocument = node;
                }
                // Every child needs an id attribute; without it this line throws and the whole
                // parse fails.
                ligne.uuid = node.Attributes["id"].Value;

                if (node.Attributes["lid"] == null)
                    ligne.lid = "";
                else
                    ligne.lid = node.Attributes["lid"].Value;

                if (node.Attributes["status"] == null)
                    ligne.status = "";
                else
                    ligne.status = node.Attributes["status"].Value;
                foreach ( XmlNode curr in node.ChildNodes)
                {
                    // Slot values are read as the text of the Slot's first grandchild, that is the
                    // first Value inside its ValueList, so a Slot lacking that nesting throws.
                    if(curr.LocalName== "Slot")
                    {
                        if (curr.Attributes["name"].Value== "hash")
                        {
                            ligne.hash = curr.FirstChild.FirstChild.InnerText;
                        }
                        else if (curr.Attributes["name"].Value == "size")
                        {
                            // Size is parsed as a 32-bit integer, so a non-numeric value or one
                            // above Int32.MaxValue throws.
                            ligne.size = Convert.ToInt32(curr.FirstChild.FirstChild.InnerText);
                        }
                        else if (curr.Attributes["name"].Value == "submissionTime")
                        {
                            // submissionTime and creationTime both write dateCreation, so
                            // whichever Slot comes later in the node wins; the text must be
                            // exactly 14 digits in yyyyMMddHHmmss form, or ParseExact throws.
                            ligne.dateCreation =DateTime.ParseExact( curr.FirstChild.FirstChild.InnerText, "yyyyMMddHHmmss", null);
                        }
                        else if (curr.Attributes["name"].Value == "creationTime")
                        {
                            ligne.dateCreation = DateTime.ParseExact(curr.FirstChild.FirstChild.InnerText, "yyyyMMddHHmmss", null);
                        }
                        else if (curr.Attributes["name"].Value == "sourcePatientId")
                        {
                            ligne.patient = curr.FirstChild.FirstChild.InnerText;
                        }
                        else if (curr.Attributes["name"].Value == "repositoryUniqueId")
                        {
                            ligne.repositoryId = curr.FirstChild.FirstChild.InnerText;
                        }
                    }
                    else if(curr.LocalName== "Name")
                    {
                        // Name and Description take the value attribute of their first child, so
                        // an element without a child throws.
                        ligne.nomDocument = curr.FirstChild.Attributes["value"].Value;
                    }
                    else if (curr.LocalName == "Description")
                    {
                        ligne.commentaireDocument = curr.FirstChild.Attributes["value"].Value;
                    }
                    else if (curr.LocalName == "VersionInfo")
                    {
                        ligne.version = curr.Attributes["versionName"].Value;
                    }
                    else if (curr.LocalName == "Classification")
                    {
                        // Each Classification is recognised by its codingScheme Slot, but the code
                        // itself comes from the Classification element's own nodeRepresentation
                        // attribute.
                        foreach(XmlNode subCurr in curr.ChildNodes)
                        {
                            if (subCurr.Attributes["name"] != null)
                            {
                                if ( subCurr.Attributes["name"].Value == "authorPerson")
                                {
                                    ligne.auteur = subCurr.FirstChild.FirstChild.InnerText;
                                }
                                else if (subCurr.Attributes["name"].Value == "authorSpecialty")
                                {
                                    ligne.specialiteAuteur = subCurr.FirstChild.FirstChild.InnerText;
                                }
                                else if (subCurr.Attributes["name"].Value == "codingScheme")
                                {
                                    string codingSchemeValue = subCurr.FirstChild.FirstChild.InnerText;
                                    // Either of these two schemes supplies the document type code.
                                    if (codingSchemeValue == "2.16.840.1.113883.6.1" || codingSchemeValue== "1.2.250.1.213.1.1.4.12")
                                    {
                                        ligne.codeTypeDeDocument = curr.Attributes["nodeRepresentation"].Value;
                                    }
                                    else if (codingSchemeValue == "1.2.250.1.213.1.1.4.13" || codingSchemeValue == "2.16.840.1.113883.5.25")
                                    {
                                        // Codes from these two schemes are joined with commas,
                                        // skipping "N": codes N, R and V give "R,V", and a row
                                        // whose only code is N keeps "" and becomes "N" after the
                                        // loop.
                                        if (curr.Attributes["nodeRepresentation"].Value != "N")
                                        {
                                            if(ligne.visibilite.Length>0)
                                            {
                                                ligne.visibilite += ",";
                                            }
                                            ligne.visibilite+= curr.Attributes["nodeRepresentation"].Value;
                                        }
                                    }
                                    else if (codingSchemeValue == "1.2.250.1.213.1.1.4.1")
                                    {
                                        // The class code from this scheme overwrites any kind set
                                        // from the element name.
                                        ligne.classeDeDocument = curr.Attributes["nodeRepresentation"].Value;
                                    }
                                }

                            }
                        }
                    }
                    else if (curr.LocalName == "ExternalIdentifier")
                    {
                        // An ExternalIdentifier is used only when one of its Name LocalizedString
                        // values has "uniqueId" as the second dot-separated part, for example
                        // "XDSDocumentEntry.uniqueId", which splits into two parts with "uniqueId"
                        // second.
                        foreach(XmlNode subCurr in curr.ChildNodes)
                        {
                            if(subCurr.LocalName== "Name")
                            {
                                foreach(XmlNode subCurr2 in subCurr.ChildNodes)
                                {
                                    if(subCurr2.LocalName== "LocalizedString")
                                    {
                                        string[] splitValue = subCurr2.Attributes["value"].Value.Split(new char[] { '.' });

                                        if (splitValue.Length > 1 && splitValue[1] == "uniqueId")
                                        {
                                            // The identifier's value becomes the row oid and its
                                            // registryObject attribute becomes registryObjectUUID.
                                            string oid = curr.Attributes["value"].Value;
                                            ligne.oid = oid;
                                            ligne.registryObjectUUID = curr.Attributes["registryObject"].Value;
                                            // When the unique id equals the one expected from
                                            // ancienneInstanceDocumentId, uuid, lid and status
                                            // come from the registry object node; that node must
                                            // then carry a status attribute, or this branch
                                            // throws.
                                            if (oid == lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId + ".1")
                                            {
                                                ligne.uuid = node.Attributes["id"].Value;
                                                if (node.Attributes["lid"] == null)
                                                    ligne.lid = "";
                                                else
                                                    ligne.lid = node.Attributes["lid"].Value;
                                                ligne.status = node.Attributes["status"].Value;
                                                // The break leaves only the LocalizedString loop;
                                                // the remaining Name children are still visited.
                                                break;
                                            }

                                            // For any other unique id, the identifier element's
                                            // own id, lid, status and value replace what the node
                                            // gave, so these rows carry the ExternalIdentifier's
                                            // id as uuid rather than the object's.
                                            if (curr.Attributes["id"] != null)
                                            {
                                                ligne.uuid = curr.Attributes["id"].Value;
                                            }
                                            if (curr.Attributes["lid"] != null)
                                            {
                                                ligne.lid = curr.Attributes["lid"].Value;
                                            }
                                            if (curr.Attributes["status"] != null)
                                            {
                                                ligne.status = curr.Attributes["status"].Value;
                                            }
                                            if (curr.Attributes["value"] != null)
                                            {
                                                ligne.externalId = curr.Attributes["value"].Value;
                                            }
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    
                    
                }
                // A row with no visibility code other than N, or none at all, is reported as "N".
                if (ligne.visibilite == "")
                    ligne.visibilite = "N";
                retour.Add(ligne);
            }
            return retour;
        }
        /// <summary>
        /// Sends the association query for the entry whose uuid is oidDoc and reads the links. A
        /// replacement association with oidDoc as source gives the previous version, its target;
        /// one with oidDoc elsewhere gives the next version, its source. A HasMember association
        /// gives the parent, its source. When several of one kind match, the last one read wins. On
        /// an error status err is set and an empty tAssociations is returned.
        /// </summary>
        private tAssociations getDocumentAssociations(DMPLibrary.DocumentRegistry_Service2.DMPLibrary.SoapService.DocumentUpdateSoapService service, XmlElement vihfElt,string oidDoc, ref tErreursDMP err)
        {
            if (BaseService.dateVIHF.AddHours(1) < DateTime.UtcNow)
                BaseService.rafraichirVIHF(patientIns);

            DMPLibrary.DocumentRegistry_Service2.AdhocQueryRequest requete = new DMPLibrary.DocumentRegistry_Service2.AdhocQueryRequest();
            requete.ResponseOption = new DMPLibrary.DocumentRegistry_Service2.ResponseOptionType();
            requete.ResponseOption.returnComposedObjects = true;
            requete.AdhocQuery = new AdhocQueryType();

            requete.ResponseOption.returnType = DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.LeafClass;
           
            requete.AdhocQuery.id = "urn:uuid:a7ae438b-4bc2-4642-93e9-be891f7bb155";
            requete.AdhocQuery.Slot = new SlotType1[1];
            // The uuid is sent quoted inside parentheses, so "urn:uuid:x" becomes ('urn:uuid:x').
            requete.AdhocQuery.Slot[0] = createSlot("$uuid", "('" + oidDoc + "')");

            tAssociations retour = new tAssociations();
            DMPLibrary.DocumentRegistry_Service2.AdhocQueryResponse response = service.GetDocumentSet(requete, vihfElt);
            err = traiterErreurs(response);
            if (err.CodeErreur == "DMPOk")
            {


                // Only the children of the first element are read, and only those whose name
                // contains Association are used.
                foreach (XmlNode n1 in response.AllElements[0].ChildNodes)
                {
                    if (n1.Name.Contains("Association"))
                    {
                        
                        // associationType is matched with Contains, so both a bare type and a
                        // fully qualified URN match.
                        if (n1.Attributes["associationType"].Value.Contains("AssociationType:RPLC"))
                        {
                            if(n1.Attributes["sourceObject"].Value==oidDoc)
                            {
                                retour.uuidVersionPrecedente = n1.Attributes["targetObject"].Value;
                            }
                            else
                            {
                                retour.uuidVersionSuivante = n1.Attributes["sourceObject"].Value;
                            }
                        }
                        else if (n1.Attributes["associationType"].Value.Contains("AssociationType:HasMember"))
                        {
                            retour.parent = n1.Attributes["sourceObject"].Value;
                        }
                    }
                }
            }

            return retour;
        }
        /// <summary>
        /// Builds one stored query according to typeRecherche, sends it through GetDocumentSet and,
        /// on DMPOk, parses the response with useAssociations as the single-row flag of
        /// readDocumentInfosFromResponse. Each slot array is sized to exactly the filters present
        /// and then filled in a fixed order. The status returned is the service's, except when no
        /// row results, as explained at the end.
        /// </summary>
        private tErreursDMP getDocumentInfos(DocumentUpdateSoapService service, XmlElement vihfElt, eChangeAttribut changement,  string oidDoc, ref List<tDocumentInfos> documentInfos, List<string> statutDocument, List<string> visibiliteDocument, eTypeRequeteRechercheAttribut typeRecherche= eTypeRequeteRechercheAttribut.GetDocuments, DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType returnType = DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.LeafClass, string typeDocument="", string dateDebut="", string dateFin="",bool afficherMessagesDMP=false)
        {
            if (BaseService.dateVIHF.AddHours(1) < DateTime.UtcNow)
                BaseService.rafraichirVIHF(patientIns);

            DMPLibrary.DocumentRegistry_Service2.AdhocQueryRequest requete = new DMPLibrary.DocumentRegistry_Service2.AdhocQueryRequest();
            requete.ResponseOption = new DMPLibrary.DocumentRegistry_Service2.ResponseOptionType();
            requete.ResponseOption.returnComposedObjects = true;
            requete.AdhocQuery = new AdhocQueryType();
            // Each branch sets this flag; only the association query and the id lookup with a
            // non-LeafClass return type turn it on.
            bool useAssociations = true;
            requete.ResponseOption.returnType = returnType;
            if (typeRecherche == eTypeRequeteRechercheAttribut.GetDocuments)
            {
                useAssociations = false;
                requete.AdhocQuery.id = "urn:uuid:14d4debf-8f97-4251-9a74-a90016b0af0d";
                // The count starts at 1 for the patient id slot and grows by one for each
                // non-empty filter; the tests below must stay in the same order as these, or slots
                // would be written at the wrong index.
                int nbrSlot = 1;
                if(typeDocument.Length>0)
                {
                    nbrSlot++;
                }
                if (statutDocument.Count > 0)
                {
                    nbrSlot ++;
                }
                if (visibiliteDocument.Count > 0)
                {
                    nbrSlot ++;
                }
                if (dateDebut.Length>0)
                {
                    nbrSlot++;
                }
                if (dateFin.Length > 0)
                {
                    nbrSlot++;
                }
                requete.AdhocQuery.Slot = new SlotType1[nbrSlot];
                requete.AdhocQuery.Slot[0] = createSlot("$XDSDocumentEntryPatientId", "'" + getPatientXDSId(false) + "'");
                // From here nbrSlot holds the number of slots still to fill, and each filter
                // writes at Length - nbrSlot and then decrements. Example: type and dateFin
                // present give an array of 3, patient at 0, type at 3 - 2 = 1, dateFin at 3 - 1 =
                // 2.
                nbrSlot--;


                if(typeDocument.Length>0)
                {
                    // Comma-separated codes each get the same scheme suffix: "A,B" gives
                    // ('A^^^2.16.840.1.113883.6.1','B^^^2.16.840.1.113883.6.1').
                    string[] listType = typeDocument.Split(new char[] { ',' });
                    string typeValuesList= "(";
                    for(int i=0; i< listType.Length;i++)
                    {
                        typeValuesList += "'" + listType[i] + "^^^2.16.840.1.113883.6.1'";
                        if(i+1 < listType.Length)
                        {
                            typeValuesList += ",";
                        }
                    }
                    typeValuesList += ")";
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSDocumentEntryTypeCode", typeValuesList);
                    nbrSlot--;
                }
                if (statutDocument.Count > 0)
                {
                    // Statuses are quoted and comma-joined inside parentheses, so x and y give
                    // ('x','y').
                    string statutValues = "(";
                    for (int i = 0; i < statutDocument.Count; i++)
                    {
                        
                        statutValues += "'" + statutDocument[i] + "'";
                        if (i + 1 < statutDocument.Count)
                        {
                            statutValues += ",";
                        }
                    }
                    statutValues += ")";
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSDocumentEntryStatus", statutValues);
                    nbrSlot--;
                }
                if (visibiliteDocument.Count > 0)
                {
                    // Visibility codes are formatted the same way as the statuses and sent as the
                    // confidentiality code filter.
                    string visiValues = "(";
                    for (int i = 0; i < visibiliteDocument.Count; i++)
                    {
                        visiValues += "'" + visibiliteDocument[i] + "'";
                        if (i + 1 < visibiliteDocument.Count)
                        {
                            visiValues += ",";
                        }
                    }
                    visiValues += ")";
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSDocumentEntry.confidentialityCode", visiValues);
                    nbrSlot--;
                }
                if(dateDebut.Length>0)
                {
                    // Dates are passed through as given, without quotes or parentheses.
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSDocumentEntryServiceStartTimeFrom", dateDebut);
                    nbrSlot--;
                }
                if(dateFin.Length >0)
                {
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSDocumentEntryServiceStopTimeTo", dateFin);
                    nbrSlot--;
                }

            }
            else if (typeRecherche == eTypeRequeteRechercheAttribut.FindSubmissionSets)
            {
                useAssociations = false;
                requete.AdhocQuery.id = "urn:uuid:f26abbcb-ac74-4422-8a30-edb644bbc1a9"; 
                // The patient and status slots are always present here, so an empty statutDocument
                // still produces a status slot with the value "()".
                int nbrSlot = 2;
                if (dateDebut.Length>0)
                {
                    nbrSlot++;
                }
                if (dateFin.Length > 0)
                {
                    nbrSlot++;
                }
                requete.AdhocQuery.Slot = new SlotType1[nbrSlot];
                requete.AdhocQuery.Slot[0] = createSlot("$XDSSubmissionSetPatientId", "'" + getPatientXDSId(false) + "'");
                string statutValues="(";
                for(int i=0; i< statutDocument.Count; i++)
                {
                    statutValues += "'" + statutDocument[i] + "'";
                    if(i+1< statutDocument.Count)
                    {
                        statutValues += ",";
                    }
                }
                statutValues += ")";
                requete.AdhocQuery.Slot[1] = createSlot("$XDSSubmissionSetStatus", statutValues);
                // nbrSlot now counts only the optional date slots, which are placed after index 1
                // with the same Length - nbrSlot scheme.
                nbrSlot -= 2;
                if(dateDebut.Length>0)
                {
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSSubmissionSetSubmissionTimeFrom", dateDebut);
                    nbrSlot-=1;
                }
                if(dateFin.Length>0)
                {
                    requete.AdhocQuery.Slot[requete.AdhocQuery.Slot.Length - nbrSlot] = createSlot("$XDSSubmissionSetSubmissionTimeTo", dateFin);
                    nbrSlot-=1;
                }
            }
            else if (typeRecherche == eTypeRequeteRechercheAttribut.GetSubmissionSetAndContents)
            {
                useAssociations = false;
                requete.AdhocQuery.id = "urn:uuid:e8e3cb2c-e39c-46b9-99e4-c12f57260b83";   
                requete.AdhocQuery.Slot = new SlotType1[1];
                // Here the submission set uuid is quoted but not wrapped in parentheses, unlike
                // the other id slots.
                requete.AdhocQuery.Slot[0] = createSlot("$XDSSubmissionSetEntryUUID", "'" + oidDoc + "'");

            }
            else if (typeRecherche == eTypeRequeteRechercheAttribut.GetAssociations)
            {
                // The association query turns on the single-row flag, so a response with one child
                // is read as the expected document.
                useAssociations = true;
                requete.AdhocQuery.id = "urn:uuid:a7ae438b-4bc2-4642-93e9-be891f7bb155";
                requete.AdhocQuery.Slot = new SlotType1[1];
                requete.AdhocQuery.Slot[0] = createSlot("$uuid", "('" + oidDoc + "')");
            }
            else
            {
                // Any other search type looks an entry up by id; LeafClass turns the single-row
                // flag off and ObjectRef turns it on.
                if(requete.ResponseOption.returnType == DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.LeafClass)
                {
                    useAssociations = false;
                }
                else
                {
                    useAssociations = true;
                }
                requete.AdhocQuery.id = "urn:uuid:5c4f972b-d56b-40ac-a5fc-c8ca9b40b9d4";
                requete.AdhocQuery.Slot = new SlotType1[1];
                // An oidDoc starting with urn:uuid is matched as an entry uuid, anything else as a
                // unique id.
                if( oidDoc.StartsWith("urn:uuid"))
                {
                    requete.AdhocQuery.Slot[0] = createSlot("$XDSDocumentEntryEntryUUID", "('" + oidDoc + "')");
                }
                else
                {
                    requete.AdhocQuery.Slot[0] = createSlot("$XDSDocumentEntryUniqueId", "('" + oidDoc + "')");
                }
            }
            DMPLibrary.DocumentRegistry_Service2.AdhocQueryResponse response = service.GetDocumentSet(requete, vihfElt);
            tErreursDMP err = traiterErreurs(response);
            if (err.CodeErreur == "DMPOk")
            {
                documentInfos = readDocumentInfosFromResponse( useAssociations,response, changement);
                
            }
            else
            {
                // On any status other than DMPOk the rows are reset to an empty list, so callers
                // never keep rows from an earlier search.
                documentInfos = new List<tDocumentInfos>();
            }
            // These three codes return at once with the empty list and keep their own message.
            if (err.CodeErreur == "DMPErrorLPS")
            {
                return err;
            }
            if (err.CodeErreur == "DMPAuthorizationNotFound")
            {
                return err;
            }
            if ( err.CodeErreur == "DMP_ERROR")
            {
                return err;
            }


            // Any other status, DMPOk or not, is replaced when no row results. The message lists
            // every slot's name and first value, for example a lone patient slot adds a line
            // "$XDSDocumentEntryPatientId = " followed by the quoted patient id.
            if (documentInfos.Count==0)
            {
                err.CodeErreur = "PasDeDocumentTrouve";
                err.LibelleErreur = "Aucun document n'a été trouvé par la recherche de document avec les attributs suivants : ";
                for(int i=0;i<requete.AdhocQuery.Slot.Length; i++)
                {
                    err.LibelleErreur += "\n" + requete.AdhocQuery.Slot[i].name + " = " + requete.AdhocQuery.Slot[i].ValueList.Value[0];
                }
            }
           
            return err;
        }

        /// <summary>
        /// Prepares the state for work on the document named by ancienneInstanceDocumentId. A bare
        /// id is expanded in place; then, when documentOid is non-empty and has no "..", the
        /// registry row is looked up into infosDocument, otherwise the caller's row is taken. With
        /// an empty id nothing is looked up and DMPOk is returned. Any exception becomes
        /// DMPSystemError carrying the message, the inner message when present, and the stack
        /// trace.
        /// </summary>
        public tErreursDMP initialiserService(tDocumentInfos infosDocLocal)
        {
            try
            {
                initialiserVariablesXDS(useCPS);
                if (ancienneInstanceDocumentId.Length>0)
                {
                    DocumentUpdateSoapService docUpdateSoapService = new DocumentUpdateSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
                    // Only ids without a dot are expanded, and the field itself is overwritten, so
                    // a second call leaves it unchanged; "7" with lps_oid "A" and documentOid "B"
                    // becomes "A.B.7.1".
                    if (!ancienneInstanceDocumentId.Contains("."))
                    {
                        ancienneInstanceDocumentId = lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId + ".1";
                    }
                    string id_doc = ancienneInstanceDocumentId;


                    // A documentOid that is empty or contains ".." skips the lookup and takes the
                    // caller's row.
                    if (documentOid.Length > 0 && !documentOid.Contains(".."))
                    {
                        tErreursDMP err = getDocumentInfos(docUpdateSoapService, vihfElement, eChangeAttribut.Change_Rien, id_doc, ref l_infosDocument, new List<string>(), new List<string>(), eTypeRequeteRechercheAttribut.GetDocuments, DMPLibrary.DocumentRegistry_Service2.ResponseOptionTypeReturnType.ObjectRef,"","","",false);
                        // As in the update path, a missing row is replaced by an empty one with
                        // null hash and zero size before the error is checked.
                        if (l_infosDocument.Count > 0)
                        {
                            infosDocument = l_infosDocument[0];
                        }
                        else
                        {
                            infosDocument = new tDocumentInfos();
                            infosDocument.hash = null;
                            infosDocument.size = 0;
                        }
                        if (err.CodeErreur != "DMPOk")
                        {
                            return err;
                        }
                    }
                    else
                    {
                        infosDocument = infosDocLocal;
                    }
                }
                
                return new tErreursDMP() { CodeErreur = "DMPOk" };
            }
            catch (Exception ex)
            {
                DMPLibrary.tErreursDMP erreur;
                erreur.CodeErreur = "DMPSystemError";
                if (ex.InnerException != null)
                    erreur.LibelleErreur = ex.Message + " : " + ex.InnerException.Message + "\n" + ex.StackTrace;
                else
                    erreur.LibelleErreur = ex.Message + "\n" + ex.StackTrace;
                return erreur;
            }
        }

        /// <summary>
        /// Builds the signed request from the shared authentication's structure id without sending
        /// it; envoyerDocumentVersDmp sends it.
        /// </summary>
        public ProvideAndRegisterDocumentSetRequestType creerRequeteSeule(XmlDocument documentCDA, DateTime dateEnvoi)
        {
            return creerRequete(useCPS,AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure, documentCDA,dateEnvoi);           
        }
        /// <summary>
        /// Posts an already built request with a header made for the
        /// ProvideAndRegisterDocumentSet-b action, using the given VIHF element or else the shared
        /// one. Any exception from building the header, the call or reading the response becomes
        /// DMPSystemError with message, inner message when present, and stack trace.
        /// </summary>
        public tErreursDMP envoyerDocumentVersDmp(ProvideAndRegisterDocumentSetRequestType document, XmlElement vihfElt = null)
        {
            Console.WriteLine("\nDebut de l'alimentation d'un DMP avec un document");
            try
            {
                AlimentationSoapService alimentationSoapService = new AlimentationSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate, AuthentificationUtil.AuthentificationUtil_instance.estMedecin);
                if (vihfElt == null) vihfElt = vihfElement;
                // The header is rebuilt on every send from the current VIHF element, so a refresh
                // done before the call is picked up.
                alimentationSoapService.headerNew = alimentationSoapService.createNewArrayHeader("urn:ihe:iti:2007:ProvideAndRegisterDocumentSet-b", vihfElt);
                RegistryResponseType responseRegistery = alimentationSoapService.ProvideAndRegisterDocumentSetb(document);
                System.Xml.Serialization.XmlSerializer writerResp = new System.Xml.Serialization.XmlSerializer(typeof(RegistryResponseType));
                // When traced, the raw response is written to the working directory before errors
                // are read, overwriting the file on every send. A failure writing it is only
                // logged, since the submission was already sent.
                const string fileName = "responseAlimentation.xml";
                if (SoapServiceBase.traces)
                {
                    try
                    {
                        using (System.IO.StreamWriter fileResp = new System.IO.StreamWriter(fileName))
                        {
                            writerResp.Serialize(fileResp, responseRegistery);
                        }
                    }
                    catch (Exception exFichier)
                    {
                        Console.WriteLine("Ecriture de " + fileName + " impossible : " + exFichier.Message);
                    }
                }
                // Errors are read only after the optional trace file was written, so the file
                // holds the response even when it reports a failure.
                return traiterErreurs(responseRegistery);
            }
            catch ( Exception ex)
            {
                DMPLibrary.tErreursDMP erreur;
                erreur.CodeErreur = "DMPSystemError";
                if (ex.InnerException != null)
                    erreur.LibelleErreur = ex.Message + " : " + ex.InnerException.Message + "\n" + ex.StackTrace;
                else
                    erreur.LibelleErreur = ex.Message + "\n" + ex.StackTrace;
                return erreur;
            }
        }

        /// <summary>
        /// Refreshes a VIHF header older than one hour, then builds and sends in one step; the
        /// refresh comes first so the send reads the current vihfElement.
        /// </summary>
        public tErreursDMP lancerService(XmlDocument documentCDA, DateTime dateEnvoi)
        {
            if (BaseService.dateVIHF.AddHours(1) < DateTime.UtcNow)
                BaseService.rafraichirVIHF(patientIns);

            ProvideAndRegisterDocumentSetRequestType document = creerRequeteSeule(documentCDA,dateEnvoi);
            return envoyerDocumentVersDmp(document);
            
        }

        /// <summary>
        /// Calls to this method are left out of builds where DEBUG is not defined. It takes the
        /// first Signature element found by plain name, or else in the XML-DSig namespace, and
        /// checks the XML-DSig signature, the same-certificate rule, and the qualifying properties
        /// and their target. Any exception, including a failed check or a document with no
        /// Signature element, is caught and ignored.
        /// </summary>
        [System.Diagnostics.Conditional("DEBUG")]
        private static void checkSignature(XmlDocument xmlDocument)
        {
            try
            {
                DMPLibrary.IHEXades.ExtendedSignedXml signedXml = new DMPLibrary.IHEXades.ExtendedSignedXml();
                XmlNodeList nodeList = xmlDocument.GetElementsByTagName("Signature");
                if (nodeList.Count == 0)
                {
                    nodeList = xmlDocument.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#");
                }
                signedXml.LoadXml((XmlElement)nodeList[0]);
                XadesCheckSignatureMasks masks = XadesCheckSignatureMasks.CheckXmldsigSignature;
                masks |= XadesCheckSignatureMasks.CheckSameCertificate;
                masks |= XadesCheckSignatureMasks.CheckQualifyingPropertiesTarget;
                masks |= XadesCheckSignatureMasks.CheckQualifyingProperties;
                signedXml.XadesCheckSignature(masks);
            }              
            catch (Exception)
            {
                return;
            }
            return;
        }

        /// <summary>
        /// Gives the prefix to every node in the XML-DSig namespace and recurses through all
        /// children; nodes in other namespaces keep their prefix, but their children are still
        /// visited.
        /// </summary>
        static void SetPrefix(string prefix, XmlNode node)
        {
            if (node.NamespaceURI == "http://www.w3.org/2000/09/xmldsig#")
                node.Prefix = prefix;
            foreach (XmlNode n in node.ChildNodes)
                SetPrefix(prefix, n);
        }

        /// <summary>
        /// Builds a detached XAdES signature and returns the UTF-8 bytes of an XML declaration
        /// followed by the Signature element. The signed content is a Manifest object with two
        /// references, one to the submission set OID and one to the document OID with its
        /// precomputed hash, plus a SignatureProperties object and XAdES qualifying properties
        /// listing every certificate of the signer's chain. On any exception it logs, shows a
        /// pop-up and returns the bytes of an empty string, that is an empty array.
        /// </summary>
        public static byte[] getXadesSignature(XmlDocument document, string documentOID, string submissionSetOID, string signatureOID, X509Certificate2 signatureCertificate)
        {
            string returnValue = "";
            try
            {
                KeyInfo keyInfo = new KeyInfo();
                keyInfo.AddClause(new KeyInfoX509Data(signatureCertificate));

                // The document digest is taken from getHashFromNode and set directly; references
                // inside a Manifest are not resolved during signing, and only the Manifest element
                // itself is digested, through manifestRef.
                byte[] hash=getHashFromNode(document);

                Reference referenceRef = new Reference();
                referenceRef.DigestMethod = "http://www.w3.org/2000/09/xmldsig#sha1";
                referenceRef.AddTransform(new XmlDsigC14NWithCommentsTransform());
                referenceRef.Uri = "urn:oid:" + documentOID;
                referenceRef.DigestValue = hash;

                Reference submissionRef = new Reference();
                submissionRef.DigestMethod = "http://www.w3.org/2000/09/xmldsig#sha1";
                submissionRef.Uri = "urn:oid:" + submissionSetOID;
                submissionRef.DigestValue = new byte[1] { 0x00 };


                XmlDocument manifest = new XmlDocument();
                // Whitespace is kept so the Manifest text stays the same when it is moved into the
                // signature object and canonicalised.
                manifest.PreserveWhitespace = true;
                XmlElement manifestElt = manifest.CreateElement("ds", "Manifest", "http://www.w3.org/2000/09/xmldsig#");
                manifestElt.SetAttribute("Id", "IHEManifest");
                // The submission set reference comes first, then the document reference; the Id
                // set above is what manifestRef points to with #IHEManifest.
                manifestElt.AppendChild(manifest.ImportNode(submissionRef.GetXml(), true));
                manifestElt.AppendChild(manifest.ImportNode(referenceRef.GetXml(), true));
                manifest.AppendChild(manifestElt);

                DMPLibrary.IHEXades.ExtendedSignedXml signedXml = new DMPLibrary.IHEXades.ExtendedSignedXml();
                // A CPS card's key does not leave the card: the signature value is then the card's
                // (the factory's SHA256-RSA), over the same canonical SignedInfo, in place of the
                // value of a passing key.
                bool parLaCarte = signatureCertificate.PrivateKey == null && CommonServices.factory != null;
                // RSA.Create() supplies a throwaway key so ComputeSignature can run; on the card
                // path its SignatureValue is replaced below.
                signedXml.SigningKey = parLaCarte ? RSA.Create() : signatureCertificate.PrivateKey;
                if (parLaCarte)
                    signedXml.SignedInfo.SignatureMethod = "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256";
                signedXml.KeyInfo = keyInfo;
                // SignedInfo is canonicalised with comments; the card path uses the same
                // transform, so the card signs the same bytes that the signature describes.
                signedXml.SignedInfo.CanonicalizationMethod = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315#WithComments";
                // This Id is the target of both the purposeOfSignature property and the XAdES
                // qualifying properties below.
                signedXml.Signature.Id = signatureOID;

                // The prefix is set after the references were imported into the Manifest, so those
                // imported Reference elements get the ds prefix too.
                SetPrefix("ds", manifest);

                DataObject manifestData = new DataObject();
                manifestData.Data = manifest.ChildNodes;
                signedXml.AddObject(manifestData);

                Reference manifestRef = new Reference();
                manifestRef.DigestMethod = "http://www.w3.org/2000/09/xmldsig#sha1";
                manifestRef.Type = "http://www.w3.org/2000/09/xmldsig#Manifest";
                // #IHEManifest resolves to the Manifest inside the object added above, so that
                // object must be added before ComputeSignature.
                manifestRef.Uri = "#IHEManifest";
                manifestRef.AddTransform(new XmlDsigC14NWithCommentsTransform());
                signedXml.AddReference(manifestRef);

                XmlDocument propertyDoc = new XmlDocument();
                XmlElement sigProp = propertyDoc.CreateElement("ds", "SignatureProperties", "http://www.w3.org/2000/09/xmldsig#");
                XmlElement signatureProp1 = propertyDoc.CreateElement("ds", "SignatureProperty", "http://www.w3.org/2000/09/xmldsig#");
                signatureProp1.SetAttribute("Id", "purposeOfSignature");
                signatureProp1.SetAttribute("Target", "#" + signatureOID);
                XmlText tt = propertyDoc.CreateTextNode("1.2.840.10065.1.12.1.14");
                signatureProp1.AppendChild(tt);
                sigProp.AppendChild(signatureProp1);
                propertyDoc.AppendChild(sigProp);

                DataObject propertyData = new DataObject();
                propertyData.Data = propertyDoc.ChildNodes;
                signedXml.AddObject(propertyData);

                Microsoft.Xades.XadesObject xadesObject = new Microsoft.Xades.XadesObject();
                // The target matches the Signature Id set above, with a leading "#".
                xadesObject.QualifyingProperties.Target = "#" + signatureOID;

                // The chain is built only to list its certificates. RevocationMode NoCheck means
                // no revocation lookups are made, and the result of Build is not checked, so
                // whatever elements were found are listed.
                X509Chain chain = new X509Chain();
                chain.ChainPolicy.RevocationFlag = X509RevocationFlag.EntireChain;
                chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
                chain.ChainPolicy.UrlRetrievalTimeout = new TimeSpan(0, 0, 30);
                chain.ChainPolicy.VerificationFlags = X509VerificationFlags.NoFlag;
                chain.Build(signatureCertificate);

                X509ChainElementEnumerator enumerator = chain.ChainElements.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    X509ChainElement current = enumerator.Current;
                    Cert certElement = new Cert();
                    // Each chain element's issuer name is taken with ", " collapsed to ",", so
                    // "CN=X, O=Y" becomes "CN=X,O=Y".
                    string subjectName = current.Certificate.IssuerName.Name.Replace(", ", ",");
                    certElement.IssuerSerial.X509IssuerName = subjectName;
                    // GetSerialNumber returns the serial least significant byte first; the array
                    // is reversed before it is turned into a base-10 string.
                    Byte[] rawserialnumber = current.Certificate.GetSerialNumber();
                    Array.Reverse(rawserialnumber);
                    certElement.IssuerSerial.X509SerialNumber = new ScottGarland.BigInteger(rawserialnumber).ToString(10);
                    certElement.CertDigest.DigestMethod.Algorithm = "http://www.w3.org/2000/09/xmldsig#sha1";
                    // GetCertHash returns the certificate's SHA-1 hash, which matches the digest
                    // method declared on the line above.
                    certElement.CertDigest.DigestValue = current.Certificate.GetCertHash();
                    xadesObject.QualifyingProperties.SignedProperties.SignedSignatureProperties.SigningCertificate.CertCollection.Add(certElement);

                }

                // The signing time uses local time, unlike the UTC dateEnvoi used by the send
                // paths.
                xadesObject.QualifyingProperties.SignedProperties.SignedSignatureProperties.SigningTime = DateTime.Now;
                xadesObject.QualifyingProperties.SignedProperties.SignedSignatureProperties.SignaturePolicyIdentifier.SignaturePolicyImplied = true;

                signedXml.AddXadesObject(xadesObject);

                // ComputeSignature fills the reference digests and the SignedInfo that the card
                // path reuses below.
                signedXml.ComputeSignature(); 
                XmlElement signature = signedXml.GetXml();
                if (parLaCarte)
                {
                    // The card path copies SignedInfo into its own document with whitespace kept,
                    // canonicalises it with comments and passes the UTF-8 text to
                    // factory.signData, whose result replaces the SignatureValue text. SignedInfo
                    // itself is not changed, so the digests already computed stay valid.
                    XmlDocument signedInfo = new XmlDocument();
                    signedInfo.PreserveWhitespace = true;
                    signedInfo.AppendChild(signedInfo.ImportNode(signedXml.SignedInfo.GetXml(), true));
                    XmlDsigC14NWithCommentsTransform c14n = new XmlDsigC14NWithCommentsTransform();
                    c14n.LoadInput(signedInfo);
                    string canonique = new StreamReader((Stream)c14n.GetOutput(typeof(Stream)), Encoding.UTF8).ReadToEnd();
                    signature.GetElementsByTagName("SignatureValue", SignedXml.XmlDsigNamespaceUrl)[0].InnerText = CommonServices.factory.signData(canonique);
                }
                // The declaration carries version 1.0 and UTF-8 encoding with no standalone
                // attribute and is followed directly by the Signature element.
                returnValue = new XmlDocument().CreateXmlDeclaration("1.0", "UTF-8", null).OuterXml+signature.OuterXml;
            }
            catch (Exception e)
            {
                // Failures are both printed and shown as an error pop-up with the stack trace; the
                // caller only sees the empty result.
                Console.WriteLine("Exception dans la generation de la signature :" +e.Message);
                structures_publiques_generales.MELDEREN_librairie.AfficherPopUp(e.Message+"\n"+e.StackTrace, PopupErreurType.Erreur, "");
            }
            // returnValue is still empty after a failure, so the result is then an empty byte
            // array, not null.
            return Encoding.UTF8.GetBytes(returnValue);
        }
    }

}
