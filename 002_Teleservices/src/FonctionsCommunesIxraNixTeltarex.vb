' Shared helpers: variable-type codes, reading the formatel option from an ini file, adding a
' missing table to the patient database, and computing Easter. Text comparison makes the module's
' string tests case-insensitive.
Option Compare Text

Imports DAO

Public Module FonctionsCommunesIxraNixTeltarex

    ''' <summary>
    ''' Short codes 0 to 5, one per variable kind.
    ''' </summary>
    Public Const type_var_libre As Short = 0
    Public Const type_var_liste As Short = 1
    Public Const type_var_num As Short = 2
    Public Const type_var_date As Short = 3
    Public Const type_var_choix As Short = 4
    Public Const type_var_texte As Short = 5

    Public Sub initialiserDossierPatient(ByVal NomCompletAppIni As String)

        ' dans le fichier app.ini on cherche [option] 
        '                                                         formatel=yes


        Dim Retour, chaine As String

        Retour = Space(255)
        ' Reads at most 250 characters into the 255-space buffer, defaulting to "yes" when the
        ' section or key is missing.
        gereBaseSqlFISIModule.GetPrivateProfileString("option", "formatel", "yes", Retour, 250, NomCompletAppIni)

        chaine = Trim(Retour)
        ' Drops the last character of the trimmed text before comparing. If trimming leaves
        ' nothing, Left receives -1 and throws.
        chaine = Left(chaine, Len(chaine) - 1)

        ' Option Compare Text makes this test ignore case, so "YES" also sets vformatel.
        If chaine = "yes" Then
            StringUtil.vformatel = True
        Else
            StringUtil.vformatel = False
        End If


    End Sub

    Public Sub checkChampsCommunsTeltarexIxraNix(ByRef dbPat As DAO.Database)
        Try
            ' The table is created only when absent, so repeated calls leave an existing table
            ' untouched.
            If Not BaseUtil.checkExistTable(dbPat, "BioPreferencesVariables", g_SQL) Then
                Dim TableDef As DAO.TableDef = dbPat.CreateTableDef("BioPreferencesVariables")


                With TableDef
                    .Fields.Append(.CreateField("loinc_code", DAO.DataTypeEnum.dbText, 8))
                    .Fields.Append(.CreateField("unite_lign_ex", DAO.DataTypeEnum.dbText, 50))
                End With
                ' Appended only after its fields exist; any error here is passed on to the
                ' caller.
                dbPat.TableDefs.Append(TableDef)
            End If
        Catch ex As Exception
            ' Rethrows the original exception with its stack unchanged.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Only the year of curDate is used, through the Gregorian Easter computation. For 2024, Paques
    ''' is 4 and the weekday offset is 5, giving 123, so month 3 and day 30+1, which is 31 March.
    ''' </summary>
    Public Function DateDePaques(ByVal curDate As Date) As Date

        Dim annee As Integer = curDate.Year
        Dim Chiffre_Or As Integer
        Dim Epacte As Integer
        Dim Siecle As Integer
        Dim NbBissextiles As Integer
        Dim Bissextile As Integer
        Dim QuotientEpacte As Integer
        Dim ResteEpacte As Integer
        Dim CorrectionLune As Integer
        Dim CorrectionLunaire As Integer
        Dim Paques As Integer
        Dim Jours_entre_Lund_Pqu_et_21Mars As Integer
        Dim Mois_Pqu As Integer
        Dim Jour_Pqu As Integer
        Dim Retour As DateTime

        Chiffre_Or = annee Mod 19
        Siecle = annee \ 100
        Epacte = annee Mod 100
        NbBissextiles = Siecle \ 4
        Bissextile = Siecle Mod 4
        CorrectionLune = (Siecle + 8) \ 25
        CorrectionLunaire = (Siecle - CorrectionLune + 1) \ 3
        Paques = ((19 * Chiffre_Or) + Siecle - NbBissextiles - CorrectionLunaire + 15) Mod 30
        QuotientEpacte = Epacte \ 4
        ResteEpacte = Epacte Mod 4
        Jours_entre_Lund_Pqu_et_21Mars = (32 + (2 * Bissextile) + (2 * QuotientEpacte) - Paques - ResteEpacte) Mod 7
        CorrectionLune = (Chiffre_Or + (11 * Paques) + (22 * Jours_entre_Lund_Pqu_et_21Mars)) \ 451
        Mois_Pqu = (Paques + Jours_entre_Lund_Pqu_et_21Mars - (7 * CorrectionLune) + 114) \ 31
        Jour_Pqu = ((Paques + Jours_entre_Lund_Pqu_et_21Mars - (7 * CorrectionLune) + 114) Mod 31)

        ' Mod 31 yields a zero-based day, hence the +1; the time is midnight.
        Retour = New DateTime(annee, Mois_Pqu, Jour_Pqu + 1, 0, 0, 0)
        Return Retour
    End Function

End Module
