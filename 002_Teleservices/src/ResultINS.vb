' Fills a result form with a patient's identity and, when a previous identity is given, shows the
' old value beside each field that changed. The constructor does all the work: it sets the current
' values, compares each field with the old record, and makes the old-value labels visible only on
' a difference. It then lists every identifier history entry in a grid. Option Compare Text makes
' the string comparisons below case-insensitive, so "F" also matches "f".
Option Compare Text

Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms.AxHost
Imports Teleservices.structures_publiques_generales
Imports Teleservices.Structures_publiques_services

Public Class ResultINS
    ''' <summary>
    ''' Nom de la commune d'un code INSEE. Aucun référentiel des communes n'est livré avec le
    ''' programme : le lieu de naissance s'affiche par son seul code.
    ''' </summary>
    Private Function getVilleFromCode(codeInsee As String) As String
        ' Always returns an empty string, so callers fall back to the raw code.
        Return ""
    End Function

    Public Sub New(patient As INDIVIDU_INS, oldINS As INDIVIDU_INS)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        lblNom.Text = patient.nom_naissance

        ' With no previous identity, every comparison below is equal and no old-value label
        ' appears.
        If oldINS Is Nothing Then oldINS = patient
        If patient.nom_naissance <> oldINS.nom_naissance Then
            lblAncienNom.Text = oldINS.nom_naissance
            lblAncienNom.Visible = True
        End If

        lblPrenoms.Text = patient.prenoms
        If patient.prenoms <> oldINS.prenoms Then
            ' An empty old prenoms falls back to the single prenom field, and this writes back
            ' into the passed object.
            If videsinothing(oldINS.prenoms).Length = 0 Then oldINS.prenoms = oldINS.prenom
            lblAnciensPrenoms.Text = oldINS.prenoms
            lblAnciensPrenoms.Visible = True
        End If

        If patient.sexe = "F" Then
            lblSexe.Text = "Femme"
        End If

        lblDateNaissance.Text = CDate(patient.DateNaissance).ToString("dd/MM/yyyy")
        ' Because the city lookup is empty, a code such as "75056" displays as " (75056)".
        If patient.LieuNaissance <> "" Then lblLieuNaissance.Text = getVilleFromCode(patient.LieuNaissance) & " (" & patient.LieuNaissance & ")"

        ' Comparing the formatted dates ignores any time-of-day difference.
        If CDate(patient.DateNaissance).ToString("dd/MM/yyyy") <> CDate(oldINS.DateNaissance).ToString("dd/MM/yyyy") Then
            lblAncienneDateNaiss.Text = CDate(oldINS.DateNaissance).ToString("dd/MM/yyyy")
            lblAncienneDateNaiss.Visible = True
        End If
        If lblLieuNaissance.Text = "" Then lblLieuNaissance.Text = patient.LieuNaissance

        Dim ancienLieu As String
        If patient.LieuNaissance <> oldINS.LieuNaissance Then
            ancienLieu = getVilleFromCode(oldINS.LieuNaissance)
            If videsinothing(ancienLieu).Length = 0 Then
                ancienLieu = oldINS.LieuNaissance
                ' Shows "Inconnu" when the old birthplace code is also empty.
                If videsinothing(ancienLieu).Length = 0 Then ancienLieu = "Inconnu"
            Else
                ancienLieu = ancienLieu & " (" & oldINS.LieuNaissance & ")"
            End If
            lblAncienLieuNaiss.Text = ancienLieu
            lblAncienLieuNaiss.Visible = True
        End If

        lblOID.Text = patient.ins_histo(0).OID
        ' The guard is needed because Last() throws on an empty OID.
        If patient.ins_histo(0).OID.Length = 0 Then
            lblNIA.Visible = False
        Else
            lblNIA.Visible = (patient.ins_histo(0).OID.Last() = "9")
        End If
        lblNIR.Text = patient.ins_histo(0).num_identifiant & patient.ins_histo(0).cle
        lbl_status.Text = patient.code & "-" & patient.libelle

        ' The first history entry, which also fills the labels above, is listed in the grid with
        ' the rest.
        For Each insHisto As INS In patient.ins_histo
            GridINS.Rows.Add(insHisto.OID, insHisto.num_identifiant, insHisto.cle)
        Next

        GB_Doc.Visible = True
        lblDoc.Text = patient.TypeValidation
    End Sub

    Private Sub ResultINS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
