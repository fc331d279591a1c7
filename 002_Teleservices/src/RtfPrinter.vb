Option Compare Text

Imports System.Text.RegularExpressions
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Mise en page d'un texte RTF sur une surface d'impression (clImpression), page après page : le texte
''' des paragraphes (lu avec RtfPipe), coupé en lignes à la largeur de la page ; les marges et la table
''' des couleurs de l'en-tête RTF ; les images d'un RTF. Les positions (printerY, h, max,
''' hauteurHeader) sont en twips.
''' </summary>
Public Class RtfPrinter

    ''' <summary>
    ''' L'en-tête d'un RTF : ses marges en twips (X gauche, Y haut, Width droite, Height bas ; vides
    ''' sans marges) et ses couleurs.
    ''' </summary>
    Public Class structureRtf
        Public marges As Rectangle
        Public couleurs As Color()
    End Class

    ''' <summary>
    ''' Le texte en cours d'impression : h(0) est la première ligne qui reste à imprimer ; h(i), le haut
    ''' de la ligne i depuis le haut de la page (printerY) ; hauteurs(i), sa hauteur.
    ''' </summary>
    Public Class optionsImpressionRTF
        Public h As Integer()
        Public hauteurs As Integer()
        Public lignes As New List(Of String)
    End Class

    ' les chiffres et signes en exposant et en indice, et leurs caractères ordinaires, dans le même ordre
    Public Shared ReadOnly superscriptChr As String = "⁰¹²³⁴⁵⁶⁷⁸⁹⁺⁻⁼⁽⁾ⁿ"
    Public Shared ReadOnly lowerscriptChr As String = "₀₁₂₃₄₅₆₇₈₉₊₋₌₍₎"
    Private Const normalChr As String = "0123456789+-=()n"

    Public Shared Function SuperscriptToNormal(texte As String) As String
        Return convertirCaracteres(texte, superscriptChr)
    End Function

    Public Shared Function LowerscriptToNormal(texte As String) As String
        Return convertirCaracteres(texte, lowerscriptChr)
    End Function

    Private Shared Function convertirCaracteres(texte As String, source As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In texte
            Dim i As Integer = source.IndexOf(c)
            sb.Append(If(i >= 0, normalChr(i), c))
        Next
        Return sb.ToString
    End Function

    Public optionsImpressionRTFActuelles As optionsImpressionRTF
    Public printerY As Integer
    Public hauteurHeader As Integer = 0
    ' bas de la dernière ligne imprimée sur la page
    Public max As Integer

    ''' <summary>
    ''' Le texte d'un RTF, ses paragraphes séparés par des retours à la ligne.
    ''' </summary>
    Public Shared Function rtfTexteToTexte(rtf As String) As String
        If Not rtf.TrimStart.StartsWith("{\rtf") Then Return rtf
        Dim html As String = RtfPipe.Rtf.ToHtml(rtf)
        html = Regex.Replace(html, "<br\s*/?>|</p>|</div>|</li>|</tr>", vbCrLf, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, "<[^>]*>", "")
        Return System.Net.WebUtility.HtmlDecode(html).TrimEnd(vbCr, vbLf)
    End Function

    ''' <summary>
    ''' Retire d'un RTF, à partir de la position debut, les groupes d'annotation (commentaires) et, si
    ''' champs, les instructions de champ.
    ''' </summary>
    Public Shared Sub supprimerCommentaires(ByRef rtf As String, commentaires As Boolean, champs As Boolean, debut As Integer)
        Dim motifs As New List(Of String)
        If commentaires Then motifs.AddRange({"{\*\atnid", "{\*\atnauthor", "{\*\annotation", "{\*\atrfstart", "{\*\atrfend"})
        If champs Then motifs.Add("{\*\fldinst")
        For Each motif In motifs
            Dim p As Integer = rtf.IndexOf(motif, Math.Max(debut, 0), StringComparison.Ordinal)
            While p >= 0
                Dim niveau As Integer = 0
                Dim fin As Integer = p
                Do
                    If rtf(fin) = "\"c Then
                        fin += 1
                    ElseIf rtf(fin) = "{"c Then
                        niveau += 1
                    ElseIf rtf(fin) = "}"c Then
                        niveau -= 1
                    End If
                    fin += 1
                Loop While niveau > 0 And fin < rtf.Length
                rtf = rtf.Remove(p, fin - p)
                p = rtf.IndexOf(motif, p, StringComparison.Ordinal)
            End While
        Next
    End Sub

    ''' <summary>
    ''' Les marges (\margl, \margt, \margr, \margb) et la table des couleurs d'un RTF.
    ''' </summary>
    Public Shared Function getInfosRtf(rtf As String, ByRef couleurs As Color()) As structureRtf
        Dim infos As New structureRtf
        Dim marge = Function(mot As String) As Integer
                        Dim m = Regex.Match(rtf, "\\" & mot & "(-?\d+)")
                        Return If(m.Success, CInt(m.Groups(1).Value), 0)
                    End Function
        infos.marges = New Rectangle(marge("margl"), marge("margt"), marge("margr"), marge("margb"))
        Dim liste As New List(Of Color)
        Dim table = Regex.Match(rtf, "\{\\colortbl\s*([^}]*)\}")
        If table.Success Then
            For Each c As String In table.Groups(1).Value.Split(";"c)
                Dim r = Regex.Match(c, "\\red(\d+)"), v = Regex.Match(c, "\\green(\d+)"), b = Regex.Match(c, "\\blue(\d+)")
                If r.Success And v.Success And b.Success Then liste.Add(Color.FromArgb(CInt(r.Groups(1).Value), CInt(v.Groups(1).Value), CInt(b.Groups(1).Value)))
            Next
        End If
        couleurs = liste.ToArray
        infos.couleurs = couleurs
        Return infos
    End Function

    ' largeur de la page moins ses marges, dans les unités de la surface
    Private Shared Function largeurUtile(impression As clImpression) As Single
        Dim marges As RectangleF = impression.getMarginBounds()
        Dim largeur As Single = impression.getTotalSize().Width - marges.X - marges.Width
        Return If(largeur > 0, largeur, impression.getTotalSize().Width)
    End Function

    ''' <summary>
    ''' Prépare l'impression du RTF : ses paragraphes coupés en lignes à la largeur de la page, et la
    ''' position de chaque ligne.
    ''' </summary>
    Public Sub initialiserImpressionRTF(impression As clImpression, rtf As String, police As Font, Optional enTete As Boolean = False)
        optionsImpressionRTFActuelles = New optionsImpressionRTF
        Dim lignes = optionsImpressionRTFActuelles.lignes
        lignes.Add("")
        Dim largeur As Single = largeurUtile(impression)
        For Each paragraphe As String In rtfTexteToTexte(rtf).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Dim ligne As String = ""
            For Each mot As String In paragraphe.Split(" "c)
                Dim essai As String = If(ligne.Length = 0, mot, ligne & " " & mot)
                If ligne.Length > 0 AndAlso impression.measureString(essai, police).Width > largeur Then
                    lignes.Add(ligne)
                    ligne = mot
                Else
                    ligne = essai
                End If
            Next
            lignes.Add(ligne)
        Next
        ReDim optionsImpressionRTFActuelles.h(lignes.Count - 1)
        ReDim optionsImpressionRTFActuelles.hauteurs(lignes.Count - 1)
        Dim y As Integer = 0
        For i As Integer = 1 To lignes.Count - 1
            optionsImpressionRTFActuelles.h(i) = y
            optionsImpressionRTFActuelles.hauteurs(i) = CInt(VB6.PixelsToTwipsY(impression.measureString(If(lignes(i).Length = 0, " ", lignes(i)), police).Height))
            y += optionsImpressionRTFActuelles.hauteurs(i)
        Next
        optionsImpressionRTFActuelles.h(0) = 1
    End Sub

    ''' <summary>
    ''' Imprime sur la page les lignes qui y tiennent, à partir de printerY. S'il en reste, les
    ''' suivantes repartent du haut de la page suivante, que la surface demande (setMorePage).
    ''' </summary>
    Public Sub imprRTF(impression As clImpression, police As Font)
        Dim o = optionsImpressionRTFActuelles
        Dim marges As RectangleF = impression.getMarginBounds()
        Dim bas As Integer = CInt(VB6.PixelsToTwipsY(impression.getTotalSize().Height - marges.Height))
        Dim pinceau As clBrush = impression.createBrush(Color.Black)
        For i As Integer = o.h(0) To o.lignes.Count - 1
            Dim haut As Integer = printerY + o.h(i)
            If haut + o.hauteurs(i) > bas And i > o.h(0) Then
                Dim decalage As Integer = o.h(i)
                For j As Integer = i To o.lignes.Count - 1
                    o.h(j) -= decalage
                Next
                o.h(0) = i
                impression.setMorePage(True)
                Exit Sub
            End If
            impression.drawStringPos(o.lignes(i), police, pinceau, marges.X, CSng(VB6.TwipsToPixelsY(haut)))
            max = Math.Max(max, haut + o.hauteurs(i))
        Next
        o.h(0) = o.lignes.Count
        impression.setMorePage(False)
    End Sub

    ''' <summary>
    ''' Imprime les images (\pict) du RTF l'une sous l'autre, à leur taille voulue (\picwgoal,
    ''' \pichgoal, en twips).
    ''' </summary>
    Public Sub imprImage(impression As clImpression, rtf As String)
        Dim marges As RectangleF = impression.getMarginBounds()
        Dim y As Single = marges.Y
        For Each m As Match In Regex.Matches(rtf, "\{\\pict((?:\\[a-z]+-?\d*)*)\s*([0-9a-fA-F\s]+)\}")
            Dim octets As New List(Of Byte)
            Dim hexa As String = Regex.Replace(m.Groups(2).Value, "\s", "")
            For k As Integer = 0 To hexa.Length - 2 Step 2
                octets.Add(Convert.ToByte(hexa.Substring(k, 2), 16))
            Next
            Dim img As Image = Image.FromStream(New IO.MemoryStream(octets.ToArray))
            Dim taille = Function(mot As String, defaut As Single) As Single
                             Dim t = Regex.Match(m.Groups(1).Value, "\\" & mot & "(\d+)")
                             Return If(t.Success, CSng(VB6.TwipsToPixelsX(CInt(t.Groups(1).Value))), defaut)
                         End Function
            Dim largeur As Single = taille("picwgoal", img.Width)
            Dim hauteur As Single = taille("pichgoal", img.Height)
            impression.drawImage(img, marges.X, y, largeur, hauteur)
            y += hauteur
            max = Math.Max(max, CInt(VB6.PixelsToTwipsY(y)))
        Next
    End Sub
End Class
