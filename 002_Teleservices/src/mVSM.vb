' Moves a patient's medical summary between a CDA document model and the local Access tables
' through DAO, and prints it. creerStructureDonneesVSM_IxraNix reads categorised dictionary
' entries, free-text Patient columns, vaccines and long-term prescription lines into a CDAFile.
' IntegrerVSM_IxraNix does the reverse through ajoutPathologiebdd, ajoutAllergiebdd,
' getNumCategorie and the vaccine database opened by getMyDbVaccin_IxraNix. getRsPatientIxranix
' finds the local patient matching a CDA identity, and the integrerMetaDonnees routines fill that
' patient's empty identity and contact columns. Printing calls ImprimeVSMGeneric once per page,
' either to a printer or to a one-page Spire PDF, and resumes from module-level counters. Option
' Compare Text makes every = and <> between strings in this module ignore case.
Option Compare Text

Imports DMPLibrary.ServicesDMP
Imports DMPLibrary.Tools
Imports DMPLibrary.Tools.CDAReader
Imports DAO
Imports System.Drawing.Printing
Imports Teleservices.Structures_publiques_services

''' <summary>
''' Holds state that the routines share. pathoLoc and identPatientLoc are set before printing. The
''' print counters and print options below are read on every page. integ_bd is assigned by
''' creerStructureDonneesVSM_IxraNix and read by getNumCategorie.
''' </summary>
Public Module mVSM

    ''' <summary>
    ''' Code EDQM d'une unité de prise donnée par son libellé. Aucune table de correspondance des
    ''' unités n'est livrée : l'unité est enregistrée inconnue (0), comme une unité vide.
    ''' </summary>
    Private Function correspEDQMLibelleCode(libelle As String) As String
        Return "0"
    End Function


    ''' <summary>
    ''' Tries up to four searches and stops at the first that returns a row. The first looks for
    ''' active patients by name, first name and birth date. The second repeats it including archived
    ''' patients. The third runs only when the birth name holds a space: it searches again with the
    ''' first word as the name and the second word at the start of the first name. The last uses the
    ''' patientCorresp table of the HPRIM database. The recordset returned can still be at EOF, so
    ''' callers must test EOF before reading it and must close it.
    ''' </summary>
    Public Function getRsPatientIxranix(ByRef cda As DMPLibrary.Tools.CDAReader.CDAFile, ByRef integ_bd As DAO.Database) As DAO.Recordset
        Dim requete = getRequetePatientIxranix(cda, False)
        Dim rs = integ_bd.OpenRecordset(requete)
        ' EOF means the non-archived search found nothing, so the recordset is closed and the
        ' search is repeated without the archivage filter.
        If rs.EOF Then
            LOG("getRequetePatientIxranix erreur " & requete)
            rs.Close()
            requete = getRequetePatientIxranix(cda, True)
            LOG("2e requete : " & requete)
            rs = integ_bd.OpenRecordset(requete)
            If rs.EOF Then
                ' Only nom(0) and nom(1) are used, so any words after the second are dropped. The
                ' first word becomes the name.
                If cda.patient.nom.Contains(" ") Then
                    rs.Close()
                    Dim newCDA As CDAFile = New CDAFile
                    newCDA.patient = cda.patient
                    Dim nom() = cda.patient.nom.Split(" ")
                    newCDA.patient.nom = nom(0)
                    newCDA.patient.prenom = nom(1) & " " & prenom
                    ' The recursive call runs every step again on the split name, including the
                    ' archive retry. Its result is returned only when it found a row; otherwise
                    ' the correspondence table below is tried.
                    rs = getRsPatientIxranix(newCDA, integ_bd)
                    If Not rs.EOF Then
                        Return rs
                    End If
                End If

                'on teste la table patientCorresp
                If Not teleservices_dossier_patient Is Nothing Then
                    ' The HPRIM database is obtained from teleservices_dossier_patient. When that
                    ' object or its database is Nothing, the correspondence step is skipped and
                    ' the last, empty recordset is returned.
                    Dim dbHprim = teleservices_dossier_patient.getHprimDatabase()
                    If Not dbHprim Is Nothing Then
                        Dim dnaiss = cda.patient.dateNaissanceStr
                        Dim nomPat As String = cda.patient.nom
                        ' An empty birth name falls back to the used name, so the correspondence
                        ' key still starts with a name.
                        If nomPat.Length = 0 Then
                            nomPat = cda.patient.nomUtilise
                        End If
                        ' The key is the trimmed name, the trimmed first name and the raw
                        ' birth-date text, joined by single spaces. Double quotes inside it are
                        ' doubled so the value stays inside the quoted Jet literal.
                        requete = "select num_pat_IxraNix from patientCorresp where nom_pat_labo = """ & (Trim(nomPat) & " " & Trim(cda.patient.prenom) & " " & dnaiss).Replace("""", """""") & """"
                        LOG("3e requete table correspondance : " & requete)
                        Dim rs_corresp = dbHprim.OpenRecordset(requete)
                        ' Only the first correspondence row is read. Its num_pat_IxraNix is used
                        ' as the identifiant of the patient row in the main database.
                        If rs_corresp.RecordCount > 0 Then
                            Dim typ As Integer = rs_corresp.Fields("num_pat_IxraNix").Value
                            requete = "select * from patient where identifiant = " & typ
                            ' This opens a dynaset with dbOptions, so the row returned can be
                            ' edited by the caller.
                            rs = integ_bd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                        End If
                        rs_corresp.Close()
                        rs_corresp = Nothing
                    End If
                End If
            End If
        End If
        Return rs
    End Function

    ''' <summary>
    ''' Reorders a day/month/year string by character position: characters 7 to 10, then 4 to 5,
    ''' then 1 to 2. For example, 'DD/MM/YYYY' becomes 'YYYYMMDD'. No check is made on the input.
    ''' getRequetePatientIxranix applies it only to birth dates that IsDate rejects.
    ''' </summary>
    Public Function mef_date_lunaire(ByVal entree As String) As String
        Dim res As String
        res = Mid(entree, 7, 4) & Mid(entree, 4, 2) & Left(entree, 2)
        Return res
    End Function

    ''' <summary>
    ''' Builds the Jet SQL that selects patient rows matching the CDA identity. The name condition
    ''' accepts either the birth name against nomjf or the used name against nom. The first name,
    ''' the archive flag when okArchive is False, and the birth date are then added with AND.
    ''' </summary>
    Private Function getRequetePatientIxranix(ByRef cda As CDAFile, ByVal okArchive As Boolean) As String
        Dim strSql As String
        strSql = "SELECT * FROM  patient WHERE ("
        Dim ajoute As Boolean = False

        If cda.patient.nom.Length > 0 Then
            ' Apostrophes become '?', the Jet LIKE wildcard for one character. A quote in a name
            ' therefore cannot end the SQL literal, and the stored apostrophe still matches.
            ' Values are upper-cased after PrepaSQLaccents.
            strSql = strSql & "nomjf Like '" & PrepaSQLaccents(cda.patient.nom.Replace("'", "?")).ToUpper() & "'"
            ajoute = True
        End If

        If cda.patient.nomUtilise.Length > 0 Then
            If ajoute Then
                strSql = strSql & " Or "
            End If
            strSql = strSql & "nom LIKE '" & PrepaSQLaccents(cda.patient.nomUtilise.Replace("'", "?")).ToUpper() & "'"
        End If

        strSql = strSql & ")"

        Dim myPrenom As String = cda.patient.prenom
        ' When the CDA has no single first name, the list of first names is used instead.
        If videsinothing(myPrenom).Length = 0 Then
            myPrenom = cda.patient.prenoms
        End If

        strSql = strSql & " AND prenom LIKE '" & PrepaSQLaccents(myPrenom.ToLower().Replace("'", "?")).ToUpper() & "'"

        If Not okArchive Then
            strSql = strSql & " AND archivage = 0"
        End If

        ' An empty birth date adds no date filter. A date that IsDate accepts is compared with
        ' dnaiss as a #MM/dd/yyyy# literal, the month-first order Jet expects. Any other text is
        ' reordered by mef_date_lunaire and compared as a string with datelunaire.
        If cda.patient.dateNaissanceStr = "" Then
            strSql = strSql & ";"
        Else
            If IsDate(cda.patient.dateNaissanceStr) Then
                strSql = strSql & " AND dnaiss = #" & CDate(cda.patient.dateNaissanceStr).ToString("MM/dd/yyyy") & "#;"
            Else
                strSql = strSql & " AND datelunaire = '" & Replace(mef_date_lunaire(cda.patient.dateNaissanceStr), "'", "''") & "';"
            End If
        End If

        Return strSql
    End Function

    ''' <summary>
    ''' Appends to liste the non-deleted S_DonneePatient entries of one category for one patient.
    ''' Each entry is resolved through S_Dictionnaire to a code and a label, and its dateajout is
    ''' kept. When nomChampPatient is not empty, each non-blank line of that Patient column is also
    ''' added as an uncoded entry. Entries with an empty label are skipped. nomChampPatient is
    ''' concatenated into the SQL as a column name, so it must name an existing column of Patient.
    ''' </summary>
    Public Sub ajouteAntecedants(ByRef mydb As DAO.Database, ByVal idcategorie As Integer, ByVal identPatient As Integer, ByRef liste As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie), ByVal nomChampPatient As String)
        Dim rs, rs2, rspat As DAO.Recordset
        rs = mydb.OpenRecordset("Select * from S_DonneePatient where idcategorie = " & idcategorie & " and idPatient=" & identPatient & "and supprime=false", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        Dim patho As DMPLibrary.Tools.CDAReader.clUnePathologie
        While Not rs.EOF
            ' One dictionary lookup is made per data row. A data row whose iddictionnaire matches
            ' no dictionary entry adds nothing.
            rs2 = mydb.OpenRecordset("Select * from S_Dictionnaire where id = " & rs.Fields("iddictionnaire").Value, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            If Not rs2.EOF Then
                patho = New DMPLibrary.Tools.CDAReader.clUnePathologie
                patho.codePatho = rs2.Fields("code").Value
                patho.nomPatho = rs2.Fields("libelle").Value
                patho.datePatho = rs.Fields("dateajout").Value
                ' The comment is copied only when the module-wide avecCommentaire flag is set.
                If avecCommentaire Then
                    patho.commentaire = videsinull(rs.Fields("commentaire"))
                End If

                If patho.nomPatho.Length > 0 Then
                    liste.Add(patho)
                End If
            End If
            rs2.Close()
            rs2 = Nothing
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        'si le champ des pathologies existe dans la table patient, on le parcourt
        If nomChampPatient.Length > 0 Then
            rspat = mydb.OpenRecordset("Select " & nomChampPatient & " from Patient where identifiant=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            If Not rspat.EOF Then
                ' The free-text column is split on carriage returns, and line feeds are removed
                ' below, so CR and CR LF line endings both give one entry per line. For example,
                ' 'A' CR LF 'B' gives the entries 'A' and 'B', each with an empty code and no
                ' date.
                Dim tabMatPreg As String() = videsinull(rspat.Fields(nomChampPatient)).Split(Chr(13))
                For ii As Integer = 0 To tabMatPreg.Length - 1
                    tabMatPreg(ii) = tabMatPreg(ii).Replace("\r", "")
                    If Trim(tabMatPreg(ii)).Length > 0 Then
                        patho = New DMPLibrary.Tools.CDAReader.clUnePathologie()
                        patho.codePatho = ""
                        patho.nomPatho = tabMatPreg(ii).Replace(vbLf, "")
                        If patho.nomPatho.Length > 0 Then
                            liste.Add(patho)
                        End If
                    End If
                Next
            End If
            rspat.Close()
            rspat = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Works like the first part of ajouteAntecedants, with two differences. Entries are chosen by
    ''' the dictionary entry's type, such as 'DM', 'SF' or 'DA', through one join instead of by
    ''' category number. No free-text column is read. nomCategorie is quoted without escaping, so it
    ''' must not contain an apostrophe.
    ''' </summary>
    Public Sub ajouteAntecedants_nom(ByRef mydb As DAO.Database, ByVal nomCategorie As String, ByVal identPatient As Integer, ByRef liste As List(Of DMPLibrary.Tools.CDAReader.clUnePathologie))
        Dim rs As DAO.Recordset
        rs = mydb.OpenRecordset("Select S_Dictionnaire.code,S_Dictionnaire.libelle,S_DonneePatient.dateajout,S_DonneePatient.commentaire from S_DonneePatient INNER Join S_Dictionnaire ON S_DonneePatient.iddictionnaire = S_Dictionnaire.id where S_Dictionnaire.type = '" & nomCategorie & "' And idPatient=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        Dim patho As DMPLibrary.Tools.CDAReader.clUnePathologie
        While Not rs.EOF
            patho = New DMPLibrary.Tools.CDAReader.clUnePathologie
            patho.codePatho = rs.Fields("code").Value
            patho.nomPatho = rs.Fields("libelle").Value
            patho.datePatho = rs.Fields("dateajout").Value
            If avecCommentaire Then
                patho.commentaire = videsinull(rs.Fields("commentaire"))
            End If
            If patho.nomPatho.Length > 0 Then
                liste.Add(patho)
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Appends one line and formats only the text just added. The selection is then collapsed to
    ''' the end, so no text is left selected and the next call starts from a clean caret.
    ''' </summary>
    Public Sub AddLine(ByRef rtb As RichTextBox, text As String, color As Color, Optional bold As Boolean = False)
        Dim lengthBefore = rtb.TextLength
        rtb.AppendText(text & Environment.NewLine)
        ' lengthBefore is where the new text begins. Only text.Length characters are selected, so
        ' the line break keeps its previous formatting.
        rtb.Select(lengthBefore, text.Length)
        rtb.SelectionColor = color
        If bold Then
            rtb.SelectionFont = New Font(rtb.Font, FontStyle.Bold)
        End If
        rtb.SelectionLength = 0
        rtb.SelectionStart = rtb.TextLength
    End Sub

    ''' <summary>
    ''' Renders one care plan into the rich text box as five titled sections: medications, requested
    ''' exams or follow-up, acts performed, recommended vaccines and encounters. Each item is a
    ''' black bullet line, followed by grey detail lines and a green comment. The box is cleared and
    ''' its font reset first, so earlier content is replaced.
    ''' </summary>
    Public Sub formaterUnPlanDeSoinsPourAffichage(ByRef pds As DMPLibrary.Tools.CDAReader.clPlanDeSoin, ByRef rtb As RichTextBox)
        rtb.Clear()
        rtb.Font = New Font("Segoe UI", 10)

        ' 💊 Traitements Médicamenteux
        AddLine(rtb, "➤ Traitements Médicamenteux :", Color.DarkBlue, True)
        For Each txt In pds.traitementMedicamenteux
            AddLine(rtb, $"  • Médicament : {txt.medicament}", Color.Black, False)
            AddLine(rtb, $"    - Début  {txt.dateDebut}", Color.Gray, False)
            ' Comparing with Nothing tests for the type's default value, so the end line is
            ' printed only when an end date was set.
            If Not txt.dateFin = Nothing Then
                AddLine(rtb, $"    - Fin  {txt.dateFin:dd/MM/yyyy}", Color.Gray, False)
            End If
            AddLine(rtb, $"    - Posologie  {txt.posologie}", Color.Gray, False)
            AddLine(rtb, $"    - Voie  {txt.route}", Color.Gray, False)
            AddLine(rtb, $"    - Commentaire  {txt.commentaire}", Color.DarkGreen, False)
        Next


        ' 🧪 Examens ou Suivi
        AddLine(rtb, "", Color.Black, False)
        AddLine(rtb, "➤ Examens ou Suivi Recommandés ", Color.DarkBlue, True)
        For Each txt In pds.demandeDExamensOuDeSuivi
            AddLine(rtb, $"  • {txt.nomPatho} ({txt.codePatho})", Color.Black, False)
            AddLine(rtb, $"    - Date  {txt.datePatho:dd/MM/yyyy}", Color.Gray, False)
            AddLine(rtb, $"    - État  {txt.etat} | Sévérité : {txt.severite}", Color.Gray, False)
            AddLine(rtb, $"    - Commentaire  {txt.commentaire}", Color.DarkGreen, False)
        Next


        ' 🩺 Actes Réalisés
        AddLine(rtb, "", Color.Black, False)
        AddLine(rtb, "➤ Actes Réalisés ", Color.DarkBlue, True)
        For Each txt In pds.actes
            AddLine(rtb, $"  • {txt.nomPatho} ({txt.codePatho})", Color.Black, False)
            AddLine(rtb, $"    - Date  {txt.datePatho:dd/MM/yyyy}", Color.Gray, False)
            AddLine(rtb, $"    - État  {txt.etat} | Sévérité : {txt.severite}", Color.Gray, False)
            AddLine(rtb, $"    - Commentaire  {txt.commentaire}", Color.DarkGreen, False)
        Next


        ' 💉 Vaccins Recommandés
        AddLine(rtb, "", Color.Black, False)
        AddLine(rtb, "➤ Vaccins Recommandés ", Color.DarkBlue, True)
        For Each txt In pds.VaccinsRecommandes
            AddLine(rtb, $"  • Vaccin  {txt.medicament}", Color.Black, False)
            AddLine(rtb, $"    - Date  {txt.dateDebut}", Color.Gray, False)
            AddLine(rtb, $"    - Réaction  {txt.reactionEventuelle}", Color.DarkRed, False)
            AddLine(rtb, $"    - Rang  {txt.rangVaccination}", Color.Gray, False)
            AddLine(rtb, $"    - Commentaire  {txt.commentaire}", Color.DarkGreen, False)
        Next


        ' 📜 Rencontres
        AddLine(rtb, "", Color.Black, False)
        AddLine(rtb, "➤ Rencontres ", Color.DarkBlue, True)
        For Each txt In pds.Rencontres
            AddLine(rtb, $"  • Date  {txt.date:dd/MM/yyyy}", Color.Black, False)
            Dim descSpecialite As String = ""
            ' The executant's specialty code is looked up in the author-specialty value-set file.
            ' The display name is added in parentheses only when the lookup returns a role;
            ' otherwise the line shows no specialty.
            If txt.executant.codeSpecialite.Length > 0 Then
                Dim uneSpecilite As DMPLibrary.VIHF.Role = DMPLibrary.ServicesDMP.BaseService.creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", txt.executant.codeSpecialite)
                If Not uneSpecilite Is Nothing Then
                    descSpecialite = $" ( {uneSpecilite.displayName} )"
                End If
            End If
            AddLine(rtb, $"    - Avec  {txt.executant.nom.ToUpper} {txt.executant.prenom} , {txt.executant.nomOrganisation}{descSpecialite}", Color.Black, False)
            AddLine(rtb, $"    - Lieu  {txt.lieu.nomOrganisation}", Color.Black, False)
            AddLine(rtb, $"    - Commentaire  {txt.commentaire}", Color.DarkGreen, False)
        Next
    End Sub

    ''' <summary>
    ''' Renders each care plan, in list order, through formaterUnPlanDeSoinsPourAffichage into the
    ''' same box. IntegrerVSM_IxraNix then reads the box's Rtf property.
    ''' </summary>
    Public Function formaterPlanDeSoinsPourAffichage(ByRef lpds As List(Of DMPLibrary.Tools.CDAReader.clPlanDeSoin), ByRef rtb As RichTextBox)
        For Each pds In lpds
            formaterUnPlanDeSoinsPourAffichage(pds, rtb)
        Next
    End Function

    ''' <summary>
    ''' Builds a CDAFile holding the patient's summary from the local database. Every list of the
    ''' clPathologies object is created empty first, so callers can iterate over it even when
    ''' nothing is found. The lists are then filled from S_DonneePatient categories, free-text and
    ''' measurement columns of Patient, correspondance titles, the vaccine database and long-term
    ''' prescription lines. identPatient is the Patient identifiant.
    ''' </summary>
    Public Function creerStructureDonneesVSM_IxraNix(ByVal identPatient As Integer, mydb As DAO.Database, dbOptions As Object) As DMPLibrary.Tools.CDAReader.CDAFile
        ' This must come first, because getNumCategorie, used below for adverse effects, queries
        ' integ_bd rather than mydb.
        integ_bd = mydb
        Dim rs, rs_traceur, rsPatient As DAO.Recordset
        Dim newCDA As New DMPLibrary.Tools.CDAReader.CDAFile
        newCDA.vaccinations = New List(Of DMPLibrary.Tools.CDAReader.clTraitementAuLongCours)
        newCDA.media = New List(Of DMPLibrary.Tools.CDAReader.mediaFile)
        Dim patho As New DMPLibrary.Tools.CDAReader.clPathologies
        patho.pointsDeVigilance = New List(Of String)
        patho.facteursDeRisqueModeDeVie = New List(Of String)
        patho.facteursDeRisqueProfessionnels = New List(Of String)
        patho.pathologies = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.traitementAuLongCours = New List(Of DMPLibrary.Tools.CDAReader.clTraitementAuLongCours)
        patho.allergies = New List(Of DMPLibrary.Tools.CDAReader.clUneAllergie)
        patho.antecedantsChirurgicaux = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.antecedantsFamiliaux = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.antecedantsMedicaux = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.effetsIndesirables = New List(Of DMPLibrary.Tools.CDAReader.clUneAllergie)
        patho.dispositifsMedicaux = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.statutFonctionel = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.signesVitaux = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.grossesses = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.directivesAnticipees = New List(Of DMPLibrary.Tools.CDAReader.clUnePathologie)
        patho.planDeSoins = New List(Of DMPLibrary.Tools.CDAReader.clPlanDeSoin)
        ' The numbers are the idcategorie values read from S_DonneePatient: 4 feeds
        ' antecedantsMedicaux, 5 antecedantsChirurgicaux, 6 antecedantsFamiliaux, 1 pathologies
        ' and 3 the allergies. The last argument names the Patient column merged in as free text,
        ' or is empty for none.
        ajouteAntecedants(mydb, 4, identPatient, patho.antecedantsMedicaux, "antecedent")
        ajouteAntecedants(mydb, 5, identPatient, patho.antecedantsChirurgicaux, "antechi")
        ' These three lists are chosen by dictionary type rather than by category number.
        ajouteAntecedants_nom(mydb, "DM", identPatient, patho.dispositifsMedicaux)
        ajouteAntecedants_nom(mydb, "SF", identPatient, patho.statutFonctionel)
        ajouteAntecedants_nom(mydb, "DA", identPatient, patho.directivesAnticipees)

        'allergies
        rs = mydb.OpenRecordset("Select * from S_DonneePatient where idcategorie = 3 And idPatient=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        While Not rs.EOF
            rs_traceur = mydb.OpenRecordset("Select * from S_Dictionnaire where id = " & rs.Fields("iddictionnaire").Value, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            ' An allergy takes the dictionary code as codeCis and the label as agent. Rows with an
            ' empty label are skipped.
            If Not rs_traceur.EOF Then
                Dim allergie As New DMPLibrary.Tools.CDAReader.clUneAllergie
                allergie.codeCis = rs_traceur.Fields("code").Value
                allergie.agent = rs_traceur.Fields("libelle").Value
                If allergie.agent.Length > 0 Then
                    patho.allergies.Add(allergie)
                End If
            End If
            rs_traceur.Close()
            rs_traceur = Nothing
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        'si aucun allergie remontée, on cherche dans le champ "allergie" de la table patient
        If patho.allergies.Count = 0 Then
            rs = mydb.OpenRecordset("Select allergie from Patient where identifiant=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            If Not rs.EOF Then
                ' Free-text allergies are split on carriage returns, line feeds are removed and
                ' each line is trimmed. Blank lines are skipped, and each entry gets an empty
                ' code.
                Dim strMatPreg As String() = videsinull(rs.Fields("allergie")).Split(Chr(13))
                For ii As Integer = 0 To strMatPreg.Length - 1
                    strMatPreg(ii) = strMatPreg(ii).Replace(vbLf, "")
                    If Trim(strMatPreg(ii)).Length > 0 Then
                        Dim ntrait = New DMPLibrary.Tools.CDAReader.clUneAllergie()
                        ntrait.codeCis = ""
                        ntrait.agent = Trim(strMatPreg(ii))
                        patho.allergies.Add(ntrait)
                    End If
                Next
            End If
            rs.Close()
            rs = Nothing
        End If


        'effets indésirables
        rs = mydb.OpenRecordset("Select * from S_DonneePatient INNER JOIN S_Dictionnaire ON S_DonneePatient.iddictionnaire = S_Dictionnaire.id where idcategorie = " & getNumCategorie("Effets Indesirables", 13) & " And idPatient=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        ' The adverse-effect category id comes from getNumCategorie. If no such category exists,
        ' getNumCategorie first creates 'effets indesirables' with numero 13, so this read can
        ' insert a row.
        While Not rs.EOF
            Dim allergie As New DMPLibrary.Tools.CDAReader.clUneAllergie
            allergie.codeCis = rs.Fields("code").Value
            allergie.agent = rs.Fields("libelle").Value
            If allergie.agent.Length > 0 Then
                patho.effetsIndesirables.Add(allergie)
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        ajouteAntecedants(mydb, 6, identPatient, patho.antecedantsFamiliaux, "antefa")

        ' rsPatient stays open to the end of the method because several Patient columns are read
        ' from it. It is read without an EOF test, so the identifiant must exist.
        rsPatient = mydb.OpenRecordset("Select * from patient where identifiant = " & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        Dim res_div As Object = rsPatient.Fields("divers").Value
        Dim iidver As Short = 0
        ' Reduc turns the divers value into text, which is split on carriage returns. Each
        ' trimmed, non-empty line becomes one point of vigilance. The same pattern fills the
        ' lifestyle and occupational risk lists from anteob and antetrans.
        Dim tabMatPreg As String() = Reduc(res_div, iidver).Split(Chr(13))
        For ii As Integer = 0 To tabMatPreg.Length - 1
            tabMatPreg(ii) = Trim(tabMatPreg(ii))
            tabMatPreg(ii) = tabMatPreg(ii).Replace(vbLf, "")
            If tabMatPreg(ii).Length > 0 Then
                patho.pointsDeVigilance.Add(tabMatPreg(ii))
            End If
        Next

        ajouteAntecedants(mydb, 1, identPatient, patho.pathologies, "")

        'facteurs de vie
        Dim res_div2 As Object = rsPatient.Fields("anteob").Value
        ' iidver is reset to 0 before each Reduc call, so each column starts from the same state.
        iidver = 0
        tabMatPreg = Reduc(res_div2, iidver).Split(Chr(13))
        For ii As Integer = 0 To tabMatPreg.Length - 1
            tabMatPreg(ii) = Trim(tabMatPreg(ii))
            tabMatPreg(ii) = tabMatPreg(ii).Replace(vbLf, "")
            If tabMatPreg(ii).Length > 0 Then
                patho.facteursDeRisqueModeDeVie.Add(tabMatPreg(ii))
            End If
        Next

        Dim res_div3 As Object = rsPatient.Fields("antetrans").Value
        iidver = 0
        tabMatPreg = Reduc(res_div3, iidver).Split(Chr(13))
        For ii As Integer = 0 To tabMatPreg.Length - 1
            tabMatPreg(ii) = Trim(tabMatPreg(ii))
            tabMatPreg(ii) = tabMatPreg(ii).Replace(vbLf, "")
            If tabMatPreg(ii).Length > 0 Then
                patho.facteursDeRisqueProfessionnels.Add(tabMatPreg(ii))
            End If
        Next
        Dim idateP As Date = videsinulldate(rsPatient.Fields("dpoids"))
        ' A measurement is exported only when its date, as returned by videsinulldate, has a year
        ' after 1900. The value goes into etat and the date into datePatho. IntegrerVSM_IxraNix
        ' recognises these entries by the same codes.
        If idateP.Year > 1900 Then
            Dim nvPoids As New DMPLibrary.Tools.CDAReader.clUnePathologie
            nvPoids.nomPatho = "Poids"
            nvPoids.codePatho = "29463-7"
            nvPoids.datePatho = rsPatient.Fields("dpoids").Value
            nvPoids.etat = rsPatient.Fields("poids").Value
            patho.signesVitaux.Add(nvPoids)
        End If
        idateP = videsinulldate(rsPatient.Fields("dtaille"))
        If idateP.Year > 1900 Then
            Dim nvtaille As New DMPLibrary.Tools.CDAReader.clUnePathologie
            nvtaille.nomPatho = "Taille"
            nvtaille.codePatho = "8302-2"
            nvtaille.datePatho = rsPatient.Fields("dtaille").Value
            nvtaille.etat = rsPatient.Fields("taille").Value
            patho.signesVitaux.Add(nvtaille)
        End If

        idateP = videsinulldate(rsPatient.Fields("dateameno"))
        If idateP.Year > 1900 Then
            ' The estimated delivery date is dateameno plus 287 days. The two pregnancy entries
            ' are emitted while that date is less than 14 days in the past. At 13 days past,
            ' DateDiff gives -13 and they are emitted; at 14 days, -14 fails the test.
            Dim dateAccouchement As Date = CDate(rsPatient.Fields("dateameno").Value)
            dateAccouchement = dateAccouchement.AddDays(287)
            Dim nbjours As Long = DateDiff(DateInterval.Day, Date.Now, dateAccouchement)
            If nbjours > -14 Then
                Dim etatgr As New DMPLibrary.Tools.CDAReader.clUnePathologie
                etatgr.nomPatho = "Statut de grossesse"
                etatgr.codePatho = "11449-6"
                etatgr.datePatho = rsPatient.Fields("dateameno").Value
                etatgr.etat = "enceinte"
                patho.grossesses.Add(etatgr)

                etatgr = New DMPLibrary.Tools.CDAReader.clUnePathologie
                etatgr.nomPatho = "Date estimée de l'accouchement"
                etatgr.codePatho = "11778-8"
                etatgr.datePatho = rsPatient.Fields("dateameno").Value
                ' The estimated delivery date is passed as dd/MM/yyyy text in etat, while
                ' datePatho holds the dateameno value.
                etatgr.etat = dateAccouchement.ToString("dd/MM/yyyy")
                patho.grossesses.Add(etatgr)
            End If
        End If

        rs = mydb.OpenRecordset("Select * from correspondance where identifiant=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        While Not rs.EOF()
            Dim media As New DMPLibrary.Tools.CDAReader.mediaFile
            Dim titre As String = rs.Fields("nom").Value
            ' A title longer than 14 characters whose last 14 are ' du ' plus 10 more, such as a
            ' dd/MM/yyyy date, loses those 14 characters. Under Option Compare Text the ' du '
            ' match ignores case.
            If titre.Length > 14 Then
                If titre.Substring(titre.Length - 14, 4) = " du " Then
                    titre = titre.Substring(0, titre.Length - 14)
                End If
            End If
            media.titre = titre
            newCDA.media.Add(media)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        'on ajoute les vaccins
        Dim dbmyVaccin = getMyDbVaccin_IxraNix(mydb, "A")
        ' The vaccine database is optional. When no path is configured for poste 'A', no
        ' vaccinations are exported. Opening it also runs creerChampsBaseVaccin, which can change
        ' its schema.
        If Not dbmyVaccin Is Nothing Then
            Dim rsVaccins = dbmyVaccin.OpenRecordset("select * from HISTORIQUE_PATIENT INNER JOIN VACCIN on VACCIN.IDENT_VACCIN = HISTORIQUE_PATIENT.IDENT_VACCIN where IDENT_PATIENT = " & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            While Not rsVaccins.EOF
                Dim ntrait As New DMPLibrary.Tools.CDAReader.clTraitementAuLongCours
                ntrait.code = rsVaccins.Fields("codeCIS").Value
                ntrait.medicament = rsVaccins.Fields("NOM_VACCIN").Value
                ntrait.dateDebut = rsVaccins.Fields("DATE_VACCIN").Value
                ntrait.lotNumber = rsVaccins.Fields("NUM_LOT").Value
                ntrait.rangVaccination = rsVaccins.Fields("NUM_INJECTION").Value
                ntrait.vaccinateur = videsinull(rsVaccins.Fields("vaccinateur"))
                ntrait.commentaire = videsinull(rsVaccins.Fields("OBSERVATIONS"))

                newCDA.vaccinations.Add(ntrait)
                rsVaccins.MoveNext()
            End While
            rsVaccins.Close()
            ' This method opened the vaccine database, so it closes it once the history has been
            ' read.
            dbmyVaccin.Close()
        End If
        'traitements au long cours
        rs = mydb.OpenRecordset("Select * from S_LigneOrdo where tlc = true And idPatient=" & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        While Not rs.EOF
            Dim ntrait As New DMPLibrary.Tools.CDAReader.clTraitementAuLongCours
            ntrait.medicament = rs.Fields("libelle").Value
            ntrait.code = rs.Fields("code").Value
            ' The code is converted to CIS: a 13-character code is first reduced to CIP7, and the
            ' CIP7 is then mapped to CIS. Any exception leaves the code as it was read from
            ' S_LigneOrdo.
            Try
                Dim cip7 As String = ntrait.code
                If ntrait.code.Length = 13 Then
                    cip7 = teleservices_dossier_patient.getCip7FromCip13(ntrait.code)
                End If
                ntrait.code = teleservices_dossier_patient.getCisFromCip7(cip7)
            Catch ex As Exception
            End Try
            ntrait.posologie = rs.Fields("posologie").Value
            ' The first two replacements act on the literal backslash sequences \r\n and \n stored
            ' as text. The third acts on real CR LF. Together they put the posology on one line.
            ntrait.posologie = ntrait.posologie.Replace("\r\n", "\n")
            ntrait.posologie = ntrait.posologie.Replace("\n", " ")
            ntrait.posologie = ntrait.posologie.Replace(vbCrLf, " ")
            ' A start date that IsDate accepts is stored as yyyyMMdd text; any other value is
            ' copied unchanged.
            If IsDate(rs.Fields("datedebut").Value) Then
                ntrait.dateDebut = CDate(rs.Fields("datedebut").Value).ToString("yyyyMMdd")
            Else
                ntrait.dateDebut = rs.Fields("datedebut").Value
            End If

            If IsDate(rs.Fields("datefin").Value) Then
                ntrait.dateFin = CDate(rs.Fields("datefin").Value)
            End If
            ' The duration is always expressed in days ('J'). A unit count of zero, as returned by
            ' zerosinull, becomes 1.
            ntrait.period = zerosinull(rs.Fields("duree"))
            ntrait.periodUnit = "J"
            ntrait.quantiteMin = zerosinull(rs.Fields("nombreUP"))
            If ntrait.quantiteMin = 0 Then
                ntrait.quantiteMin = 1
            End If
            ntrait.route = videsinull(rs.Fields("presentation"))

            patho.traitementAuLongCours.Add(ntrait)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        rsPatient.Close()
        rsPatient = Nothing

        ' The filled pathology lists are attached last. Media and vaccinations were added to
        ' newCDA directly.
        newCDA.pathologies = patho
        Return newCDA
    End Function

    ''' <summary>
    ''' Adds one S_DonneePatient row to rs, which is the caller's open recordset on that table. The
    ''' row links the patient, the category and the S_Dictionnaire entry whose code equals
    ''' it.codeCis. If that entry is missing, it is first created as a SUBSTANCE with the agent as
    ''' its label. The dictionary is then queried again to read the entry's id, whether the entry
    ''' was just created or already existed. When several entries share the code, the first one
    ''' returned is used.
    ''' </summary>
    Public Sub ajoutAllergiebdd(ByVal it As DMPLibrary.Tools.CDAReader.clUneAllergie, ByVal categorie As Integer, ByVal identPatient As Integer, ByRef rs As DAO.Recordset, ByRef mydb As DAO.Database, dbOptions As Object)
        ' AddNew starts the pending row. It is written only by rs.Update at the end, once
        ' iddictionnaire is known.
        rs.AddNew()
        rs.Fields("idPatient").Value = identPatient
        rs.Fields("idcategorie").Value = categorie
        Dim rsTraceur As DAO.Recordset
        rsTraceur = mydb.OpenRecordset("Select * from S_Dictionnaire where code='" & Replace(it.codeCis, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If rsTraceur.EOF Then
            rsTraceur.AddNew()
            rsTraceur.Fields("type").Value = "SUBSTANCE"
            rsTraceur.Fields("BdM").Value = "BCB"
            rsTraceur.Fields("classification").Value = "AMM"
            rsTraceur.Fields("code").Value = it.codeCis
            rsTraceur.Fields("libelle").Value = it.agent
            rsTraceur.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rsTraceur.Close()
        End If
        rsTraceur = mydb.OpenRecordset("Select * from S_Dictionnaire where code='" & Replace(it.codeCis, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        rs.Fields("iddictionnaire").Value = rsTraceur.Fields("id").Value
        rs.Fields("numero").Value = 1
        rs.Fields("dateajout").Value = it.dateDebut
        rs.Fields("supprime").Value = 0
        rs.Fields("couleur").Value = 0
        If avecCommentaire Then
            rs.Fields("commentaire").Value = it.commentaire
        End If
        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        rsTraceur.Close()
    End Sub

    ''' <summary>
    ''' Follows the same flow as ajoutAllergiebdd for an entry keyed by codePatho. It also writes
    ''' ajoutePar 'Intégré' and etat cut to 100 characters. A new dictionary entry gets the given
    ''' type, and a classification chosen from that type or from the shape of the code.
    ''' </summary>
    Public Sub ajoutPathologiebdd(ByVal it As DMPLibrary.Tools.CDAReader.clUnePathologie, ByVal categorie As Integer, ByVal identPatient As Integer, ByRef rs As DAO.Recordset, ByRef mydb As DAO.Database, dbOptions As Object, Optional ByVal type As String = "PATHOLOGIE")
        rs.AddNew()
        rs.Fields("idPatient").Value = identPatient
        rs.Fields("idcategorie").Value = categorie
        Dim rsTraceur As DAO.Recordset
        rsTraceur = mydb.OpenRecordset("Select * from S_Dictionnaire where code='" & Replace(it.codePatho, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If rsTraceur.EOF Then
            rsTraceur.AddNew()
            rsTraceur.Fields("type").Value = type
            rsTraceur.Fields("BdM").Value = "BCB"
            ' The classification is chosen in this order. Type DM, SF or DA gives the same value.
            ' Otherwise a 7-character code gives CCAM, a code containing '.' that starts with a
            ' letter gives CIM10, and anything else gives AMM. For example, 'J45.9' gives CIM10,
            ' but 'A12.345' has 7 characters and so gives CCAM, because length is tested first.
            If type = "DM" Then
                rsTraceur.Fields("classification").Value = "DM"
            ElseIf type = "SF" Then
                rsTraceur.Fields("classification").Value = "SF"
            ElseIf type = "DA" Then
                rsTraceur.Fields("classification").Value = "DA"
            ElseIf it.codePatho.Length = 7 Then
                rsTraceur.Fields("Classification").Value = "CCAM"
            ElseIf it.codePatho.Contains(".") And Char.IsLetter(Left(it.codePatho, 1)) Then
                rsTraceur.Fields("Classification").Value = "CIM10"
            Else
                rsTraceur.Fields("classification").Value = "AMM"
            End If

            rsTraceur.Fields("code").Value = it.codePatho
            ' The label is cut to its first 100 characters before it is stored in the dictionary.
            rsTraceur.Fields("libelle").Value = Left(it.nomPatho, 100)
            rsTraceur.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rsTraceur.Close()
        End If
        rsTraceur = mydb.OpenRecordset("Select * from S_Dictionnaire where code='" & Replace(it.codePatho, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        rs.Fields("iddictionnaire").Value = rsTraceur.Fields("id").Value
        rs.Fields("numero").Value = 1
        rs.Fields("ajoutePar").Value = "Intégré"
        rs.Fields("dateajout").Value = it.datePatho
        rs.Fields("supprime").Value = 0
        rs.Fields("couleur").Value = 0
        rs.Fields("etat").Value = Left(it.etat, 100)
        If avecCommentaire Then
            rs.Fields("commentaire").Value = it.commentaire
        End If
        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        rsTraceur.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the contact, with spaces removed, equals any of the ten columns tel, telp
    ''' and telsup0 to telsup7, also with spaces removed. For example, '01 23 45 67 89' matches a
    ''' stored '0123456789'. Option Compare Text makes the comparison ignore case, which matters for
    ''' the e-mail addresses stored in telsup4 and telsup6.
    ''' </summary>
    Public Function contientContactIxranix(ByVal strContact As String, ByRef table_pat As DAO.Recordset) As Boolean

        strContact = strContact.Replace(" ", "")
        If videsinull(table_pat.Fields("tel")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telp")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup0")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup1")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup2")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup3")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup4")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup5")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup6")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("telsup7")).Replace(" ", "") = strContact Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Applies the same space-insensitive test, but only to the two columns tel_pers and tel_buro.
    ''' </summary>
    Public Function contientContactTeltarex(ByVal strContact As String, ByRef table_pat As DAO.Recordset) As Boolean


        strContact = strContact.Replace(" ", "")

        If videsinull(table_pat.Fields("tel_pers")).Replace(" ", "") = strContact Then
            Return True
        End If
        If videsinull(table_pat.Fields("tel_buro")).Replace(" ", "") = strContact Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Copies CDA identity and contact data into the current row of table_pat in a single Edit and
    ''' Update. Only empty columns are filled, apart from the name rules below. table_pat must be
    ''' positioned on the patient's row.
    ''' </summary>
    Public Sub integrerMetaDonneesCDAPatient_IxraNix(ByRef testCDA As DMPLibrary.Tools.CDAReader.CDAFile, ByRef table_pat As DAO.Recordset)
        table_pat.Edit()
        If videsinull(table_pat.Fields("sexe")).Length = 0 Then
            ' Any CDA sex other than 'F' is stored as 'H'.
            table_pat.Fields("sexe").Value = IIf(testCDA.patient.sexe = "F", "F", "H")
        End If

        If videsinull(table_pat.Fields("secu")).Length = 0 Then
            Dim sex = videsinothing(testCDA.patient.id)
            ' A 13-character identifier gets its key from getCleNir appended, giving 15
            ' characters. An identifier of any other length is stored as it is.
            If sex.Length = 13 Then
                sex = sex & getCleNir(sex)
            End If

            table_pat.Fields("secu").Value = sex
        End If


        ' An empty nomjf takes the CDA birth name. If nom already held that birth name, nom
        ' switches to the CDA used name. Then, when nomjf equals nom and the CDA has a used name,
        ' one of the two columns is corrected. For example, with CDA birth name X and used name Y,
        ' nom = nomjf = X makes nom Y, and nom = nomjf = Y makes nomjf X.
        If videsinull(table_pat.Fields("nomjf")).Length = 0 Then
            table_pat.Fields("nomjf").Value = testCDA.patient.nom
            If videsinull(table_pat.Fields("nom")) = testCDA.patient.nom Then
                table_pat.Fields("nom").Value = testCDA.patient.nomUtilise
            End If
        End If
        If videsinull(table_pat.Fields("nomjf")) = videsinull(table_pat.Fields("nom")) And testCDA.patient.nomUtilise.Length > 0 Then
            If videsinull(table_pat.Fields("nom")) = testCDA.patient.nom Then
                table_pat.Fields("nom").Value = testCDA.patient.nomUtilise
            Else
                table_pat.Fields("nomjf").Value = testCDA.patient.nom
            End If
        End If
        If videsinull(table_pat.Fields("adresse")).Length = 0 Then
            If Not testCDA.patient.adresse Is Nothing Then
                ' Existing CR LF pairs are first reduced to LF, so that converting every LF to CR
                ' LF does not double them. Address, postcode and town are copied together, and
                ' only when adresse is empty.
                table_pat.Fields("adresse").Value = testCDA.patient.adresse.rue.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                table_pat.Fields("cp").Value = testCDA.patient.adresse.cp
                table_pat.Fields("ville").Value = testCDA.patient.adresse.ville
            End If
        End If

        If videsinull(table_pat.Fields("prenoms")).Length = 0 Then

            If Not testCDA.patient.prenoms Is Nothing Then
                ' The first names are cut to 30 characters.
                table_pat.Fields("prenoms").Value = Left(testCDA.patient.prenoms, 30)
            End If
        End If

        ' The null-conditional ?. skips a missing birth address. The Try ignores any other
        ' failure, so the remaining fields are still written.
        Try
            If videsinull(table_pat.Fields("code_INSEE")).Length = 0 Then
                If Not testCDA.patient.adresseNaissance?.lieuInsee Is Nothing Then

                    table_pat.Fields("code_INSEE").Value = testCDA.patient.adresseNaissance.lieuInsee
                End If
            End If
        Catch ex As Exception
        End Try

        If videsinull(table_pat.Fields("nomUtilise")).Length = 0 Then
            If Not testCDA.patient.nomUtilise Is Nothing Then
                table_pat.Fields("nomUtilise").Value = testCDA.patient.nomUtilise
            End If
        End If

        If videsinull(table_pat.Fields("prenomUtilise")).Length = 0 Then
            If Not testCDA.patient.prenomUtilise Is Nothing Then
                table_pat.Fields("prenomUtilise").Value = testCDA.patient.prenomUtilise
            End If
        End If

        ' Each CDA telecom entry is routed by its prefix. A 'mailto:' entry goes to the first
        ' empty column of telsup4 and telsup6. Any other entry has 'tel:' removed, is formatted by
        ' formatel and goes to the first empty column of tel, telp, telsup0 and telsup1. An entry
        ' already present in a phone column is skipped, and an entry is dropped when all its
        ' target columns are full.
        For Each str As String In testCDA.patient.tels
            If str.Contains("mailto:") Then
                str = str.Replace("mailto:", "")
                If Not contientContactIxranix(str, table_pat) Then
                    If videsinull(table_pat.Fields("telsup4")).Length = 0 Then
                        table_pat.Fields("telsup4").Value = str
                    ElseIf videsinull(table_pat.Fields("telsup6")).Length = 0 Then
                        table_pat.Fields("telsup6").Value = str
                    End If
                End If
            Else
                If str.Contains("tel:") Then
                    str = str.Replace("tel:", "")
                End If
                If Not contientContactIxranix(str, table_pat) Then
                    str = formatel(str)
                    If videsinull(table_pat.Fields("tel")).Length = 0 Then
                        table_pat.Fields("tel").Value = str
                    ElseIf videsinull(table_pat.Fields("telp")).Length = 0 Then
                        table_pat.Fields("telp").Value = str
                    ElseIf videsinull(table_pat.Fields("telsup0")).Length = 0 Then
                        table_pat.Fields("telsup0").Value = str
                    ElseIf videsinull(table_pat.Fields("telsup1")).Length = 0 Then
                        table_pat.Fields("telsup1").Value = str
                    End If
                End If
            End If
        Next


        ' All changes made since Edit are written here in one step.
        table_pat.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
    End Sub


    ''' <summary>
    ''' Applies the same merge to a patient table with a different layout. The sex is stored as '2'
    ''' for 'F' and '1' otherwise, the insurance number goes in num_ss and the birth name in
    ''' nom_fille. The street goes in adr_rue, with one e-mail column and two phone columns. Birth
    ''' first names and the INSEE code are not copied.
    ''' </summary>
    Public Sub integrerMetaDonneesCDAPatient_Teltarex(ByRef testCDA As DMPLibrary.Tools.CDAReader.CDAFile, ByRef table_pat As DAO.Recordset)

        table_pat.Edit()
        If videsinull(table_pat.Fields("sexe")).Length = 0 Then
            table_pat.Fields("sexe").Value = IIf(testCDA.patient.sexe = "F", "2", "1")
        End If

        If videsinull(table_pat.Fields("num_ss")).Length = 0 Then
            Dim sex = videsinothing(testCDA.patient.id)
            If sex.Length = 13 Then
                sex = sex & getCleNir(sex)
            End If

            table_pat.Fields("num_ss").Value = sex
        End If


        If videsinull(table_pat.Fields("nom_fille")).Length = 0 Then
            table_pat.Fields("nom_fille").Value = testCDA.patient.nom
            If videsinull(table_pat.Fields("nom")) = testCDA.patient.nom Then
                table_pat.Fields("nom").Value = testCDA.patient.nomUtilise
            End If
        End If

        If videsinull(table_pat.Fields("nom_fille")) = videsinull(table_pat.Fields("nom")) And testCDA.patient.nomUtilise.Length > 0 Then
            If videsinull(table_pat.Fields("nom")) = testCDA.patient.nom Then
                table_pat.Fields("nom").Value = testCDA.patient.nomUtilise
            Else
                table_pat.Fields("nom_fille").Value = testCDA.patient.nom
            End If
        End If
        If videsinull(table_pat.Fields("adr_rue")).Length = 0 Then
            If Not testCDA.patient.adresse Is Nothing Then
                table_pat.Fields("adr_rue").Value = testCDA.patient.adresse.rue.Replace(vbLf, vbLf & vbCrLf)
                table_pat.Fields("cp").Value = testCDA.patient.adresse.cp
                table_pat.Fields("ville").Value = testCDA.patient.adresse.ville
            End If
        End If

        If videsinull(table_pat.Fields("nomUtilise")).Length = 0 Then
            If Not testCDA.patient.nomUtilise Is Nothing Then
                table_pat.Fields("nomUtilise").Value = testCDA.patient.nomUtilise
            End If
        End If

        If videsinull(table_pat.Fields("prenomUtilise")).Length = 0 Then
            If Not testCDA.patient.prenomUtilise Is Nothing Then
                table_pat.Fields("prenomUtilise").Value = testCDA.patient.prenomUtilise
            End If
        End If

        For Each str As String In testCDA.patient.tels
            If str.Contains("mailto:") Then
                str = str.Replace("mailto:", "")
                ' An e-mail is stored only when mail is empty, and it is not compared with the
                ' phone columns.
                If videsinull(table_pat.Fields("mail")).Length = 0 Then
                    table_pat.Fields("mail").Value = str
                End If
            Else
                If str.Contains("tel:") Then
                    str = str.Replace("tel:", "")
                End If
                If Not contientContactTeltarex(str, table_pat) Then
                    str = formatel(str)
                    If videsinull(table_pat.Fields("tel_pers")).Length = 0 Then
                        table_pat.Fields("tel_pers").Value = str
                    ElseIf videsinull(table_pat.Fields("tel_buro")).Length = 0 Then
                        table_pat.Fields("tel_buro").Value = str
                    End If
                End If
            End If
        Next


        table_pat.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
    End Sub

    ''' <summary>
    ''' Returns the S_Categorie id whose libelle matches strCat, after strCat is lower-cased and
    ''' passed through SupprimeTousLesAccents. If no category matches, a row is created first with
    ''' numero, peutcontenir, and modifiable and supprime set to 0. The method then calls itself to
    ''' read the id that the new row received. It uses the shared integ_bd, so integ_bd must be set
    ''' to the patient database before the first call.
    ''' </summary>
    Public Function getNumCategorie(strCat As String, numero As Integer, Optional peutContenir As String = "PATHOLOGIE") As Integer
        strCat = strCat.ToLower
        strCat = SupprimeTousLesAccents(strCat)
        Dim rs As DAO.Recordset
        rs = integ_bd.OpenRecordset("Select * from S_Categorie WHERE libelle LIKE '" & PrepaSQLaccents(strCat) & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("libelle").Value = strCat
            rs.Fields("modifiable").Value = 0
            rs.Fields("peutcontenir").Value = peutContenir
            rs.Fields("supprime").Value = 0
            rs.Fields("numero").Value = numero
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rs.Close()
            ' The second call finds the row just inserted and takes the Else branch, so it
            ' recurses only once.
            Return getNumCategorie(strCat, numero)
        Else
            getNumCategorie = rs.Fields("id").Value
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Looks up a VACCIN row by CIP when cip is given, and by CIS otherwise. It returns that row's
    ''' IDENT_VACCIN, or -1 when there is none. Through ByRef, it writes the row's codeCIS and
    ''' codeCIP back into cis and cip. With either query, every returned row passes the loop test,
    ''' so the first row is the one taken.
    ''' </summary>
    Public Function getIdentVaccinByCIS_CIP(ByRef mydbVaccin As DAO.Database, ByRef cis As String, ByRef cip As String) As Integer
        Dim requete As String = ""
        If cip.Length = 0 Then
            requete = "select * from VACCIN where codeCIS = '" & Replace(cis, "'", "''") & "'"
        Else
            requete = "select * from VACCIN where codeCIP = '" & Replace(cip, "'", "''") & "'"
        End If
        Dim rsVaccin As DAO.Recordset = mydbVaccin.OpenRecordset(requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        getIdentVaccinByCIS_CIP = -1
        While Not rsVaccin.EOF
            Dim cipbdd As String = videsinull(rsVaccin.Fields("codeCIP"))
            If cipbdd.Length = 0 Or cipbdd = cip Or cip.Length = 0 Then
                cis = videsinull(rsVaccin.Fields("codeCIS"))
                cip = videsinull(rsVaccin.Fields("codeCIP"))
                getIdentVaccinByCIS_CIP = rsVaccin.Fields("IDENT_VACCIN").Value
                Exit While
            End If
            rsVaccin.MoveNext()
        End While
        rsVaccin.Close()
        rsVaccin = Nothing
    End Function

    ''' <summary>
    ''' Writes the CDA vaccinations into the vaccine database. Each one is matched to a VACCIN row,
    ''' which is created when missing. A vaccination whose DMP id is listed in vaccinSupprimes is
    ''' only reported in listeSup. Any other is added to HISTORIQUE_PATIENT unless a row with the
    ''' same vaccine, patient, date and injection rank already exists. historique stays open on the
    ''' whole table for all appends.
    ''' </summary>
    Public Sub IntegrerVaccins_IxraNix(ByRef cda As DMPLibrary.Tools.CDAReader.CDAFile, identPatient As Integer, mydbVaccin As Database, dbOptions As Object, ByRef listeSup As List(Of String))

        Dim requete As String = "select * from HISTORIQUE_PATIENT"
        Dim historique As DAO.Recordset = mydbVaccin.OpenRecordset(requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        For ii As Integer = 0 To cda.vaccinations.Count - 1

            Dim cis As String = ""
            Dim cip As String = ""
            ' A 13-character code is treated as a CIP, and a code of any other length as a CIS.
            If cda.vaccinations(ii).code.Length = 13 Then
                cip = cda.vaccinations(ii).code
            Else
                cis = cda.vaccinations(ii).code
            End If

            Dim idvac As Integer = getIdentVaccinByCIS_CIP(mydbVaccin, cis, cip)
            If idvac < 0 Then
                ' The new VACCIN row stores the CDA code in codeCIS, and the CIP in codeCIP when
                ' there is one. The name is cut to 50 characters. The second lookup then reads the
                ' new IDENT_VACCIN.
                Dim rsVaccin As DAO.Recordset = mydbVaccin.OpenRecordset("select * from VACCIN", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                rsVaccin.AddNew()
                rsVaccin.Fields("NOM_VACCIN").Value = Left(cda.vaccinations(ii).medicament, 50)
                rsVaccin.Fields("codeCIS").Value = cda.vaccinations(ii).code
                If cip.Length > 0 Then rsVaccin.Fields("codeCIP").Value = cip
                rsVaccin.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rsVaccin.Close()
                idvac = getIdentVaccinByCIS_CIP(mydbVaccin, cis, cip)
            End If

            Dim dateVaccinStr = cda.vaccinations(ii).dateDebut
            ' A year-only date becomes 1 January of that year before CDate is applied. Any other
            ' format that CDate cannot parse raises an exception out of this method.
            If dateVaccinStr.Length = 4 Then
                dateVaccinStr = "01/01/" & dateVaccinStr
            End If
            Dim datevaccin As Date = CDate(dateVaccinStr)
            Dim supprime As Boolean = False
            Dim ancienNum As Integer = 0
            requete = "select * from vaccinSupprimes where identDMP ='" & Replace(cda.vaccinations(ii).id, "'", "''") & "'"
            Dim rsSupprime As DAO.Recordset = mydbVaccin.OpenRecordset(requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            ' A vaccination whose DMP id appears in vaccinSupprimes is not written back; its
            ' ancienNum is added to listeSup instead.
            If Not rsSupprime.EOF Then
                supprime = True
                ancienNum = rsSupprime.Fields("ancienNum").Value
            End If
            rsSupprime.Close()
            rsSupprime = Nothing
            If supprime Then
                listeSup.Add(ancienNum)
            Else


                ' The duplicate check writes the date as a #MM/dd/yyyy# Jet literal and inserts
                ' rangVaccination as a bare number.
                requete = "select * from HISTORIQUE_PATIENT where IDENT_VACCIN = " & idvac & " AND IDENT_PATIENT = " & identPatient & " AND DATE_VACCIN = #" & datevaccin.ToString("MM/dd/yyyy") & "# AND NUM_INJECTION = " & cda.vaccinations(ii).rangVaccination
                Dim rsverif As DAO.Recordset = mydbVaccin.OpenRecordset(requete, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                If rsverif.EOF Then

                    historique.AddNew()
                    historique.Fields("IDENT_PATIENT").Value = identPatient
                    historique.Fields("DATE_VACCIN").Value = datevaccin
                    historique.Fields("IDENT_VACCIN").Value = idvac
                    historique.Fields("NUM_INJECTION").Value = cda.vaccinations(ii).rangVaccination
                    Dim numLot As String = cda.vaccinations(ii).lotNumber
                    ' An empty lot number is stored as '0'.
                    If numLot.Length = 0 Then
                        numLot = "0"
                    End If
                    historique.Fields("NUM_LOT").Value = numLot

                    If cda.vaccinations(ii).reactionEventuelle.Length > 0 Then
                        historique.Fields("OBSERVATIONS").Value = cda.vaccinations(ii).reactionEventuelle
                    End If

                    historique.Fields("identDMP").Value = cda.vaccinations(ii).id
                    historique.Fields("statut").Value = 1

                    historique.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                End If
                rsverif.Close()
            End If


        Next
        historique.Close()
        historique = Nothing
    End Sub

    ''' <summary>
    ''' Adds to HISTORIQUE_PATIENT a Long auto-increment field named NUM, with a primary index on
    ''' it. The index names its field 'num', which refers to NUM because Jet field names ignore
    ''' case. NUM must not already exist when this runs.
    ''' </summary>
    Private Sub creerChampNum(ByRef mydbVaccin As DAO.Database)
        Dim td As TableDef = mydbVaccin.TableDefs("HISTORIQUE_PATIENT")

        Dim fld As Field = td.CreateField("NUM", DAO.DataTypeEnum.dbLong)
        fld.Attributes = DAO.FieldAttributeEnum.dbAutoIncrField
        td.Fields.Append(fld)

        Dim idx As Index ' Create the Index object.
        idx = td.CreateIndex("num") ' Initialize the name property.
        idx.Fields.Append(td.CreateField("num", DAO.DataTypeEnum.dbLong))
        idx.Primary = True
        td.Indexes.Append(idx)
    End Sub

    ''' <summary>
    ''' Brings the vaccine database schema up to what this module reads and writes. It adds code
    ''' columns to VACCIN, and an auto-increment NUM plus the identDMP, statut and vaccinateur
    ''' columns to HISTORIQUE_PATIENT. It also creates the vaccinSupprimes table. When that table is
    ''' created, the database is closed and reopened from cheminBdVaccin, and because mydbVaccin is
    ''' ByRef, the caller's variable then holds the new handle.
    ''' </summary>
    Public Sub creerChampsBaseVaccin(ByRef mydbVaccin As DAO.Database, ByVal cheminBdVaccin As String)
        CheckChamp(mydbVaccin, "VACCIN", "codeCIS", DAO.DataTypeEnum.dbText, 20)
        CheckChamp(mydbVaccin, "VACCIN", "codeCIP", DAO.DataTypeEnum.dbText, 20)
        CheckChamp(mydbVaccin, "VACCIN", "codeATC", DAO.DataTypeEnum.dbText, 8)

        Dim fldNum As DAO.Field = GetChamp(mydbVaccin, "HISTORIQUE_PATIENT", "NUM")
        ' A missing NUM is created directly, and the sep_demo property is added too. Any error
        ' while adding the property is ignored.
        If fldNum Is Nothing Then
            creerChampNum(mydbVaccin)
            Try
                Dim td As TableDef = mydbVaccin.TableDefs("HISTORIQUE_PATIENT")
                Dim prop As DAO.Property = td.CreateProperty("sep_demo", DataTypeEnum.dbLong, 0)
                td.Properties.Append(prop)
            Catch ex As Exception
            End Try
        Else
            ' An existing NUM that is not auto-increment is dropped with its index and recreated,
            ' so its old values are discarded. Processes named 'vaccin' are ended first through
            ' killAllProcessByName, before the table is changed.
            Dim type = fldNum.Attributes And DAO.FieldAttributeEnum.dbAutoIncrField
            If type = 0 Then
                killAllProcessByName("vaccin")
                Dim td As TableDef = mydbVaccin.TableDefs("HISTORIQUE_PATIENT")
                td.Indexes.Delete("NUM")
                td.Fields.Delete("NUM")
                creerChampNum(mydbVaccin)
            End If

        End If
        ' statut is a Byte column. IntegrerVaccins_IxraNix writes 1 into it for each row it
        ' integrates.
        CheckChamp(mydbVaccin, "HISTORIQUE_PATIENT", "identDMP", DAO.DataTypeEnum.dbText, 50)
        CheckChamp(mydbVaccin, "HISTORIQUE_PATIENT", "statut", DAO.DataTypeEnum.dbByte, 255)
        CheckChamp(mydbVaccin, "HISTORIQUE_PATIENT", "vaccinateur", DAO.DataTypeEnum.dbText, 120)
        If Not checkExistTable(mydbVaccin, "vaccinSupprimes", False) Then
            Dim vaccSup As TableDef
            vaccSup = mydbVaccin.CreateTableDef("vaccinSupprimes")

            vaccSup.Fields.Append(vaccSup.CreateField("numPatient", DataTypeEnum.dbLong))
            vaccSup.Fields.Append(vaccSup.CreateField("ancienNum", DataTypeEnum.dbLong))
            vaccSup.Fields.Append(vaccSup.CreateField("identDMP", DAO.DataTypeEnum.dbText, 50))

            mydbVaccin.TableDefs.Append(vaccSup)
            ' Closing the database also closes any recordset opened through the old handle, so
            ' none may still be in use when the table is created.
            mydbVaccin.Close()
            mydbVaccin = Nothing
            mydbVaccin = DAODBEngine_definst.OpenDatabase(cheminBdVaccin, False, False)
        End If

    End Sub
    ''' <summary>
    ''' Returns the vaccine database configured in typeobjet for the given poste, from the row with
    ''' typeobjet 'vaccin' and tjs = 1. The database is opened shared and read-write, after
    ''' creerChampsBaseVaccin has updated its schema. The method returns Nothing when no path is
    ''' found. One trailing '/' or '\' is removed from pathdefaut. The caller owns the returned
    ''' database and must close it.
    ''' </summary>
    Public Function getMyDbVaccin_IxraNix(mydb As DAO.Database, varposte As String) As DAO.Database

        Dim requete As String = "select * from typeobjet where typeobjet.tjs=1 and typeobjet.typeobjet = ""vaccin"" and typeobjet.poste = """ & Trim(varposte) & """"
        Dim path As String = ""
        Dim rs As DAO.Recordset
        rs = mydb.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If Not rs Is Nothing Then
            If Not rs.EOF Then
                path = rs.Fields("pathdefaut").Value
                If Right(path, 1) = "/" Or Right(path, 1) = "\" Then
                    path = path.Substring(0, path.Length - 1)
                End If
            End If
            rs.Close()
            rs = Nothing
        End If

        If path.Length = 0 Then
            getMyDbVaccin_IxraNix = Nothing

        Else
            Dim myDb1 As DAO.Database
            myDb1 = DAODBEngine_definst.OpenDatabase(path, False, False)
            creerChampsBaseVaccin(myDb1, path)
            getMyDbVaccin_IxraNix = myDb1
        End If
    End Function

    ''' <summary>
    ''' Upper-cases the unit and maps 'D' to 'J', the day unit that creerStructureDonneesVSM_IxraNix
    ''' writes. Other units pass through upper-cased: 'd' gives 'J', and 'wk' gives 'WK'.
    ''' </summary>
    Public Function convertPeriodUnit(ByVal formatIPSVSM As String) As String
        formatIPSVSM = formatIPSVSM.ToUpper
        If formatIPSVSM = "D" Then
            Return "J"
        End If
        Return formatIPSVSM
    End Function
    ''' <summary>
    ''' Writes a CDA summary into the patient database. Coded lists become S_DonneePatient rows, and
    ''' the care plans become one RTF text in planDeSoin. Free-text lists are appended to Patient
    ''' columns, and a newer weight or height replaces the stored one. Long-term treatments become
    ''' one new prescription with its lines and dosage rows, and vaccinations go to the vaccine
    ''' database. Only vaccinations are checked for duplicates, so integrating the same CDA twice
    ''' adds the other entries twice.
    ''' </summary>
    Public Sub IntegrerVSM_IxraNix(ByRef cda As DMPLibrary.Tools.CDAReader.CDAFile, identPatient As Integer, mydb As DAO.Database, dbOptions As Object)

        Try
            ' This single S_DonneePatient recordset is shared by every ajout*bdd call below and
            ' closed at the end. Category ids come from getNumCategorie, which reads integ_bd
            ' rather than mydb.
            Dim rs As DAO.Recordset = mydb.OpenRecordset("Select * from S_DonneePatient")
            For Each it In cda.pathologies.antecedantsMedicaux
                ajoutPathologiebdd(it, getNumCategorie("Antécédents Médicaux", 6), identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.antecedantsChirurgicaux
                ajoutPathologiebdd(it, getNumCategorie("Antécédents Chirurgicaux", 7), identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.allergies
                ' Allergies use fixed category 3, the same number that
                ' creerStructureDonneesVSM_IxraNix reads.
                ajoutAllergiebdd(it, 3, identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.effetsIndesirables
                ajoutAllergiebdd(it, getNumCategorie("Effets Indesirables", 13), identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.antecedantsFamiliaux
                ajoutPathologiebdd(it, getNumCategorie("Antécédents Familiaux", 8), identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.pathologies
                ajoutPathologiebdd(it, getNumCategorie("Antécédents pathologiques", 1), identPatient, rs, mydb, dbOptions)
            Next

            For Each it In cda.pathologies.dispositifsMedicaux
                ajoutPathologiebdd(it, getNumCategorie("Dispositifs Medicaux", 10, "DM"), identPatient, rs, mydb, dbOptions, "DM")
            Next

            For Each it In cda.pathologies.statutFonctionel
                ajoutPathologiebdd(it, getNumCategorie("Statut Fonctionel", 11, "SF"), identPatient, rs, mydb, dbOptions, "SF")
            Next

            For Each it In cda.pathologies.directivesAnticipees
                ajoutPathologiebdd(it, getNumCategorie("Directives Anticipees", 12, "DA"), identPatient, rs, mydb, dbOptions, "DA")
            Next

            'integration du plan de soins
            Dim strRtf As String = ""
            ' A RichTextBox created in memory is used only to produce the RTF; it is never
            ' displayed.
            Dim rtb = New RichTextBox
            formaterPlanDeSoinsPourAffichage(cda.pathologies.planDeSoins, rtb)
            strRtf = rtb.Rtf


            Dim tailleRtf As Integer = strRtf.Length
            ' The plan is stored only if the planDeSoin table exists. The first row for the
            ' patient is overwritten when there is one; otherwise a row is inserted.
            If checkExistTable(mydb, "planDeSoin", g_SQL) Then
                Dim rsPlanDeSoin = mydb.OpenRecordset("Select * from planDeSoin where identifiant = " & identPatient, RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                If rsPlanDeSoin.EOF() Then
                    rsPlanDeSoin.AddNew()
                    rsPlanDeSoin.Fields("identifiant").Value = identPatient
                Else
                    rsPlanDeSoin.Edit()
                End If
                rsPlanDeSoin.Fields("rtf").Value = strRtf
                ' Update without arguments writes the AddNew or Edit buffer, whichever was started
                ' above.
                rsPlanDeSoin.Update()
                rsPlanDeSoin.Close()
                rsPlanDeSoin = Nothing
            End If

            'traitement des metadonnees du patient
            Dim rspat = mydb.OpenRecordset("Select * from patient where identifiant = " & identPatient, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            rspat.Edit()
            Dim myPtsVigil As String = ""
            ' Each free-text list is joined with CR LF, and Left(length - 2) removes the trailing
            ' pair. The result is appended to the column's existing text, after a CR LF when that
            ' text is not empty. For example, existing 'x' with items 'a' and 'b' gives 'x' CR LF
            ' 'a' CR LF 'b'.
            For Each it In cda.pathologies.pointsDeVigilance
                myPtsVigil = myPtsVigil & it & vbCrLf
            Next
            If myPtsVigil.Length > 0 Then
                myPtsVigil = Left(myPtsVigil, myPtsVigil.Length - 2)
            End If

            If myPtsVigil.Length > 0 Then
                Dim oldVal As String = videsinull(rspat.Fields("divers"))
                If oldVal.Length > 0 Then
                    oldVal = oldVal & vbCrLf
                End If
                rspat.Fields("divers").Value = oldVal & myPtsVigil
            End If

            Dim myfds As String = ""
            For Each it In cda.pathologies.facteursDeRisqueModeDeVie
                myfds = myfds & it & vbCrLf
            Next
            If myfds.Length > 0 Then
                myfds = Left(myfds, myfds.Length - 2)
            End If

            If myfds.Length > 0 Then
                Dim oldVal As String = videsinull(rspat.Fields("anteob"))
                If oldVal.Length > 0 Then
                    oldVal = oldVal & vbCrLf
                End If
                rspat.Fields("anteob").Value = oldVal & myfds
            End If


            Dim myPtp As String = ""
            For Each it In cda.pathologies.facteursDeRisqueProfessionnels
                myPtp = myPtp & it & vbCrLf
            Next
            If myPtp.Length > 0 Then
                myPtp = Left(myPtp, myPtp.Length - 2)
            End If

            If myPtp.Length > 0 Then
                Dim oldVal As String = videsinull(rspat.Fields("antetrans"))
                If oldVal.Length > 0 Then
                    oldVal = oldVal & vbCrLf
                End If
                rspat.Fields("antetrans").Value = oldVal & myPtp
            End If

            ' Weight and height are recognised by the codes that creerStructureDonneesVSM_IxraNix
            ' exports. They replace the stored values only when the CDA date is at least one day
            ' later; an equal or older date leaves the columns unchanged.
            For Each it In cda.pathologies.signesVitaux
                If it.codePatho = "29463-7" Then 'poids
                    Dim datem As Date = videsinulldate(rspat.Fields("dpoids"))
                    If DateDiff(DateInterval.Day, datem, it.datePatho) > 0 Then
                        rspat.Fields("dpoids").Value = it.datePatho
                        rspat.Fields("poids").Value = it.etat
                    End If
                ElseIf it.codePatho = "8302-2" Then 'taille
                    Dim datem As Date = videsinulldate(rspat.Fields("dtaille"))
                    If DateDiff(DateInterval.Day, datem, it.datePatho) > 0 Then
                        rspat.Fields("dtaille").Value = it.datePatho
                        rspat.Fields("taille").Value = it.etat
                    End If
                End If
            Next

            ' One Update writes every Patient change made since Edit, covering both the free-text
            ' appends and the vital signs.
            rspat.Update()
            rspat.Close()
            rspat = Nothing


            'on ajoute les traitements au long cours
            If cda.pathologies.traitementAuLongCours.Count > 0 Then
                Dim rsOrdoCDA = mydb.OpenRecordset("Select * from S_Ordo", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                ' One S_Ordo header groups all long-term lines and is dated with the first
                ' treatment's dateDebut. After Update, MoveLast moves onto the appended row,
                ' because new rows in a dynaset are placed at the end, so its id can be used to
                ' link the lines.
                rsOrdoCDA.AddNew()
                rsOrdoCDA.Fields("idPatient").Value = identPatient
                rsOrdoCDA.Fields("idOrdoSimple").Value = 0
                rsOrdoCDA.Fields("dateordo").Value = cda.pathologies.traitementAuLongCours(0).dateDebut
                rsOrdoCDA.Fields("typeordo").Value = ""
                rsOrdoCDA.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rsOrdoCDA.MoveLast(0)

                Dim i As Integer = 0
                Dim ret_lignes As DAO.Recordset = mydb.OpenRecordset("Select * from S_LigneOrdo", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                Dim ret_type_pos As DAO.Recordset = mydb.OpenRecordset("Select * from BCB_Type_Posologie", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                For Each ntrait In cda.pathologies.traitementAuLongCours

                    'on correspond avec l'EDQM
                    ret_lignes.AddNew()
                    ' Lines are numbered from 0 in CDA order and flagged tlc, which is the flag
                    ' creerStructureDonneesVSM_IxraNix selects on when reading them back.
                    ret_lignes.Fields("numero").Value = i
                    ret_lignes.Fields("tlc").Value = True
                    ret_lignes.Fields("idOrdo").Value = rsOrdoCDA.Fields("id").Value
                    ret_lignes.Fields("idPatient").Value = identPatient
                    ret_lignes.Fields("libelle").Value = ntrait.medicament
                    ret_lignes.Fields("code").Value = ntrait.code
                    ret_lignes.Fields("posologie").Value = ntrait.posologie
                    ret_lignes.Fields("datedebut").Value = ntrait.dateDebut
                    ret_lignes.Fields("prix").Value = 0


                    ' The period unit passes through convertPeriodUnit, and dateFin and duree are
                    ' written as they came from the CDA.
                    ret_lignes.Fields("duree_en").Value = convertPeriodUnit(ntrait.periodUnit)
                    ret_lignes.Fields("datefin").Value = ntrait.dateFin
                    ret_lignes.Fields("duree").Value = ntrait.period
                    ret_lignes.Fields("daterenouvellement").Value = Date.FromOADate(0)
                    ret_lignes.Fields("datesuppression").Value = Date.FromOADate(0)
                    ' typecode follows the length of the code: 7 or 13 characters give CIP, 8 give
                    ' CIS, and any other length gives an empty value.
                    If ntrait.code.Length = 7 Or ntrait.code.Length = 13 Then
                        ret_lignes.Fields("typecode").Value = "CIP"
                    ElseIf ntrait.code.Length = 8 Then
                        ret_lignes.Fields("typecode").Value = "CIS"
                    Else
                        ret_lignes.Fields("typecode").Value = ""
                    End If

                    ret_lignes.Fields("BdM").Value = "STD"

                    ret_lignes.Fields("nombreUP").Value = ntrait.quantiteMin
                    ret_lignes.Fields("presentation").Value = ntrait.route

                    ret_lignes.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                    ' MoveLast again, so that ret_lignes.Fields("id") reads the line just written,
                    ' which is stored as idligneordo below.
                    ret_lignes.MoveLast(0)

                    ret_type_pos.AddNew()

                    ret_type_pos.Fields("idOrdo").Value = rsOrdoCDA.Fields("id").Value
                    ret_type_pos.Fields("idligneordo").Value = ret_lignes.Fields("id").Value
                    ret_type_pos.Fields("noperiode").Value = 1
                    ret_type_pos.Fields("typeligne").Value = 0
                    ret_type_pos.Fields("quantite1").Value = ntrait.quantiteMin
                    ret_type_pos.Fields("quantite2").Value = ntrait.quantiteMax
                    ' A non-numeric unit label has its braces stripped and is converted by
                    ' correspEDQMLibelleCode. Numeric codes are kept, and an empty unit is stored
                    ' as 0. For example, '{comprimé}' becomes '0'. adequation_up1_up2 then
                    ' compares the two units after this conversion.
                    If ntrait.uniteMin.Length > 0 Then
                        If IsNumeric(ntrait.uniteMin) = False Then
                            ntrait.uniteMin = correspEDQMLibelleCode(ntrait.uniteMin.Replace("{", "").Replace("}", ""))
                        End If
                        ret_type_pos.Fields("code_unite_de_prise").Value = ntrait.uniteMin
                    Else
                        ret_type_pos.Fields("code_unite_de_prise").Value = 0
                    End If
                    If ntrait.uniteMax.Length > 0 Then
                        If IsNumeric(ntrait.uniteMax) = False Then
                            ntrait.uniteMax = correspEDQMLibelleCode(ntrait.uniteMax.Replace("{", "").Replace("}", ""))
                        End If
                        ret_type_pos.Fields("code_unite_de_prise2").Value = ntrait.uniteMax
                    Else
                        ret_type_pos.Fields("code_unite_de_prise2").Value = 0
                    End If

                    ret_type_pos.Fields("P_Kg").Value = 0
                    ret_type_pos.Fields("Combien1").Value = 0
                    ret_type_pos.Fields("Combien2").Value = 0
                    ret_type_pos.Fields("adequation_up1_up2").Value = IIf(ntrait.uniteMin = ntrait.uniteMax, True, False)
                    ret_type_pos.Fields("Tous_Les").Value = 0
                    ret_type_pos.Fields("Code_Duree1").Value = 40

                    ret_type_pos.Fields("Code_Moment").Value = 0
                    ret_type_pos.Fields("Code_Duree2").Value = 0
                    ret_type_pos.Fields("Code_Duree3").Value = 0
                    ret_type_pos.Fields("Pendant1").Value = 0
                    ret_type_pos.Fields("Pendant2").Value = 0
                    ret_type_pos.Fields("Maximum").Value = 0
                    ret_type_pos.Fields("Maximum_Pds").Value = 0
                    ret_type_pos.Fields("Code_Prise1").Value = 0
                    ret_type_pos.Fields("Code_Prise2").Value = 0
                    ret_type_pos.Fields("Nombre_Unites").Value = 0

                    ret_type_pos.Fields("Commentaire").Value = ntrait.commentaire

                    ret_type_pos.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                    i += 1
                Next
                ret_lignes.Close()
                ret_lignes = Nothing
                ret_type_pos.Close()
                ret_type_pos = Nothing

                rsOrdoCDA.Close()
                rsOrdoCDA = Nothing

            End If


            ' Vaccinations are integrated only when a vaccine database is configured for poste
            ' 'A'. listeSupprimes collects the old numbers of vaccinations that are listed as
            ' deleted.
            If cda.vaccinations.Count > 0 Then

                Dim dbmyVaccin = getMyDbVaccin_IxraNix(mydb, "A")
                Dim listeSupprimes As New List(Of String)
                If Not dbmyVaccin Is Nothing Then
                    IntegrerVaccins_IxraNix(cda, identPatient, dbmyVaccin, dbOptions, listeSupprimes)
                    dbmyVaccin.Close()
                End If

            End If

            rs.Close()
            rs = Nothing
        Catch ex As Exception
            ' Any failure ends the integration here. Rows written before the failure stay in the
            ' database, since no transaction wraps them.
            MsgBox("Erreur pendant l'integration du VSM : " & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' These are the inputs of the print routines. They are set by imprimeVSMSpire or
    ''' imprimeVSMPatient before printing and read by ImprimeVSMGeneric on every page: the summary
    ''' to print, and the patient whose identity heads the first page.
    ''' </summary>
    Public pathoLoc As DMPLibrary.Tools.CDAReader.clPathologies
    Public identPatientLoc As Integer

    ''' <summary>
    ''' These two counters persist across pages. positionVSM is the index of the next section to
    ''' print, from 0 to 9, or -1 while the ongoing pathologies are resumed. positionVSMInterne
    ''' counts the items of the current section already passed.
    ''' </summary>
    Private positionVSM As Integer = 0
    Private positionVSMInterne = 0


    ''' <summary>
    ''' Draws text wrapped to parentwidth at a fixed left edge of 90, then moves printerY down by
    ''' the measured height, so successive calls stack their lines. The StringFormat is created on
    ''' the first call and kept in a Static for later calls.
    ''' </summary>
    Private Sub printTextMultiligne(ByRef graphic As clImpression, ByVal text As String, ByRef fTexte As Font, ByRef br As clBrush, printerX As Integer, ByRef printerY As Integer, parentwidth As Integer)
        Static formatTexte As StringFormat

        If formatTexte Is Nothing Then
            formatTexte = New StringFormat
        End If
        Dim totalsize As SizeF = graphic.measureStringFormat(text, fTexte, parentwidth, formatTexte)
        graphic.drawString(text, fTexte, br, New RectangleF(90, printerY, parentwidth, totalsize.Height))
        printerY = printerY + totalsize.Height
    End Sub

    ''' <summary>
    ''' Notice printed at the bottom of the last page. When it is RTF, the entry points convert it
    ''' to plain text. Its Length is read without a Nothing check, so it must be set before
    ''' printing.
    ''' </summary>
    Public texteRGPDRtf As String
    ''' <summary>
    ''' Font used to measure the notice and to print the birth first names. The entry points create
    ''' a 10-point Arial when it is Nothing.
    ''' </summary>
    Public vsmfont As Font

    ''' <summary>
    ''' Display options for the first-page header, read by ImprimeVSMGeneric. They set the order of
    ''' first name and name, and whether to show birth first names, the INSEE birth-place code, the
    ''' sex line, used names and an adult's birth date.
    ''' </summary>
    Public PrenomPuisNom As Boolean = False
    Public afficherPrenomsDeNaissance As Boolean = False
    Public afficherCodeLieuDeNaissance As Boolean = False
    Public afficherMrMmeMlle As Boolean = False
    Public afficherNomPrenomUtilises As Boolean = True
    Public afficherDateDeNaissanceAdultes As Boolean = False
    ''' <summary>
    ''' Graphics taken from the printer settings, used only to measure the notice's height.
    ''' </summary>
    Public measurementGraphicsVSM As Graphics

    ''' <summary>
    ''' Draws one page of the summary on graphic and returns. When the next item would pass the
    ''' bottom margin, it asks for another page through setMorePage. The first page carries the
    ''' identity header. The sections then follow in fixed order: ongoing pathologies, medical and
    ''' surgical history, allergies, lifestyle and occupational risk factors, family history, points
    ''' of vigilance and long-term treatments. Continuing across calls relies on positionVSM and
    ''' positionVSMInterne, while bSauterLigne and nbSautes are local and start fresh on each call.
    ''' </summary>
    Public Sub ImprimeVSMGeneric(ByRef graphic As clImpression)
        Dim texteHaut As Integer = 0
        Dim position As Integer = 0

        Dim pagesize As SizeF = graphic.getTotalSize()

        Static printer As New RtfPrinter
        printer.printerY = ImprimanteUtil.printerY

        Dim infosPatient = teleservices_librairie.getInfosPatientBaseIdent(identPatientLoc)

        ' Height the notice needs at page width. It is used at the end to place the notice against
        ' the bottom of the page.
        If texteRGPDRtf.Length > 0 Then
            texteHaut = measurementGraphicsVSM.MeasureString(texteRGPDRtf, vsmfont, pagesize.Width).Height
        End If

        ' bSauterLigne starts True on every call, meaning the section being resumed must skip the
        ' items it has already printed. nbSautes counts the items skipped so far on this page.
        Dim bSauterLigne As Boolean = True
        Dim nbSautes As Integer = 0
        Dim myfont As New Font("Arial", 25)
        Dim myfontCorps As New Font("Arial", 12)
        Dim mySmallFont As New Font("Arial", 10)
        Dim mySousTitreFont As New System.Drawing.Font("Arial", 16, System.Drawing.FontStyle.Bold)
        Dim mypatho As New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold)
        Dim br As clBrush = graphic.createBrush(Color.Black)
        Dim brBlue As clBrush = graphic.createBrush(Color.Blue)
        If ImprimanteUtil.printerClBrush Is Nothing Then
            ImprimanteUtil.printerClBrush = br
        End If

        ' positionVSM counts finished sections and keeps its value between PrintPage calls. A call
        ' that runs out of room returns early, and the next call resumes at the first section not
        ' yet marked finished. The header is drawn only while it is still 0, and -1 resumes the
        ' ongoing pathologies.
        If positionVSM = 0 Then
            'impression de l'entete du VSM
            graphic.drawString("SYNTHÈSE MÉDICALE", myfont, brBlue, New RectangleF(100, 15, pagesize.Width - 100, 40))
            Dim recEntete As New Rectangle(0, 0, pagesize.Width, 50)
            graphic.drawRectangle(recEntete, Color.Blue, Color.LightBlue)
            Dim myTexteEntete As String = ""
            Dim myNomPrenoms As String = ""
            If PrenomPuisNom Then
                myNomPrenoms = "1er Prénom de Naissance : " & infosPatient.prenom & vbCrLf & "Nom de Naissance : " & infosPatient.nom

            Else
                myNomPrenoms = "Nom de Naissance : " & infosPatient.nom & vbCrLf & "1er Prénom de Naissance : " & infosPatient.prenom

            End If
            graphic.drawString(myTexteEntete & myNomPrenoms, myfontCorps, br, New RectangleF(100, 100, pagesize.Width - 100, 40))

            ' nextY tracks the header's vertical position: 140 after the birth names, or 40 more
            ' when used names are shown.
            Dim nextY As Integer = 140
            If (infosPatient.prenomUtilise.Length > 0 Or infosPatient.nomUtilise.Length > 0) And afficherNomPrenomUtilises Then
                myNomPrenoms = ""
                Dim prenom As String = infosPatient.prenomUtilise
                If prenom.Length = 0 Then
                    prenom = infosPatient.prenom
                End If
                Dim nom As String = infosPatient.nomUtilise
                If nom.Length = 0 Then
                    nom = infosPatient.nom
                End If
                If PrenomPuisNom Then
                    myNomPrenoms = "Prénom Utilisé : " & prenom & vbCrLf & "Nom Utilisé : " & nom

                Else
                    myNomPrenoms = "Nom Utilisé : " & nom & vbCrLf & "Prénom Utilisé : " & prenom
                End If
                graphic.drawString(myTexteEntete & myNomPrenoms, myfontCorps, br, New RectangleF(100, nextY, pagesize.Width - 100, 40))
                nextY = nextY + 40

            End If
            ' ligne 4
            Dim ligne4 As String = ""
            ' Age is the DateDiff year count between the birth date and today. Under 18, the birth
            ' date and the sex line are always printed. For an adult, the date needs
            ' afficherDateDeNaissanceAdultes set, and the sex line needs afficherMrMmeMlle off.
            Dim Age As Integer = DateDiff(DateInterval.Year, CDate(infosPatient.datenais), Date.Now)
            If Age >= 18 Then
                If afficherDateDeNaissanceAdultes Then
                    ligne4 = "Né(e) le " & infosPatient.datenais
                End If
            Else
                ligne4 = "Né(e) le " & infosPatient.datenais
            End If

            If Age < 18 Or Not afficherMrMmeMlle Then
                If ligne4 <> "" Then

                    ligne4 = ligne4 & " "
                End If

                If infosPatient.sexe = "F" Then
                    ligne4 = ligne4 & "Sexe: Féminin"
                Else
                    ligne4 = ligne4 & "Sexe: Masculin"
                End If
            End If
            graphic.drawString(ligne4, myfontCorps, br, New RectangleF(100, nextY, pagesize.Width - 100, 20))
            nextY = nextY + 20
            ' ligne 5
            Dim identiteIns As INDIVIDU_INS = teleservices_lib_dmp.getIndividusINS(identPatientLoc)
            ' The INS line replaces the social security number only when the first INS history
            ' entry has status 1. Its type is NIR when the OID equals oidNIR_Prod, and NIA
            ' otherwise.
            If identiteIns.ins_histo.Count = 0 Then
                graphic.drawString("N° SS : " & infosPatient.numeroimm, myfontCorps, br, New RectangleF(100, nextY, pagesize.Width - 100, 20))
            ElseIf Not identiteIns.ins_histo(0).statut = 1 Then
                graphic.drawString("N° SS : " & infosPatient.numeroimm, myfontCorps, br, New RectangleF(100, nextY, pagesize.Width - 100, 20))
            Else

                Dim typeNir As String = ""
                If identiteIns.ins_histo(0).OID = DMPLibrary.ServicesDMP.BaseService.oidNIR_Prod Then
                    typeNir = "NIR"
                Else
                    typeNir = "NIA"
                End If
                Dim lieuNaissance As String = ""
                If videsinothing(identiteIns.LieuNaissance).Length > 0 And afficherCodeLieuDeNaissance Then
                    lieuNaissance = ", INSEE.Nais. : " & identiteIns.LieuNaissance
                End If
                graphic.drawString("Matricule INS : " & identiteIns.ins_histo(0).num_identifiant & identiteIns.ins_histo(0).cle & " (" & typeNir & ")" & lieuNaissance, myfontCorps, br, New RectangleF(100, nextY, pagesize.Width - 100, 20))
                If videsinothing(identiteIns.prenoms).Length > 0 And afficherPrenomsDeNaissance Then
                    nextY = nextY + 20
                    graphic.drawString("Prénoms de Naissance : " & identiteIns.prenoms, vsmfont, br, New RectangleF(100, nextY, pagesize.Width - 100, 20))

                End If
            End If

            'afficher le qr CODE
            nextY = nextY + 20
            ' The INS data-matrix code and its vertical caption are drawn only under the same
            ' status-1 condition, and only when creerQrCodeINS returns text. The code is drawn at
            ' the top right, 125 units from the right edge.
            If Not identiteIns Is Nothing AndAlso identiteIns.ins_histo.Count > 0 AndAlso identiteIns.ins_histo(0).statut = 1 Then
                Dim strQrCodeINS As String = creerQrCodeINS(identiteIns)
                If strQrCodeINS.Length > 0 Then
                    Dim posxqrCode As Integer = pagesize.Width - 125
                    Dim imgqrCode = getImageDataMatrix(strQrCodeINS)
                    If Not imgqrCode Is Nothing Then
                        graphic.drawImage(imgqrCode, posxqrCode, 110, 80, 80)
                    End If

                    Dim precImmStringFormat = New StringFormat()
                    precImmStringFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    graphic.drawStringFormat("INS à Scanner", mySmallFont, br, posxqrCode + 82, 110, precImmStringFormat)

                    'On trace l'envoi du QR Code INS 
                    Dim infosTraceur As New donnpatass
                    ' Each page printed with an INS code logs one entry, naming the recipient and
                    ' the document type.
                    infosTraceur.identPatient = identPatientLoc
                    infosTraceur.nomNaissance = identiteIns.nom_naissance
                    infosTraceur.prenom = identiteIns.prenoms
                    infosTraceur.numeroimm = identiteIns.NirIndividu

                    logMessageSimpleDALNERIA_INS_HISTO(infosTraceur, "Envoi Document, destinataire : " & destinataireDocument & ", type doc : " & typeDocument, Nothing)

                End If
            End If

            ' Sections start 50 units below the end of the header. With no used names and no birth
            ' first names, nextY reaches 180 and position 230. Used names push both values 40
            ' units lower.
            position = 190 + nextY - 140
            graphic.drawString("Pathologies en cours, antécédents, allergies et facteurs de risques", mySousTitreFont, brBlue, New RectangleF(50, position, pagesize.Width - 100, 30))
            position = position + 30
            graphic.drawString("Pathologies en cours, antécédents et allergies", mypatho, brBlue, New RectangleF(65, position, pagesize.Width - 100, 25))
            position = position + 25
            positionVSMInterne = 0
            If pathoLoc.pathologies.Count > 0 Then
                graphic.drawString("Pathologies en cours", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                position = position + 25
            End If
        End If

        ' When this section broke a page, the decrement undoes the count of the item that did not
        ' fit, so that item is printed first on the new page.
        If positionVSM <= 0 Then
            If pathoLoc.pathologies.Count > 0 Then
                If positionVSM < 0 Then
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.pathologies
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    ' positionVSMInterne already counts this item, which is why the resume path
                    ' subtracts 1. The 50-unit test keeps room for one more line at the bottom of
                    ' the page.
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        positionVSM = -1
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.datePatho & " : " & pat.nomPatho, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 1
            bSauterLigne = False
        End If

        ' Each later section follows the same pattern. A fresh section restarts positionVSMInterne
        ' at 0 and draws its title. A resumed section skips the title, decrements the counter and
        ' skips that many items. For example, with five items and a break before the third, the
        ' counter ends at 3 and becomes 2 on the next page. Items one and two are then skipped and
        ' the third is printed first.
        If positionVSM < 2 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.antecedantsMedicaux.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("antecedants Medicaux", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.antecedantsMedicaux
                    ' On a resumed page, the items printed before the break are skipped.
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    ' positionVSM is still 1 when this exits, so the next page resumes this
                    ' section and not the earlier one.
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.datePatho & " : " & pat.nomPatho, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 2
            bSauterLigne = False
        End If
        If positionVSM < 3 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.antecedantsChirurgicaux.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("antecedants Chirurgicaux", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.antecedantsChirurgicaux
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.datePatho & " : " & pat.nomPatho, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 3
            bSauterLigne = False
        End If
        If positionVSM < 4 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.allergies.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("allergies", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.allergies
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.dateDebut & " : " & pat.agent, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 4
            bSauterLigne = False
        End If
        ' 'Facteurs de risques' heads both risk-factor sections. It is drawn only when this
        ' section starts fresh, not when it resumes, and it is drawn even when both lists are
        ' empty.
        If positionVSM < 5 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
                graphic.drawString("Facteurs de risques", mySousTitreFont, brBlue, New RectangleF(65, position, pagesize.Width - 100, 25))
                position = position + 25
            End If
            If pathoLoc.facteursDeRisqueModeDeVie.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("facteurs De Risque Mode De Vie", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.facteursDeRisqueModeDeVie
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    ' Risk factors and points of vigilance are plain strings, so they are printed
                    ' without a date.
                    printTextMultiligne(graphic, pat, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 5
            bSauterLigne = False
        End If
        'facteurs de risques
        If positionVSM < 6 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.facteursDeRisqueProfessionnels.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("facteurs De Risque Professionnels", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.facteursDeRisqueProfessionnels
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 6
            bSauterLigne = False
        End If

        If positionVSM < 7 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.antecedantsFamiliaux.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("antecedants Familiaux", mypatho, brBlue, New RectangleF(80, position, pagesize.Width - 100, 25))
                    position = position + 25
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.antecedantsFamiliaux
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.datePatho & " : " & pat.nomPatho, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 7
            bSauterLigne = False
        End If
        If positionVSM < 8 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            If pathoLoc.pointsDeVigilance.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("points De Vigilance", mySousTitreFont, brBlue, New RectangleF(50, position, pagesize.Width - 100, 30))
                    position = position + 30
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If
                For Each pat In pathoLoc.pointsDeVigilance
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat, mySmallFont, br, 90, position, pagesize.Width - 100)

                    bSauterLigne = False
                Next

            End If
            positionVSM = 8
            bSauterLigne = False
        End If
        If positionVSM < 9 Then
            If Not bSauterLigne Then
                positionVSMInterne = 0
            End If
            ' Treatments print their dateDebut text before the medication name. That text is
            ' yyyyMMdd when it came from creerStructureDonneesVSM_IxraNix with a valid date.
            If pathoLoc.traitementAuLongCours.Count > 0 Then
                If positionVSMInterne = 0 Then
                    graphic.drawString("traitement Au Long Cours", mySousTitreFont, brBlue, New RectangleF(50, position, pagesize.Width - 100, 30))
                    position = position + 30
                    bSauterLigne = False
                Else
                    positionVSMInterne -= 1
                End If

                For Each pat In pathoLoc.traitementAuLongCours
                    If bSauterLigne And nbSautes < positionVSMInterne Then
                        nbSautes += 1
                        Continue For
                    End If
                    positionVSMInterne += 1
                    If position + 50 > pagesize.Height Then
                        bSauterLigne = True
                        graphic.setMorePage(True)
                        Exit Sub
                    End If
                    printTextMultiligne(graphic, pat.dateDebut & " : " & pat.medicament, mySmallFont, br, 90, position, pagesize.Width - 100)
                    bSauterLigne = False
                Next

            End If
            positionVSM = 9
            bSauterLigne = False
        End If
        'impression de l'encadre
        If texteRGPDRtf.Length > 0 Then
            ' The notice is drawn upward from the bottom edge of the page where the last section
            ' ends. Earlier pages return before this point, so they do not get it.
            position = pagesize.Height - texteHaut
            graphic.drawString(texteRGPDRtf, mySmallFont, br, New RectangleF(90, position, pagesize.Width - 100, texteHaut))
        End If


    End Sub

    ''' <summary>
    ''' PrintPage handler: wraps the event arguments in clImpressionStandard so that
    ''' ImprimeVSMGeneric draws one page through the printer's graphics.
    ''' </summary>
    Private Sub ImprimeVSMLoc(pd As Object, ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim graphic As clImpressionStandard = New clImpressionStandard
        graphic.ev = ev

        ImprimeVSMGeneric(graphic)

    End Sub

    ''' <summary>
    ''' Prints the summary to a PDF file. It sets the shared inputs, converts an RTF notice to text,
    ''' and creates one 850 by 1100 page without margins. It draws that page with a single
    ''' ImprimeVSMGeneric call, saves it to cheminPdf and converts the file in place to PDF/A-1a.
    ''' Only this one page is added, so the summary must fit on it.
    ''' </summary>
    Public Sub imprimeVSMSpire(ByRef patho As DMPLibrary.Tools.CDAReader.clPathologies, numPatient As Integer, ByVal cheminPdf As String)
        If vsmfont Is Nothing Then
            vsmfont = New Font("ARIAL", 10)
        End If
        If texteRGPDRtf.Length > 0 Then
            ' Mid is 1-based, so this compares the first six characters with '{\rtf1'. Under
            ' Option Compare Text the comparison ignores case.
            If Mid(texteRGPDRtf, 1, 6) = "{\rtf1" Then
                texteRGPDRtf = RtfPrinter.rtfTexteToTexte(texteRGPDRtf)
            End If

        End If
        Dim tmpPage As PrinterSettings = New PrinterSettings()
        ' Measurement graphics come from the default printer settings, since no PrintDocument is
        ' involved here.
        measurementGraphicsVSM = tmpPage.CreateMeasurementGraphics()
        pathoLoc = patho
        identPatientLoc = numPatient
        Dim pdfDoc As Spire.Pdf.PdfNewDocument = New Spire.Pdf.PdfNewDocument()
        pdfDoc.Conformance = Spire.Pdf.PdfConformanceLevel.Pdf_A1A
        pdfDoc.PageSettings.SetMargins(0)

        pdfDoc.PageSettings.Size = New SizeF(850, 1100)

        Dim page As Spire.Pdf.PdfPageBase = pdfDoc.Sections.Add().Pages.Add()
        Dim graphic As clImpressionSpirePDF = New clImpressionSpirePDF
        graphic.page = page
        ' The reset ensures the header is drawn and every section starts from its beginning,
        ' whatever an earlier print left in the counters.
        positionVSM = 0
        ImprimeVSMGeneric(graphic)


        pdfDoc.Save(cheminPdf)
        Dim convert As New Spire.Pdf.Conversion.PdfStandardsConverter(cheminPdf)
        convert.ToPdfA1A(cheminPdf)
    End Sub
    ''' <summary>
    ''' Prints the summary through a PrintDocument. It sets the shared inputs and the notice, resets
    ''' positionVSM, attaches ImprimeVSMLoc to PrintPage and starts printing. The document then
    ''' calls the handler once for each page.
    ''' </summary>
    Public Sub imprimeVSMPatient(ByRef PrintDocumentVSM As PrintDocument, ByRef patho As DMPLibrary.Tools.CDAReader.clPathologies, numPatient As Integer)

        pathoLoc = patho
        identPatientLoc = numPatient
        measurementGraphicsVSM = PrintDocumentVSM.PrinterSettings.CreateMeasurementGraphics()
        If vsmfont Is Nothing Then
            vsmfont = New Font("ARIAL", 10)
        End If
        If texteRGPDRtf.Length > 0 Then
            If Mid(texteRGPDRtf, 1, 6) = "{\rtf1" Then
                texteRGPDRtf = RtfPrinter.rtfTexteToTexte(texteRGPDRtf)
            End If

        End If

        positionVSM = 0


        AddHandler PrintDocumentVSM.PrintPage, AddressOf ImprimeVSMLoc
        PrintDocumentVSM.Print()
    End Sub

End Module
