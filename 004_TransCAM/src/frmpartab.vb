' Shows one database table, chosen by the shared value typpar, in an editable grid and writes the
' grid's edits back to that table. Load reads the window bounds from the ini file tcecini, opens a
' Jet OLE DB connection to one of four database paths, builds a data adapter from the chosen query
' and fills m_dt, which the grid is bound to. The fields m_base, m_da and m_dt live from Load
' until the form is closed by Command1, Btannuler or the title bar, and Command1 is the only path
' that calls Update. FormClosing stores the window bounds back under the same ini keys that Load
' reads. Command2 and Btexporter pass the grid to its own print and CSV export methods.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class frmpartab
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Opened in Load and kept open while the form is shown. Command1 and Btannuler close it and
    ''' set it to Nothing, so FormClosing closes it only when neither of them ran.
    ''' </summary>
    Dim m_base As DAO.OleDb.OleDbConnection
    ''' <summary>
    ''' Built in Load from the query of the chosen case. Command1 attaches a command builder to it
    ''' so that Update can write rows back.
    ''' </summary>
    Dim m_da As DAO.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Filled from m_da and bound as the grid's data source, so grid edits are recorded as row
    ''' changes in this table until Command1 sends them.
    ''' </summary>
    Dim m_dt As DataTable = Nothing


    ''' <summary>
    ''' Save path: sets the flag for the current typpar, sends m_dt's changes through m_da, and only
    ''' then releases the fields and closes the form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Select Case typpar
            ' Each group of typpar values maps to one flag. Values not listed here, such as 0 to
            ' 8, 12 to 15, 19, 21 and 28 to 30, save without setting any flag.
            Case 9, 10, 11, 17
                Call EcrireParametre(bdd, "FORCAGEC", "1")
            Case Is = 18
                Call EcrireParametre(bdd, "FORCAGEW", "1")
            Case Is = 20, 22, 23, 24, 27
                Call EcrireParametre(bdd, "FORCAGET", "1")
            Case Is = 25, 26
                Call EcrireParametre(bdd, "FORCAGEU", "1")
        End Select

        ' The flag call above runs before the Try, so it is made even when the save below fails
        ' and the form stays open.
        Dim cmdbuilder As DAO.OleDb.OleDbCommandBuilder
        Dim dt As DataTable

        Try
            ' Creating the builder on m_da is what lets Update generate insert, update and delete
            ' commands from the select text; the variable is not used again. Generating update and
            ' delete commands needs the query's columns to include a primary key or unique column.
            cmdbuilder = New DAO.OleDb.OleDbCommandBuilder(m_da)
            ' GetChanges returns only added, modified and deleted rows, or Nothing when the grid
            ' was not edited. In that case Update is skipped and the form still closes.
            dt = m_dt.GetChanges()
            If Not dt Is Nothing Then
                m_da.Update(dt)
            End If
        Catch e As Exception
            ' On a failed save, the form, the connection and the pending edits stay in place, so
            ' the user can correct the rows and save again, or cancel.
            MsgBox(e.ToString)

            Exit Sub
        End Try

        ' Closing m_base and setting it to Nothing before Me.Close means FormClosing does not
        ' close it a second time.
        cmdbuilder = Nothing
        dt = Nothing
        m_dt = Nothing
        m_da = Nothing

        m_base.Close()
        m_base = Nothing

        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Passes the window caption as the only string in the array, along with fixed numbers and
        ' the font name and size, no selection mode, and Nothing as the last argument.
        dbgrid1.imprimergrille(New String() {Me.Text}, 60, 45, "Arial", 10,  _
                                                              Fisigrille.Fisigrille.typeselectionexport.aucun, Nothing)
    End Sub
    Private Sub DBGrid1_BeforeColUpdate(ByVal ColIndex As Short, ByRef OldValue As Object, ByRef Cancel As Short)
    End Sub

    Private Sub DBGrid1_BeforeUpdate(ByRef Cancel As Short)
    End Sub

    ''' <summary>
    ''' Runs once when the form opens, so typpar must already hold the wanted table number before
    ''' the form is shown.
    ''' </summary>
    Private Sub frmpartab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Failures from here on do not stop the load; a failure while opening or reading the table
        ' is reported after Fill. If typpar matches no case, m_da stays Nothing, Fill fails and the
        ' window opens with an empty grid.
        On Error Resume Next
        Dim i As Short

        'positionne la fenetre
        Me.Width = GetPrivateProfileint("partab", "widthn", 633, tcecini)
        Me.Height = GetPrivateProfileint("partab", "heightn", 403, tcecini)
        Me.Top = GetPrivateProfileint("partab", "topn", 0, tcecini)
        Me.Left = GetPrivateProfileint("partab", "leftn", 0, tcecini)

        ' Columns are generated from whatever the chosen query returns, so each case gets its own
        ' column set. For example, cases 23 and 24 show three columns.
        dbgrid1.AutoGenerateColumns = True
        ' Clearing Err here discards any error from the sizing lines above, so the check after
        ' Fill reflects only opening and reading the table.
        Err.Clear()
        ' Each case sets the caption, opens a new connection and builds the adapter. Most cases
        ' use basefactu; case 8 uses baseenvoi, case 12 uses basetnb and case 29 uses basepatient.
        ' The value 16 has no case here.
        Select Case typpar
            Case Is = 0
                Me.Text = "Paramétrage table spécialités"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from specialites order by libelle", m_base)
            Case Is = 1
                Me.Text = "Paramétrage table organismes destinataires"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from orgadest order by regime,caisse", m_base)
            Case Is = 2
                Me.Text = "Paramétrage table modes de règlement"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from modereglement order by ident", m_base)
                ' Only this case disables the grid at load, so the table is shown but cannot be
                ' edited. With no changes to send, Command1 skips Update.
                dbgrid1.Enabled = False
            Case Is = 3
                Me.Text = "Paramétrage table banques médecin"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                ' Lists eight columns and has no order by, so rows appear in whatever order the
                ' database returns them.
                m_da = New DAO.OleDb.OleDbDataAdapter("select nom, nombanque, codebanque, codeguichet, numerodecompte, cle, domiciliation, comptecomptable from banquemedecin", m_base)
            Case Is = 4
                Me.Text = "Paramétrage table remboursements mutuelles"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                ' Keeps rows with no specialty plus those matching field 13 of the record
                ' situcps(situec). That value is joined into the SQL text without quotes, so it is
                ' compared exactly as written.
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from mutuelles4 where (specialite is null or specialite=" + situcps(situec).Fields(13) + ") order by numcontrat", m_base)


            Case Is = 5
                Me.Text = "Paramétrage table banques patients"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from banque order by nom", m_base)

            Case Is = 6
                Me.Text = "Paramétrage table prestations"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from prestations order by code", m_base)

            Case Is = 7
                Me.Text = "Paramétrage table Compléments prestations"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from prestadiv order by codeprestation", m_base)

            Case Is = 8
                Me.Text = "Paramétrage de la numérotation des lots"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + baseenvoi)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from numlot", m_base)

            Case Is = 9
                Me.Text = "Paramétrage table nécessité d'entente pour une presta"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from entente order by specialite, codeprestation, coefficient", m_base)


            Case Is = 10
                Me.Text = "Paramétrage de la Compatibilité bénéficiaire prestation"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from prestaqual", m_base)

            Case Is = 11
                Me.Text = "Paramétrage des taux de remboursement AMO"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from tauremb1", m_base)

            Case Is = 12
                Me.Text = "Paramétrage de la table nationale de biologie"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basetnb)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from tnb order by code", m_base)

            Case Is = 13
                Me.Text = "Paramétrage de la table des types de destinataires"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from typedest order by regime", m_base)

            Case Is = 14
                Me.Text = "Paramétrage de la table des regroupements AMC"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from mutregroup order by amc", m_base)

            Case Is = 15
                Me.Text = "Paramétrage de la table des correspondances mutuelles"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from mutcorresp order by regcaicen, mutnum", m_base)

            Case Is = 17
                Me.Text = "Paramétrage de la table des Associations prestations"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()

                m_da = New DAO.OleDb.OleDbDataAdapter("select * from prestaass order by presta, associe, specia", m_base)

            Case Is = 18
                Me.Text = "Paramétrage de la table des Compatibilités Accident / AT"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from Gestionaccident order by regime, caisse", m_base)

            Case Is = 19
                Me.Text = "Paramétrage de la table des Correspondance"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from agccam order by ccam", m_base)

            Case Is = 20
                Me.Text = "Paramétrage de la table des Majorations de coordination selon le contexte"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T17BIS order by convention, coord, acte", m_base)

            Case Is = 21
                Me.Text = "Paramétrage de la table des dépassements possibles selon le contexte"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from A0T2", m_base)

            Case Is = 22
                Me.Text = "Paramétrage de la table des exclusions en fonction de la nature des soins"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T153", m_base)

            Case Is = 23
                Me.Text = "Paramétrage de la table des spécialités exclues du parcours de soins"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                ' Only three columns of specialites are selected, so the grid shows and saves just
                ' code, libelle and excluparc. Case 24 does the same for prestations.
                m_da = New DAO.OleDb.OleDbDataAdapter("select code, libelle, excluparc from specialites", m_base)
            Case Is = 24
                Me.Text = "Paramétrage de la table des Prestations soumises à la majoration du T.M."
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select code, libelle, nonsoumisemtm from prestations", m_base)
            Case Is = 25
                Me.Text = "Paramétrage de la table des spécialités utilisées dans les calculs SNCF"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T20X", m_base)
            Case Is = 26
                Me.Text = "Paramétrage de la table des prestations utilisées dans les calculs SNCF"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T21X", m_base)
            Case Is = 27
                Me.Text = "Paramétrage de la table des prestations impliquant un contexte d'urgence"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T05BIS", m_base)
            Case Is = 28
                Me.Text = "Paramétrage de la table des diminution de taux hors parcours de soins"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from T14", m_base)
            Case Is = 29
                Me.Text = "Paramétrage de la table des confrères médecins traitants"

                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basepatient)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from confrere order by nom, prenom", m_base)
            Case Is = 30
                Me.Text = "Paramétrage de la table des centres de service"
                m_base = New DAO.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;data source=" + basefactu)
                m_base.Open()
                m_da = New DAO.OleDb.OleDbDataAdapter("select * from centreservice order by regime, caisse, centre", m_base)

        End Select
        m_dt = New DataTable
        ' Fill uses the already open m_base and loads every row of the query into m_dt.
        m_da.Fill(m_dt)
        ' Because of On Error Resume Next, any failure from Err.Clear onward is caught here. The
        ' grid and Command1 are disabled so nothing can be saved, while Btannuler stays usable.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            dbgrid1.Enabled = False
            Command1.Enabled = False
        End If
        ' The table is bound even after an error, in which case it may be empty.
        dbgrid1.DataSource = m_dt
        dbgrid1.Refresh()
        ' Handles queued window messages three times so the bound grid can paint before Load
        ' returns.
        For i = 1 To 3
            System.Windows.Forms.Application.DoEvents()
        Next i
    End Sub

    ''' <summary>
    ''' Closing from the title bar runs only this handler. Edits are not saved and m_base is
    ''' closed if still open.
    ''' </summary>
    Private Sub frmpartab_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancel is copied here and written back unchanged at the end, so this handler never stops
        ' the form from closing.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim BufferS As String
        Dim rep As Object
        ' Bounds are stored only in the Normal state, so a minimized or maximized window leaves
        ' the last normal bounds in the ini file.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before a positive number, for example Str(633) gives "
            ' 633". Trim removes that space so the ini file holds 633.
            BufferS = Trim(Str(Me.Width))
            rep = WritePrivateProfileString("partab", "widthn", BufferS, tcecini)
            BufferS = Trim(Str(Me.Height))
            rep = WritePrivateProfileString("partab", "heightn", BufferS, tcecini)
            BufferS = Trim(Str(Me.Top))
            rep = WritePrivateProfileString("partab", "topn", BufferS, tcecini)
            BufferS = Trim(Str(Me.Left))
            rep = WritePrivateProfileString("partab", "leftn", BufferS, tcecini)
        End If

        ' m_base is already Nothing when Command1 or Btannuler closed the form.
        If Not m_base Is Nothing Then
            m_base.Close()
            m_base = Nothing
        End If

        eventArgs.Cancel = Cancel
    End Sub
    Private Sub frmpartab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btannuler.Click
        ' Drops the table with its pending edits without calling Update, so nothing is saved.
        ' Me.Close then runs FormClosing, which still stores the window bounds.
        m_dt = Nothing
        m_da = Nothing
        m_base.Close()
        m_base = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Export path: asks for a file name, then passes the grid to its own CSV export.
    ''' </summary>
    Private Sub Btexporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btexporter.Click

        Dim retour As DialogResult
        Dim resultat As Boolean
        Dim nomfich2 As String
        nomfich2 = ""
        ' HH is the 24-hour clock, so exports at 02:05 and 14:05 propose different names.
        SaveFileDialog1.FileName = "Exporttable" + Format(Now(), "yyyyMMddHHmm") + ".csv"
        SaveFileDialog1.Filter = ("Fichier csv|*.csv")
        retour = SaveFileDialog1.ShowDialog
        ' Any other dialog result, normally OK, goes on to export to the chosen path.
        If retour = Windows.Forms.DialogResult.Cancel Or retour = Windows.Forms.DialogResult.Abort Then
            Exit Sub
        End If
        nomfich2 = SaveFileDialog1.FileName
        ' Writes the grid to nomfich2 with a semicolon as the separator and no selection mode. The
        ' return value is compared with zero and kept in resultat.
        resultat = dbgrid1.exportergrille(nomfich2, ";", True, Fisigrille.Fisigrille.typeselectionexport.aucun, Nothing) <> 0
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub
End Class
