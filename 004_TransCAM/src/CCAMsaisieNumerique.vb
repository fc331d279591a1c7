' Dialog that edits one numeric CCAM value at an effective date. The caller fills the public
' fields, then calls Afficher. Each edit of the value or date reruns VerifSaisie to enable or
' disable the save button. Saving passes the code, value and date text to interface_entree_CCAM
' and sets CCAM_ReferentielAsauver.
Option Compare Text

Imports TransCAM_Library

Friend Class CCAMsaisieNumerique
	Inherits System.Windows.Forms.Form
	
	Public code_ccam As String
	Public date_effet As Date
	Public libelle_origine As String
	Public valeur_origine As String
	''' <summary>
	''' Used both as the text box MaxLength and as the upper bound in VerifSaisie, so set it before
	''' Afficher; left at 0, every non-empty value is rejected.
	''' </summary>
	Public longueur_max As Integer
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
	
	Public Sub Afficher()
		Me.libelle.Text = libelle_origine
		Me.valeur.Text = valeur_origine
		Me.effet.Text = date_effet.ToString("dd/MM/yyyy")
		Me.valeur.SelectionStart = 0
		Me.valeur.SelectionLength = Len(Me.valeur.Text)
		Me.valeur.MaxLength = longueur_max
	End Sub
	
	
	Private Sub effet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles effet.TextChanged
		VerifSaisie()
	End Sub
	
	Private Sub effet_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles effet.KeyPress
        Interface_entree_librairie.conv_keyascii(eventArgs)
	End Sub
	
	Private Sub enreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enreg.Click
        ' Compared under Option Compare Text. An unchanged value closes without writing, even if
        ' the date was edited.
        If Me.valeur.Text = Me.valeur_origine Then
            Me.Close()
            Exit Sub
        End If
        interface_entree_CCAM.miseAJourManuelleValeurCCAM(Me.code_ccam, Me.valeur.Text, Me.effet.Text)
		CCAM_ReferentielAsauver = True
		Me.Close()
	End Sub
	
	Private Sub valeur_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles valeur.TextChanged
		VerifSaisie()
	End Sub
	
	Public Sub VerifSaisie()
        Dim anumerique As Boolean
        Dim ii As Short

        anumerique = True
        For ii = 1 To Len(Me.valeur.Text)
            If Not IsNumeric(Mid(Me.valeur.Text, ii, 1)) Then
                anumerique = False
            End If
        Next ii
        ' With longueur_max 3, "12a" and "1234" disable saving, while "123" with a valid date
        ' enables it.
        If (Not anumerique) Or Len(Me.valeur.Text) = 0 Or Len(Me.valeur.Text) > longueur_max Or Not IsDate(Me.effet.Text) Then
            Me.enreg.Enabled = False
        Else
            Me.enreg.Enabled = True
        End If
    End Sub

    Private Sub CCAMsaisieNumerique_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
