' Fills the form's practitioner combo from the praticien table, sorted by last and first name,
' with an "(Tous)" entry first, and preselects a default or main practitioner when one matches.
Imports TransCAM_Library.gestiontransfert
Imports TransCAM_Library.main
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

#Region "Chargements"

    Private Sub LoadPraticien()
        Dim sSQL As String
        Dim sSelectFields As String
        Dim I As Short
        comboPrat.Items.Clear()
        comboPrat.Items.Add("(Tous)")
        ' Index 0 "(Tous)" stays selected when no row matches.
        comboPrat.SelectedIndex = 0
        I = 0
        'Remplissage du combo avec les praticiens
        sSelectFields = "SELECT nomps, prenomps, idps, noidentfac "
        sSQL = " From praticien ORDER BY nomps, prenomps;"
        rsPraticien = accesbd32.bdd.OpenRecordset(sSelectFields & sSQL)
        While Not (rsPraticien.EOF)
            comboPrat.Items.Add(rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")")
            I = I + 1
            ' A nonzero lDefaultPrat takes precedence; only when it is zero is the row matched
            ' against identtableprat.
            If lDefaultPrat <> 0 Then
                If rsPraticien.Fields("idps").Value = lDefaultPrat Then
                    comboPrat.SelectedIndex = I
                End If
            Else
                If rsPraticien.Fields("idps").Value = structures_publiques_cps.identtableprat Then
                    comboPrat.SelectedIndex = I                      'Selection du praticien principal
                End If
            End If
            rsPraticien.MoveNext()
        End While
        ' Reset only after every SelectedIndex assignment above.
        bSelectChange = False

    End Sub
#End Region
End Class
