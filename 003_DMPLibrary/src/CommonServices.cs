using System.Data.Common;
using System.Dynamic;

using System.Net.Http;

using System.Net.Http.Headers;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using static Structures_publiques_services;

/// <summary>
/// Process-wide state shared by every service call. Each field starts empty or null, so readers
/// must handle the unset case.
/// </summary>
[StandardModule]
public static class CommonServices
{
    /// <summary>
    /// Stays null until something assigns it, so code reading it must check for null.
    /// </summary>
    public static string cheminInstanceApplication = null;

    public static string oAuthHeader = "";
    public static X509Certificate2 certificatACElementaire = null;
    public static X509Certificate2 certificatACElementaireOrganisation = null;

    /// <summary>The TLSi assertion factory (CPS and Vitale cards), made by the host at start.</summary>
    public static TLSi_AssertionLibrary.AssertionFactory factory = null;
    /// <summary>The thread loading the CPS certificates, while it runs.</summary>
    public static System.Threading.Thread chargementCertificatsThread = null;

    /// <summary>Appends a dated line to the services' log (DMP.log in the instance folder).</summary>
    public static void Log(string message)
    {
        try
        {
            System.IO.File.AppendAllText(cheminInstanceApplication + "/DMP.log", System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " : " + message + System.Environment.NewLine);
        }
        catch (System.Exception)
        {
        }
    }
}
