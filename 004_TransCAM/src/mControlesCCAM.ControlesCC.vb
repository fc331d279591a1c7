' Runs CCAM nomenclature checks through the FISISV_ service functions, each answering one question
' about an act, activity, phase, modifier or specialty at a reference date. Most follow one
' sequence: start an input zone, load a typed group of fields into the shared gsvmotcle, pass its
' buffer to FISISV_SRT_CompleterZoneEntree, query a data code with the date as yyyymmdd, then read
' result structs by index with FISISV_RecupStruct and decode them back through gsvmotcle.Buffer,
' checking TypeDeGroupe before reading a field. Every check except ModificateurAMO2AMC overwrites
' gsvmotcle, so its contents after a call belong to that call alone. Option Compare Text makes
' every string comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module mControlesCCAM

    ''' <summary>
    ''' Returns False only when struct 0 of the CCAM-9 answer is a 3118 group whose first field is
    ''' "2" while wmaxLignCCAM is 1. Every other answer returns True, including another group type.
    ''' The RecupStruct return code is not tested, so the decision rests on what the buffer decodes
    ''' to.
    ''' </summary>
    Public Function CC3(ByRef DateReference As Date, ByRef acte As String) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)


        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        ' Acte obsolète ? Donnée CCAM9 : Date de fin de validité
        TrapSSVError(retour)

        retour = FISISV_SRT_ConsulterDonnee("CCAM-9", VB6.Format(DateReference, "yyyymmdd"))
        TrapSSVError(retour)


        retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
        gsvmotcle.Buffer = ltreponse.Value
        If gsvmotcle.TypeDeGroupe = 3118 Then
            'L'acte existe
            If gsvmotcle(0) = "2" And wmaxLignCCAM = 1 Then
                'il y a une seule ligne pour cet acte avec date de fin de validité 
                'la ligne n'est plus valide pour la date de reference
                'false = erreur   
                CC3 = False
                Exit Function

            Else
                CC3 = True

            End If
        Else
            CC3 = True
        End If
    End Function

    ''' <summary>
    ''' A nonzero CCAM-43a code gives 0 and True. A 3116 group flagged "O" and followed by a 3111
    ''' group copies that group's first field and gives True. A 3116 group flagged "O" with no 3111
    ''' group leaves nombredentmini unchanged and returns the default False. Any other flag or group
    ''' type gives 0 and False. DateReference is an Object read through late-bound .text, which
    ''' Option Strict Off allows.
    ''' </summary>
    Public Function CC5(ByRef DateReference As Object, ByRef acte As String, ByRef activite As String, ByRef phasetraitement As String, ByRef nombredentmini As Integer) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)
        ' idataccam is never assigned, so gsvmotcle(idataccam) reads field 0.
        Dim idataccam As Integer


        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3102
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)
        gsvmotcle.AjouterChamp(phasetraitement)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        'controle DATAACCAM43a : nombre minimum de dents à traiter pour un acte CCAM existe dans la nomenclature
        TrapSSVError(retour)


        retour = FISISV_SRT_ConsulterDonnee("CCAM-43a", VB6.Format(DateReference.text, "yyyymmdd"))
        ' retour is tested right after this call, so a nonzero lookup code leads to the
        ' zero-minimum True branch.
        TrapSSVError(retour, 0)


        If retour = 0 Then
            retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
            gsvmotcle.Buffer = ltreponse.Value
            If gsvmotcle.TypeDeGroupe = 3116 Then

                If gsvmotcle(idataccam) = "O" Then
                    ' The count is in struct 1, and decoding it into the shared gsvmotcle replaces
                    ' the flag group.
                    retour = FISISV_RecupStruct(1, ltreponse.Value, 10000)
                    gsvmotcle.Buffer = ltreponse.Value
                    If gsvmotcle.TypeDeGroupe = 3111 Then
                        ' The string field is converted implicitly to Integer, so "2" sets
                        ' nombredentmini to 2.
                        nombredentmini = gsvmotcle(idataccam)
                        CC5 = True
                        Exit Function
                    End If

                Else
                    nombredentmini = 0
                    CC5 = False
                    Exit Function

                End If

            Else
                nombredentmini = 0
                CC5 = False
                Exit Function
            End If

        Else
            nombredentmini = 0
            CC5 = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Calls ControlerDonnees for C-Ccam on a 3200 group of specialty and NGAP service. No struct
    ''' is read, so the result is just whether the code is 0.
    ''' </summary>
    Public Function CC6(ByRef DateReference As Object, ByRef specialite As String, ByRef prestationngap As String) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)

        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3200
        gsvmotcle.AjouterChamp(specialite)
        gsvmotcle.AjouterChamp(prestationngap)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        TrapSSVError(retour)


        retour = FISISV_SRT_ControlerDonnees("C-Ccam", VB6.Format(DateReference.text, "yyyymmdd"))
        TrapSSVError(retour)


        If retour = 0 Then
            CC6 = True
        Else
            CC6 = False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when struct 0 is a 3118 group and struct 1 is a 3130 group, and every
    ''' other path reaches False at the end. regroupement is written before the second group is
    ''' checked, so it can change even when the result is False.
    ''' </summary>
    Public Function CC7(ByRef DateReference As Object, ByRef acte As String, ByRef activite As String, ByRef regroupement As String, ByRef datemodification As Object) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)

        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3101
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        ' Le code d’acte est présent dans la nomenclature donnée à la date de prestation ? Donnée CCAM-42

        TrapSSVError(retour)
        ' A Date is formatted with .NET rules, where MM is month and mm would be minutes. Any
        ' other object goes through its late-bound text property with the VB6 formatter.
        If TypeOf DateReference Is Date Then
            retour = FISISV_SRT_ConsulterDonnee("CCAM-42", VB.Format(DateReference, "yyyyMMdd"))
        Else
            retour = FISISV_SRT_ConsulterDonnee("CCAM-42", VB6.Format(DateReference.text, "yyyyMMdd"))
        End If


        TrapSSVError(retour, 0)

        If retour = 0 Then
            retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
            gsvmotcle.Buffer = ltreponse.Value
            If gsvmotcle.TypeDeGroupe = 3118 Then
                regroupement = Trim(gsvmotcle(0))
                'date de modification précédente
                retour = FISISV_RecupStruct(1, ltreponse.Value, 10000)
                gsvmotcle.Buffer = ltreponse.Value
                If gsvmotcle.TypeDeGroupe = 3130 Then
                    ' Reorders the yyyymmdd field as characters 7-8, then 5-6, then 1-4, so
                    ' "12345678" becomes "78/56/1234".
                    datemodification = Mid(gsvmotcle(0), 7, 2) & "/" & Mid(gsvmotcle(0), 5, 2) & "/" & Mid(gsvmotcle(0), 1, 4)
                    CC7 = True
                    Exit Function
                End If
            End If
        End If

        CC7 = False

    End Function
    ''' <summary>
    ''' Fails when the CCAM-18 lookup returns nonzero, when DateReference is before a non-empty
    ''' CCAM-18 date, or when it is after a non-empty CCAM-19 date. An empty field or a group other
    ''' than 3113 skips that bound, and everything else returns True.
    ''' </summary>
    Public Function CC8(ByRef DateReference As Date, ByRef acte As String) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)
        ' idataccam stays 0 here too, so both date reads use field 0.
        Dim idataccam As Integer


        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        'Le code de l’acte est-il valide ? Donnée CCAM-18               Controle unitaire 8
        TrapSSVError(retour)


        retour = FISISV_SRT_ConsulterDonnee("CCAM-18", VB6.Format(DateReference, "yyyymmdd"))
        TrapSSVError(retour, 0)


        If retour <> 0 Then
            CC8 = False
            Exit Function
        End If


        retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
        gsvmotcle.Buffer = ltreponse.Value
        If gsvmotcle.TypeDeGroupe = 3113 Then

            If Len(gsvmotcle(idataccam)) > 0 Then
                If gsvmotcle(idataccam) = "" Or DateReference < vbcartevitale.cvdatejjmmaaaa(gsvmotcle(idataccam)) Then CC8 = False : Exit Function
            End If
        End If
        ' No new input zone is started or completed before this query. It is dated Now instead of
        ' DateReference, and struct 0 is read without testing retour.
        retour = FISISV_SRT_ConsulterDonnee("CCAM-19", VB6.Format(Now, "yyyymmdd"))
        TrapSSVError(retour)
        ' Le code de l’acte doit être valide (antérieur à la date du jour du traitement).
        ' Donnée CCAM19 date d'entree en vigueur . si inexistante l'acte est obsolete 

        retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
        gsvmotcle.Buffer = ltreponse.Value
        If gsvmotcle.TypeDeGroupe = 3113 Then

            If Len(gsvmotcle(idataccam)) = 0 Then

            Else
                If DateReference > vbcartevitale.cvdatejjmmaaaa(gsvmotcle(idataccam)) Then CC8 = False : Exit Function
            End If
        End If
        CC8 = True
    End Function

    ''' <summary>
    ''' No group is sent before querying TB11-3. The answer is a list of structs read from index 0
    ''' while FISISV_RecupStruct returns a positive value. The first struct whose first field equals
    ''' modif returns True, and reaching a non-positive return gives False.
    ''' </summary>
    Public Function CC9(ByRef DateReference As Object, ByRef modif As String) As Boolean
        Dim retour As Integer, i As Integer
        Dim ltreponse As New VB6.FixedLengthString(1000)
        Dim lasortie As Boolean


        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        retour = FISISV_SRT_ConsulterDonnee("TB11-3", VB6.Format(DateReference.text, "yyyymmdd"))
        TrapSSVError(retour)


        i = 0
        lasortie = False

        Do
            ' Each read starts from 1000 null characters, not the previous struct's text.
            ltreponse.Value = New [String](Chr(0), 1000)
            retour = FISISV_RecupStruct(i, ltreponse.Value, 1000)
            If retour > 0 Then
                i = i + 1
                gsvmotcle.Buffer = ltreponse.Value
                If gsvmotcle(0) = modif Then
                    lasortie = True
                    Exit Do

                End If
            End If

        Loop While retour > 0
        CC9 = lasortie

    End Function
    ''' <summary>
    ''' Returns -1 when the CCAM-22 lookup code is nonzero or struct 0 is not a 3118 group. Val
    ''' reads the field's leading number, so "4" gives 4 and a non-numeric field gives 0, not -1.
    ''' </summary>
    Public Function CC11(ByRef DateReference As Object, ByRef acte As String) As Short
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)
        Dim idataccam As Integer

        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100
        gsvmotcle.AjouterChamp(acte)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        ' donne la valeur de la donnée CCAM22 (nombre max de modificateur autorise pour un acte donné)
        TrapSSVError(retour)

        If TypeOf DateReference Is String Then
            retour = FISISV_SRT_ConsulterDonnee("CCAM-22", VB6.Format(DateReference, "yyyymmdd"))
        Else
            retour = FISISV_SRT_ConsulterDonnee("CCAM-22", VB6.Format(DateReference.text, "yyyymmdd"))
        End If
        TrapSSVError(retour, 0)


        If retour = 0 Then
            retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
            gsvmotcle.Buffer = ltreponse.Value
            If gsvmotcle.TypeDeGroupe = 3118 Then
                CC11 = Val(gsvmotcle(idataccam))
                Exit Function
            End If

        Else
            CC11 = -1
            Exit Function
        End If
        CC11 = -1
    End Function
    ''' <summary>
    ''' Returns the first field of struct 0 from TB15-1 for one AMO modifier, or an empty string on
    ''' a nonzero lookup code. The group is built in a local GroupeSV, so the shared gsvmotcle is
    ''' not touched. The codes from starting and completing the input zone are not passed to
    ''' TrapSSVError.
    ''' </summary>
    Public Function ModificateurAMO2AMC(ByRef DateReference As Object, ByRef modAMO As String) As String
        Dim retour As Integer
        Dim gsvmodificateur As New GroupeSV
        Dim lareponse As String

        retour = FISISV_SRT_CommencerZoneEntree()

        gsvmodificateur.SupprimerChamps()
        gsvmodificateur.TypeDeGroupe = 3121
        gsvmodificateur.AjouterChamp(modAMO)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmodificateur.buffer, gsvmodificateur.taillebuffer)
        '•	Donnée TB15-1 : Code modificateur remplaced par AMC de la CCAM à la date de soins
        retour = FISISV_SRT_ConsulterDonnee("TB15-1", VB6.Format(DateReference.text, "yyyymmdd"))
        TrapSSVError(retour)

        If retour = 0 Then
            lareponse = New String(CType(" ", Char), 10000)
            retour = FISISV_RecupStruct(0, lareponse, 10000)
            gsvmodificateur.Buffer = lareponse
            ' Renvoi AMC
            ModificateurAMO2AMC = gsvmodificateur(0)
        Else
            ModificateurAMO2AMC = ""
        End If

    End Function


    ''' <summary>
    ''' Does the ModificateurAMO2AMC lookup for slots 1 to nombreAMC, through the shared gsvmotcle.
    ''' Blank or single-space AMO slots are skipped and keep an empty AMC value. The first nonzero
    ''' lookup code returns False at once, leaving later slots empty. With nombreAMC of 0 or less
    ''' the loop does not run and the result is True.
    ''' </summary>
    Public Function CC13(ByRef DateReference As String, ByRef tableaudemodificateurs As Strfse.tableaumodificateursCCAM, ByRef nombreAMC As Integer) As Boolean
        Dim retour As Integer
        Dim star As Short
        Dim ltreponse As New VB6.FixedLengthString(10000)

        ' Slots 1 to 4 are cleared first so skipped or unreached modifiers read as empty.
        tableaudemodificateurs.modAMC(1) = ""
        tableaudemodificateurs.modAMC(2) = ""
        tableaudemodificateurs.modAMC(3) = ""
        tableaudemodificateurs.modAMC(4) = ""

        CC13 = True
        For star = 1 To nombreAMC

            If tableaudemodificateurs.modAMO(star) <> " " And tableaudemodificateurs.modAMO(star) <> "" Then
                retour = FISISV_SRT_CommencerZoneEntree()
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3121
                gsvmotcle.AjouterChamp(tableaudemodificateurs.modAMO(star))
                retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)

                ' Donne la valeur de la table 15 pour ce modificateur
                retour = FISISV_SRT_ConsulterDonnee("TB15-1", VB6.Format(DateReference, "yyyymmdd"))
                TrapSSVError(retour)

                If retour = 0 Then
                    retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
                    gsvmotcle.Buffer = ltreponse.Value
                    tableaudemodificateurs.modAMC(star) = gsvmotcle(0)
                Else
                    CC13 = False
                    Exit Function
                End If


            End If

        Next star

    End Function

    ''' <summary>
    ''' Only a 3117 group whose amount parses to 0 can fail, and then only when SC is not "C" ("c"
    ''' also passes under Option Compare Text). A nonzero amount, another group type or a nonzero
    ''' lookup code all return True.
    ''' </summary>
    Public Function CC14(ByRef DateReference As Date, ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef SC As String) As Boolean
        Dim retour As Integer
        Dim ltreponse As New VB6.FixedLengthString(10000)
        Dim idataccam As Integer


        retour = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(retour)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3102
        gsvmotcle.AjouterChamp(acte)
        gsvmotcle.AjouterChamp(activite)
        gsvmotcle.AjouterChamp(phase)
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.buffer, gsvmotcle.taillebuffer)
        'Donnée CCAM39
        ' Si  «0,00 » (l’acte est inclus dans le forfait à 25€ ) : vérifier la condition de prise en charge en SC de l’organisme d’affection.

        TrapSSVError(retour)


        retour = FISISV_SRT_ConsulterDonnee("CCAM-39", VB6.Format(DateReference, "yyyymmdd"))
        TrapSSVError(retour, 0)


        If retour = 0 Then
            retour = FISISV_RecupStruct(0, ltreponse.Value, 10000)
            gsvmotcle.Buffer = ltreponse.Value
            If gsvmotcle.TypeDeGroupe = 3117 Then

                ' The decimal comma is read as a point, so "0,00" gives 0 and "0,50" gives 0.5.
                ' Any nonzero amount passes.
                If Val(Replace(gsvmotcle(idataccam), ",", ".")) = 0 Then

                    If SC = "C" Then
                        CC14 = True
                    Else
                        CC14 = False
                    End If
                Else
                    CC14 = True
                End If
            Else
                CC14 = True
            End If
        Else
            CC14 = True 'Si le retour est negatif , on valide
        End If


    End Function


End Module
