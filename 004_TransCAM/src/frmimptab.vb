' Shows the rows of an imported table in a checkable list and sends the user's choices to an
' update routine. The form's Tag picks the mode: "1" for the 'Complémentaires' table (conventions)
' and "2" for the 'Regroupements' table. Load restores the form's size and position from the
' tcecini profile file. Timer1 then sets up the columns and fills the list through the library's
' import, putting each row's 1-based line number in its Tag. The buttons read those numbers back
' with each row's tick, pass them to the update for the mode, and set resultat_frmimptab before
' closing. Option Compare Text makes the string Select Cases below ignore case.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmimptab
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' File passed to the import and shown in the caption; Load resets it to an empty string.
	''' </summary>
	Public fichier As String
	
	''' <summary>
	''' Applies only the ticked rows: lignesSelectionnees also sends the unticked ones, marked as
	''' not selected. resultat_frmimptab becomes 1 only after the user confirms; answering No leaves
	''' the form open.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If MsgBox("Confirmez-vous la mise à jour des éléments sélectionnés ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
			Select Case Me.Tag
				Case "1"
					interface_entree_reglement.traiteMAJconventionsGIE(lignesSelectionnees())
				Case "2"
					interface_entree_reglement.traitemajregroupementsGIE(lignesSelectionnees())
			End Select
            resultat_frmimptab = 1
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Ticks every row before building the list, so the update receives every line as selected. An
	''' empty list still calls the update, with no lines.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim i, reponse As Integer
		i = -1
		If MsgBox("Confirmez-vous la mise à jour complète de la table ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			' i starts at -1 and is raised before use, so it covers indices 0 to Count-1; with 3
			' rows it visits 0, 1 and 2.
			Do While i < ListView1.Items.Count - 1
				i = i + 1
				ListView1.Items(i).Checked = True
			Loop
			Select Case Me.Tag
				Case "1"
					interface_entree_reglement.traiteMAJconventionsGIE(lignesSelectionnees())
				Case "2"
					interface_entree_reglement.traitemajregroupementsGIE(lignesSelectionnees())
			End Select
            resultat_frmimptab = 1
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Closes with resultat_frmimptab at 0 and calls no update.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        resultat_frmimptab = 0
		Me.Close()
	End Sub
	
	''' <summary>
	''' Ticks every row without applying anything; the user still has to confirm with Command1.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Dim i, quelleligne As Integer
		For quelleligne = 0 To ListView1.Items.Count - 1
			ListView1.Items(quelleligne).Checked = True
		Next quelleligne
	End Sub
	
	''' <summary>
	''' Closes without any update but sets resultat_frmimptab to 1, the same value the two update
	''' buttons set.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		If MsgBox("Voulez-vous vraiment ignorer toutes les mises à jour ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            resultat_frmimptab = 1
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Unticks every row, the reverse of Command4.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Dim i, quelleligne As Integer
		For quelleligne = 0 To ListView1.Items.Count - 1
			ListView1.Items(quelleligne).Checked = False
		Next quelleligne
	End Sub
	
	''' <summary>
	''' Profile values are in twips and are converted to pixels. At 96 DPI (15 twips per pixel), the
	''' default width of 9735 twips gives 649 pixels.
	''' </summary>
	Private Sub frmimptab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		fichier = ""
        resultat_frmimptab = 0
		Me.Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "width", 9735, tcecini))
		Me.Height = VB6.TwipsToPixelsY(GetPrivateProfileint("imptab", "height", 5415, tcecini))
		Me.Top = VB6.TwipsToPixelsY(GetPrivateProfileint("imptab", "top", 1260, tcecini))
		Me.Left = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "left", 270, tcecini))
		' The wait cursor stays on during Wait(2) and is then reset to declare32.vbnormal.
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Wait(2)
		System.Windows.Forms.Cursor.Current = declare32.vbnormal
	End Sub
	
	Private Sub frmimptab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		
	End Sub
	
	''' <summary>
	''' Saves the bounds only in the Normal window state, so a minimized or maximized size is never
	''' written back. Each value is converted to twips to match what Load reads.
	''' </summary>
	Private Sub frmimptab_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim retour As Integer
		Dim chaine As String
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			chaine = Trim(Str(VB6.PixelsToTwipsX(Me.Width)))
			retour = WritePrivateProfileString("imptab", "width", chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsY(Me.Height)))
			retour = WritePrivateProfileString("imptab", "height", chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsY(Me.Top)))
			retour = WritePrivateProfileString("imptab", "top", chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(Me.Left)))
			retour = WritePrivateProfileString("imptab", "left", chaine, tcecini)
			' Column widths are keyed by mode, so "col1width1" and "col1width2" keep separate
			' layouts for the two tables.
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(0).Width)))
			retour = WritePrivateProfileString("imptab", "col1width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(1).Width)))
			retour = WritePrivateProfileString("imptab", "col2width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(2).Width)))
			retour = WritePrivateProfileString("imptab", "col3width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(3).Width)))
			retour = WritePrivateProfileString("imptab", "col4width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(4).Width)))
			retour = WritePrivateProfileString("imptab", "col5width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(5).Width)))
			retour = WritePrivateProfileString("imptab", "col6width" & Me.Tag, chaine, tcecini)
			chaine = Trim(Str(VB6.PixelsToTwipsX(ListView1.Columns.Item(6).Width)))
			retour = WritePrivateProfileString("imptab", "col7width" & Me.Tag, chaine, tcecini)
		End If
	End Sub
	
	''' <summary>
	''' Disabled first so the list is filled once per form. Filling happens here rather than in
	''' Load, after Me.Tag and fichier have been set. An unknown Tag leaves the columns and list
	''' untouched.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
		Select Case Me.Tag
			Case "1"
				With ListView1
					.Columns.Item(0).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col1width" & Me.Tag, 539, tcecini))
					.Columns.Item(1).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col2width" & Me.Tag, 1620, tcecini))
					.Columns.Item(2).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col3width" & Me.Tag, 1095, tcecini))
					.Columns.Item(3).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col4width" & Me.Tag, 1048, tcecini))
					.Columns.Item(4).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col5width" & Me.Tag, 2880, tcecini))
					.Columns.Item(5).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col6width" & Me.Tag, 2880, tcecini))
					.Columns.Item(6).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col7width" & Me.Tag, 2880, tcecini))
					.Columns.Item(4).TextAlign = System.Windows.Forms.HorizontalAlignment.Left
					.Columns.Item(0).Text = "Sel"
					.Columns.Item(1).Text = "Action"
					.Columns.Item(2).Text = "Signataire"
					.Columns.Item(3).Text = "Sélection"
					.Columns.Item(4).Text = "Libellé signataire"
					.Columns.Item(5).Text = "Libellé organisme"
					.Columns.Item(6).Text = "Type"
				End With
				Me.Text = "Importation table 'Complémentaires' (" & fichier & ")"
				' The import fills this list. Each record becomes one row, in order, numbered from
				' 1.
				Dim conventions As New List(Of frecord)
				ListView1.Items.Clear()
				Interface_entree_librairie.importtablecomplementairesGIE(CommonDialog1Open, bdd, fichier, conventions)
				For j As Integer = 0 To conventions.Count - 1
					With conventions(j)
						' The first record gets number 1 in its Tag, and lignesSelectionnees turns
						' that number back into numLigne.
						ajouterLigne(j + 1, libelleAction(.waction), .widentsignataire, .wcriteresecondaire, .wlibellesignataire, .wlibelleorganisme, .wtypeconvention)
					End With
				Next
			Case "2"
				With ListView1
					.Columns.Item(0).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col1width" & Me.Tag, 539, tcecini))
					.Columns.Item(1).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col2width" & Me.Tag, 1620, tcecini))
					.Columns.Item(2).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col3width" & Me.Tag, 1095, tcecini))
					.Columns.Item(3).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col4width" & Me.Tag, 1048, tcecini))
					.Columns.Item(4).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col5width" & Me.Tag, 2880, tcecini))
					.Columns.Item(5).Width = VB6.TwipsToPixelsX(GetPrivateProfileint("imptab", "col6width" & Me.Tag, 2880, tcecini))
					.Columns.Item(4).TextAlign = System.Windows.Forms.HorizontalAlignment.Left
					.Columns.Item(0).Text = "Sel"
					.Columns.Item(1).Text = "Action"
					.Columns.Item(2).Text = "Signataire"
					.Columns.Item(3).Text = "Sélection"
					.Columns.Item(4).Text = "Libellé Org.Comp."
					.Columns.Item(5).Text = "Libellé Org.Signat."
				End With
				Me.Text = "Importation table 'Regroupements' (" & fichier & ")"
				' Same pattern as mode 1, but with frecordc records and six columns instead of
				' seven.
				Dim regroupements As New List(Of frecordc)
				ListView1.Items.Clear()
				Interface_entree_librairie.importtableregroupementGIE(CommonDialog1Open, bdd, fichier, regroupements)
				For j As Integer = 0 To regroupements.Count - 1
					With regroupements(j)
						ajouterLigne(j + 1, libelleAction(.waction), .wAMC, .wcritsec, .wlibelleOC, .wlibelleOS)
					End With
				Next
			Case Else
		End Select
	End Sub

	''' <summary>
	''' One line of the file that the library's import read (its line number in the Tag, which the
	''' update reads back), with the action and the columns of its mode.
	''' </summary>
	Private Sub ajouterLigne(ByVal numero As Integer, ByVal ParamArray colonnes() As String)
		' The row's own text is empty because column 0 is the tick column; the given values fill
		' columns 1 onward as subitems.
		Dim liste As System.Windows.Forms.ListViewItem = ListView1.Items.Add("")
		liste.Tag = CStr(numero)
		For Each texte As String In colonnes
			liste.SubItems.Add(texte)
		Next
	End Sub

	''' <summary>
	''' Turns the one-letter action code into a label. An empty code counts as a creation, and
	''' Option Compare Text makes "m" match "M". An unknown code is shown as it stands.
	''' </summary>
	Private Function libelleAction(ByVal action As String) As String
		Select Case action
			Case "C", ""
				Return "Création"
			Case "S"
				Return "Suppression"
			Case "I"
				Return "Sans changement"
			Case "M"
				Return "Modification"
			Case Else
				Return action
		End Select
	End Function

	''' <summary>The lines as the library's update takes them: each one's number, ticked or not.</summary>
	Private Function lignesSelectionnees() As List(Of ligneSelectionnesCSV)
		Dim lignes As New List(Of ligneSelectionnesCSV)
		For Each item As System.Windows.Forms.ListViewItem In ListView1.Items
			' CInt relies on the Tag holding the number written by ajouterLigne.
			lignes.Add(New ligneSelectionnesCSV With {.estSelectionnee = item.Checked, .numLigne = CInt(item.Tag)})
		Next
		Return lignes
	End Function
End Class
