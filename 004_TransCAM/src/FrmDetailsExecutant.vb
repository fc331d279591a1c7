Option Strict Off
Option Explicit On
''' <summary>
''' The performer of the detailed acts (frmdetailCCAM): the performer chosen, its billing number,
''' speciality, tariff zone, conditions of practice, convention code, RPPS and structure. The
''' detail screen fills them from the card or the performers known, and reads them back to keep
''' them with the line.
''' </summary>
Friend Class FrmDetailsExecutant
	Inherits System.Windows.Forms.Form

	Public Property identifiantFacturation() As String
		Get
			Return TextIdent.Text
		End Get
		Set(ByVal value As String)
			TextIdent.Text = value
		End Set
	End Property

	Public Property specialite() As String
		Get
			Return TextSpecialite.Text
		End Get
		Set(ByVal value As String)
			TextSpecialite.Text = value
		End Set
	End Property

	Public Property zoneTarifaire() As String
		Get
			Return TextZone.Text
		End Get
		Set(ByVal value As String)
			TextZone.Text = value
		End Set
	End Property

	Public Property conditionExercice() As String
		Get
			Return TextCondition.Text
		End Get
		Set(ByVal value As String)
			TextCondition.Text = value
		End Set
	End Property

	Public Property codeConvention() As String
		Get
			Return TextConvention.Text
		End Get
		Set(ByVal value As String)
			TextConvention.Text = value
		End Set
	End Property

	Public Property rpps() As String
		Get
			Return TextRPPS.Text
		End Get
		Set(ByVal value As String)
			TextRPPS.Text = value
		End Set
	End Property

	Public Property numero_structure() As String
		Get
			Return TextStructure.Text
		End Get
		Set(ByVal value As String)
			TextStructure.Text = value
		End Set
	End Property

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub
End Class
