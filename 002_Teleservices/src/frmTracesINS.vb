' Reads two connection logs from the TLSI folder of the patient software directory, turns their
' records into rows of a details ListView, and sorts the rows newest first. The Load handler
' builds the columns and then calls rafraichirListe, which parses the semicolon-separated main log
' record by record and the history log line by line. Each row's Tag is an index into ListDetails,
' which holds the INS request text that the mouse handler shows when the "?" cell is clicked.
' getNomPraticien turns a practitioner identifier into a name, and ListViewItemComparer orders
' rows by the date it parses back from the first column.
Option Compare Text
Imports Microsoft.Win32
Imports System.Globalization
Imports System.IO
Public Class frmTracesINS

    ''' <summary>
    ''' Gets one entry per row, in the order rows are built, so a row's Tag always equals its
    ''' entry's index; an empty entry means the row has no details.
    ''' </summary>
    Private ListDetails As New List(Of String)

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a row from one history line split on ';': field 1 is the practitioner, field 2 the
    ''' name after its colon, field 3 the first name with or without a label, field 4 a labelled
    ''' value, and fields 6 and 7 are joined as "a-b".
    ''' </summary>
    Private Sub addItemHisto(dateHisto As DateTime, splLignHisto() As String)
        Dim itm As New ListViewItem
        itm.Text = dateHisto.ToString("Le dd/MM/yyyy à HH:mm:ss:ff")
        itm.SubItems.Add("Manuel")
        Dim sMatri As String = ""
        If splLignHisto.Length >= 8 Then
            sMatri = splLignHisto(6).Trim & "-" & splLignHisto(7).Trim
        ElseIf splLignHisto.Length >= 7 Then
            sMatri = splLignHisto(6).Trim
        End If
        itm.SubItems.Add(sMatri)
        ' Field 2 must hold a colon; without one, taking index 1 of the split throws.
        Dim sNom As String = splLignHisto(2).Trim.Split(":")(1).Trim
        Dim x As Int16 = 3
        itm.SubItems.Add(sNom.Trim)
        Dim sPrenom As String = splLignHisto(x).Trim()
        If sPrenom.Contains(":") Then
            itm.SubItems.Add(splLignHisto(x).Trim.Split(":")(1).Trim)
        Else
            itm.SubItems.Add(sPrenom)
        End If
        ' Length of at least 5 guarantees field 4 exists before it is read, e.g. a 5-field line
        ' fills this cell, a 4-field line leaves it empty.
        If (splLignHisto.Length >= (2 + x)) AndAlso splLignHisto(x + 1).Contains(":") Then
            itm.SubItems.Add(splLignHisto(x + 1).Trim.Split(":")(1).Trim)
        Else
            itm.SubItems.Add("")
        End If
        splLignHisto(1) = splLignHisto(1).Replace("PRATICIEN :", "").Trim()
        itm.SubItems.Add(getNomPraticien(splLignHisto(1)))
        ' Adds an empty detail only to keep Tag indexes aligned with ListDetails; no "?" cell is
        ' added, so history rows never open a popup.
        Me.ListDetails.Add("")

        itm.Tag = Me.ListDetails.Count - 1

        Me.ListView1.Items.Add(itm)

    End Sub

    ''' <summary>
    ''' Returns the name and first name of the first practitioner whose identifier starts with rpps,
    ''' e.g. "1234" matches "123456789"; an empty input or no match returns the input unchanged.
    ''' </summary>
    Function getNomPraticien(rpps As String) As String
        Dim listePraticiens As List(Of structures_publiques_generales.infoPraticien) =
           structures_publiques_generalesVB.teleservices_librairie.getListePraticiens()


        Dim praticienTrouve As structures_publiques_generales.infoPraticien = Nothing
        Dim trouve As Boolean = False
        If rpps.Length > 0 Then
            For p As Int32 = 0 To listePraticiens.Count - 1
                ' Under Option Compare Text this equality ignores case.
                If Strings.Left(listePraticiens(p).rppsPs, rpps.Length) = rpps Then
                    praticienTrouve = listePraticiens(p)
                    trouve = True
                    Exit For
                End If
            Next
            If trouve = False Then
                trouve = False
            End If
        End If
        If trouve = False Then
            Return rpps
        Else
            Return praticienTrouve.nomPs & " " & praticienTrouve.prenomPs
        End If
    End Function
    Private Sub rafraichirListe()
        ListView1.Items.Clear()

        Dim sLog As String = ""
        ' A missing file leaves the text empty, so the parse below finds no records.
        If File.Exists(structures_publiques_generalesVB.teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/FisiINS.log") Then
            Dim FS As IO.FileStream = File.Open(structures_publiques_generalesVB.teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/FisiINS.log", FileMode.Open)
            sLog = StreamUtil.GetStandardStringFromStream(FS, False)
            FS.Close()
        End If

        Dim sHisto As String = ""
        If File.Exists(structures_publiques_generalesVB.teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/FisiINS_HISTO.log") Then
            Dim FS As IO.FileStream = File.Open(structures_publiques_generalesVB.teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/FisiINS_HISTO.log", FileMode.Open)
            sHisto = StreamUtil.GetStandardStringFromStream(FS, False)
            FS.Close()
        End If

        Me.ListDetails.Clear()
        ' A record in the main log starts at a date field, followed at fixed offsets by the time
        ' (+1), modification (+3, +4), practitioner (+5), identity (+6) and modality (+7), then an
        ' optional "REQUETE INS:" field and an optional response block.
        Dim splListe() As String = sLog.Split(";")
        Dim splListeHisto() As String = sHisto.Split(vbCrLf)
        Dim iHisto As Int32 = 0
        ''Saisie d'une connexion
        Dim i As Int32 = 0
        ' Split always returns at least one element, so index 0 is safe to read even for an empty
        ' log.
        splListe(i) = splListe(i).Replace(vbLf, "")
        Dim ligne As String = splListe(i)
        Do
            If IsDate(ligne) = True Then
                Dim sDetails As String = ""
                Dim dateConnexion As DateTime = ligne
                Dim dep As String = splListe(i + 1)
                Dim tryDate As DateTime
                ' Joins the date and time fields to keep hundredths of a second, e.g. time
                ' "14:22:10:37" gives 14:22:10.37; if that fails, the date alone from IsDate is
                ' kept.
                If DateTime.TryParseExact(ligne & ";" & splListe(i + 1), "dd/MM/yyyy;HH:mm:ss:ff", CultureInfo.InvariantCulture, DateTimeStyles.None, tryDate) Then
                    dateConnexion = tryDate
                End If

                Dim nom As String = ""
                Dim prenom As String = ""
                Dim dateNaissance As String = ""
                Dim modalite As String = splListe(i + 7).Split(":")(1).Trim()
                Dim praticien As String = splListe(i + 5).Split(":")(1).Trim()
                Dim modification As String = splListe(i + 3).Trim & ";" & splListe(i + 4).Trim
                Dim champIdentite As String = splListe(i + 6)

                ' Splitting with a count of 2 keeps colons inside the request text; moving i by
                ' one shifts every later +8 offset onto the response block.
                If (i + 8) < splListe.Length AndAlso splListe(i + 8).Contains("REQUETE INS:") Then
                    sDetails = splListe(i + 8).Split(New Char() {":"c}, 2)(1).Trim()
                    i = i + 1
                End If

                If (i + 8) < splListe.Length Then
                    ''SI REPRISE PATIENT REPONSE TELESERVICE
                    Dim splLignes() As String = splListe(i + 8).Split(vbCr)

                    If splLignes.Length > 7 Then
                        Dim splMatricule() As String = splLignes(1).Split(":")

                        If IsNumeric(splMatricule(splMatricule.Count - 1).Trim()) Then

                        End If

                        If splLignes(4).Split(":").Length = 2 Then
                            nom = splLignes(4).Split(":")(1).Trim()
                            prenom = splLignes(5).Split(":")(1).Trim()
                            dateNaissance = splLignes(3).Split(":")(1).Trim()
                        End If

                        ' Skips the eight record fields plus the response field, so ligne becomes
                        ' the next candidate date.
                        i = i + 9
                        ligne = splListe(i).Replace(vbLf, "").Replace(vbCr, "")

                    Else
                        ' Without a response, the identity field after its colon is taken as a
                        ' numeric patient identifier; CInt needs it to be a number.
                        Dim IdentitePatient As String = champIdentite.Split(":")(1).Trim()
                        If IdentitePatient.Length > 0 Then
                            Dim infoPat As structures_publiques_cartevitale.donnpatass = structures_publiques_generalesVB.teleservices_librairie.getInfosPatientBaseIdent(CInt(IdentitePatient))
                            If infoPat IsNot Nothing Then
                                nom = infoPat.nomNaissance
                                ' Prefers the birth name and falls back to the usual name when it
                                ' is empty.
                                If nom.Length = 0 Then
                                    nom = infoPat.nom
                                End If
                                prenom = infoPat.prenom
                            End If
                        End If
                        i = i + 8
                        ligne = splListe(i).Replace(vbLf, "").Replace(vbCr, "")
                    End If

                Else
                    ' Not enough fields remain for a response; this jump puts i at or past the
                    ' end, so the loop condition then exits.
                    i = i + 8
                End If


                Me.ListDetails.Add(sDetails)

                Dim itm As New ListViewItem
                itm.Text = dateConnexion.ToString("Le dd/MM/yyyy à HH:mm:ss:ff")
                itm.SubItems.Add(modalite)
                itm.SubItems.Add(modification)
                itm.SubItems.Add(nom)
                itm.SubItems.Add(prenom)
                itm.SubItems.Add(dateNaissance)
                itm.SubItems.Add(getNomPraticien(praticien))
                itm.Tag = Me.ListDetails.Count - 1
                ' The "?" in column 7 marks rows with request details and is what the click
                ' handler looks for.
                If sDetails.Length > 0 Then
                    itm.SubItems.Add("?")
                Else
                    itm.SubItems.Add("")
                End If


                Me.ListView1.Items.Add(itm)
            Else
                ' Non-date fields are skipped one at a time, stopping once fewer than six fields
                ' remain after i.
                i = i + 1
                If i >= splListe.Length - 5 Then
                    Exit Do
                End If
                ligne = splListe(i).Replace(vbLf, "").Replace(vbCr, "")
            End If
        Loop While i < splListe.Length - 5

        ' Only history lines whose first field parses as "dd/MM/yyyy HH:mm:ss" become rows; blank
        ' or other lines are ignored.
        For iHisto = 0 To splListeHisto.Length - 1
            Dim splLigneHisto() As String = splListeHisto(iHisto).Replace(vbCr, "").Trim().Split(";")
            Dim tryDate As DateTime
            If DateTime.TryParseExact(splLigneHisto(0).Trim(), "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, tryDate) Then
                addItemHisto(tryDate, splLigneHisto)
            End If
        Next
        Me.ListView1.Update()
        ' The comparer is set after every row is added, then Sort orders all rows from both logs
        ' together by date.
        Me.ListView1.ListViewItemSorter = New ListViewItemComparer(0)
        Me.ListView1.Sort()
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Clear also removes columns, so the columns are rebuilt here before the list is filled.
    ''' </summary>
    Private Sub ListeDerniersPatientsDMP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ListView1.Clear()
        Me.ListView1.Font = New Font("Arial", 12, FontStyle.Regular)


        Me.ListView1.Columns.Add("Date", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Modalité d'appel", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Modification", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Nom de Naissance", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("1er Prenom de Naissance", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Matricule INS", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Utilisateur Responsable", 120, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Details", 20, HorizontalAlignment.Left)

        Me.ListView1.View = View.Details

        ' Leaves automatic text sorting off so only the date comparer decides order.
        Me.ListView1.Sorting = SortOrder.None
        rafraichirListe()

    End Sub

    Public Class ListViewItemComparer
        Implements IComparer

        Private col As Int32
        Public Sub New()
            col = 0
        End Sub

        Public Sub New(column As Int32)
            col = column
        End Sub

        ''' <summary>
        ''' Reverses the "Le dd/MM/yyyy à HH:mm:ss:ff" display format that both kinds of row use;
        ''' text that does not parse gives DateTime.MinValue, which sorts last.
        ''' </summary>
        Public Function getDateFromText(d As String) As DateTime
            d = d.Replace("Le ", "")
            d = d.Replace("à ", "")
            Dim tryDate As DateTime
            If Not DateTime.TryParseExact(d, "dd/MM/yyyy HH:mm:ss:ff", CultureInfo.InvariantCulture, DateTimeStyles.None, tryDate) Then
                Return DateTime.MinValue
            Else
                Return tryDate
            End If
        End Function
        Private Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            ' Returns 1 when x is earlier, so later dates come first; it never returns 0, so equal
            ' dates give -1.
            Return IIf(getDateFromText(DirectCast(x, ListViewItem).SubItems(col).Text) < getDateFromText(DirectCast(y, ListViewItem).SubItems(col).Text), 1, -1)
        End Function
    End Class


    Private Sub ListView1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDown
        Dim LV As ListView = CType(sender, ListView)
        Dim hi As ListViewHitTestInfo = LV.HitTest(e.Location)
        ' Clicks outside any item or cell are ignored.
        If hi.Item Is Nothing OrElse hi.SubItem Is Nothing Then Exit Sub
        Dim rowNum As Integer = hi.Item.Index
        Dim colNum As Integer = hi.Item.SubItems.IndexOf(hi.SubItem)
        Dim subItemText As String = hi.SubItem.Text
        ' Only the "?" cell of column 7 opens the popup, and the row's Tag picks its entry in
        ' ListDetails.
        If colNum = 7 AndAlso subItemText = "?" Then
            MsgBox(Me.ListDetails(hi.Item.Tag), MsgBoxStyle.Information, "Détails de la requete INS")
        End If
    End Sub

End Class
