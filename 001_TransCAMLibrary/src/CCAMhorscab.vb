' Lets the user pick a fixed-width CCAM file and list the acts whose code starts with a given
' prefix, whose label contains given text and which CCAMmod.CCAM_ActeExiste reports as absent,
' then saves the rows the user checks. Load opens the CCAM base and stores the chosen file path.
' Command1 runs lecturefichier on that file, which fills ListView1 with code, label, regroupement
' code and price columns. DoEvents keeps Command2 responsive during the scan so it can set the
' actccamarret stop flag. Command3 writes each checked row into ActesCCAM and CCAM_Praticien and
' then closes the form.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports DAO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class CCAMhorscab
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stop flag: Command1 clears it before a scan, Command2 sets it, and lecturefichier tests it
    ''' before reading each line.
    ''' </summary>
    Public actccamarret As Boolean
	Dim rs As DAO.Recordset
	
	''' <summary>
	''' Path of the CCAM file chosen in Load; it stays empty when no usable file was picked, so
	''' Command1 then does nothing.
	''' </summary>
	Dim nomfichierccam As String
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Dir returns an empty string for a missing file, so a file removed since Load is never
        ' opened.
        If nomfichierccam <> "" And Dir(nomfichierccam) <> "" Then
            actccamarret = False
            Command1.Enabled = False
            Command2.Enabled = True
            Command3.Enabled = False
            Try
                lecturefichier(nomfichierccam, Trim(Text1.Text), Trim(Text2.Text))
            Finally
                ' Runs even if the scan throws, so file number 1 is released and the buttons
                ' return to idle: start and save enabled, stop disabled.
                FileClose(1)
                Command1.Enabled = True
                Command2.Enabled = False
                Command3.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps state across lines: Good says whether the last "1010101" header line produced a new
    ''' row, and litem is that row, so the "2100101" and "3100101" lines that follow fill its
    ''' columns. Both filters are upper-cased so the label test ignores case.
    ''' </summary>
    Sub lecturefichier(ByRef fichier As Object, ByRef codea As Object, ByRef libellea As Object)

        Dim Good As Boolean
        Dim idx As Integer
        Dim ligne As String
        Dim indice As Integer
        Dim indice2 As Integer
        Dim litem As System.Windows.Forms.ListViewItem = Nothing
        Dim datenaisPS As String

        datenaisPS = ""
        indice = 1
        codea = UCase(codea)
        libellea = UCase(libellea)
        ListView1.Items.Clear()
        FileOpen(1, fichier, OpenMode.Input)
        While Not EOF(1)
            ' Tested before each line, so a Command2 click, handled by the DoEvents at the bottom
            ' of the loop, ends the scan early.
            If actccamarret = True Then
                FileClose(1)
                Exit Sub
            End If
            indice = indice + 129
            ' lecture de la ligne
            ligne = LineInput(1)
            ' Header line of an act: the code is in columns 8-14 and the label in columns 21-70.
            If Mid(ligne, 1, 7) = "1010101" Then
                indice2 = indice2 + 1
                ' idx counts acts added so far and indice2 counts header lines seen.
                Label1.Text = "Au code " & Mid(ligne, 8, 7) & " " & VB6.Format(idx, "#####0") & "/" & VB6.Format(indice2, "#####0") & " lignes"

                ' With codea "AAF" only codes beginning with AAF pass. An empty codea matches
                ' every code, and an empty libellea matches every label because InStr with an
                ' empty search string returns the start position.
                If VB.Left(Mid(ligne, 8, 7), Len(codea)) = codea Then
                    If InStr(1, UCase(Mid(ligne, 21, 50)), libellea) <> 0 Then

                        ' Only acts the CCAM base does not already hold at the current date are
                        ' offered.
                        If CCAMmod.CCAM_ActeExiste(Now, Mid(ligne, 8, 7)) = False Then
                            Good = True
                            idx = idx + 1
                            litem = ListView1.Items.Add("")
                            litem.Text = Mid(ligne, 8, 7)
                            If litem.SubItems.Count > 1 Then
                                litem.SubItems.Item(1).Text = Trim(Mid(ligne, 21, 50))
                            Else
                                litem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Trim(Mid(ligne, 21, 50))))
                            End If
                            ' Adds an empty column 2 so the regroupement code exists even when no
                            ' qualifying "2100101" line follows; Command3 reads SubItems(2)
                            ' unconditionally.
                            litem.SubItems.Add("")
                            datenaisPS = ""
                        Else
                            Good = False
                        End If
                    Else
                        If VB.Left(Mid(ligne, 8, 7), Len(codea)) > codea Then
                            FileClose(1)
                            Exit Sub
                        Else
                            Good = False
                        End If
                    End If
                Else
                    Good = False
                End If
            End If
            If Good = True Then
                ' The date is taken as year in columns 8-11, month in 12-13 and day in 14-15, then
                ' rebuilt as day/month/year. The first such line dated before today supplies the
                ' code in columns 64-66, and the non-empty datenaisPS blocks later lines for the
                ' same act.
                If Mid(ligne, 1, 7) = "2100101" Then
                    If datenaisPS = "" Then
                        If DateDiff(DateInterval.Day, Now, CDate(Mid(ligne, 14, 2) & "/" & Mid(ligne, 12, 2) & "/" & Mid(ligne, 8, 4))) < 0 Then
                            datenaisPS = Mid(ligne, 14, 2) & "/" & Mid(ligne, 12, 2) & "/" & Mid(ligne, 8, 4)
                            If litem.SubItems.Count > 2 Then
                                litem.SubItems.Item(2).Text = Mid(ligne, 64, 3)
                            Else
                                litem.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Mid(ligne, 64, 3)))
                            End If
                        End If
                    End If
                End If
                If Mid(ligne, 1, 7) = "3100101" Then

                    ' Four integer digits in columns 44-47 and two decimals in 48-49, so "001250"
                    ' gives 12.50. The comma form is tried first and the dot form second,
                    ' whichever the current locale parses. With the comma form only an empty price
                    ' is filled, while the dot form overwrites.
                    If IsNumeric(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)) = True Then
                        If litem.SubItems.Count > 3 Then
                            If litem.SubItems.Item(3).Text = "" Then
                                litem.SubItems.Item(3).Text = VB6.Format(CDbl(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)), "#####0.00")
                            End If
                        Else
                            litem.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, VB6.Format(CDbl(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)), "#####0.00")))
                        End If

                    ElseIf IsNumeric(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)) = True Then

                        If litem.SubItems.Count > 3 Then
                            litem.SubItems.Item(3).Text = VB6.Format(CDbl(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)), "#####0.00")
                        Else
                            litem.SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, VB6.Format(CDbl(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)), "#####0.00")))
                        End If

                    End If

                End If

            End If
            ' Lets the form repaint and process clicks while the loop runs.
            System.Windows.Forms.Application.DoEvents()
        End While
        FileClose(1)

	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		actccamarret = True
		
	End Sub
	
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim i As Integer
        Dim rstemp As DAO.Recordset

        ' Only checked rows are saved.
        For i = 0 To ListView1.Items.Count - 1

            If ListView1.Items.Item(i).Checked = True Then

                ' Looks up the act by code, doubling single quotes so the code sits literally
                ' inside the SQL string. An existing row is edited; otherwise a new one is added
                ' with that code.
                rs = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & Replace(ListView1.Items.Item(i).Text, "'", "''") & "'")

                If (Not rs.EOF) Then
                    rs.Edit()
                Else
                    rs.AddNew()
                    rs.Fields("codeacteccam").Value = (ListView1.Items.Item(i).Text)
                End If
                rs.Fields("libelle").Value = (ListView1.Items.Item(i).SubItems(1).Text)
                ' A row with no price column or an empty one is saved with price 0, and the list
                ' is updated to match so the CDbl conversions below succeed.
                If ListView1.Items.Item(i).SubItems.Count <= 3 OrElse ListView1.Items.Item(i).SubItems(3).Text = "" Then
                    If ListView1.Items.Item(i).SubItems.Count > 3 Then
                        ListView1.Items.Item(i).SubItems(3).Text = "0"
                    Else
                        ListView1.Items.Item(i).SubItems.Insert(3, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "0"))
                    End If
                End If
                rs.Fields("PrixUnitaire").Value = CDbl(ListView1.Items.Item(i).SubItems(3).Text)
                rs.Fields("coderegroupement").Value = (ListView1.Items.Item(i).SubItems(2).Text)
                rs.Update()
                rs.Close()
                rs = Nothing


                ' Searches this practitioner's act with the same code, the price rounded to two
                ' decimals and passed through Mt2SQl, activity 1 and phase 0. If none exists one
                ' is created flagged as a personal act; otherwise the existing one is only
                ' flagged.
                rstemp = CCAM_db.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & " and code_acte = '" & Replace(ListView1.Items.Item(i).Text, "'", "''") & "' and montant = " & Mt2SQl(CDec(VB6.Format(CDbl(ListView1.Items.Item(i).SubItems(3).Text), "0.00"))) & " and activite = '1' and phase = '0' ")
                If (rstemp.EOF) Then
                    rstemp.AddNew()
                    rstemp.Fields("idps").Value = identtableprat
                    rstemp.Fields("code_acte").Value = ListView1.Items.Item(i).Text
                    rstemp.Fields("libelle").Value = (ListView1.Items.Item(i).SubItems(1).Text)
                    rstemp.Fields("libelle_long").Value = (ListView1.Items.Item(i).SubItems(1).Text)
                    rstemp.Fields("montant").Value = CDbl(ListView1.Items.Item(i).SubItems(3).Text)
                    rstemp.Fields("activite").Value = "1"
                    rstemp.Fields("phase").Value = "0"
                    rstemp.Fields("acteperso").Value = True
                    rstemp.Update()
                Else
                    rstemp.Edit()
                    rstemp.Fields("acteperso").Value = True
                    rstemp.Update()
                End If
                rstemp.Close()
                rstemp = Nothing

            End If


        Next i

        ' Closes once every checked row has been written.
        Me.Close()


    End Sub

    Private Sub CCAMhorscab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'demande du fichier CCAM
        On Error Resume Next

        ' If the CCAM base cannot be opened, the form reports it and closes at once.
        If Not CCAM_Init(tcecini, "general", "baseccam") Then
            MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical, "TransCAM")
            Me.Close()
            Exit Sub
        End If

        nomfichierccam = ""
        With dlgCommonDialogOpen
            .FileName = "cam*.*"
            .Filter = "Fichiers CCAM|cam*.*"
            .InitialDirectory = My.Application.Info.DirectoryPath
            ' Every way out without a usable file enables Timer1, whose first tick closes the
            ' form.
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Timer1.Enabled = True : Exit Sub

            If Err.Number = 32755 Then
                Timer1.Enabled = True
                Exit Sub
            End If
            If Len(.FileName) = 0 Then
                Timer1.Enabled = True
                Exit Sub
            End If
            If Dir(.FileName) = "" Then
                Timer1.Enabled = True
                Exit Sub
            End If
            nomfichierccam = (dlgCommonDialogOpen.FileName)
        End With
    End Sub

    Private Sub CCAMhorscab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Keeps the form at least 3000 twips high and 9000 wide, sizes the list to leave 1700
        ' twips below it and 300 beside it, and puts Label1 and Command3 1000 twips above the
        ' bottom edge.
        If _PixelsToTwipsY(Me.Height) < 3000 Then Me.Height = CInt(_TwipsToPixelsY(3000))
        If _PixelsToTwipsX(Me.Width) < 9000 Then Me.Width = CInt(_TwipsToPixelsX(9000))

        ListView1.Height = CInt(_TwipsToPixelsY(_PixelsToTwipsY(Me.Height) - 1700))
        ListView1.Width = CInt(_TwipsToPixelsX(_PixelsToTwipsX(Me.Width) - 300))
        Label1.Top = CInt(_TwipsToPixelsY(_PixelsToTwipsY(Me.Height) - 1000))

        Command3.Top = Label1.Top
    End Sub

    ''' <summary>
    ''' Closes the form on the first tick after Load failed to get a file.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub
End Class
