' Hands out per-identifier batch numbers kept in the numlot table and signs the stored invoice
' selected in the ListeFS grid. RecupNoLot keeps a numeric counter from 1 to 999, while
' RecupNoLotDRE keeps a three-letter counter advanced by IncrementerNoLotDRE, and both reach their
' row through OuvrirNumLot. SignerFSEUnique moves the shared rsfse recordset to the selected
' invoice, signs it and its associated invoice, and may then sign the practitioner's other pending
' desynchronised invoices. Option Compare Text makes the string comparisons below ignore case.
Option Compare Text
Imports System.Threading
Imports DAO

Partial Class SignFSE
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the substring either way; the message only warns when the last four characters of
    ''' the extract lack the end marker, e.g. Mid("x&lt;#F&gt;",1,5) passes silently.
    ''' </summary>
    Public Function midjc(ByVal entree As String, ByVal debut As Long, ByVal lentree As Long) As String
        midjc = Mid(entree, debut, lentree)
        If InStr(Strings.Right(midjc, 4), "<#F>", CompareMethod.Text) = 0 Then
            MsgBox("Erreur dans la facture pas de #F a la fin : " & entree)
            Return midjc
        End If
    End Function

    ''' <summary>
    ''' The query parameter carries identps, so the value needs no quoting; the empty name makes the
    ''' QueryDef temporary, and a dynaset is opened so callers can Edit and AddNew.
    ''' </summary>
    Private Function OuvrirNumLot(ByVal identps As String) As DAO.Recordset
        Dim qd As DAO.QueryDef
        qd = base_envoi.CreateQueryDef("", "PARAMETERS pidentps Text ( 255 ); SELECT DISTINCTROW numlot.* From numlot WHERE (((numlot.identps)=[pidentps]))")
        qd.Parameters("pidentps").Value = identps
        OuvrirNumLot = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    ''' <summary>
    ''' The caller's recordset is reused while it sits on the same identps (compared without case)
    ''' and is reopened otherwise; it is left open afterwards for the next call.
    ''' </summary>
    Function RecupNoLot(ByVal identps As String, ByRef rs As DAO.Recordset) As Short
        On Error GoTo L0
        If rs Is Nothing Then
            rs = OuvrirNumLot(identps)
        Else
            If rs.EOF Then
                rs = OuvrirNumLot(identps)
            Else
                If rs("identps").Value <> identps Then
                    rs.Close()
                    rs = Nothing
                    rs = OuvrirNumLot(identps)
                End If
            End If
        End If
        ' No row yet for this identifier, so one is created with the counter at 1.
        If rs.EOF Then
            rs.AddNew()
            rs("identps").Value = identps
            rs("derniernolot").Value = 1
            RecupNoLot = rs("derniernolot").Value
            rs.Update()
        Else
            rs.Edit()
            ' A null counter counts as 0; past 999 it wraps, so 999 becomes 1000 and then 1.
            rs("derniernolot").Value = NullDonneZero(rs("derniernolot")) + 1
            If rs("derniernolot").Value > 999 Then rs("derniernolot").Value = 1
            RecupNoLot = rs("derniernolot").Value
            rs.Update()
        End If
        Exit Function
L0:
        ' On error the function returns its default of 0.
        erreur("Erreur dans la fonction RecupNoLot")
    End Function

    ''' <summary>
    ''' Unlike RecupNoLot, this opens and closes its own recordset on each call.
    ''' </summary>
    Function RecupNoLotDRE(ByVal identps As String) As String
        On Error GoTo L0
        Dim rs As DAO.Recordset
        rs = OuvrirNumLot(identps)
        If rs.EOF Then
            rs.AddNew()
            rs("identps").Value = identps
            ' A new row starts the numeric counter at 0, so a later RecupNoLot call on it yields
            ' 1.
            rs("derniernolot").Value = 0
            rs("derniernolotDRE").Value = "AAA"  ' premier
            RecupNoLotDRE = rs("derniernolotDRE").Value
            rs.Update()
        Else
            rs.Edit()
            ' A null or empty letter counter restarts at AAA instead of being incremented.
            If NullDonneVide(rs("derniernolotDRE")) = "" Then
                rs("derniernolotDRE").Value = "AAA"
                RecupNoLotDRE = rs("derniernolotDRE").Value
            Else
                rs("derniernolotDRE").Value = IncrementerNoLotDRE(rs("derniernolotDRE").Value)
                RecupNoLotDRE = rs("derniernolotDRE").Value
            End If
            rs.Update()
        End If
        rs.Close()
        rs = Nothing
        Exit Function
L0:
        ' The check covers a failure that happens before the recordset has been opened.
        If Not rs Is Nothing Then rs.Close()
        erreur("Erreur dans la fonction RecupNoLotDRE")
    End Function

    ''' <summary>
    ''' Works on ASCII codes 65 to 90 (A to Z), with the third letter changing fastest: AAZ gives
    ''' ABA, AZZ gives BAA and ZZZ gives AAA. Only the first three characters are read, and lotprec
    ''' is not modified.
    ''' </summary>
    Public Function IncrementerNoLotDRE(ByRef lotprec As String) As String
        ' incremente le no de lot alphabetique de AAA a ZZZ puis revient a AAA
        Dim l As Short
        Dim d As Short
        Dim c As Short
        If Len(lotprec) < 3 Then
            IncrementerNoLotDRE = "AAA"
        Else
            l = Asc(Mid(lotprec, 3, 1))
            c = Asc(Mid(lotprec, 2, 1))
            d = Asc(Mid(lotprec, 1, 1))
            l += 1
            If l > 90 Then
                c += 1
                l = 65
            End If
            If c > 90 Then
                d += 1
                c = 65
            End If
            If d > 90 Then
                d = 65
                c = 65
                l = 65
            End If
            IncrementerNoLotDRE = Chr(d) & Chr(c) & Chr(l)
        End If
    End Function

    ''' <summary>
    ''' Returns -1 when the selected invoice, and its associated one if any, were signed, and 0
    ''' otherwise or on error.
    ''' </summary>
    Function SignerFSEUnique() As Short

        On Error GoTo L0
        Dim asignerstocke As Boolean
        Dim autresigne As Boolean
        Dim rssigne As DAO.Recordset
        Dim rsassocie As DAO.Recordset
        Dim numfse As Integer
        Dim reponse As Integer
        Dim tempo As Integer
        Dim t As String
        Dim s As String

        Me.Cursor = Cursors.WaitCursor
        numfse = 0

        ' The first cell of the selected row holds the SDES_CODE; Val and Format "0" turn it into
        ' integer text for the FindFirst criterion.
        rsfse.FindFirst("SDES_CODE = " & Format(Val(ListeFS.Rows(ListeFS.SelectedRows(0).Index).Cells(0).Value), "0"))

        ' A type D invoice already flagged as signed is treated as desynchronised and goes through
        ' SecuriserFactureStockee instead of a fresh signature.
        If rsfse("SDES_FSE_SIGNEE").Value And rsfse("SDES_TYPE_FSE").Value = "D" Then

            numfse = rsfse("SDES_CODE").Value
            ' ON SIGNE LA FSE
            asignerstocke = SecuriserFactureStockee(bdd, "stockage", rsfse("SDES_CODE").Value)
            If asignerstocke Then
                numfse = 0
                ' When both are set, the associated FSE takes precedence over the associated DRE.
                If NullDonneZero(rsfse("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    numfse = NullDonneZero(rsfse("SDES_NO_FSE_ASSOCIEE"))
                Else
                    If NullDonneZero(rsfse("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        numfse = NullDonneZero(rsfse("SDES_NO_DRE_ASSOCIEE"))
                    End If
                End If
                If numfse <> 0 Then
                    rssigne = bdd.OpenRecordset("select SDES_CODE, SDES_TYPE_FSE, SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numfse, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not rssigne.EOF Then
                        If rssigne("SDES_FSE_SIGNEE").Value And rssigne("SDES_TYPE_FSE").Value = "D" Then
                            ' ET LA DRE AUSSI
                            asignerstocke = SecuriserFactureStockee(bdd, "stockage", numfse)
                        End If
                    End If
                    rssigne.Close()
                    rssigne = Nothing
                End If

                ' RECHERCHE S'IL EXISTE D'AUTRE FSE ENCORE DESYNCHRONISEE
                t = "select * from Stockage_DES where SDES_FSE_SIGNEE=true AND SDES_TYPE_FSE='D' AND SDES_CODE_PRATICIEN=" & Trim(Str(rsfse("SDES_CODE_PRATICIEN").Value))
                rssigne = bdd.OpenRecordset(t, DAO.RecordsetTypeEnum.dbOpenDynaset)

                ' BOF and EOF both true means the query returned no rows, so the prompt is
                ' skipped.
                If rssigne.EOF And rssigne.BOF Then
                Else
                    reponse = MsgBox("Il existe d'autres factures désynchronisées non signées" & vbNewLine & "Voulez-vous les signer maintenant ?", MsgBoxStyle.YesNo, "TransCAM")
                    If reponse = vbYes Then
                        Do While Not rssigne.EOF
                            s = "general"
                            t = "tempoSignatureFseMs"
                            ' The delay is reread from the ini file for each invoice; 0 or a
                            ' missing key means no pause.
                            tempo = GetPrivateProfileint(s, t, 0, tcecini)
                            If tempo > 0 Then Thread.Sleep(tempo) ' donne une antériorité à la première facture désynchronisée
                            numfse = rssigne("SDES_CODE").Value

                            'facture stockee
                            autresigne = SecuriserFactureStockee(bdd, "stockage", rssigne("SDES_CODE").Value)
                            ' A failure here only skips this invoice's associated one; it does not
                            ' change the function's result.
                            If autresigne Then
                                numfse = 0
                                If NullDonneZero(rssigne("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                                    numfse = NullDonneZero(rssigne("SDES_NO_FSE_ASSOCIEE"))
                                Else
                                    If NullDonneZero(rssigne("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                                        numfse = NullDonneZero(rssigne("SDES_NO_DRE_ASSOCIEE"))
                                    End If
                                End If
                                If numfse <> 0 Then
                                    rsassocie = bdd.OpenRecordset("select SDES_CODE, SDES_TYPE_FSE, SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numfse, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                                    If Not rsassocie.EOF Then
                                        If rsassocie("SDES_FSE_SIGNEE").Value And rsassocie("SDES_TYPE_FSE").Value = "D" Then
                                            ' ET LA DRE AUSSI
                                            autresigne = SecuriserFactureStockee(bdd, "stockage", numfse)
                                        End If

                                    End If
                                    rsassocie.Close()
                                    rsassocie = Nothing

                                End If
                            End If
                            rssigne.MoveNext()
                        Loop

                    End If

                End If
                rssigne.Close()
                rssigne = Nothing

            End If
        End If

        ' Unsigned invoices of types E, I, S or G get a real signature, where a nonzero
        ' SignerFSEStockee result counts as success.
        If rsfse("SDES_FSE_SIGNEE").Value = 0 And (rsfse("SDES_TYPE_FSE").Value = "E" Or rsfse("SDES_TYPE_FSE").Value = "I" Or rsfse("SDES_TYPE_FSE").Value = "S" Or rsfse("SDES_TYPE_FSE").Value = "G") Then

            numfse = rsfse("SDES_CODE").Value
            ' ON SIGNE LA FSE
            asignerstocke = SignerFSEStockee(bdd, "stockage", rsfse("SDES_CODE").Value) <> 0
            If asignerstocke Then
                numfse = 0
                If NullDonneZero(rsfse("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    numfse = NullDonneZero(rsfse("SDES_NO_FSE_ASSOCIEE"))
                Else
                    If NullDonneZero(rsfse("SDES_NO_DRE_ASSOCIEE")) <> 0 Then
                        numfse = NullDonneZero(rsfse("SDES_NO_DRE_ASSOCIEE"))
                    End If
                End If
                If numfse <> 0 Then
                    rssigne = bdd.OpenRecordset("select SDES_FSE_SIGNEE from Stockage_DES where SDES_CODE=" & numfse, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not rssigne.EOF Then
                        ' The associated invoice is signed only if it is not yet flagged as
                        ' signed; when already signed, the result of the first signature stands.
                        If Not rssigne("SDES_FSE_SIGNEE").Value Then
                            ' ET LA DRE AUSSI
                            asignerstocke = SignerFSEStockee(bdd, "stockage", numfse) <> 0
                        End If
                    End If
                    rssigne.Close()
                    rssigne = Nothing
                End If
            End If

        End If

        ' asignerstocke stays False when neither branch applied, and numfse is then 0; after a
        ' failed signature numfse holds the code that failed, either the selected invoice or its
        ' associated one.
        If asignerstocke = False Then
            Me.Cursor = Cursors.Default
            MsgBox("La facture N° " & numfse & " n'a pas été signée.", vbExclamation, "TransCAM")
            Return 0
        End If
        Me.Cursor = Cursors.Default
        Return (-1)

' Any runtime error restores the cursor and reports failure as 0.
L0:
        Me.Cursor = Cursors.Default
        erreur("Impossible de signer la facture")
        Return 0
    End Function

End Class
