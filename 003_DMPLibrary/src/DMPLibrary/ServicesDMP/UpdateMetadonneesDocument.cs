/*
 * Declares a subclass of XDSDocumentBaseService that adds no members of its own.
 */
using DMPLibrary.Tools;
using System.Net.Http;
using System.Xml.Schema;

namespace DMPLibrary.ServicesDMP
{
    public class UpdateMetadonneesDocument : XDSDocumentBaseService
    {
        

    }
}
