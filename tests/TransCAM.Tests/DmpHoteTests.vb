Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports Xunit

' The program as the teleservices' host (Interface_pour_library_transCAM_entree): its patient file is the
' patients' base, and it sends a document to a patient's DMP (here the stand-in of stubs/ServeurDMP)
' through 003's services, signed in with the test CPS card (PIN 1234).
<Collection("bibliotheque")>
Public Class DmpHoteTests
    Private Const Ins As String = "185037512345641"

    <Fact>
    Public Sub TheHostSendsTheDocumentOfAPatientOfItsBaseToTheDmp()
        ' The identities come with their dates day first, as on a French system.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Using base As New BaseDeTest()
            Dim racine = base.Dossier
            Dim checkout = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(checkout, "TransCAM.sln"))
                checkout = Path.GetDirectoryName(checkout.TrimEnd("/"c))
            End While
            TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
            Dim hote As New TransCAM.Interface_pour_library_transCAM_entree()

            ' The patient file: a patient created is found by identity, and read by identifier.
            Dim ident As Integer = hote.CreerPatient("MARTIN", "PAUL", New Date(1985, 3, 17), "", 1, Now, Now, Ins)
            Assert.Equal(ident, hote.getNumPatient("MARTIN", "", "PAUL", "17/03/1985", ""))
            Assert.Equal(-1, hote.getNumPatient("DURAND", "", "MARIE", "17/03/1985", ""))
            Assert.Equal("H", hote.getRecordsetPatient(ident).Fields("sEXE").Value)

            ' The DMP: the stand-in, the value sets the program ships, the card read as the host reads it.
            Directory.CreateDirectory(Path.Combine(racine, "tables"))
            For Each table In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tables"))
                File.Copy(table, Path.Combine(racine, "tables", Path.GetFileName(table)))
            Next
            CommonServices.cheminInstanceApplication = racine
            Dim dossierCourant = Directory.GetCurrentDirectory()
            Directory.SetCurrentDirectory(racine)
            Dim empreinte = New X509Certificate2(Path.Combine(checkout, "stubs/ServeurDMP/serveur.pem")).GetCertHashString()
            ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) c.GetCertHashString() = empreinte
            Dim serveur As New ServeurDMP.Serveur(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "serveur.pfx"), "serveurdmp", Path.Combine(checkout, "stubs/native/cartes"), Path.Combine(racine, "dmp"))
            DMPLibrary.SoapService.SoapServiceBase.DMP_Domain = "https://127.0.0.1:" & serveur.Demarrer(0) & "/si-dmp-server/v2/services"
            CommonServices.factory = New TLSi_AssertionLibrary.AssertionFactory()
            CommonServices.factory.initialize_cps_signature("CPS", "Log_SV", 0, 0, "1234")
            Assert.True(hote.LireCPS_DossierPatient(""))
            ' The practitioner is authorised on the record beforehand (else the host asks the care
            ' sheet whether it is the treating doctor).
            DMPLibrary.ServicesDMP.BaseService.rafraichirVIHF(Ins)
            Assert.True(New DMPLibrary.ServicesDMP.SetAuthorization With {.patientIns = Ins}.launchExample(True, DMPLibrary.HabilitationService.actionType.AJOUT, False, False))

            Dim fichier = Path.Combine(racine, "cr.pdf")
            File.WriteAllText(fichier, "%PDF-1.4 compte rendu")
            hote.Envoyer_FichierCDA_DMP(fichier, "Compte rendu", Teleservices.typeDocumentDMP.Courrier, 7, New DMPLibrary.VIHF.Role("11488-4", "2.16.840.1.113883.6.1", "Compte rendu de consultation"), CStr(ident))

            Dim err As DMPLibrary.tErreursDMP
            Dim documents = New DMPLibrary.ServicesDMP.Alimentation With {.patientIns = Ins}.getDocumentsPatient(err, "11488-4", New List(Of String), New List(Of String), DMPLibrary.eTypeRequeteRechercheAttribut.GetDocuments)
            Assert.Equal("DMPOk", err.CodeErreur)
            Assert.Contains(documents, Function(d) d.oid.EndsWith(".2.7.1") AndAlso d.nomDocument = "Compte rendu")
            serveur.Arreter()
            ' The folder goes with the base: the tests after this one work in the folder they started in.
            Directory.SetCurrentDirectory(dossierCourant)
        End Using
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    ' The host of the teleservices' DMP and INS accesses keeps a patient's INS as the INSi lookup
    ' stores it (StatutIns of the patients' base, which the start hands it), and reads it back.
    <Fact>
    Public Sub TheHostKeepsThePatientsInsStatus()
        Using base As New BaseDeTest()
            Dim hote As New TransCAM.Interface_pour_library_transCAM_entree()
            Teleservices.structures_publiques_dmp.dbaseDMP = TransCAM_Library.accesbd32.bdd
            TransCAM_Library.structures_publiques_librairie.interface_librairie = hote
            Teleservices.structures_publiques_generalesVB.teleservices_librairie = New TransCAM_Library.Interface_teleservices_entree()
            Dim reponse As New Structures_publiques_services.INS With {.num_identifiant = "1850375123456", .cle = "41", .OID = "1.2.250.1.213.1.4.8"}
            Teleservices.INSservice.ins_assure = New Structures_publiques_services.INDIVIDU_INS With {.nom_naissance = "MARTIN", .prenoms = "PAUL ANDRE", .sexe = "M", .ins_histo = New List(Of Structures_publiques_services.INS) From {reponse}}
            ' An error is shown in a message box: closed, as a user would.
            Dim fermer As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler fermer.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList().ForEach(Sub(f) f.Close())
            fermer.Start()
            Try
                hote.enregistrePatientINS("7", True)
                Assert.Equal(Ins, hote.getIndividusINS("7").NirIndividu)
                Assert.Equal(Structures_publiques_services.statutIdentite.Recuperee, hote.getStatutIdentite("7").Item1)
            Finally
                fermer.Dispose()
                Teleservices.structures_publiques_dmp.dbaseDMP = Nothing
                TransCAM_Library.structures_publiques_librairie.interface_librairie = Nothing
            End Try
        End Using
    End Sub

    ' The teleservices' dashboard, opened on the patients' base that the start hands the teleservices (the
    ' shipped schema's): its first query reads the MSSanté messages and the DMP documents of the day, none.
    <Fact>
    Public Sub TheDashboardOpensOnThePatientsBase()
        Using base As New BaseDeTest()
            Teleservices.structures_publiques_dmp.dbaseDMP = TransCAM_Library.accesbd32.bdd
            Teleservices.structures_publiques_generalesVB.teleservices_librairie = New TransCAM_Library.Interface_teleservices_entree()
            Teleservices.structures_publiques_generalesVB.teleservices_dossier_patient = New TransCAM.Interface_pour_library_transCAM_entree()
            Using tableau As New Teleservices.TableauDeBord()
                tableau.Show()
                Dim compte = tableau.Controls.Find("TextBox1", True).Single()
                Dim fin = Now.AddSeconds(10)
                While Now < fin AndAlso compte.Text.EndsWith(": ")
                    Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(50)
                End While
                Assert.Equal("Nombre d'éléments affichés : 0", compte.Text)
            End Using
            Teleservices.structures_publiques_dmp.dbaseDMP = Nothing
        End Using
    End Sub
End Class
