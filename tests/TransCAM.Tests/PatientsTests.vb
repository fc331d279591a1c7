Imports System.IO
Imports System.Windows.Forms
Imports TransCAM
Imports Xunit

<Collection("bibliotheque")>
Public Class PatientsTests
    ''' <summary>
    ''' Fichier > Patients on the test's base, as its callers open it (the default instance, which the
    ''' module code reads).
    ''' </summary>
    Private Shared Function OuvrirLaFiche(base As BaseDeTest) As frmpatient
        TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
        TransCAM_Library.structures_publiques_librairie.tcecini = Path.Combine(base.Dossier, "tcsoin.ini")
        TransCAM_Library.structures_publiques_librairie.interface_librairie = New Interface_pour_library_transCAM_entree()
        structures_publiques_cps.bloc1cps.Fields = Enumerable.Repeat("", 8).ToArray()
        Dim fiche = TransCAM.My.MyProject.Forms.frmpatient
        fiche.Show()
        Return fiche
    End Function

    ''' <summary>
    ''' Fichier > Patients: Enregistrer creates the new patient typed, Rechercher lists it, choosing it in
    ''' the list fills the boxes, an address typed and Enregistrer saves it. The search is the program's
    ''' (its e and c become Jet's character lists, [eéèêë]), whatever the case typed.
    ''' </summary>
    <Fact>
    Public Sub APatientIsCreatedSearchedAndEdited()
        Using base As New BaseDeTest()
            Dim fiche = OuvrirLaFiche(base)
            ' A new patient, as Nouveau leaves the form (its dialog needs the care sheet): the boxes typed.
            TransCAM_Library.gmanuelle.modpatient = 0
            TransCAM_Library.gmanuelle.noupatient = -1
            For Each saisie In {(2, "LEROY"), (4, "PAUL"), (8, "15/05/1985"), (9, "LEROY"), (10, "PAUL"), (15, "1850575123456"),
                                (16, "73"), (17, "01"), (18, "131"), (26, "A"), (27, "0")}
                fiche.Text_Renamed(saisie.Item1).Text = saisie.Item2
            Next
            fiche.Text10.Text = "1"
            fiche.modifier.PerformClick()

            fiche.critrech.Text = "ler"
            fiche.Command1.PerformClick()
            Assert.Equal(1, fiche.lispat.Items.Count)
            fiche.lispat.SelectedIndex = 0
            Assert.Equal("1850575123456", fiche._Text_15.Text.Replace(" ", ""))
            fiche.Text_Renamed(5).Text = "3 RUE DES LILAS"
            fiche.modifier.PerformClick()
            fiche.Close()
            Dim patient = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from patient")
            Assert.Equal("LEROY", patient.Fields("nom").Value)
            Assert.Equal("3 RUE DES LILAS", patient.Fields("adresse").Value)
            Assert.Equal(#5/15/1985#, patient.Fields("dnaiss").Value)
            patient.MoveNext()
            Assert.True(patient.EOF)
        End Using
    End Sub

    ''' <summary>
    ''' Fichier > Patients: a key typed in the first name's box stays as typed (a hyphen is no digit
    ''' there), and "+" in the birth date's box moves the date on by one day.
    ''' </summary>
    <Fact>
    Public Sub KeysTypedInThePatientsBoxesAreTakenOnce()
        Using base As New BaseDeTest()
            Dim fiche = OuvrirLaFiche(base)
            ' The key as the box receives it.
            Dim taper = Function(boite As TextBox, touche As Char)
                            Dim e As New KeyPressEventArgs(touche)
                            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(boite, {e})
                            Return e.KeyChar
                        End Function
            Assert.Equal("-"c, taper(fiche.Text_Renamed(4), "-"c))
            fiche.Text_Renamed(8).Text = "15/05/1985"
            taper(fiche.Text_Renamed(8), "+"c)
            Assert.Equal("16/05/1985", fiche.Text_Renamed(8).Text)
            fiche.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Nouveau after a patient was shown, the insured's rights not asked of ADR (its dialog closed):
    ''' none of the shown patient's boxes stay, such as its member and AMC numbers.
    ''' </summary>
    <Fact>
    Public Sub ANewPatientKeepsNothingOfTheOneShown()
        Using base As New BaseDeTest(), fermer As New Timer With {.Interval = 200}
            ' The dialog takes its colour from the care sheet, which shows the main window: its Load
            ' (the library's start from the command line's ini) left out.
            Dim principal = TransCAM.My.MyProject.Forms.frmMain
            RemoveHandler principal.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), principal, "frmMain_Load"), EventHandler)
            Dim fiche = OuvrirLaFiche(base)
            fiche.Text_Renamed(25).Text = "ADH42"
            fiche.Text_Renamed(31).Text = "AMC42"
            AddHandler fermer.Tick, Sub() Application.OpenForms.OfType(Of FrmNouveauPatientAdr)().ToList().ForEach(Sub(f) f.Close())
            fermer.Start()
            fiche.nouveau.PerformClick()
            Assert.Equal({"", ""}, {fiche.Text_Renamed(25).Text, fiche.Text_Renamed(31).Text})
            fiche.Close()
            TransCAM.My.MyProject.Forms.frmMain = Nothing
        End Using
    End Sub

    ''' <summary>
    ''' Importer les confrères from another base: each doctor that the patients' base lacks is added
    ''' once, in capitals.
    ''' </summary>
    <Fact>
    Public Sub TheDoctorsOfAnotherBaseAreImportedOnce()
        Using base As New BaseDeTest()
            Dim autre = Path.Combine(base.Dossier, "autre.mdb")
            File.Copy(Path.Combine(base.Dossier, "sesam32.mdb"), autre)
            Dim source = New DAO.DBEngineClass().OpenDatabase(autre)
            source.Execute("insert into confrere (identconfrere, nom, prenom) values (7, 'martin', 'jean')")
            source.Close()
            TransCAM_Library.patient_base.base_patient = TransCAM_Library.accesbd32.bdd
            TransCAM_Library.mmajus.chgconvc()

            Assert.Equal(1, TransCAM_Library.patient_base.importerConfreres(autre))
            Assert.Equal(0, TransCAM_Library.patient_base.importerConfreres(autre))
            Dim confrere = TransCAM_Library.accesbd32.bdd.OpenRecordset("select nom, prenom from confrere")
            Assert.Equal("MARTIN JEAN", confrere.Fields("nom").Value & " " & confrere.Fields("prenom").Value)
        End Using
    End Sub
End Class
