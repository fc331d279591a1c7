Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The logical acknowledgements (ARL) screen that the library opens for one invoice.
''' </summary>
Friend Class visuarl
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Lists the ARL received for invoice lFSEvisuARL: the file of the return that holds its lot's
	''' ARL, in pieces of 50 characters, as ImprimerARL prints it.
	''' </summary>
	Private Sub visuarl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pfse Long; SELECT RECEPTION_ARL.REC_CHEMIN_FICHIER FROM ((stockage_DES INNER JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE) INNER JOIN ARL ON ENVOI_LOT.ENV_CODE_ARL = ARL.ARL_CODE) INNER JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = RECEPTION_ARL.REC_CODE WHERE stockage_DES.SDES_CODE = [pfse]")
		qdf.Parameters("pfse").Value = lFSEvisuARL
		Dim rs As DAO.Recordset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
		Dim fichier As String = ""
		If Not rs.EOF Then fichier = NullDonneVide(rs.Fields("REC_CHEMIN_FICHIER"))
		rs.Close()
		If Len(fichier) = 0 Or Dir(fichier, FileAttribute.Normal) = "" Then Exit Sub
		Dim n As Integer = FreeFile()
		FileOpen(n, fichier, OpenMode.Input)
		Do Until EOF(n)
			Listearl.Items.Add(SignFSE.ConvertirARLpourImpression(InputString(n, Math.Min(50, LOF(n) - Seek(n) + 1))))
		Loop
		FileClose(n)
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
