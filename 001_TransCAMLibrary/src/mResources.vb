' Loads semicolon-separated reference tables from the tables folder under the application startup
' path into shared collections declared elsewhere: Annexe 10 RSP codes, off-site CCAM acts, LPP
' codes and the ceiling table. It also writes three of them back. Every loader reads the whole
' file, decodes it, splits on line feed, drops carriage returns, splits each line on semicolons
' and skips lines with too few fields. Each exporter rebuilds the lines with CRLF endings and
' hands the bytes to StreamUtil.exporterDataDansFichier. A loader must run before its exporter or
' lookup, and getLignePlafond searches the dictionary that chargerTableDesPlafonds builds.
Option Strict Off
Option Explicit On
Imports TransCAM_Library.structures_publiques_fse

Module mResources
    '****************************************************************
    '*        Charger la liste de codes Annexe 10 RSP               *
    '****************************************************************
    Public Sub chargerListeCodesAnnexe10RSP()
        ' The list is replaced before the file is opened, so a reload discards earlier entries,
        ' and if opening or parsing throws, the list keeps only the rows added so far.
        listeCodesAnnexe10RSP = New List(Of codeAnnexe10RSP)

        Dim stmFichierCodes As System.IO.FileStream = System.IO.File.Open(Application.StartupPath & "/tables/ListeCodesAnnexe10RSP.tab", IO.FileMode.Open, IO.FileAccess.Read)
        Dim baDataCodes() As Byte = StreamUtil.getBytesFromStream(stmFichierCodes)
        stmFichierCodes.Close()

        ' The first three bytes are always skipped as the UTF-8 byte order mark, which
        ' exporterListeCodesAnnexe10RSP writes at the start of the file.
        Dim contenuFichierCodes As String = System.Text.Encoding.UTF8.GetString(baDataCodes, 3, baDataCodes.Length - 3)

        '-- Lecture d'une ligne
        Dim separateurLigne As Char = Chr(10)
        Dim lignes() As String = contenuFichierCodes.Split(separateurLigne)

        For i As Int32 = 0 To lignes.Length - 1
            Dim separateur As Char = Chr(Asc(";"))
            ' Removing CR makes LF and CRLF files parse alike; the empty element after the final
            ' CRLF fails the field count check below and is skipped.
            Dim mot() As String = lignes(i).Replace(Chr(13), "").Split(separateur)

            '-- On vérifie que la ligne contient au moins 5 champs.
            If mot.Length >= 5 Then
                '-- Déclaration d'un nouvel object code annexe 10 RSP
                Dim nouveauCode As New codeAnnexe10RSP()

                nouveauCode.code = mot(0)
                nouveauCode.libelle = mot(1)

                ' The start date must parse with the current culture; an empty field makes
                ' Convert.ToDateTime throw and stops the load.
                Dim dateDebut As Date = Convert.ToDateTime(mot(2))
                '-- Debut et Fin
                If dateDebut.Year > 1000 Then
                    nouveauCode.dateDebut = dateDebut
                End If

                Dim dateFin As Date = Nothing
                If (mot(3).Length = 0) Then
                    ' An empty end field means open-ended: the text 31/12/2999 is converted to a
                    ' Date through the current culture under Option Strict Off.
                    dateFin = "31/12/2999"
                Else
                    dateFin = Convert.ToDateTime(mot(3))
                End If

                If dateFin.Year > 1000 Then
                    nouveauCode.dateFin = dateFin
                End If

                nouveauCode.commentaire = mot(4)
                listeCodesAnnexe10RSP.Add(nouveauCode)
            End If
        Next
    End Sub

    '****************************************************************
    '*        Exporter la liste du tableau des codes annexe10 RSP    *
    '****************************************************************
    Public Sub exporterListeCodesAnnexe10RSP()
        If Not IsNothing(listeCodesAnnexe10RSP) Then
            Dim sb As String = ""

            For i As Int32 = 0 To listeCodesAnnexe10RSP.Count - 1
                Dim separateur As Char = Chr(Asc(";"))
                Dim chaine As String = ""

                '-- code
                chaine &= (listeCodesAnnexe10RSP(i).code) & separateur

                '-- libelle
                chaine &= (listeCodesAnnexe10RSP(i).libelle) & separateur

                '-- dateDebut
                chaine &= (listeCodesAnnexe10RSP(i).dateDebut) & separateur

                '-- dateFin
                If listeCodesAnnexe10RSP(i).dateFin = Nothing Then : chaine &= separateur
                Else : chaine &= (listeCodesAnnexe10RSP(i).dateFin) & separateur

                End If

                '-- commentaire
                chaine &= (listeCodesAnnexe10RSP(i).commentaire)

                chaine &= Chr(13) & Chr(10)
                sb &= chaine
            Next

            ' ChrW(&HFEFF) encodes in UTF-8 as EF BB BF, the three bytes that
            ' chargerListeCodesAnnexe10RSP skips on reload.
            StreamUtil.exporterDataDansFichier(System.Text.Encoding.UTF8.GetBytes(ChrW(&HFEFF) & sb), Application.StartupPath & "/tables/ListeCodesAnnexe10RSP.tab")
        End If
    End Sub

    '****************************************************************
    '*        Charger la liste du tableau CCAM                    *
    '****************************************************************
    Public Sub chargerListeCCAM()
        '-- Liste CCAM
        listeCCAM_HorsCabinet = New List(Of ligneCCAM)

        Dim stmFichierCmu As System.IO.FileStream = System.IO.File.Open(Application.StartupPath & "/tables/CcamHorsCabinet.tab", IO.FileMode.Open, IO.FileAccess.Read)
        Dim baDataCmu() As Byte = StreamUtil.getBytesFromStream(stmFichierCmu)
        stmFichierCmu.Close()

        ' Same unconditional three-byte skip as the Annexe 10 loader; exporterListeCCAM writes the
        ' matching marker.
        Dim contenuFichierCmu As String = System.Text.Encoding.UTF8.GetString(baDataCmu, 3, baDataCmu.Length - 3)

        '-- Lecture d'une ligne
        Dim separateurLigne As Char = Chr(10)
        Dim lignes() As String = contenuFichierCmu.Split(separateurLigne)

        For i As Int32 = 0 To lignes.Length - 1
            Dim separateur As Char = Chr(Asc(";"))
            Dim mot() As String = lignes(i).Replace(Chr(13), "").Split(separateur)

            '-- On vérifie que la ligne contient au moins 5 champs et que l'activité et le tarif sont numériques.
            If mot.Length >= 5 AndAlso (IsNumeric(mot(1)) And IsNumeric(mot(3))) Then
                '-- Déclaration d'un nouvel object code ccam
                Dim nouvelleLigne As New ligneCCAM()

                nouvelleLigne.code = mot(0)
                nouvelleLigne.codeActivite = mot(1)
                nouvelleLigne.codeRegroupement = mot(2)
                ' The tariff is parsed with the current culture's decimal separator, as IsNumeric
                ' above checked it.
                nouvelleLigne.tarif = Convert.ToDouble(mot(3))
                nouvelleLigne.libelle = mot(4)

                ' A label may itself contain semicolons, so fields from index 5 on are glued back
                ' onto libelle until two consecutive date fields appear. Example:
                ' ABC;1;0;25.5;Text;part;01/01/2020;01/02/2020 appends part, then stops at j = 6
                ' because fields 6 and 7 are both dates. Fields of one character or less are
                ' dropped, and a lone trailing date stays in the label.
                Dim j As Int32
                For j = 5 To mot.Length - 1
                    If mot(j).Length > 1 Then
                        If IsDate(mot(j)) And j < (mot.Length - 1) Then : If IsDate(mot(j + 1)) Then : Exit For : End If : End If

                        nouvelleLigne.libelle &= ";" & mot(j)

                    End If
                Next

                ' If no date pair was found, the loop ran to completion and j equals mot.Length,
                ' so this test fails and both dates keep their defaults. With the example above, j
                ' = 6, and fields 6 and 7 become dateModification and dateDebut.
                If j < (mot.Length - 1) Then
                    '-- DateModification
                    nouvelleLigne.dateModification = CDate(mot(j))

                    '-- DateDebut
                    nouvelleLigne.dateDebut = CDate(mot(j + 1))
                End If

                listeCCAM_HorsCabinet.Add(nouvelleLigne)
            End If
        Next
    End Sub

    Public Sub exporterListeCCAM()
        '-- Exporter
        If Not IsNothing(listeCCAM_HorsCabinet) Then
            Dim sb As String = ""

            For i As Int32 = 0 To listeCCAM_HorsCabinet.Count - 1
                Dim separateur As Char = Chr(Asc(";"))
                Dim chaine As String = ""

                '-- code
                chaine &= (listeCCAM_HorsCabinet(i).code) & separateur

                '-- codeActivite
                chaine &= (listeCCAM_HorsCabinet(i).codeActivite) & separateur

                '-- codeRegroupement
                chaine &= (listeCCAM_HorsCabinet(i).codeRegroupement) & separateur

                '-- Tarif
                chaine &= (listeCCAM_HorsCabinet(i).tarif) & separateur

                '-- Libelle
                chaine &= (listeCCAM_HorsCabinet(i).libelle)

                ' Only lines whose modification date was set (year after 2000) get the two
                ' trailing date fields, so lines loaded without a date pair are written back
                ' without them. The label is written raw with its inner semicolons, which the
                ' loader rebuilds the same way.
                If listeCCAM_HorsCabinet(i).dateModification.Year > 2000 Then
                    chaine &= separateur & (listeCCAM_HorsCabinet(i).dateModification) & separateur
                    chaine &= (listeCCAM_HorsCabinet(i).dateDebut)
                End If

                chaine &= Chr(13) & Chr(10)
                sb &= chaine
            Next

            StreamUtil.exporterDataDansFichier(System.Text.Encoding.UTF8.GetBytes(ChrW(&HFEFF) & sb), Application.StartupPath & "/tables/CcamHorsCabinet.tab")
        End If
    End Sub

#Region "Gestion LPP"
    ''' <summary>
    ''' Returns raw lines split on LF only; callers strip CR themselves.
    ''' </summary>
    Public Function getLignesFichier(cheminFichier As String) As String()

        Dim stmFichierCodes As System.IO.FileStream = System.IO.File.Open(cheminFichier, IO.FileMode.Open, IO.FileAccess.Read)
        Dim baDataCodes() As Byte = StreamUtil.getBytesFromStream(stmFichierCodes)
        stmFichierCodes.Close()

        Dim contenuFichier As String
        ' A leading EF BB BF selects UTF-8 without the marker; anything else is read as
        ' ISO-8859-1. Because And evaluates all three index reads, the file needs at least three
        ' bytes.
        If baDataCodes(0) = &HEF And baDataCodes(1) = &HBB And baDataCodes(2) = &HBF Then
            contenuFichier = System.Text.Encoding.UTF8.GetString(baDataCodes, 3, baDataCodes.Length - 3)
        Else
            contenuFichier = System.Text.Encoding.GetEncoding("iso8859-1").GetString(baDataCodes)
        End If

        '-- Lecture d'une ligne
        Dim separateurLigne As Char = Chr(10)
        Dim lignes() As String = contenuFichier.Split(separateurLigne)

        Return lignes
    End Function

    '****************************************************************
    '*        Charger la liste du tableau LPP                       *
    '****************************************************************
    Public Sub chargerListeLpp()
        ' Replaced on each call, like the other loaders.
        listeLPP = New List(Of ligneLPP)

        '-- Charger la liste des codes LPP du fichier
        Dim lignes() As String = getLignesFichier(Application.StartupPath & "/tables/LppCodes.tab")

        '-- Lecture d'une ligne
        For i As Int32 = 0 To lignes.Length - 1
            Dim separateur As Char = Chr(Asc(";"))
            Dim mot() As String = lignes(i).Replace(Chr(13), "").Split(separateur)

            '-- On vérifie que la ligne contient au moins 5 champs et que le tarif est numérique.
            If mot.Length >= 5 AndAlso IsNumeric(mot(2)) Then
                '-- Déclaration d'un nouvel object ligneLPP
                Dim nouvelleLigne As New ligneLPP()

                ' The code must be an integer; a non-numeric first field throws from
                ' Convert.ToInt64 and aborts the load.
                nouvelleLigne.code = Convert.ToInt64(mot(0))
                nouvelleLigne.codePresta = mot(1)
                nouvelleLigne.tarif = Convert.ToDouble(mot(2))
                nouvelleLigne.dateDebut = CDate(mot(3))
                nouvelleLigne.dateFin = CDate(mot(4))

                ' Only codes whose end date falls after 2016 are kept: an end of 31/12/2016 is
                ' dropped, 01/01/2017 is kept.
                If Convert.ToDateTime(nouvelleLigne.dateFin).Year > 2016 Then
                    listeLPP.Add(nouvelleLigne)
                End If
            End If
        Next
    End Sub

    Public Sub chargerTableDesPlafonds()
        listeTablePlafonds = New Dictionary(Of String, List(Of ligneTablePlafonds))

        '-- Charger la table des plafonds du fichier
        Dim lignes() As String = getLignesFichier(Application.StartupPath & "/tables/plafonds.tab")

        '-- Lecture d'une ligne
        For i As Int32 = 1 To lignes.Length - 1
            ' The loop starts at 1, so the first line of plafonds.tab is treated as a header and
            ' never parsed.
            Dim separateur As Char = Chr(Asc(";"))
            Dim mot() As String = lignes(i).Replace(Chr(13), "").Split(separateur)

            '-- On vérifie que la ligne contient au moins 6 champs.
            If mot.Length >= 6 Then
                '-- Déclaration d'un nouvel object ligneTablePlafonds
                Dim nouvelleLigne As New ligneTablePlafonds()

                nouvelleLigne.code = mot(0)
                nouvelleLigne.panier = mot(1)
                nouvelleLigne.forfaitCMUc = mot(2)
                nouvelleLigne.dateDebut = CDate(mot(3))

                If mot(4).Length > 0 Then
                    nouvelleLigne.dateFin = CDate(mot(4))
                Else
                    ' An empty end date leaves the default Date, which getLignePlafond treats as
                    ' open-ended.
                    nouvelleLigne.dateFin = Nothing
                End If

                nouvelleLigne.plafond = CDbl(mot(5))

                '-- si l acte existe
                Dim liste As List(Of ligneTablePlafonds) = Nothing
                ' Item throws on a missing code; the exception is swallowed, so liste stays
                ' Nothing and a new list is started.
                Try
                    liste = listeTablePlafonds.Item(nouvelleLigne.code)
                Catch ex As Exception

                End Try
                If IsNothing(liste) Then
                    liste = New List(Of ligneTablePlafonds)
                Else
                    ' The existing list is removed and re-added under the same key with the new
                    ' row appended, so rows of one code accumulate in file order and Add never
                    ' meets a duplicate key.
                    listeTablePlafonds.Remove(nouvelleLigne.code)
                End If
                liste.Add(nouvelleLigne)
                listeTablePlafonds.Add(nouvelleLigne.code, liste)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the first row, in file order, for acte whose forfaitCMUc equals acteCMU and whose
    ''' period contains dateActe, bounds inclusive; returns Nothing when none match or the code is
    ''' absent. Example: rows 01/01/2019–31/12/2020 and 01/01/2021–open with dateActe 15/06/2021:
    ''' the first fails the end check and the second is returned.
    ''' </summary>
    Public Function getLignePlafond(acte As String, acteCMU As String, dateActe As String) As ligneTablePlafonds
        Dim liste As List(Of ligneTablePlafonds) = Nothing
        ' A missing key, or a table never loaded, throws inside Item; both are swallowed and lead
        ' to Nothing below.
        Try
            liste = listeTablePlafonds.Item(acte)
        Catch ex As Exception

        End Try
        If Not IsNothing(liste) Then
            For i As Integer = 0 To liste.Count - 1
                ' dateActe is converted with CDate on every comparison and outside the Try, so
                ' text that is not a date throws to the caller.
                If liste.Item(i).forfaitCMUc = acteCMU AndAlso liste.Item(i).dateDebut.CompareTo(CDate(dateActe)) <= 0 Then
                    If liste.Item(i).dateFin = Nothing Then
                        Return liste.Item(i)
                    Else
                        If liste.Item(i).dateFin.CompareTo(CDate(dateActe)) >= 0 Then
                            Return liste.Item(i)
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Permet d'exporter la liste des codes LPP
    ''' </summary>
    Public Sub exporterListeLpp()
        ' listeLPP is used without a null check, so chargerListeLpp must run first.
        Dim sb As String = ""

        For i As Int32 = 0 To listeLPP.Count - 1
            Dim separateur As Char = Chr(Asc(";"))
            Dim chaine As String = ""

            chaine &= listeLPP(i).code & separateur
            chaine &= listeLPP(i).codePresta & separateur
            chaine &= listeLPP(i).tarif & separateur
            ' Dates use a fixed dd/MM/yyyy pattern, while the tariff still follows the current
            ' culture.
            chaine &= listeLPP(i).dateDebut.ToString("dd/MM/yyyy") & separateur

            chaine &= listeLPP(i).dateFin.ToString("dd/MM/yyyy") & separateur
            chaine &= listeLPP(i).libelle

            chaine &= Chr(13) & Chr(10)
            sb &= chaine
        Next

        ' The output goes to Lpp2.tab without a byte order mark, leaving LppCodes.tab untouched.
        StreamUtil.exporterDataDansFichier(System.Text.Encoding.UTF8.GetBytes(sb), Application.StartupPath & "/tables/Lpp2.tab")
    End Sub
#End Region

End Module
