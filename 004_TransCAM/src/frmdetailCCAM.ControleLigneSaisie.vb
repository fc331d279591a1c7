Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM_Library

Partial Friend Class frmdetailCCAM

    ''' <summary>
    ''' Checks the codes of CCAM row indexEcran: the act has to exist in the CCAM reference at the
    ''' date of the acts, activity and phase have to be numbers. A field in error is shown red;
    ''' avecMessage also names them.
    ''' </summary>
    Sub DETCCAM_ControleLigneSaisie(ByVal indexEcran As Short, ByVal avecMessage As Boolean)
        Dim erreurs As String = ""
        If indexEcran = indexAjoutCCAM Then Exit Sub
        If Trim(ccam(indexEcran).Text) <> "" And IsDate(datprest(0).Text) Then
            marquerChamp(ccam(indexEcran), interface_entree_CCAM.CCAM_ActeExiste(CDate(datprest(0).Text), Trim(ccam(indexEcran).Text)), "acte", erreurs)
        End If
        marquerChamp(act(indexEcran), act(indexEcran).Text = "" Or IsNumeric(act(indexEcran).Text), "activité", erreurs)
        marquerChamp(ph(indexEcran), ph(indexEcran).Text = "" Or IsNumeric(ph(indexEcran).Text), "phase", erreurs)
        If avecMessage And erreurs <> "" Then
            MsgBox("Ligne " & (indexEcran + 1) & " :" & erreurs, MsgBoxStyle.Exclamation, "TransCAM")
        End If
    End Sub

    Private Sub marquerChamp(ByVal c As System.Windows.Forms.TextBox, ByVal correct As Boolean, ByVal nom As String, ByRef erreurs As String)
        If correct Then
            c.ForeColor = System.Drawing.SystemColors.WindowText
        Else
            c.ForeColor = System.Drawing.Color.Red
            erreurs = erreurs & " " & nom & " invalide"
        End If
    End Sub

    ''' <summary>
    ''' The other data of the line being detailed (FrameInfos): where the acts were done, the
    ''' FINESS number and the care network; DET_StockageTravail keeps them back in the line.
    ''' </summary>
    Public Sub DET_Affichagecomplementaire()
        If saisiefse(indc).lieuexec = 1 Then Option1.Checked = True Else Option2.Checked = True
        NoFINESS.Text = saisiefse(indc).lieuexercice
        IdFiliere.Text = saisiefse(indc).identreseau
    End Sub

    ''' <summary>
    ''' The tab order of the CCAM rows: row after row, each in the order of its columns.
    ''' </summary>
    Public Sub DET_DefinirTabindex()
        Dim c As Integer
        Dim k As Integer
        For c = 0 To nbLignesSaisieCCAM - 1
            k = 0
            For Each champ As System.Windows.Forms.Control In New System.Windows.Forms.Control() {RE(c), SC(c), ccam(c), act(c), ph(c), dentccam(c), mod1(c), mod2(c), mod3(c), mod4(c), just1(c), qdccam(c), puccam(c), mtccam(c), epccam(c), epdateccam(c), brccam(c), tauxrccam(c), crccam(c), caccam(c), PlusCCAM(c)}
                champ.TabIndex = RE(0).TabIndex + c * 21 + k
                k = k + 1
            Next
        Next c
    End Sub

    ' OK: the library checks the detail (CCAM, performer, NGAP) and, when it holds, writes it back
    ' into the sheet's line (validerDetail); the detail then closes. Annuler is the form's cancel.
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim executant As New TransCAM_Library.Strfse.executant
        If Trim(Text1.Text) <> "" Then
            executant.numident = Microsoft.VisualBasic.Left(Text1.Text, 8)
            executant.cleident = Microsoft.VisualBasic.Right(Text1.Text, 1)
            executant.specia = Trim(FrmDetailsExecutant.specialite)
            executant.zonetarif = Trim(FrmDetailsExecutant.zoneTarifaire)
            executant.condexer = Trim(FrmDetailsExecutant.conditionExercice)
            executant.codeconv = Trim(Val(FrmDetailsExecutant.codeConvention))
            executant.RPPS = Trim(FrmDetailsExecutant.rpps)
            executant.structure_Renamed = Trim(FrmDetailsExecutant.numero_structure)
        End If
        If Interface_entree_librairie.validerDetail(CDate(datprest(0).Text), Option2.Checked, NoFINESS.Text, IdFiliere.Text, executant, radionbis.SelectedIndex) Then Me.Close()
    End Sub

    ' The details of the performer: speciality, tariff zone, conditions, RPPS, structure.
    Private Sub Bt_details_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bt_details.Click
        FrmDetailsExecutant.ShowDialog()
        If FrmDetailsExecutant.ExecutantCb.Text <> "" Then Combo1.Text = FrmDetailsExecutant.ExecutantCb.Text
        TextRPPS.Text = FrmDetailsExecutant.rpps
        Textstruc.Text = FrmDetailsExecutant.numero_structure
    End Sub
End Class
