' Sets up, lays out and tears down the FSE signing window and its eight-column grid, using the
' "signfse" section of the INI file at donfds.tcecini to carry window geometry and column widths
' from one session to the next. Load reads geometry and options, builds the grid through InitGrid,
' then loads practitioners and FS and may run an automatic selection. Resize re-anchors the
' controls to the client area. FormClosed writes the geometry and column widths back under the
' keys Load and InitGrid read, may set the purge flag from a timed count of stockage_DES, and
' closes the recordsets. LoadOK is False during Load and becomes True only when Load finishes.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class SignFSE
	Inherits System.Windows.Forms.Form

    Public Sub SignFSE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short
        Dim res As Integer
        Dim cle As String
        Dim val As String

        Me.Frameactualites.Visible = False
        Me.LoadOK = False
        ' The empty branch keeps every tab in TLA mode; otherwise the second tab is removed.
        If Declarat.modeTLA = True Then
        Else
            If Me.Tabstrip1.TabPages.Count > 1 Then Me.Tabstrip1.TabPages.Remove(Me.Tabstrip1.TabPages(1))
        End If
        Me.bTabChanged = False

        bSelectChange = 0
        PositionnerPDT_TLA()

        Declarat.oklirevitale = 0
        Declarat.oklirecps = 0
        Me.BackColor = Formsoin.Labpres(0).BackColor
        Me.ListeFS.BackColor = Formsoin.t1(0).BackColor

        'determination des tailles de fenetre par ini
        Me.Width = declare32.GetPrivateProfileint("signfse", "widthn", 637, donfds.tcecini)
        Me.Height = declare32.GetPrivateProfileint("signfse", "heightn", 404, donfds.tcecini)
        Me.Top = declare32.GetPrivateProfileint("signfse", "topn", 0, donfds.tcecini)
        Me.Left = declare32.GetPrivateProfileint("signfse", "leftn", 0, donfds.tcecini)

        ' Both sides go through the same conversion, so this is a plain pixel comparison; only a
        ' position past the bottom or right edge is reset, and negative values are kept.
        If VB6.PixelsToTwipsY(Me.Top) > VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) Then Me.Top = 0
        If VB6.PixelsToTwipsX(Me.Left) > VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) Then Me.Left = 0

        Me.Timer1.Interval = declare32.GetPrivateProfileint("signfse", "timer", 1000, donfds.tcecini)
        val = "signfse"
        cle = "BoutonDef"
        ' i holds the BoutonDef option, used below: 2 makes bSigner the default button, and any
        ' other value makes it bEnvoi.
        i = declare32.GetPrivateProfileint(val, cle, 1, donfds.tcecini)

        'Lecture du nombre de FS max par Lot
        Me.inimaxfse = declare32.GetPrivateProfileint("signfse", "maxfseparlot", 20, donfds.tcecini)
        bSelectChange = 0
        ' InitGrid must run before the block below, which indexes columns 0 to 7 that InitGrid
        ' creates.
        Initselect()
        InitGrid()
        val = "signfse"
        cle = "premierlancement140"
        ' The key defaults to 1, so an INI without it runs this block once; writing 0 at the end
        ' keeps it from running again.
        If declare32.GetPrivateProfileint(val, cle, 1, donfds.tcecini) = 1 Then
            res = declare32.WritePrivateProfileString("signfse", "Check5Def", "0", donfds.tcecini)
            ckFS5.CheckState = System.Windows.Forms.CheckState.Unchecked

            ' At 15 twips per pixel, 9435 twips is 629 px, which is widened to 9555 twips (637
            ' px).
            If VB6.PixelsToTwipsX(Me.Width) = 9435 Then Me.Width = VB6.TwipsToPixelsX(9555)
            If ListeFS.Columns(0).Width < 47 Then ListeFS.Columns(0).Width = 47
            If ListeFS.Columns(1).Width < 33 Then ListeFS.Columns(1).Width = 33
            ListeFS.Columns(4).Width = 83
            ListeFS.Columns(5).Width = 60
            ' Columns 3 and 7 are reset only together with column 6, when column 6 is narrower
            ' than 153.
            If ListeFS.Columns(6).Width < 153 Then
                ListeFS.Columns(3).Width = 78
                ListeFS.Columns(6).Width = 153
                ListeFS.Columns(7).Width = 24
            End If
            res = declare32.WritePrivateProfileString("signfse", "premierlancement140", "0", donfds.tcecini)
        End If
        LoadPraticien()
        LoadFS()
        If ModeRechercheLot = 1 Then comboPrat.SelectedIndex = 0
        val = "signfse"
        cle = "selectauto"
        iSelectAuto = declare32.GetPrivateProfileint(val, cle, 1, donfds.tcecini)
        ' selectauto defaults to 1, so the automatic selection runs unless the INI sets it to 0.
        If iSelectAuto <> 0 Then bAuto_Click(bAuto, New System.EventArgs())
        If Me.ListeFS.RowCount > 0 Then Me.ListeFS.ClearSelection()
        PositionnerBoutons(False)
        If i = 2 Then
            Microsoft.VisualBasic.Compatibility.VB6.SetDefault(bSigner, True)
        Else
            Microsoft.VisualBasic.Compatibility.VB6.SetDefault(bEnvoi, True)
        End If
        LoadOK = True
    End Sub

    Private Sub SignFSE_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Any failing assignment is skipped and the rest still run; pasx and pasy are Short, so an
        ' overflowing client size is also skipped silently.
        On Error Resume Next
        Dim pasx As Short
        Dim pasy As Short
        pasx = Me.ClientSize.Width
        pasy = Me.ClientSize.Height
        Me.Frame1.Width = pasx - 4
        Me.ListeFS.Width = pasx - 4
        ' The grid stops 50 px above the bottom, leaving room for two button rows placed at 49 and
        ' 25 px above it.
        Me.ListeFS.Height = pasy - Me.ListeFS.Top - 50
        Me.Tabstrip1.Width = pasx - 4
        Me.bAuto.Top = pasy - 49
        Me.bSigner.Top = pasy - 49
        Me.bImpARL.Top = pasy - 49
        Me.bTrans.Top = pasy - 25
        Me.bDelete.Top = pasy - 25
        Me.bRien.Top = pasy - 25
        Me.bEnvoi.Top = pasy - 25
        Me.bARL.Top = pasy - 49
        Me.btok.Left = pasx - (Me.btok.Width + 10)
        Me.btok.Top = pasy - 25
        ' With btok 75 px wide the threshold is 718 px; below it, bDelete stretches from bARL's
        ' left edge to btok's left edge.
        If pasx > 639 + Me.btok.Width + 4 Then
            Me.bDelete.Width = Me.bARL.Width
        Else
            Me.bDelete.Width = Me.btok.Left - Me.bARL.Left
        End If
        PositionnerPDT_TLA()
    End Sub

    Private Sub SignFSE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim res As Integer
        Dim hdeb As Date
        Dim val As String
        Dim cle As String
        Dim t As DAO.Recordset
        ' Bounds are saved only in the Normal state, so minimized or maximized bounds never
        ' overwrite the stored ones; Trim strips the leading space Str gives positive numbers.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            res = declare32.WritePrivateProfileString("signfse", "widthn", Trim(Str(Me.Width)), donfds.tcecini)
            res = declare32.WritePrivateProfileString("signfse", "heightn", Trim(Str(Me.Height)), donfds.tcecini)
            res = declare32.WritePrivateProfileString("signfse", "topn", Trim(Str(Me.Top)), donfds.tcecini)
            res = declare32.WritePrivateProfileString("signfse", "leftn", Trim(Str(Me.Left)), donfds.tcecini)
        End If
        ' Widths are saved in pixels under the "n" keys, which InitGrid reads before the older
        ' twip keys.
        res = declare32.WritePrivateProfileString("signfse", "col1widthn", Trim(Str(ListeFS.Columns(0).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col2widthn", Trim(Str(ListeFS.Columns(1).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col3widthn", Trim(Str(ListeFS.Columns(2).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col4widthn", Trim(Str(ListeFS.Columns(3).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col5widthn", Trim(Str(ListeFS.Columns(4).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col6widthn", Trim(Str(ListeFS.Columns(5).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col7widthn", Trim(Str(ListeFS.Columns(6).Width)), donfds.tcecini)
        res = declare32.WritePrivateProfileString("signfse", "col8widthn", Trim(Str(ListeFS.Columns(7).Width)), donfds.tcecini)
        Me.pdt_premiereinitok = False
        Me.tla_premiereinitok = False

        'on regarde si on doit proposer de purger la base de données
        val = "purge"
        cle = "purgeafaire"
        ' The check runs only while purgeafaire is 0; once it is set to 1, later closes skip it.
        If declare32.GetPrivateProfileint(val, cle, 0, donfds.tcecini) = 0 Then
            ' hdeb is taken before the recordset opens, so the elapsed time covers the count
            ' query.
            hdeb = Now
            donnpatient.sqlstr = "select count(*) as nomb from stockage_DES"
            t = accesbd32.bdd.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If t.EOF And t.EOF Then
            Else
                val = "purge"
                cle = "nombresel"
                ' A count above nombresel (default 20000) sets the purge flag.
                If t.Fields("nomb").Value > declare32.GetPrivateProfileint(val, cle, 20000, donfds.tcecini) Then
                    Mmain.Log("Nombre de selection max dépassée ... proposition de purge")
                    res = declare32.WritePrivateProfileString("purge", "purgeafaire", "1", donfds.tcecini)
                End If
            End If
            Dim condition = DateDiff(DateInterval.Second, hdeb, Now)
            ' A count that takes longer than dureesel seconds (default 20) also sets the flag; for
            ' example, 25 s > 20 writes purgeafaire=1, even when the row count is small.
            If condition > declare32.GetPrivateProfileint("purge", "dureesel", 20, donfds.tcecini) Then

                Mmain.Log("Durée de selection max dépassée ... proposition de purge")
                res = declare32.WritePrivateProfileString("purge", "purgeafaire", "1", donfds.tcecini)
            End If
            t.Close()
            t = Nothing
        End If
        ' Each recordset is closed and released only if it is open, so a second close or a failed
        ' load does not call Close on Nothing.
        If Not rsfse Is Nothing Then
            rsfse.Close()
            rsfse = Nothing
        End If
        If Not rsPraticien Is Nothing Then
            rsPraticien.Close()
            rsPraticien = Nothing
        End If

    End Sub
    Sub InitGrid()
        ' A failing width assignment is skipped, so the grid still gets its columns and date
        ' format.
        On Error Resume Next
        ListeFS.Columns.Clear()
        ListeFS.Columns.Add("Colums0", "Facture")
        ListeFS.Columns.Add("Colums1", "Lot")
        ListeFS.Columns.Add("Colums2", "Praticien")
        ListeFS.Columns.Add("Colums3", "Patient")
        ListeFS.Columns.Add("Colums4", "N° sécu")
        ListeFS.Columns.Add("Colums5", "Date FS")
        ListeFS.Columns.Add("Colums6", "Mode / Etat")
        ListeFS.Columns.Add("Colums7", "Sél")
        ' The pixel key col1widthn wins; otherwise the older twip key col1width (default 690) is
        ' divided by 15, for example 690 / 15 = 46 px.
        ListeFS.Columns(0).Width = (declare32.GetPrivateProfileint("signfse", "col1widthn", declare32.GetPrivateProfileint("signfse", "col1width", 690, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(1).Width = (declare32.GetPrivateProfileint("signfse", "col2widthn", declare32.GetPrivateProfileint("signfse", "col2width", 750, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(2).Width = (declare32.GetPrivateProfileint("signfse", "col3widthn", declare32.GetPrivateProfileint("signfse", "col3width", 1935, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(3).Width = (declare32.GetPrivateProfileint("signfse", "col4widthn", declare32.GetPrivateProfileint("signfse", "col4width", 1800, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(4).Width = (declare32.GetPrivateProfileint("signfse", "col5widthn", declare32.GetPrivateProfileint("signfse", "col5width", 1335, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(5).Width = (declare32.GetPrivateProfileint("signfse", "col6widthn", declare32.GetPrivateProfileint("signfse", "col6width", 750, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(6).Width = (declare32.GetPrivateProfileint("signfse", "col7widthn", declare32.GetPrivateProfileint("signfse", "col7width", 1845, donfds.tcecini) / 15, donfds.tcecini))
        ListeFS.Columns(7).Width = (declare32.GetPrivateProfileint("signfse", "col8widthn", declare32.GetPrivateProfileint("signfse", "col8width", 690, donfds.tcecini) / 15, donfds.tcecini))
        ' Column 5 holds the FS date and shows as day/month/year.
        ListeFS.Columns(5).DefaultCellStyle.Format = "dd/MM/yyyy"
    End Sub
End Class
