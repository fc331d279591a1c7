''' <summary>
''' Lets the user pick a French region on a map and stores the choice as a two-character region code
''' under "codeRegion" in the "reclamation" section of a profile file. On load, one mask bitmap per
''' region is read into a list, and each mask's position in that list is the index that every lookup
''' table below uses. The first selection comes from the stored code or, if none is stored, from a
''' department number. Moving the mouse hit-tests the masks to track the region under the pointer, a
''' click copies it into the selection, and painting lays the hovered and selected masks over the
''' full map. The select button writes the code of the selection back and closes the form, and
''' closing disposes the masks.
''' </summary>
Friend Class ChoixRegion
    ''' <summary>
    ''' Index into images of the region under the mouse, or -1 when the pointer is over no mask.
    ''' </summary>
    Dim imageIndex As Integer = -1
    ''' <summary>
    ''' Index of the chosen region, or -1 when nothing is chosen; the label shows it and the select
    ''' button saves it.
    ''' </summary>
    Dim imageSelectedIndex As Integer = -1
    ''' <summary>
    ''' Masks in the fixed order the load handler adds them; position i here must match case i in
    ''' getRegionCode, getRegionName and getRegionIndex.
    ''' </summary>
    Dim images As New List(Of Bitmap)

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        Dim x As Int32 = e.Location.X
        Dim y As Int32 = e.Location.Y

        ' Keeping the old index lets the form repaint only when the hovered region changes, not on
        ' every mouse move.
        Dim previous = imageIndex
        imageIndex = -1

        ' The mouse position is read directly as a bitmap pixel, so the masks are hit-tested at
        ' picture box coordinates. A pixel with any nonzero red component counts as inside, and if
        ' several masks cover that point the last one in the list wins.
        For i = 0 To images.Count - 1
            If images(i).GetPixel(x, y).R Then
                imageIndex = i
            End If
        Next

        If previous <> imageIndex Then

            Refresh()
        End If
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.CompositingMode =
            Drawing2D.CompositingMode.SourceOver
        ' With neither a hovered nor a selected region, nothing is drawn here. Otherwise the full
        ' map goes first and the masks are layered on it, with the selection last so it stays on
        ' top of the hover.
        If Me.imageIndex >= 0 Or Me.imageSelectedIndex >= 0 Then
            ' The base map is opened from disk on each paint and released when the Using block
            ' ends.
            Using img As Image = Image.FromFile(Application.StartupPath + "\images\carte_regions_plein.png")
                'Paint your image(s)
                e.Graphics.DrawImage(img, 0, 0, 500, 462)
            End Using
            If Me.imageIndex >= 0 Then
                Dim bmp As Bitmap = Me.images(Me.imageIndex)
                e.Graphics.DrawImage(bmp, 0, 0, 500, 462)
            End If

            If Me.imageSelectedIndex >= 0 Then
                Dim bmp As Bitmap = Me.images(Me.imageSelectedIndex)
                e.Graphics.DrawImage(bmp, 0, 0, 500, 462)
            End If
        End If
    End Sub

    Private Sub ChoixRegion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Bitmaps from an earlier load are released before the list is cleared, so a second load
        ' does not keep the old files open.
        For Each bmp As Bitmap In images
            bmp.Dispose()
        Next
        ' The order of the Add calls below fixes each region's index for every other method;
        ' inserting or moving one shifts all the tables.
        images.Clear()
        'Alsace Grand est
        images.Add(Image.FromFile(Application.StartupPath + "\images\alsace.png"))
        'Aquitaine nouvelle Aquitaine
        images.Add(Image.FromFile(Application.StartupPath + "\images\aquitaine.png"))
        'Auvergne Auvergne Rhone Alpes
        images.Add(Image.FromFile(Application.StartupPath + "\images\auvergne.png"))
        'Bourgogne Bourgogne Franche Comte
        images.Add(Image.FromFile(Application.StartupPath + "\images\bourgogne.png"))
        'Bretagne
        images.Add(Image.FromFile(Application.StartupPath + "\images\bretagne.png"))
        'Centre Centre val de Loire
        images.Add(Image.FromFile(Application.StartupPath + "\images\centre.png"))
        'Corse
        images.Add(Image.FromFile(Application.StartupPath + "\images\corse.png"))
        'Guadeloupe
        images.Add(Image.FromFile(Application.StartupPath + "\images\guadeloupe.png"))
        'Guyane
        images.Add(Image.FromFile(Application.StartupPath + "\images\guyane.png"))
        'Ile de France
        images.Add(Image.FromFile(Application.StartupPath + "\images\ileDeFrance.png"))
        'Loire Pays de la Loire
        images.Add(Image.FromFile(Application.StartupPath + "\images\loire.png"))
        'Martinique
        images.Add(Image.FromFile(Application.StartupPath + "\images\martinique.png"))
        'Mayotte
        images.Add(Image.FromFile(Application.StartupPath + "\images\mayotte.png"))
        'Normandie
        images.Add(Image.FromFile(Application.StartupPath + "\images\normandie.png"))
        'NPC Hauts de France
        images.Add(Image.FromFile(Application.StartupPath + "\images\npc.png"))
        'Occitanie
        images.Add(Image.FromFile(Application.StartupPath + "\images\occitanie.png"))
        'PACA Paca
        images.Add(Image.FromFile(Application.StartupPath + "\images\paca.png"))
        'reunion
        images.Add(Image.FromFile(Application.StartupPath + "\images\reunion.png"))

        Dim departement As String
        ' A 256-character space buffer receives the profile value. Only its first two characters
        ' are kept, so a stored code must be exactly two characters.
        Dim str As String = New String(CChar(" "), 256)

        Call GetPrivateProfileString("reclamation", "codeRegion", "00", str, 255, tcecini)
        departement = Strings.Left(str, 2)

        ' "00" is the default returned when the key is missing. The region is then derived from
        ' the first two characters of bloc1cps.Fields(2), read as a department number: for example
        ' "35" gives index 4, Bretagne.
        If departement = "00" Then
            departement = Strings.Left(bloc1cps.Fields(2), 2)
            Me.imageSelectedIndex = getImageIndexFromDepartement(departement)
        Else
            ' A stored code that is not in the list gives -1 here, which leaves no region selected
            ' and an empty label.
            Me.imageSelectedIndex = getRegionIndex(departement)

        End If
        Me.regionLbl.Text = getRegionName(Me.imageSelectedIndex)

    End Sub

    ''' <summary>
    ''' Maps a two-character department number to a mask index. Only mainland departments and
    ''' Corsica are listed, so indices 7, 8, 11, 12 and 17 are never returned. Any unlisted value,
    ''' including an empty or one-character string, falls back to 9.
    ''' </summary>
    Private Shared Function getImageIndexFromDepartement(departement As String) As Integer
        Dim i As Integer
        Select Case departement
            Case "75", "91", "92", "93", "94", "95", "77", "78" 'Ile de France
                i = 9
            Case "22", "29", "35", "56" ' Bretagne
                i = 4
            Case "50", "14", "61", "27", "76" ' Normandie
                i = 13
            Case "08", "51", "10", "52", "55", "54", "57", "88", "67", "68" 'Grand Est
                i = 0
            Case "79", "86", "17", "16", "87", "23", "19", "24", "33", "47", "40", "64" ' nouvelle aquitaine
                i = 1
            Case "03", "63", "15", "43", "42", "69", "01", "74", "73", "38", "26", "07" ' Auvergne Rhone Alpes
                i = 2
            Case "62", "59", "80", "60", "02" ' Hauts de France
                i = 14
            Case "89", "21", "58", "71", "70", "25", "39", "90" 'Bourgogne Franche Comte
                i = 3
            Case "28", "45", "41", "18", "36", "37" 'Centre Val de Loire
                i = 5
            Case "53", "72", "49", "44", "85" ' Pays de la Loire
                i = 10
            Case "46", "12", "82", "81", "32", "31", "65", "09", "48", "30", "34", "11", "66" ' Occitanie
                i = 15
            Case "05", "04", "06", "84", "13", "83" ' Provence Alpes Cote d'Azur
                i = 16
            ' Corsica is matched by "20" because callers pass only two characters.
            Case "20" ' Corse
                i = 6
            Case Else
                i = 9
        End Select
        Return i
    End Function

    ''' <summary>
    ''' Inverse of getRegionCode: turns a stored region code into a mask index, for example "53"
    ''' gives 4. Codes not in the list give -1.
    ''' </summary>
    Private Function getRegionIndex(code As String) As Integer
        Dim i As Integer
        Select Case code
            Case "44" 'Grand est
                i = 0
            Case "75" 'Nouvelle aquitaine
                i = 1
            Case "84" ' Auvergne rhone alpes
                i = 2
            Case "27" 'Bourgogne Franche Comté
                i = 3
            Case "53" 'Bretagne
                i = 4
            Case "24" 'Centre val de Loire
                i = 5
            Case "94" 'Corse
                i = 6
            Case "01" 'Guadeloupe
                i = 7
            Case "03" 'Guyane
                i = 8
            Case "11" ' Ile de France
                i = 9
            Case "52" ' Pays de la Loire
                i = 10
            Case "02" 'Martinique
                i = 11
            Case "06" 'Mayotte
                i = 12
            Case "28" 'Normandie
                i = 13
            Case "32" 'Hauts de France
                i = 14
            Case "76" 'Occitanie
                i = 15
            Case "93" 'PACA
                i = 16
            Case "04" 'La Reunion
                i = 17
            Case Else
                i = -1
        End Select

        Return i
    End Function

    ''' <summary>
    ''' The code of the region a department lies in, as the region's mask is found for it.
    ''' </summary>
    Public Shared Function getRegionCodeDeDepartement(departement As String) As String
        ' Chains the department-to-index table with the index-to-code table: "29" gives index 4
        ' and then "53", while an unlisted department gives 9 and then "11".
        Return getRegionCode(getImageIndexFromDepartement(departement))
    End Function
    ''' <summary>
    ''' Region code for a mask index, using the same indices as images. Indices outside 0 to 17,
    ''' including -1, give an empty string.
    ''' </summary>
    Private Shared Function getRegionCode(index As Integer) As String
        Dim str As String
        Select Case index
            Case 0
                str = "44"
            Case 1
                str = "75"
            Case 2
                str = "84"
            Case 3
                str = "27"
            Case 4
                str = "53"
            Case 5
                str = "24"
            Case 6
                str = "94"
            Case 7
                str = "01"
            Case 8
                str = "03"
            Case 9
                str = "11"
            Case 10
                str = "52"
            Case 11
                str = "02"
            Case 12
                str = "06"
            Case 13
                str = "28"
            Case 14
                str = "32"
            Case 15
                str = "76"
            Case 16
                str = "93"
            Case 17
                str = "04"
            Case Else
                str = ""
        End Select

        Return str
    End Function

    ''' <summary>
    ''' Display name for a mask index, in the same order as images; -1 or any other unmapped index
    ''' yields an empty label.
    ''' </summary>
    Private Function getRegionName(index As Integer) As String
        Dim str As String
        Select Case index
            Case 0
                str = "Grand Est"
            Case 1
                str = "Nouvelle Aquitaine"
            Case 2
                str = "Auvergne Rhône Alpes"
            Case 3
                str = "Bourgogne Franche Comté"
            Case 4
                str = "Bretagne"
            Case 5
                str = "Centre Val de Loire"
            Case 6
                str = "Corse"
            Case 7
                str = "Guadeloupe"
            Case 8
                str = "Guyane"
            Case 9
                str = "Ile de France"
            Case 10
                str = "Pays de la Loire"
            Case 11
                str = "Martinique"
            Case 12
                str = "Mayotte"
            Case 13
                str = "Normandie"
            Case 14
                str = "Hauts de France"
            Case 15
                str = "Occitanie"
            Case 16
                str = "Provence Alpes Côte d'Azur"
            Case 17
                str = "La Réunion"
            Case Else
                str = ""
        End Select

        Return str
    End Function

    Private Sub SelBt_Click(sender As Object, e As EventArgs) Handles SelBt.Click
        ' With no selection the index is -1, so an empty code is written.
        Dim A As String = getRegionCode(Me.imageSelectedIndex)
        Call WritePrivateProfileString("reclamation", "codeRegion", A, tcecini)

        Me.Close()
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        ' A click outside every mask leaves the current selection unchanged.
        If Me.imageIndex >= 0 Then
            Me.imageSelectedIndex = Me.imageIndex
            Me.regionLbl.Text = getRegionName(Me.imageSelectedIndex)

        End If
    End Sub

    Private Sub ChoixRegion_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The masks are released on close because Image.FromFile keeps each file open for as long
        ' as its bitmap lives.
        For Each bmp As Bitmap In images
            bmp.Dispose()
        Next
        images.Clear()
    End Sub
End Class
