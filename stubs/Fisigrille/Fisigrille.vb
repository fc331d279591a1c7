' Stand-in for the Fisigrille grid control (Fisigrille.Fisigrille), an outside component that no
' registry serves. It is a DataGridView (its events are the DataGridView ones) with only the members
' the screens call beyond it: column widths and alignment by index (Set_Colwidth, Get_Colwidth,
' Set_Colalignment), printing the grid through System.Drawing.Printing (imprimergrille), exporting
' it to a text file (exportergrille), and the cell access of the older grid that mimpgrid and
' modimp read late-bound (Row, Col, Cols, Text, colwidth, colalignment, Rows as a number).
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Public Class Fisigrille
    Inherits DataGridView

    ''' <summary>Which rows imprimergrille and exportergrille take.</summary>
    Public Enum typeselectionexport
        ' every row
        tout = 0
        aucun = 0
        export_tous = 0
        ' the rows whose flag is True in tabsel (indexed by row); without tabsel, the selected rows
        selection = 1
        export_selection = 1
        ' the rows selected on the grid
        Selection_Positionnee = 2
        selectionOption = 2
    End Enum

    ' Widths given by column index, kept for columns added later.
    Private largeurs As New Dictionary(Of Integer, Integer)
    ' Current cell of the older grid's manner: row 0 is the header row, row n the grid's row n - 1.
    Private ligneCourante As Integer
    Private colonneCourante As Integer
    ' The cell pressed, told once the press has selected it.
    Private enAppui As Boolean
    Private clic As DataGridViewCellEventArgs
    ' The print in progress.
    Private WithEvents PrintDocumentgrille As New PrintDocument
    Private impTitre() As String
    Private impLignes As List(Of Integer)
    Private impSuivante As Integer
    Private impPage As Integer
    Private impTotalPages As Integer
    Private impLignesParPage As Integer
    Private impLignesParPagepaysage As Integer
    Private impFont As Font

    ''' <summary>Sets the width in pixels of column col; 0 hides it. A column not added yet gets it when added.</summary>
    Public Sub Set_Colwidth(ByVal col As Integer, ByVal largeur As Integer)
        largeurs(col) = largeur
        If col < ColumnCount Then appliquerLargeur(Columns(col), largeur)
    End Sub

    ''' <summary>Width in pixels of column col, 0 when hidden.</summary>
    Public Function Get_Colwidth(ByVal col As Integer) As Integer
        If col < ColumnCount Then Return If(Columns(col).Visible, Columns(col).Width, 0)
        If largeurs.ContainsKey(col) Then Return largeurs(col)
        Return 0
    End Function

    Private Sub appliquerLargeur(ByVal colonne As DataGridViewColumn, ByVal largeur As Integer)
        If largeur <= 0 Then
            colonne.Visible = False
        Else
            colonne.Width = Math.Max(largeur, colonne.MinimumWidth)
        End If
    End Sub

    Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
        If largeurs.ContainsKey(e.Column.Index) Then appliquerLargeur(e.Column, largeurs(e.Column.Index))
        MyBase.OnColumnAdded(e)
    End Sub

    ''' <summary>
    ''' A cell clicked with the mouse is told (CellClick) once the click has selected it, as on
    ''' Windows, where the screens read the clicked row from the selection; Mono's grid tells it
    ''' before selecting.
    ''' </summary>
    Protected Overrides Sub OnCellClick(ByVal e As DataGridViewCellEventArgs)
        If enAppui Then clic = e Else MyBase.OnCellClick(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        enAppui = True
        Try
            MyBase.OnMouseDown(e)
        Finally
            enAppui = False
        End Try
        If clic Is Nothing Then Return
        Dim c = clic
        clic = Nothing
        MyBase.OnCellClick(c)
    End Sub

    ''' <summary>
    ''' Prints the chosen rows on the printer picked in the print dialog: the title lines (where
    ''' %date, %page and %totalpages are replaced), the column headers, then the rows, the columns
    ''' sharing the page width as they share the grid's. Returns 0.
    ''' </summary>
    Public Function imprimergrille(ByVal titre() As String, ByVal lignesParPage As Integer, ByVal lignesParPagepaysage As Integer,
                                   ByVal police As String, ByVal taille As Single,
                                   ByVal selection As typeselectionexport, ByVal tabsel() As Boolean) As Integer
        impTitre = titre
        impLignes = lignesChoisies(selection, tabsel)
        impLignesParPage = lignesParPage
        impLignesParPagepaysage = lignesParPagepaysage
        impFont = New Font(police, taille)
        Using pdi As New PrintDialog
            pdi.UseEXDialog = True
            pdi.Document = PrintDocumentgrille
            If pdi.ShowDialog() <> DialogResult.OK Then Return 0
        End Using
        impSuivante = 0
        impPage = 0
        PrintDocumentgrille.Print()
        Return 0
    End Function

    Private Sub PrintDocumentgrille_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocumentgrille.PrintPage
        Dim zone As Rectangle = e.MarginBounds
        Dim hauteur As Single = impFont.GetHeight(e.Graphics)
        Dim colonnes As List(Of DataGridViewColumn) = colonnesVisibles()
        Dim total As Integer = colonnes.Sum(Function(c) c.Width)
        Dim largeursPage As List(Of Single) = colonnes.Select(Function(c) CSng(zone.Width * c.Width / Math.Max(total, 1))).ToList()
        ' The lines asked for (landscape when the page is wider than high), as many as the page holds.
        Dim lignesPage As Integer = If(e.PageBounds.Width > e.PageBounds.Height, impLignesParPagepaysage, impLignesParPage)
        lignesPage = Math.Min(lignesPage, CInt(Math.Floor(zone.Height / hauteur)))
        Dim lignesEntete As Integer = If(impTitre Is Nothing, 0, impTitre.Length) + If(ColumnHeadersVisible, 1, 0)
        Dim lignesDonnees As Integer = Math.Max(1, lignesPage - lignesEntete)
        If impPage = 0 Then impTotalPages = Math.Max(1, CInt(Math.Ceiling(impLignes.Count / lignesDonnees)))
        impPage += 1

        Dim y As Single = zone.Top
        If impTitre IsNot Nothing Then
            For Each ligne As String In impTitre
                If ligne IsNot Nothing Then
                    ligne = Replace(Replace(Replace(ligne, "%totalpages", CStr(impTotalPages)), "%page", CStr(impPage)), "%date", Format(Now, "dd/MM/yyyy"))
                    e.Graphics.DrawString(ligne, impFont, Brushes.Black, zone.Left, y)
                End If
                y += hauteur
            Next
        End If
        If ColumnHeadersVisible Then
            dessinerLigne(e.Graphics, colonnes, largeursPage, zone.Left, y, hauteur, colonnes.Select(Function(c) c.HeaderText).ToList(), Nothing)
            y += hauteur
        End If
        Dim n As Integer = 0
        Do While n < lignesDonnees AndAlso impSuivante < impLignes.Count
            Dim rang As DataGridViewRow = Rows(impLignes(impSuivante))
            dessinerLigne(e.Graphics, colonnes, largeursPage, zone.Left, y, hauteur, colonnes.Select(Function(c) texteCellule(rang.Cells(c.Index))).ToList(), rang)
            y += hauteur
            n += 1
            impSuivante += 1
        Loop
        e.HasMorePages = impSuivante < impLignes.Count
    End Sub

    ' Draws one line, each text cut to its column and aligned as the cell (or, for the headers, the column) is on screen.
    ' Each text is measured and drawn at its point: Mono's printing draws nothing in a layout rectangle only one line high.
    Private Sub dessinerLigne(ByVal g As Graphics, ByVal colonnes As List(Of DataGridViewColumn), ByVal largeursPage As List(Of Single),
                              ByVal x As Single, ByVal y As Single, ByVal hauteur As Single, ByVal textes As List(Of String), ByVal rang As DataGridViewRow)
        For i As Integer = 0 To colonnes.Count - 1
            Dim texte As String = textes(i)
            While texte.Length > 0 AndAlso g.MeasureString(texte, impFont).Width > largeursPage(i)
                texte = texte.Substring(0, texte.Length - 1)
            End While
            Dim reste As Single = largeursPage(i) - g.MeasureString(texte, impFont).Width
            Select Case If(rang Is Nothing, colonnes(i).InheritedStyle, rang.Cells(colonnes(i).Index).InheritedStyle).Alignment
                Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                    g.DrawString(texte, impFont, Brushes.Black, x + reste, y)
                Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                    g.DrawString(texte, impFont, Brushes.Black, x + reste / 2, y)
                Case Else
                    g.DrawString(texte, impFont, Brushes.Black, x, y)
            End Select
            x += largeursPage(i)
        Next
    End Sub

    ''' <summary>
    ''' Writes the chosen rows to fichier, one line a row, the cells of the visible columns joined by
    ''' separateur, after a line of the column headers when entete is True. Returns 0, or -1 when the
    ''' file can't be written.
    ''' </summary>
    Public Function exportergrille(ByVal fichier As String, ByVal separateur As String, ByVal entete As Boolean,
                                   ByVal selection As typeselectionexport, ByVal tabsel() As Boolean) As Integer
        Dim colonnes As List(Of DataGridViewColumn) = colonnesVisibles()
        Try
            Using sortie As New StreamWriter(fichier, False, Encoding.Default)
                sortie.NewLine = vbCrLf
                If entete Then sortie.WriteLine(String.Join(separateur, colonnes.Select(Function(c) c.HeaderText)))
                For Each i As Integer In lignesChoisies(selection, tabsel)
                    sortie.WriteLine(String.Join(separateur, colonnes.Select(Function(c) texteCellule(Rows(i).Cells(c.Index)))))
                Next
            End Using
        Catch ex As IOException
            Return -1
        Catch ex As UnauthorizedAccessException
            Return -1
        End Try
        Return 0
    End Function

    Private Function lignesChoisies(ByVal selection As typeselectionexport, ByVal tabsel() As Boolean) As List(Of Integer)
        Dim choisies As New List(Of Integer)
        Dim selectionnees As New HashSet(Of Integer)
        For Each cellule As DataGridViewCell In SelectedCells
            selectionnees.Add(cellule.RowIndex)
        Next
        For Each rang As DataGridViewRow In Rows
            If rang.IsNewRow Then Continue For
            Select Case selection
                Case typeselectionexport.selection
                    If tabsel Is Nothing Then
                        If Not selectionnees.Contains(rang.Index) Then Continue For
                    ElseIf rang.Index > UBound(tabsel) OrElse Not tabsel(rang.Index) Then
                        Continue For
                    End If
                Case typeselectionexport.Selection_Positionnee
                    If Not selectionnees.Contains(rang.Index) Then Continue For
            End Select
            choisies.Add(rang.Index)
        Next
        Return choisies
    End Function

    Private Function colonnesVisibles() As List(Of DataGridViewColumn)
        Return Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
    End Function

    Private Shared Function texteCellule(ByVal cellule As DataGridViewCell) As String
        If TypeOf cellule.FormattedValue Is String Then Return CStr(cellule.FormattedValue)
        Return Convert.ToString(cellule.Value)
    End Function

    ' The older grid's cell access.

    Public Property Row() As Integer
        Get
            Return ligneCourante
        End Get
        Set(ByVal value As Integer)
            ligneCourante = value
        End Set
    End Property

    Public Property Col() As Integer
        Get
            Return colonneCourante
        End Get
        Set(ByVal value As Integer)
            colonneCourante = value
        End Set
    End Property

    Public ReadOnly Property Cols() As Integer
        Get
            Return ColumnCount
        End Get
    End Property

    ''' <summary>Text of the current cell (Row, Col); row 0 is the column header.</summary>
    Public Shadows Property Text() As String
        Get
            If ligneCourante = 0 Then Return Columns(colonneCourante).HeaderText
            Return texteCellule(Rows(ligneCourante - 1).Cells(colonneCourante))
        End Get
        Set(ByVal value As String)
            If ligneCourante = 0 Then
                Columns(colonneCourante).HeaderText = value
            Else
                Rows(ligneCourante - 1).Cells(colonneCourante).Value = value
            End If
        End Set
    End Property

    ''' <summary>Width of column col in twips (15 a pixel), as the older grid gave it to the printing.</summary>
    Public Function colwidth(ByVal col As Integer) As Integer
        Return Get_Colwidth(col) * 15
    End Function

    ''' <summary>0 left, 1 right, 2 centre, as the column's cells are aligned.</summary>
    Public Function colalignment(ByVal col As Integer) As Integer
        Select Case Columns(col).InheritedStyle.Alignment
            Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                Return 1
            Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>Aligns the cells of column col: 0 left, 1 right, 2 centre.</summary>
    Public Sub Set_Colalignment(ByVal col As Integer, ByVal alignement As Integer)
        Columns(col).DefaultCellStyle.Alignment = If(alignement = 1, DataGridViewContentAlignment.MiddleRight,
                                                     If(alignement = 2, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft))
    End Sub

    Protected Overrides Function CreateRowsInstance() As DataGridViewRowCollection
        Return New Lignes(Me)
    End Function

    ''' <summary>The grid's rows; taken as a number, as the older grid's Rows, they count the header row too.</summary>
    Public Class Lignes
        Inherits DataGridViewRowCollection

        Public Sub New(ByVal grille As DataGridView)
            MyBase.New(grille)
        End Sub

        Public Shared Operator -(ByVal lignes As Lignes, ByVal n As Integer) As Integer
            Dim nombre As Integer = lignes.Count
            If nombre > 0 AndAlso lignes.SharedRow(nombre - 1).IsNewRow Then nombre -= 1
            Return nombre + 1 - n
        End Operator
    End Class
End Class
