' Derives tariff context codes for the current case and checks whether an act code is compatible
' with a CMU-C forfait code. The two context functions first split on whether the reference year
' is before 2017. They then read module-level state instead of parameters: contextetarifairePS
' reads fields 12 and 13 of situcps(situec) and vbcartecps.optioncoordination, and
' contextetarifaireBS reads Mutuelles and facfse.ident flags, so that state must be current when
' they are called. estCompatibleForfaitCMUC drives the FISISV_SRT calls in a fixed order: open an
' entry zone, fill it with a group holding both codes, then run the C-ForfaitCMU control for the
' act date.
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM

    ''' <summary>
    ''' Builds the code in layers: Fields(13) picks a group, Fields(12) picks a level, and the
    ''' coordination option picks between paired codes. Before 2017 only "O" counts as coordinated.
    ''' From 2017 "C" counts as well, and one group gives "C" its own codes.
    ''' </summary>
    Public Function contextetarifairePS(ByVal dateReference As DateTime) As String

        Dim contextetarifaire As String = ""
        ' Every path in this branch assigns a value, so a reference year of 2016 or earlier never
        ' returns an empty string.
        If dateReference.Year < 2017 Then
            'cps 2016: on fait simple
            contextetarifaire = "1"
            ' Format with "00" is applied to Fields(13) only here. The 2017 branch compares the
            ' field exactly as stored, so there it must already match two-character cases such as
            ' "02".
            Select Case Format(situcps(situec).Fields(13), "00")
                ' In this branch "21" shares the 11/10 outcome. From 2017 it moves to its own case
                ' with codes 13/12.
                Case "19", "36", "53", "54", "21"
                    Select Case situcps(situec).Fields(12)
                        'st etienne = id. modis / non modulable => 11
                        'nice = id. modis / non modulable => 11
                        Case "0"
                            contextetarifaire = "11"
                        ' Any level other than "0", including a blank one, gives "10".
                        Case Else
                            'autres cafs concernés = id. modis / modulable => 10
                            contextetarifaire = "10"
                    End Select
                Case Else
                    ' Levels 1 to 3 give the pairs 1/2, 4/5 and 7/8, with the coordinated code
                    ' first. Any other level, "0" included, falls to "9".
                    Select Case situcps(situec).Fields(12)
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O"
                                    contextetarifaire = "1"
                                Case Else
                                    contextetarifaire = "2"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O"
                                    contextetarifaire = "4"
                                Case Else
                                    contextetarifaire = "5"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O"
                                    contextetarifaire = "7"
                                Case Else
                                    contextetarifaire = "8"
                            End Select
                        Case Else
                            contextetarifaire = "9"
                    End Select
            End Select
        Else
            'PS 2017
            Select Case situcps(situec).Fields(13)
                Case "02", "20" 'marseille
                    ' Marseille table: level 0 gives 48, then 18/33, 23/38 and 28/43. The
                    ' non-coordinated code is always the coordinated one plus 15, and each level
                    ' adds 5. There is no Case Else, so a level outside 0 to 3 leaves the result
                    ' as "".
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "48"
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "18"
                                Case Else
                                    contextetarifaire = "33"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "23"
                                Case Else
                                    contextetarifaire = "38"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "28"
                                Case Else
                                    contextetarifaire = "43"
                            End Select
                    End Select
                ' Gives the same 11/10 split as before 2017, but "21" is no longer part of this
                ' group.
                Case "19", "36", "53", "54" 'moulin
                    'moulin Id.mdis = 10  st etienne = id.modis 11
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "11"
                        Case Else
                            contextetarifaire = "10"
                    End Select
                ' This is the only group where "C" and "O" differ. For example, level 1 gives 14
                ' for C, 17 for O and 32 otherwise, and level 3 gives 16, 27 and 42.
                Case "04", "07", "10", "11", "15", "16", "18", "41", "43", "44", "45", "46", "47", "48", "49", "69", "70", "77", "79" 'Marseille Versant France
                    'gestion interne à la caisse = NULL
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "47"
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "C"
                                    contextetarifaire = "14"
                                Case "O"
                                    contextetarifaire = "17"
                                Case Else
                                    contextetarifaire = "32"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "C"
                                    contextetarifaire = "15"
                                Case "O"
                                    contextetarifaire = "22"
                                Case Else
                                    contextetarifaire = "37"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "C"
                                    contextetarifaire = "16"
                                Case "O"
                                    contextetarifaire = "27"
                                Case Else
                                    contextetarifaire = "42"
                            End Select
                    End Select
                ' Uses the same layout as Marseille with shifted bases. The level-1 coordinated
                ' codes across groups run 17 (this group's "O" in the previous case), 18, 19, 20
                ' and 21, and the level-0 codes run 47 to 51 in the same order. For example, "22"
                ' at level 2 without coordination gives 25+15 = 40.
                Case "01", "22", "23" 'bouches du rhone, vaucluse, var
                    'gestion interne à la caisse = NULL
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "50"
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "20"
                                Case Else
                                    contextetarifaire = "35"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "25"
                                Case Else
                                    contextetarifaire = "40"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "30"
                                Case Else
                                    contextetarifaire = "45"
                            End Select
                    End Select
                ' Level 0 gives 49. The other levels follow the +5 per level and +15 for
                ' non-coordinated pattern from 19.
                Case "12"
                    'gestion interne à la caisse = NULL
                    'Options classique janvier 2016 à nov 2016
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "49"
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "19"
                                Case Else
                                    contextetarifaire = "34"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "24"
                                Case Else
                                    contextetarifaire = "39"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "29"
                                Case Else
                                    contextetarifaire = "44"
                            End Select
                    End Select
                    'Options classique Toulon Var Toulon = id mdis
                Case "21" 'Toulon Var Toulon
                    'gestion interne à la caisse = NULL
                    Select Case situcps(situec).Fields(12)
                        ' Level "0" gives 13. Any other level, blank included, gives 12.
                        Case "0" 'csscanb
                            contextetarifaire = "13"
                        Case Else 'code de cs
                            contextetarifaire = "12"
                    End Select
                ' Catches every code not listed above, including blank values and unpadded ones
                ' such as "2". Levels outside 0 to 3 still return "".
                Case Else 'autres cps
                    Select Case situcps(situec).Fields(12)
                        Case "0"
                            contextetarifaire = "51"
                        Case "1"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "21"
                                Case Else
                                    contextetarifaire = "36"
                            End Select
                        Case "2"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "26"
                                Case Else
                                    contextetarifaire = "41"
                            End Select
                        Case "3"
                            Select Case vbcartecps.optioncoordination.Value
                                Case "O", "C"
                                    contextetarifaire = "31"
                                Case Else
                                    contextetarifaire = "46"
                            End Select
                    End Select
            End Select
        End If

        'st etienne = id modis 11 ; nice = id modis 11 /tout dans un
        Return contextetarifaire

    End Function


    ''' <summary>
    ''' Returns "1" for any year before 2017. Otherwise it checks Mutuelles.choixcmusortant, then
    ''' Mutuelles.choixACS, then facfse.ident.topcmu, and the first flag that is set decides the
    ''' result.
    ''' </summary>
    Public Function contextetarifaireBS(ByVal dateReference As DateTime) As String

        Dim contextetarifaire As String

        If dateReference.Year < 2017 Then
            contextetarifaire = "1"
        Else
            ' This flag is tested first, so when both choixcmusortant and choixACS are true the
            ' result is "3", not "4". It also shares "3" with the final fallback, so a caller
            ' cannot tell those two cases apart.
            If Mutuelles.choixcmusortant Then
                contextetarifaire = "3"
            Else
                If Mutuelles.choixACS Then
                    contextetarifaire = "4"
                Else
                    ' This is read only when neither Mutuelles flag is set. It is the only route
                    ' to "2".
                    If facfse.ident.topcmu Then
                        contextetarifaire = "2"
                    Else
                        contextetarifaire = "3"
                    End If
                End If
            End If
        End If

        Return contextetarifaire

    End Function


    ''' <summary>
    ''' Returns True only when the C-ForfaitCMU control run on the act date reports 0 for this
    ''' act/forfait pair. DateReference is late-bound and must expose a text property that holds a
    ''' date.
    ''' </summary>
    Public Function estCompatibleForfaitCMUC(ByRef DateReference As Object, ByVal codeacte As String, ByVal codeforfait As String) As Boolean

        Dim objCritFo As New GroupeSV
        Dim joursajouter As Int32
        Dim strajout As String
        Dim dateacte8 As String


        ' The entry zone is opened before the group is built. CompleterZoneEntree then adds to
        ' this zone, and ControlerDonnees runs against what it contains.
        FISISV_SRT_CommencerZoneEntree()

        ' The group is cleared before its type is set, and codeacte is added before codeforfait.
        objCritFo.SupprimerChamps()
        objCritFo.TypeDeGroupe = 3260
        objCritFo.AjouterChamp(codeacte)
        objCritFo.AjouterChamp(codeforfait)
        FISISV_SRT_CompleterZoneEntree(objCritFo.Buffer, objCritFo.Taillebuffer)

        strajout = "C-ForfaitCMU"
        ' The date text is reformatted as eight digits, year-month-day, for example 20170315,
        ' before it goes with the control name.
        dateacte8 = VB6.Format(DateReference.text, "yyyymmdd")
        joursajouter = FISISV_SRT_ControlerDonnees(strajout, dateacte8)

        ' The raw result goes to TrapSSVError with -1 and an empty string before it is tested.
        TrapSSVError(joursajouter, -1, String.Empty)

        ' Only 0 counts as compatible. Any other returned value gives False.
        Return joursajouter = 0

    End Function

End Module
