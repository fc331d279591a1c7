' Shows, in the Gridreb grid, the payments that getInfosReglements returns for the date typed in
' Text1, and lets the user mark rows to add up their amounts in totr. Load styles the window, sets
' its saved size and position, builds the eight grid columns and puts today's date in Text1. A
' date change, through Text1_TextChanged or the Command1 buttons, calls selrecettes, which
' rebuilds every row and clears the selection. The tabsel flags and totalrecettes are shared by
' selrecettes and Gridreb_CellClick, so the grid rows, the flags and the total always agree.
Imports TransCAM_Library.interface_entree_reglement
Imports Fisigrille.Fisigrille
Friend Class FETATRECETTES
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True during Load, including the DoEvents pass, so Text1_TextChanged does not move focus to
    ''' Text1 while the form is still opening.
    ''' </summary>
    Dim enchargement As Boolean
    ''' <summary>
    ''' Selection flag for each grid row, indexed like the rows; selrecettes sets it to False for
    ''' each row it adds and Gridreb_CellClick flips it.
    ''' </summary>
    Dim tabsel(2000) As Boolean
    ''' <summary>
    ''' Sum of the amounts of the selected rows; it goes back to 0 on each reload, because a reload
    ''' shows every row unselected.
    ''' </summary>
    Dim totalrecettes As Double
    Dim idsel(2000) As Integer

    ''' <summary>
    ''' Rebuilds the grid for the date in Text1, resetting the total first; when getInfosReglements
    ''' returns Nothing the grid is only emptied.
    ''' </summary>
    Sub selrecettes()
        totalrecettes = 0
        totr.text = totalrecettes.ToString("0.00")
        Dim reglements As List(Of infosReglements) = getInfosReglements(Text1.Text)
        If IsNothing(reglements) Then
            ' Pas de résultat.

            With Gridreb
                .Visible = False
                .Rows.Clear()
                .Visible = True
            End With

        Else
            Dim i As Integer
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            With Gridreb
                .Visible = False
                .Rows.Clear()
                .Visible = True
            End With
            ' i starts at -1 and is raised before use, so after Rows.Clear it equals k and the
            ' index of the row just added.
            i = -1

            For k As Integer = 0 To (reglements.Count - 1)

                With Gridreb
                    .Rows.Add()

                    i = i + 1
                    tabsel(i) = False
                    Dim j As Short = 0
                    ' Column 0 holds no value; its red background marks an unselected row and
                    ' turns green in Gridreb_CellClick.
                    .Rows(i).Cells(j).Style.BackColor = System.Drawing.Color.Red
                    j = 1
                    .Rows(i).Cells(j).Value = reglements(k).payeur
                    j = j + 1
                    .Rows(i).Cells(j).Value = reglements(k).banquePayeur
                    j = j + 1
                    .Rows(i).Cells(j).Value = reglements(k).montantPaye.ToString("0.00")
                    j = j + 1
                    .Rows(i).Cells(j).Value = reglements(k).devise
                    j = j + 1
                    .Rows(i).Cells(j).Value = CDate(reglements(k).datePaiement).ToString("dd/MM/yyyy")
                    j = j + 1
                    ' The HP column shows "X" when hp is True and stays empty otherwise.
                    If reglements(k).hp Then
                        .Rows(i).Cells(j).Value = "X"
                    Else
                        .Rows(i).Cells(j).Value = ""
                    End If
                    j = j + 1
                    .Rows(i).Cells(j).Value = reglements(k).remisenbanque
                End With
            Next k

            Gridreb.Visible = True

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        ' Command1 is a control array: 0 goes one day back, 1 one day forward, 2 to the first of
        ' January of the shown year, 3 to today.
        Dim Index As Short = Command1.GetIndex(eventSender)

        If IsDate(Text1.text) Then
            ' Text1_TextChanged reloads only for a year from 1996 up to the
            ' current year. For example, ">" on 31/12 of this year writes 01/01 of next year, so
            ' such a day is loaded here after the text is written.
            If Year(CDate(Text1.text)) > 1990 Then
                Select Case Index
                    Case 0
                        Text1.text = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, CDate(Text1.text)).ToString("dd/MM/yyyy")
                    Case 1
                        Text1.text = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(Text1.text)).ToString("dd/MM/yyyy")
                    Case 2
                        Text1.text = "01/01/" & Trim(Str(Year(CDate(Text1.text))))
                    Case 3
                        Text1.text = Now.ToString("dd/MM/yyyy")
                End Select
                ' These bounds are the complement of those in Text1_TextChanged, so a year from
                ' 1996 to the current year is loaded there and other years above 1990 are loaded
                ' here.
                If (Year(CDate(Text1.text)) <= 1995) Or (Year(CDate(Text1.text)) > Year(Now)) Then Call selrecettes()
            End If
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub FETATRECETTES_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim i As Object
        Dim j As Short
        enchargement = True

        ' The form, grid, total and date box take their colors from controls of
        ' Formsoin.FormSoin_Instance.
        Me.BackColor = Formsoin.FormSoin_Instance.Labpres(0).BackColor
        Gridreb.BackColor = Formsoin.FormSoin_Instance.t1(0).BackColor
        totr.BackColor = Formsoin.FormSoin_Instance.t1(0).BackColor
        Text1.BackColor = Formsoin.FormSoin_Instance.t1(0).BackColor

        ' Saved geometry is read in twips from the "etatrecettes" section of tcecini, with
        ' defaults of 7515 by 5970 at top 1000 and left 500, then converted to pixels.
        Me.Width = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("etatrecettes", "width", 7515, tcecini)))
        Me.Height = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("etatrecettes", "height", 5970, tcecini)))
        Me.Top = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("etatrecettes", "top", 1000, tcecini)))
        Me.Left = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("etatrecettes", "left", 500, tcecini)))

        ' A position beyond the primary screen's height or width is reset to 0 so the window opens
        ' where it can be seen.
        If Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Top) > Teleservices.ImprimanteUtil._PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) Then Me.Top = 0
        If Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Left) > Teleservices.ImprimanteUtil._PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) Then Me.Left = 0

        With Gridreb
            .Rows.Clear()
            .Columns.Clear()
            'Largeur des colones de la Liste
            .Set_Colwidth(0, 300) 'selection

            .Set_Colwidth(1, 1800)
            .Set_Colwidth(2, 1500)
            .Set_Colwidth(3, 1000)
            .Set_Colwidth(4, 400)
            .Set_Colwidth(5, 1000)
            .Set_Colwidth(6, 400)
            .Set_Colwidth(7, 400)

            j = 0
            .Columns.Add("Col" & Trim(Str(j)), "Sel")

            j = 1
            .Columns.Add("Col" & Trim(Str(j)), "Payeur")

            j = 2
            .Columns.Add("Col" & Trim(Str(j)), "Banque")

            j = 3
            .Columns.Add("Col" & Trim(Str(j)), "Montant")

            j = 4
            .Columns.Add("Col" & Trim(Str(j)), "F/E")

            j = 5
            .Columns.Add("Col" & Trim(Str(j)), "Date")

            j = 6
            .Columns.Add("Col" & Trim(Str(j)), "HP")

            j = 7
            .Columns.Add("Col" & Trim(Str(j)), "R")
        End With


        ' Writing a new text raises Text1_TextChanged, which loads the grid for today; the call
        ' below loads it once more.
        Text1.text = Now.ToString("dd/MM/yyyy")

        Call selrecettes()

        ' Pending messages are handled while enchargement is still True, so events raised during
        ' loading do not take focus.
        For i = 1 To 1000
            System.Windows.Forms.Application.DoEvents()
        Next i

        enchargement = False
    End Sub

    Private Sub FETATRECETTES_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize

    End Sub

    ''' <summary>
    ''' Reloads only for a valid date whose year is from 1996 to the current year; other years are
    ''' left to Command1_Click.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Text1.TextChanged
        If IsDate(Text1.text) Then
            If (Year(CDate(Text1.text)) > 1995) And (Year(CDate(Text1.text)) <= Year(Now)) Then
                Call selrecettes()
                If Not enchargement Then Text1.Focus()
            End If
        End If
    End Sub
    Private Sub Gridreb_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Gridreb.CellClick
        ' Only a click in column 1 toggles a row; header clicks have RowIndex -1 and are ignored.
        If e.ColumnIndex = 1 Then

            If e.RowIndex >= 0 Then

                If tabsel(e.RowIndex) Then
                    tabsel(e.RowIndex) = False
                    Gridreb.Rows(e.RowIndex).Cells(0).Style.BackColor = System.Drawing.Color.Red

                    ' The amount is read back from the formatted text in column 3. For example,
                    ' selecting a row that shows 12.50 raises the total from 0.00 to 12.50, and a
                    ' second click brings it back to 0.00.
                    totalrecettes = totalrecettes - CDbl(Gridreb.Rows(e.RowIndex).Cells(3).Value)
                    totr.text = totalrecettes.ToString("0.00")
                Else
                    tabsel(e.RowIndex) = True
                    Gridreb.Rows(e.RowIndex).Cells(0).Style.BackColor = System.Drawing.Color.Green

                    totalrecettes = totalrecettes + CDbl(Gridreb.Rows(e.RowIndex).Cells(3).Value)

                End If
                totr.text = totalrecettes.ToString("0.00")
            End If
        End If
    End Sub
    
End Class
