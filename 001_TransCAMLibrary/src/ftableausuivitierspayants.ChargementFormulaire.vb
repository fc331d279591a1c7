' Drives a form that lists third-party payments still to be received. On load it refreshes the
' data and takes its colours from one INI file. It takes its size and position from a second INI
' file, then fills the grid and practitioner list and restarts Timer1. On close it writes the
' size, position and column widths of four grids back to that second file. The buttons print or
' export Listefs. A double-click on a row opens the acts for the number found in its second
' column.
Option Strict Off
Option Explicit On

#Region "Imports"

Imports Microsoft.Win32
Imports System.IO.Compression
Imports TransCAM_Library.WCF
Imports TransCAM_Library.Common

#End Region

Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form

#Region " Déclarations "
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents cNoFSE As System.Windows.Forms.TextBox
    Public WithEvents cNoLot As System.Windows.Forms.TextBox
    Public WithEvents cPatient As System.Windows.Forms.TextBox
    Public WithEvents cNoSS As System.Windows.Forms.TextBox
    Public WithEvents cDateFSE As System.Windows.Forms.TextBox
    Public WithEvents comboPrat As System.Windows.Forms.ComboBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label

#End Region

#Region " Code buttons Report (). "
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Grows tabsel to one slot per row (upper bound RowCount) while keeping earlier flags, so
        ' the selection mode below has an entry for every row.
        ReDim Preserve tabsel(Listefs.RowCount)
        Call Listefs.imprimergrille(New String() {"Suivi des Tiers payants à recevoir au : %date           page : %page / %totalpages"}, 60, 45, "Arial", 10, Fisigrille.Fisigrille.typeselectionexport.selection, tabsel)
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Dim ns As String
        Dim no As String
        ns = Listefs.Columns.Item(1).HeaderText
        If Listefs.RowCount > 0 Then no = CType(Listefs.Rows.Item(0).Cells(1).Value, String)

        ' Same title with a blank second line, but "tout" prints every row, so no selection array
        ' is passed.
        Call Listefs.imprimergrille(New String() {"Suivi des Tiers payants à recevoir au : %date                                            page : %page / %totalpages", ""}, 60, 45, "Arial", 10.0#, Fisigrille.Fisigrille.typeselectionexport.tout, Nothing)

    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Dim nomfich As String
        ' The tab-separated export goes into the application's own folder under a fixed name.
        nomfich = My.Application.Info.DirectoryPath & "\suivitiers.txt"

        Call Listefs.exportergrille(nomfich, vbTab, False, Fisigrille.Fisigrille.typeselectionexport.tout, Nothing)
    End Sub
#End Region

#Region " Code buttons Form (). "
    Private Sub ftableausuivitierspayants_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Cpt As Short
        Dim intans As Short
        Dim ans As String = Space(255)
        ' Stays True for the whole load and is cleared only after the DoEvents loop below.
        enchargement = True

        refresh_bdd()

        ' The call returns the number of characters copied into the 255-space buffer. Left keeps
        ' only those characters. With no key, the default "0" gives OLE colour 0. The section name
        ' depends on wspecia.
        intans = GetPrivateProfileString("specia" & wspecia, "couleurpl", "0", ans, 250, fisisoinini)
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Microsoft.VisualBasic.Left(ans, intans)))
        intans = GetPrivateProfileString("specia" & wspecia, "couleurpg", "0", ans, 250, fisisoinini)
        Me.Listefs.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Microsoft.VisualBasic.Left(ans, intans)))
        ' "widthn" holds pixels saved on close. When it is missing, the older "width" entry, in
        ' twips with a default of 7725, is converted to pixels. For example, at 15 twips per pixel
        ' that default becomes 515.
        Me.Width = GetPrivateProfileint("tableausuivitierspayants", "widthn", CInt(mimpgrid._TwipsToPixelsX(GetPrivateProfileint("tableausuivitierspayants", "width", 7725, tcecini))), tcecini)
        Me.Height = GetPrivateProfileint("tableausuivitierspayants", "heightn", CInt(mimpgrid._TwipsToPixelsY(GetPrivateProfileint("tableausuivitierspayants", "height", 6120, tcecini))), tcecini)
        ' Position defaults to the top-left corner when nothing has been saved yet.
        Me.Top = GetPrivateProfileint("tableausuivitierspayants", "topn", 0, tcecini)
        Me.Left = GetPrivateProfileint("tableausuivitierspayants", "leftn", 0, tcecini)

        ' Held False while initgrid and LoadPraticien fill the controls and switched on only after
        ' loading.
        bSelectChange = False

        Call initgrid()
        Call LoadPraticien()

        Dim i As Short
        ' Eleven passes let messages queued during initialisation be handled while enchargement is
        ' still True.
        For i = 0 To 10
            Application.DoEvents()
        Next i
        enchargement = False
        bSelectChange = True
        ' Turning the timer off then on restarts its interval from zero.
        Timer1.Enabled = False
        Timer1.Enabled = True

    End Sub

    Private Sub ftiers_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim ncol As Integer
        Dim sTemp As String
        ' Only a normal window is saved, so maximised or minimised bounds never overwrite the
        ' stored ones.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before positive numbers, and Trim removes it before
            ' writing.
            sTemp = Trim(Str(Me.Width))
            WritePrivateProfileString("tableausuivitierspayants", "widthn", sTemp, tcecini)
            sTemp = Trim(Str(Me.Height))
            WritePrivateProfileString("tableausuivitierspayants", "heightn", sTemp, tcecini)

            sTemp = Trim(Str(Me.Top))
            WritePrivateProfileString("tableausuivitierspayants", "topn", sTemp, tcecini)
            sTemp = Trim(Str(Me.Left))
            WritePrivateProfileString("tableausuivitierspayants", "leftn", sTemp, tcecini)

            If Listefs.ColumnCount > 0 Then
                For ncol = 0 To Listefs.Columns.Count - 1
                    ' There is one key per column index, e.g. listefscolwidthn0. Option Strict Off
                    ' lets the integer width pass where a string is expected.
                    WritePrivateProfileString("tableausuivitierspayants", "listefscolwidthn" & ncol, Listefs.Columns(ncol).Width, tcecini)
                Next
            End If

            If Listereglements.ColumnCount > 0 Then
                For ncol = 0 To Listereglements.Columns.Count - 1
                    WritePrivateProfileString("tableausuivitierspayants", "listereglementscolwidthn" & ncol, Listereglements.Columns(ncol).Width, tcecini)
                Next
            End If

            If Nonaffectes.ColumnCount > 0 Then
                For ncol = 0 To Nonaffectes.Columns.Count - 1
                    WritePrivateProfileString("tableausuivitierspayants", "Nonaffectescolwidthn" & ncol, Nonaffectes.Columns(ncol).Width, tcecini)
                Next
            End If

            If Listerejets.ColumnCount > 0 Then
                For ncol = 0 To Listerejets.Columns.Count - 1
                    WritePrivateProfileString("tableausuivitierspayants", "Rejetscolwidthn" & ncol, Listerejets.Columns(ncol).Width, tcecini)
                Next
            End If

        End If

    End Sub
#End Region

#Region "Code Grille (Listerejets_CellDoubleClick)."
    Private Sub Gridreb_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Listefs.CellDoubleClick
        ' Row index -1 is the header row, which holds no data.
        If e.RowIndex = -1 Then Exit Sub
        Dim sTemp As String
        Dim ipos As Integer
        Dim nNoFSE As Long
        sTemp = CType(Listefs.Rows.Item(e.RowIndex).Cells(1).Value, String)
        ipos = InStr(sTemp, "/")
        ' Leaves when there is no "/" (InStr gives 0) or when it is the first character, since no
        ' number would remain.
        If ipos <= 1 Then Exit Sub
        nNoFSE = 0
        sTemp = Mid(sTemp, 1, ipos - 1)
        ' A total row carries a trailing "T" before the "/". For example, "123T/..." gives ipos 5
        ' and sTemp "123T", which becomes "123" and so nNoFSE 123.
        If Mid(sTemp, Len(sTemp), 1) = "T" Then
            'on a cliqué sur une ligne TOTAL
            sTemp = Mid(sTemp, 1, Len(sTemp) - 1)
        End If
        If ipos > 1 Then nNoFSE = Val(sTemp)

        ' IsNumeric rejects text such as "12A", which Val alone would still read as 12.
        If (IsNumeric(sTemp)) And nNoFSE > 0 Then
            Call VisualiserActes(nNoFSE, False)
        End If

    End Sub

    Private Sub Gridreb_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Listefs.Resize

    End Sub
#End Region

End Class
