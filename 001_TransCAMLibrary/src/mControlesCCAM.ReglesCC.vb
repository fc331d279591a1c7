Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM

    'Function RC18
    'Règle n° 18
    ' Lien entre le modificateur M et la date de l'acte
    'le modificateur doit exister à la date de de l'acte
    Public Function RC18(ByRef DateReference As Object, ByRef modificateur As String) As Boolean
        'controle la date de fin de validité du modificateur
        Dim retour As New VB6.FixedLengthString(10000)

        Dim i As Integer


        Dim res As Integer
        'Travail avec la classe GroupeSV
        i = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(i, -1, "")

        ' gsvmotcle is shared by every rule here. Each rule clears it, fills it as the input
        ' group, then overwrites it with the result buffer, so two rules must never run
        ' interleaved. The calls must keep this order: start the input zone, complete it with the
        ' group, query the table at the date, then fetch the result groups by index.
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3121
        gsvmotcle.AjouterChamp(modificateur)

        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")


        ' VB6.Format reads "mm" after a year as the month, as VB6 did, so "yyyymmdd" gives the
        ' year, month and day here.
        i = FISISV_SRT_ConsulterDonnee("TB10-2", VB6.Format(DateReference, "yyyymmdd"))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")
        i = FISISV_RecupStruct(0, retour.Value, 10000)
        gsvmotcle.Buffer = retour.Value



        If gsvmotcle.TypeDeGroupe = 3116 Then
            ' res is never assigned, so it stays 0 and the first field is read. If the group is
            ' not 3116, RC18 returns its default, False.
            If gsvmotcle.Champ(res) = "O" Then
                RC18 = True
            Else
                RC18 = False
            End If
        End If

    End Function


    'Fonction CC3
    ' Modificateur obligatoire après l'acte demandé
    ' si l'acte n'est pas acté
    Public Function CC3(ByRef DateReference As Date, ByRef acte As String) As Boolean
        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)

        Dim a As Integer
        Dim intIdent As Short
        Dim initialiser As Integer
        Dim i As Integer


        Dim res1 As Integer
        'travail avec la classe GroupeSV
        initialiser = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(initialiser, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")


        a = FISISV_SRT_ConsulterDonnee("CCAM-9", VB6.Format(DateReference, "yyyymmdd"))

        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(a, -1, "")

        i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)

        gsvmotcle.Buffer = resultbuffer.Value
        If gsvmotcle.TypeDeGroupe = 3118 Then
            ' False only when the first field is "2" and wmaxLignCCAM is 1. Any other value or
            ' group type passes the rule.
            If (gsvmotcle.Champ(0) = "2") And (wmaxLignCCAM = 1) Then
                CC3 = False
            Else
                CC3 = True
            End If
        Else
            CC3 = True
        End If
    End Function


    'Fonction CC5
    'Pas de dent multiple pour l'acte demande si pas acté
    ' si oui, la dent est manquante

    Public Function CC5(ByRef DateReference As Object, ByRef acte As String, ByRef activite As String, ByRef phasetraitement As String, ByRef nombredentmini As Integer) As Boolean
        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)
        Dim i As Integer

        Dim idx As Integer
        Dim sStr As String

        Dim initialiser As Integer
        Dim a As Integer
        Dim s As Integer
        Dim z As Integer
        Dim u As Integer

        Const Val_NBROCCMAX As Short = 100 ' Nombre d'occurrences testées

        Dim res1 As Integer
        CC5 = False
        'travail avec la classe GroupeSV
        initialiser = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(initialiser, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3102
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)
        gsvmotcle.AjouterChamp(phasetraitement)
        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")

        a = FISISV_SRT_ConsulterDonnee("CCAM-43a", VB6.Format(DateReference, "yyyymmdd"))

        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(a, 0, "")

        ' When the lookup fails, the act has no multi-tooth rule, so the count is 0 and the rule
        ' passes.
        If a = 0 Then
            i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)
            gsvmotcle.Buffer = resultbuffer.Value
            If gsvmotcle.TypeDeGroupe = 3116 Then
                If gsvmotcle.Champ(res1) = "O" Then
                    i = FISISV_RecupStruct(1, resultbuffer.Value, 10000)
                    gsvmotcle.Buffer = resultbuffer.Value
                    ' If the second group is not 3111, CC5 stays False and nombredentmini keeps
                    ' the value the caller passed in.
                    If gsvmotcle.TypeDeGroupe = 3111 Then
                        ' The field text is converted to Integer implicitly, so it must be
                        ' numeric.
                        nombredentmini = gsvmotcle.Champ(res1)
                        CC5 = True
                    End If
                Else
                    nombredentmini = 0
                    CC5 = False
                End If
            Else
                nombredentmini = 0
                CC5 = False
            End If

        Else
            nombredentmini = 0
            CC5 = True
        End If
    End Function

    'Fonction CC6
    ' Lien entre le code Ngap (prestation NGAP) et la spécialité du chirurgien dentiste

    Public Function CC6(ByRef DateReference As Date, ByRef specialite As String, ByRef prestationngap As String) As Boolean
        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)

        Dim a As Integer
        Dim intIdent As Short
        Dim initialiser As Integer
        Dim i As Integer


        Dim res1 As Integer

        'travail avec la classe GroupeSV
        initialiser = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(initialiser, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3200
        gsvmotcle.AjouterChamp(specialite)
        gsvmotcle.AjouterChamp(prestationngap)
        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")


        a = FISISV_SRT_ControlerDonnees("C-Ccam", VB6.Format(DateReference, "yyyymmdd"))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(a, -1, "")
        ' The rule passes only when the control returns 0. Any other code fails it.
        If a = 0 Then
            CC6 = True
        Else
            CC6 = False
        End If
    End Function

    'Fonction CC7
    ' Lien entre le modificateur M et la date de l'acte
    'le modificateur doit être autorisé à la date de de l'acte
    Public Function CC7(ByRef DateReference As Object, ByRef acte As String, ByRef activite As String, ByRef regroupement As String, ByRef datemodification As Object) As Boolean
        'controle la date de fin de validité du modificateur
        Dim retour As New VB6.FixedLengthString(10000)

        Dim EnvoyerBlanc As Integer
        Dim i As Integer
        Dim result As Integer
        Dim resultat As String
        Dim tableau() As String
        Dim flag As Boolean
        Dim lignei As Short

        i = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(i, -1, "")
        'Travail avec la classe GroupeSV
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3101
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)

        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")


        ' Strings.Format on a Date follows .NET patterns, where "mm" means minutes, so the month
        ' must be written "MM".
        If TypeOf DateReference Is Date Then
            i = FISISV_SRT_ConsulterDonnee("CCAM-42", Format(DateReference, "yyyyMMdd"))
        Else
            i = FISISV_SRT_ConsulterDonnee("CCAM-42", VB6.Format(DateReference, "yyyyMMdd"))
        End If
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, 0, "")

        If i = 0 Then
            i = FISISV_RecupStruct(0, retour.Value, 10000)
            gsvmotcle.Buffer = retour.Value

            If gsvmotcle.TypeDeGroupe = 3118 Then
                ' regroupement is set even when the second group is not 3130 and CC7 then returns
                ' False.
                regroupement = Trim(gsvmotcle.Champ(0))


                i = FISISV_RecupStruct(1, retour.Value, 10000)
                gsvmotcle.Buffer = retour.Value


                If gsvmotcle.TypeDeGroupe = 3130 Then
                    ' The field is read as yyyymmdd. Characters 7-8 give the day, 5-6 the month
                    ' and 1-4 the year, which makes dd/mm/yyyy text.
                    datemodification = Mid(gsvmotcle.Champ(0), 7, 2) & "/" & Mid(gsvmotcle.Champ(0), 5, 2) & "/" & Mid(gsvmotcle.Champ(0), 1, 4)
                    CC7 = True
                    Exit Function
                End If

            End If

        End If
        CC7 = False

    End Function


    ' Fonction CC8
    ' Règle n° 8
    ' date de début de validité de l'acte spécifié < date de dépôt du feuillet
    Public Function CC8(ByRef DateReference As Date, ByRef acte As String) As Boolean
        Const NBROCCMAX As Short = 20 ' Nombre d'occurrences testées
        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)

        Dim idx As Integer
        Dim sStr As String

        Dim Initialisation As Integer
        Dim result As Integer
        Dim i As Integer
        Dim EnvoyerBlanc As Integer
        Dim intIdent As Short

        Dim res1 As Integer
        'Travail avec la classe GroupeSV
        Initialisation = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(Initialisation, -1, "")

        gsvmotcle.SupprimerChamps()

        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)

        result = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(result, -1, "")

        result = FISISV_SRT_ConsulterDonnee("CCAM-18", VB6.Format(DateReference, "yyyymmdd"))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(result, 0, "")


        If result <> 0 Then 'acte absent à cette date de réf
            CC8 = False
        Else

            i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)

            gsvmotcle.Buffer = resultbuffer.Value

            ' An empty start date skips this test. The act is refused only when DateReference is
            ' earlier than its start date.
            If gsvmotcle.TypeDeGroupe = 3113 AndAlso Len(gsvmotcle.Champ(res1)) > 0 AndAlso ((gsvmotcle.Champ(res1) = "") Or (DateReference < CDate(cvdatejjmmaaaa(gsvmotcle.Champ(res1))))) Then 'Type de groupe valeur
                CC8 = False
            Else
                ' The end-of-validity lookup uses today's date, not DateReference. Only the
                ' comparison below uses DateReference.
                result = FISISV_SRT_ConsulterDonnee("CCAM-19", VB6.Format(Now, "yyyymmdd"))
                ' Pour Contrôler Les Valeurs Retournées
                Call TrapSSVError(result, -1, "")


                i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)

                gsvmotcle.Buffer = resultbuffer.Value

                ' An empty end date means no end. The act is refused only when DateReference is
                ' later than that end date.
                If gsvmotcle.TypeDeGroupe = 3113 AndAlso Len(gsvmotcle.Champ(res1)) <> 0 AndAlso DateReference > CDate(cvdatejjmmaaaa(gsvmotcle.Champ(res1))) Then 'Type de groupe valeur
                    CC8 = False
                Else
                    CC8 = True
                End If
            End If
        End If
    End Function


    ' Fonction CC9 CCAM
    ' Modificateur non autorisé avec le Code
    Public Function CC9(ByRef DateReference As Object, ByRef modif As String) As Boolean
        ' déf des variables locales
        Dim resultbuffer As VB6.FixedLengthString
        Dim res As String

        Dim idx As Integer
        Dim sStr As String

        Dim i As Integer
        Dim result As Integer
        resultbuffer = New VB6.FixedLengthString(1000)
        Dim indice As Integer
        'travail avec la classe GroupeSV

        i = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(i, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3103
        ' The input group holds the two tariff contexts derived from DateReference, not an act
        ' code.
        gsvmotcle.AjouterChamp((contextetarifairePS(DateReference)))
        gsvmotcle.AjouterChamp((contextetarifaireBS(DateReference)))

        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")

        'consulter la table TB11-3
        ' champ 1 : modificateur interdit
        i = FISISV_SRT_ConsulterDonnee("TB11-3", VB6.Format(DateReference, "yyyymmdd"))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")

        indice = 0
        ' Group indexes are read in turn until RecupStruct returns 0 or less. A match on the first
        ' field returns True, so True means the modifier is forbidden.
        Do
            ' The buffer is cleared to null characters on each pass so that a shorter group does
            ' not keep text from the previous one.
            resultbuffer.Value = New String(vbNullChar, 1000)
            i = FISISV_RecupStruct(indice, resultbuffer.Value, 1000)
            If i > 0 Then
                indice = indice + 1
                gsvmotcle.Buffer = resultbuffer.Value
                If gsvmotcle.Champ(0) = modif Then
                    CC9 = True
                    Exit Function
                End If
            End If
        Loop While i > 0
        CC9 = False
    End Function

    'Fonction CC11 CCAM
    ' Nombre de paire d numérique obligatoire, si < 1 erreur

    Public Function CC11(ByRef DateReference As Object, ByRef acte As String) As Short

        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)

        Dim a As Integer
        Dim intIdent As Short
        Dim initialiser As Integer
        Dim i As Integer


        Dim res1 As Integer
        'travail avec la classe GroupeSV
        initialiser = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(initialiser, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")

        If TypeOf DateReference Is String Then
            a = FISISV_SRT_ConsulterDonnee("CCAM-22", VB6.Format(DateReference, "yyyymmdd"))
        Else
            a = FISISV_SRT_ConsulterDonnee("CCAM-22", VB6.Format(DateReference, "yyyymmdd"))
        End If

        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(a, 0, "")

        If a = 0 Then
            i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)

            gsvmotcle.Buffer = resultbuffer.Value

            If gsvmotcle.TypeDeGroupe = 3118 Then
                ' Val reads leading digits, so "2 " gives 2 and non-numeric text gives 0. A result
                ' of -1 means the act or the group was not found.
                CC11 = Val(gsvmotcle.Champ(res1))
            Else
                CC11 = -1
            End If
        Else
            CC11 = -1
        End If

    End Function

    'Fonction ModificateurAMO2AMC
    ' Code  Changement intervenu dans les codes
    ' Passage code AMO en code AMC
    Public Function ModificateurAMO2AMC(ByRef DateReference As Object, ByRef modAMO As String) As String

        'Modificateur AMC correspondant au modificateur AMO
        'Pour le controle des regles

        Dim GSV As New GroupeSV
        Dim i As Integer
        Dim EnvoyerBlanc As Integer
        Dim intIdent As Short
        Dim resultbuffer As String

        i = FISISV_SRT_CommencerZoneEntree()

        ' A local GroupeSV is used, so the shared gsvmotcle is left untouched by this conversion.
        GSV.SupprimerChamps()
        GSV.TypeDeGroupe = 3121
        GSV.AjouterChamp(modAMO)
        i = FISISV_SRT_CompleterZoneEntree(GSV.Buffer, CInt(GSV.Taillebuffer))

        i = FISISV_SRT_ConsulterDonnee("TB15-1", VB6.Format((DateReference), "yyyymmdd"))
        Call TrapSSVError(i, -1, "")

        If i = 0 Then
            resultbuffer = New String(" "c, 10000)
            i = FISISV_RecupStruct(0, resultbuffer, 10000)
            GSV.Buffer = resultbuffer
            ModificateurAMO2AMC = GSV.Champ(0)
        Else
            ' An empty string tells the caller that no AMC modifier matches at that date.
            ModificateurAMO2AMC = ""
        End If

    End Function


    'CC13 : Passage des modificateurs AMO 2 sur AMC pr le cotation [si le résultat rend une erreur. ignorer le modificateur]
    Public Function CC13(ByRef DateReference As String, ByRef tableaudemodificateurs As Strfse.tableaumodificateursCCAM, ByRef nombreAMC As Integer) As Boolean

        Dim GSV As GroupeSV
        Dim intIdent As Short
        Dim EnvoyerBlanc As Integer
        Dim resultbuffer As New VB6.FixedLengthString(10000)
        Dim i As Integer

        Dim z As Short
        ' These AMC entries are cleared first, so an entry whose AMO modifier is blank is left
        ' empty.
        tableaudemodificateurs.modAMC(0) = ""
        tableaudemodificateurs.modAMC(1) = ""
        tableaudemodificateurs.modAMC(2) = ""
        tableaudemodificateurs.modAMC(3) = ""
        tableaudemodificateurs.modAMC(4) = ""


        CC13 = True 'par défaut
        ' nombreAMC must fit in a Short or CShort throws. When it is 0 the loop does not run and
        ' CC13 returns True.
        For z = 1 To CShort(nombreAMC) 'parcours de toutes les occurrences de modificteurs AMC de la liste pour tester le cas modif precedent ou interdit

            If (tableaudemodificateurs.modAMO(z) <> " ") And (tableaudemodificateurs.modAMO(z) <> "") Then

                i = FISISV_SRT_CommencerZoneEntree()
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3121
                gsvmotcle.AjouterChamp(tableaudemodificateurs.modAMO(z))
                i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
                i = FISISV_SRT_ConsulterDonnee("TB15-1", VB6.Format(DateReference, "yyyymmdd"))
                Call TrapSSVError(i, -1, "")

                If (i = 0) Then
                    i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)
                    gsvmotcle.Buffer = resultbuffer.Value
                    tableaudemodificateurs.modAMC(z) = gsvmotcle.Champ(0)
                Else
                    ' The first failed lookup ends the loop, so the modifiers after it are left
                    ' untranslated.
                    CC13 = False
                    Exit For
                End If

            End If

        Next
    End Function


    'Fonction CC14  CCAM
    ' Traitement de la signe clinique

    Public Function CC14(ByRef DateReference As Date, ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef SC As String) As Boolean
        ' déf des variables locales
        Dim resultbuffer As New VB6.FixedLengthString(10000)

        Dim a As Integer
        Dim intIdent As Short
        Dim initialiser As Integer
        Dim i As Integer

        'travail avec la classe GroupeSV
        initialiser = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(initialiser, -1, "")

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3102
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)
        gsvmotcle.AjouterChamp(phase)
        i = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(i, -1, "")

        a = FISISV_SRT_ConsulterDonnee("CCAM-39", VB6.Format(DateReference, "yyyymmdd"))
        ' Pour Contrôler Les Valeurs Retournées
        Call TrapSSVError(a, 0, "")

        If a = 0 Then
            i = FISISV_RecupStruct(0, resultbuffer.Value, 10000)

            gsvmotcle.Buffer = resultbuffer.Value
            If gsvmotcle.TypeDeGroupe = 3117 Then
                ' A 0 in the first field means no clinical sign is required. Any other value
                ' requires SC = "C". Non-numeric text reads as 0 through Val.
                If Val(gsvmotcle.Champ(0)) = 0 Then
                    CC14 = True
                Else
                    If SC = "C" Then
                        CC14 = True
                    Else
                        CC14 = False
                    End If
                End If
            Else
                CC14 = True
            End If
        Else
            ' An act not found at this date passes the rule.
            CC14 = True
        End If
    End Function

End Module
