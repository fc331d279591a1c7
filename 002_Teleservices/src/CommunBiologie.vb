' Handles biology results: it loads them from the BioLigneExamen table into type_biologie objects,
' looks up LOINC metadata, saves results back, and fills edit controls. A stored result is a head
' row (id_lign_ex_liee zero) followed by linked rows, and the loader folds these into one variable
' with several unit/value entries. The LOINC lookups share db_Loinc, which is opened on first use
' and then kept open. Both save routines delete the exam's rows and rewrite them between
' BeginTrans and CommitTrans, rolling back on error. Option Compare Text makes every = and <>
' string comparison here case-insensitive.
Option Compare Text
Option Explicit On
Imports Teleservices.structures_publiques_generalesVB
Imports DMPLibrary.Tools
Imports DAO
Module CommunBiologie
    ''' <summary>
    ''' Item is dimensioned with this bound, so it has 11 slots (0 to 10); the code fills it from
    ''' index 1.
    ''' </summary>
    Public Const nb_item_max_biologie As Short = 10
    ''' <summary>
    ''' The colour codes are digit strings; Val turns them into an index into color8, so "1" selects
    ''' color8(1).
    ''' </summary>
    Public Const color_noir As String = "0"
    Public Const color_rouge As String = "1"
    Public Const color_blanc As String = "7"
    Public Const color_gris As String = "9"
    ''' <summary>
    ''' Has 21 OLE colour values (indices 0 to 20), read through ColorTranslator.FromOle with the
    ''' colour code as index.
    ''' </summary>
    Public color8(20) As Integer
    ''' <summary>
    ''' One biology variable being edited. variable holds the label, the LOINC code and the list of
    ''' unit entries, indexParcoursLie picks the entry shown and edited, and Item holds choice
    ''' strings that begin with a colour digit.
    ''' </summary>
    Public Class type_biologie
        Public IdLigneEx As Integer
        Public IdExType As Integer
        Public num_var_ext As Integer
        ''' <summary>
        ''' Holds at most one character. Assigning "" leaves it empty, and New String then gives "",
        ''' which Val reads as 0.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> <VBFixedString(1)> Public couleur() As Char
        Public iIndex As Short
        Public Comment As String
        Public Etat As String
        Public id_exam As Integer
        Public indexParcoursLie As Short
        Public nbitem As Short
        Public variable As CDAReader.var_biologie
        Public couleurLibelle As Char
        <VBFixedArray(nb_item_max_biologie)> Public Item() As String
        ''' <summary>
        ''' Must run before the object is used: it creates the empty unit list and the 11-slot Item
        ''' array that the other routines index without checking.
        ''' </summary>
        Public Sub Initialize()
            Me.indexParcoursLie = 0
            variable = New CDAReader.var_biologie
            variable.uniteVariable = New List(Of CDAReader.uneUniteVariable)
            ReDim Me.Item(CommunBiologie.nb_item_max_biologie)
        End Sub
    End Class
    ''' <summary>
    ''' Builds a head object from the current record without moving the cursor; the unit entries are
    ''' added by the caller through ChargeUniteTypeBiologieDeRS.
    ''' </summary>
    Public Function ChargeTypeBiologieDeRS(ByRef BioPs As Recordset) As type_biologie
        Dim retour As New type_biologie
        retour.Initialize()
        ' A non-zero IdExType makes init_saisie and maj_masque_champ_interne treat the object as a
        ' real variable rather than an empty slot.
        retour.IdExType = 1 'cas particulier
        retour.variable.libelleVariable = videsinull(BioPs.Fields("libelle_lign_ex"))
        retour.variable.codeVariable = videsinull(BioPs.Fields("code_loinc"))
        retour.couleur = ""
        retour.iIndex = 0
        retour.Comment = videsinull(BioPs.Fields("comment_lign_ex"))
        retour.indexParcoursLie = 0
        ' This field is read through .Value directly, unlike the other fields, which pass through
        ' videsinull.
        retour.IdLigneEx = BioPs.Fields("id_lign_ex").Value
        retour.Etat = "R"
        Return retour
    End Function
    ''' <summary>
    ''' Makes one unit entry from the same record. Dots become commas, so "5.2" is stored as "5,2".
    ''' numForme starts at 0 and the caller overwrites it.
    ''' </summary>
    Public Function ChargeUniteTypeBiologieDeRS(ByRef BioPs As Recordset) As CDAReader.uneUniteVariable
        Dim retour As New CDAReader.uneUniteVariable With {.numForme = 0,
        .valeurVariable = videsinull(BioPs.Fields("valeur_lign_ex")).Replace(".", ","),
        .uniteVariable = videsinull(BioPs.Fields("unite_lign_ex")),
        .lowRef = videsinull(BioPs.Fields("min_lign_ex")).Replace(".", ","),
        .highRef = videsinull(BioPs.Fields("max_lign_ex")).Replace(".", ",")
        }
        Return retour
    End Function
    ''' <summary>
    ''' retourne le facteur de conversion entre deux loinc code.
    ''' </summary>
    Public Function getFacteurDeConversion(ByVal codeLoincOrigine As String, ByVal codeLoincCible As String) As Double
        ' Opens the shared LOINC database only once; later calls reuse the open connection.
        If db_Loinc Is Nothing Then db_Loinc = DAODBEngine_definst.OpenDatabase(structures_publiques_generalesVB.NomCompletBaseLoinc)
        Dim retour As Double
        Dim Recordset_correspondances As Recordset
        ' Doubling single quotes keeps the SQL literal intact, so a'b is sent as 'a''b'.
        Recordset_correspondances = db_Loinc.OpenRecordset("select * from CorrespLoincUnite where CodeLOINC = '" & Replace(codeLoincOrigine, "'", "''") & "'")
        If Recordset_correspondances.EOF Then
            retour = 0
        Else
            ' Only the first matching row is checked. If its target code differs, the result is 0
            ' even if a later row matches, and 0 means no known factor.
            If videsinull(Recordset_correspondances.Fields("CodeLoincCorresp")) = codeLoincCible Then
                retour = videsinull(Recordset_correspondances.Fields("FacteurConversion"))
            Else
                retour = 0
            End If
        End If

        ' Each call closes its recordset, while db_Loinc stays open for the next lookup.
        Recordset_correspondances.Close()
        Recordset_correspondances = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' retourne la comparabilité de l'unité d'un loinc code.
    ''' </summary>
    Public Function getComparabiliteUnite(ByVal codeLoinc As String) As String
        ' Returns "" when the code has no row in CorrespLoincUnite.
        If db_Loinc Is Nothing Then db_Loinc = DAODBEngine_definst.OpenDatabase(structures_publiques_generalesVB.NomCompletBaseLoinc)
        Dim retour As String
        Dim Recordset_correspondances As Recordset
        Recordset_correspondances = db_Loinc.OpenRecordset("select * from CorrespLoincUnite where CodeLOINC = '" & Replace(codeLoinc, "'", "''") & "'")
        If Recordset_correspondances.EOF Then
            retour = ""
        Else
            retour = videsinull(Recordset_correspondances.Fields("Comparabilite"))
        End If
        Recordset_correspondances.Close()
        Recordset_correspondances = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' retourne l'unité d'un loinc code.
    ''' </summary>
    Public Function getUniteReference(ByVal codeLoinc As String) As String
        ' Returns the Unite column of the first matching row, or "" when the code is unknown.
        If db_Loinc Is Nothing Then db_Loinc = DAODBEngine_definst.OpenDatabase(structures_publiques_generalesVB.NomCompletBaseLoinc)
        Dim retour As String
        Dim Recordset_correspondances As Recordset
        Recordset_correspondances = db_Loinc.OpenRecordset("select * from CorrespLoincUnite where CodeLOINC = '" & Replace(codeLoinc, "'", "''") & "'")
        If Recordset_correspondances.EOF Then
            retour = ""
        Else
            retour = videsinull(Recordset_correspondances.Fields("Unite"))
        End If
        Recordset_correspondances.Close()
        Recordset_correspondances = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' retourne la préférence (unité) pour une variable de biologie.
    ''' </summary>
    ''' <param name="BioBd">Base de biologie.</param>
    ''' <param name="codeLoinc">Code loinc de la variable.</param>
    Public Function getUnitePreferee(ByRef BioBd As Database, ByVal codeLoinc As String) As String
        ' Returns the stored unit in upper case, so callers compare it with an upper-cased unit.
        ' An empty code returns "" without querying.
        Dim retour As String
        If codeLoinc.Length = 0 Then Return ""
        Dim bio_unite_pref As Recordset
        bio_unite_pref = BioBd.OpenRecordset("select * from BioPreferencesVariables where loinc_code = '" & Replace(codeLoinc, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If bio_unite_pref.EOF Then
            retour = ""
        Else
            bio_unite_pref.MoveFirst()
            retour = bio_unite_pref.Fields("unite_lign_ex").Value
            retour = retour.ToUpper
        End If
        bio_unite_pref.Close()
        Return retour
    End Function
    ''' <summary>
    ''' initialise la préférence (unité) pour une variable de biologie.
    ''' </summary>
    ''' <param name="BioBd">Base de biologie.</param>
    ''' <param name="codeLoinc">Code loinc de la variable.</param>
    ''' <param name="unite">Unite à mettre en préférence.</param>
    Public Sub setUnitePreferee(ByRef BioBd As Database, ByVal codeLoinc As String, ByVal unite As String)
        ' Works as an upsert: it adds a row for an unknown code, otherwise it edits the first row.
        ' The unit is stored as given, and only the getter upper-cases it.
        If codeLoinc.Length = 0 Then Return
        Dim bio_unite_pref As Recordset
        bio_unite_pref = BioBd.OpenRecordset("select * from BioPreferencesVariables where loinc_code = '" & Replace(codeLoinc, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If bio_unite_pref.EOF Then
            bio_unite_pref.AddNew()
            bio_unite_pref.Fields("loinc_code").Value = codeLoinc
        Else
            bio_unite_pref.MoveFirst()
            bio_unite_pref.Edit()
        End If
        bio_unite_pref.Fields("unite_lign_ex").Value = unite
        ' Update writes the AddNew/Edit buffer; closing without it would discard the change.
        bio_unite_pref.Update()
        bio_unite_pref.Close()
        Return
    End Sub
    ''' <summary>
    ''' Returns the form number for a code: 2 when its scale is "Numérique", which
    ''' maj_masque_champ_interne shows as an enabled field with black text, and 0 for any other
    ''' scale or an unknown code.
    ''' </summary>
    Public Function getTypeFromLoinc(ByVal codeLoinc As String) As Short
        If db_Loinc Is Nothing Then db_Loinc = DAODBEngine_definst.OpenDatabase(structures_publiques_generalesVB.NomCompletBaseLoinc)
        Dim retour As Short
        Dim Table_Loinc As Recordset
        Table_Loinc = db_Loinc.OpenRecordset("select * from TableLoinc where CodeLOINC = '" & Replace(codeLoinc, "'", "''") & "'")
        If Table_Loinc.EOF Then
            retour = 0
        Else
            If Table_Loinc.Fields("Echelle").Value = "Numérique" Then
                retour = 2
            Else
                retour = 0
            End If
        End If
        Table_Loinc.Close()
        Table_Loinc = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' Falls back to the code itself when TableLoinc has no row, so the caller always gets a
    ''' non-empty label for a non-empty code.
    ''' </summary>
    Public Function getLibelleLoinc(ByVal codeLoinc As String) As String
        If db_Loinc Is Nothing Then db_Loinc = DAODBEngine_definst.OpenDatabase(structures_publiques_generalesVB.NomCompletBaseLoinc)
        Dim retour As String
        Dim Table_Loinc As Recordset
        Table_Loinc = db_Loinc.OpenRecordset("select * from TableLoinc where CodeLOINC = '" & Replace(codeLoinc, "'", "''") & "'")
        If Table_Loinc.EOF Then
            retour = codeLoinc
        Else
            retour = Table_Loinc.Fields("Composant_francais").Value
        End If
        Table_Loinc.Close()
        Table_Loinc = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' Charge les lignes de resultat d'un examen de biologie depuis la base de donnée.
    ''' </summary>
    ''' <param name="BioBd">Base de biologie.</param>
    ''' <param name="idExam">Identifiant de l'examen.</param>
    Public Function chargeTypeBiologieDeDataBase(ByRef BioBd As Database, ByVal idExam As Integer) As List(Of type_biologie)
        ' Rows come ordered by id_lign_ex. Each head row starts a new entry in ts, and every row,
        ' the head included, appends a unit entry to the last head. The first row must therefore
        ' be a head.
        Dim ts As New List(Of type_biologie)
        Dim Recordset_ligne As Recordset
        Recordset_ligne = BioBd.OpenRecordset("select * from bioLigneexamen where bioLigneexamen.id_exam = " & idExam & " order by bioLigneexamen.id_lign_ex ;", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        Dim ts_ligne_courant As type_biologie
        ' numLigneTS is one more than ts.Count, so numLigneTS - 2 indexes the last head added.
        ' After the first head, ts has 1 entry, numLigneTS is 2 and the index is 0.
        Dim numLigneTS As Integer = 1
        ' numForme persists across iterations, so linked rows inherit the form computed for their
        ' head.
        Dim numForme As Short = 0
        ' Checking BOF as well ends the loop at once on an empty recordset.
        Do While (Not Recordset_ligne.EOF) And Not Recordset_ligne.BOF  'Chargement des variables
            If zerosinull(Recordset_ligne.Fields("id_lign_ex_liee")) = 0 Then
                ts_ligne_courant = ChargeTypeBiologieDeRS(Recordset_ligne)
                'selection de la numero de forme
                numForme = getTypeFromLoinc(ts_ligne_courant.variable.codeVariable)
                ' A blank stored label is replaced by the LOINC label, or by the code when LOINC
                ' has none.
                If ts_ligne_courant.variable.libelleVariable.Length = 0 Then
                    ts_ligne_courant.variable.libelleVariable = getLibelleLoinc(ts_ligne_courant.variable.codeVariable)
                End If
                ts.Add(ts_ligne_courant)
                numLigneTS = numLigneTS + 1
            End If
            Dim unVar As CDAReader.uneUniteVariable = ChargeUniteTypeBiologieDeRS(Recordset_ligne)
            unVar.numForme = numForme
            ts(numLigneTS - 2).variable.uniteVariable.Add(unVar)
            ' The preference is checked only from the second entry on, so the first entry keeps
            ' index 0 by default. With mg/L then mmol/L and a preference of MMOL/L, the count is 2
            ' and indexParcoursLie becomes 1. A later match replaces an earlier one.
            If ts(numLigneTS - 2).variable.uniteVariable.Count > 1 Then
                If getUnitePreferee(BioBd, ts(numLigneTS - 2).variable.codeVariable) = unVar.uniteVariable.ToUpper Then
                    ts(numLigneTS - 2).indexParcoursLie = ts(numLigneTS - 2).variable.uniteVariable.Count - 1
                End If
            End If
            Recordset_ligne.MoveNext()
        Loop
        Recordset_ligne.Close()
        Return ts
    End Function
    Public Function getLibellePlusLisibleVarBio(ByVal libelleOrigine As String) As String
        Dim retour As String
        Dim position As Integer
        ' If there is no "[" or it is at index 0, the label is returned unchanged, since IndexOf
        ' gives -1 or 0.
        position = libelleOrigine.IndexOf("[")
        If position > 0 Then
            Dim position2 As Integer = libelleOrigine.IndexOf("]", position)
            If position2 > 0 Then
                Dim position3 As Integer = libelleOrigine.IndexOf("/", position)
                If position3 < position2 Then
                    ' Keeps the text before "[" when the "[...]" part contains no "/" after the
                    ' "[" or has one inside the brackets. Left takes position characters,
                    ' everything before "[". Example: "Glucose [Masse/Volume]" has "[" at 8,
                    ' so Left(..., 8) trimmed gives "Glucose".
                    retour = Trim(Left(libelleOrigine, position))
                Else
                    ' A "/" after the closing "]" empties the label, as does a "[" with no "]"
                    ' after it, as in "A [x] b/c" or "A [x".
                    retour = ""
                End If
            Else
                retour = ""
            End If
        Else
            retour = libelleOrigine
        End If
        Return retour

    End Function
    ''' <summary>
    ''' Sauvegarde un CDA de biologie dans la base de donnée.
    ''' </summary>
    ''' <param name="BioBd">Base de donnée de biologie.</param>
    ''' <param name="cda">CDA à sauvegarder.</param>
    ''' <param name="id_exam">L'identifiant de la prescription dans la base de donnée.</param>
    Public Sub sauvegardeBiologieDeCDA(ByRef BioBd As Database, ByRef cda As CDAReader.CDAFile, ByVal id_exam As Integer)
        Dim variables As List(Of CDAReader.var_biologie) = cda.variables
        ' The sampling date replaces the document date only when it parses. convertDateCDAToDate
        ' returns Nothing on failure, which leaves dateCDA in use.
        Dim datePres As Date = cda.dateCDA
        If cda.datePrelevement.Length > 0 Then
            Dim dateConv As Date = convertDateCDAToDate(cda.datePrelevement)
            If dateConv <> Nothing Then
                datePres = dateConv
            End If
        End If
        Dim number As Integer = 0
        ' The deletion of the old rows and every insert happen between BeginTrans and either
        ' CommitTrans or Rollback.
        DAODBEngine_definst.BeginTrans()
        Dim BioPs As Recordset = BioBd.OpenRecordset("SELECT * FROM BioLigneExamen WHERE id_exam = " & id_exam)
        Try  'pour bloquer l'erreur lorsqu'elle se produit.
            While Not BioPs.EOF
                BioPs.Delete()
                BioPs.MoveNext()
            End While
            For nV As Integer = 0 To variables.Count - 1 'on parcours l'ensemble des variables
                Dim IPr As Integer = 0
                ' Writes one row per unit entry. The first entry of each variable is the head, and
                ' later entries carry the head's id_lign_ex.
                For na As Integer = 0 To variables(nV).uniteVariable.Count - 1 'on parcours l'ensemble des attributs des variables
                    BioPs.AddNew() 'on créér tjs un enregistrement par attributs
                    BioPs.Fields("id_exam").Value = id_exam
                    BioPs.Fields("presc_lign_ex").Value = datePres
                    BioPs.Fields("result_lign_ex").Value = datePres
                    BioPs.Fields("libelle_lign_ex").Value = getLibellePlusLisibleVarBio(variables(nV).libelleVariable)
                    ' Values over 50 characters are cut to 50 in valeur_lign_ex, and the full text
                    ' goes to comment_lign_ex.
                    If Len(variables(nV).uniteVariable(na).valeurVariable) > 50 Then
                        BioPs.Fields("valeur_lign_ex").Value = Mid(variables(nV).uniteVariable(na).valeurVariable, 1, 50)
                        BioPs.Fields("comment_lign_ex").Value = variables(nV).uniteVariable(na).valeurVariable
                    Else
                        BioPs.Fields("valeur_lign_ex").Value = variables(nV).uniteVariable(na).valeurVariable
                    End If
                    BioPs.Fields("unite_lign_ex").Value = variables(nV).uniteVariable(na).uniteVariable
                    ' Empty reference bounds are left unset rather than written as empty strings.
                    If variables(nV).uniteVariable(na).lowRef.Length > 0 Then
                        BioPs.Fields("min_lign_ex").Value = variables(nV).uniteVariable(na).lowRef
                    End If
                    If variables(nV).uniteVariable(na).highRef.Length > 0 Then
                        BioPs.Fields("max_lign_ex").Value = variables(nV).uniteVariable(na).highRef
                    End If
                    If na = 0 Then
                        ' IPr is set to the id that the head row about to be inserted is expected
                        ' to receive: the last written id plus one.
                        IPr = number + 1
                        BioPs.Fields("id_lign_ex_liee").Value = 0
                    Else
                        BioPs.Fields("id_lign_ex_liee").Value = IPr
                    End If
                    BioPs.Fields("code_loinc").Value = Left(variables(nV).codeVariable, 8)

                    BioPs.Update()
                    ' number holds the id of the row just written. After the first insert it is
                    ' read from the table's last record, and then it is incremented on the
                    ' assumption that ids are consecutive. If that lookup gives 500, the head is
                    ' 500, its linked row 501 with link 500, and the next head 502.
                    If number = 0 Then
                        Dim numBio As Recordset = BioBd.OpenRecordset("select * from bioligneexamen")
                        numBio.MoveLast(0)
                        Try
                            number = numBio.Fields("id_lign_ex").Value
                            IPr = number 'initiaisation 1ere variable libellé
                        Catch ex As Exception

                        End Try
                        numBio.Close()
                    Else
                        number = number + 1
                    End If
                Next

            Next

        Catch ex As Exception
            BioPs.Close()
            DAODBEngine_definst.Rollback()
            teleservices_librairie.ajouteLogApplication(ex.Message & vbCrLf & ex.StackTrace)
            teleservices_librairie.afficherPopUp(ex.Message & vbCrLf & ex.StackTrace, PopupErreurType.erreur_Valeur, "")
            Exit Sub
        End Try
        BioPs.Close()
        DAODBEngine_definst.CommitTrans()

    End Sub
    ''' <summary>
    ''' Convertit une chaine de caractère (format cda au format de date).
    ''' </summary>
    ''' <param name="dateCDA">Chaine de caractère (string).</param>
    ''' <returns>Une date.</returns>
    Public Function convertDateCDAToDate(ByVal dateCDA As String) As Date
        ' Tries dd/MM/yyyy, then yyyyMMddHHmm, then yyyyMMdd on at most the first 12 characters. A
        ' 14-digit timestamp with seconds is cut to 12 and matches the second pattern, and an
        ' 8-digit value matches only the third. It returns Nothing when no pattern matches.
        Dim retour As Date = Nothing
        Dim str As String = videsinothing(dateCDA)
        If str.Length > 12 Then
            str = str.Substring(0, 12)
        End If
        ' A Nothing or empty string compares equal to Nothing here, so such input returns Nothing
        ' without parsing.
        If dateCDA <> Nothing Then
            If Not Date.TryParseExact(str, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, retour) Then
                If Not Date.TryParseExact(str, "yyyyMMddHHmm", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, retour) Then
                    If Not Date.TryParseExact(str, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, retour) Then
                        retour = Nothing
                    End If
                End If
            End If
        End If
        Return retour
    End Function
    ''' <summary>
    ''' Convertit une chaine de caractère (format cda au format de date en string).
    ''' </summary>
    ''' <param name="dateCDA">Chaine de caractère (string).</param>
    ''' <returns>Une date (au format string).</returns>
    Public Function convertDateCDAToDateStr(ByVal dateCDA As String) As String
        Dim retour As String
        Dim d As Date = convertDateCDAToDate(dateCDA)
        ' On failure the default Date is formatted the same way, so the caller gets a date-shaped
        ' string rather than "".
        If d = Nothing Then
            Dim dateVide As Date = Nothing
            retour = dateVide.ToString("dd/MM/yyyy")
        Else
            retour = d.ToString("dd/MM/yyyy")
        End If
        Return retour
    End Function

    Public Sub sauvegardeBiologie(ByRef BioBd As Database, ByRef ts As List(Of type_biologie), ByVal nb_var_total As Integer, ByVal id_exam As Integer)
        ' Rewrites the exam's rows from the edited list inside a transaction, and unit entries
        ' with an empty value are skipped.
        DAODBEngine_definst.BeginTrans()

        Dim BioPs As Recordset = BioBd.OpenRecordset("SELECT * FROM BioLigneExamen WHERE id_exam = " & id_exam)
        Try  'pour bloquer l'erreur lorsqu'elle se produit.

            While Not BioPs.EOF
                BioPs.Delete()
                BioPs.MoveNext()
            End While
            For nV As Integer = 0 To ts.Count - 1
                Dim teteEcrite As Boolean = False
                For na As Integer = 0 To ts(nV).variable.uniteVariable.Count - 1
                    If ts(nV).variable.uniteVariable(na).valeurVariable.Length > 0 Then
                        BioPs.AddNew()

                        BioPs.Fields("id_lign_ex_type").Value = ts(nV).IdExType
                        ' The label and value are cut to 50 characters.
                        BioPs.Fields("libelle_lign_ex").Value = Left(getLibellePlusLisibleVarBio(ts(nV).variable.libelleVariable), 50)
                        BioPs.Fields("valeur_lign_ex").Value = Left(ts(nV).variable.uniteVariable(na).valeurVariable, 50)
                        BioPs.Fields("unite_lign_ex").Value = ts(nV).variable.uniteVariable(na).uniteVariable
                        BioPs.Fields("min_lign_ex").Value = ts(nV).variable.uniteVariable(na).lowRef
                        BioPs.Fields("max_lign_ex").Value = ts(nV).variable.uniteVariable(na).highRef
                        ' The link holds the entry's position, not a row id. With values at
                        ' positions 0, 1 and 2, the rows get no link, 1 and 2. If position 0 is
                        ' empty, position 1 becomes the head. The loader only tests the link for
                        ' zero.
                        If na > 0 AndAlso teteEcrite Then
                            BioPs.Fields("id_lign_ex_liee").Value = na
                        End If
                        BioPs.Fields("code_loinc").Value = Left(ts(nV).variable.codeVariable, 8)
                        BioPs.Fields("id_exam").Value = id_exam
                        BioPs.Update()
                        teteEcrite = True
                    End If
                Next

            Next

        Catch ex As Exception
            BioPs.Close()
            DAODBEngine_definst.Rollback()
            teleservices_librairie.ajouteLogApplication(ex.Message & vbCrLf & ex.StackTrace)
            teleservices_librairie.afficherPopUp(ex.Message & vbCrLf & ex.StackTrace, PopupErreurType.erreur_Valeur, "")
            Exit Sub
        End Try
        BioPs.Close()
        DAODBEngine_definst.CommitTrans()

    End Sub
    ''' <summary>
    ''' For a real variable, an item chosen through iIndex gives a colour digit (its first
    ''' character) and a value (the rest). With Item "1120", couleur becomes "1" and the value
    ''' "120", shown in color8(1).
    ''' </summary>
    Public Sub init_saisie(ByRef saisie As TextBox, ByRef ts As type_biologie)

        If ts.IdExType > 0 Then
            If ts.iIndex > 0 Then
                Dim Chaine As String = ts.Item(ts.iIndex)
                ' Once couleur is the grey code, choosing an item no longer changes it.
                If New String(ts.couleur) <> color_gris Then
                    ts.couleur = Left(Chaine, 1)
                End If
                ts.variable.uniteVariable(ts.indexParcoursLie).valeurVariable = Mid(Chaine, 2)
            End If

            saisie.Text = ts.variable.uniteVariable(ts.indexParcoursLie).valeurVariable
            ' An empty couleur reads as Val("") = 0, so the text uses color8(0).
            saisie.ForeColor = System.Drawing.ColorTranslator.FromOle(color8(CInt(Val(New String(ts.couleur)))))
        End If

    End Sub
    ''' <summary>
    ''' Mise à jour du masque champ.
    ''' </summary>
    Public Sub maj_masque_champ_interne(ByRef libelle As Object, ByRef saisie As TextBox, ByRef unite As Object, ByRef ts As type_biologie)
        ' An empty slot (IdExType 0) shows a dash and a disabled, cleared silver box.
        If ts.IdExType = 0 Then
            libelle.Text = "-    "
            libelle.ForeColor = Color.Black
            saisie.BackColor = Color.Silver
            saisie.Visible = True
            saisie.Enabled = False
            saisie.Text = ""
            unite.Text = ""
        Else
            libelle.Text = ts.variable.libelleVariable
            libelle.ForeColor = System.Drawing.ColorTranslator.FromOle(color8(Val(ts.couleurLibelle)))
            ' The form of the selected entry decides the box: form 1 hides it, forms 2 and 4
            ' enable it with black text, and any other form enables it but keeps its current text
            ' colour.
            Select Case ts.variable.uniteVariable(ts.indexParcoursLie).numForme
                Case 1
                    If saisie.Visible Then
                        saisie.Visible = False
                    End If
                Case 2, 4
                    If Not saisie.Visible Then
                        saisie.Visible = True
                    End If
                    saisie.BackColor = Color.White
                    saisie.Enabled = True
                    saisie.ForeColor = Color.Black
                    saisie.Text = ts.variable.uniteVariable(ts.indexParcoursLie).valeurVariable
                Case Else
                    If Not saisie.Visible Then
                        saisie.Visible = True
                    End If
                    saisie.BackColor = Color.White
                    saisie.Enabled = True
                    saisie.Text = ts.variable.uniteVariable(ts.indexParcoursLie).valeurVariable

            End Select

            unite.Text = ts.variable.uniteVariable(ts.indexParcoursLie).uniteVariable
        End If
    End Sub


    ''' <summary>
    ''' Fills the label and form either from the LOINC code or from the bio_var record. It then
    ''' parses param1 into Item for empty slots and non-LOINC variables. It returns False only for
    ''' an unhandled form.
    ''' </summary>
    Public Function maj_var_interne(ByRef ts As type_biologie, ByRef bio_var As Recordset) As Boolean
        Dim Chaine As String
        Dim i As Short
        Dim codeVariableLoinc As String

        If ts.IdExType = 0 Then
            ts.variable.uniteVariable(ts.indexParcoursLie).numForme = 0
            ts.variable.libelleVariable = "- - - - -"
            ts.couleurLibelle = color_noir
        Else
            If videsinothing(ts.variable.codeVariable).Length > 0 Then
                ' Leading zeros are trimmed before the lookup, so "00123" is looked up as "123".
                codeVariableLoinc = ts.variable.codeVariable.TrimStart(New Char() {"0"c})
                ts.variable.uniteVariable(ts.indexParcoursLie).numForme = 0
                ts.variable.libelleVariable = getLibelleLoinc(codeVariableLoinc)
                ts.couleurLibelle = color_noir
            Else
                ' Without a LOINC code, the type number, form, name, label colour and unit all
                ' come from the current bio_var record.
                ts.IdExType = bio_var.Fields("num").Value
                ts.variable.uniteVariable(ts.indexParcoursLie).numForme = bio_var.Fields("num_forme").Value
                ts.variable.libelleVariable = bio_var.Fields("nom").Value
                ts.couleurLibelle = Reduc(bio_var.Fields("couleur").Value, 0)
                ts.variable.uniteVariable(ts.indexParcoursLie).uniteVariable = Reduc(bio_var.Fields("unite").Value, 0)
            End If
        End If
        ' LOINC-coded variables skip the parsing. Empty slots still read param1, so bio_var must
        ' be positioned on a record even then.
        If (ts.IdExType = 0) Or (videsinothing(ts.variable.codeVariable).Length = 0) Then
            Select Case ts.variable.uniteVariable(ts.indexParcoursLie).numForme
                Case 0, 1, 5
                    ts.variable.uniteVariable(ts.indexParcoursLie).uniteVariable = "groupe"
                    ts.Item(1) = Reduc(bio_var.Fields("param1").Value, 0)
                    ts.nbitem = 0

                Case 2, 3

                    Chaine = Reduc(bio_var.Fields("param1").Value, 0)
                    ts.nbitem = 2
                    ' Each bound keeps its text after the first character: the first character of
                    ' an item is its colour digit, as init_saisie reads it.
                    ts.Item(1) = StringUtil.Extr(Chaine, 0)
                    ts.Item(2) = StringUtil.Extr(Chaine, 0)
                    ts.variable.uniteVariable(ts.indexParcoursLie).lowRef = Mid(ts.Item(1), 2)
                    ts.variable.uniteVariable(ts.indexParcoursLie).highRef = Mid(ts.Item(2), 2)

                Case 4
                    Chaine = Reduc(bio_var.Fields("param1").Value, 0)
                    ' The count read from param1 sets how many items follow. It must not exceed
                    ' nb_item_max_biologie, because Item has no slots past index 10.
                    ts.nbitem = StringUtil.ExtrNum(Chaine, 0)
                    For i = 1 To ts.nbitem
                        ts.Item(i) = StringUtil.Extr(Chaine)
                    Next i

                Case Else
                    Return False
            End Select
        End If

        Return True
    End Function
End Module
