' RC9 runs a two-stage check through the FISISV_SRT routines, using the shared gsvmotcle buffer
' for both input and output. Stage one sends the act and activity codes, queries zone "CCAM-40a"
' for the reference date, and reads back a group whose first item must be "O". Only then does
' stage two send the approval with the act and activity codes and run a control on zone "C-Radio".
' Because gsvmotcle is reused, each stage clears its fields before adding new ones, and the order
' of AjouterChamp calls sets the field order.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mControlesCCAM
    Public Structure tForcages
        Dim Wligne As Integer
        Dim controle As Integer
        Dim libelle As String
        Dim Regle As String
        Dim Forcable As Boolean
        Dim CC_Force As Boolean
        Dim CC_nbPrestas As Short
        Dim CC_Prestas() As Short
    End Structure

    Public Function RC9(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As String, ByRef agrementradio As String) As Boolean

        Dim RC9reussi As Boolean
        Dim E As Integer
        ' A 10000-character buffer receives the returned structure, and its size matches the
        ' length passed to FISISV_RecupStruct.
        Dim Texte As New VB6.FixedLengthString(10000)

        'Ancienne Regle, Les verification doit se faire sur les donnes et plus sur les codes
        E = FISISV_SRT_CommencerZoneEntree
        TrapSSVError(E)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3101
        gsvmotcle.AjouterChamp(CodeActe)
        gsvmotcle.AjouterChamp(codeactivite)
        E = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

        TrapSSVError(E)

        Dim zone As String = "CCAM-40a"
        ' DateReference is late-bound and must expose a text property; it is sent as an
        ' eight-digit year-month-day string.
        Dim Data As String = VB6.Format(DateReference.text, "yyyymmdd")
        E = FISISV_SRT_ConsulterDonnee(zone, Data)

        ' The result is read back only when TrapSSVError with a second argument of 0 returns 0.
        ' Otherwise stage one yields False.
        If TrapSSVError(E, 0) = 0 Then
            E = FISISV_RecupStruct(0, Texte.Value, 10000)
            gsvmotcle.Buffer = Texte.Value

            ' After loading the buffer, the group type must be 3116 and its first item must be
            ' "O"; any other combination gives False.
            If gsvmotcle.TypeDeGroupe = 3116 Then
                If gsvmotcle.Item(0) = "O" Then
                    RC9 = True
                Else
                    RC9 = False
                End If
            Else
                RC9 = False
            End If

        Else
            RC9 = False
        End If

        'Regle de controle 9 : Prescription N°2 - 3
        If RC9 = True Then
            E = FISISV_SRT_CommencerZoneEntree
            TrapSSVError(E)

            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3240
            gsvmotcle.AjouterChamp(agrementradio)
            gsvmotcle.AjouterChamp(CodeActe)
            gsvmotcle.AjouterChamp(codeactivite)
            E = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
            TrapSSVError(E)

            'envoie pour le C-Radio
            zone = "C-Radio"
            Data = VB6.Format(DateReference.text, "yyyymmdd")
            E = FISISV_SRT_ControlerDonnees(zone, Data)
            TrapSSVError(E)

            ' Stage two passes only when FISISV_SRT_ControlerDonnees returns 0.
            If E = 0 Then
                RC9reussi = True
            Else
                RC9reussi = False
            End If
        Else
            ' When stage one does not answer "O", stage two is skipped and the function reports
            ' success.
            RC9reussi = True
        End If

        ' The value returned is RC9reussi, not the value assigned to RC9 during stage one.
        Return RC9reussi

    End Function

    Public Structure tModificateurs
        Dim code_modificateur As String
        Dim libelle_modificateur As String
    End Structure

    ''' <summary>
    ''' Returns 0 when Option2 on frmdetailCCAM is checked and 1 otherwise.
    ''' </summary>
    Function detlieuexecdetail() As Short
        If frmdetailCCAM.Option2.Checked = True Then
            detlieuexecdetail = 0
        Else
            detlieuexecdetail = 1
        End If

    End Function
End Module
