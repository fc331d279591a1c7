' Builds the list of bank labels and writes payment-return lines into an export file for Ag2035.
' An ini flag read by getLibellesBanques picks the source of the bank labels: the Ag2035 system
' table, read through loadbanqueag2035, or the local banque table. loadbanqueag2035 also fills the
' module array codbqe with each bank's code, at the same index as its label in the returned list.
' exporterLigneRetourVersAg2035 formats one return line as a comma-separated record, looks up the
' name of the file the payment arrived in, and can mark the source row as processed.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Drawing.Printing
Imports DAO

Partial Module mag2035

    ''' <summary>
    ''' Opens an Access file through ADODB when the path ends in MDB, and otherwise opens it through
    ''' DAO with the FoxPro 2.0 driver. Every early exit still returns res, which was assigned to
    ''' the function result at the start. So a failure returns whatever labels were already read, or
    ''' an empty list.
    ''' </summary>
    Private Function loadbanqueag2035() As List(Of String)
        Dim res As New List(Of String)
        loadbanqueag2035 = res
        Dim X As Short
        Dim libbqe As String
        Dim bdag2035 As DAO.Database
        Dim i As Short
        Dim bd As ADODB.Connection
        Dim rs As ADODB.Recordset
        libbqe = ""
        bd = New ADODB.Connection
        rs = New ADODB.Recordset
        If varag2035b <> "" Then
            If VB.Right(VB.UCase(varag2035b), 3) = "MDB" Then
                bd = OuvrirBaseAg7(varag2035b)
                If bd Is Nothing Then
                    MsgBox("Impossible d'ouvrir le fichier  " & varag2035b & vbCrLf & "Vérifiez s'il n'a pas été supprimé ou déplacé." & vbCrLf & "Les banques émettrices ne correspondront pas à celles de votre comptabilité.", MsgBoxStyle.Critical, "Attention")
                    Cursor.Current = Cursors.Default
                    Exit Function
                End If
                Try
                    i = 0
                    ' The SQL filters on cle = 'BQE' here. The FoxPro branch below reads every row
                    ' and filters inside its loop.
                    rs.Open("select * from agfsys where cle = 'BQE' order by libelle", bd)
                    Do While Not rs.EOF
                        If Not IsDBNull(rs.Fields("libelle").Value) Then
                            libbqe = Trim(rs.Fields("libelle").Value)
                        Else
                            ' A null label becomes spaces as long as the previous label, or an
                            ' empty string if it is the first row. The entry is still added, so
                            ' labels and codes keep their matching positions.
                            libbqe = LSet("", Len(libbqe))
                        End If
                        res.Add(libbqe)
                        ' Grows codbqe one slot ahead while keeping earlier codes, so codbqe(i)
                        ' matches res(i).
                        ReDim Preserve codbqe(i + 1)
                        codbqe(i) = videsinull(rs.Fields("code"))
                        i = i + 1
                        ' DoEvents keeps the UI responsive while long bank lists are read.
                        System.Windows.Forms.Application.DoEvents()
                        rs.MoveNext()
                    Loop
                    rs.Close()
                    bd.Close()
                Catch ex As Exception
                    MsgBox(" Erreur " & ex.Message & ". Impossible de charger les banques depuis Ag2035!", MsgBoxStyle.Critical, "Attention")
                    If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
                    If bd.State <> ADODB.ObjectStateEnum.adStateClosed Then bd.Close()
                    X = -1
                    Exit Function
                End Try
                Exit Function
            End If
            ' A non-MDB path must exist on disk before the FoxPro driver is used.
            If Dir(varag2035b) = "" Then
                MsgBox("Impossible de trouver le fichier  " & varag2035b & "  vérifiez s'il n'a pas été supprimé ou déplacé." & vbLf & vbCr & "Les banques émettrices ne correspondront pas à celles de votre comptabilité. ", MsgBoxStyle.Critical, "Attention")
                Cursor.Current = Cursors.Default
                Exit Function
            End If
            Try
                i = 0
                ' Drops the last ten characters of the configured path and opens the rest as the
                ' FoxPro database.
                bdag2035 = UpgradeSupport.DAODBEngine_definst.OpenDatabase(Left(varag2035b, Len(varag2035b) - 10), False, False, "FoxPro 2.0;")
                tb2035 = bdag2035.OpenRecordset("select * from agfsys order by libelle", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If Not (tb2035.BOF And tb2035.EOF) Then
                    tb2035.MoveFirst()
                    Do While Not tb2035.EOF
                        ' Rows of every kind are read, so only those whose cle is BQE become
                        ' banks.
                        If tb2035.Fields("cle").Value = "BQE" Then
                            If Not IsDBNull(tb2035.Fields("libelle").Value) Then
                                libbqe = Trim(tb2035.Fields("libelle").Value)
                            Else
                                libbqe = LSet("", Len(libbqe))
                            End If
                            res.Add(libbqe)
                            ReDim Preserve codbqe(i + 1)
                            codbqe(i) = videsinull(tb2035.Fields("code"))
                            i = i + 1
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        tb2035.MoveNext()
                    Loop
                End If
                tb2035.Close()
                tb2035 = Nothing
                bdag2035.Close()
                bdag2035 = Nothing
            Catch ex As Exception
                If X <> -1 Then
                    ' Error 3051 is shown as an open Ag2035 session. Any other error gets a
                    ' generic message.
                    Select Case Err.Number
                        Case 3051
                            MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf & "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
                        Case Else
                            MsgBox(" Erreur " & ex.Message & ". Impossible de charger les banques depuis Ag2035.", MsgBoxStyle.Critical, "Attention")
                    End Select
                End If
                If Not (bdag2035 Is Nothing) Then
                    bdag2035.Close()
                    bdag2035 = Nothing
                End If
                tb2035 = Nothing
                X = -1
                Exit Function
            End Try
            Exit Function
        End If
        ' Reached only when varag2035b is empty, which gives an empty list.
        X = -1
        Return res
    End Function

    ''' <summary>
    ''' retourne les banques enregistrées dans lienag2035 
    ''' (si le lien est activé) ou bien dans la table Banque de transcam.
    ''' </summary>
    Public Function getLibellesBanques() As List(Of String)
        Dim res As New List(Of String)
        ' Ini value lienag2035 = 1 sends the request to Ag2035. Any other value, including a
        ' missing key (default 0), reads the local banque table.
        If GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
            Return loadbanqueag2035()
        Else
            sqlstr = "select * from banque order by nom"
            Dim tb As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (tb.EOF And tb.BOF) Then
                tb.MoveFirst()
                While Not tb.EOF
                    ' Blank or null names are skipped, so the list holds only non-empty names
                    ' ordered by nom.
                    If videsinull(tb.Fields("nom")) <> "" Then
                        res.Add(tb.Fields("nom").Value)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    tb.MoveNext()
                End While
            End If
            tb.Close()
            tb = Nothing
            Return res
        End If
    End Function

    ''' <summary>
    ''' Writes one line to file number 3, which the caller must already have open. Nothing is
    ''' written unless regleAMO is numeric. When marquertraités is 6, the matching retourpaiements
    ''' row is flagged "T".
    ''' </summary>
    Public Sub exporterLigneRetourVersAg2035(ByVal ligne As structures_publiques_fse.ligneRetour, ByVal marquertraités As Short)
        Dim optionRspAg2035 As Integer
        Dim rstrp As DAO.Recordset = Nothing
        Dim strident As String = ""

        optionRspAg2035 = GetPrivateProfileint("general", "optionrspag", 0, tcecini)

        Dim doss2, modreg, nrd, catdu, cledos, dos, typmnt, regamc, comp, refcoll, nofact, modefact As String
        Dim typrgt, codsit, montfact, regle, exo, provi As String

        typrgt = ""
        modreg = ""
        codsit = ""
        comp = ""
        cledos = ""
        exo = ""
        provi = ""
        catdu = ""
        regle = ""
        regamc = ""
        doss2 = ""
        typmnt = ""
        regamc = ligne.regleAMO
        ' cledos is COMP when the AMO amount is zero and CPAM otherwise. The AMC amount is added
        ' to the total only when both amounts are numeric.
        If IsNumeric(regamc) Then
            If regamc = 0 Then
                cledos = "COMP"
            Else
                cledos = "CPAM"
            End If
            If IsNumeric(ligne.regleAMC) And IsNumeric(regamc) Then
                regamc = Microsoft.VisualBasic.Compatibility.VB6.Format(CDbl(regamc) + CDbl(ligne.regleAMC), "######.00")
            Else
                regamc = Microsoft.VisualBasic.Compatibility.VB6.Format(CDbl(regamc), "######.00")
            End If
            ' Forces a dot as decimal separator whatever the locale. For example, AMO 12.5 plus
            ' AMC 7.5 gives "20,00" under French settings, which becomes "20.00".
            Mid(regamc, Len(regamc) - 2, 1) = "."

            dos = ligne.dateSoins
            codsit = "90"
            typrgt = "9"
            exo = "9000"

            '-- Chercher la banque de réception
            If ligne.idsel <> 0 Then
                If Not (rstrp Is Nothing) Then
                    rstrp.Close()
                    rstrp = Nothing
                End If
                rstrp = bdd.OpenRecordset("select * from retourpaiements left join reception_arl on retourpaiements.identrsp=reception_arl.rec_code where retourpaiements.ident=" & Trim(Str(ligne.idsel)) & " order by retourpaiements.ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rstrp.EOF And rstrp.BOF Then
                    strident = ""
                Else
                    strident = Left(videsinull(rstrp.Fields("rec_nom_fichier")), 8)
                End If
            End If

            ' optionrspag chooses what the record carries. Options 0 and 1 put "FSE" plus the FSE
            ' number in provi, leaving a bare "0" unchanged. Option 1 adds the file name in
            ' brackets to doss2. Options 2 and 3 put the file name in provi. Option 3 adds the FSE
            ' number to doss2. When a row was found, option 3 rebuilds doss2 from the stored
            ' patient name and creation FSE number.
            Select Case optionRspAg2035
                Case 0
                    If ligne.numFse <> "0" Then
                        provi = "FSE" & ligne.numFse
                    Else
                        provi = ligne.numFse
                    End If
                    doss2 = ligne.patient & " " & ligne.prenom
                Case 1
                    If ligne.numFse <> "0" Then
                        provi = "FSE" & ligne.numFse
                    Else
                        provi = ligne.numFse
                    End If
                    doss2 = ligne.patient & " " & ligne.prenom & " (" & strident & ")"
                Case 2
                    provi = Left(strident, 8)
                    doss2 = ligne.patient & " " & ligne.prenom
                Case 3
                    provi = Left(strident, 8)
                    doss2 = ligne.patient & " " & ligne.prenom
                    If ligne.numFse <> "0" Then
                        doss2 = doss2 & " (FSE" & ligne.numFse & ")"
                        If Not (rstrp Is Nothing) AndAlso Not rstrp.EOF Then
                            doss2 = videsinull(rstrp.Fields("nompatient")) & " " & videsinull(rstrp.Fields("prenompatient")) & " (FSE " & Trim(Str(zerosinull(rstrp.Fields("fsecreation"))))
                        End If
                    End If
            End Select

            ' The last field is 2 for type "E" lines and 1 for every other type.
            If ligne.type = "E" Then
                typmnt = 2
            Else
                typmnt = 1
            End If

            ' Options 1 and 3 keep the description that their case built.
            If optionRspAg2035 <> 1 And optionRspAg2035 <> 3 Then doss2 = ligne.patient & " " & ligne.prenom

            comp = "0"
            modreg = "A"
            catdu = "REG"
            nrd = "1.0"

            montfact = "0.00"
            nofact = " "

            modefact = ""
            refcoll = " "

            ' Inverts the sign of the amount text. "20.00" becomes "-20.00", and "-3.00" becomes
            ' "3.00".
            If Left(regamc, 1) <> "-" Then
                regamc = "-" & regamc
            Else
                regamc = Right(regamc, Len(regamc) - 1)
            End If

            ' Fields are cut to fixed widths, and text fields are quoted. The field before typmnt
            ' is left empty.
            PrintLine(3, dos & ",""" & Left(codsit, 2) & """,""" & Left(typrgt, 1) & """," & Left(regamc, 10) & "," _
            & Left(comp, 3) & ",""" & Left(doss2, 36) & """,""" & Left(provi, 8) & """,""" & Left(modreg, 1) _
            & """,""" & Left(catdu, 8) & """," & Left(montfact, 10) & ",""" & Left(exo, 4) & """,""" & Left(Trim(cledos), 8) & """," & Left(nrd, 8) & ",""" & Left(nofact, 1) _
            & """,""" & Left(regle, 8) & """,""" & Left(modefact, 1) _
            & """,""" & Left(refcoll, 1) & """,,""" & Left(typmnt, 1) & """")
        End If

        ' Marking needs an open, non-empty recordset. That exists only when regleAMO was numeric,
        ' idsel was nonzero and a row matched.
        If marquertraités = 6 Then
            If Not (rstrp Is Nothing) AndAlso Not rstrp.EOF Then
                rstrp.Edit()
                rstrp.Fields("retourtraite").Value = "T"
                rstrp.Update(1, False)
            End If
        End If

        ' Closes the lookup recordset on every path that opened it.
        If Not (rstrp Is Nothing) Then
            rstrp.Close()
            rstrp = Nothing
        End If

    End Sub

End Module
