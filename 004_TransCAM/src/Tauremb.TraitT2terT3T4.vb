Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb

    '--------------------------------------------------------------------------
    ' Recherche du taux et du  justificatif sécu du commentaire t2
    ' retour 1 : Ok  / négatif : Erreur
    '--------------------------------------------------------------------------
    Public Function traitt2ter(ByRef t2tregimpat As Object, ByRef t2ttyps As Object, ByRef t2tcc As Object, ByRef t2tald As Object, ByRef t2tacc As Object, ByRef t2tdate As Object, ByRef t2tpresta As Object, ByRef t2tspecia As Object, ByRef tauxt2ter As Object, ByRef tauxcomt2ter As Object, ByRef justt2ter As Object) As Short

        ' VB6.Format(t2tcc, "00000") pads the code to five digits. For example, 900 becomes
        ' "00900", so the special scheme is "0" and the CFE code is "0900". For 12345, they are
        ' "1" and "2345".
        Dim t2tregspe As New VB6.FixedLengthString(1)
        Dim t2tcfe As New VB6.FixedLengthString(4)

        ' régime spé +annexe
        t2tregspe.Value = Microsoft.VisualBasic.Left(VB6.Format(t2tcc, "00000"), 1)
        ' code cfe
        t2tcfe.Value = Microsoft.VisualBasic.Right(VB6.Format(t2tcc, "00000"), 4)

        ' t2tregimpat is an Object, so these cases compare it as a number. Any scheme not listed
        ' drops to Case Else, which also goes to traittgen.
        Select Case t2tregimpat

            ' Gén
            Case 1, 2, 10, 90

                Dim retourt2 As Short
                retourt2 = Tauremb.traittgen(t2tregimpat, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
                traitt2ter = retourt2
                Exit Function

                ' Mutalise
            Case 9

                ' ALD
                Select Case t2tregspe.Value
                    ' Salariés agricoles
                    Case "1", "2", "3"
                        ' Salaried agricultural workers must have a long-term illness flag. An
                        ' empty value or anything other than "O" or "N" returns -12.
                        If t2tald = "" Then
                            tauxt2ter = 0
                            justt2ter = 0
                            traitt2ter = -12  ' dossier A L D manquant 
                            Exit Function
                        End If
                        Select Case t2tald
                            ' patho de longue durée
                            Case "O"
                                tauxt2ter = 100
                                justt2ter = CShort(4) 'Justificatif patho de longue durée
                                traitt2ter = 1 'Retour avec fin de trt pour pbon Mutalise
                                Exit Function
                                ' patho non longue durée
                            Case "N"
                                ' 2eme volet du traitement Mutalise
                                ' On enlève ce volet (traité au POG) (OTLm 5262)
                                Exit Select
                            Case Else
                                tauxt2ter = 0
                                justt2ter = 0
                                traitt2ter = -12  ' dossier A L D manquant 
                                Exit Function

                        End Select
                        ' autres salariés
                    Case "0"
                        Exit Select
                    Case Else
                        tauxt2ter = 0
                        justt2ter = 0
                        traitt2ter = -7  'régime sécu inconnu
                        Exit Function

                End Select

                ' 1er volet du traitement Mutalise
                Select Case t2tcfe.Value
                    ' dev durable
                    Case "0900"
                        Select Case t2tpresta
                            Case "B"
                                ' In every branch of this block, the rate plus the complementary
                                ' rate equals 100. For example, 70 + 30 and 65 + 35.
                                tauxt2ter = 70 'Base
                                tauxcomt2ter = 30
                                justt2ter = CShort(0)
                                traitt2ter = 1
                                Exit Function
                                ' Sous controle médical
                            Case "SNG", "PHA", "PH1", "CPH", "UPH", "ORC" _
                             , "ORP", "VAG", "VEH"
                                tauxt2ter = 100
                                tauxcomt2ter = 0
                                justt2ter = CShort(0)
                                traitt2ter = 1
                                Exit Function
                                ' 65%
                            Case "PH7", "PH4", "MX7"
                                tauxt2ter = 65
                                tauxcomt2ter = 35
                                justt2ter = CShort(0)
                                traitt2ter = 1
                                Exit Function
                                ' PHN
                            Case "PHN"
                                ' A rate of -1 marks PHN, while the status is still 1. Callers
                                ' must read the rate's sign apart from the status code.
                                tauxt2ter = -1
                                tauxcomt2ter = 0
                                justt2ter = CShort(0)
                                traitt2ter = 1
                                Exit Function
                                ' Tous les autres actes
                            Case Else
                                tauxt2ter = 75
                                tauxcomt2ter = 25
                                justt2ter = CShort(0)
                                traitt2ter = 1
                                Exit Function

                        End Select
                        ' dev durable HP
                    Case "0901"
                        Select Case t2tpresta
                            ' PHN
                            Case "PHN"
                                tauxt2ter = -1
                                tauxcomt2ter = 0
                                justt2ter = CShort(5)  'Justificatif sous controle medical
                                traitt2ter = 1
                                Exit Function
                                ' Tous les autres actes : 100%
                            Case Else
                                tauxt2ter = 100
                                tauxcomt2ter = 0
                                justt2ter = CShort(5) 'Justificatif sous controle medical
                                traitt2ter = 1
                                Exit Function
                        End Select
                        ' dev durable HP
                    Case "0902", "0903", "0904"
                        Select Case t2tpresta
                            ' 65% du tarif SS
                            Case "PH4"
                                tauxt2ter = 65
                                tauxcomt2ter = 35
                                justt2ter = CShort(5) ' Acte sous controle medical
                                traitt2ter = 1 'Retour avec fin de trt pour pbon Mutalise
                                Exit Function
                                ' PHN non remboursé
                            Case "PHN"
                                tauxt2ter = -1
                                tauxcomt2ter = 0
                                justt2ter = CShort(5) ' Acte sous controle medical
                                traitt2ter = 1 'Retour avec fin de trt pour pbon Mutalise
                                Exit Function
                                ' 100 % du tarif SS
                            Case Else
                                tauxt2ter = 100
                                tauxcomt2ter = 0
                                justt2ter = CShort(5)    ' Acte sous controle medical
                                traitt2ter = 1 'Retour avec fin de trt pour pbon Mutalise
                                Exit Function
                        End Select
                    ' On error exits, only the rate and the supporting code are cleared.
                    ' tauxcomt2ter keeps the value it was passed.
                    Case Else
                        tauxt2ter = 0
                        justt2ter = 0
                        traitt2ter = -7   ' Régime sécu inconnu
                        Exit Function

                End Select


                ' Mutex, RTL, Agortel, MMI, MVE, R2M, RTE, NHP, SMEREP, MDM, RBM, RSI, CNAMTS
            Case 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                Dim retourt2 As Short
                ' Passing 1 in place of the caller's scheme makes these schemes go through
                ' traittgen's handling of scheme 1.
                retourt2 = Tauremb.traittgen(1, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
                traitt2ter = retourt2

                ' Autres
            Case Else

                Dim retourt2 As Short
                retourt2 = Tauremb.traittgen(t2tregimpat, t2ttyps, t2tcc, t2tald, t2tacc, t2tdate, t2tpresta, t2tspecia, tauxt2ter, tauxcomt2ter, justt2ter)
                traitt2ter = retourt2
        End Select


    End Function

    '------------------------------------------------------------------------------
    ' traitement du commentaire t3
    '------------------------------------------------------------------------------

    Public Function traitt3(ByRef t3regimpat As Object, ByRef t3typs As Object, ByRef t3cc As Object, ByRef t3dateremb As Object, ByRef t3presta As Object, ByRef tauxt3 As Object, ByRef justt3 As Object) As Short
        ' If neither flag is "O", nothing is assigned, so the function returns 0 and the outputs
        ' keep their incoming values.
        If Strfse.facfse.ident.matfse = "O" Or Strfse.facfse.ident.acctfse = "O" Then
            tauxt3 = 100
            justt3 = CShort(0)  ' 0 = pas de justif
            traitt3 = 1

            Exit Function

        Else

        End If

    End Function


    ' traitement commentaire 35
    ' ACTEXO= commentaire 35 
    ' retour tauxt31 et justt31
    ' traitexo : pour tester la présence du code 8 dans la colonne 2 du fichier traitexo reçu via transcam

    Public Function traitt35(ByRef t35regimpat As Object, ByRef t35typs As Object, ByRef t35cc As Object, ByRef t35dateremb As Object, ByRef t35presta As Object, ByRef t35actexo As Object, ByRef t35traitexo As Object, ByRef tauxt35 As Object, ByRef justt35 As Object) As Short

        ' The act-exemption flag is checked first, so it wins over t35traitexo. An existing
        ' non-zero supporting code is kept rather than overwritten.
        If t35actexo = "O" Then
            tauxt35 = 100
            If justt35 = 0 Then
                justt35 = CShort(1) 'Acte exonèrant
            End If
            traitt35 = 1
            Exit Function
        ElseIf t35traitexo = "O" Then
            tauxt35 = 100
            If justt35 = 0 Then
                justt35 = CShort(3) ' 438 ÉVÉNEMENT EXCEPTIONNEL
            End If
            traitt35 = 1
            Exit Function
        Else

            '   traitement terminé : le pbon ne sera pas exo.

        End If

    End Function



    ' traitement commentaire 36
    ' NAIS= date naissance dans le commentaire36
    ' retour via tauxt36 et justt36

    Public Function traitt36(ByRef t36regimpat As Object, ByRef t36typs As Object, ByRef t36cc As Object, ByRef t36dateremb As Object, ByRef datnaist36 As Object, ByRef t36presta As Object, ByRef t36trentej As Object, ByRef tauxt36 As Object, ByRef justt36 As Object) As Short

        'Vérif que la personne a été nommée dans la liste des agents 
        'prioritaire (coche dans le nouveau cadre de saisie accueil)
        'et que le champ Entrée en vigueur = O (Oui)
        If t36trentej = "O" And Formsoin.actserie.CheckState = CheckState.Checked Then
            ' Both conditions are required: the flag must be "O" and the box on Formsoin must be
            ' checked. Otherwise the function returns 0 and the outputs are untouched.
            tauxt36 = 100
            justt36 = CShort(3)
            traitt36 = 1
        Else
            '   traitement terminé : le pbon ne sera pas 36.18J
        End If

    End Function


    ' traitement du commentaire 37
    ' retour tauxt37 et justt37

    Public Function traitt37(ByRef t37regimpat As Object, ByRef t37typs As Object, ByRef t37cc As Object, ByRef t37dateremb As Object, ByRef t37presta As Object, ByRef codbudget As Object, ByRef tauxt37 As Object, ByRef justt37 As Object) As Short
        ' Returns 1 with the rate from prestadiv, or -8 when the service code has no row. When it
        ' is not found, justt37 is 0.
        Dim Sql As String

        ' Quotes are doubled so that the service code stays inside the SQL string literal. The
        ' code is trimmed before the lookup.
        Sql = "select * from prestadiv where codeprestation='" & Replace(Trim(t37presta), "'", "''") & "'"
        snapbase37 = accesbd32.bdd.OpenRecordset(Sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' A snapshot with no rows has EOF and BOF both True at once.
        If snapbase37.EOF And snapbase37.BOF Then
            tauxt37 = 0
            justt37 = 0 ' Pas de justificatif
            traitt37 = -8 '  Code pour pas dans prestadiv
            Exit Function

        Else

            ' If several rows match the code, only the first row is used.
            snapbase37.MoveFirst()
            ' Because of Option Compare Text, "n3" matches as well. Any other budget code reads
            ' the TRtheorAMPI column.
            If codbudget = "N3" Then
                tauxt37 = snapbase37.Fields("TRtheorAMPIN3").Value
                justt37 = CShort(0)
                traitt37 = 1
            Else
                tauxt37 = snapbase37.Fields("TRtheorAMPI").Value
                justt37 = CShort(0)
                traitt37 = 1
            End If
        End If

    End Function

    '------------------------------------------------------------------------------------
    ' traitement commentaire t4
    ' si la prestation est ORT, TO, Z, K, KE, KC, D ou DC
    '   on teste si COEFFK > ou = 60 : on remplace le code commentaires par 36 et le justif par 3
    '------------------------------------------------------------------------------------

    Public Function traitt4(ByRef t4regimpat As Object, ByRef t4typs As Object, ByRef t4cc As Object, ByRef t4dateremb As Object, ByRef t4presta As Object, ByRef t4coeffk As Object, ByRef tauxt4 As Object, ByRef justt4 As Object) As Short

        ' traitement terminé : traitt4 = 0 (par défaut)
        If t4presta = "ORT" Or _
        t4presta = "TO" Or _
        t4presta = "Z" Or _
        t4presta = "K" Or _
        t4presta = "KE" Or _
        t4presta = "KC" Or _
        t4presta = "D" Or _
        t4presta = "DC" Then
            ' 481 : COEFF K = 60

            If t4coeffk >= 60 Then
                ' Remplacement t4 par t36
                tauxt4 = 100
                justt4 = CShort(3) ' Autres circonstances reconnues par MSA et définies par délibération    
                traitt4 = 1
                Exit Function
            End If
        End If


    End Function

End Module
