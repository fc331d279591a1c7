' Shows, in one grid, the MsSanté messages read from Historique_MsSante and the DMP documents read
' from Elements_Dmp in dbaseDMP, filtered by a date range, a practitioner and status and INS
' checkboxes. Each filter control sets bSelectChange and restarts Timer1, so a burst of edits
' leads to one LoadMessages call on a later tick; enchargement silences this while the form loads.
' LoadMessages rebuilds every row from the two queries and tags each row with its source key,
' which the right-click actions read back to open an acknowledgement or a letter file.
' LoadPraticien fills comboPrat and lPra in the same order, and LoadMessages depends on that order
' to map the selected item to a practitioner. Rows, all or selected, can be exported to a CSV file
' that is then opened.
Option Compare Text
Option Strict Off
Option Explicit On
Imports DAO
Public Class TableauDeBord
    ''' <summary>
    ''' Set by every filter change and cleared when the query starts.
    ''' </summary>
    Protected bSelectChange As Boolean
    ''' <summary>
    ''' True while Timer1_Tick is inside LoadMessages; LoadMessages calls Application.DoEvents, so
    ''' ticks can arrive mid-load, and this flag keeps a second load from starting before the first
    ''' ends.
    ''' </summary>
    Private bRequeteEnCours As Boolean
    ''' <summary>
    ''' While True, the filter handlers neither set bSelectChange nor restart Timer1, so values
    ''' assigned during form load do not queue queries one by one.
    ''' </summary>
    Public enchargement As Boolean
    'pour initialisation spécifique contenant la valeur du praticien par défaut (de formulaire)
    Protected lDefaultPrat As Integer
    ' Today, which the date fields open on and the first button puts back.
    Protected dateDuJourStr As String = Today.ToString("dd/MM/yyyy")
    ''' <summary>
    ''' Kept in the same order as the comboPrat items that follow "(Tous)", so combo index n matches
    ''' lPra(n - 1).
    ''' </summary>
    Private lPra As List(Of infoPraticien)


#Region "modules"
    'effectue un click sur le bouton 't(0)' défini en design
    Private Sub _auto_0_Click(sender As System.Object, e As System.EventArgs) Handles _auto_0.Click
        ' Both bounds become today, giving a one-day range; each assignment raises TextChanged,
        ' but the timer restart merges them into one query.
        _tdate_0.Text = dateDuJourStr
        _tdate_1.Text = _tdate_0.Text
    End Sub
    'effectue un click sur le bouton 't(1)' défini en design
    Private Sub _auto_1_Click(sender As System.Object, e As System.EventArgs) Handles _auto_1.Click
        Dim j As Short
        ' Weekday with Sunday first returns 1 to 7, so j is 0 for Sunday up to 6 for Saturday;
        ' Sunday is turned into 7 so that weeks run Monday to Sunday.
        j = CType(Weekday(CDate(_tdate_0.Text), FirstDayOfWeek.Sunday) - 1, Short)
        If j = 0 Then
            j = 7
        End If
        ' Going back j - 1 days lands on Monday: from a Wednesday j = 3 and the date goes back two
        ' days, from a Sunday j = 7 and it goes back six.
        _tdate_0.Text = Date.FromOADate(CDate(_tdate_0.Text).ToOADate - j + 1).ToString("dd/MM/yyyy")
        ' Reads the start field just rewritten above, so these two lines must keep this order;
        ' Monday plus six days is the Sunday.
        _tdate_1.Text = Date.FromOADate(CDate(_tdate_0.Text).ToOADate + 6).ToString("dd/MM/yyyy")
    End Sub
    'effectue un click sur le bouton 't(2)' défini en design
    Private Sub _auto_2_Click(sender As System.Object, e As System.EventArgs) Handles _auto_2.Click
        Dim j As Short
        ' Day of the month; going back j - 1 days gives the first of the month, for example day 15
        ' goes back 14 days.
        j = CType(Microsoft.VisualBasic.DateAndTime.Day(CDate(_tdate_0.Text)), Short)
        _tdate_0.Text = Date.FromOADate(CDate(_tdate_0.Text).ToOADate - j + 1).ToString("dd/MM/yyyy")
        ' One month after that first day, minus one day, is the month's last day whatever its
        ' length, so 28-, 30- and 31-day months all come out right.
        _tdate_1.Text = Date.FromOADate(DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, CDate(_tdate_0.Text)).ToOADate - 1).ToString("dd/MM/yyyy")
    End Sub
    'effectue un click sur le bouton 't(3)' défini en design
    Private Sub _auto_3_Click(sender As System.Object, e As System.EventArgs) Handles _auto_3.Click
        Dim j As Short
        ' Whole year of the start date, written in the same dd/MM/yyyy layout the other buttons
        ' use.
        j = CType(Year(CDate(_tdate_0.Text)), Short)
        _tdate_0.Text = "01/01/" & j
        _tdate_1.Text = "31/12/" & j
    End Sub
    'effectue un click sur le bouton 't(4)' défini en design
    Private Sub _auto_4_Click(sender As System.Object, e As System.EventArgs) Handles _auto_4.Click
        ' Moves the whole range one day earlier and keeps its length.
        _tdate_0.Text = Date.FromOADate(CDate(_tdate_0.Text).ToOADate - 1).ToString("dd/MM/yyyy")
        _tdate_1.Text = Date.FromOADate(CDate(_tdate_1.Text).ToOADate - 1).ToString("dd/MM/yyyy")
    End Sub
    'effectue un click sur le bouton 't(5)' défini en design
    Private Sub _auto_5_Click(sender As System.Object, e As System.EventArgs) Handles _auto_5.Click
        ' Moves the whole range one day later and keeps its length.
        _tdate_0.Text = Date.FromOADate(CDate(_tdate_0.Text).ToOADate + 1).ToString("dd/MM/yyyy")
        _tdate_1.Text = Date.FromOADate(CDate(_tdate_1.Text).ToOADate + 1).ToString("dd/MM/yyyy")
    End Sub

    'déclenche une nouvelle requete au changement du praticien sélectionné
    Private Sub comboPrat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboPrat.SelectedIndexChanged
        If Not enchargement Then
            bSelectChange = True
            ' Disabling then enabling Timer1 restarts its interval, so a run of changes leads to a
            ' query only one interval after the last one; Timer1_Tick performs it.
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du nom du patient sélectionné
    Private Sub cPatient_TextChanged(sender As System.Object, e As System.EventArgs) Handles cPatient.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du n° de sécu sélectionné
    Private Sub cNoSS_TextChanged(sender As System.Object, e As System.EventArgs) Handles cNoSS.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement de la date de début sélectionnée
    Private Sub _tdate_0_TextChanged(sender As System.Object, e As System.EventArgs) Handles _tdate_0.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement de la date de fin sélectionnée
    Private Sub _tdate_1_TextChanged(sender As System.Object, e As System.EventArgs) Handles _tdate_1.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    'initialise la fisigrille
    Private Sub initgrid()
        ' Builds eleven columns named Col0 to Col10; LoadMessages fills cells by position 0 to 10
        ' and visuARL reads the status from cell 10, so this order must match those indexes.
        Dim col As Short
        With listeMessages
            .Rows.Clear()
            .Columns.Clear()
            col = 0
            listeMessages.Columns.Add("Col" & Trim$(Str(col)), "Date Message")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "P.S.")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "RPPS")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "FINESS")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "Nom")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "NIR")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "Objet")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "Destinataire")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "INS Qualifie")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "Type Envoi")
            col = col + 1
            .Columns.Add("Col" & Trim$(Str(col)), "Statut Envoi")
        End With
    End Sub

    'au chargement de la page
    Private Sub TableauDeBord_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Set first so that assigning the dates and the combo selection below does not queue
        ' queries.
        enchargement = True
        ' Subclass hook runs before the defaults below, so it can set lDefaultPrat before
        ' LoadPraticien reads it, while any date it writes is replaced by today just after.
        initialisationSpecifique()
        _tdate_0.Text = dateDuJourStr
        _tdate_1.Text = dateDuJourStr
        initgrid()
        LoadPraticien()
        ' Cleared only after the combo is filled; the first query is then queued by hand, since
        ' LoadPraticien leaves bSelectChange False.
        enchargement = False
        bSelectChange = True
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'DMP'
    Private Sub cbDMP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbDMP.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'MsSanté Professionnel'
    Private Sub CbMsSantePro_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbMsSantePro.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'MsSanté Patient'
    Private Sub CbMsSantePatient_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbMsSantePatient.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'Avec INS Qualifié'
    Private Sub CbINSQual_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbINSQual.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Reacts to the CbEnvoye status checkbox with the same delayed requery as the other filters.
    ''' </summary>
    Private Sub CbEnvoye_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbEnvoye.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'Reçus'
    Private Sub CbRecus_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbRecus.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'En Echec'
    Private Sub CbEnEchec_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbEnEchec.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub
    'déclenche une nouvelle requete au changement du contenu de la checkbox 'Avec INS Non Qualifié'
    Private Sub CbINSNonQual_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CbINSNonQual.CheckedChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Starting on a fixed day and stepping one month at a time until now, runs ten rounds per
    ''' month two days apart; each round calls ajouterDocumentMsSante twice and
    ''' EnvoyerVSM_DMP_Patient once with modeEchecPourGenerationDeTest off, then again with it on,
    ''' and then sends four CDA files under document-type codes for fixed patient and practitioner
    ''' ids. modeSansEnvoiPourGenerationDeTest is set for the whole run and cleared at the end, and
    ''' dateModeSansEnvoiPourGenerationDeTest carries each round's date.
    ''' </summary>
    Public Sub creerDocumentsPourTest()
        Dim aujourdhui As Date = Date.Now
        Dim d1erJanvierAnneeTestPremierMois = New Date(2021, 09, 28)
        Dim idPatientTest As Integer = 4398949
        Dim idPraticien As Integer = 102

        modeSansEnvoiPourGenerationDeTest = True
        ' Each month the round dates are the month's start day plus 0, 2, 4 and so on up to 18
        ' days, from the ten passes and the AddDays(2) at their end.
        While d1erJanvierAnneeTestPremierMois < aujourdhui
            Dim dateenvoi As Date = d1erJanvierAnneeTestPremierMois
            For iLoop = 0 To 9
                dateModeSansEnvoiPourGenerationDeTest = dateenvoi
                teleservices_lib_dmp.setDMPParameter("idTableDocument", CStr(60)) '60 synthese medicale
                teleservices_lib_dmp.setDMPParameter("idDocumentDansTable", CStr(idPraticien))
                teleservices_lib_dmp.ajouterDocumentMsSante(dateenvoi, CStr(60), CStr(idPraticien), "praticien.test@medecin.mssante.example", "Synthèse Médicale")
                teleservices_lib_dmp.ajouterDocumentMsSante(dateenvoi, CStr(60), CStr(idPraticien), "patient.test@patient.mssante.example", "Synthèse Médicale")
                teleservices_dossier_patient.EnvoyerVSM_DMP_Patient(CStr(idPatientTest))
                ' Set only around the second pair of sends and cleared right after, so every round
                ' produces one set with the flag off and one with it on.
                modeEchecPourGenerationDeTest = True
                teleservices_lib_dmp.ajouterDocumentMsSante(dateenvoi, CStr(60), CStr(idPraticien), "praticien.test@medecin.mssante.example", "Synthèse Médicale")
                teleservices_lib_dmp.ajouterDocumentMsSante(dateenvoi, CStr(60), CStr(idPraticien), "patient.test@patient.mssante.example", "Synthèse Médicale")
                teleservices_dossier_patient.EnvoyerVSM_DMP_Patient(CStr(idPatientTest))
                modeEchecPourGenerationDeTest = False

                Dim letypedoc As DMPLibrary.VIHF.Role
                letypedoc = getTypeDocFromCode("57833-6")
                ' The branch picks the index values passed to Envoyer_FichierCDA_DMP from
                ' nomApplication; in both branches the first send uses the type resolved just
                ' before the If.
                If nomApplication = "TELTAREX" Then
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Ordonnance, 221341, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("18761-7")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 221342, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("CERT_DECL")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 221344, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("75496-0")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 221318, letypedoc, CStr(idPatientTest))
                Else
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Ordonnance, 3418, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("18761-7")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 35, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("CERT_DECL")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 36, letypedoc, CStr(idPatientTest))
                    letypedoc = getTypeDocFromCode("75496-0")
                    teleservices_dossier_patient.Envoyer_FichierCDA_DMP("O:\Segur de la santé DSR\Teltarex_Segur_2eEnvoi\Fait\Doc1.1\20221125Prescription de produits de santé_TESTEUR_Jeanne.pdf", letypedoc.displayName, typeDocumentDMP.Courrier, 37, letypedoc, CStr(idPatientTest))
                End If
                dateenvoi = dateenvoi.AddDays(2)
            Next
            d1erJanvierAnneeTestPremierMois = d1erJanvierAnneeTestPremierMois.AddMonths(1)
        End While
        modeSansEnvoiPourGenerationDeTest = False
    End Sub
#End Region

    ''' <summary>
    ''' Linear search of lPra by idPS; returns Nothing when no entry matches.
    ''' </summary>
    Private Function getInfosPraticien(idPs As Integer) As infoPraticien
        For i = 0 To lPra.Count - 1
            If lPra(i).idPS = idPs Then
                getInfosPraticien = lPra(i)
                Exit Function
            End If
        Next
        getInfosPraticien = Nothing
    End Function


    ''' <summary>
    ''' Clears the grid and refills it from two independent parts, MsSanté then DMP, each building
    ''' its own WHERE text from the shared date fields and checkboxes; rows are appended in read
    ''' order, counted in nbMessages, shown in TextBox1 and sorted newest first at the end.
    ''' </summary>
    Private Sub LoadMessages()
        Dim mondate As Date
        Dim rs As Recordset
        ' Returns when the grid has no columns yet, that is before initgrid has run.
        If Me.listeMessages Is Nothing Then Exit Sub
        If Me.listeMessages.ColumnCount = 0 Then Exit Sub

        listeMessages.Rows.Clear()
        Dim nbMessages As Integer = 0

        Dim s As String = ""

        ' Runs only when at least one of the two MsSanté boxes is ticked; with both unticked no
        ' MsSanté row is shown.
        If (CbMsSantePro.Checked Or CbMsSantePatient.Checked) = True Then
            s = ""
            If Len(_tdate_0.Text) > 0 And IsDate(_tdate_0.Text) Then
                mondate = CDate(_tdate_0.Text)
                ' A date in year 1900 or earlier adds no bound, leaving that side of the range
                ' open.
                If mondate.Year > 1900 Then
                    ' Jet SQL reads date literals between # month first, hence MM/dd/yyyy whatever
                    ' layout the form shows.
                    s = AddWhereClause(s, "AND", "(date_envoi >=#" & CDate(_tdate_0.Text).ToString("MM/dd/yyyy") & "#)")
                End If
            End If

            If Len(_tdate_1.Text) > 0 And IsDate(_tdate_1.Text) Then
                mondate = CDate(_tdate_1.Text)
                If mondate.Year > 1900 Then
                    ' The upper bound is midnight of the day after the end date, exclusive, so a
                    ' message sent at any time on end day D passes date_envoi < D+1.
                    s = AddWhereClause(s, "AND", "(date_envoi <#" & DateAdd(DateInterval.Day, 1, CDate(_tdate_1.Text)).ToString("MM/dd/yyyy") & "#)")
                End If
            End If

            ' The recipient's domain tells a patient message from a professional one; * is the Jet
            ' LIKE wildcard, and with both boxes ticked no recipient condition is added.
            If CbMsSantePatient.Checked = True And CbMsSantePro.Checked = False Then
                s = AddWhereClause(s, "AND", "(destinataire LIKE '*@patient.mssante.fr')")
            ElseIf CbMsSantePro.Checked = True And CbMsSantePatient.Checked = False Then
                s = AddWhereClause(s, "AND", "(destinataire NOT LIKE '*@patient.mssante.fr')")
            End If

            'qualification ins patient
            If CbINSQual.Checked = True And CbINSNonQual.Checked = False Then
                s = AddWhereClause(s, "AND", "(insQualifie = TRUE)")
            ElseIf CbINSQual.Checked = False And CbINSNonQual.Checked = True Then
                s = AddWhereClause(s, "AND", "(insQualifie = FALSE)")
            End If

            ' From the single-box cases, etat 1 matches CbEnvoye, 2 CbRecus and 3 CbEnEchec. All
            ' three or none ticked add no condition; two ticked keep those two states, for example
            ' failure plus received gives etat > 1, that is 2 or 3.
            If CbEnEchec.Checked = True And CbEnvoye.Checked = True And CbRecus.Checked = True Then
            ElseIf CbEnEchec.Checked = True And CbEnvoye.Checked = True And CbRecus.Checked = False Then
                s = AddWhereClause(s, "AND", "(etat <> 2)")
            ElseIf CbEnEchec.Checked = True And CbEnvoye.Checked = False And CbRecus.Checked = True Then
                s = AddWhereClause(s, "AND", "(etat > 1)")
            ElseIf CbEnEchec.Checked = False And CbEnvoye.Checked = True And CbRecus.Checked = True Then
                s = AddWhereClause(s, "AND", "(etat < 3)")
            ElseIf CbEnEchec.Checked = True And CbEnvoye.Checked = False And CbRecus.Checked = False Then
                s = AddWhereClause(s, "AND", "(etat = 3)")
            ElseIf CbEnEchec.Checked = False And CbEnvoye.Checked = True And CbRecus.Checked = False Then
                s = AddWhereClause(s, "AND", "(etat = 1)")
            ElseIf CbEnEchec.Checked = False And CbEnvoye.Checked = False And CbRecus.Checked = True Then
                s = AddWhereClause(s, "AND", "(etat = 2)")
            End If
            ' Only text longer than four characters counts as holding a condition; Substring(2)
            ' drops its first two characters before WHERE is put in front, and an empty s leaves
            ' the query unfiltered.
            If s.Length > 4 Then
                s = "WHERE " & s.Substring(2)
            End If

            s = "SELECT * FROM Historique_MsSante " & s

            ' Leaving here also skips the count and the sort at the end.
            If dbaseDMP Is Nothing Then Exit Sub

            rs = dbaseDMP.OpenRecordset(s)
            While rs.EOF = False
                ' Keeps the form responsive during long reads; filter events fired meanwhile only
                ' queue another query through the timer.
                Application.DoEvents()
                ' Rows whose source document cannot be found are skipped.
                Dim infoDoc As infosDocument = teleservices_dossier_patient.getInfosDocument(rs!id_table, rs!index_dans_table)
                If infoDoc Is Nothing Then
                    rs.MoveNext()
                    Continue While
                End If

                Dim infosPs As infoPraticien = getInfosPraticien(infoDoc.idPs)
                ' Index 0 is "(Tous)"; any other index maps to lPra(index - 1).
                If comboPrat.SelectedIndex > 0 Then
                    'il y a un nom de PS selection
                    If infosPs.idPS <> lPra(comboPrat.SelectedIndex - 1).idPS Then
                        rs.MoveNext()
                        Continue While
                    End If
                End If

                If videsinothing(infosPs.nomPs).Length = 0 Then 'en cas d'erreur de creation evite plantage
                    infosPs = teleservices_librairie.getInfosPraticienCourant
                End If


                Dim infosPat As donnpatass = getInfosPatientBaseIdent(infoDoc.idPatient)

                ' Rows are appended to a grid cleared at the start, so nbMessages is always the
                ' index of the row just added.
                listeMessages.Rows.Add()
                ' "MSS/" followed by the message id marks a MsSanté row; visuARL and visualiser
                ' split the tag on "/" to tell the sources apart.
                listeMessages.Rows(nbMessages).Tag = "MSS/" & rs!id
                ' ToLocalTime treats a value of unspecified kind as UTC, so the stored send time
                ' is shifted to local time for display.
                listeMessages.Rows(nbMessages).Cells(0).Value = CType(rs!date_envoi, Date).ToLocalTime
                If videsinothing(infosPs.nomPs).Length = 0 Then
                    listeMessages.Rows(nbMessages).Cells(1).Value = ""
                    listeMessages.Rows(nbMessages).Cells(2).Value = ""
                    listeMessages.Rows(nbMessages).Cells(3).Value = ""
                Else
                    listeMessages.Rows(nbMessages).Cells(1).Value = infosPs.nomPs & " " & infosPs.prenomPs & " (" & infosPs.identifiantFacturationPs & ")"
                    listeMessages.Rows(nbMessages).Cells(2).Value = videsinothing(infosPs.rppsPs)
                    listeMessages.Rows(nbMessages).Cells(3).Value = videsinothing(infosPs.finess)
                End If
                If infosPat Is Nothing = False Then
                    listeMessages.Rows(nbMessages).Cells(4).Value = infosPat.nom.ToUpper & " " & infosPat.prenom
                    listeMessages.Rows(nbMessages).Cells(5).Value = infosPat.numeroimm
                Else
                    listeMessages.Rows(nbMessages).Cells(4).Value = ""
                    listeMessages.Rows(nbMessages).Cells(5).Value = ""
                End If
                listeMessages.Rows(nbMessages).Cells(6).Value = videsinull(rs.Fields("objet"))
                listeMessages.Rows(nbMessages).Cells(7).Value = videsinull(rs.Fields("destinataire"))
                listeMessages.Rows(nbMessages).Cells(8).Value = videsinull(rs.Fields("insQualifie"))
                ' Type Envoi comes from the recipient's domain, the same test the recipient filter
                ' uses.
                If videsinull(rs.Fields("destinataire")).Contains("@patient.mssante.fr") Then
                    listeMessages.Rows(nbMessages).Cells(9).Value = "MsSante Patient"
                Else
                    listeMessages.Rows(nbMessages).Cells(9).Value = "MsSante Professionel"
                End If
                ' visuARL compares this status text with "Reçu" to decide whether an
                ' acknowledgement can be opened.
                listeMessages.Rows(nbMessages).Cells(10).Value = teleservices_lib_dmp.getLibelleEtatMsSante(rs!etat)


                nbMessages = nbMessages + 1
                rs.MoveNext()
            End While
            rs.Close()

        End If


        ' Runs regardless of the MsSanté boxes; its rows follow the MsSanté rows and continue the
        ' same nbMessages count.
        If cbDMP.Checked = True Then
            s = ""
            If Len(_tdate_0.Text) > 0 And IsDate(_tdate_0.Text) Then
                mondate = CDate(_tdate_0.Text)
                If mondate.Year > 1900 Then
                    ' identifiant_dmp starts with a yyyyMMddHHmmss timestamp, as the parse below
                    ' expects, so comparing it as text with the day followed by 000000 keeps every
                    ' identifier from midnight of the start day on.
                    s = AddWhereClause(s, "AND", "(identifiant_dmp >='" & CDate(_tdate_0.Text).ToString("yyyyMMdd") & "000000')")
                End If
            Else
                ' Without a valid start date, a fixed lower bound is added for every application
                ' name except the one tested here.
                If nomApplication <> "TELTAREX" Then
                    s = AddWhereClause(s, "AND", "(identifiant_dmp >='20180101000000')")
                End If

            End If

            If Len(_tdate_1.Text) > 0 And IsDate(_tdate_1.Text) Then
                mondate = CDate(_tdate_1.Text)
                If mondate.Year > 1900 Then
                    ' Same exclusive next-day midnight as the MsSanté end bound, so the whole end
                    ' day is included.
                    s = AddWhereClause(s, "AND", "(identifiant_dmp <'" & DateAdd(DateInterval.Day, 1, CDate(_tdate_1.Text)).ToString("yyyyMMdd") & "000000')")
                End If
            End If


            ' DMP rows only tell failure (state 5) from the rest, so CbEnvoye and CbRecus act as
            ' one choice; all three or none ticked add no condition.
            If CbEnEchec.Checked = True And CbEnvoye.Checked = True And CbRecus.Checked = True Then
            ElseIf CbEnEchec.Checked = True And (CbEnvoye.Checked Or CbRecus.Checked) = False Then
                s = AddWhereClause(s, "AND", "(etat_document_dmp = 5)")
            ElseIf CbEnEchec.Checked = False And (CbEnvoye.Checked Or CbRecus.Checked) = True Then
                s = AddWhereClause(s, "AND", "(etat_document_dmp <> 5)")
            End If
            If s.Length > 4 Then
                s = "WHERE " & s.Substring(2)
            End If

            s = "SELECT * FROM Elements_Dmp " & s

            If dbaseDMP Is Nothing Then Exit Sub

            rs = dbaseDMP.OpenRecordset(s)
            While rs.EOF = False
                ' VSM documents are left out of the list.
                If rs!id_table = typeDocumentDMP.VSM Then
                    rs.MoveNext()
                    Continue While
                End If
                Application.DoEvents()
                Dim infoDoc As infosDocument = teleservices_dossier_patient.getInfosDocument(rs!id_table, rs!index_dans_table)
                If infoDoc Is Nothing Then
                    rs.MoveNext()
                    Continue While
                End If
                Dim identDmp As Date
                ' Rows whose identifier does not parse as yyyyMMddHHmmss are dropped; the parsed
                ' date is the day used for the INS check.
                If DateTime.TryParseExact(rs!identifiant_dmp, "yyyyMMddHHmmss", Nothing, System.Globalization.DateTimeStyles.None, identDmp) = False Then
                    rs.MoveNext()
                    Continue While
                End If
                ' Unlike the MsSanté part, the fallback to the current practitioner happens before
                ' the practitioner filter, so such a document is filtered as the current
                ' practitioner.
                Dim infosPs As infoPraticien = getInfosPraticien(infoDoc.idPs)
                If videsinothing(infosPs.nomPs).Length = 0 Then 'en cas d'erreur de creation evite plantage
                    infosPs = teleservices_librairie.getInfosPraticienCourant
                End If

                If comboPrat.SelectedIndex > 0 Then
                    'il y a un nom de PS selection
                    If infosPs.idPS <> lPra(comboPrat.SelectedIndex - 1).idPS Then
                        rs.MoveNext()
                        Continue While
                    End If
                End If
                ' Qualification is looked up per patient at the document's day only when exactly
                ' one INS box is ticked; non-matching rows are skipped, and otherwise the column
                ' shows "?".
                Dim insQualifie As String = "?"
                If (CbINSQual.Checked And CbINSNonQual.Checked = False) _
                Or (CbINSQual.Checked = False And CbINSNonQual.Checked) Then
                    Dim insQualifet As Boolean = teleservices_lib_dmp.estInsQualifiePourPatientADate(infoDoc.idPatient, identDmp.Date)
                    ' Keeps qualified documents when CbINSQual is the ticked box and non-qualified
                    ' ones when CbINSNonQual is.
                    If insQualifet <> CbINSQual.Checked Then
                        rs.MoveNext()
                        Continue While
                    End If
                    insQualifie = CStr(insQualifet)
                End If

                Dim infosPat As donnpatass = getInfosPatientBaseIdent(infoDoc.idPatient)

                listeMessages.Rows.Add()
                ' id_table and index_dans_table joined by "/", which visualiser parses to open
                ' letters.
                listeMessages.Rows(nbMessages).Tag = rs!id_table & "/" & rs!index_dans_table
                ' Column 0 holds the document date from getInfosDocument, not the identifier
                ' timestamp.
                listeMessages.Rows(nbMessages).Cells(0).Value = infoDoc.dateDocument
                If videsinothing(infosPs.nomPs).Length = 0 Then
                    listeMessages.Rows(nbMessages).Cells(1).Value = ""
                    listeMessages.Rows(nbMessages).Cells(2).Value = ""
                    listeMessages.Rows(nbMessages).Cells(3).Value = ""
                Else
                    listeMessages.Rows(nbMessages).Cells(1).Value = infosPs.nomPs & " " & infosPs.prenomPs & " (" & infosPs.identifiantFacturationPs & ")"
                    listeMessages.Rows(nbMessages).Cells(2).Value = infosPs.rppsPs
                    listeMessages.Rows(nbMessages).Cells(3).Value = infosPs.finess
                End If
                If infosPat Is Nothing Then
                    listeMessages.Rows(nbMessages).Cells(4).Value = ""
                    listeMessages.Rows(nbMessages).Cells(5).Value = ""
                    listeMessages.Rows(nbMessages).Cells(7).Value = ""
                Else
                    listeMessages.Rows(nbMessages).Cells(4).Value = infosPat.nom.ToUpper & " " & infosPat.prenom
                    listeMessages.Rows(nbMessages).Cells(5).Value = infosPat.numeroimm
                    listeMessages.Rows(nbMessages).Cells(7).Value = "DMP de " & infosPat.nom.ToUpper & " " & infosPat.prenom
                End If
                If rs!id_table = typeDocumentDMP.VSM Then
                    listeMessages.Rows(nbMessages).Cells(6).Value = "Synthèse Médicale"
                Else
                    listeMessages.Rows(nbMessages).Cells(6).Value = infoDoc.titre
                End If
                listeMessages.Rows(nbMessages).Cells(8).Value = insQualifie
                listeMessages.Rows(nbMessages).Cells(9).Value = "DMP"
                listeMessages.Rows(nbMessages).Cells(10).Value = teleservices_lib_dmp.getLibelleEtat(rs!etat_document_dmp)


                nbMessages = nbMessages + 1
                rs.MoveNext()
            End While
            rs.Close()
        End If

        TextBox1.Text = "Nombre d'éléments affichés : " & nbMessages
        ' Descending sort on column 0 merges both sources, newest first.
        listeMessages.Sort(listeMessages.Columns(0), System.ComponentModel.ListSortDirection.Descending)
    End Sub

    'déclenche la requete après un changement de sélection
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Acts only when a change is pending and no load is running; a tick that arrives during a
        ' load does nothing and the still-enabled timer tries again later.
        If bSelectChange = True And Not bRequeteEnCours Then
            ' Stopped and cleared before loading, so a change made during the load sets the flag
            ' again and restarts the timer, queuing exactly one more load.
            Timer1.Enabled = False
            bSelectChange = False
            bRequeteEnCours = True
            Me.Cursor = Cursors.WaitCursor
            Try
                LoadMessages() 'charge la liste des envois selon la sélection
            Finally
                ' Cleared even when LoadMessages throws, so later changes can still trigger loads.
                bRequeteEnCours = False
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

#Region "sub"

    ''' <summary>
    ''' Returns a value as a CSV field: text containing a comma, quote, CR or LF is wrapped in
    ''' quotes with each inner quote doubled, so ab"c becomes "ab""c".
    ''' </summary>
    Private Function champCsv(valeur As Object) As String
        ' Concatenating with "" turns Nothing into empty text and any other value into its string
        ' form.
        Dim texte As String = "" & valeur
        If texte.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & texte.Replace("""", """""") & """"
        End If
        Return texte
    End Function

    ''' <summary>
    ''' Writes the grid header and the rows at the given indexes as comma-separated lines ending in
    ''' CRLF, encodes them as UTF-8, saves them as exportTBB.csv and starts a process on that name
    ''' so the system opens it; any exception, such as missing file rights, is shown in a popup.
    ''' </summary>
    Private Sub Exporter(ids As List(Of Integer))
        Dim data As String
        Try 'au cas ou pas droit bloque erreur sur fichier

            data = ""
            ' Header text is written as is, without the quoting champCsv applies to cells.
            For indexcol As Integer = 0 To listeMessages.Columns.Count - 1
                If indexcol > 0 Then
                    data = data & ","
                End If
                data = data & listeMessages.Columns(indexcol).HeaderText
            Next
            data = data & vbCrLf
            For indexligne As Integer = 0 To ids.Count - 1
                Dim ligne As String = ""
                ' ids holds grid row indexes, not database ids.
                For indexcol As Integer = 0 To listeMessages.Rows(ids(indexligne)).Cells.Count - 1
                    If indexcol > 0 Then
                        ligne = ligne & ","
                    End If
                    ligne = ligne & champCsv(listeMessages.Rows(ids(indexligne)).Cells(indexcol).Value)
                Next
                ligne = ligne & vbCrLf
                data = data & ligne
            Next

            Dim utf8 As Byte() = System.Text.Encoding.UTF8.GetBytes(data)
            StreamUtil.ExporterDataUTF8DansFichier(utf8, "exportTBB.csv")

            Dim oMsgOutlook As New System.Diagnostics.Process
            oMsgOutlook.StartInfo.FileName = "exportTBB.csv"
            oMsgOutlook.StartInfo.Arguments = ""
            oMsgOutlook.EnableRaisingEvents = False
            oMsgOutlook.Start()
        Catch ex As Exception
            teleservices_librairie.afficherPopUp(ex.Message, PopupErreurType.error, "")
        End Try
    End Sub

    'ferme le tableau de bord
    Private Sub Command2_Click(sender As System.Object, e As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    'lance le programme d'export après avoir récupéré les données dans un fichier
    Private Sub Command6_Click(sender As System.Object, e As System.EventArgs) Handles Command6.Click
        ' Every row, in the grid's current sorted order.
        Dim ids As New List(Of Integer)
        For i = 0 To listeMessages.Rows.Count - 1
            ids.Add(i)
        Next
        Exporter(ids)
    End Sub

    'lance le programme d'export après avoir récupéré les données dans un fichier
    Private Sub Command5_Click(sender As System.Object, e As System.EventArgs) Handles Command5.Click
        Dim ids As New List(Of Integer)
        ' Only the selected rows, by their grid index.
        For i = 0 To listeMessages.SelectedRows.Count - 1
            ids.Add(listeMessages.SelectedRows(i).Index)
        Next
        Exporter(ids)
    End Sub

    'initialise la page par defaut.
    Protected Overridable Sub initialisationSpecifique()
        'sera surchargé
    End Sub

    ''' <summary>
    ''' Fills comboPrat with "(Tous)" then one item per practitioner from getListePraticiens,
    ''' storing the same list in lPra, and preselects a default practitioner.
    ''' </summary>
    Protected Overridable Sub LoadPraticien()
        'sera surchargé
        comboPrat.Items.Clear()
        comboPrat.Items.Add("(Tous)")
        comboPrat.SelectedIndex = 0
        ' idx follows combo positions, the first practitioner being 1, so it can be compared with
        ' SelectedIndex values.
        Dim idx As Integer = 0
        lPra = teleservices_librairie.getListePraticiens
        For i = 0 To lPra.Count - 1
            Me.comboPrat.Items.Add(lPra(i).nomPs & " " & lPra(i).prenomPs & " (" & lPra(i).identifiantFacturationPs & ")")
            idx = idx + 1
            ' A nonzero lDefaultPrat takes priority; otherwise identtableprat gives the position
            ' to select.
            If lDefaultPrat <> 0 Then
                If idx = lDefaultPrat Then
                    Me.comboPrat.SelectedIndex = idx
                End If
            Else
                If idx = identtableprat Then
                    Me.comboPrat.SelectedIndex = idx
                End If
            End If
        Next i
        ' Selecting items above may have set bSelectChange through the combo handler when not
        ' loading; clearing it keeps the next tick from running a query.
        bSelectChange = False
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can source patient data differently; LoadMessages calls it once
    ''' per displayed row.
    ''' </summary>
    Protected Overridable Function getInfosPatientBaseIdent(identPatient As Integer) As donnpatass
        getInfosPatientBaseIdent = teleservices_librairie.getInfosPatientBaseIdent(identPatient)
    End Function

#End Region

    ''' <summary>
    ''' On a right-click on a data row, rebuilds the context menu and makes the clicked cell
    ''' current, since visuARL and visualiser act on CurrentRow.
    ''' </summary>
    Private Sub listeMessages_CellMouseDown(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles listeMessages.CellMouseDown
        If (e.RowIndex <> -1) AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenugrille.MenuItems.Clear()
            ContextMenugrille.MenuItems.Add(New MenuItem("Visualiser Accusé de reception", Sub() visuARL()))
            ContextMenugrille.MenuItems.Add(New MenuItem("Visualiser", Sub() visualiser()))
            With CType(sender, Fisigrille.Fisigrille)
                .CurrentCell = .Item(e.ColumnIndex, e.RowIndex)
                ' The cell's display rectangle origin plus the click position inside the cell
                ' gives the menu point in grid coordinates.
                ContextMenugrille.Show(sender, .GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Location + e.Location)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Opens the received acknowledgement text file of a MsSanté row.
    ''' </summary>
    Public Sub visuARL()
        Dim idMessage As Integer = 0
        Try
            ' Any failure to read or split the tag leaves idMessage at 0, so nothing is opened.
            Dim tags As String() = listeMessages.CurrentRow.Tag.split("/")
            If tags(0) <> "MSS" Then Exit Sub
            idMessage = CInt(tags(1))
        Catch ex As Exception

        End Try

        ' Only rows with a positive id whose status text is "Reçu" open recus/<id>.txt under the
        ' base directory.
        If (idMessage > 0) And listeMessages.CurrentRow.Cells(10).Value = "Reçu" Then
            LancerProcessSimple(teleservices_lib_dmp.getBaseDirectory() & "/recus/" & CStr(idMessage) & ".txt", "", "")
        End If
    End Sub
    ''' <summary>
    ''' Opens the file of a DMP row whose id_table equals Correspondance; MsSanté rows, other types
    ''' and any error do nothing.
    ''' </summary>
    Public Sub visualiser()
        Try
            Dim tags As String() = listeMessages.CurrentRow.Tag.split("/")
            If tags(0) = "MSS" Then
                Exit Sub
            End If
            If CDbl(tags(0)) = typeDocumentDMP.Correspondance Then
                Dim nomfichier As String = teleservices_dossier_patient.getNomFichierCorrespondance(CInt(tags(1)))
                If nomfichier.Length > 0 Then
                    LancerProcessSimple(nomfichier, "", "")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub listeMessages_CellMouseMove(sender As Object, _
     e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
    Handles listeMessages.CellMouseMove

        ' Row index -1 is the header row; the hovered column header is highlighted until the
        ' pointer leaves it.
        If e.RowIndex = -1 Then
            listeMessages.Columns(e.ColumnIndex).HeaderCell.Style.BackColor = Color.LightBlue
        End If
    End Sub

    Private Sub listeMessages_CellMouseLeave(sender As Object, _
     e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles listeMessages.CellMouseLeave
        If e.RowIndex = -1 Then
            listeMessages.Columns(e.ColumnIndex).HeaderCell.Style.BackColor = SystemColors.Control
        End If
    End Sub

End Class
