Imports Teleservices
Imports Xunit

' Each online service through 002's own code, as the program reaches it, against the insurer's
' services stand-in (stubs/ServicesAssurance), signed in with the test CPS card.
<Collection("carte CPS")>
Public Class ServicesEnLigneTests
    Implements IDisposable

    Private ReadOnly services As New ServicesEnLigne

    Public Sub Dispose() Implements IDisposable.Dispose
        services.Dispose()
    End Sub

    ' Gestion > Historique des remboursements: the form asks the last twelve months of the card's
    ' beneficiary as it opens, and lists the care that the service reimbursed in them.
    <Fact>
    Public Sub TheHistoryListsTheBeneficiarysReimbursements()
        Using historique As New HRForm
            historique.Show()
            Dim lignes = historique.List_Histo.Items.Cast(Of String)().ToList()
            Assert.True(lignes.Count = 5, String.Join(vbLf, lignes.Concat(services.Hote.Appels)))
            Assert.Contains("PRE " & Date.Today.AddDays(-20).ToString("dd/MM/yyyy") & " G  CONSULTATION", lignes)
            Assert.Contains("PRE " & Date.Today.AddDays(-20).ToString("dd/MM/yyyy") & " DCI  PARACETAMOL", lignes)
        End Using
    End Sub

    ' The same for the card's daughter, whose history the service holds only in part, from a start date
    ' on (its completeness has a start and no end): the care comes back and is listed.
    <Fact>
    Public Sub AHistoryHeldFromADateOnIsListed()
        Dim enfant = structures_publiques_cartevitale.VITALE.benef(1).Fields.Clone()
        enfant(structures_publiques_cartevitale.VITALE_PRENOM) = "CLAIRE"
        enfant(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE) = "201209040000"
        enfant(structures_publiques_cartevitale.VITALE_NIR_CERTIFIE) = ""
        structures_publiques_cartevitale.VITALE.benef(2).Fields = enfant
        structures_publiques_cartevitale.benec = 2
        Using historique As New HRForm
            historique.Show()
            Assert.True(historique.List_Histo.Items.Count = 1, String.Join(vbLf, services.Hote.Appels))
            Assert.Equal(Date.Today, historique.DateFin.Value.Date)
        End Using
    End Sub

    ' Fonction > Lire QR Vitale: the QR code of the beneficiary's Vitale card application opens a
    ' context whose profile stands as the card read; Récupérer Contexte APCV gives that context back,
    ' and the care sheet's invoice is signed in it.
    <Fact>
    Public Sub TheApCVQrCodeOpensAContextThatIsGivenBackAndSigns()
        accesAPCV.appelAUTH_APCV("PB83N8QZ4KM7XW1T")
        Dim contexte = ApcvService.lastContextAPCV
        Assert.True(contexte IsNot Nothing, String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("MARTIN", structures_publiques_cartevitale.VITALE.benef(1).Fields(structures_publiques_cartevitale.VITALE_NOM_PATRO))
        Assert.Equal(2, Vitale_declaration.indbvit)

        ApcvService.lastContextAPCV = Nothing
        accesAPCV.appelAUTH_APCV("", Nothing, Nothing, False, True)
        Assert.Equal(contexte.Identifiant, ApcvService.lastContextAPCV.Identifiant)

        Dim signature = accesAPCV.appel_signatureAPCV(Date.Today, 30D, 30D, 1, "", {1, 2, 3}, Nothing, New List(Of Tuple(Of String, Double, Date)) From {Tuple.Create("G", 30.0, Date.Today)})
        Assert.NotEmpty(signature.SignatureFSE)
    End Sub

    ' Fonction > Lire QR Vitale again, for another patient, with a QR code that the reader typed on an
    ' AZERTY keyboard ("?DE" and the top row): the code is sent back in QWERTY keys to its last one, and
    ' once the service refuses it no session is left, the previous one having been destroyed.
    <Fact>
    Public Sub AnotherQrCodeIsSentInFullAndItsRefusalLeavesNoSession()
        accesAPCV.appelAUTH_APCV("PB83N8QZ4KM7XW1T")
        Assert.True(ApcvService.lastContextAPCV IsNot Nothing, String.Join(vbLf, services.Hote.Appels))

        accesAPCV.appelAUTH_APCV("?DE&é""'()")
        Dim demande = IO.File.ReadAllText(IO.Path.Combine(services.Dossier, "TLSI", "testAPCV_AUTH.xml"))
        Assert.Contains(">MDE12345-<", demande)
        Assert.True(ApcvService.lastContextAPCV Is Nothing, String.Join(vbLf, services.Hote.Appels))
    End Sub

    ' The patient screen's Nouveau (FrmNouveauPatientAdr): the rights of the insured typed in, asked of
    ' ADRi, come back in ADR_infos, which the screen shows.
    <Fact>
    Public Sub TheRightsOfTheTypedInsuredComeBack()
        Dim appel As New Structures_publiques_services.AppelTeleserviceStructure With {
            .nirAssure = "1850375123456", .cle_nir_assure = "41", .dateNaissance = "198503170000", .rang = "1", .regime = "01",
            .dateReference = Date.Today, .useVitale = False, .synchrone = True}
        accesAdr.AppelerAdr(appel)
        Assert.True(Structures_publiques_services.statutAdr = Structures_publiques_services.statutAdrType.Succès, Structures_publiques_services.texteErreurADR)
        Assert.Equal("MARTIN", structures_publiques_cartevitale.ADR_infos.nomFamille)
        Assert.Equal("751", structures_publiques_cartevitale.ADR_infos.caisse)
        Assert.True(structures_publiques_cartevitale.ADR_infos.DroitsAMO)
    End Sub

    ' INSi with the Vitale card (accesINS.appelINS_preparation): the identity of the card's
    ' beneficiary comes back with its INS and reference traits.
    <Fact>
    Public Sub TheInsLookupReturnsTheIdentity()
        INSservice.verificationSeulementSansInterface = True
        accesINS.appelINS_preparation(New accesINS.appelINS_preparation_params With {.nomNaissance = "MARTIN", .prenom = "PAUL", .dateNaissance = "1985-03-17", .sexe = "M"})
        Assert.True(INSservice.ins_assure IsNot Nothing AndAlso INSservice.ins_assure.code = "00", String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("1850375123456", INSservice.ins_assure.ins_histo(0).num_identifiant)
        Assert.Equal("PAUL ANDRE", INSservice.ins_assure.prenoms)
    End Sub

    ' INSi by the traits given, without a card (accesINS.appelINS_preparation's other branch): one
    ' search by the first name given.
    <Fact>
    Public Sub TheInsLookupByTraitsReturnsTheIdentity()
        INSservice.verificationSeulementSansInterface = True
        INSservice.ins_assure = New Structures_publiques_services.INDIVIDU_INS
        structures_publiques_cartevitale.vitale_presente = False
        ' not the day's answer kept for the same insured
        INSservice.forcerAppelDuService = True
        accesINS.appelINS_preparation(New accesINS.appelINS_preparation_params With {.nomNaissance = "MARTIN", .prenom = "PAUL", .dateNaissance = "1985-03-17", .sexe = "M"})
        INSservice.forcerAppelDuService = False
        Assert.True(INSservice.ins_assure.code = "00", String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("1850375123456", INSservice.ins_assure.ins_histo(0).num_identifiant)
    End Sub

    ' IMTi for the chosen beneficiary, as appel_imt asks it: their attending doctor comes back to
    ' the caller's callback.
    Private Function medecinTraitant() As MTstructure
        Dim fin As New Threading.ManualResetEvent(False)
        Assert.True(AccesIMT.AppelerIMT(ServiceCommon.InitialiserStructureTeleservice(1, True), Sub() fin.Set()))
        Assert.True(fin.WaitOne(15000), String.Join(vbLf, services.Hote.Appels))
        Return IMTservice.medecinIMT
    End Function

    <Fact>
    Public Sub TheAttendingDoctorIsRead()
        Assert.True(medecinTraitant().Nom = "BERNARD", String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("10001234567", IMTservice.medecinIMT.idRPPS)
    End Sub

    ' The same lookup asked synchronously (synchrone, as appel_imt asks it for FISIWEB): the call
    ' waits for the answer, and the caller's callback has run when it returns.
    <Fact>
    Public Sub TheSynchronousLookupAnswersBeforeItReturns()
        Dim rappels = 0
        Dim appel = ServiceCommon.InitialiserStructureTeleservice(1, True)
        appel.synchrone = True
        appel.callbackSpecifique = Sub() rappels += 1
        Assert.True(AccesIMT.AppelerIMT(appel))
        Assert.True(rappels = 1, String.Join(vbLf, services.Hote.Appels))
        Assert.Equal("BERNARD", IMTservice.medecinIMT.Nom)
    End Sub

    ' Gestion > Déclaration médecin traitant, behind its licence check (DMTiService.AppelerDMT): the
    ' card's practitioner, confirmed in the dialog, is declared; the declaration is kept in the base,
    ' under the number the service gave it.
    <Fact>
    Public Sub TheDeclaredDoctorBecomesTheAttendingDoctor()
        Dim messages As New List(Of String)
        Dim reponses As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler reponses.Tick, Sub()
                                      For Each fenetre In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                          If TypeOf fenetre Is DMTinterface Then
                                              fenetre.DialogResult = Windows.Forms.DialogResult.OK
                                          ElseIf fenetre.Modal Then
                                              messages.Add(String.Join(" ", fenetre.Controls.Cast(Of Windows.Forms.Control)().Select(Function(c) c.Text)))
                                              fenetre.Close()
                                          End If
                                      Next
                                  End Sub
        reponses.Start()
        DMTiService.AppelerDMT("DUPONT", "JEANNE", Nothing, False)
        reponses.Stop()
        Dim declaration = services.Base.OpenRecordset("select * from HistoriqueDMT where NIR='1850375123456'")
        Assert.False(declaration.EOF, String.Join(vbLf, messages.Concat(services.Hote.Appels)))
        Assert.StartsWith(Date.Today.ToString("yyyyMMdd"), CStr(declaration.Fields("NumDeclaration").Value))

    End Sub

    ' The mail set up with SSL (SMTPUtil.initialiserClientSMTP) keeps its certificate check to its own
    ' connections: an HTTPS request of the process to an MSSanté server whose certificate chain fails
    ' keeps the default check, which refuses it.
    <Fact>
    Public Sub TheMailsSslCheckLeavesOtherHttpsRequestsTheDefaultCheck()
        SMTPUtil.initialiserClientSMTP("127.0.0.1", 2525, "cabinet@exemple.fr", Nothing, True)
        Try
            Dim requete = Net.WebRequest.Create("https://medecin.mssante.fr/")
            Dim certificat As New Security.Cryptography.X509Certificates.X509Certificate2(IO.Path.Combine(services.Racine, "stubs/Assureur/amo_pj.vn.cer"))
            Assert.False(Net.ServicePointManager.ServerCertificateValidationCallback(requete, certificat, New Security.Cryptography.X509Certificates.X509Chain(), Net.Security.SslPolicyErrors.RemoteCertificateChainErrors))
        Finally
            Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try
    End Sub

    ' The MSSanté recipient (destinataireMsSante) with no current patient: the practitioner's
    ' address typed is taken.
    <Fact>
    Public Sub WithoutAPatientTheTypedAddressIsTaken()
        Using dialogue = destinataireOuvert()
            dialogue.tbDestinataire.Text = "anne.bernard@medecin.mssante.fr"
            dialogue.btOK.PerformClick()
            Assert.Equal("anne.bernard@medecin.mssante.fr", dialogue.destinataire)
        End Using
    End Sub

    ' The same for a patient whom the host knows no INS for: a practitioner's address is refused and
    ' the dialog stays open; the address of his social security number, once the user chose that
    ' fallback (forceSansIns), is taken.
    <Fact>
    Public Sub WithoutInsTheFallbackAddressIsTaken()
        services.Hote.Patient = New structures_publiques_cartevitale.donnpatass With {.identPatient = 7, .auto_trans_MSS_pat = True, .auto_trans_MSS_med = True}
        Using dialogue = destinataireOuvert()
            dialogue.tbDestinataire.Text = "anne.bernard@medecin.mssante.fr"
            dialogue.btOK.PerformClick()
            Assert.True(dialogue.Visible AndAlso dialogue.destinataire = "", String.Join(vbLf, services.Hote.Appels))
            dialogue.forceSansIns = True
            dialogue.tbDestinataire.Text = "185037512345641@patient.mssante.fr"
            dialogue.btOK.PerformClick()
            Assert.Equal("185037512345641@patient.mssante.fr", dialogue.destinataire)
        End Using
    End Sub

    ' The dialog opened with the value sets the program ships, its host of the DMP and INS accesses
    ' knowing no INS for any patient (getIndividusINS and the other members give their type's default).
    Private Function destinataireOuvert() As destinataireMsSante
        Dim hote = Reflection.Emit.AssemblyBuilder.DefineDynamicAssembly(New Reflection.AssemblyName("HoteDmp"), Reflection.Emit.AssemblyBuilderAccess.Run).DefineDynamicModule("HoteDmp").DefineType("HoteDmp", Reflection.TypeAttributes.Public, GetType(Teleservice_interface_acces_dmp))
        For Each membre In GetType(Teleservice_interface_acces_dmp).GetMethods().Where(Function(m) m.IsAbstract OrElse m.Name = "getIndividusINS")
            Dim corps = hote.DefineMethod(membre.Name, Reflection.MethodAttributes.Public Or Reflection.MethodAttributes.Virtual, membre.ReturnType, membre.GetParameters().Select(Function(p) p.ParameterType).ToArray()).GetILGenerator()
            If membre.ReturnType IsNot GetType(Void) Then corps.Emit(Reflection.Emit.OpCodes.Ldloc, corps.DeclareLocal(membre.ReturnType))
            corps.Emit(Reflection.Emit.OpCodes.Ret)
        Next
        structures_publiques_generalesVB.teleservices_lib_dmp = CType(Activator.CreateInstance(hote.CreateType()), Teleservice_interface_acces_dmp)
        CommonServices.cheminInstanceApplication = IO.Path.Combine(services.Racine, "004_TransCAM/src/setup")
        Dim dialogue As New destinataireMsSante()
        dialogue.Show()
        Return dialogue
    End Function
End Class
