Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Teleservices
Imports Xunit

' The MSSanté health directory of stubs/Annuaire (Debian's slapd and its practitioners), started from
' a folder of the test's own on a free port of this machine, which the MSSanté configuration names
' ([MsSante] annuaireLDAP), as the program's host gives it to 002 (getConfigIniMsSante).
Public Class AnnuaireTests
    Implements IDisposable

    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "transcam-annuaire-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly slapd As Process

    Public Sub New()
        Dim racine = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(racine, "TransCAM.sln"))
            racine = Path.GetDirectoryName(racine.TrimEnd("/"c))
        End While
        Directory.CreateDirectory(Path.Combine(dossier, "donnees"))
        For Each fichier In {"slapd.conf", "annuaire.ldif"}
            File.Copy(Path.Combine(racine, "stubs/Annuaire", fichier), Path.Combine(dossier, fichier))
        Next
        Using chargement = Process.Start(New ProcessStartInfo("/usr/sbin/slapadd", "-f slapd.conf -l annuaire.ldif") With {.WorkingDirectory = dossier, .UseShellExecute = False})
            chargement.WaitForExit()
        End Using
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim port = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        slapd = Process.Start(New ProcessStartInfo("/usr/sbin/slapd", "-f slapd.conf -h ldap://127.0.0.1:" & port & "/ -d 0") With {.WorkingDirectory = dossier, .UseShellExecute = False})
        For essai = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        File.WriteAllLines(Path.Combine(dossier, "tcsoin.ini"), {"[MsSante]", "annuaireLDAP=127.0.0.1:" & port})
        structures_publiques_generalesVB.teleservices_dossier_patient = CType(New Hote(Path.Combine(dossier, "tcsoin.ini")).GetTransparentProxy(), Teleservices_interface_dossier_patient)
        ' The value sets (tables/) that the search screen reads, as the program's folder holds them.
        CommonServices.cheminInstanceApplication = Path.Combine(racine, "004_TransCAM/src/setup")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        slapd.Kill()
        slapd.WaitForExit()
        structures_publiques_generalesVB.teleservices_dossier_patient = Nothing
        Directory.Delete(dossier, True)
    End Sub

    ' The directory search (rechercheAnnuaire, which destinataireMsSante opens): a name's first
    ' letters given as it opens, then an RPPS, then a name that no one has; and the mail that
    ' destinataireMsSante looks up by the RPPS of the practitioner chosen.
    <Fact>
    Public Sub TheDirectoryFindsPractitionersByNameAndRppsAndGivesTheirMail()
        Using recherche As New rechercheAnnuaire With {.nomMedecin = "MAR"}
            recherche.Show()
            Dim trouves = Function() recherche.ListView1.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(3).Text).OrderBy(Function(t) t).ToArray()
            Assert.Equal({"MARCHAND 10004567890", "MARTIN 10003456789"}, trouves())
            recherche.tbNom.Text = ""
            recherche.tbRpps.Text = "10005678901"
            recherche.Button1.PerformClick()
            Assert.Equal({"BERNARD 10005678901"}, trouves())
            recherche.tbRpps.Text = ""
            recherche.tbNom.Text = "DURAND"
            recherche.Button1.PerformClick()
            Assert.Empty(trouves())
        End Using
        Assert.Equal({"anne.bernard@medecin.mssante.fr"}, accesMSSante.rechercherMailsMedecinParId("10005678901").Select(Function(p) p.mailMsSante))
    End Sub

    ' The program's host, of which the search asks only the MSSanté configuration's file.
    Private Class Hote
        Inherits RealProxy

        Private ReadOnly ini As String

        Public Sub New(ini As String)
            MyBase.New(GetType(Teleservices_interface_dossier_patient))
            Me.ini = ini
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim appel = CType(msg, IMethodCallMessage)
            Return New ReturnMessage(If(appel.MethodName = "getConfigIniMsSante", ini, Nothing), Nothing, 0, appel.LogicalCallContext, appel)
        End Function
    End Class
End Class
