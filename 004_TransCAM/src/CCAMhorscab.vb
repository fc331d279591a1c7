' Lets the user pick a CCAM file when the form loads, read it through mdetailCCAM.lecturefichier
' with the two text box values, and then save the checked ListView rows. Load stores the chosen
' path in nomfichierccam, which Command1 requires to be non-empty and to exist on disk. Command1
' clears the public flag actccamarret before each read, and Command2 sets it. Command3 writes each
' checked row to ActesCCAM and to CCAM_Praticien, then closes the form. When no usable file is
' chosen, Timer1 closes the form on its next tick.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class CCAMhorscab
	Inherits System.Windows.Forms.Form
	
	Public actccamarret As Boolean
	Dim rs As DAO.Recordset
	Dim nomfichierccam As String
	
	
	''' <summary>
	''' While the read runs, only Command2 is enabled. Afterwards Command1 and Command3 are enabled
	''' again and Command2 is disabled.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If nomfichierccam <> "" And Dir(nomfichierccam) <> "" Then
            actccamarret = False
            Command1.Enabled = False
            Command2.Enabled = True
            Command3.Enabled = False
            mdetailCCAM.lecturefichier(nomfichierccam, Trim(Text1.Text), Trim(Text2.Text))
            Command1.Enabled = True
            Command2.Enabled = False
            Command3.Enabled = True
        End If
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		actccamarret = True
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		' Sub-item columns are read as 0 code, 1 label, 2 grouping code, 3 unit price.
		For i As Integer = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Checked Then
                rs = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & Replace(ListView1.Items(i).Text, "'", "''") & "'")
                ' Upsert by act code: an existing row is edited, and a missing one is created with
                ' the code.
                If Not rs.EOF Then
                    rs.Edit()
                Else
                    rs.AddNew()
                    rs.Fields("codeacteccam").Value = ListView1.Items(i).Text
                End If
                rs.Fields("libelle").Value = ListView1.Items(i).SubItems(1).Text

                ' A missing or empty price column becomes "0", so CDbl below does not fail on an
                ' empty string.
                If ListView1.Items(i).SubItems.Count <= 3 OrElse ListView1.Items(i).SubItems(3).Text = "" Then
                    If ListView1.Items(i).SubItems.Count > 3 Then
                        ListView1.Items(i).SubItems(3).Text = "0"
                    Else
                        ListView1.Items(i).SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "0"))
                    End If
                End If

                rs.Fields("PrixUnitaire").Value = CDbl(ListView1.Items(i).SubItems(3).Text)
                rs.Fields("coderegroupement").Value = ListView1.Items(i).SubItems(2).Text
                rs.Update()
                rs.Close()
                rs = Nothing

                ' A match needs the same practitioner, code and amount rounded to two decimals,
                ' with activity "1" and phase "0". For example, 12.5 is formatted as "12.50" and
                ' compared as 12.5. A new row stores the label as both short and long text.
                Dim rs1 As DAO.Recordset = CCAM_db.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & " and code_acte = '" & Replace(ListView1.Items(i).Text, "'", "''") & "' and montant = " & Mt2SQl(CDec(VB6.Format(CDbl(ListView1.Items(i).SubItems(3).Text), "0.00"))) & " and activite = '1' and phase = '0' ")
                If rs1.EOF Then
                    rs1.AddNew()
                    rs1.Fields("idps").Value = identtableprat
                    rs1.Fields("code_acte").Value = ListView1.Items(i).Text
                    rs1.Fields("libelle").Value = ListView1.Items(i).SubItems(1).Text
                    rs1.Fields("libelle_long").Value = ListView1.Items(i).SubItems(1).Text
                    rs1.Fields("montant").Value = CDbl(VB6.Format(CDbl(ListView1.Items(i).SubItems(3).Text), "0.00"))
                    rs1.Fields("activite").Value = "1"
                    rs1.Fields("phase").Value = "0"
                    rs1.Fields("acteperso").Value = True
                    rs1.Update()
                Else
                    rs1.Edit()
                    rs1.Fields("acteperso").Value = True
                    rs1.Update()
                End If
                rs1.Close()
                rs1 = Nothing
            End If
		Next 
		Me.Close()
	End Sub
	
	Private Sub CCAMhorscab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		
		' If the CCAM database fails to open, the user sees a message and the form closes before
		' any file dialog is shown.
		If CCAM_Init(tcecini, "general", "baseccam") = False Then
			MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "TransCAM")
			Me.Close()
			Exit Sub
		End If
		nomfichierccam = ""
        With Me.dlgCommonDialogOpen
            .FileName = "cam*.*"
            .Filter = "Fichiers CCAM|cam*.*"
            .InitialDirectory = My.Application.Info.DirectoryPath
            ' Cancel, a 32755 error, an empty name or a file that does not exist all return before
            ' nomfichierccam is set, and the timer closes the form.
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Timer1.Enabled = True : Exit Sub
            If Err().Number = 32755 Then
                Timer1.Enabled = True
                Exit Sub
            End If
            If Len(.FileName) = 0 Then
                Timer1.Enabled = True : Exit Sub
            Else
                If Dir(.FileName) = "" Then
                    Timer1.Enabled = True : Exit Sub
                End If
            End If
            nomfichierccam = .FileName
        End With
	End Sub
	
	'UPGRADE_WARNING: Event CCAMhorscab.Resize may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub CCAMhorscab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' The form is kept to at least 3000 by 9000 twips. For example, at a height of 5000 twips
		' the list is 3300 twips tall, and the label and Command3 sit at 4000 twips.
		If VB6.PixelsToTwipsY(Me.Height) < 3000 Then
			Me.Height = VB6.TwipsToPixelsY(3000)
		End If
		If VB6.PixelsToTwipsX(Me.Width) < 9000 Then
			Me.Width = VB6.TwipsToPixelsX(9000)
		End If
		ListView1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 1700)
		ListView1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 300)
		Label1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 1000)
		Command3.Top = Label1.Top
	End Sub
	
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Me.Close()
	End Sub
End Class
