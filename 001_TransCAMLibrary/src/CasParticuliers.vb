''' <summary>
''' Dialog that keeps two special-case settings, an attack-victim flag and a prescription origin, in
''' public fields that outlive the form. Showing the form copies these fields into the controls, and
''' each control change copies its value back. Ticking the victim box, when beneficiary data exists,
''' clears complementary coverage on the current invoice and beneficiary.
''' </summary>
Public Class CasParticuliers
    Public victimeAttentat As Boolean = False
    Public OriginePrescription As String = ""
    Private Sub victimeAttentatCb_CheckedChanged(sender As Object, e As EventArgs) Handles victimeAttentatCb.CheckedChanged
        victimeAttentat = victimeAttentatCb.Checked
        If victimeAttentat And VITALE.cbenef IsNot Nothing Then
            facfse.ident.tpAmc_b = False
            facfse.ident.en_CMU = False
            facfse.ident.cc.contrat = ""
            VITALE.cbenef(benec).nbpermutuelle = 0
            VITALE.cbenef(benec).nbdonneescomp = 0
            If facfse.ident.nbforcageFACAMO = 1 Then
                ' A single forcing entry of "N" is dropped, unless the FORCAGEN parameter reads
                ' "1", in which case it is kept.
                If facfse.ident.forcageFACAMO(1) = "N" And LireParametre(bdd, "FORCAGEN", "") <> "1" Then
                    facfse.ident.nbforcageFACAMO = 0
                End If
            End If
        End If
    End Sub
    Private Sub OriginePrescriptionCb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OriginePrescriptionCb.SelectedIndexChanged
        OriginePrescription = OriginePrescriptionCb.Text
    End Sub
    Private Sub CasParticuliers_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        OriginePrescriptionCb.Text = OriginePrescription
        victimeAttentatCb.Checked = victimeAttentat
    End Sub
End Class
