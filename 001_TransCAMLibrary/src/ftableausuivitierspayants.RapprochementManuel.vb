' Manually matches the payment row selected in the Nonaffectes grid to the invoice row selected in
' Listefs, once the user confirms both amount pairs, then restarts Timer1 with bSelectChange set.
Imports System.Data.SqlClient

Imports LordeRia

Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

    Public Sub rapprochementmanuel(ByVal sender As Object, ByVal e As Object)
        Dim numerofacture As Long
        ' Nothing happens unless this returns True, and numerofacture is then used as the invoice
        ' number.
        Dim ok As Boolean = grilledonnefacture(Me.Listefs, Me.Listefs.SelectedCells(0).RowIndex, numerofacture)
        Dim montantht, montanttva As Double
        Dim montanthtnonaffecte, montantnonaffecte As Double
        If ok = True Then
            ' Only the first selected cell's row and the first selected payment row are read.
            montantht = CDbl(Me.Listefs.Rows(Me.Listefs.SelectedCells(0).RowIndex).Cells(7).Value)
            montanttva = CDbl(Me.Listefs.Rows(Me.Listefs.SelectedCells(0).RowIndex).Cells(8).Value)
            montanthtnonaffecte = CDbl(Me.Nonaffectes.Rows(Me.Nonaffectes.SelectedRows(0).Index).Cells(5).Value)
            montantnonaffecte = CDbl(Me.Nonaffectes.Rows(Me.Nonaffectes.SelectedRows(0).Index).Cells(6).Value)
            If MsgBox("Confirmez-vous le rapprochement manuel des lignes sélectionnées" & vbCrLf &
             "vers la facture : " & numerofacture & vbCrLf &
             "Montants attendu : " & montantht & " / " & montanttva & vbCrLf &
             "Montants réglés : " & montanthtnonaffecte & " / " & montantnonaffecte, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim rsp As Boolean = False
                ' rsp is True only when column 1 of the payment row equals "0".
                If Me.Nonaffectes.Rows(Me.Nonaffectes.SelectedRows(0).Index).Cells(1).Value = "0" Then
                    rsp = True
                End If
                ' Column 12, converted with CInt, identifies the payment line.
                interface_entree_Transmission.rapprochementManuelRSP(CInt(Me.Nonaffectes.Rows(Me.Nonaffectes.SelectedRows(0).Index).Cells(12).Value), numerofacture, rsp)
                bSelectChange = True
                ' Disabling then re-enabling Timer1 restarts its interval count.
                Timer1.Enabled = False
                Timer1.Enabled = True

            End If
        End If
    End Sub

End Class
