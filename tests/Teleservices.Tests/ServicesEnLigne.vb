Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Teleservices

' What a test of the online services starts from, as the program gives it to 002: the insurer's services
' stand-in (stubs/ServicesAssurance) on a free port of this machine, named by the ini's [Teleservices]
' section; the teleservices initialised with a host that notes each popup; the CPS card of
' stubs/native/cartes read with its PIN; the Vitale card of its beneficiary (vitale.txt) chosen.
Public Class ServicesEnLigne
    Implements IDisposable

    Public ReadOnly Racine As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "transcam-services-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Hote As New HoteTeleservices
    ' The program's base (setup/sesam32.sql), which the host gives the teleservices (getSesam32).
    Public ReadOnly Base As DAO.Database
    Private ReadOnly serveur As HttpListener

    Public Sub New()
        ' The program reads its dates day first, as on a French system (LANG=fr_FR.UTF-8).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        While Not File.Exists(Path.Combine(Racine, "TransCAM.sln"))
            Racine = Path.GetDirectoryName(Racine.TrimEnd("/"c))
        End While
        Directory.CreateDirectory(Path.Combine(Dossier, "TLSI"))
        ' The program's folder (here the test host's), where the services write their answers (TLSI).
        Directory.CreateDirectory(Path.Combine(Windows.Forms.Application.StartupPath, "TLSI"))
        Using creation = Process.Start(New ProcessStartInfo("sh", Path.Combine(Racine, "004_TransCAM/src/setup/makedb.sh") & " " & Dossier) With {.UseShellExecute = False})
            creation.WaitForExit()
        End Using
        Base = New DAO.DBEngineClass().OpenDatabase(Path.Combine(Dossier, "sesam32.mdb"))
        Hote.Base = Base
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim adresse = "http://127.0.0.1:" & CType(libre.LocalEndpoint, IPEndPoint).Port & "/"
        libre.Stop()
        serveur = ServicesAssurance.Serveur.Demarrer(adresse, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "donnees.xml"))
        File.WriteAllLines(Path.Combine(Dossier, "tcsoin.ini"), {"[Teleservices]", "lps=" & adresse & "lps",
                           "apcvauth=" & adresse & "wssoap/apcv/auth/1/0", "apcvsign=" & adresse & "wssoap/apcv/sign/1/0"})
        structures_publiques_generales.tcecini = Path.Combine(Dossier, "tcsoin.ini")
        CommonServices.cheminInstanceApplication = Dossier
        interface_entree_TLSI.initialiser_librairie(CType(Hote.GetTransparentProxy(), Teleservices_interface))

        ' The CPS card (cps.txt) as the library's read of it leaves its blocks, then its signature
        ' session opened with its PIN, as the library does once the card is read (accesAdr.lireCartePS).
        ServiceCommon.G_resCPS = "CPS"
        ServiceCommon.G_resVitale = "Log_SV"
        structures_publiques_cps.bloc1cps.Fields = {"0", "8", "99900012345", "6", "22", "DUPONT", "JEANNE"}
        structures_publiques_cps.situec = 1
        structures_publiques_cps.situcps(1).Fields = Enumerable.Repeat("", 21).ToArray()
        structures_publiques_cps.situcps(1).Fields(structures_publiques_cps.CPS_IDENT_FACTURATION) = "991234567"
        structures_publiques_cps.situcps(1).Fields(structures_publiques_cps.CPS_CLE_IDENT_FACTURATION) = "8"
        structures_publiques_cps.situcps(1).Fields(structures_publiques_cps.CPS_CODE_SPECIALITE) = "01"
        ServiceCommon.lireCartePS_Internal("CPS", "Log_SV", "1234")
        If ServiceCommon.getCPS_Status() <> TLSi_AssertionLibrary.AssertionFactory.CPS_Status.CPS_ACTIVE Then Throw New InvalidOperationException("carte CPS illisible")

        ' The Vitale card (vitale.txt) as the library's read of it leaves it, its beneficiary chosen.
        structures_publiques_cartevitale.chargerconstcommelirevitale()
        structures_publiques_cartevitale.chargerconstcommedroitsvitaleunquarante()
        structures_publiques_cartevitale.VITALE.Initialize()
        structures_publiques_cartevitale.VITALE.assure.Fields = New String(14) {}
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_NUMERO_SERIE) = "0123456789"
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_NUMERO_IMMAT) = "1850375123456"
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CLE_MATRICULE) = "41"
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME) = "01"
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE) = "751"
        structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE) = "0001"
        structures_publiques_cartevitale.VITALE.benef(1).Fields = New String(17) {}
        structures_publiques_cartevitale.VITALE.benef(1).FieldsCount = 18
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_NOM_PATRO) = "MARTIN"
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_PRENOM) = "PAUL"
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE) = "198503170000"
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_RANG_GEMELLAIRE) = "1"
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_NIR_CERTIFIE) = "1850375123456"
        structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_CLE_NIR_CERTIFIE) = "41"
        structures_publiques_cartevitale.benec = 1
        structures_publiques_cartevitale.vitale_presente = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        serveur.Stop()
        Base.Close()
        Directory.Delete(Dossier, True)
    End Sub
End Class

' The program's side of the teleservices (Teleservices_interface): each call is noted with its
' arguments, and answers its type's default (the program's base for getSesam32, the test's patient for
' getInfosPatientCourant).
Public Class HoteTeleservices
    Inherits RealProxy

    Public ReadOnly Appels As New List(Of String)
    Public Base As DAO.Database
    ' The current patient (getInfosPatientCourant): none unless a test gives one.
    Public Patient As structures_publiques_cartevitale.donnpatass

    Public Sub New()
        MyBase.New(GetType(Teleservices_interface))
    End Sub

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim appel = CType(msg, IMethodCallMessage)
        Appels.Add(appel.MethodName & " " & String.Join(" | ", appel.Args.Select(Function(a) Convert.ToString(a))))
        Dim retour = CType(appel.MethodBase, Reflection.MethodInfo).ReturnType
        If appel.MethodName = "getSesam32" Then Return New ReturnMessage(Base, Nothing, 0, appel.LogicalCallContext, appel)
        If appel.MethodName = "getInfosPatientCourant" Then Return New ReturnMessage(Patient, Nothing, 0, appel.LogicalCallContext, appel)
        Return New ReturnMessage(If(retour.IsValueType AndAlso retour IsNot GetType(Void), Activator.CreateInstance(retour), Nothing),
                                 Nothing, 0, appel.LogicalCallContext, appel)
    End Function
End Class
