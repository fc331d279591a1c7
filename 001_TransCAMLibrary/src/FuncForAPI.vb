' Builds a display table of care sheets from the DAO recordset that getFeuillesDeSoins returns for
' the given selection options. LoadFSE walks the records once and turns each into a row of seven
' strings: code and sheet type, lot, sender, patient, social security number, date and status
' label. Option Compare Text makes every string comparison here case-insensitive, so the Select
' Case branches also match lower-case codes.
Option Compare Text

Imports DAO
Imports Teleservices.fonctionsCommunes

Public Module FuncForAPI

    ''' <summary>
    ''' Returns one inner list per record, in recordset order. An empty recordset gives an empty
    ''' outer list. Every branch below adds exactly one string per column, so each row always has
    ''' seven entries, and callers can index the columns by position.
    ''' </summary>
    Public Function LoadFSE(optionsSelectionFse As structures_publiques_fse.optionsSelectionFseStr) As List(Of List(Of String))
        Dim nblignes As Integer
        Dim charstatfse, str2, suite, tf As String
        Dim rsfse As Recordset

        charstatfse = ""
        suite = ""
        tf = ""
        str2 = ""

        rsfse = getFeuillesDeSoins(optionsSelectionFse)

        Dim tableauResultatsFse As New List(Of List(Of String))
        ' The loop relies on the MoveNext at the end of each pass. Without it the first record
        ' would be read forever.
        While Not rsfse.EOF
            ' Ajoute une ligne vide au tableau des resultats des fse 
            ' avant le chargement
            tableauResultatsFse.Add(New List(Of String))
            ' The mode character is used twice. It goes straight into the code and lot columns,
            ' and it also picks a suffix that is shown after the patient name.
            charstatfse = getModeFse(rsfse)

            Select Case charstatfse
                Case "T" : suite = " (Test)"
                Case "D" : suite = " (Démo)"
                Case Else : suite = ""
            End Select

            ' Any value other than "2" or "3" is labelled FSE.
            Select Case NullDonneZero(rsfse.Fields("SDES_TYPE_FACTURE"))
                Case "2" : tf = "DRE"
                Case "3" : tf = "FAC"
                Case Else : tf = "FSE"
            End Select
            ' Worked example: code 123, mode "T" and invoice type 3 give "123T/FAC", followed by
            ' whatever getCodeAssocieFse returns.
            tableauResultatsFse.Last.Add(rsfse.Fields("SDES_CODE").Value & charstatfse & "/" & tf & getCodeAssocieFse(rsfse))

            If InStr(1, "//TODO//", "TLA") = 0 Then
                ' A non-zero lot number is shown as lot, mode, then "/" and the ARL lot. The DRE
                ' ARL lot is used instead when ENV_ARL_NO_LOT is not positive. For example, lot
                ' 45, no mode, ARL lot 0 and DRE lot 7 give "45/7". A lot of zero leaves the
                ' column empty.
                If NullDonneZero(rsfse.Fields("SDES_NO_LOT")) <> 0 Then
                    If NullDonneZero(rsfse.Fields("ENV_ARL_NO_LOT")) > 0 Then
                        tableauResultatsFse.Last.Add(NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & charstatfse & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT")))
                    Else
                        tableauResultatsFse.Last.Add(NullDonneZero(rsfse.Fields("SDES_NO_LOT")) & charstatfse & "/" & NullDonneVide(rsfse.Fields("ENV_ARL_NO_LOT_DRE")))
                    End If
                Else
                    tableauResultatsFse.Last.Add("")
                End If
            Else
                tableauResultatsFse.Last.Add(videsinull(rsfse.Fields("SDES_NO_SERIE_TLA")))
            End If

            ' The sender column is the practitioner name followed by the emitter number in
            ' parentheses.
            tableauResultatsFse.Last.Add(rsfse.Fields("nomps").Value & " (" & rsfse.Fields("sdes_no_emetteur").Value & ")") ' expediteur 
            tableauResultatsFse.Last.Add(Trim(videsinull(rsfse.Fields("SDES_NOMPATIENT"))) & " " & Trim(videsinull(rsfse.Fields("SDES_PRENOMPATIENT"))) & suite) 'patient
            tableauResultatsFse.Last.Add(NullDonneVide(rsfse.Fields("SDES_NOSECU"))) '  no secu
            ' A null care date gives an empty string. Otherwise the stored value is added in its
            ' string form.
            If IsDBNull(rsfse.Fields("SDES_DATFSE").Value) Then
                tableauResultatsFse.Last.Add("") 'date soins
            Else
                tableauResultatsFse.Last.Add(rsfse.Fields("SDES_DATFSE").Value)
            End If

            str2 = ""

            ' An unknown type code falls back to "?". It still takes the non-TLA status path
            ' below.
            Select Case rsfse.Fields("SDES_TYPE_FSE").Value
                Case "I" : str2 = "Non Séc."
                Case "S" : str2 = "Sans Vitale"
                Case "T" : str2 = "TLA"
                Case "E" : str2 = "Sécurisé"
                Case "D" : str2 = "Désync."
                Case "G" : str2 = "Dégradé"
                Case Else : str2 = "?"
            End Select

            ' TLA sheets get labels built from their own state fields. All other sheets use a
            ' precedence chain: cancelled first, then ARL received, then in transmission, then
            ' transmission requested, then signed, and finally not signed. The first flag that is
            ' true decides the label.
            If str2 = "TLA" Then
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    tableauResultatsFse.Last.Add("TLA / Annulée")
                Else
                    ' In state 0, a load count of 0 means not yet loaded and any other count means
                    ' reload. In state 1, a count of exactly 1 means loaded and any other count
                    ' means reloaded. Any other state shows "To do".
                    Select Case NullDonneZero(rsfse.Fields("SDES_ETAT_TLA"))
                        Case 0S
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 0 Then
                                tableauResultatsFse.Last.Add("TLA / A Charger")
                            Else
                                tableauResultatsFse.Last.Add("TLA / A Recharger")
                            End If

                        Case 1S
                            If NullDonneZero(rsfse.Fields("SDES_NB_CHARG_TLA")) = 1 Then
                                tableauResultatsFse.Last.Add("TLA / Chargée")
                            Else
                                tableauResultatsFse.Last.Add("TLA / Rechargée")
                            End If

                        Case Else
                            tableauResultatsFse.Last.Add("TLA / To do")
                    End Select
                End If
            Else
                ' Cancellation is tested before the ARL flags. A cancelled sheet therefore never
                ' shows Transmise or Refusée. Among cancelled sheets, "manually handled" takes
                ' priority over "to be handled manually".
                If rsfse.Fields("SDES_ANNULEE").Value Then
                    If rsfse.Fields("SDES_TRAITEMAN").Value Then
                        tableauResultatsFse.Last.Add(str2 & " / Traitée manuellement")
                    Else
                        If rsfse.Fields("SDES_ATRAITERMAN").Value Then
                            tableauResultatsFse.Last.Add(str2 & " / A traiter manuellement")
                        Else
                            tableauResultatsFse.Last.Add(str2 & " / Annulée")
                        End If
                    End If
                Else
                    ' Once an ARL has been received, the accepted flag alone decides between
                    ' Transmise and Refusée.
                    If rsfse.Fields("SDES_ARL").Value Then
                        If rsfse.Fields("SDES_ACCEPTEE").Value Then
                            tableauResultatsFse.Last.Add(str2 & " / Transmise")
                        Else
                            tableauResultatsFse.Last.Add(str2 & " / Refusée")
                        End If
                    Else
                        If rsfse.Fields("SDES_TRANSMISE").Value Then
                            tableauResultatsFse.Last.Add(str2 & " / Trans. en cours")
                        Else
                            If rsfse.Fields("SDES_TRANS_DEMANDEE").Value Then
                                tableauResultatsFse.Last.Add(str2 & " / Trans. demandée")
                            Else
                                If rsfse.Fields("SDES_FSE_SIGNEE").Value Then
                                    If rsfse.Fields("SDES_TYPE_FSE").Value = "D" Then
                                        'S'il s'agit d'une FSE prête à signer en differentiel (transmise par radiologue) , on l'affiche en prête à partir
                                        tableauResultatsFse.Last.Add(str2 & " / Pré-signée")
                                    Else
                                        ' Because And evaluates both sides, the payment check runs
                                        ' for every other signed sheet. It only changes the label
                                        ' when nomApplication is "TELTAREX".
                                        If Not structures_publiques_librairie.interface_librairie.fseValidePourTransmission(rsfse.Fields("SDES_CODE").Value) And nomApplication = "TELTAREX" Then
                                            tableauResultatsFse.Last.Add(str2 & " / Non Payée")
                                        Else
                                            tableauResultatsFse.Last.Add(str2 & " / Signée")
                                        End If
                                    End If
                                Else
                                    tableauResultatsFse.Last.Add(str2 & " / Non signée")
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            nblignes = nblignes + 1
            rsfse.MoveNext()
        End While
        ' The recordset is closed here only after every row has been copied, so the returned lists
        ' do not depend on it.
        rsfse.Close()

        Return tableauResultatsFse
    End Function

End Module
