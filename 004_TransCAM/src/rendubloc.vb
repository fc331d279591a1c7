Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The list that Fichier > Ouvrir Brouillon shows: the drafts that recupdebenef found, one row
''' each, in the columns its caller adds (a caption and the name of the field shown under it). A
''' double click on a row reads that draft back into the care sheet.
''' </summary>
Friend Class rendubloc
	Inherits System.Windows.Forms.Form

	Public WithEvents dbgrid1 As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
		.AutoGenerateColumns = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
	' The rows that recupdebenef found; the field NFF is the draft's number.
	Public beneficiaires As New DataTable
	' As the caller gives them: the file of the list's answer, how the list is left, its kind.
	Public nomficherendu As String
	Public critere_sortie As Short
	Public combo As Short

	Public Sub New()
		Text = "Brouillons"
		Size = New Size(900, 300)
		Controls.Add(dbgrid1)
	End Sub

	Private Sub rendubloc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		For Each colonne As DataGridViewColumn In dbgrid1.Columns
			colonne.DataPropertyName = colonne.HeaderText
			colonne.HeaderText = colonne.Name
		Next
		dbgrid1.DataSource = beneficiaires
	End Sub

	Private Sub dbgrid1_CellDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As DataGridViewCellEventArgs) Handles dbgrid1.CellDoubleClick
		If eventArgs.RowIndex < 0 Then Exit Sub
		Interface_entree_librairie.charger_brouillon(CInt(beneficiaires.Rows(eventArgs.RowIndex)("NFF")))
		Close()
	End Sub
End Class
