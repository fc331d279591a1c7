' When the form closes, copies its checkbox and text fields into the public params structure,
' storing 0 for an unreadable birth rank and Nothing for unreadable care dates.
Imports System.Windows.Forms

Public Class GestionFSE_Etendu

    ''' <summary>
    ''' Written only by the FormClosed handler, so callers should read it after the form has closed.
    ''' </summary>
    Public params As structures_publiques_fse.parametresAvancesRecherche

    Private Sub GestionFSE_Etendu_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        params.reservePS = ReservePsCb.Checked
        params.nirAssure = NirAssureTb.Text
        params.nirBenef = NirBenefTb.Text
        params.dateNaissanceBenef = DateNaissanceTb.Text

        Dim rang As Integer
        ' Empty or non-numeric input such as "2a" gives 0 instead of raising an error.
        If Integer.TryParse(RangNaissanceTb.Text, rang) Then
            params.rangNaissance = rang
        Else
            params.rangNaissance = 0
        End If

        params.regime = RegimeTb.Text
        params.caisse = CaisseTb.Text
        params.centre = CentreTb.Text

        ' IsDate guards CDate, which would throw on text it cannot convert.
        If (IsDate(DateSoinsDebutTb.Text)) Then
            params.debutSoins = CDate(DateSoinsDebutTb.Text)
        Else
            params.debutSoins = Nothing
        End If

        If (IsDate(DateSoinsFinTb.Text)) Then
            params.finSoins = CDate(DateSoinsFinTb.Text)
        Else
            params.finSoins = Nothing
        End If

        ' Both service codes are upper-cased, so "abc" is stored as "ABC".
        params.codePrestationSaisi = CodePrestationSaisiTb.Text.ToUpper
        params.codePrestationTransmis = CodePrestationTransmisTb.Text.ToUpper
    End Sub
End Class
