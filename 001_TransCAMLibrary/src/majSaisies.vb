' Finds saved CCAM entry templates ("saisies") that contain acts whose tariff changed, lets the
' user pick which ones to update, and rewrites their stored lines at the current tariff.
' getListeSaisiesModifiees groups CCAM_SaisieLigne rows by idsaisie and tests each act with
' acteModifie. The resulting dictionary must be stored in listeSaisiesModifiees before the form
' loads, because both the Load handler and the update button iterate it. valeurAnciennePAV is
' state shared between methods: acteModifie fills it while reading the ini list, and
' remettreAuTarifDeReference later reads it to correct the line before PAV.
Imports DAO

Public Class majSaisies
    Inherits System.Windows.Forms.Form

    Public Class ligneSaisie
        Public id As String
        Public libelle As String
    End Class

    ''' <summary>
    ''' CCAM acts whose dateModification is on or before this date count as unchanged; while it is
    ''' left as Nothing, no CCAM code is ever reported as modified.
    ''' </summary>
    Public dateOldCCAM As Date
    ''' <summary>
    ''' Keys are idsaisie values and values are the "+"-joined act labels built by
    ''' getListeSaisiesModifiees.
    ''' </summary>
    Public listeSaisiesModifiees As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Holds the old PAV amount parsed from the PAV(...) entry of actesNGAPModifies;
    ''' remettreAuTarifDeReference adds it back before subtracting the new amount.
    ''' </summary>
    Public valeurAnciennePAV As Double = 0

    ''' <summary>
    ''' Seven-character codes are treated as CCAM and looked up in listeCCAM_HorsCabinet; any other
    ''' code is looked up in the comma-separated actesNGAPModifies ini key.
    ''' </summary>
    Public Function acteModifie(acte As String) As Boolean

        If acte.Length = 7 Then
            If dateOldCCAM <> Nothing Then
                For acteCcam As Integer = 0 To listeCCAM_HorsCabinet.Count - 1
                    If listeCCAM_HorsCabinet(acteCcam).code = acte Then
                        ' Only the first entry with a matching code decides the result: True if it
                        ' changed after dateOldCCAM, False otherwise.
                        If listeCCAM_HorsCabinet(acteCcam).dateModification.CompareTo(dateOldCCAM) <= 0 Then
                            Return False
                        End If

                        Return True
                    End If
                Next
            End If
        Else
            Dim retour As Integer
            Dim pathfse As String = Space$(255)
            ' The return value is the number of characters copied into the space-padded buffer, so
            ' Left keeps only the real text.
            retour = GetPrivateProfileString("general", "actesNGAPModifies", "", pathfse, 255, tcecini)
            Dim listeActesNGAP As String = Trim$(Strings.Left(pathfse, retour))
            If listeActesNGAP.Length > 0 Then
                Dim listeActes() As String = listeActesNGAP.Split(","c)
                For i As Integer = 0 To listeActes.Count - 1
                    Dim actes As String = listeActes(i)
                    ' A PAV entry is written as PAV(amount), e.g. "PAV(24,00)": "(" is at index 3,
                    ' so Mid starts at position 5 and takes 9-3-1=5 characters, giving "24,00".
                    ' The label is then compared as plain "PAV".
                    If Strings.Left(actes, 3) = "PAV" Then
                        actes = "PAV"
                        Dim lienfin As Integer = listeActes(i).IndexOf("(")
                        valeurAnciennePAV = Mid$(listeActes(i), lienfin + 2, listeActes(i).IndexOf(")") - lienfin - 1)
                    End If
                    If actes = acte Then
                        Return True
                    End If
                Next
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Loads the CCAM act list that acteModifie reads, then opens the CCAM base; if the base cannot
    ''' be opened, an error is shown and an empty dictionary is returned.
    ''' </summary>
    Public Function getListeSaisiesModifiees() As Dictionary(Of Integer, String)

        chargerListeCCAM()

        If CCAM_Init(tcecini, "general", "baseccam") = False Then
            MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical, "TransCAM")
            Return New Dictionary(Of Integer, String)
        End If

        Dim lstSaisies As New Dictionary(Of Integer, String)
        Dim req As String
        req = "select * from CCAM_SaisieLigne order by idsaisie"
        rs = CCAM_db.OpenRecordset(req)

        While rs.EOF = False
            Dim saisieModifiee As Boolean = False
            Dim nomSaisie As String = ""
            Dim idencours As Long = rs!idsaisie
            ' Rows are ordered by idsaisie, so this inner loop consumes one template's consecutive
            ' lines and leaves the cursor on the first line of the next template.
            While rs!idsaisie = idencours
                Dim acte As String = rs!acte
                ' Or, not OrElse, so acteModifie still runs for every act and the label includes
                ' every act.
                saisieModifiee = saisieModifiee Or acteModifie(acte)
                If Len(nomSaisie) > 0 Then
                    nomSaisie += "+"
                End If
                nomSaisie += ReconstituerActe(rs)
                rs.MoveNext()
                ' Exits before rs!idsaisie is read on the EOF position.
                If rs.EOF = True Then
                    Exit While
                End If
            End While
            If saisieModifiee Then
                lstSaisies.Add(idencours, nomSaisie)
            End If

            If rs.EOF = True Then
                Exit While
            End If
        End While
        rs.Close()

        Return lstSaisies

    End Function

    ''' <summary>
    ''' A template is skipped without notice if its CCAM_Saisie row or its practitioner record is
    ''' missing, so the list can have fewer rows than the dictionary has entries.
    ''' </summary>
    Private Sub majSaisies_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ListeMaj.Items.Clear()
        ListeMaj.View = View.Details
        ListeMaj.FullRowSelect = True
        ListeMaj.Columns.Add("Nom Saisie", 150)
        ListeMaj.Columns.Add("Nom Praticien", 150)

        For Each saisie As KeyValuePair(Of Integer, String) In listeSaisiesModifiees
            Dim req As String = "select * from CCAM_Saisie where id=" & saisie.Key
            Dim rs As Recordset = CCAM_db.OpenRecordset(req, RecordsetTypeEnum.dbOpenSnapshot)
            If rs.EOF Then
                rs.Close()
                Continue For
            End If
            Dim idps As String = videsinull(rs!idps)
            req = "select * from CCAM_InfosPraticien where idps=" & idps
            Dim rs2 As Recordset = CCAM_db.OpenRecordset(req, RecordsetTypeEnum.dbOpenSnapshot)
            If Not rs2.EOF Then
                Dim ligne As New ListViewItem
                ligne.UseItemStyleForSubItems = False
                ligne.Text = saisie.Value
                ligne.SubItems.Add(videsinull(rs2!nomprenom))
                ligne.Tag = saisie.Key
                ListeMaj.Items.Add(ligne)
            End If
            rs2.Close()
            rs.Close()
        Next
        ' Every row starts selected, so by default all listed templates are updated.
        For i As Integer = 0 To ListeMaj.Items.Count - 1
            ListeMaj.SelectedIndices.Add(i)
        Next

    End Sub

    ''' <summary>
    ''' Re-prices every line of one template at the date in facfse.ident.datfse, which btMettreAJour
    ''' sets to Now.
    ''' </summary>
    Public Sub remettreAuTarifDeReference(saisiePair As KeyValuePair(Of Integer, String))

        Dim montantTrouve As Boolean
        Dim req As String = "select * from CCAM_Saisieligne where idsaisie=" & saisiePair.Key & " order by idligne"
        Dim rs2 As Recordset = CCAM_db.OpenRecordset(req, RecordsetTypeEnum.dbOpenDynaset)

        Dim indexPAV As Integer = -1
        Dim indexActe As Integer = 0
        ' The first pass only records the position of the PAV line; a later PAV line overwrites an
        ' earlier one. The cursor is then rewound for the update pass.
        While rs2.EOF = False
            If CStr(rs2!acte) = "PAV" Then
                indexPAV = indexActe
            End If

            indexActe += 1
            rs2.MoveNext()
        End While
        rs2.MoveFirst()

        indexActe = 0

        req = "select * from CCAM_Saisie where id=" & saisiePair.Key
        Dim rs As Recordset = CCAM_db.OpenRecordset(req, RecordsetTypeEnum.dbOpenSnapshot)
        If Not rs.EOF Then
            Dim idps As String = videsinull(rs!idps)
            req = "select * from CCAM_InfosPraticien where idps=" & idps
            Dim rs2A As Recordset = CCAM_db.OpenRecordset(req, RecordsetTypeEnum.dbOpenSnapshot)
            If Not rs2A.EOF Then
                req = "select * from praticien where idps=" & idps
                ' When the practitioner exists in the billing base, charger_cps_manuelle(1) loads
                ' it before any amounts are computed.
                snappass = bdd.OpenRecordset(req, RecordsetTypeEnum.dbOpenDynaset)
                If Not snappass.EOF And Not snappass.BOF Then
                    charger_cps_manuelle(1)
                    situec = 1
                End If

                While rs2.EOF = False
                    Dim acte As String = rs2!acte
                    Dim sac As New interface_entree_CCAM.infoActeCCAM
                    sac.codeRegroupement = CCAMmod.CCAM_RecupCodeRegroupement(acte, videsinull(rs2!activite), Strfse.facfse.ident.datfse)
                    sac.prixUnitaire = interface_entree_CCAM.CCAM_RecupMontant(acte, videsinull(rs2!activite), videsinull(rs2!phasetraitement), facfse.ident.datfse, montantTrouve)
                    rs2.Edit()
                    rs2!regroupement = sac.codeRegroupement
                    ' Stored unit prices and paid amounts are only ever raised here, never
                    ' lowered.
                    If sac.prixUnitaire > rs2!prixunitaire Then
                        rs2!prixunitaire = sac.prixUnitaire
                    End If

                    'remboursement
                    Dim tabmodif As New Strfse.tableaumodificateursCCAM
                    ' modAMO is filled from index 1, one slot per character of modamo.
                    ReDim tabmodif.modAMO(5)
                    Dim mods As String = videsinull(rs2!modamo)
                    Dim l As Integer = mods.Length
                    For j As Integer = 1 To l
                        tabmodif.modAMO(j) = mods(j - 1)
                    Next
                    Dim montantremb As Double
                    montantremb = ssvfse.appliqueModificateursManuel(tabmodif, sac.prixUnitaire)
                    montantremb = arrondi1(montantremb)
                    ' Association code "2" halves the base and rounds it to cents, e.g. 50.00
                    ' becomes 25.00.
                    If videsinull(rs2!association) = "2" Then
                        montantremb = MontantPoint2Virgule(montantremb) / 2
                        montantremb = Math.Round(montantremb * 100) / 100
                    End If

                    rs2!baseremb = montantremb
                    rs2!baserembhorsforfait = montantremb
                    If montantremb > rs2!montantpaye Then
                        rs2!montantpaye = montantremb
                    End If

                    ' Only the line just before the PAV line is adjusted. With rembamo 30, an old
                    ' PAV of 20 and a new PAV of 24, the result is 26. When there is no PAV line,
                    ' indexPAV is -1 and this never matches.
                    If indexActe = indexPAV - 1 Then
                        Dim val As Double
                        val = rs2!rembamo
                        val += valeurAnciennePAV
                        Dim pathfse As String = Space$(255)
                        Dim retour As Integer
                        retour = GetPrivateProfileString("options", "montantPAV", "24,00", pathfse, 255, tcecini)
                        ' Falls back to 24.0 when the ini value is absent or not numeric.
                        If retour > 0 And IsNumeric(Strings.Left(pathfse, retour)) Then
                            montantPAV = CDbl(Strings.Left(pathfse, retour))
                        Else
                            montantPAV = 24.0
                        End If
                        val -= montantPAV

                        rs2!rembamo = val

                    End If

                    indexActe += 1
                    ' Each Edit must be paired with this Update, or the row changes are lost when
                    ' the cursor moves.
                    rs2.Update()
                    rs2.MoveNext()
                    If rs2.EOF = True Then
                        Exit While
                    End If

                End While
                ' charger_cps_manuelle has already closed it when the practitioner was found.
                If snappass IsNot Nothing Then snappass.Close()
            End If
            rs2A.Close()
        End If
        rs.Close()

        rs2.Close()

    End Sub

    ''' <summary>
    ''' Sets up the billing context (flags, current date, billing base path with a default) and
    ''' opens that base first, because remettreAuTarifDeReference queries bdd. The form closes even
    ''' when nothing is selected.
    ''' </summary>
    Private Sub btMettreAJour_Click(sender As Object, e As EventArgs) Handles btMettreAJour.Click

        If ListeMaj.SelectedIndices.Count > 0 Then
            Dim retour As Integer
            basefactu = Space$(255)
            gestionCCAM = True
            gestionNGAP = True
            facfse.ident.datfse = Now()
            retour = GetPrivateProfileString("general", "basefactu", "", basefactu, 250, tcecini)
            If retour > 0 Then
                basefactu = Strings.Left(basefactu, retour)
            Else
                basefactu = "c:\transcam\bd\sesam32.mdb"
            End If
            open_bddration()

            For Each saisie As KeyValuePair(Of Integer, String) In listeSaisiesModifiees
                ' Each list row carries its template id in Tag, so skipped templates do not
                ' shift the selection.
                If estSelectionnee(saisie.Key) Then
                    remettreAuTarifDeReference(saisie)
                End If
            Next
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Matches on the id stored in each row's Tag rather than on the row position.
    ''' </summary>
    Private Function estSelectionnee(id As Integer) As Boolean
        For Each item As ListViewItem In ListeMaj.SelectedItems
            If item.Tag IsNot Nothing AndAlso CInt(item.Tag) = id Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub btAnnuler_Click(sender As Object, e As EventArgs) Handles btAnnuler.Click
        Me.Close()
    End Sub
End Class
