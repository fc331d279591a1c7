' Checks CCAM act codings against rules held by an external engine reached through the FISISV_SRT
' functions, returning True when a rule passes. Each function opens an input zone and fills the
' module-wide group gsvmotcle with a group type and its fields. It serialises the group into that
' zone, then runs a named check against a reference date. ControlerDonnees checks pass when the
' call returns 0. ConsulterDonnee checks read the reply with FISISV_RecupStruct back into
' gsvmotcle and test its group type and value. Because every function rewrites gsvmotcle, callers
' must not rely on its content surviving any of these calls.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module mControlesCCAM
    ''' <summary>
    ''' Sends birth date and modifier code as one 3210 group and runs rule C-Age-1 for the reference
    ''' date. The function is True only when the engine's return code is 0.
    ''' </summary>
    Public Function RC4(ByVal DateReference As Object, ByVal codemodificateur As String, ByVal Datenaissance As String) As Boolean

        Dim formatdatet As New VB6.FixedLengthString(10000)
        Dim resultat, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String

        ' Each check starts a fresh input zone, so groups added by an earlier check are not part
        ' of this one.
        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        ' gsvmotcle is shared and still holds the previous call's fields, so it is emptied before
        ' the group type and fields are set.
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3210
        gsvmotcle.AjouterChamp(Datenaissance)

        gsvmotcle.AjouterChamp(codemodificateur)

        ' The group is serialised into a local string and passed with its size to fill the input
        ' zone. The string is then assigned back so gsvmotcle stays in step with what the call
        ' received.
        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "C-Age-1"
        Dim y As String
        ' The date is passed as an 8-digit year-month-day string.
        y = VB6.Format(DateReference, "yyyymmdd")
        resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        pointeur = -1
        chaine = ""
        TrapSSVError(resultat, pointeur, chaine)

        If resultat = 0 Then
            RC4 = True
        Else
            RC4 = False
        End If

    End Function 'age du patient incompatible avec l'activité de soin


    ''' <summary>
    ''' Checks the act and activity against the executant's specialty with rule C-Executant, using
    ''' group 3220. It is True when that rule returns 0.
    ''' </summary>
    Public Function RC5(ByVal DateReference As Object, ByVal specialite As String, ByVal acte As String, ByVal activite As String) As Boolean
        Dim formatdatet As New VB6.FixedLengthString(10000)
        Dim resultat, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String

        ' A blank or whitespace-only act fails the check at once, without opening an input zone or
        ' calling the engine.
        If Len(Trim(acte)) = 0 Then
            RC5 = False
            Exit Function
        End If

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = erreur
        chaine = ""
        TrapSSVError(pointeur, -1, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3220
        gsvmotcle.AjouterChamp(specialite)

        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        resultat = erreur
        pointeur = resultat
        chaine = ""
        TrapSSVError(pointeur, -1, chaine)

        ' All three branches run the same rule. Only the TextBox branch formats the control's Text
        ' property instead of the object itself, and that late-bound access on an Object needs
        ' Option Strict Off.
        If TypeOf DateReference Is TextBox Then
            chaine = "C-Executant"
            Dim y As String
            y = VB6.Format(DateReference.text, "yyyymmdd")
            resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        ElseIf TypeOf DateReference Is Date Then
            Dim y As String
            chaine = "C-Executant"
            y = VB6.Format(DateReference, "yyyymmdd")
            resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        Else
            chaine = "C-Executant"
            Dim y As String
            y = VB6.Format(DateReference, "yyyymmdd")
            resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        End If

        pointeur = resultat
        chaine = ""
        ' The error check here is given 0 as its second argument, where the earlier ones used -1.
        TrapSSVError(pointeur, 0, chaine)

        If resultat = 0 Then
            RC5 = True
        Else
            RC5 = False
        End If

    End Function 'Acte non compatible avec la spécialité de l'exécutant

    ''' <summary>
    ''' Looks up act data CCAM-41 for a single act and compares the returned code with the travel
    ''' code. N always fails and A always passes. B fails only for IK and C fails only for ID. Any
    ''' other reply, or a reply group other than 3118, gives False.
    ''' </summary>
    Public Function RC6(ByRef DateReference As Object, ByRef acte As String, ByRef codedeplacement As String) As Boolean

        Dim retoursf, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String
        Dim buffer As New VB6.FixedLengthString(10000)
        Dim i As Integer
        Dim y As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100 'acte

        gsvmotcle.AjouterChamp(acte)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "CCAM-41"
        y = VB6.Format(DateReference, "yyyymmdd")
        erreur = FISISV_SRT_ConsulterDonnee(chaine, y)
        pointeur = -1
        y = ""
        TrapSSVError(erreur, pointeur, y)

        ' The first reply structure is read into a 10000-character buffer and loaded into
        ' gsvmotcle. This replaces the input group, so TypeDeGroupe now describes the reply.
        erreur = FISISV_RecupStruct(0, buffer.Value, 10000)
        gsvmotcle.Buffer = buffer.Value

        If gsvmotcle.TypeDeGroupe = 3118 Then
            ' i is never assigned, so it is still 0 and the value is taken at index 0 of the reply
            ' group.
            y = gsvmotcle(i)
            ' Example: reply B with codedeplacement IK gives False, while B with ID gives True. C
            ' with ID gives False.
            If y = "N" Then
                RC6 = False
            ElseIf y = "A" Then
                RC6 = True
            ElseIf y = "B" Then
                If codedeplacement = "IK" Then
                    RC6 = False
                Else
                    RC6 = True
                End If
            ElseIf y = "C" Then
                If codedeplacement = "ID" Then
                    RC6 = False
                Else
                    RC6 = True
                End If
            End If
        Else
            RC6 = False
        End If

    End Function 'acte incompatible avec deplacement

    ''' <summary>
    ''' Looks up act data CCAM-24 for the act. It passes only when the reply is a 3116 group whose
    ''' value at index 0 is O.
    ''' </summary>
    Public Function RC7(ByRef DateReference As Date, ByRef acte As String) As Boolean

        Dim retoursf, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String
        Dim buffer As New VB6.FixedLengthString(10000)
        Dim i As Integer
        Dim y As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100 'acte

        gsvmotcle.AjouterChamp(acte)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "CCAM-24"
        y = VB6.Format(DateReference, "yyyymmdd")
        erreur = FISISV_SRT_ConsulterDonnee(chaine, y)
        pointeur = -1
        y = ""
        TrapSSVError(erreur, pointeur, y)

        erreur = FISISV_RecupStruct(0, buffer.Value, 10000)
        gsvmotcle.Buffer = buffer.Value

        ' A reply of any other group type counts as a failure rather than an error.
        If gsvmotcle.TypeDeGroupe = 3116 Then
            If gsvmotcle(i) = "O" Then
                RC7 = True
            Else
                RC7 = False
            End If
        Else
            RC7 = False
        End If

    End Function 'supplement non compatible avec l'acte



    ''' <summary>
    ''' Sends insurance nature and act code as group 3230 and runs rule C-Assurance. Only a 0 return
    ''' gives True.
    ''' </summary>
    Public Function RC8(ByRef DateReference As Object, ByRef natureassurance As String, ByRef CodeActe As String) As Boolean

        'acte non couvert par la nature d'assurance
        Dim formatdatet As New VB6.FixedLengthString(10000)
        Dim resultat, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3230
        gsvmotcle.AjouterChamp(natureassurance)

        gsvmotcle.AjouterChamp(CodeActe)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "C-Assurance"
        Dim y As String
        y = VB6.Format(DateReference, "yyyymmdd")
        resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        pointeur = -1
        chaine = ""
        TrapSSVError(resultat, pointeur, chaine)

        If resultat = 0 Then
            RC8 = True
        Else
            RC8 = False
        End If

    End Function

    ''' <summary>
    ''' Looks up table TB08-1 with the caisse code and passes only on a 3116 reply holding O.
    ''' </summary>
    Public Function RC11(ByRef DateReference As Object, ByRef caisse As Short) As Boolean
        'caisse mal codée
        Dim retoursf, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String
        Dim buffer As New VB6.FixedLengthString(10000)
        Dim i As Integer
        Dim y As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3120

        ' Str puts a leading space before a non-negative number, so Trim is needed. For example,
        ' 12 becomes " 12" and then "12".
        gsvmotcle.AjouterChamp(Trim(Str(caisse)))

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        If TypeOf DateReference Is Date Then
            chaine = "TB08-1"
            y = VB6.Format(DateReference, "yyyymmdd")
            erreur = FISISV_SRT_ConsulterDonnee(chaine, y)
        ElseIf TypeOf DateReference Is TextBox Then
            y = "TB08-1"
            chaine = VB6.Format(DateReference.text, "yyyymmdd")
            erreur = FISISV_SRT_ConsulterDonnee(y, chaine)
        Else
            chaine = "TB08-1"
            y = VB6.Format(DateReference, "yyyymmdd")
            erreur = FISISV_SRT_ConsulterDonnee(chaine, y)
        End If
        pointeur = -1
        y = ""
        TrapSSVError(erreur, pointeur, y)

        erreur = FISISV_RecupStruct(0, buffer.Value, 10000)
        gsvmotcle.Buffer = buffer.Value

        If gsvmotcle.TypeDeGroupe = 3116 Then
            If gsvmotcle(i) = "O" Then
                RC11 = True
            Else
                RC11 = False
            End If
        Else
            RC11 = False
        End If

    End Function



    ''' <summary>
    ''' Sends each modifier as its own 3121 group into one input zone, then looks up table TB09-1.
    ''' It passes only when the engine reports no error and the reply is a 3116 group holding O.
    ''' </summary>
    Public Function RC12(ByRef DateReference As Object, ByRef mod1 As String, ByRef mod2 As String) As Boolean

        Dim retoursf, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String
        Dim buffer As New VB6.FixedLengthString(10000)
        Dim i As Integer
        Dim y As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3121

        gsvmotcle.AjouterChamp(mod1)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        ' The second group is added to the same zone because no new zone is opened between the two
        ' groups. mod1 and mod2 therefore reach the lookup together.
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3121

        gsvmotcle.AjouterChamp(mod2)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "TB09-1"
        y = VB6.Format(DateReference, "yyyymmdd")
        erreur = FISISV_SRT_ConsulterDonnee(chaine, y)
        pointeur = 0
        y = ""
        ' Here the error check's return value decides the outcome. A non-zero value gives False
        ' without reading any reply.
        If TrapSSVError(erreur, pointeur, y) <> 0 Then
            RC12 = False
        Else
            erreur = FISISV_RecupStruct(0, buffer.Value, 10000)
            gsvmotcle.Buffer = buffer.Value

            If gsvmotcle.TypeDeGroupe = 3116 Then
                If gsvmotcle(i) = "O" Then
                    RC12 = True
                Else
                    RC12 = False
                End If
            Else
                RC12 = False
            End If
        End If
    End Function


    ''' <summary>
    ''' Sends birth date, act, activity and phase as group 3250 and runs rule C-Age-2. It is True
    ''' only when the rule returns 0.
    ''' </summary>
    Public Function RC13(ByRef DateReference As Date, ByRef Datenaissance As String, ByRef CodeActe As String, ByRef cadeactivite As String, ByRef codephase As String) As Boolean
        'age du patient incompatible avec la phase d’analyse de l’anatomopathologie

        Dim formatdatet As New VB6.FixedLengthString(10000)
        Dim resultat, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String


        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3250
        gsvmotcle.AjouterChamp(Datenaissance)

        gsvmotcle.AjouterChamp(CodeActe)

        gsvmotcle.AjouterChamp(cadeactivite)

        gsvmotcle.AjouterChamp(codephase)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        chaine = "C-Age-2"
        Dim y As String
        y = VB6.Format(DateReference, "yyyymmdd")
        resultat = FISISV_SRT_ControlerDonnees(chaine, y)
        pointeur = 0
        chaine = ""
        TrapSSVError(resultat, pointeur, chaine)

        If resultat = 0 Then
            RC13 = True
        Else
            RC13 = False
        End If

    End Function 'age du patient incompatible avec l'activité de soin

    ''' <summary>
    ''' Checks each tooth number on one prestation line against its act with rule C-Dent. Teeth the
    ''' engine marks N are recorded as forcings with code 22. The function is True whenever the rule
    ''' itself ran, even if some teeth were flagged.
    ''' </summary>
    Public Function RC14(ByRef DateReference As Object, ByRef ligneWork As Integer) As Boolean

        'n° de dent non compatible avec l’acte

        Dim buffer As New VB6.FixedLengthString(10000)
        Dim i As Integer
        Dim gsvinter2 As New GroupeSV

        ' gsvmotcle is replaced with a new instance here, unlike in the other checks, which only
        ' empty it.
        gsvmotcle = New GroupeSV

        ' A line with no tooth detail passes without calling the engine.
        If Trim(facfse.wprestCCAM(ligneWork).wdetaildent) = "" Then
            RC14 = True
            Exit Function
        End If
        Dim retoursf, erreur As Integer
        Dim pointeur As Integer
        Dim chaine As String

        erreur = FISISV_SRT_CommencerZoneEntree()
        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)
        gsvmotcle.SupprimerChamps()
        ' The 3300 group carries 1, the formatted date, and the line's act, activity and phase in
        ' that order.
        gsvmotcle.TypeDeGroupe = 3300 'niveau
        gsvmotcle.AjouterChamp("1")

        gsvmotcle.AjouterChamp(VB6.Format(DateReference, "yyyymmdd0000"))

        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wactiviteCCAM)
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wphasetraitementCCAM)

        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine

        pointeur = -1
        chaine = ""
        TrapSSVError(erreur, pointeur, chaine)

        gsvmotcle.SupprimerChamps()
        ' The 2200 group gets a leading 1 and then exactly 16 tooth fields. Empty slots still take
        ' a position, so result index i lines up with tooth slot i.
        gsvmotcle.TypeDeGroupe = 2200 'dent
        gsvmotcle.AjouterChamp("1")

        'boucle sur les champs CV
        Dim y As String
        For i = 1 To 16
            ' Tooth slot i is read from the first 2 characters of each 3-character block. Slot 1
            ' uses characters 1-2, slot 2 uses characters 4-5, and slot 16 uses characters 46-47.
            ' Val then format "00" turns "7 " into "07" and a blank slot into "00", which is added
            ' as an empty field.
            y = VB6.Format(Val(Mid(facfse.wprestCCAM(ligneWork).wdetaildent, ((i - 1) * 3) + 1, 2)), "00") 'recup champ CASSIS
            If y <> "00" Then gsvmotcle.AjouterChamp(y) Else gsvmotcle.AjouterChamp("")
        Next i

        'mise en buffer du groupe de dents
        chaine = gsvmotcle.Buffer
        erreur = FISISV_SRT_CompleterZoneEntree(chaine, gsvmotcle.Taillebuffer)
        gsvmotcle.Buffer = chaine
        chaine = "C-Dent"
        ' The rule is applied to the whole zone, covering the 3300 and 2200 groups, rather than
        ' checked against a date.
        retoursf = FISISV_SRT_AppliquerRegle(chaine)
        pointeur = 0
        chaine = ""
        TrapSSVError(retoursf, pointeur, chaine)

        If retoursf = 0 Then
            'mise en buffer du resultat CV pour les dents
            erreur = FISISV_RecupStruct(0, buffer.Value, 10000)
            gsvinter2.Buffer = buffer.Value

            ' The reply is held in gsvinter2 so gsvmotcle keeps the tooth numbers for the message
            ' text. Champ(i) of each is compared slot by slot.
            For i = 1 To 16
                If gsvinter2.Champ(i) = "N" Then
                    AjouterForcage("", ligneWork, 22, "Le numéro de dent " & gsvmotcle.Champ(i) & " n'est pas compatible avec l'acte " & facfse.wprestCCAM(ligneWork).wacteCCAM)
                End If
            Next i
            RC14 = True
        Else
            RC14 = False
        End If

    End Function

    ''' <summary>
    ''' Builds one input zone holding a 3310 header for every CCAM line from 1 to wmaxLignCCAM. Each
    ''' header is followed by a 3530 group for each of its 42 controls flagged Force. The zone is
    ''' then checked with rule C-Compatibilite. Replies at level 3 or 4 become forcings 36 or 37 on
    ''' the reported line and make the result False.
    ''' </summary>
    Public Function RC15RC17(ByRef DateReference As Date, ByRef DatePrestas As Date) As Boolean

        Dim buffer As New VB6.FixedLengthString(10000)
        Dim gsvinter2 As New GroupeSV
        Dim resultat, erreur As Integer
        Dim i, a, j As Integer
        Dim y As String

        ' Only one zone is opened, so all lines and their forced controls are checked together in
        ' a single rule call.
        erreur = FISISV_SRT_CommencerZoneEntree()

        'Boucle sur les lignes de prestations de l'acte
        For i = 1 To wmaxLignCCAM
            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3310 'entete d’une prestation
            gsvmotcle.AjouterChamp(VB6.Format(i, "###0"))

            gsvmotcle.AjouterChamp(VB6.Format(DatePrestas, "yyyymmdd0000"))

            gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).wacteCCAM)
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).wactiviteCCAM)
            'si on est en mode salarié l'executant sera vide en master on prend l'executant dans la fenetre TB06
            If Trim(saisiefse(indc).executantligne.numident) = "" Then
                ' Fields 8 and 9 of the current situcps entry stand in for the executant
                ' identifier and key when the line's own identifier is blank.
                gsvmotcle.AjouterChamp(situcps(situec).Fields(8))
                gsvmotcle.AjouterChamp(situcps(situec).Fields(9))
            Else
                gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.numident))
                gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.cleident))
            End If
            '/ mise en buffer du groupe
            y = gsvmotcle.Buffer
            erreur = FISISV_SRT_CompleterZoneEntree(y, gsvmotcle.Taillebuffer)
            gsvmotcle.Buffer = y

            'Boucle sur les controles de l'acte
            For j = 1 To 42
                ' Only controls marked Force are sent, each tagged with its line number and rule
                ' so the engine can match it to the header above.
                If facfse.wprestCCAM(i).tControles_Renamed(j).Force Then
                    gsvmotcle.SupprimerChamps()
                    gsvmotcle.TypeDeGroupe = 3530

                    gsvmotcle.AjouterChamp(VB6.Format(i, "###0"))
                    gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).tControles_Renamed(j).Regle)

                    'Mise en buffer de la tentative de controle
                    y = gsvmotcle.Buffer
                    erreur = FISISV_SRT_CompleterZoneEntree(y, gsvmotcle.Taillebuffer)
                    gsvmotcle.Buffer = y
                End If
            Next j
        Next i

        'Lancement dans SESAM-VITALE (validation de la FSE)
        y = "C-Compatibilite"
        erreur = FISISV_SRT_AppliquerRegle(y)
        ' The rule's return code decides the result. When it is non-zero, no reply is read and the
        ' function returns False.
        TrapSSVError(erreur, 0, "")

        If erreur = 0 Then
            RC15RC17 = True
            ' Reads reply structures in order from index 0. The loop stops when RecupStruct
            ' returns 3531 or -4, or after 101 reads.
            For j = 0 To 100
                erreur = FISISV_RecupStruct(j, buffer.Value, 10000)
                If erreur = 3531 Then Exit For 'Sortie de la boucle
                If erreur <> -4 Then 'Recup des controles avec erreurs
                    gsvmotcle.Buffer = buffer.Value
                    'CASSIS recup champs
                    y = gsvmotcle.Champ(2)
                    If y <> "1" AndAlso y <> "2" Then
                        If y = "3" Then
                            AjouterForcage("", CInt(Val(gsvmotcle.Champ(0))), 36, gsvmotcle.Champ(3))
                            RC15RC17 = False
                        ElseIf y = "4" Then
                            AjouterForcage("", CInt(Val(gsvmotcle.Champ(0))), 37, gsvmotcle.Champ(3))
                            RC15RC17 = False
                        End If
                    End If
                Else
                    Exit For 'Ca  SSV a dollé
                End If
            Next j

        Else
            RC15RC17 = False
        End If
    End Function

End Module
