' Lets the user move acts between two list boxes: List1 shows acts left off the list and List2
' shows acts on it, one row per record. ChargerListe fills both lists, either from saisie_actes
' filtered on the pasliste flag, or, when the newTarifsPersos setting in tcecini is 1, from
' PrestaSpecialites and CCAM_Saisie. Moving an act flips pasliste through the recordsets rs1 and
' rs2; removing an act in the newer mode deletes a CCAM_Saisie entry by id instead. Both lists are
' then reloaded. Row positions must stay aligned with recordset order and with listeIdSaisie,
' because edits locate the record by list index.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Teleservices.fonctionsCommunes
Imports DAO
Imports TransCAM_Library
Friend Class paramListeActes
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True whenever an act is moved between the lists.
    ''' </summary>
    Dim yadesmodifs As Boolean

    ''' <summary>
    ''' Recordset behind List1 (pasliste true) in the saisie_actes mode; ChargerListe opens it
    ''' through its ByRef argument, and the handlers edit it by position.
    ''' </summary>
    Private rs1 As DAO.Recordset
    Private rs2 As DAO.Recordset

    ''' <summary>
    ''' Filled in the newer mode alongside List1, one numero per displayed act, in row order.
    ''' </summary>
    Dim listeNumeroPrixPrest As New List(Of Integer)
    ''' <summary>
    ''' In the newer mode, holds the CCAM_Saisie id of each List2 row at the same index, so a
    ''' removal can find the entry to delete.
    ''' </summary>
    Dim listeIdSaisie As New List(Of Integer)

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Walks rs2 in step with List2: MoveFirst, then one MoveNext per row, so record i is current
	''' when row i is tested. With On Error Resume Next, a failing edit or delete does not stop the
	''' loop.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        On Error Resume Next
        Dim i As Integer
        rs2.MoveFirst()
        For i = 0 To Me.List2.Items.Count - 1
            If List2.GetSelected(i) Then
                If GetPrivateProfileInt("general", "newTarifsPersos", 0, tcecini) = 1 Then
                    Dim idSaisie As Integer = listeIdSaisie(i)
                    interface_entree_CCAM.supprimerSaisieCCAM(idSaisie)
                Else
                    ' Setting pasliste to True moves the act back to List1 on the next reload.
                    rs2.Edit()
                    rs2.Fields("pasliste").Value = True
                    rs2.Update(, False)
                End If
            End If
            rs2.MoveNext()
        Next
        yadesmodifs = True
        ChargerListes()
    End Sub

	Private Sub paramListeActes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Releases the recordsets opened by ChargerListe; either may be Nothing if that branch
		' never opened it.
		If Not rs1 Is Nothing Then
			rs1.Close()
			rs1 = Nothing
		End If
		If Not rs2 Is Nothing Then
			rs2.Close()
			rs2 = Nothing
        End If
    End Sub

    Private Sub paramListeActes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ChargerListes()
        MAJboutons()
    End Sub

    Private Sub ChargerListes()

        ' The string is both spliced into the SQL and converted with CBool to choose the branch in
        ' the newer mode.
        ChargerListe(rs1, "true", Me.List1)
        ChargerListe(rs2, "false", Me.List2)

    End Sub

	''' <summary>
	''' Fills one list box and, in the saisie_actes mode, reopens the recordset passed ByRef, so the
	''' caller's field holds records in the same order as the rows. The top visible row is saved
	''' first and restored at the end, so a reload does not scroll the list.
	''' </summary>
	Sub ChargerListe(ByRef rs As DAO.Recordset, ByRef pasliste As String, ByRef liste As ListBox)
        On Error Resume Next
        Dim i As Integer
        Dim req As String
        Dim lg As String
        i = liste.TopIndex
        liste.Items.Clear()

        If GetPrivateProfileInt("general", "newTarifsPersos", 0, tcecini) = 1 Then
            ' In the newer mode, the "true" call builds List1 from every PrestaSpecialites
            ' prestation not already saved in CCAM_Saisie list 1 for this practitioner.
            If CBool(pasliste) Then
                listeNumeroPrixPrest.Clear()
                Dim identifiantsListeActesPersos As New List(Of String)

                Dim rsSaisie As DAO.Recordset
                rsSaisie = CCAMmod.CCAM_db.OpenRecordset("Select * from CCAM_Saisie WHERE idliste = 1 and idps = " & identtableprat)
                Do While Not rsSaisie.EOF
                    identifiantsListeActesPersos.Add(videsinull(rsSaisie.Fields("codeacte")))
                    rsSaisie.MoveNext()
                Loop
                rsSaisie.Close()

                Dim rs3 As DAO.Recordset
                rs3 = bdd.OpenRecordset("Select * from PrestaSpecialites")

                Do While Not rs3.EOF
                    If Not identifiantsListeActesPersos.Contains(rs3.Fields("prestation").Value) Then
                        ' The specialty code is padded to two digits, e.g. 1 becomes 01, before it
                        ' is searched for in the specialites field.
                        If rs3.Fields("specialites").Value.contains(situcps(situec).Fields(13).PadLeft(2, "0"c)) Then

                            Dim rsTarifSecu As DAO.Recordset = getRecordsetTarifSecu(Date.Now, rs3.Fields("prestation").Value, False)

                            ' A prestation is shown only if it has a current tariff whose prixconv
                            ' is above zero; a prixconv of 0 or null (read as zero) hides it.
                            If Not rsTarifSecu.EOF Then
                                Dim prixConv As Double = zerorsinull(rsTarifSecu.Fields("prixconv"))
                                If prixConv > 0 Then
                                    listeNumeroPrixPrest.Add(rsTarifSecu.Fields("numero").Value)
                                    liste.Items.Add(rs3.Fields("prestation").Value & "(" & prixConv & " €)")
                                End If
                            End If
                            rsTarifSecu.Close()
                        End If
                    End If
                    rs3.MoveNext()
                Loop
                rs3.Close()
            Else
                ' The "false" call builds List2 from the saved entries, adding one id to
                ' listeIdSaisie per row so the two stay index-aligned.
                Me.listeIdSaisie.Clear()
                Dim rs3 As DAO.Recordset
                rs3 = CCAMmod.CCAM_db.OpenRecordset("Select * from CCAM_Saisie WHERE idliste = 1 and idps = " & identtableprat)
                While Not rs3.EOF
                    Dim infos As interface_entree_CCAM.infosSaisie
                    ' The saved entry with the same id supplies the amount shown; the full list is
                    ' fetched again for each record.
                    For Each infos In interface_entree_CCAM.getListeSaisieCCAM()
                        If infos.id = rs3.Fields("id").Value Then Exit For
                    Next

                    ' The raccourci is shown when set, otherwise the code. If they differ, the
                    ' code appears in brackets, e.g. raccourci X for code Y at 30 gives "X", tab,
                    ' "(Y à 30 €)".
                    Dim prest As String = videsinull(rs3.Fields("raccourci"))
                    If prest.Length = 0 Then
                        prest = videsinull(rs3.Fields("codeacte"))
                    End If
                    lg = prest + vbTab

                    Me.listeIdSaisie.Add(infos.id)
                    If UCase(prest) = UCase(videsinull(rs3.Fields("codeacte"))) Then
                        lg = lg & "(" & infos.montant & " €)"
                    Else
                        lg = lg + "(" & videsinull(rs3.Fields("codeacte")) & " à " & infos.montant & " €)"
                    End If
                    liste.Items.Add(lg)

                    rs3.MoveNext()
                End While
                rs3.Close()
            End If
        Else
            ' The specialty goes through CDbl and Str, so "01" becomes 1, then " 1", then "1"
            ' after Trim. Rows marked ALL are also taken, while the FERIE, NUIT, FERIESFI and
            ' NUITSFI acts are left out.
            req = "select * from saisie_actes" _
                & posteuro _
                & " where (specialite='" & Trim(Str(CDbl(situcps(situec).Fields(13)))) & "' or specialite='ALL')" _
                & " and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI'" _
                & " and pasliste = " & pasliste _
                & " order by acte_saisi"
            ' Closing the previous recordset before reopening keeps a single open recordset per
            ' list.
            If Not rs Is Nothing Then rs.Close()
            rs = bdd.OpenRecordset(req, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            Do While Not rs.EOF
                lg = videsinull(rs.Fields("acte_saisi")) & vbTab
                ' Each record adds exactly one row, which keeps row i matched to record i for the
                ' handlers. When coef_autorise is false and the entered act differs from acte,
                ' only acte is shown, e.g. "CS", tab, "(C)"; otherwise the price is shown with two
                ' decimals.
                If Not rs.Fields("coef_autorise").Value Then
                    If UCase(rs.Fields("acte_saisi").Value) = UCase(rs.Fields("acte").Value) Then
                        lg = lg & "(" & zerorsinull(rs.Fields("prix_acte")).ToString("0.00") & " €)"
                    Else
                        lg = lg & "(" & rs.Fields("acte").Value & ")"
                    End If
                    liste.Items.Add(lg)
                Else
                    If Not UCase(rs.Fields("acte_saisi").Value) = UCase(rs.Fields("acte").Value) Then
                        lg = lg & "(" & rs.Fields("acte").Value & " à " & zerorsinull(rs.Fields("prix_acte")).ToString("0.00") & " €)"
                    Else
                        lg = lg & "(" & zerorsinull(rs.Fields("prix_acte")).ToString("0.00") & " €)"
                    End If
                    liste.Items.Add(lg)
                End If
                rs.MoveNext()
            Loop
        End If
        ' Restores the scroll position saved before the list was cleared.
        liste.TopIndex = i

    End Sub

    ''' <summary>
    ''' Entering one list clears the other's selection, so the buttons act on one list at a time.
    ''' </summary>
    Private Sub List1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.Enter
        Dim i As Integer
        For i = 0 To Me.List2.Items.Count - 1
            Me.List2.SetSelected(i, False)
        Next
        MAJboutons()
    End Sub

    Private Sub List2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List2.Enter
        Dim i As Integer
        For i = 0 To Me.List1.Items.Count - 1
            Me.List1.SetSelected(i, False)
        Next
        MAJboutons()
    End Sub

    ''' <summary>
    ''' Command2 is enabled only while List1 has a selection, and Command3 only while List2 has one.
    ''' </summary>
    Sub MAJboutons()
        If List1.SelectedItems.Count = 0 Then
            Me.Command2.Enabled = False
        Else
            Me.Command2.Enabled = True
        End If
        If List2.SelectedItems.Count = 0 Then
            Me.Command3.Enabled = False
        Else
            Me.Command3.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the double-clicked row: by saved id in the newer mode, otherwise by moving rs2 to
    ''' the same offset as the row.
    ''' </summary>
    Private Sub List2_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List2.MouseDoubleClick
        On Error Resume Next
        Dim i As Integer
        i = List2.SelectedIndex
        If GetPrivateProfileInt("general", "newTarifsPersos", 0, tcecini) = 1 Then
            interface_entree_CCAM.supprimerSaisieCCAM(listeIdSaisie(i))
        Else
            rs2.MoveFirst()
            rs2.Move(i)
            rs2.Edit()
            rs2.Fields("pasliste").Value = True
            rs2.Update(, False)
        End If
        yadesmodifs = True
        ChargerListes()
    End Sub

    ''' <summary>
    ''' Adds the acts selected in List1 to the list, as a double click on one of them does.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Uses the same index-aligned walk over rs1 that Command3 uses over rs2, clearing pasliste
        ' so the act appears in List2.
        On Error Resume Next
        Dim i As Integer
        rs1.MoveFirst()
        For i = 0 To Me.List1.Items.Count - 1
            If List1.GetSelected(i) Then
                rs1.Edit()
                rs1.Fields("pasliste").Value = False
                rs1.Update(, False)
            End If
            rs1.MoveNext()
        Next
        yadesmodifs = True
        ChargerListes()
    End Sub

    ''' <summary>
    ''' Moves rs1 to the offset of the double-clicked row and clears pasliste, so the act moves to
    ''' List2.
    ''' </summary>
    Private Sub List1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDoubleClick
        On Error Resume Next

        Dim i As Integer
        i = List1.SelectedIndex
        rs1.MoveFirst()
        rs1.Move(i)
        rs1.Edit()
        rs1.Fields("pasliste").Value = False
        rs1.Update(, False)
        yadesmodifs = True
        ChargerListes()
    End Sub

    ''' <summary>
    ''' Buttons are refreshed only when a row is selected.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If List1.SelectedIndex > -1 Then
            MAJboutons()
        Else
        End If
    End Sub

    Private Sub List2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List2.SelectedValueChanged
        If List2.SelectedIndex > -1 Then
            MAJboutons()
        Else
        End If
    End Sub
End Class
