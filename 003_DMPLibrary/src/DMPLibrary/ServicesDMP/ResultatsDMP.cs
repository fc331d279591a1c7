using System;
using System.Xml;

namespace DMPLibrary.ServicesDMP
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
}
