' Reads, edits and cancels edits of CCAM and TB reference values through the FISISV_SRT calls, and
' copies CCAM work rows into the invoice and entry structures. Every lookup follows one sequence.
' CommencerZoneEntree opens an input zone, CompleterZoneEntree adds one or more context groups,
' ConsulterDonnee, ModifierDonnee or AnnulerModification acts on a data code, and
' FISISV_RecupStruct is then called with a rising index until it returns 0 or less. The context
' groups are module-level GroupeSV fields filled by setDonneesActe, setDonneesGenerales,
' setTypeModificateurs and setTypeAssociations, so those setters must run before the lookups that
' send them. Most methods pass each return code to TrapSSVError and stop at its first non-zero
' result. The last two methods move rows from facfse.wprestCCAM into facfse.prest and saisiefse,
' and append a new work row with its prices, flags and modifiers set.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module mdetailCCAM

    ''' <summary>
    ''' Holds codes and labels as two parallel arrays that pair up by index.
    ''' </summary>
    Public Structure tablibccam
        Dim code() As String
        Dim libelle() As String
    End Structure

    ''' <summary>
    ''' Holds a single code and label pair.
    ''' </summary>
    Public Structure tcodelib
        Dim code As String
        Dim libelle As String
    End Structure

    ''' <summary>
    ''' Shared scratch group used by modificateur_autoriseCCAM and taux_modificateurCCAM. Each call
    ''' clears and retypes it, so its contents after one call are overwritten by the next.
    ''' </summary>
    Public gsvmotcle As New GroupeSV

    ''' <summary>
    ''' Context groups sent before queries. setDonneesActe fills g3100, g3101 and g3102,
    ''' setDonneesGenerales fills g3103 and g3120, setTypeModificateurs fills g3121 and
    ''' setTypeAssociations fills g3122. Nothing in this module fills g0000; getGroupe1CCAM and
    ''' getGroupe2CCAM return it for codes that need no extra group.
    ''' </summary>
    Private g0000 As New GroupeSV
    Private g3100 As New GroupeSV
    Private g3101 As New GroupeSV
    Private g3102 As New GroupeSV
    Private g3103 As New GroupeSV
    Private g3120 As New GroupeSV
    Private g3121 As New GroupeSV
    Private g3122 As New GroupeSV

    Public listeIdentifiantsAppareils As New List(Of Short)

    ''' <summary>
    ''' DET_StockageTravail treats any CCAM row with an index above wmaxLignCCAM_origine as a newly
    ''' added row that still needs a slot in facfse.prest and in the entry record.
    ''' </summary>
    Public wmaxLign_origine, wmaxLignCCAM_origine As Integer

    ''' <summary>
    ''' The 129-character line is declared with a fixed length both for VB file I/O (VBFixedString)
    ''' and for interop marshaling as an inline char array.
    ''' </summary>
    Public Structure record
        <VBFixedStringAttribute(129), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=129)> _
        Public ligne() As Char
    End Structure

    ''' <summary>
    ''' Looks up code among the records returned for TB11-3 at today's date, after sending a 3103
    ''' group built from contextetarifairePS and contextetarifaireBS for Now. Each record is parsed
    ''' into gsvmotcle, and its fields are read as code/label pairs at even indexes. Example: for
    ''' fields Z, labelZ, Y, labelY and code Y, the match is at index 2, so libelle gets field 3. On
    ''' the first match the result is True. With no match in any record the result is False and
    ''' libelle is left unchanged.
    ''' </summary>
    Public Function modificateur_autoriseCCAM(ByRef code As String, ByRef libelle As Object) As Boolean
        Dim ligne = New VB6.FixedLengthString(1000)
        Dim ret1, idx, ret As Integer

        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = ret1
        Dim erreur As Short = -1
        Dim [lib] As String = ""
        TrapSSVError(ret, erreur, [lib])

        ' The fields are cleared before retyping, because AjouterChamp appends and would otherwise
        ' stack onto earlier content.
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3103
        gsvmotcle.AjouterChamp(contextetarifairePS(Now))
        gsvmotcle.AjouterChamp(contextetarifaireBS(Now))
        ret1 = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ret = ret1
        erreur = -1 : [lib] = ""
        TrapSSVError(ret, erreur, [lib])

        [lib] = "TB11-3"
        ' TB11-3 is queried for the current date, not for a prescription date.
        ret1 = FISISV_SRT_ConsulterDonnee([lib], VB6.Format(Now, "yyyymmdd"))
        ret = ret1
        erreur = -1 : [lib] = ""
        TrapSSVError(ret, erreur, [lib])

        Dim ind2 As Integer = 0
        Do
            ' 1ere lecture 
            ligne.Value = New String(Chr(0), 1000)
            ret1 = FISISV_RecupStruct(ind2, ligne.Value, 1000)
            ret = ret1
            ' A positive return means a record existed at index ind2. The first return of 0 or
            ' less ends the loop, and the function then returns False.
            If ret > 0 Then
                ind2 = ind2 + 1
                gsvmotcle.Buffer = ligne.Value
                For idx = 0 To gsvmotcle.NombreDeChamps - 1 Step 2
                    If code = gsvmotcle.Champ(idx) Then
                        libelle = gsvmotcle.Champ(idx + 1)
                        Return True
                    End If
                Next
            End If
        Loop While ret > 0
        Return False
    End Function

    ''' <summary>
    ''' Cancels a manual change to a TB value, first sending the context group that matches
    ''' code_ccam. TB12-1 and TB12-2 send no group and cancel the code TB12. TB11-1 and TB11-2 send
    ''' g3121 and cancel TB11. TB07-1 sends g3120 and TB02-1 sends g3122, and each then cancels its
    ''' own code. Any other code returns False.
    ''' </summary>
    Public Function annulerModificationDonneeTB(code_ccam As Object) As Boolean
        Dim ret1 As Integer
        Dim ret As Short
        Dim [lib] As String
        Select Case code_ccam
            Case "TB07-1"
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                ' A non-zero result from TrapSSVError ends the method with False. The same pattern
                ' follows every step in this method.
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3120.Buffer, CInt(g3120.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = code_ccam
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True

            Case "TB12-1", "TB12-2" 'modificateurs 37, 39
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = "TB12"
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True

            Case "TB11-1", "TB11-2"   'modificateurs 42, 47a
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3121.Buffer, CInt(g3121.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = "TB11"
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True

            Case "TB02-1"   '|---> donnée associée
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3122.Buffer, CInt(g3122.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = code_ccam
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True

            Case Else
                Return False

        End Select

    End Function


    ''' <summary>
    ''' Writes valeur for code_ccam with effect date effet. The code-specific context groups are
    ''' sent first, along with a one-field group carrying the value. The value group's type is 3110
    ''' for CCAM-42, 3114 for TB12-2, TB11-2, CCAM-47a and TB02-1, and 3117 for the rest. effet goes
    ''' through CDate and is formatted yyyymmdd, so it must parse as a date. Failures and unlisted
    ''' codes end the Sub without any status for the caller.
    ''' </summary>
    Public Sub miseAJourManuelleValeurCCAM(code_ccam As String, valeur As String, effet As String)
        Dim [lib] As String
        Dim ret1 As Integer
        Dim ret As Short
        Dim gsv2 As New GroupeSV


        Select Case code_ccam
            Case "CCAM-42"
                gsv2.TypeDeGroupe = 3110
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ' For CCAM-42 the act and activity group g3101 is sent before the value group.
                ret1 = FISISV_SRT_CompleterZoneEntree(g3101.Buffer, CInt(g3101.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub


            ' Both modifiers send g3102 and then the value. Only CCAM-37 also sends g3103, and it
            ' comes after the value.
            Case "CCAM-37", "CCAM-39"   'Modificateurs
                gsv2.TypeDeGroupe = 3117
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3102.Buffer, CInt(g3102.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                If code_ccam = "CCAM-37" Then
                    ret1 = FISISV_SRT_CompleterZoneEntree(g3103.Buffer, CInt(g3103.Taillebuffer))
                    ret = -1 : [lib] = ""
                    If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

            ' TB12-1 and TB12-2 send only the value group. The TB11 cases, by contrast, send g3121
            ' before the value and g3103 after it.
            Case "TB12-1"   'modificateur 37
                gsv2.TypeDeGroupe = 3117
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub


            Case "TB12-2"   'modificateur 39
                gsv2.TypeDeGroupe = 3114
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub


            Case "TB11-1"   'modificateur 42
                gsv2.TypeDeGroupe = 3117
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3121.Buffer, CInt(g3121.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3103.Buffer, CInt(g3103.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

            Case "TB11-2"   'modificateur 47
                gsv2.TypeDeGroupe = 3114
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3121.Buffer, CInt(g3121.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3103.Buffer, CInt(g3103.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

            ' CCAM-47a sends g3120 and then g3102 before the value. These are the same two groups,
            ' in the same order, that getGroupe1CCAM and getGroupe2CCAM select when this code is
            ' read.
            Case "CCAM-47a"
                gsv2.TypeDeGroupe = 3114
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3120.Buffer, CInt(g3120.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3102.Buffer, CInt(g3102.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

            Case "TB07-1"
                gsv2.TypeDeGroupe = 3117
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3120.Buffer, CInt(g3120.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

            ' TB02-1 places the value between g3122 and g3103.
            Case "TB02-1"

                gsv2.TypeDeGroupe = 3114
                gsv2.NombreDeChamps = 1

                gsv2.Champ(0) = valeur

                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3122.Buffer, CInt(g3122.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(gsv2.Buffer, CInt(gsv2.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3103.Buffer, CInt(g3103.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If

                [lib] = VB6.Format(CDate(effet), "yyyymmdd")
                ret1 = FISISV_SRT_ModifierDonnee(code_ccam, [lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Exit Sub : End If
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Returns the first field of the first CCAM-4a record for the act and activity held in g3101,
    ''' converted with Val and CInt, so a non-numeric field gives 0. A return of -1 means a step
    ''' failed. setDonneesActe must run first so that g3101 is filled.
    ''' </summary>
    Public Function getNbPhasesDeTraitement(dateReference As String) As Integer

        Dim [lib] As String
        Dim ret1 As Integer
        Dim ret As Short
        Dim gsv2 As New GroupeSV


        Dim output As String
        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = -1 : [lib] = ""
        If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return -1 : End If

        ret1 = FISISV_SRT_CompleterZoneEntree(g3101.Buffer, CInt(g3101.Taillebuffer))
        ret = -1 : [lib] = ""
        If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return -1 : End If

        [lib] = "CCAM-4a"
        ret1 = FISISV_SRT_ConsulterDonnee([lib], VB6.Format(dateReference, "yyyymmdd"))
        ret = -1 : [lib] = ""
        If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return -1 : End If

        ' Only record 0 is read, into a 10000-space buffer, and its first field is taken as the
        ' count.
        output = New String(" "c, 10000)
        FISISV_RecupStruct(0, output, 10000)
        gsv2.Buffer = output
        Return CInt(Val(gsv2.Champ(0)))

    End Function


    ''' <summary>
    ''' Maps a data code to the first context group its query needs; unlisted codes get g0000.
    ''' Together with getGroupe2CCAM, this decides which groups getValeurCCAM sends and in what
    ''' order. Example: CCAM-47a gets g3120 here and g3102 from getGroupe2CCAM, sent in that order.
    ''' A new readable code must be added here, and also in getGroupe2CCAM if it needs a second
    ''' group.
    ''' </summary>
    Public Function getGroupe1CCAM(codeccam As String) As GroupeSV

        Select Case codeccam
            Case "CCAM-1", "CCAM-2", "CCAM-5", "CCAM-7", "CCAM-8", "CCAM-9", "CCAM-9.1", "CCAM-10", "CCAM-11", "CCAM-14", "CCAM-15", "CCAM-16a", "CCAM-18",
                    "CCAM-19", "CCAM-22", "CCAM-24", "CCAM-25", "CCAM-30.1", "CCAM-41"
                Return g3100

            Case "CCAM-3", "CCAM-4a", "CCAM-6", "CCAM-12", "CCAM-13", "CCAM-20", "CCAM-32a", "CCAM-40a", "CCAM-42"
                Return g3101

            Case "CCAM-37", "CCAM-39", "CCAM-43a", "CCAM-44", "CCAM-45", "CCAM-46"
                Return g3102

            Case "CCAM-47a", "TB07-1"
                Return g3120

            Case "TB06-1", "TB06-2", "TB10-1", "TB10-2", "TB11-1", "TB11-2", "TB15-1"

                Return g3121

            Case "TB02-1"

                Return g3122

            Case Else
                Return g0000
        End Select

    End Function

    ''' <summary>
    ''' Second context group, sent after the first one. Only CCAM-37, TB02-1, TB11-1 and TB11-2
    ''' (which get g3103) and CCAM-47a (which gets g3102) have one.
    ''' </summary>
    Public Function getGroupe2CCAM(codeccam As String) As GroupeSV

        Select Case codeccam
            Case "CCAM-37", "TB02-1", "TB11-1", "TB11-2"
                Return g3103

            Case "CCAM-47a"
                Return g3102

            Case Else

                Return g0000
        End Select

    End Function


    ''' <summary>
    ''' Reads codeccam at dateReference and formats every returned record into the display text
    ''' valeur. The function's return value is the raw first field of gsv_resultat. erreur reports
    ''' failure, multilignes is set along with the bracketed messages, and modifieele receives a
    ''' change's effect date as dd/mm/yyyy. valeur and multilignes are reset on entry, while
    ''' modifieele and erreur are reset only once the query has passed.
    ''' </summary>
    Public Function getValeurCCAM(codeccam As String, dateReference As String, ByRef erreur As Boolean,
                                  ByRef valeur As String, ByRef multilignes As Boolean, ByRef modifieele As String) As String
        Dim ret1, ind2 As Integer
        Dim ret As Short
        Dim lig1 As String
        Dim gsv_lecture As New GroupeSV
        Dim gsv_resultat As New GroupeSV
        Dim idx2 As Integer
        Dim groupe1, groupe2 As GroupeSV


        groupe1 = getGroupe1CCAM(codeccam)
        groupe2 = getGroupe2CCAM(codeccam)

        multilignes = False
        valeur = ""

        ' Type 0 marks gsv_resultat as not yet filled. The read loop assigns it from the first
        ' record, and the CCAM-1 case fills it directly.
        gsv_resultat.TypeDeGroupe = 0

        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return "" : End If

        ' A group is sent only when its TypeDeGroupe is non-zero, so the g0000 fallback is skipped
        ' as long as its type stays 0.
        If groupe1.TypeDeGroupe <> 0 Then
            ret1 = FISISV_SRT_CompleterZoneEntree(groupe1.Buffer, CInt(groupe1.Taillebuffer))
            ret = -1 : lig1 = ""
            If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return "" : End If
        End If
        If groupe2.TypeDeGroupe <> 0 Then
            ret1 = FISISV_SRT_CompleterZoneEntree(groupe2.Buffer, CInt(groupe2.Taillebuffer))
            ret = -1 : lig1 = ""
            If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return "" : End If
        End If

        lig1 = VB6.Format(dateReference, "yyyymmdd")
        ret1 = FISISV_SRT_ConsulterDonnee(codeccam, lig1)

        ' on regarde s'il y a une erreur
        If ret1 = &H9001 And codeccam = "CCAM-1" Then
            ' For CCAM-1, return code &H9001 becomes an answer of N (shown as Non) with erreur
            ' still True. Other codes from &H9001 to &H9006 end with an empty result. &HD006 gives
            ' a bracketed message only for CCAM-47a, and &HD003 gives one for any code. All of
            ' these are decided here, before TrapSSVError sees the code.
            gsv_resultat.TypeDeGroupe = 3116
            gsv_resultat.NombreDeChamps = 1
            gsv_resultat.Champ(0) = "N"
            valeur = "Non"
            erreur = True
            Return gsv_resultat.Champ(0)
        ElseIf ret1 >= &H9001 And ret1 <= &H9006 Then
            ' The range test comes after the CCAM-1 case, so &H9001 for CCAM-1 never reaches it.
            erreur = True

            Return ""
        ElseIf ret1 = &HD006 And codeccam = "CCAM-47a" Then
            valeur = "[Valeur inexistante pour cette caisse]"
            multilignes = True
            erreur = True

            Return ""
        ElseIf ret1 = &HD003 Then           ' pas de valeur à la date de référence 
            valeur = "[Pas de valeur à la date de référence]"
            multilignes = True
            erreur = True

            Return ""
        End If

        ' Any other non-zero code is left to TrapSSVError.
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return "" : End If

        ind2 = 0
        valeur = ""
        modifieele = ""
        erreur = False

        Do
            ' Each read uses a fresh 30000-space buffer, and the record's type selects how it is
            ' added to valeur.
            lig1 = New String(" "c, 30000)
            ret1 = FISISV_RecupStruct(ind2, lig1, 30000)
            If ret1 > 0 Then
                gsv_lecture.Buffer = lig1
                If gsv_resultat.TypeDeGroupe = 0 Then
                    gsv_resultat = (gsv_lecture)
                End If
                Select Case gsv_lecture.TypeDeGroupe
                    ' All but the last digit, a dot, then the last digit. Example: field 125 gives
                    ' 125 millièmes (12.5%), and field 5 gives 5 millièmes (.5%). Each 3114 record
                    ' replaces valeur instead of appending to it.
                    Case 3114  'double valeur -> double combo avec valeur numerique sur 3 chiffres (value*1000)
                        valeur = gsv_lecture.Champ(0) & " millièmes (" & Left(gsv_lecture.Champ(0), Len(gsv_lecture.Champ(0)) - 1) & "." & Right(gsv_lecture.Champ(0), 1) & "%)"
                    Case 3116  ' groupement de type O/N
                        ' Only an exact O maps to Oui; any other value, including an empty one,
                        ' shows Non.
                        If gsv_lecture.Champ(0) = "O" Then
                            valeur = "Oui"
                        Else
                            valeur = "Non"
                        End If
                    Case 3118 ' groupement de type codeussd;modificateur associé
                        ' Entries join with "; ", and a non-empty second field goes in
                        ' parentheses. The trailing space is added only when the second field is
                        ' empty. Example: records (A, B) then (C, empty) give A (B); C followed by
                        ' a space.
                        If Len(valeur) <> 0 Then valeur = valeur & "; "
                        valeur = valeur & gsv_lecture.Champ(0)
                        If Len(gsv_lecture.Champ(1)) <> 0 Then
                            valeur = valeur & " (" & gsv_lecture.Champ(1) & ")"
                            Exit Select
                        End If
                        valeur = valeur & " "
                    Case 3119 ' groupement de type  nbligne;liste de libéllés
                        ' The first field is the number of label fields that follow, and labels go
                        ' on separate lines joined with vbCrLf. Example: fields 2, L1, L2 give L1
                        ' and L2 on two lines. A first field that Val reads as 0 adds nothing.
                        For idx2 = 1 To CInt(Val(gsv_lecture.Champ(0)))
                            If Len(valeur) <> 0 Then
                                valeur = valeur & vbCrLf
                            End If
                            valeur = valeur & gsv_lecture.Champ(idx2)
                        Next
                    Case 3115   ' groupement de type annee/jour
                        ' Field 0 holds years and field 1 holds days, and only the non-zero parts
                        ' are shown. Example: 0 and 15 give 15 Jour(s), 2 and 0 give 2 Année(s),
                        ' and two zeros give an empty text.
                        If Val(gsv_lecture.Champ(0)) = 0 And Val(gsv_lecture.Champ(1)) <> 0 Then
                            valeur = gsv_lecture.Champ(1) & " Jour(s)"
                        ElseIf Val(gsv_lecture.Champ(0)) <> 0 And Val(gsv_lecture.Champ(1)) = 0 Then
                            valeur = gsv_lecture.Champ(0) & " Année(s)"
                        ElseIf Val(gsv_lecture.Champ(0)) = 0 And Val(gsv_lecture.Champ(1)) = 0 Then
                            valeur = ""
                        Else
                            valeur = gsv_lecture.Champ(0) & " Année(s) / " & gsv_lecture.Champ(1) & " Jour(s)"
                        End If
                    Case 3130 'modificateur (date d'effet de la modif)
                        If Len(gsv_lecture.Champ(0)) = 0 Then
                            Exit Select
                        End If
                        ' The yyyymmdd field is rearranged into dd/mm/yyyy from characters 7-8,
                        ' 5-6 and 1-4. An empty field leaves modifieele as it was.
                        modifieele = Mid(gsv_lecture.Champ(0), 7, 2) & "/" & Mid(gsv_lecture.Champ(0), 5, 2) & "/" & Left(gsv_lecture.Champ(0), 4)

                    Case 3113  ' date (modificateur ou autre)
                        If Len(gsv_lecture.Champ(0)) = 0 Then
                            Exit Select
                        End If
                        ' Same rearrangement, but the date replaces valeur instead of going into
                        ' modifieele.
                        valeur = Mid(gsv_lecture.Champ(0), 7, 2) & "/" & Mid(gsv_lecture.Champ(0), 5, 2) & "/" & Left(gsv_lecture.Champ(0), 4)
                    Case 3110
                        If Len(valeur) <> 0 Then
                            valeur = valeur & "; "
                        End If
                        ' Format with 00 pads a single digit, so 7 becomes 07. Entries join with
                        ' "; ".
                        valeur = valeur & VB6.Format(gsv_lecture.Champ(0), "00")
                    Case 3111, 3112, 3117
                        If Len(valeur) <> 0 Then
                            valeur = valeur & "; "
                        End If
                        valeur = valeur & gsv_lecture.Champ(0)

                    Case Else
                        If Len(valeur) <> 0 Then
                            valeur = valeur & "; "
                        End If
                        valeur = valeur & gsv_lecture.Champ(0)

                End Select
            End If
            ' The index advances even after a failed read, but the loop test then stops on that
            ' same ret1.
            ind2 = ind2 + 1
        Loop While ret1 > 0

        ' The raw first field is returned, separately from the formatted valeur. Callers that need
        ' display text read valeur instead.
        If gsv_resultat.NombreDeChamps > 0 Then
            Return gsv_resultat.Champ(0)
        End If

        Return "" 'aucune valeur
    End Function

    ''' <summary>
    ''' Asks TB09-1 at dateReference whether the act code is compatible. It sends g3121 first and
    ''' then a 3121 group holding code. A failing step returns False with erreur True. Otherwise
    ''' only a first field of N gives False. A read result of -4 on record 0 returns True without
    ''' parsing anything.
    ''' </summary>
    Public Function getCompatibiliteActe(code As String, dateReference As String, ByRef erreur As Boolean) As Boolean
        Dim lig1 As String
        Dim ret1 As Integer
        Dim ret As Short
        Dim gsv1 As New GroupeSV
        Dim gsv3 As New GroupeSV
        gsv3.TypeDeGroupe = 3121
        gsv3.NombreDeChamps = 1
        gsv3.Champ(0) = code
        erreur = False

        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        ret1 = FISISV_SRT_CompleterZoneEntree(g3121.Buffer, CInt(g3121.Taillebuffer))
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        ret1 = FISISV_SRT_CompleterZoneEntree(gsv3.Buffer, CInt(gsv3.Taillebuffer))
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        lig1 = "TB09-1"
        ret1 = FISISV_SRT_ConsulterDonnee(lig1, VB6.Format(dateReference, "yyyymmdd"))
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        Dim output As String = New String(" "c, 1000)
        Dim resu As Integer = FISISV_RecupStruct(0, output, 1000)
        If resu = -4 Then
            Return True
        End If

        gsv1.Buffer = output
        If gsv1.Champ(0) = "N" Then 'incompatible
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Queries TB08-1 for the caisse held in g3120 at dateReference, so setDonneesGenerales must
    ''' run first. A first field of N gives False, and any other value gives True. Unlike
    ''' getCompatibiliteActe, a read result of -4 here sets erreur and returns False.
    ''' </summary>
    Public Function estJourFerie(dateReference As String, ByRef erreur As Boolean) As Boolean
        Dim lig1 As String
        Dim ret1 As Integer
        Dim ret As Short
        Dim gsv1 As New GroupeSV
        erreur = False
        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        ret1 = FISISV_SRT_CompleterZoneEntree(g3120.Buffer, CInt(g3120.Taillebuffer))
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        lig1 = "TB08-1"
        ret1 = FISISV_SRT_ConsulterDonnee(lig1, VB6.Format(dateReference, "yyyymmdd"))
        ret = -1 : lig1 = ""
        If TrapSSVError(ret1, ret, lig1) <> 0 Then : erreur = True : Return False : End If

        Dim output As String = New String(" "c, 1000)
        Dim resu As Integer = FISISV_RecupStruct(0, output, 1000)
        If resu <> -4 Then
            gsv1.Buffer = output
            If gsv1.Champ(0) = "N" Then
                Return False
            End If
            Return True
        End If


        erreur = True
        Return False

    End Function

    ''' <summary>
    ''' Lists the code and label pairs of CCAM-2 at dateReference, building one infosAssociation per
    ''' record from fields 0 and 1. A failed step returns Nothing, while a query that passes but
    ''' yields no record returns an empty list. Callers must handle both.
    ''' </summary>
    Public Function getListeAssociationsActe(dateReference As String) As List(Of interface_entree_CCAM.infosAssociation)

        Dim lig As String
        Dim ret1 As Integer
        Dim ret As Short
        Dim listeResultat As List(Of interface_entree_CCAM.infosAssociation)
        Dim ind2 As Integer
        Dim ligne As String
        Dim resultat As GroupeSV
        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = -1 : lig = ""
        If TrapSSVError(ret1, ret, lig) <> 0 Then : Return Nothing : End If

        ret1 = FISISV_SRT_CompleterZoneEntree(g3100.Buffer, CInt(g3100.Taillebuffer))
        ret = -1 : lig = ""
        If TrapSSVError(ret1, ret, lig) <> 0 Then : Return Nothing : End If

        ' CCAM-2 is read with only g3100, so only the act code matters, not the activity or phase.
        lig = "CCAM-2"
        ret1 = FISISV_SRT_ConsulterDonnee(lig, VB6.Format(dateReference, "yyyymmdd"))
        ret = 0 : lig = ""
        If TrapSSVError(ret1, ret, lig) <> 0 Then : Return Nothing : End If

        listeResultat = New List(Of interface_entree_CCAM.infosAssociation)

        ind2 = 0

        resultat = New GroupeSV
        Do
            ligne = New String(" "c, 10000)
            ret1 = FISISV_RecupStruct(ind2, ligne, 10000)
            If ret1 > 0 Then
                resultat.Buffer = ligne
                Dim recordAssociation As New interface_entree_CCAM.infosAssociation
                recordAssociation.code = resultat.Champ(0)
                recordAssociation.libelle = resultat.Champ(1)
                listeResultat.Add(recordAssociation)
            End If

            ind2 = ind2 + 1
        Loop While ret1 > 0

        Return listeResultat


    End Function

    ''' <summary>
    ''' Fills the three act groups. g3100 holds the act only, g3101 adds the first character of
    ''' activite, and g3102 also adds the first character of phase. Since only one character is
    ''' kept, an activity passed as a longer label still sends its first character. An empty
    ''' activite or phase sends an empty field.
    ''' </summary>
    Public Sub setDonneesActe(codeActe As String, activite As String, phase As String)

        g3100.TypeDeGroupe = 3100
        g3100.NombreDeChamps = 1
        g3100.Champ(0) = codeActe

        g3101.TypeDeGroupe = 3101
        g3101.NombreDeChamps = 2
        g3101.Champ(0) = codeActe
        g3101.Champ(1) = Left(activite, 1)

        g3102.TypeDeGroupe = 3102
        g3102.NombreDeChamps = 3
        g3102.Champ(0) = codeActe
        g3102.Champ(1) = Left(activite, 1)
        g3102.Champ(2) = Left(phase, 1)


    End Sub

    ''' <summary>
    ''' Sets g3120 to the caisse value and rebuilds g3103 from the two tariff contexts at
    ''' dateReference. SupprimerChamps clears the previous fields first, so repeated calls do not
    ''' pile up fields through AjouterChamp.
    ''' </summary>
    Public Sub setDonneesGenerales(caisse As String, dateReference As Date)

        g3120.TypeDeGroupe = 3120
        g3120.NombreDeChamps = 1
        g3120.Champ(0) = caisse

        g3103.SupprimerChamps()
        g3103.TypeDeGroupe = 3103
        g3103.AjouterChamp(contextetarifairePS(dateReference))
        g3103.AjouterChamp(contextetarifaireBS(dateReference))

    End Sub

    ''' <summary>
    ''' Keeps only the text before the first space, so a display entry of Z followed by a label
    ''' becomes Z. An entry with no space is used whole. The result becomes the single field of
    ''' g3121.
    ''' </summary>
    Public Sub setTypeModificateurs(codeModificateur As String)
        Dim pos As Short
        Dim code As String

        pos = InStr(1, codeModificateur, " ")
        If pos = 0 Then
            code = codeModificateur
        Else
            code = Left(codeModificateur, pos - 1)
        End If

        g3121.TypeDeGroupe = 3121
        g3121.NombreDeChamps = 1
        g3121.Champ(0) = code

    End Sub

    ''' <summary>
    ''' The single field of g3122 is the value CCAMmod.CCAM_RenvoyerCodeCombo returns for
    ''' codeAssociation.
    ''' </summary>
    Public Sub setTypeAssociations(codeAssociation As String)

        g3122.TypeDeGroupe = 3122
        g3122.NombreDeChamps = 1
        g3122.Champ(0) = CCAMmod.CCAM_RenvoyerCodeCombo(codeAssociation)

    End Sub

    ''' <summary>
    ''' Cancels a manual change to a CCAM value, first sending the groups used to read that code.
    ''' CCAM-37 and CCAM-39 send g3102, CCAM-47a sends g3120 then g3102, CCAM-42 sends g3101, and
    ''' TB13-1 sends no group. It returns True only when every step passes, and False for any
    ''' unlisted code.
    ''' </summary>
    Public Function annulerModificationDonnee(code_ccam As Object) As Boolean
        Dim ret1 As Integer
        Dim ret As Short
        Dim [lib] As String
        Select Case code_ccam
            Case "CCAM-37", "CCAM-39"
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3102.Buffer, CInt(g3102.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = code_ccam
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True
            Case "CCAM-47a"
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3120.Buffer, CInt(g3120.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3102.Buffer, CInt(g3102.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = code_ccam
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True

            Case "CCAM-42"
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                ret1 = FISISV_SRT_CompleterZoneEntree(g3101.Buffer, CInt(g3101.Taillebuffer))
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = code_ccam
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True
            Case "TB13-1"
                ret1 = FISISV_SRT_CommencerZoneEntree()
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If

                [lib] = "TB13-1"
                ret1 = FISISV_SRT_AnnulerModification([lib])
                ret = -1 : [lib] = ""
                If TrapSSVError(ret1, ret, [lib]) <> 0 Then : Return False : End If
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Reads only record 0 of TB11-2 for today's date, after sending a 3121 group holding A and
    ''' then the 3103 tariff context group. When that record's type is 3130 or 3114, its first field
    ''' goes into taux and the result is True. Any other type gives False.
    ''' </summary>
    Public Function taux_modificateurCCAM(ByRef code As Object, ByRef taux As Object) As Boolean

        Dim ligne = New VB6.FixedLengthString(10000)
        Dim ret1, idx, ret As Integer

        ret1 = FISISV_SRT_CommencerZoneEntree()
        ret = ret1
        Dim erreur As Short = -1
        Dim [lib] As String = ""
        TrapSSVError(ret, erreur, [lib])

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3121
        gsvmotcle.AjouterChamp("A")

        ' On rafraichit les valeurs avec  les donnee du referentiel
        ret1 = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ret = ret1
        erreur = -1 : [lib] = ""
        TrapSSVError(ret, erreur, [lib])


        gsvmotcle.SupprimerChamps()
        'on ajoute les donnees pour qu'on trouve le bon interlocuteur
        gsvmotcle.TypeDeGroupe = 3103
        gsvmotcle.AjouterChamp(contextetarifairePS(Now))
        gsvmotcle.AjouterChamp(contextetarifaireBS(Now))

        ' On rafraichit les valeurs avec  les donnee du referentiel
        ret1 = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
        ret = ret1
        erreur = -1 : [lib] = ""
        TrapSSVError(ret, erreur, [lib])

        [lib] = "TB11-2"
        ret1 = FISISV_SRT_ConsulterDonnee([lib], VB6.Format(Now, "yyyymmdd"))
        ret = ret1
        erreur = -1 : [lib] = ""


        TrapSSVError(ret, erreur, [lib])

        Dim ind2 As Integer = 0

        ' 1ere lecture 
        ret1 = FISISV_RecupStruct(ind2, ligne.Value, 10000)
        ret = ret1

        ' on prend le premier dispo

        gsvmotcle.Buffer = ligne.Value

        Select Case gsvmotcle.TypeDeGroupe
            Case 3130, 3114 ' modificateur (date d'effet de la modif), ou double valeur (montant complementaire)
                ' The loop returns on its first pass. It therefore yields field 0, or falls
                ' through to False when the record has no fields.
                For idx = 0 To gsvmotcle.NombreDeChamps - 1
                    taux = gsvmotcle.Champ(idx)
                    Return True
                Next
        End Select

        Return False


    End Function

    ''' <summary>
    ''' Tests the flags in a fixed order and returns the first match. Example: with both acctfse and
    ''' matfse set to O, the result is AT. With no flag set, the result is AS.
    ''' </summary>
    Public Function CodeNatureAssurance() As String

        If facfse.ident.acctfse = "O" Then Return "AT"
        If facfse.ident.matfse = "O" Then Return "MA"
        If facfse.ident.prevention = "O" Then Return "PM"
        If facfse.ident.SMGfse = "O" Then Return "SG"

        Return "AS"

    End Function

    ''' <summary>
    ''' Returns -1 (True as a Short) when rpresta exactly matches one of the listed codes, and 0
    ''' otherwise.
    ''' </summary>
    Public Function prestationrmoCCAM(ByRef rpresta As Object) As Short

        '*****Controle de la compatibilite de la prestation avec la RMO***

        If rpresta = "C" Or rpresta = "CS" Or rpresta = "CSC" Or rpresta = "CNP" Or rpresta = "K" Or rpresta = "KA" Or rpresta = "KC" _
        Or rpresta = "KE" Or rpresta = "SCM" Or rpresta = "VA" Or rpresta = "V" Or rpresta = "VS" Or rpresta = "VNP" Or rpresta = "Z" _
        Or rpresta = "ZN" Then
            Return -1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns True when table tnb holds a row whose code equals the trimmed presta. Any non-digit
    ''' character returns False before a query is built. An empty result is detected by EOF and BOF
    ''' both being True.
    ''' </summary>
    Public Function controleexistetnbCCAM(ByRef presta As Object) As Boolean
        Dim reponse As DAO.Recordset
        Dim req As String
        Dim existe As Boolean

        existe = True
        Dim codePresta As String = Trim(CStr(presta))
        If codePresta Like "*[!0-9]*" Then Return False
        req = "select * from tnb where code=" & codePresta & " order by code"
        reponse = base_tnbio.OpenRecordset(req, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If reponse.EOF And reponse.BOF Then
            existe = False
        End If
        reponse.Close()
        Return existe
    End Function

    '***********************************************************
    Public Function EstCeIncompatibleCCAM(ByRef l_Tab() As tableaupresta, ByRef Based As DAO.Database) As Boolean
        ' l_Tab(0).code holds the number of entries, which are stored from index 1. For each entry
        ' j, the codesincompatibles text from tnb is searched for every code from j to the last,
        ' each formatted to four digits (12 becomes 0012). A hit, or a code with no tnb row, sets
        ' incompatibilite on entry j and makes the result True. A null list marks nothing.
        ' Matching is by substring.
        Dim i, j, k, codeTNB As Integer
        Dim lreponse As DAO.Recordset
        Dim req As String

        Dim liste As Object
        Dim codes As String
        EstCeIncompatibleCCAM = False
        i = CShort(CShort(l_Tab(0).code))
        For j = 1 To i 'on balaye toutes les prestations de cette prescription ayant été stockée dans TAB
            codeTNB = CInt(Val(l_Tab(j).code))
            'on va rechercher si l'acte j est incompatible avec le reste du tableau (TAB)
            req = "select code, codesincompatibles from tnb where tnb.code =" & Trim(CStr(codeTNB)) & ";"
            lreponse = Based.OpenRecordset(req)

            If lreponse.EOF Then
                EstCeIncompatibleCCAM = True
                l_Tab(j).incompatibilite = True
            Else
                If IsDBNull(lreponse.Fields("codesincompatibles").Value) Then
                    codes = ""
                Else
                    codes = lreponse.Fields("codesincompatibles").Value
                    For k = j To i
                        liste = VB6.Format(Val(l_Tab(k).code), "0000")
                        If (InStr(1, codes, liste)) <> 0 Then
                            EstCeIncompatibleCCAM = True
                            l_Tab(j).incompatibilite = True
                        End If
                    Next
                End If
            End If
            lreponse.Close()


        Next
    End Function

    ''' <summary>
    ''' Checks detail only when situcps(situec).Fields(13) equals 37 and detail is non-empty;
    ''' otherwise it returns True. detail is a list of numeric codes joined by +. Each code is
    ''' checked with controleexistetnb, and the whole set is then checked with EstCeIncompatible
    ''' against base_tnbio. Example: 1234+5678 splits into 1234 and 5678, and tableau(0).code
    ''' becomes 2. A code with no + is only checked for being numeric and existing.
    ''' </summary>
    Public Function controleprestadetCCAM(ByRef detail As String) As Boolean
        Dim pos, debut, i As Short
        Dim prest As Object
        If CDbl(situcps(situec).Fields(13)) = 37 And detail <> "" Then

            ReDim tableau(1)
            i = 0
            debut = 1
            pos = InStr(debut, detail, "+")
            If pos > 0 Then
                ' pos < Len(detail) excludes a trailing +. With 1234+, pos equals the length, so
                ' the loop does not run, pos stays non-zero, and the Else branch returns False. An
                ' empty piece, as in 1234++5, fails IsNumeric.
                Do While pos > 0 And pos < Len(detail)
                    If Not IsNumeric(Mid(detail, debut, pos - debut)) Then
                        Return False
                    End If
                    prest = Mid(detail, debut, pos - debut)
                    If Not controleexistetnb(prest) Then
                        Return False
                    End If
                    i = i + 1
                    ' tableau is kept one slot larger than the count, and entry 0 is reserved for
                    ' the count written after the loop.
                    ReDim Preserve tableau(i + 1)
                    tableau(i).code = Mid(detail, debut, pos - debut)
                    debut = pos + 1
                    pos = InStr(debut, detail, "+")
                Loop
                If pos = 0 Then
                    If Not IsNumeric(Mid(detail, debut, Len(detail) - debut + 1)) Then
                        Return False
                    End If
                    prest = Mid(detail, debut, Len(detail) - debut + 1)
                    If Not controleexistetnb(prest) Then
                        Return False
                    End If
                    i = i + 1
                    ReDim Preserve tableau(i + 1)
                    tableau(i).code = Mid(detail, debut, Len(detail) - debut + 1)
                Else
                    Return False

                End If
                tableau(0).code = CStr(i)
                If EstCeIncompatible(tableau, base_tnbio) Then
                    Return False
                End If
            Else
                If Not IsNumeric(detail) Then
                    Return False
                Else
                    If Not controleexistetnb(detail) Then
                        Return False
                    End If
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Copies the work rows into the invoice. Classic rows wprest(1..wmaxlign) and CCAM rows
    ''' wprestCCAM(1..wmaxLignCCAM) go into facfse.prest at their wnoprestfac slot. CCAM rows above
    ''' wmaxLignCCAM_origine first get a free slot in facfse.prest and in saisiefse(indc), and are
    ''' added to DecSP1 and to prestasaisie. Forcings are then attached, and each CCAM act's
    ''' frequency is raised through CCAM_AugmenterFrequenceActe.
    ''' </summary>
    Public Sub DET_StockageTravail()
        Dim i, idx2, l, k As Integer
        Dim ind As Short

        k = 0
        For i = 1 To wmaxlign


            ' With utilisationSTS, rembcomp on the target row is zeroed; the copy that follows
            ' does not touch rembcomp.
            If utilisationSTS Then
                facfse.prest(facfse.wprest(i).wnoprestfac).rembcomp = 0
            End If

            ' Only the listed fields move from the work row; the other fields of facfse.prest keep
            ' their values.
            With facfse.prest(facfse.wprest(i).wnoprestfac)
                .qualifdep = facfse.wprest(i).wqualifdep
                .complementp = facfse.wprest(i).wcomplementp
                .montantpaye = facfse.wprest(i).wmontantpaye
                .rmo = facfse.wprest(i).wrmo
                .codjustif = facfse.wprest(i).wcodjustif
                .ep = facfse.wprest(i).wep
                .datep = facfse.wprest(i).wdatep
                .detaildent = facfse.wprest(i).wdetaildent
                .denombrement = facfse.wprest(i).wdenombrement
            End With


        Next

        'on met le ald dans la saisie si l'acte est coché (ald ou lemen)

        For i = 1 To wmaxLignCCAM
            'on met l'ald dans la saisie si l'acte est coché (ald ou lemen)
            saisiefse(indc).ald = saisiefse(indc).wald
            saisiefse(indc).lieuexec = saisiefse(indc).wlieuexec
            If i > wmaxLignCCAM_origine Then

                ' Slots 1 to 201 are scanned for an empty presta_Renamed. When none is free, the
                ' For leaves l at 202, and the test below shows a message and exits early,
                ' skipping the forcing and frequency steps.
                For l = 1 To 201 'je cherche la première place libre dans le tableau des prestations
                    If facfse.prest(l).presta_Renamed = "" Then Exit For
                Next l
                If l > 201 Then MsgBox("DET_StockageTravail : Impossible de trouver une place dans le tableau des prestations pour l'acte " & facfse.wprestCCAM(i).wacteCCAM, MsgBoxStyle.Critical, "TransCAM") : Exit Sub

                facfse.wprestCCAM(i).wnoprestfac = l

                ' The prestfac scan starts at index 0 and treats 0 as the free marker. The slot
                ' stores l, the 1-based facfse.prest index found above.
                For k = 0 To 201  'je cherche la première place libre dans le tableau de saisie
                    If saisiefse(indc).prestfac(k) = 0 Then Exit For
                Next k
                If k > 201 Then MsgBox("DET_StockageTravail : Impossible de trouver une place dans le tableau de saisie pour l'acte " & facfse.wprestCCAM(i).wacteCCAM, MsgBoxStyle.Critical, "TransCAM") : Exit Sub

                'on ajoute la prestation dans le tableau des decompositions pour un affichage
                NDecSP1 = NDecSP1 + 1
                ' DecSP1 grows by one and is addressed from 1 through NDecSP1. The added act gets
                ' quantity 1, coefficient 1 and price 0.
                ReDim Preserve DecSP1(NDecSP1)
                DecSP1(NDecSP1).acte = facfse.wprestCCAM(i).wacteCCAM
                DecSP1(NDecSP1).acte_equiv = ""
                DecSP1(NDecSP1).coef = "1"
                DecSP1(NDecSP1).complement_prest = ""
                ' pos is the 1-based start of this act inside prestasaisie once + and the code are
                ' appended. Example: with prestasaisie ABC (length 3), the + lands at character 4
                ' and the new code starts at character 5.
                If Len(saisiefse(indc).prestasaisie) = 0 Then
                    DecSP1(NDecSP1).pos = 1
                Else
                    DecSP1(NDecSP1).pos = CShort(Len(saisiefse(indc).prestasaisie) + 2)
                End If
                DecSP1(NDecSP1).prix_acte = 0
                DecSP1(NDecSP1).qte = 1
                DecSP1(NDecSP1).qualif_depense = ""
                saisiefse(indc).prestfac(k) = CShort(l)


                If Len(saisiefse(indc).prestasaisie) = 0 Then
                    saisiefse(indc).prestasaisie = facfse.wprestCCAM(i).wacteCCAM
                Else
                    saisiefse(indc).prestasaisie = saisiefse(indc).prestasaisie & "+" & facfse.wprestCCAM(i).wacteCCAM
                End If

                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).quantite = 1
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).coefficient = 1
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).diviseur = 1

            End If
            'met la base de rembt base a 0 si option STS de base 

            If utilisationSTS = True Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembcomp = 0
            End If

            ' prestaCCAM marks the row as a CCAM act. Writing the act code into presta_Renamed
            ' also makes the slot count as used for later free-slot searches.
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).prestaCCAM = True
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).presta_Renamed = facfse.wprestCCAM(i).wacteCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).qualifdep = facfse.wprestCCAM(i).wqualifdep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).complementp = facfse.wprestCCAM(i).wcomplementp
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye = facfse.wprestCCAM(i).wmontantpaye
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rmo = facfse.wprestCCAM(i).wrmo
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).codjustifCCAM = facfse.wprestCCAM(i).wcodjustifccam
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).ep = facfse.wprestCCAM(i).wep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).datep = facfse.wprestCCAM(i).wdatep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).detaildent = facfse.wprestCCAM(i).wdetaildent
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).activiteCCAM = facfse.wprestCCAM(i).wactiviteCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).associationCCAM = facfse.wprestCCAM(i).wassociationCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).DonneesCCAM = facfse.wprestCCAM(i).wDonneesCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).extensionCCAM = facfse.wprestCCAM(i).wextensionCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).modCCAM = facfse.wprestCCAM(i).wmodCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).phasetraitementCCAM = facfse.wprestCCAM(i).wphasetraitementCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).regroupementCCAM = Trim(facfse.wprestCCAM(i).wregroupementCCAM)
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).remboursementexceptionnelCCAM = facfse.wprestCCAM(i).wremboursementexceptionnelCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).supplementchargeCCAM = facfse.wprestCCAM(i).wsupplementchargeCCAM


            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).detaildent = facfse.wprestCCAM(i).wdetaildent
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpersonnelpresta = facfse.wprestCCAM(i).wmontantpersonnelpresta

            ' Flags 0 to 5 are copied. Flag 3 then decides whether the unit price comes from the
            ' work row, and flag 4 decides whether rembamo is computed or forced.
            For ind = 0 To 5
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).donneeforcee(ind) = facfse.wprestCCAM(i).wdonneeforcee(ind)
            Next

            ' The forcing list is reset here and refilled in the forcing loop after all rows, so
            ' that loop must stay after this one.
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).nbforcageCCAM = 0

            ReDim facfse.prest(facfse.wprestCCAM(i).wnoprestfac).forcageCCAM(0)

            ' The unit price is copied only when flag 3 is set; otherwise the row keeps its
            ' existing prixunitaire.
            If facfse.wprestCCAM(i).wdonneeforcee(3) Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).prixunitaire = facfse.wprestCCAM(i).wprixunitaire
            End If
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baseremb = facfse.wprestCCAM(i).wbaseremb
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baserembhorsforfait = facfse.wprestCCAM(i).wbaserembhorsforfait
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baserembthAMO = facfse.wprestCCAM(i).wbaserembthAMO

            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb = facfse.wprestCCAM(i).wtauxremb


            ' rembamo is the base times the rate over 100, with arrondi1 applied to the base and
            ' to the product. Example: a base of 50 at a rate of 70 gives 35.
            If facfse.prest(facfse.wprestCCAM(i).wnoprestfac).donneeforcee(4) = False Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = arrondi1(arrondi1(facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baseremb) * facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb / 100)
            Else
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = facfse.wprestCCAM(i).wrembamoforce
            End If

            ' Above 100 percent, the refund is capped at the amount paid. Example: a base of 50 at
            ' a rate of 120 gives 60, and with 55 paid it becomes 55.
            If facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb > 100 And facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo > facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye
            End If

        Next

        'on stocke les forcages
        Dim nb As Integer = nForcages
        ' Each forcing points at a work row (Wligne) and a control index. Only controls whose
        ' Force is set are appended to that row's forcageCCAM, which fills from index 1 because
        ' index 0 stays from the ReDim.
        For idx2 = 1 To nb

            If facfse.wprestCCAM(tForcages_Renamed(idx2).Wligne).tControles_Renamed(tForcages_Renamed(idx2).controle).Force Then
                With facfse.prest(facfse.wprestCCAM(tForcages_Renamed(idx2).Wligne).wnoprestfac)
                    .nbforcageCCAM += 1
                    ReDim Preserve .forcageCCAM(.nbforcageCCAM)
                    .forcageCCAM(.nbforcageCCAM) = facfse.wprestCCAM(tForcages_Renamed(idx2).Wligne).tControles_Renamed(tForcages_Renamed(idx2).controle).Regle
                End With
            End If

        Next


        'augmenter frequence

        For i = 1 To wmaxLignCCAM
            ' Frequencies are raised for every CCAM row, including rows up to wmaxLignCCAM_origine
            ' as well as newly added ones.
            CCAM_AugmenterFrequenceActe(CCAM_db, identtableprat, _
             facfse.wprestCCAM(i).wacteCCAM, CDec(facfse.wprestCCAM(i).wmontantpersonnelpresta),
             facfse.wprestCCAM(i).wactiviteCCAM, facfse.wprestCCAM(i).wphasetraitementCCAM)
        Next

    End Sub

    ''' <summary>
    ''' Appends a CCAM work row for pActe and fills it from the CCAMmod lookups. These set an
    ''' exceptional refund flag of O or a space, and a charge supplement C only when one exists at
    ''' that date and auCabinet is set. They also set the grouping code and an optional Z or Y
    ''' modifier from the ini options. The typed amount is compared with the reference price to
    ''' decide whether it is forced. After BC1_LigneWork and CalculBaseTauxRembW_140_CCAM run on the
    ''' new row, every row's paid and personal amounts are recomputed. The function returns True.
    ''' </summary>
    Public Function DETCCAM_AjouterPrestationManuel(ByRef ligne As Integer, datePrestation As String,
                                                    en_AME As Boolean, auCabinet As Boolean,
                                                    ByRef pActe As String, ByRef montant As Decimal,
                                                    ByRef activite As String, ByRef phase As String,
                                                    ByRef acteInconnu As Boolean) As Boolean
        Dim msgerreur As String = ""

        Dim montantRemboursementExceptionnel As Decimal
        Dim cas As Short
        Dim indi As Integer
        Dim tbtemp As List(Of Interface_entree_librairie.tModificateurs)
        Dim prixreference As Decimal

        ' wmaxLignCCAM grows first and the array is resized to match, so the new row sits at the
        ' new last index. modAMO and modAMC are sized to give slots 1 to 4.
        wmaxLignCCAM = wmaxLignCCAM + 1
        ReDim Preserve facfse.wprestCCAM(wmaxLignCCAM)
        facfse.wprestCCAM(wmaxLignCCAM).Initialize()
        ReDim facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(4)
        ReDim facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMC(4)

        ' The lookup fills montantRemboursementExceptionnel, but only its Boolean result is kept
        ' here.
        If CCAMmod.CCAM_RecupRemboursementExceptionnel(pActe, activite, phase, CDate(datePrestation), montantRemboursementExceptionnel) = False Then
            facfse.wprestCCAM(wmaxLignCCAM).wremboursementexceptionnelCCAM = " "
        Else
            facfse.wprestCCAM(wmaxLignCCAM).wremboursementexceptionnelCCAM = "O"
        End If

        If CCAMmod.CCAM_RecupSupplementCharge(pActe, activite, phase, CDate(datePrestation)) > 0 And auCabinet Then
            facfse.wprestCCAM(wmaxLignCCAM).wsupplementchargeCCAM = "C"
        Else
            facfse.wprestCCAM(wmaxLignCCAM).wsupplementchargeCCAM = ""
        End If
        facfse.wprestCCAM(wmaxLignCCAM).wacteCCAM = pActe
        facfse.wprestCCAM(wmaxLignCCAM).wnoprestfac = 0
        facfse.wprestCCAM(wmaxLignCCAM).wqualifdep = ""
        facfse.wprestCCAM(wmaxLignCCAM).wcomplementp = ""
        facfse.wprestCCAM(wmaxLignCCAM).wrmo = ""
        facfse.wprestCCAM(wmaxLignCCAM).wcodjustifccam = ""
        facfse.wprestCCAM(wmaxLignCCAM).wep = ""
        facfse.wprestCCAM(wmaxLignCCAM).wdatep = ""
        facfse.wprestCCAM(wmaxLignCCAM).wdetaildent = ""
        facfse.wprestCCAM(wmaxLignCCAM).wactiviteCCAM = activite
        facfse.wprestCCAM(wmaxLignCCAM).wassociationCCAM = ""
        facfse.wprestCCAM(wmaxLignCCAM).wDonneesCCAM = ""
        facfse.wprestCCAM(wmaxLignCCAM).wextensionCCAM = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(1) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(2) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(3) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(4) = ""

        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMC(1) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMC(2) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMC(3) = ""
        facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMC(4) = ""

        facfse.wprestCCAM(wmaxLignCCAM).wphasetraitementCCAM = phase

        ' With en_AME the qualifier starts as N. It is replaced by a space further down when CC11
        ' returns 2.
        If en_AME Then facfse.wprestCCAM(wmaxLignCCAM).wqualifdep = "N"

        ' For an unknown act, the grouping code comes from CCAM_RecupCodeRegroupementHR using the
        ' code alone. Otherwise the activity and date are used as well.
        If acteInconnu Then
            facfse.wprestCCAM(wmaxLignCCAM).wregroupementCCAM = CCAM_RecupCodeRegroupementHR(pActe)
        Else
            facfse.wprestCCAM(wmaxLignCCAM).wregroupementCCAM = CCAMmod.CCAM_RecupCodeRegroupement(pActe, activite, CDate(datePrestation))

        End If
        ' Compatible modifiers are fetched for the current date, not for datePrestation, and are
        ' passed to the Z and Y checks.
        tbtemp = mControlesCCAM.getModificateursCompatibles(Now, facfse.wprestCCAM(wmaxLignCCAM).wacteCCAM, facfse.wprestCCAM(wmaxLignCCAM).wactiviteCCAM)


        ' Both ini options write modAMO(1), so when both are on and both pass, Y is written last
        ' and replaces Z. msgerreur receives the label found by modificateur_autoriseCCAM. And
        ' evaluates both calls even when the first returns False.
        If GetPrivateProfileint("options", "modificateurz", 0, tcecini) = 1 Then
            If modificateur_autoriseCCAM("Z", msgerreur) And RC3(tbtemp, "Z", msgerreur) Then
                facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(1) = "Z"
            End If
        End If
        If GetPrivateProfileint("options", "modificateury", 0, tcecini) = 1 Then
            If modificateur_autoriseCCAM("Y", msgerreur) And RC3(tbtemp, "Y", msgerreur) Then
                facfse.wprestCCAM(wmaxLignCCAM).wmodCCAM.modAMO(1) = "Y"
            End If
        End If

        If Not acteInconnu Then
            prixreference = CCAMmod.CCAM_RecupMontant(pActe, activite, phase, CDate(datePrestation), False)
            ' A typed amount equal to the reference price is stored as -1, and the final loop
            ' replaces it with the computed base; any other amount is forced through flag 1. An
            ' unknown act always forces the amount, and also forces the base and unit price to the
            ' CCAM_RecupMontantHR value through flags 2 and 3.
            If prixreference = montant Then
                facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(1) = False
                facfse.wprestCCAM(wmaxLignCCAM).wmontantpaye = -1
            Else
                facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(1) = True
                facfse.wprestCCAM(wmaxLignCCAM).wmontantpaye = montant
            End If

        Else
            prixreference = CCAM_RecupMontantHR(pActe)
            facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(1) = True
            facfse.wprestCCAM(wmaxLignCCAM).wmontantpaye = montant
        End If

        mControlesCCAM.InitTableauControlesDansWork(wmaxLignCCAM, False)
        facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(0) = False

        If Not acteInconnu Then
            facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(2) = False
            facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(3) = False
        Else
            facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(2) = True
            facfse.wprestCCAM(wmaxLignCCAM).wbaseremb = prixreference
            facfse.wprestCCAM(wmaxLignCCAM).wdonneeforcee(3) = True
            facfse.wprestCCAM(wmaxLignCCAM).wprixunitaire = prixreference
        End If


        BC1_LigneWork(situcps(situec).Fields(12), wmaxLignCCAM, CDate(datePrestation))
        CalculBaseTauxRembW_140_CCAM(wmaxLignCCAM, CDate(datePrestation))
        cas = CC11(datePrestation, facfse.wprestCCAM(wmaxLignCCAM).wacteCCAM)
        If cas = 2 Then
            facfse.wprestCCAM(wmaxLignCCAM).wqualifdep = " "
        End If
        ' Recomputes all rows, not only the new one. Rows holding -1, or not forced, take
        ' wbaseremb as the paid amount and wbaserembhorsforfait as the personal amount. Forced
        ' rows copy their paid amount into the personal amount. Example: a new row at the
        ' reference price stores -1, receives wbaseremb here, and has flag 1 cleared.
        For indi = 1 To wmaxLignCCAM
            '  - si 1ere saisie ou enchainement montant 0
            '  - on met la base de remb a jour conformement aux prix de reference de cette carte

            If facfse.wprestCCAM(indi).wmontantpaye = -1 Then

                facfse.wprestCCAM(indi).wmontantpaye = facfse.wprestCCAM(indi).wbaseremb
                facfse.wprestCCAM(indi).wmontantpersonnelpresta = facfse.wprestCCAM(indi).wbaserembhorsforfait
                facfse.wprestCCAM(indi).wdonneeforcee(1) = False
            Else


                If facfse.wprestCCAM(indi).wdonneeforcee(1) = False Then

                    facfse.wprestCCAM(indi).wmontantpaye = facfse.wprestCCAM(indi).wbaseremb
                    facfse.wprestCCAM(indi).wmontantpersonnelpresta = facfse.wprestCCAM(indi).wbaserembhorsforfait
                Else
                    facfse.wprestCCAM(indi).wmontantpersonnelpresta = facfse.wprestCCAM(indi).wmontantpaye
                End If

            End If
        Next indi

        Return True

    End Function


End Module
