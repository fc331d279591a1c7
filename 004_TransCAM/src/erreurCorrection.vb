' Shows the transmission error selected in the ErreursTrans grid and lets the user mark it
' corrected, with a timestamp and a comment. On load it reads the selected row's cells and takes a
' number from between square brackets in the first cell. It uses that number to find a stored
' record and the patient's regime label, and to enable the acts button. The OK button saves the
' choice through setErreurTraitee and copies it back into the same row. erreurstrans must be set
' before Load runs.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Teleservices
Imports TransCAM_Library
Friend Class ErreurCorrection
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Number parsed from the first cell; it stays 0 when there is no bracket, which keeps Command3
    ''' hidden.
    ''' </summary>
    Private jcnofse As Integer
    ''' <summary>
    ''' Correction timestamp, set when the box is checked or parsed from cell 4 on load, then passed
    ''' to setErreurTraitee.
    ''' </summary>
    Private PDateCorr As Date
    Public erreurstrans As TransCAM_Library.ErreursTrans
	Private Sub cCorr_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cCorr.CheckStateChanged
		If cCorr.CheckState Then
			' Under Option Strict Off, the joined date and time string is converted implicitly to
			' Date. Each check refreshes the timestamp.
			PDateCorr = Today & " " & TimeOfDay
			cCorr.Text = "Corrigée le " & PDateCorr
		Else
			cCorr.Text = "Corrigée"
		End If
	End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' The selected row's index identifies the error, so a row must still be selected. Cells 3,
        ' 4 and 5 (flag, date, comment) are then updated so the grid matches what was saved
        ' without a reload.
        Call TransCAM_Library.interface_entree_Transmission.setErreurTraitee(erreurstrans.getListeErreur().SelectedRows(0).Index, cCorr.Checked, PDateCorr, cComm.Text)
        If (cCorr.Checked) Then
            erreurstrans.getListeErreur().SelectedRows(0).Cells(3).Value = "Oui"
            erreurstrans.getListeErreur().SelectedRows(0).Cells(4).Value = CStr(PDateCorr)
        Else
            erreurstrans.getListeErreur().SelectedRows(0).Cells(3).Value = "Non"
            erreurstrans.getListeErreur().SelectedRows(0).Cells(4).Value = ""
        End If
        If (Not cComm.Text Is Nothing) Then
            erreurstrans.getListeErreur().SelectedRows(0).Cells(5).Value = cComm.Text
        End If
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Only reachable when jcnofse is above 0, because Load shows the button only then.
        Call TransCAM_Library.Strfse.VisualiserActes(jcnofse, True)
    End Sub

    Private Sub ErreurCorrection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim LibRegime As String
        ' The position is stored in twips in the erreurstrans section, and 0 is used when the key
        ' is absent.
        Me.Top = ImprimanteUtil._TwipsToPixelsY(DeclareCS32.GetPrivateProfileInt("erreurstrans", "corrtop", 0, structures_publiques_generales.tcecini))
        Me.Left = ImprimanteUtil._TwipsToPixelsX(DeclareCS32.GetPrivateProfileInt("erreurstrans", "corrleft", 0, structures_publiques_generales.tcecini))
        If erreurstrans.getListeErreur.SelectedRows.Count > 0 Then
            Label1.Text = Label1.Text & erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value
            Command3.Visible = False
            Label6.Text = ""
            If InStr(1, CStr(erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value), "[") > 0 Then
                ' The length Len - pos - 1 drops the last character, which is meant to be a
                ' closing bracket. Example: for "Erreur [1234]", "[" is at 8 and Len is 13, so Mid
                ' takes 4 characters from 9, giving 1234.
                jcnofse = Val(Mid(erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value, InStr(1, erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value, "[") + 1, Len(erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value) - InStr(1, erreurstrans.getListeErreur.SelectedRows(0).Cells(0).Value, "[") - 1))
                If jcnofse > 0 Then
                    Command3.Visible = True
                    Dim Rs As DAO.Recordset
                    Dim sql As String
                    ' Values below 1,000,000 are matched against sdes_code, and larger ones
                    ' against sdes_no_fact_tla.
                    If jcnofse < 1000000 Then
                        sql = "select * from stockage_des where sdes_code=" & jcnofse
                    Else
                        sql = "select * from stockage_des where sdes_no_fact_tla=" & jcnofse & ""
                    End If
                    Rs = accesbd32.bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot, structures_publiques_generales.dbOptions)
                    ' EOF and BOF both true means no row matched, so Label6 stays empty.
                    If Rs.EOF And Rs.BOF Then
                    Else
                        sql = "select * from patient where identifiant=" & Rs.Fields("sdes_nopatient").Value
                        Dim Rsdos As DAO.Recordset = patient_base.base_patient.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot, structures_publiques_generales.dbOptions)
                        If (Rsdos.EOF And Rsdos.BOF) Then
                            Label6.Text = "Regime patient inconnu"
                        Else
                            ' Null fields become an empty string or zero before the label lookup.
                            LibRegime = Interface_entree_librairie.get_libelle_regime(fonctionsCommunes.videsinull(Rsdos.Fields("regime")), fonctionsCommunes.zerosinull(Rsdos.Fields("caissegest")), fonctionsCommunes.videsinull(Rsdos.Fields("centregest")), True)
                            Label6.Text = LibRegime
                        End If
                        Rsdos.Close()
                    End If
                    Rs.Close()
                End If
            End If
            Label2.Text = Label2.Text & erreurstrans.getListeErreur.SelectedRows(0).Cells(1).Value
            Label3.Text = Label3.Text & erreurstrans.getListeErreur.SelectedRows(0).Cells(2).Value
            ' Setting CheckState fires cCorr_CheckStateChanged, which stamps the current time. The
            ' cell 4 block below then replaces that text and date with the stored value when there
            ' is one.
            If (erreurstrans.getListeErreur.SelectedRows(0).Cells(3).Value = "Oui") Then
                Me.cCorr.CheckState = CheckState.Checked
            Else
                Me.cCorr.CheckState = CheckState.Unchecked
            End If
            If (Not erreurstrans.getListeErreur.SelectedRows(0).Cells(4).Value Is Nothing) Then
                If (CStr(erreurstrans.getListeErreur.SelectedRows(0).Cells(4).Value) = "") Then
                    cCorr.Text = "Corrigée"
                Else
                    cCorr.Text = "Corrigée le " & erreurstrans.getListeErreur.SelectedRows(0).Cells(4).Value
                    ' If parsing fails, TryParse leaves PDateCorr at Date.MinValue.
                    Date.TryParse(CStr(erreurstrans.getListeErreur.SelectedRows(0).Cells(4).Value), PDateCorr)
                End If
            End If
            If (Not erreurstrans.getListeErreur.SelectedRows(0).Cells(5).Value Is Nothing) Then
                Me.cComm.Text = erreurstrans.getListeErreur.SelectedRows(0).Cells(5).Value
            End If
            If (Not erreurstrans.getListeErreur.SelectedRows(0).Cells(6).Value Is Nothing) Then
                Label5.Text = Label5.Text & erreurstrans.getListeErreur.SelectedRows(0).Cells(6).Value
            End If
        End If
    End Sub
    Private Sub ErreurCorrection_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Pixels are converted back to twips so that Load can restore the same position next time.
        Dim ctop As String = Trim(Str(ImprimanteUtil._PixelsToTwipsY(Me.Top)))
        Dim nouv As Integer = DeclareCS32.WritePrivateProfileString("erreurstrans", "corrtop", ctop, structures_publiques_generales.tcecini)
        ctop = Trim(Str(ImprimanteUtil._PixelsToTwipsX(Me.Left)))
        nouv = DeclareCS32.WritePrivateProfileString("erreurstrans", "corrleft", ctop, structures_publiques_generales.tcecini)
    End Sub
End Class
