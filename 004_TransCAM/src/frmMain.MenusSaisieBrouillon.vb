' Menu handlers of the main window, which open editors, dialogs, printouts and drafts. Several
' handlers set the shared declare32.typpar before creating a frmpartab, so that one form serves
' several parameter tables. The draft handlers work together: brouillon_enreg stores the current
' entry, and brouillon_lire uses recupdebenef to fill a rendubloc with the drafts kept for the
' current practitioner and patient. The other handlers hand their work to the care form
' (FormSoin_Instance) or to routines defined elsewhere.
Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports DAO
Imports TransCAM.Formsoin
Imports System.Drawing.Printing
Imports TalroTia_Library
Imports System.IO.Directory
Imports System.Environment
Imports Fisigrille
Imports System.ServiceModel

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub affreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles affreg.Click
        ' Show then Activate brings the registration form to the front even when it is already
        ' open behind the main window.
        frmreg.Show()
        frmreg.Activate()
    End Sub

    Public Sub apprad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles apprad.Click
        fapprad.Show()
        fapprad.Activate()
    End Sub

    ''' <summary>
    ''' frmpartab picks its table from declare32.typpar, so the code sets the value before it
    ''' creates and shows the form. Setting i to Nothing only drops the local reference, and the
    ''' form stays open.
    ''' </summary>
    Public Sub aspoi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles aspoi.Click
        declare32.typpar = 7
        Dim i As New frmpartab
        i.Show()
        i = Nothing
    End Sub
    ''' <summary>
    ''' Same editor as aspoi with table value 17; the form reads the shared value when it is created
    ''' here.
    ''' </summary>
    Public Sub aspom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles aspom.Click
        declare32.typpar = 17
        Dim i As New frmpartab
        i.Show()
        i = Nothing
    End Sub
    Public Sub assinst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles assinst.Click
        Dim reponse As Integer
        Dim Z As Integer
        ' The installer replaces the running program, so TransCAM quits on Yes and nothing happens
        ' on No.
        reponse = MsgBox("Attention vous allez quitter TransCAM pour lancer cette procédure" & vbLf & vbCr & "Etes-vous sur de vouloir poursuivre ?", MsgBoxStyle.YesNo)
        If reponse = MsgBoxResult.Yes Then
            ' When the program runs from the network share (its first 13 characters match the
            ' prefix), the installer is taken from the local C:\transcam folder instead of the
            ' share.
            If Strings.Left(My.Application.Info.DirectoryPath, 13) = "\\srv.example" Then
                ' Shell is called with Wait set to False, so it returns as soon as the installer
                ' starts. The End statement below then closes TransCAM straight away, without
                ' raising the forms' closing events, which frees the program's files for the
                ' installer.
                Z = Shell("C:\transcam\tcinst.exe", AppWinStyle.NormalFocus, False)
            Else
                ' In every other case the installer is taken from the folder that holds the
                ' program.
                Z = Shell(My.Application.Info.DirectoryPath & "\tcinst.exe", AppWinStyle.NormalFocus, False)
            End If
            End
        Else

        End If
    End Sub

    Public Sub banqmed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles banqmed.Click
        ' Table 3 gets its eight grid columns and widths here, before the form is shown, so the
        ' grid opens with this layout.
        declare32.typpar = 3
        Dim i As New frmpartab
        'Gère la presentation du tableau de saisie.
        i.dbgrid1.Columns.Add("NOM", "NOM")
        i.dbgrid1.Columns(0).Width = 80
        i.dbgrid1.Columns.Add("NOM BANQUE", "NOM BANQUE")
        i.dbgrid1.Columns(1).Width = 133
        i.dbgrid1.Columns.Add("C.Banque", "C.Banque")
        i.dbgrid1.Columns(2).Width = 60
        i.dbgrid1.Columns.Add("Guichet", "Guichet")
        i.dbgrid1.Columns(3).Width = 60
        i.dbgrid1.Columns.Add("Compte", "Compte")
        i.dbgrid1.Columns(4).Width = 133
        i.dbgrid1.Columns.Add("clé", "clé")
        i.dbgrid1.Columns(5).Width = 20
        i.dbgrid1.Columns.Add("domiciliation", "domiciliation")
        i.dbgrid1.Columns(6).Width = 80
        i.dbgrid1.Columns.Add("Compte compta", "Compte compta")
        i.dbgrid1.Columns(7).Width = 80
        ' Each column shows the field of the editor's query at its place (else the grid adds the
        ' fields after these columns, and what is typed in these is not saved).
        Dim champs() As String = {"nom", "nombanque", "codebanque", "codeguichet", "numerodecompte", "cle", "domiciliation", "comptecomptable"}
        ' k runs from 0 to 7, matching the eight columns added above and the eight names in
        ' champs.
        For k As Integer = 0 To 7
            i.dbgrid1.Columns(k).DataPropertyName = champs(k)
        Next
        i.Show()
        i = Nothing
    End Sub

    Public Sub bonexam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bonexam.Click
        ' The exam voucher needs a current patient (benec not zero), or the handler stops after
        ' the message.
        If benec = 0 Then
            MsgBox("Pas de patient en cours pour le bon d'examen : Choisissez un patient ou bien lisez une carte VITALE")
            Exit Sub
        End If
        ' The RTF parameters are set before edit_rtf fills the modlbe.rtf template into be.rtf.
        set_parametres_rtf()
        edit_rtf(False, "modlbe.rtf", "be.rtf")
    End Sub

    Public Sub brouillon_enreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles brouillon_enreg.Click
        Dim r As Integer
        ' The status code returned by the draft store is not checked here.
        r = stockage_saisie_brouillon()
    End Sub

    Public Sub brouillon_lire_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles brouillon_lire.Click
        Dim phrase As String
        Dim i As Integer
        Dim retour As Boolean
        Dim r As New rendubloc
        'On recupere la patientele
        retour = recupdebenef(r)
        'On affiche les beneficiaires
        r.dbgrid1.Columns.Add("NOM", "NOM")
        r.dbgrid1.Columns.Add("PRENOM", "PRENOM")
        r.dbgrid1.Columns.Add("N.F.F.", "NFF")
        r.dbgrid1.Columns.Add("Date de naissance", "DTNES")
        r.dbgrid1.Columns.Add("Code lecture VITALE", "COLEC")
        r.dbgrid1.Columns.Add("Date lecture", "DATLEC")
        r.dbgrid1.Columns.Add("Adresse Ligne 1", "ADR1")
        r.dbgrid1.Columns.Add("Adresse Ligne 2", "ADR2")
        r.dbgrid1.Columns.Add("Code Postal", "CP")
        r.dbgrid1.Columns.Add("Ville", "VILLE")
        r.dbgrid1.Columns.Add("Eléments spéciaux", "ELTSP")
        r.dbgrid1.Columns.Add("Date de mise à jour", "DATMAJ")
        r.nomficherendu = Net_Path & "\repdbk.tmp"
        r.critere_sortie = 7
        r.combo = 1
        ' Show is not modal, so this handler returns while the draft list stays open.
        r.Show()
    End Sub

    ''' <summary>
    ''' The drafts that Ouvrir Brouillon lists: those of the current practitioner for the patient on the
    ''' sheet (a draft stored replaces the patient's earlier one), with the fields its columns show:
    ''' NFF the draft's number, NOM and PRENOM. False when there is none.
    ''' </summary>
    Private Function recupdebenef(ByVal r As rendubloc) As Boolean
        ' A QueryDef with an empty name is temporary and is not saved in the draft database. The
        ' two typed parameters filter by practitioner and by patient.
        Dim qdf As DAO.QueryDef = TransCAM_Library.accesbd32.base_brouillon.CreateQueryDef("", "PARAMETERS pprat Long, ppat Long; select SDES_CODE as NFF, sdes_nompatient as NOM, sdes_prenompatient as PRENOM from brouillon_DES where SDES_code_praticien=[pprat] and SDES_nopatient=[ppat]")
        qdf.Parameters("pprat").Value = identtableprat
        ' The patient's number as the draft's store takes it: 0 for a patient not in the base.
        Dim patient As structures_publiques_cartevitale.donnpatass = TransCAM_Library.structures_publiques_librairie.interface_librairie.getInfosPatientBase()
        ' If() evaluates only the chosen branch, so identPatient is read only when a patient
        ' exists. A patient not in the base gives 0.
        qdf.Parameters("ppat").Value = If(patient Is Nothing, 0, patient.identPatient)
        ' A snapshot is a read-only copy, which is enough to fill the list.
        Dim rs As DAO.Recordset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        For Each champ As String In {"NFF", "NOM", "PRENOM"}
            r.beneficiaires.Columns.Add(champ)
        Next
        Do Until rs.EOF
            ' NOM and PRENOM go through videsinull. NFF is added as it is read.
            r.beneficiaires.Rows.Add(rs.Fields("NFF").Value, videsinull(rs.Fields("NOM")), videsinull(rs.Fields("PRENOM")))
            rs.MoveNext()
        Loop
        rs.Close()
        ' True as soon as at least one draft was found.
        Return r.beneficiaires.Rows.Count > 0
    End Function
    ''' <summary>
    ''' Has no Handles clause and no event arguments, so it runs only when called directly.
    ''' </summary>
    Private Sub cartfen_Click()
        demarrersimulateur()
    End Sub

    Public Sub choipat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles choipat.Click
        ' typrpat is cleared, and the form's loading flag is set, before the patient form opens.
        typrpat = False
        patFrm = My.Forms.frmpatient
        patFrm.isLoadingPatientInfos = True
        ' ShowDialog fails on a form that is already visible, so the shared form is hidden first.
        patFrm.Hide()
        patFrm.ShowDialog()
        ' ShowDialog blocks until the patient form closes, so the reference is cleared only
        ' afterwards.
        patFrm = Nothing
    End Sub

    Public Sub correspAgc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles correspAgc.Click
        ' Table value 19 for the same shared parameter editor.
        declare32.typpar = 19
        Dim i As New frmpartab
        i.Show()
        i = Nothing
    End Sub


    Public Sub createacte_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles createacte.Click
        Dim reponse As Integer
        ' A current practitioner (situec not zero) is required, and then two confirmations must
        ' both be answered Yes.
        If situec = 0 Then
            MsgBox("Pas de praticien en cours ... Réessayez plus tard")
        Else
            reponse = MsgBox("ATTENTION !!!!" & vbLf & vbCr & "Vous entrez dans une fonction de paramétrage de tables de référence du logiciel" & vbLf & vbCr & "La mise à jour de ces tables peut entrainer des incohérences, voire des dysfonctionnements du logiciel" & vbLf & vbCr & "ATTENTION !!!" & vbLf & vbCr & "Contactez le service technique TransCAM avant utilisation de ces fonctions", MsgBoxStyle.YesNo)
            If reponse = MsgBoxResult.No Then
                Exit Sub
            Else
                reponse = MsgBox("ATTENTION !!!!" & vbLf & vbCr & "Nous déclinons toute responsabilité en cas de mauvaise utilisation de ce paramétrage" & vbLf & vbCr & "Voulez-vous absolument continuer ?", MsgBoxStyle.YesNo)
                If reponse = MsgBoxResult.No Then
                    Exit Sub
                Else

                    ' After the quick NGAP act update, the care form loads a new document.
                    afficherMiseAJourExpressActeNGAP()

                    If Not FormSoin_Instance.loadnewdoc() Then
                    End If
                End If
            End If
        End If
    End Sub
    Public Sub createacteccam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles createacteccam.Click
        Dim creec As New FormCreateActeCCAM
        ' creationALaVolee is set before the modal dialog opens, and the reference is dropped once
        ' the dialog closes.
        creec.creationALaVolee = False
        creec.ShowDialog()
        creec = Nothing
    End Sub

    Public Sub DRErecann_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DRErecann.Click
        envoyerDreAnnulation()
    End Sub

    Public Sub enregfse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enregfse.Click
        ' The care form's save is started only when its own button is enabled, so the menu cannot
        ' save when that button would refuse.
        If FormSoin_Instance.enregreg.Enabled = True Then
            FormSoin_Instance.enregreg_Click(Nothing, New EventArgs)
        End If
    End Sub
End Class
