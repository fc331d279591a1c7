using System;
using System.Xml;

namespace DMPLibrary
{
    /// <summary>The error of a DMP call: its code and label; both empty when the call went well.</summary>
    public struct tErreursDMP
    {
        public string CodeErreur;
        public string LibelleErreur;
    }

    /// <summary>The metadata of a document (or lot, or association) of the DMP registry.</summary>
    public class tDocumentInfos
    {
        public string uuid = "";
        public string lid = "";
        public string oid = "";
        public string registryObjectUUID = "";
        public string externalId = "";
        public string status = "";
        public string visibilite = "";
        public string classeDeDocument = "";
        public string codeTypeDeDocument = "";
        public string nomDocument = "";
        public string commentaireDocument = "";
        public string auteur = "";
        public string specialiteAuteur = "";
        public string patient = "";
        public string repositoryId = "";
        public string URI = "";
        public string hash;
        public int size;
        public string version = "";
        public DateTime dateCreation;
        public XmlNode nodeDocument;
    }

    /// <summary>The state of a patient's record.</summary>
    public enum tStatutDMP { NON_EXISTE, ACTIF, SUPPRIME }

    /// <summary>The professional's authorization on a patient's record.</summary>
    public enum tStatutAutorisation { NON_EXISTE, VALIDE, INTERDIT, EXPIRE }

    /// <summary>When and why a patient's record was closed.</summary>
    public class tFermeture
    {
        public string dateFermeture;
        public string raisonFermeture;
        public string detailRaisonFermeture;
    }

    /// <summary>What the record status query tells of a patient's record.</summary>
    public class tInfosDMP
    {
        public tErreursDMP erreur;
        public tStatutDMP statutDMP;
        public tStatutAutorisation statutAutorisation;
        public bool autorisationMedecinTraitant;
        public tFermeture infosFermeture;
    }

    /// <summary>The registry links of a document: its previous and next versions and its lot.</summary>
    public class tAssociations
    {
        public string uuidVersionPrecedente = "";
        public string uuidVersionSuivante = "";
        public string parent = "";
    }

    /// <summary>The registry stored query a document search runs.</summary>
    public enum eTypeRequeteRechercheAttribut { GetDocuments, FindSubmissionSets, GetSubmissionSetAndContents, GetAssociations, GetDocumentsById }
}
