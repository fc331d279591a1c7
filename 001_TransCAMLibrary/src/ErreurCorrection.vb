' Shows a dialog for marking the selected row of the ErreursTrans error grid as corrected, with a
' timestamp and a comment. On load it copies the row's cells into the labels, the checkbox and the
' comment box, and it reads a number in brackets from the first cell to look up a stockage_des
' record and show the patient's regime label. On confirm it saves the result through
' interface_entree_Transmission.setErreurTraitee and writes the same values back into the grid
' row. The caller must set erreurstrans before the form loads.
Imports System.Math
Public Class ErreurCorrection
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Number parsed from the brackets in column 0; it stays 0 when no brackets are found, and
	''' Command3 passes it on.
	''' </summary>
	Dim jcnofse As Integer
    ''' <summary>
    ''' Correction date: set when the box is checked or taken from column 4 on load, then sent to
    ''' setErreurTraitee.
    ''' </summary>
    Dim PDateCorr As Date
    Public erreurstrans As ErreursTrans
	Private Sub cCorr_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cCorr.CheckStateChanged
		If cCorr.CheckState Then
			' Today's date and the current time are joined into a string and converted implicitly
			' to a Date; unchecking leaves PDateCorr unchanged.
			PDateCorr = CStr(Today) & " " & CStr(TimeOfDay)
			cCorr.Text = "Corrigée le " & CStr(PDateCorr)
		Else
			cCorr.Text = "Corrigée"
		End If
	End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Works on the first selected row by index; columns 3, 4 and 5 hold the corrected flag,
        ' the date and the comment.
        Call interface_entree_Transmission.setErreurTraitee(erreurstrans.Listeerreur.SelectedRows(0).Index, cCorr.Checked, PDateCorr, cComm.Text)
        If cCorr.Checked Then
            erreurstrans.Listeerreur.SelectedRows(0).Cells(3).Value = "Oui"
            erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value = CStr(PDateCorr)
        Else
            erreurstrans.Listeerreur.SelectedRows(0).Cells(3).Value = "Non"
            erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value = ""
        End If
		If cComm.Text IsNot Nothing Then
            erreurstrans.Listeerreur.SelectedRows(0).Cells(5).Value = cComm.Text
		End If
		Me.Close()
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Call Strfse.VisualiserActes(jcnofse, True)
	End Sub
	Private Sub ErreurCorrection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'Ce code semble très bien fonctionner... J'ai été surpris... Donc on le garde
		Dim jcsqle As String
        Dim jcrst As DAO.Recordset
		' The position is stored in twips in the erreurstrans section of the ini file and defaults
		' to 0 when absent.
		Me.Top = mimpgrid._TwipsToPixelsY(declare32.GetPrivateProfileint("erreurstrans", "corrtop", 0, tcecini))
		Me.Left = mimpgrid._TwipsToPixelsX(declare32.GetPrivateProfileint("erreurstrans", "corrleft", 0, tcecini))
        If erreurstrans.Listeerreur.SelectedRows.Count > 0 Then
            Me.Label1.Text = Me.Label1.Text & erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value
            Me.Command3.Visible = False
            Me.Label6.Text = ""
            If InStr(1, erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value, "[") > 0 Then
                ' Takes everything after "[" except the last character: for "abc [123]", "[" is at
                ' 5 and the length is 9, so Mid reads 3 characters from position 6, giving "123".
                jcnofse = Val(Mid(erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value, InStr(1, erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value, "[") + 1, Len(erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value) - InStr(1, erreurstrans.Listeerreur.SelectedRows(0).Cells(0).Value, "[") - 1))
                If jcnofse > 0 Then
                    Me.Command3.Visible = True
                    ' Values below 1000000 are matched against sdes_code, and larger ones against
                    ' sdes_no_fact_tla.
                    If jcnofse < 1000000 Then
                        jcsqle = "select * from stockage_des where sdes_code=" & jcnofse
                    Else
                        jcsqle = "select * from stockage_des where sdes_no_fact_tla=" & jcnofse & ""
                    End If
                    jcrst = bdd.OpenRecordset(jcsqle, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    ' EOF and BOF both true means no record, so Label6 stays empty.
                    If Not (jcrst.EOF And jcrst.BOF) Then
                        Me.Label6.Text = interface_librairie.getLibelleRegimePatient(jcrst.Fields("sdes_nopatient").Value)
                    End If
                    jcrst.Close()
                End If
            End If
            Me.Label2.Text = Me.Label2.Text & erreurstrans.Listeerreur.SelectedRows(0).Cells(1).Value
            Me.Label3.Text = Me.Label3.Text & erreurstrans.Listeerreur.SelectedRows(0).Cells(2).Value
            ' Setting CheckState fires cCorr_CheckStateChanged, which sets PDateCorr to now; a
            ' non-empty column 4 then replaces it with the stored date.
            If erreurstrans.Listeerreur.SelectedRows(0).Cells(3).Value = "Oui" Then
                Me.cCorr.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.cCorr.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value IsNot Nothing Then
                If CStr(erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value) = "" Then
                    Me.cCorr.Text = "Corrigée"
                Else
                    Me.cCorr.Text = "Corrigée le " & erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value
                    PDateCorr = CDate(erreurstrans.Listeerreur.SelectedRows(0).Cells(4).Value)
                End If
            End If
            If erreurstrans.Listeerreur.SelectedRows(0).Cells(5).Value IsNot Nothing Then
                Me.cComm.Text = erreurstrans.Listeerreur.SelectedRows(0).Cells(5).Value
            End If
            If erreurstrans.Listeerreur.SelectedRows(0).Cells(6).Value IsNot Nothing Then
                Me.Label5.Text = Me.Label5.Text & erreurstrans.Listeerreur.SelectedRows(0).Cells(6).Value
            End If
        End If
    End Sub
	Private Sub ErreurCorrection_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the position in twips so the next load reopens the form at the same place.
        Call WritePrivateProfileString("erreurstrans", "corrtop", Trim(Str(mimpgrid._PixelsToTwipsY(Me.Top))), tcecini)
        Call WritePrivateProfileString("erreurstrans", "corrleft", Trim(Str(mimpgrid._PixelsToTwipsX(Me.Left))), tcecini)
	End Sub
End Class
