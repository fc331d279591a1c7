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
}
