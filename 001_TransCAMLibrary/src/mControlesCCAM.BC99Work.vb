' Sends a set of billing lines to an external rule engine and reads back the reimbursement bases
' it computes. An opening group carries the convention code and the executing fund. Each line from
' 1 to wmaxLignCCAM then adds three groups in a fixed order: act details, tariff context and unit
' price. The "C-Base" rule is applied only after every group is sent. Results are read back by
' line and written into facfse.wprestCCAM.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM
    Public Function BC99_Work(ByRef codeconvention As String, ByRef d As Date) As Boolean
        Dim i As Short
        ' The 10000-character buffer matches the size passed to FISISV_RecupStruct, so each
        ' returned structure must fit in it.
        Dim chrB As New VB6.FixedLengthString(10000)
        ' When situec is zero or negative, nothing is sent and the function returns False.
        If situec > 0 Then
            Dim messf As Integer, st As String
            messf = FISISV_SRT_CommencerZoneEntree()
            i = -1
            st = ""
            TrapSSVError(messf, i, st)
            ' Fields are cleared before each group, so the buffer holds only the group about to be
            ' sent.
            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3400
            gsvmotcle.AjouterChamp(codeconvention)
            gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
            messf = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            i = -1
            st = ""
            TrapSSVError(messf, i, st)
            For lignccam As Integer = 1 To wmaxLignCCAM
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3420
                gsvmotcle.AjouterChamp(Trim(CStr(lignccam)))
                ' The day is sent as yyyymmdd with four zeros appended.
                gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
                gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).lieuexec, "0"))
                gsvmotcle.AjouterChamp("")
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(lignccam).wacteCCAM)
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(lignccam).wactiviteCCAM)
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(lignccam).wphasetraitementCCAM)
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wmodCCAM.modAMO(1)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wmodCCAM.modAMO(2)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wmodCCAM.modAMO(3)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wmodCCAM.modAMO(4)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wassociationCCAM))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wremboursementexceptionnelCCAM))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(lignccam).wsupplementchargeCCAM))
                ' If the line has no executant identifier of its own, fields 8 and 9 of the
                ' situcps entry for situec are sent in its place.
                If Trim(saisiefse(indc).executantligne.numident) = "" Then
                    gsvmotcle.AjouterChamp(situcps(situec).Fields(8))
                    gsvmotcle.AjouterChamp(situcps(situec).Fields(9))
                Else
                    gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.numident))
                    gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.cleident))
                End If
                messf = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                i = -1
                st = ""
                TrapSSVError(messf, i, st)
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3470
                gsvmotcle.AjouterChamp(Trim(CStr(lignccam)))
                gsvmotcle.AjouterChamp(contextetarifairePS(d))
                gsvmotcle.AjouterChamp(contextetarifaireBS(d))
                messf = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                i = -1
                st = ""
                TrapSSVError(messf, i, st)
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3411
                gsvmotcle.AjouterChamp(Trim(CStr(lignccam)))
                ' The price is rounded to two decimals and sent in hundredths, so 12.5 is
                ' formatted as 12.50, giving 1250.
                gsvmotcle.AjouterChamp(Trim(CStr(CDbl(VB6.Format(facfse.wprestCCAM(lignccam).wprixunitaire, "###0.00")) * 100)))
                messf = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                i = -1
                st = ""
                TrapSSVError(messf, i, st)
            Next
            st = "C-Base"
            messf = FISISV_SRT_AppliquerRegle(st)
            i = 0
            st = ""
            TrapSSVError(messf, i, st)
            ' Results are read only when the rule returned 0; any other value gives False, and no
            ' line is updated.
            If messf = 0 Then
                For lignccam As Integer = 1 To wmaxLignCCAM
                    messf = FISISV_RecupStruct(lignccam - 1, chrB.Value, 10000)
                    ' The group's type comes back, or a negative code when there is none.
                    If messf < 0 Then
                        ' Returning here leaves the lines already read with their new values.
                        BC99_Work = False
                        Exit Function
                    End If
                    gsvmotcle.Buffer = chrB.Value
                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3421
                            ' When wdonneeforcee(2) is set, the existing wbaseremb is kept and
                            ' copied into wbaserembthAMO. Otherwise, both values come from the
                            ' result. Returned amounts are in hundredths, so 2500 becomes 25.
                            If Not facfse.wprestCCAM(lignccam).wdonneeforcee(2) Then
                                facfse.wprestCCAM(lignccam).wbaseremb = Val(gsvmotcle(1)) / 100
                                facfse.wprestCCAM(lignccam).wbaserembthAMO = Val(gsvmotcle(3)) / 100
                            Else
                                facfse.wprestCCAM(lignccam).wbaserembthAMO = facfse.wprestCCAM(lignccam).wbaseremb
                            End If
                            facfse.wprestCCAM(lignccam).wbaserembhorsforfait = Val(gsvmotcle(2)) / 100
                        ' Groups of type 3531 are accepted but change nothing.
                        Case 3531
                    End Select
                Next lignccam
                BC99_Work = True
            Else
                BC99_Work = False
            End If
        Else
            BC99_Work = False
        End If
    End Function
End Module
