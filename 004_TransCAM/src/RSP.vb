' Parses a fixed-width return file of payment, rejection and report records and stores its content
' through DAO in tables of base_envoi. RSPTraiteRSP cuts the text into records and hands each one
' to trtetiq, which dispatches on the first three characters. Header and invoice records only fill
' this module's Public fields. The payment and rejection records after them read those fields when
' a row is written, so record order in the file matters. Idents pass between records through
' RSPident261 and RSPident294, and a 990 total triggers updbdtotal's reconciliation. Option
' Compare Text makes every string comparison, Select Case included, case-insensitive.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module RSP
    'Creation : 04/02/2005
    'Modif : 21/02/2005
    Public rsListeErreur As DAO.Recordset
    Public Buffer As InterfaceSSV.SSVBloc
    ''' <summary>
    ''' desti is set by record 040, NoLot by 080 or 102, and nofact by 100 or 102. They persist
    ''' across records, so each payment or rejection row uses the values of the latest such record.
    ''' </summary>
    Public Resultat, desti, NoLot, nofact As String
    Public bderr As DAO.Database
    Public dynerr, snaperr As DAO.Recordset
    ''' <summary>
    ''' Written by majrsbd and updbdm as datecreation and dernieredate. RSPTraiteRSP sets it to Now
    ''' and record 070 replaces it with the file's own date. A failed open in updbdm250 or updbdm261
    ''' resets it to Now.
    ''' </summary>
    Public datefic As Date
    Public RSPassure As String
    ''' <summary>
    ''' Record 210/212/216 stores these dates as mm/dd/yyyy text or as an empty string, and the row
    ''' writers reorder them to dd/mm/yyyy. Records 198, 199 and 262 empty RSPdateprescription.
    ''' </summary>
    Public RSPnompatient, RSPprenompatient, RSPdateprescription As String
    ''' <summary>
    ''' Record 000 sets regime, caisse and centre, which default to runs of zeros for codes outside
    ''' its list. RSPemetteur is characters 6 to 19 of that record.
    ''' </summary>
    Public RSPdatedessoins, RSPdatefinsoins, RSPregime, RSPcaisse, RSPcentre, RSPemetteur As String 'remplacer par emetteur le 18/02/2005
    Public RSParchivage, RSPdevise, RSPmandataire As String
    ''' <summary>
    ''' Set by record 071, or to Date.FromOADate(0) when that record carries no date.
    ''' </summary>
    Public RSPdatecomptable As Date
    Public RSPlibellevir1 As String
    Public RSPlibellevir2 As String
    Public RSPpayeur As String
    Public RSPtyperetour As String
    Public RSPlieuexecution As String
    Public RSPcomplementfacture As String
    Public RSPlot As String
    Public RSPdatecreationlot As String
    Public RSPtypefacturePS As String
    Public RSPdatefacturation As String
    Public RSPtraitementAMC As String
    Public RSPNatureass As String
    Public RSPimmatass As String
    Public RSPcleimmatass As String
    Public RSPnomass As String
    Public RSPnomusageass As String
    Public RSPprenomass As String
    Public RSPNIRindiv As String
    Public RSPcleNIRindiv As String
    Public RSPbendnaiss As String
    Public RSPbenrnaiss As String
    Public RSPbennom As String
    Public RSPbenprenom As String
    Public RSPbenunitegest As String
    ''' <summary>
    ''' Passed as the amount argument to updbdm262 when a 262 record is handled.
    ''' </summary>
    Public RSPmontantforfait As Double
    ''' <summary>
    ''' Ident of the retourpaiements row added for the latest 261 record, which updbdm262 edits.
    ''' Record 103 resets it to 0.
    ''' </summary>
    Public RSPident261 As Long
    ''' <summary>
    ''' Ident of the latest ERREURS_RSP row added by updbdr, whose remarks a 295 record extends.
    ''' Record 103 resets it to 0.
    ''' </summary>
    Public RSPident294 As Long
    ''' <summary>
    ''' Read by RSPAfficherRejets to decide whether to offer the generation of cancellation DRE.
    ''' </summary>
    Public RSPdreannulagenere As Boolean
    Public RSPtabdre() As Integer
    ''' <summary>
    ''' Selects which 990 record is reconciled. With 580 or 576 it is the one whose characters 4 and
    ''' 5 are 03, and with 531 the one with 02.
    ''' </summary>
    Public RSPnorme As String
    ''' <summary>
    ''' Read from the configuration file in RSPTraiteRSP. Payment lines are written only when it is
    ''' empty or equals RSPmandataire, or, for 210, 250 and 261, when it equals
    ''' vbcartecps.bloc1cps.Fields(2).
    ''' </summary>
    Public wmandataire As String

    ''' <summary>
    ''' Fills the columns shared by most retourpaiements rows from the module's Public fields. The
    ''' caller must already have put rs in AddNew or Edit state and calls Update itself, because
    ''' majrsbd only assigns values. nofacture goes to fsecreation and ident_rsp to identRSP.
    ''' </summary>
    Public Sub majrsbd(ByRef rs As DAO.Recordset, ByVal nofacture As Integer, ByVal ident_rsp As Integer)
        rs.Fields("devise").Value = RSPdevise
        If DateDiff(DateInterval.Day, CDate(VB6.Format(datefic, "dd/mm/yyyy")), CDate("01/01/2000")) < 0 Then
            ' datecreation and dernieredate both take the file date as dd/mm/yyyy text.
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")
        Else
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")
        End If
        rs.Fields("fsecreation").Value = nofacture
        rs.Fields("nompatient").Value = Trim(Mmain.PrepareForSQL(RSPnompatient))
        rs.Fields("prenompatient").Value = Trim(Mmain.PrepareForSQL(RSPprenompatient))
        rs.Fields("facture").Value = Trim(NoLot)  'Facture en cours
        rs.Fields("remarques").Value = ""
        ' Str puts a leading space before a non-negative number, and Trim removes it, so 42 is
        ' stored as 42.
        rs.Fields("identRSP").Value = Trim(Str(ident_rsp)) ' Num Rsp
        rs.Fields("regimeemetteur").Value = RSPregime
        rs.Fields("caisseemetteur").Value = RSPcaisse
        rs.Fields("centreemetteur").Value = RSPcentre
        ' An error while setting numeroemetteur is ignored, so the rest of the row is still
        ' filled.
        Try
            rs.Fields("numeroemetteur").Value = RSPemetteur
        Catch ex As Exception
            'aucun numero emmeteur
        End Try
        rs.Fields("archivage").Value = RSParchivage
        rs.Fields("destinataire").Value = desti
        ' IsDate on a Date value is true, so datecomptable is written on every call, including the
        ' zero OLE date left by a 071 record that had no date.
        If IsDate(RSPdatecomptable) Then rs.Fields("datecomptable").Value = RSPdatecomptable
        rs.Fields("libellevir1").Value = RSPlibellevir1
        rs.Fields("libellevir2").Value = RSPlibellevir2
        rs.Fields("payeur").Value = Mmain.videsinothing(RSPpayeur)
        rs.Fields("typeretour").Value = RSPtyperetour
        rs.Fields("lieuexecution").Value = RSPlieuexecution
        rs.Fields("complementfacture").Value = RSPcomplementfacture
        rs.Fields("lot").Value = RSPlot
        ' datecreationlot is written only for a non-empty, non-zero value that parses as a date.
        ' Record 102 keeps the previous value when its own is zero.
        If RSPdatecreationlot <> "000000" And RSPdatecreationlot <> "" And IsDate(RSPdatecreationlot) Then rs.Fields("datecreationlot").Value = RSPdatecreationlot
        rs.Fields("typefacturePS").Value = RSPtypefacturePS
        If IsDate(RSPdatefacturation) Then rs.Fields("datefacturation").Value = RSPdatefacturation
        rs.Fields("traitementAMC").Value = RSPtraitementAMC
        rs.Fields("Natureass").Value = RSPNatureass
        rs.Fields("immatass").Value = RSPimmatass
        rs.Fields("cleimmatass").Value = RSPcleimmatass
        rs.Fields("nomass").Value = Trim(Mmain.PrepareForSQL(RSPnomass))
        rs.Fields("nomusageass").Value = Trim(Mmain.PrepareForSQL(RSPnomusageass))
        rs.Fields("prenomass").Value = Trim(Mmain.PrepareForSQL(RSPprenomass))
        rs.Fields("NIRindiv").Value = RSPNIRindiv
        rs.Fields("cleNIRindiv").Value = RSPcleNIRindiv
        ' Reverses the six-character value before formatting, so 850612 becomes 12/06/85.
        rs.Fields("bendnaiss").Value = VB6.Format(Microsoft.VisualBasic.Right(RSPbendnaiss, 2) & "/" & Mid(RSPbendnaiss, 3, 2) & "/" & Microsoft.VisualBasic.Left(RSPbendnaiss, 2), "dd/mm/yyyy")
        rs.Fields("benrnaiss").Value = RSPbenrnaiss
        rs.Fields("bennom").Value = Trim(Mmain.PrepareForSQL(RSPbennom))
        rs.Fields("benprenom").Value = Trim(Mmain.PrepareForSQL(RSPbenprenom))
        rs.Fields("benunitegest").Value = RSPbenunitegest
    End Sub

    ''' <summary>
    ''' Appends one retourpaiements row for a 198 record, and for a 199 record whose amount and
    ''' characters 25 to 33 are all zero. Callers pass sup as an empty string, so the montantact
    ''' branch is taken; the S branch stores montant in montantsup instead. The comp columns are
    ''' zero.
    ''' </summary>
    Public Sub updbdm198(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        On Error GoTo L1
        Dim rs As DAO.Recordset

        rs = base_envoi.OpenRecordset("select * from retourpaiements", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)

        rs.AddNew()
        majrsbd(rs, nofacture, ident_rsp)
        rs.Fields("tpcomp").Value = 0
        rs.Fields("mtcomp").Value = 0
        rs.Fields("basecomp").Value = 0

        If sup <> "S" Then
            rs.Fields("montantact").Value = montant
            ' depense is characters 15 to 22 divided by 100, and mtamodemande is characters 6 to
            ' 13 divided by 100, both as two-decimal text. For example, 00012550 gives 125.50.
            rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 15, 8)) / 100, "######0.00")
            rs.Fields("mtamodemande").Value = Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("tcalsace").Value = "0"
            rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")
            ' Mid swaps month and day of the mm/dd/yyyy text, so 02/06/2005 is written as
            ' 06/02/2005. Records 198 and 199 empty RSPdateprescription before calling, so here
            ' the fallback to RSPdatefacturation is the branch taken.
            If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
            Else
                If RSPdatefacturation <> "" Then
                    rs.Fields("datedessoins").Value = RSPdatefacturation
                End If
            End If
        Else
            rs.Fields("montantsup").Value = montant
            If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
            Else
                If RSPdatefacturation <> "" Then
                    rs.Fields("datedessoins").Value = RSPdatefacturation
                End If
            End If
        End If

        ' Character 14 is copied to retourtraite only when it is P, R or D in either case. Other
        ' values leave the column unset.
        Select Case Mid(stri, 14, 1)
            Case "P", "R", "D"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1) 'montant de la part CAM 
            Case Else
        End Select
        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        rs.Close()
        rs = Nothing
        Exit Sub

' Any error drops this row. The error is logged and the recordset is closed.
L1:     Mmain.Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 198 non enregistrée")
        If Not rs Is Nothing Then rs.Close()
    End Sub

    'Creation : 19 Fevrier 2005
    'Modif : 21/02/2005
    Public Sub updbdm199(ByRef sup As String, ByVal montant As Double, ByVal nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        On Error GoTo L0
        Dim rs As DAO.Recordset

        rs = base_envoi.OpenRecordset("select * from retourpaiements", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)

        rs.AddNew()
        majrsbd(rs, nofacture, ident_rsp)
        ' tpcomp takes characters 6 to 13 as a whole number, while basecomp takes the same value
        ' divided by 100. For example, 00004500 gives 4500 and 45.
        rs.Fields("tpcomp").Value = Val(Mid(stri, 6, 8))
        rs.Fields("mtcomp").Value = montant
        rs.Fields("basecomp").Value = Val(Mid(stri, 6, 8)) / 100
        ' AMCDEST is characters 24 to 33 and IDENTAMC is characters 34 to 48, both trimmed.
        rs.Fields("AMCDEST").Value = Trim(Mid$(stri, 24, 10))
        rs.Fields("IDENTAMC").Value = Trim(Mid$(stri, 34, 15))

        If sup <> "S" Then
            rs.Fields("montantact").Value = montant
            rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("mtamcdemande").Value = Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("tcalsace").Value = "0"
            rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")
            If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
            Else
                If RSPdatefacturation <> "" Then
                    rs.Fields("datedessoins").Value = RSPdatefacturation
                End If
            End If
        Else
            If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
            Else
                If RSPdatefacturation <> "" Then
                    rs.Fields("datedessoins").Value = RSPdatefacturation
                End If
            End If
        End If

        ' P is kept, R is stored as S and D as E. Other letters leave retourtraite unset.
        Select Case Mid(stri, 14, 1)
            Case "P"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1)
            Case "R"
                rs.Fields("retourtraite").Value = "S" 'montant de la part CAM 
            Case "D"
                rs.Fields("retourtraite").Value = "E" 'montant de la part CAM
            Case Else
        End Select

        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        rs.Close()
        rs = Nothing
        Exit Sub

' On error nothing of this row is saved, and the log line names record 199.
L0:     Mmain.Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 199 non enregistrée")
        If Not rs Is Nothing Then rs.Close()
    End Sub

    'Creation : 19 Fevrier 2005
    'Modif : 23/02/2005
    Public Sub updbdm262(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        On Error GoTo L0
        Dim rs As DAO.Recordset
        Dim i As Integer

        rs = base_envoi.OpenRecordset("select * from retourpaiements where ident=" & RSPident261, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' With no matching row nothing is edited, and the recordset is just closed.
        If rs.EOF And rs.EOF Then
        Else
            rs.Edit()

            ' detlibelle is characters 11 to 90 and detperiode is character 113.
            rs.Fields("detlibelle").Value = Mid(stri, 11, 80)
            rs.Fields("detperiode").Value = Mid(stri, 113, 1)

            ' Characters 114 to 119 become xx/xx/xx when that text parses as a date; otherwise the
            ' raw six characters are stored. detfin does the same with characters 120 to 125.
            If IsDate(Mid(stri, 114, 2) & "/" & Mid(stri, 116, 2) & "/" & Mid(stri, 118, 2)) Then
                rs.Fields("detdeb").Value = Mid(stri, 114, 2) & "/" & Mid(stri, 116, 2) & "/" & Mid(stri, 118, 2)
            Else
                rs.Fields("detdeb").Value = Mid$(stri, 114, 6)
            End If

            If IsDate(Mid(stri, 120, 2) & "/" & Mid(stri, 122, 2) & "/" & Mid(stri, 124, 2)) Then
                rs.Fields("detfin").Value = Mid(stri, 120, 2) & "/" & Mid(stri, 122, 2) & "/" & Mid(stri, 124, 2)
            Else
                rs.Fields("detfin").Value = Mid$(stri, 120, 6)
            End If

            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        End If
        rs.Close()
        rs = Nothing
        Exit Sub

L0:     Mmain.Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 262 non enregistrée")
        If Not rs Is Nothing Then rs.Close()
    End Sub

    ''' <summary>
    ''' Appends a retourpaiements row for a 250 record. The signed amount goes to montantsup and
    ''' depense, and characters 8 to 17 go to detlibelle. The date handling matches updbdm198.
    ''' </summary>
    Public Sub updbdm250(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        Dim rs As DAO.Recordset
        Try
            rs = base_envoi.OpenRecordset("select * from retourpaiements", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            ' An error inside this block is swallowed with no log entry: the row is not saved, but
            ' the recordset is still closed.
            Try
                rs.AddNew()
                majrsbd(rs, nofacture, ident_rsp)
                rs.Fields("tpcomp").Value = 0
                rs.Fields("mtcomp").Value = 0
                rs.Fields("basecomp").Value = 0
                rs.Fields("montantsup").Value = montant
                rs.Fields("depense").Value = VB6.Format(montant, "######0.00")
                rs.Fields("tcalsace").Value = "0"
                rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")

                rs.Fields("detlibelle").Value = Mid(stri, 8, 10)

                If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
                Else
                    If RSPdatefacturation <> "" Then
                        rs.Fields("datedessoins").Value = RSPdatefacturation
                    End If
                End If

                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Catch ex As Exception
            End Try
            rs.Close()
            rs = Nothing
        Catch ex2 As Exception
            datefic = Now
        End Try
    End Sub

    ''' <summary>
    ''' Appends a retourpaiements row for a 261 record, with its amount in montantsup and depense
    ''' and characters 6 to 10 in detcodif. It then keeps the new row's ident in RSPident261 for a
    ''' later 262 record.
    ''' </summary>
    Public Sub updbdm261(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        Dim rs As DAO.Recordset
        Dim i As Integer
        Try
            rs = base_envoi.OpenRecordset("select * from retourpaiements", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            Try
                rs.AddNew()
                majrsbd(rs, nofacture, ident_rsp)
                rs.Fields("tpcomp").Value = 0
                rs.Fields("mtcomp").Value = 0
                rs.Fields("basecomp").Value = 0
                rs.Fields("montantsup").Value = montant
                rs.Fields("depense").Value = VB6.Format(montant, "######0.00")
                rs.Fields("tcalsace").Value = "0"
                rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")

                rs.Fields("detcodif").Value = Mid(stri, 6, 5)

                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Catch ex As Exception
                Mmain.Log("Erreur (" & ex.Message & ") ligne 261 non enregistrée")
                rs.Close()
                rs = Nothing
                Exit Sub
            End Try
            ' An append-only dynaset shows only the rows added through it, so MoveFirst lands on
            ' the row just saved and reads its ident.
            rs.MoveFirst()
            RSPident261 = rs.Fields("ident").Value
            rs.Close()
            rs = Nothing
        Catch ex2 As Exception
            datefic = Now
        End Try
    End Sub

    'modif le 06/02/2009 : le numéro de FSE peut être dans un autre code norme que 580... (allez savoir pourquoi)
    ' 580 non utilisé par certaines caisses et toutes les lignes dans la norme 576 ou 531
    Public Sub updbdm(ByVal sup As String, ByVal montant As Double, ByVal nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        Dim rs As DAO.Recordset
        Dim i As Integer

        Try
            rs = base_envoi.OpenRecordset("select * from retourpaiements", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            rs.AddNew()
            rs.Fields("devise").Value = RSPdevise
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")

            'modif le 21/02/2010, oblig de rajuster la longueur du Nolot : incohérence
            rs.Fields("fsecreation").Value = nofacture
            rs.Fields("nompatient").Value = Trim(Mmain.PrepareForSQL(RSPnompatient))
            rs.Fields("prenompatient").Value = Trim(Mmain.PrepareForSQL(RSPprenompatient))

            rs.Fields("facture").Value = Trim(NoLot) 'Facture en cours
            rs.Fields("remarques").Value = ""
            rs.Fields("identRSP").Value = Trim(Str(ident_rsp)) ' Num Rsp
            rs.Fields("regimeemetteur").Value = RSPregime
            rs.Fields("caisseemetteur").Value = RSPcaisse
            rs.Fields("centreemetteur").Value = RSPcentre
            Try
                rs.Fields("numeroemetteur").Value = RSPemetteur
            Catch ex As Exception
                'aucun numero emmeteur
            End Try

            rs.Fields("archivage").Value = RSParchivage
            rs.Fields("destinataire").Value = desti
            ' As in majrsbd, this test is true for any Date value.
            If IsDate(RSPdatecomptable) Then rs.Fields("datecomptable").Value = RSPdatecomptable
            rs.Fields("libellevir1").Value = RSPlibellevir1
            rs.Fields("libellevir2").Value = RSPlibellevir2
            rs.Fields("payeur").Value = Mmain.videsinothing(RSPpayeur)
            rs.Fields("typeretour").Value = RSPtyperetour
            rs.Fields("lieuexecution").Value = Mmain.videsinothing(RSPlieuexecution)
            rs.Fields("complementfacture").Value = RSPcomplementfacture
            rs.Fields("lot").Value = RSPlot
            ' Unlike majrsbd, datecreationlot is written whenever it is non-empty, datefacturation
            ' whenever it is not blank, and traitementAMC only when it is non-empty.
            If RSPdatecreationlot <> "" Then rs.Fields("datecreationlot").Value = RSPdatecreationlot
            rs.Fields("typefacturePS").Value = RSPtypefacturePS
            If Trim(RSPdatefacturation) <> "" Then rs.Fields("datefacturation").Value = RSPdatefacturation
            If RSPtraitementAMC <> "" Then rs.Fields("traitementAMC").Value = RSPtraitementAMC
            rs.Fields("Natureass").Value = Mmain.videsinothing(RSPNatureass)

            ' tpcomp is characters 99 to 101. Character 61 is the sign: P keeps the amounts and
            ' anything else negates them. mtcomp is characters 102 to 109 and basecomp characters
            ' 110 to 117, each divided by 100, so 00002000 with sign N gives -20.
            rs.Fields("tpcomp").Value = Val(Mid(stri, 99, 3))
            If Mid(stri, 61, 1) = "P" Then
                rs.Fields("mtcomp").Value = Val(Mid(stri, 102, 8)) / 100
                rs.Fields("basecomp").Value = Val(Mid(stri, 110, 8)) / 100
            Else
                rs.Fields("mtcomp").Value = -1 * Val(Mid(stri, 102, 8)) / 100
                rs.Fields("basecomp").Value = -1 * Val(Mid(stri, 110, 8)) / 100
            End If


            If sup <> "S" Then
                rs.Fields("montantact").Value = montant
                If Mid(stri, 61, 1) = "P" Then
                    ' depense comes from characters 78 to 85 and mtalsace from characters 91 to
                    ' 98. Both are divided by 100, signed by character 61, and stored as
                    ' two-decimal text.
                    rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 78, 8)) / 100, "######0.00")
                    rs.Fields("mtalsace").Value = VB6.Format(Val(Mid(stri, 91, 8)) / 100, "#####0.00")
                Else
                    rs.Fields("depense").Value = VB6.Format(-1 * Val(Mid(stri, 78, 8)) / 100, "######0.00")
                    rs.Fields("mtalsace").Value = VB6.Format(-1 * Val(Mid(stri, 91, 8)) / 100, "#####0.00")
                End If


                ' Val, then Str, then Trim turns characters 88 to 90 into a number without leading
                ' zeros, so 080 gives 80.
                rs.Fields("tcalsace").Value = Trim(Str(Val(Mid(stri, 88, 3))))
                ' Here each date is written on its own when the other is missing, with no fallback
                ' to RSPdatefacturation.
                If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
                Else
                    If RSPdateprescription <> "" Then
                        rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                    End If
                    If RSPdatedessoins <> "" Then
                        rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
                    End If
                End If
            Else
                ' In the S branch the dates are copied only when both are present.
                rs.Fields("montantsup").Value = montant
                If RSPdateprescription <> "" And RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Microsoft.VisualBasic.Mid(RSPdateprescription, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Microsoft.VisualBasic.Mid(RSPdatedessoins, 4, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 1, 2) & "/" & Microsoft.VisualBasic.Mid(RSPdatedessoins, 7, 4)
                Else
                    '19/06/2009 V1.20 : on ne récupère pas les dates du retour, pour les récupérer il faut les mettre 
                    '               dans la fiche de liaison, et il faut aussi les mettre à jour dans Muto
                End If
            End If

            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rs.Close()
            rs = Nothing
        Catch ex2 As Exception
            Mmain.Log("Erreur (" & ex2.Message & ") ligne de paiement non enregistrée")
            If Not rs Is Nothing Then rs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole input text, cuts it into records and passes each record to trtetiq.
    ''' widentnew returns the highest REC_CODE of reception_arl, or 0 when the table is empty or the
    ''' value is null. Every record is processed with widentnew + 1 as its identRSP. Returns True,
    ''' which as a Short is -1, on success, and 0 after an error, which is also shown in a message
    ''' box.
    ''' </summary>
    Public Function RSPTraiteRSP(ByVal entree As String, ByRef widentnew As Integer) As Short
        On Error GoTo L0

        Dim prefixe As String = ""
        Dim wresultat As String
        Dim lgp As Integer
        Dim i As Integer
        Dim res As Short
        Dim identRSP, nba, nbf As Short
        Dim path, sig As String
        Dim buf As New VB6.FixedLengthString(255)
        buf.Value = Space(255)
        Dim longueur As Integer

        'Lecture du mandataire depuis le fichier de configuration
        longueur = GetPrivateProfileString("RSP", vbcartecps.bloc1cps.Fields(2) & "mandataire01", "", buf.Value, 250, donfds.tcecini)
        wmandataire = Left(buf.Value, longueur)
        'Fin bloc lecture INI

        'ajout le 07/07/2006 recupération du numéro d'IRSP remontant dans la table de renvoi
        Dim rs As DAO.Recordset
        ' The highest code is read once before parsing starts, so all rows written from one input
        ' share the same identRSP.
        rs = base_envoi.OpenRecordset("select max(REC_CODE) as [maxcode] from reception_arl", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If (rs.EOF And rs.BOF) OrElse IsDBNull(rs.Fields("maxcode").Value) Then
            widentnew = 0
        Else
            widentnew = rs.Fields("maxcode").Value
        End If
        rs.Close()
        rs = Nothing
        'fin ajout le 07/07/2006 
        wresultat = ""
        res = 0
        nba = 0
        nbf = 0
        ' Default file date until a 070 record supplies one.
        datefic = Now
        ' Each @ ends a record, carriage returns and line feeds are dropped, and every other
        ' character is appended. While res is 0, a record is also cut at 128 characters. An input
        ' with no @ is therefore read as 128-character records until one record sets a non-zero
        ' level.
        For i = 1 To Len(entree)
            If Mid(entree, i, 1) = "@" Then
                ' Two consecutive @, or an @ right after a 128-character cut, pass an empty
                ' string. That string lands in the Case Else of trtetiq and only adds an ERREUR
                ' line to prefixe.
                trtetiq(wresultat, prefixe, res, nba, nbf, widentnew + 1)
            Else
                If Mid(entree, i, 1) = Chr(13) Or Mid(entree, i, 1) = Chr(10) Then
                    wresultat = wresultat
                Else
                    wresultat = wresultat & Mid(entree, i, 1)
                End If
                ' trtetiq clears wresultat through its ByRef parameter and sets res from
                ' characters 4 and 5 of the record just handled. That value decides whether the
                ' 128-character rule applies to the next record.
                If res = 0 And Len(wresultat) = 128 Then
                    trtetiq(wresultat, prefixe, res, nba, nbf, widentnew + 1)
                End If
            End If
        Next 'i
        RSPTraiteRSP = True
        Exit Function

' Any error ends the whole parse here. This includes errors raised in trtetiq, in updbdr and
' updbdr295, and an Integer overflow from Val(nofact).
L0:     RSPTraiteRSP = 0
        MsgBox("Erreur " & Err.Number & "(" & ErrorToString() & ") en cours de traitement d'un fichier Rejets/Signalement/Paiements", MsgBoxStyle.Exclamation, "TransCAM")
    End Function


    ' 31/07/2007 ajout traitement SR (Suite rejet bug)
    Public Sub trtetiq(ByRef wstr As String, ByRef retour As String, ByRef niveau As Short, ByRef nba As Short, ByRef nbf As Short, ByVal identRSP As Integer)
        Dim position, i As Integer
        Dim index, prefixe, norme, lib1, lib2, lib3, montant, matricule As String
        Dim sup, dte, sig As String

        prefixe = Left(wstr, 3)
        index = prefixe
        Select Case prefixe
            Case Is = "000" 'debut Colonne part responsable
                'ajout le 06/02/2007 pour extraire les informations relatives aux colonnes 51 à 120
                'identifiant du regime
                RSPregime = "00"
                'identifiant de la caisse
                RSPcaisse = "000"

                'identifiant du centre
                RSPcentre = "000"

                RSPemetteur = Mid(wstr, 6, 14)

                ' For the listed two-letter codes in characters 4 and 5, regime, caisse and centre
                ' are read from characters 12-13, 14-16 and 17-19. These lie inside the
                ' RSPemetteur text. CS, OC and unlisted codes keep the zero defaults.
                Select Case Mid(wstr, 4, 2)
                    'info caisse
                    Case "CS"
                    Case "OC"
                    Case "AN", "BF", "CC", "CE", "CF", "CI", "CM", "CP", "CR", "CT", "EN", "MA", "OT", "PB", "RP", "SE", "SI", "SM", "SR", "TE", "TP"
                        'identifiant du regime
                        RSPregime = Mid(wstr, 12, 2)
                        'identifiant de la caisse
                        RSPcaisse = Mid(wstr, 14, 3)

                        'identifiant du centre
                        RSPcentre = Mid(wstr, 17, 3)
                    Case Else
                        'info emetteur
                End Select
                RSParchivage = ""
                ' Character 70 equal to U sets devise E, and any other value sets F.
                If Mid(wstr, 70, 1) = "U" Then
                    RSPdevise = "E"
                Else : RSPdevise = "F"
                End If
                ' The norme is characters 62 to 64. Values outside the list are only logged with
                ' the ident, and processing goes on. This local norme is not stored in RSPnorme.
                norme = Mid(wstr, 62, 3)
                Select Case norme
                        '29/04/2008 V1.18 ajout norme 580 PHS pour tests
                    Case "576", "578", "580", "603", "613", "900"
                    Case Else
                        sig = "RSP " & Trim(Str(identRSP)) & " Norme : " & Mid(wstr, 62, 3)
                        Mmain.Log(sig)
                End Select

            Case Is = "010"   'Blocs simples :  txt clé
                'info date de création Libre
                retour = retour

            Case Is = "020" 'Info numérique norme Norme
                ' RSPmandataire is everything after the first 11 characters.
                RSPmandataire = Microsoft.VisualBasic.Right(wstr, Len(wstr) - 11)

            Case Is = "040" 'Destinataire
                ' When the text after character 7 differs from desti, it is added to retour and
                ' desti takes characters 6 to 20.
                If Microsoft.VisualBasic.Right(wstr, Len(wstr) - 7) <> desti Then
                    retour = retour & "Destinataire: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 7) & vbCrLf
                    desti = Mid(wstr, 6, 15)
                End If
            Case Is = "070" ' info  Date
                ' The six characters at 6 to 11 are read as pairs joined by slashes and parsed by
                ' CDate in the current culture. A non-numeric or unparsable value keeps the
                ' previous datefic.
                If IsNumeric(Mid(wstr, 6, 6)) Then
                    'V 1.20 arrete du controle de la date
                    If IsDate(Mid(wstr, 6, 2) & "/" & Mid(wstr, 8, 2) & "/" & Mid(wstr, 10, 2)) Then
                        datefic = CDate(Microsoft.VisualBasic.Mid(wstr, 6, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 8, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 10, 2))
                    Else
                        'erreur date
                    End If
                Else
                    'erreur sur la date recue, pas numérique
                End If
            Case Is = "080" ' info norme Norme()
                ' NoLot is everything after character 5. Record 102 later overwrites it with its
                ' three-character lot.
                NoLot = Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5)

            ' Records 150, 220 and 999 do nothing but set niveau.
            Case Is = "150" ' rejet : 
                GoTo L1
            Case Is = "100"
                nofact = Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5)
            Case Is = "110"
                RSPassure = Trim(Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5))

            Case Is = "120" ' info  état civil de l'assuré ou du 3eme
                ' RSPnompatient is characters 13 to 37 and RSPprenompatient characters 38 to 52,
                ' both trimmed. Record 103 overwrites them.
                RSPnompatient = Trim(Microsoft.VisualBasic.Mid(wstr, 13, 25))
                RSPprenompatient = Trim(Microsoft.VisualBasic.Mid(wstr, 38, 15))
            Case Is = "160" ' info norme Norme
                RSParchivage = Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5)
                ' RSParchivage is cut to 30 characters, while retour gets the full text.
                If Len(RSParchivage) > 30 Then RSParchivage = Left(RSParchivage, 30)

                retour = retour & "Archivage: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & vbCrLf

            Case Is = "210", "212", "216"

                ' Three six-digit dates at positions 16, 22 and 28 are each parsed as pairs joined
                ' by slashes. Each is kept as mm/dd/yyyy text, or emptied when it is not numeric
                ' or not a date.
                If IsNumeric(Mid(wstr, 16, 6)) Then

                    If IsDate(Mid(wstr, 16, 2) & "/" & Mid(wstr, 18, 2) & "/" & Mid(wstr, 20, 2)) Then
                        RSPdateprescription = VB6.Format(CDate(Microsoft.VisualBasic.Mid(wstr, 16, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 18, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 20, 2)), "mm/dd/yyyy")
                    Else
                        RSPdateprescription = ""
                    End If

                Else
                    RSPdateprescription = ""
                End If
                If IsNumeric(Mid(wstr, 22, 6)) Then
                    If IsDate(Mid(wstr, 22, 2) & "/" & Mid(wstr, 24, 2) & "/" & Mid(wstr, 26, 2)) Then
                        RSPdatedessoins = VB6.Format(CDate(Microsoft.VisualBasic.Mid(wstr, 22, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 24, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 26, 2)), "mm/dd/yyyy")
                    Else
                        RSPdatedessoins = ""
                    End If
                Else
                    RSPdatedessoins = ""
                End If
                If IsNumeric(Mid(wstr, 28, 6)) Then
                    If IsDate(Mid(wstr, 28, 2) & "/" & Mid(wstr, 30, 2) & "/" & Mid(wstr, 32, 2)) Then
                        RSPdatefinsoins = VB6.Format(CDate(Microsoft.VisualBasic.Mid(wstr, 28, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 30, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 32, 2)), "mm/dd/yyyy")
                    Else
                        RSPdatefinsoins = ""
                    End If
                Else
                    RSPdatefinsoins = ""
                End If
                retour = retour & " Facture : " & nofact & vbCrLf & vbCrLf

                ' The row is written only when wmandataire is empty, equals RSPmandataire, or
                ' equals vbcartecps.bloc1cps.Fields(2). The amount is characters 53 to 60 divided
                ' by 100, negated unless character 61 is P, so 00012550 with N gives -125.5.
                If wmandataire = "" Or wmandataire = RSPmandataire Or wmandataire = vbcartecps.bloc1cps.Fields(2) Then
                    If Mid(wstr, 61, 1) = "P" Then 'positif
                        updbdm(Mid(wstr, 86, 1), Val(Mid(wstr, 53, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    Else
                        updbdm(Mid(wstr, 86, 1), -1 * Val(Mid(wstr, 53, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    End If
                End If
            Case Is = "220" 'Ligne Prise en Charge fin colonne 498
                GoTo L1

            Case "250" ' Mvt financier		supplément sans detail

                ' The amount is characters 30 to 37 divided by 100, negated unless character 38 is
                ' P. sup is passed empty.
                retour = retour & "Mouv Financier: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & vbCrLf
                If wmandataire = "" Or wmandataire = RSPmandataire Or wmandataire = vbcartecps.bloc1cps.Fields(2) Then
                    If Mid(wstr, 38, 1) = "P" Then 'positif
                        updbdm250("", Val(Mid(wstr, 30, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    Else
                        updbdm250("", -1 * Val(Mid(wstr, 30, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    End If
                End If

            Case "261"

                ' The amount is characters 11 to 18 divided by 100, and it is never negated.
                retour = retour & "Paiements ponctuels ou forfait: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & vbCrLf
                If wmandataire = "" Or wmandataire = RSPmandataire Or wmandataire = vbcartecps.bloc1cps.Fields(2) Then
                    updbdm261("", Val(Mid(wstr, 11, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                End If

            Case Is = "990" ' totaux
                ' The total reaches updbdtotal only for RSPnorme 580 or 576 with characters 3 to 5
                ' equal to 003, or for 531 with 002. Characters 3 to 5 overlap the prefix, so 003
                ' means characters 4 and 5 are 03. The total is characters 31 to 41 divided by
                ' 100, negated unless the record's last character is P.
                If RSPnorme = "580" Or RSPnorme = "576" Then

                    retour = retour & "990 : " & wstr & vbCrLf
                    If Mid(wstr, 3, 3) = "003" Then

                        If Mid(wstr, Len(wstr), 1) = "P" Then
                            updbdtotal(Val(identRSP), Val(Mid(wstr, 31, 11)) / 100)
                        Else
                            updbdtotal(Val(identRSP), -1 * Val(Mid(wstr, 31, 11) / 100))
                        End If
                    End If
                ElseIf RSPnorme = "531" Then
                    retour = retour & "990 : " & wstr & vbCrLf
                    If Mid(wstr, 3, 3) = "002" Then

                        If Mid(wstr, Len(wstr), 1) = "P" Then
                            updbdtotal(Val(identRSP), Val(Mid(wstr, 31, 11)) / 100)
                        Else
                            updbdtotal(Val(identRSP), -1 * Val(Mid(wstr, 31, 11) / 100))
                        End If
                    End If
                End If
                'ajout le 06/04/03
            Case Is = "999" 'Ligne d'entete du document 

                GoTo L1

            Case Is = "290" 'Ligne rejet fin colonne 498
                ' Blank characters 8 to 10 mark a line whose characters 41 to 45 are added to nbf.
                ' Any other 290 is a rejection and goes to updbdr. Its message takes the text from
                ' character 18, stopping one character before the end, plus RSPassure, RSPregime
                ' and RSPcaisse.
                If Mid(wstr, 8, 3) = "   " Then
                    nbf = nbf + Val(Mid(wstr, 41, 5))
                Else
                    retour = retour & "REJET: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                    sig = Trim(Mid(wstr, 18, Len(wstr) - 18)) & " (Assuré : " & Trim(RSPassure) & " " & RSPregime & "/" & RSPcaisse & ")"
                    updbdr(sig, Val(nofact), NoLot)
                    nba = nba + 1
                End If

            Case Is = "071"
                ' RSPdatecomptable comes from characters 6 to 11 when they are numeric and not
                ' 000000, and is the zero OLE date otherwise. RSPlibellevir1 is characters 12-43,
                ' RSPlibellevir2 is 44-75 and RSPpayeur is 76-85.
                If IsNumeric(Mid(wstr, 6, 6)) And Mid(wstr, 6, 6) <> "000000" Then
                    RSPdatecomptable = CDate(Microsoft.VisualBasic.Mid(wstr, 6, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 8, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 10, 2))
                Else
                    RSPdatecomptable = Date.FromOADate(0)
                End If
                RSPlibellevir1 = Trim(Microsoft.VisualBasic.Mid(wstr, 12, 32))
                RSPlibellevir2 = Trim(Microsoft.VisualBasic.Mid(wstr, 44, 32))
                RSPpayeur = Trim(Microsoft.VisualBasic.Mid(wstr, 76, 10))
                '             #/##/##/#/M/M/LIBELLE VIREMENT 1/LIBELLE VIREMENT 2/SELECTION OF/T 
                'DATE COMPTABLE/M/PAYEUR
            Case Is = "081" 'Passation de lieu d'exécution
                ' RSPtyperetour is characters 6 and 7, and RSPlieuexecution is characters 8 to 21.
                RSPtyperetour = Microsoft.VisualBasic.Mid(wstr, 6, 2)
                RSPlieuexecution = Trim(Microsoft.VisualBasic.Mid(wstr, 8, 14))

            Case Is = "102" 'Détail facture 2         
                ' NoLot takes the three-character lot. The lot-creation and invoicing dates are
                ' replaced only by a non-zero value, so a zero keeps the previous invoice's value.
                ' CDate's result is stored as text in these String fields.
                nofact = Microsoft.VisualBasic.Mid(wstr, 6, 9)
                RSPcomplementfacture = Trim(Microsoft.VisualBasic.Mid(wstr, 15, 6))
                RSPlot = Microsoft.VisualBasic.Mid(wstr, 21, 3)
                NoLot = RSPlot
                If IsNumeric(Mid(wstr, 24, 6)) And Mid(wstr, 24, 6) <> "000000" Then RSPdatecreationlot = CDate(Microsoft.VisualBasic.Mid(wstr, 24, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 26, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 28, 2))
                RSPtypefacturePS = Microsoft.VisualBasic.Mid(wstr, 30, 1)
                If IsNumeric(Mid(wstr, 31, 6)) And Mid(wstr, 31, 6) <> "000000" Then RSPdatefacturation = CDate(Microsoft.VisualBasic.Mid(wstr, 31, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 33, 2) & "/" & Microsoft.VisualBasic.Mid(wstr, 35, 2))
                RSPtraitementAMC = Trim(Microsoft.VisualBasic.Mid(wstr, 37, 1))
                RSPNatureass = Trim(Microsoft.VisualBasic.Mid(wstr, 38, 2))

            Case Is = "103" 'Etat civil 2 assuré
                ' Record 103 takes RSPnompatient and RSPprenompatient from the same positions as
                ' RSPbennom and RSPbenprenom, and builds RSPassure as the immatriculation followed
                ' by its key in parentheses. Both ident links go back to 0 until a new 261 or
                ' rejection sets them.
                RSPnompatient = Trim(Microsoft.VisualBasic.Mid(wstr, 108, 25))
                RSPprenompatient = Trim(Microsoft.VisualBasic.Mid(wstr, 133, 15))
                RSPimmatass = Trim(Microsoft.VisualBasic.Mid(wstr, 6, 13))
                RSPcleimmatass = Trim(Microsoft.VisualBasic.Mid(wstr, 19, 2))
                RSPassure = RSPimmatass & "(" & RSPcleimmatass & ")"
                RSPnomass = Trim(Microsoft.VisualBasic.Mid(wstr, 21, 25))
                RSPnomusageass = Trim(Microsoft.VisualBasic.Mid(wstr, 46, 25))
                RSPprenomass = Trim(Microsoft.VisualBasic.Mid(wstr, 71, 15))
                RSPNIRindiv = Trim(Microsoft.VisualBasic.Mid(wstr, 86, 13))
                RSPcleNIRindiv = Trim(Microsoft.VisualBasic.Mid(wstr, 99, 2))
                RSPbendnaiss = Trim(Microsoft.VisualBasic.Mid(wstr, 101, 6))
                RSPbenrnaiss = Trim(Microsoft.VisualBasic.Mid(wstr, 107, 1))
                RSPbennom = Trim(Microsoft.VisualBasic.Mid(wstr, 108, 25))
                RSPbenprenom = Trim(Microsoft.VisualBasic.Mid(wstr, 133, 15))
                RSPbenunitegest = Trim(Microsoft.VisualBasic.Mid(wstr, 148, 4))
                RSPident261 = 0
                RSPident294 = 0
            Case Is = "198" 'Ligne supplément de facture norme 580 ligne CAM

                ' The prescription date is emptied, so updbdm198 falls back to the invoicing date.
                ' A zero amount at characters 15 to 22 is written only when character 14 is R or
                ' D. The amount is negated unless character 23 is P. Unlike record 210, this
                ' filter does not accept vbcartecps.bloc1cps.Fields(2).
                RSPdateprescription = ""
                retour = retour & " Facture 580 : " & nofact & vbCrLf & vbCrLf

                If Mid(wstr, 15, 8) = "00000000" Then
                    If Mid(wstr, 14, 1) = "R" Or Mid(wstr, 14, 1) = "D" Then
                        If wmandataire = "" Or wmandataire = RSPmandataire Then
                            If Mid(wstr, 23, 1) = "P" Then
                                updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            Else
                                updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            End If
                        End If
                    End If

                Else
                    If wmandataire = "" Or wmandataire = RSPmandataire Then
                        If Mid(wstr, 23, 1) = "P" Then
                            updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        Else
                            updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        End If
                    End If
                End If
            ' When both the amount at 15 to 22 and characters 25 to 33 are zero, an R or D line is
            ' written through updbdm198, and other zero lines are skipped. Otherwise updbdm199
            ' writes the row with sup S.
            Case Is = "199" 'Ligne supplément de facture norme 580 ligne AMC

                RSPdateprescription = ""
                retour = retour & " Facture AMC 580 : " & nofact & vbCrLf & vbCrLf

                If Mid(wstr, 15, 8) = "00000000" And Mid(wstr, 25, 9) = "000000000" Then
                    If Mid(wstr, 14, 1) = "R" Or Mid(wstr, 14, 1) = "D" Then
                        If wmandataire = "" Or wmandataire = RSPmandataire Then
                            If Mid(wstr, 23, 1) = "P" Then

                                updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            Else
                                updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            End If
                        End If
                    End If
                Else
                    If wmandataire = "" Or wmandataire = RSPmandataire Then
                        If Mid(wstr, 23, 1) = "P" Then

                            updbdm199("S", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        Else
                            updbdm199("S", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        End If
                    End If
                End If
            Case Is = "262" 'Ligne supplément forfait du mt forfait norme 531

                RSPdateprescription = ""
                retour = retour & " Facture 580 : " & nofact & vbCrLf & vbCrLf
                ' Immatriculation, key and birth fields are read from this record. The care date
                ' at 114 to 119 is kept as mm/dd/yyyy text when it parses, and as the raw xx/xx/xx
                ' text otherwise.
                RSPimmatass = Trim(Microsoft.VisualBasic.Mid(wstr, 91, 13))
                RSPcleimmatass = Trim(Microsoft.VisualBasic.Mid(wstr, 104, 2))
                RSPbendnaiss = Trim(Microsoft.VisualBasic.Mid(wstr, 106, 6))
                RSPbenrnaiss = Trim(Microsoft.VisualBasic.Mid(wstr, 112, 1))
                dte = Mid(wstr, 114, 2) & "/" & Mid(wstr, 116, 2) & "/" & Mid(wstr, 118, 2)
                If IsDate(dte) Then
                    RSPdatedessoins = VB6.Format(CDate(dte), "mm/dd/yyyy")
                Else
                    RSPdatedessoins = dte
                End If

                ' The detail goes onto the row of the last 261 record, held in RSPident261.
                If wmandataire = "" Or wmandataire = RSPmandataire Then
                    updbdm262("", RSPmontantforfait, Val(nofact), wstr, Val(identRSP))
                End If

            Case "294" 'Ligne Rejet DRE norme 576
                'erreurdre signal DRE


                retour = retour & "REJET: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                ' Character 96 selects the message layout. L adds fields 98-102 and the care date,
                ' and A also adds 118-122. Any other value builds a shorter text that shows
                ' RSPpayeur instead of regime/caisse when RSPregime is 00. Each message goes to
                ' updbdr, which also sets RSPident294.
                lib1 = Trim(Mid(wstr, 96, 1))


                'norme exacte de la ligne d'erreur sur la DRE
                Select Case lib1
                    Case "L"
                        sig = Trim(Mid(wstr, 6, 10)) & "#" & Trim(Mid(wstr, 16, 80)) & "#" & Trim(Mid(wstr, 96, 1)) & "#" & Trim(Mid(wstr, 98, 5)) & "# Soins du " & Trim(Mid(wstr, 103, 6)) & " (Assuré : " & Trim(RSPassure) & " " & RSPregime & "/" & RSPcaisse & ")  " & Trim(Mid(wstr, 123, 30))
                        updbdr(sig, Val(nofact), NoLot)
                    Case "A"
                        sig = Trim(Mid(wstr, 6, 10)) & "#" & Trim(Mid(wstr, 16, 80)) & "#" & Trim(Mid(wstr, 96, 1)) & "#" & Trim(Mid(wstr, 98, 5)) & "#" & Trim(Mid(wstr, 118, 3)) & "#" & Trim(Mid(wstr, 121, 2)) & "# Soins du " & Trim(Mid(wstr, 103, 6)) & " (Assuré : " & Trim(RSPassure) & " " & RSPregime & "/" & RSPcaisse & ")  " & Trim(Mid(wstr, 123, 30))
                        updbdr(sig, Val(nofact), NoLot)
                    Case Else
                        If RSPregime = "00" Then
                            sig = Trim(Mid(wstr, 6, 10)) & "#" & Trim(Mid(wstr, 16, 80)) & "#" & Trim(Mid(wstr, 96, 1)) & "# (Assuré : " & Trim(RSPassure) & " " & RSPpayeur & ")"
                            updbdr(sig, Val(nofact), NoLot)
                        Else
                            sig = Trim(Mid(wstr, 6, 10)) & "#" & Trim(Mid(wstr, 16, 80)) & "#" & Trim(Mid(wstr, 96, 1)) & "# (Assuré : " & Trim(RSPassure) & " " & RSPregime & "/" & RSPcaisse & ")"
                            updbdr(sig, Val(nofact), NoLot)
                        End If
                End Select

            Case Is = "295" 'signalement norme 532
                retour = retour & "SUITE REJET: " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                ' Characters 8 to 135 are appended to the remarks of the error row last added by
                ' updbdr.
                updbdr295(Trim(Mid(wstr, 8, 128)), RSPident294)
            Case Else
                ' Unknown prefixes add an ERREUR line, including the empty string passed by
                ' consecutive @ separators. The text after character 5 is shown when the record is
                ' longer than that.
                If Len(wstr) > 5 Then
                    retour = retour & "ERREUR " & Microsoft.VisualBasic.Right(wstr, Len(wstr) - 5) & vbCrLf
                Else
                    retour = retour & "ERREUR " & wstr & vbCrLf
                End If
        End Select
L1:

        ' Val of non-numeric characters is 0, so only numeric codes give a non-zero level.
        ' RSPTraiteRSP uses that level to stop cutting at 128 characters.
        If Mid(wstr, 4, 2) = "CP" Then niveau = 0 Else niveau = Val(Mid(wstr, 4, 2))

        ' Clearing the ByRef string makes the next record start empty in RSPTraiteRSP.
        wstr = ""

    End Sub
    ''' <summary>
    ''' This compares the sum of the stored amounts for this RSP with the file total. On a mismatch
    ''' it appends one correction row holding the difference. For example, stored rows of 1250.40
    ''' against a total of 1250.00 add a row with montantact -0.40.
    ''' </summary>
    Public Sub updbdtotal(ByVal norsp As Long, ByVal montant As String)
        'modif le 17/02/2009 : mise en commentaire du code
        'modif réactivation code (c'est le tableau final qui était faux par rapport à Muto)
        Dim rs As DAO.Recordset = Nothing
        Dim rs1 As DAO.Recordset
        Dim montantdetermine As Decimal = 0

        ' The four amount columns of every row with this identRSP are summed as Decimal, each
        ' passed through zerorsinull first.
        rs1 = base_envoi.OpenRecordset("select * from retourpaiements where identrsp=" & norsp, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Do Until rs1.EOF
            montantdetermine = montantdetermine + CDec(zerorsinull(rs1.Fields("montantact"))) + CDec(zerorsinull(rs1.Fields("mtcomp"))) + CDec(zerorsinull(rs1.Fields("mtalsace"))) + CDec(zerorsinull(rs1.Fields("montantsup")))
            rs1.MoveNext()
        Loop
        rs1.Close()
        rs1 = Nothing
        Dim sig As String
        ' Both sides are compared as Decimal.
        If montantdetermine = CDec(montant) Then
            sig = "RSP : " & norsp & " montants unitaires et total identiques "
            Mmain.Log(sig)
        Else

            sig = "RSP : " & norsp & " montants unitaires et total différents on corrige de " & Format((CDec(montant) - montantdetermine), "######0.00")
            Mmain.Log(sig)

            rs = base_envoi.OpenRecordset("select * from retourpaiements where identrsp=" & norsp, DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            rs.AddNew()
            ' These shared fields are emptied, and RSPtyperetour is set to the text 99, so the
            ' correction row carries no patient or lot. They stay changed for any record processed
            ' afterwards in the same run.
            RSPnompatient = ""
            RSPprenompatient = ""
            NoLot = ""
            RSPtyperetour = 99
            majrsbd(rs, 0, norsp)
            rs.Fields("tpcomp").Value = 0
            rs.Fields("mtcomp").Value = 0
            rs.Fields("basecomp").Value = 0

            rs.Fields("montantact").Value = CDbl(CDec(montant) - montantdetermine)
            rs.Fields("depense").Value = 0
            rs.Fields("tcalsace").Value = "0"
            rs.Fields("mtalsace").Value = 0

            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rs.Close()
            rs = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Appends mess to ERSP_REMARQUES of the ERREURS_RSP row whose ident is iderr, after passing
    ''' the old remarks through videsinull. When no row matches, nothing changes.
    ''' </summary>
    Public Sub updbdr295(ByVal mess As String, ByVal iderr As Integer)
        Dim compl As String
        Dim rs As DAO.Recordset

        sqlstr = "select * from ERREURS_RSP where ersp_ident=" & Trim(Str(iderr))
        rs = base_envoi.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not rs.EOF And Not rs.BOF Then
            compl = videsinull(rs.Fields("ERSP_REMARQUES"))
            rs.Edit()
            rs.Fields("ERSP_REMARQUES").Value = compl & mess
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        End If
        rs.Close()
        rs = Nothing
    End Sub


    ''' <summary>
    ''' Adds an ERREURS_RSP row for a rejection and links it to a lot found in envoi_lot. It keeps
    ''' the row's ident in RSPident294 for a following 295 record. It then sets SDES_ACCEPTEE to
    ''' False and SDES_TRANSMISE and SDES_ARL to True on the stockage_DES row of the invoice.
    ''' </summary>
    Public Sub updbdr(ByRef mess As String, ByRef nofacture As Integer, ByVal NoLot As String)

        Dim rs295 As DAO.Recordset
        Dim sql As String
        Dim rs As DAO.Recordset
        Dim sig As String
        sqlstr = "select * from ERREURS_RSP"

        rs = base_envoi.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        rs.AddNew()

        ' ERSP_LIBELLE keeps only the first 100 characters of the message.
        If Len(mess) <= 100 Then
            rs.Fields("ERSP_LIBELLE").Value = mess
        Else : rs.Fields("ERSP_LIBELLE").Value = Microsoft.VisualBasic.Left(mess, 100)
        End If

        ' The date and time are stored as their text joined with a space.
        rs.Fields("ERSP_DATE_RSP").Value = Today & " " & TimeOfDay
        rs.Fields("ERSP_NO_FSE").Value = Trim(Str(nofacture))
        'mise à jour du lot de transmissions et du lot DRE si un lot de trnasmission est en cours
        'En option management car hors contrat V2
        'ajout le 20/01/2010
        If Val(Microsoft.VisualBasic.Right(NoLot, 3)) = 0 Then
            rs295 = base_envoi.OpenRecordset("select * from envoi_lot where env_arl_no_lot_dre = '" & Replace(UCase(Microsoft.VisualBasic.Right(NoLot, 3)), "'", "''") & "' order by env_code desc", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Else 'En option management car hors contrat V2
            rs295 = base_envoi.OpenRecordset("select * from envoi_lot where env_arl_no_lot = " & Trim(Str(Val(Microsoft.VisualBasic.Right(NoLot, 3)))) & " order by env_code desc", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If
        If Not rs295.EOF Then
            'ERSP_NO_LOT = No de lot de transmission
            rs.Fields("ERSP_NO_LOT").Value = rs295.Fields("env_code").Value
            'ERSP_NO_LOT_RSP = Contenu du champ LOT du retour AMO
            rs.Fields("ERSP_NO_LOT_RSP").Value = Microsoft.VisualBasic.Left(NoLot, 30)
            'ERSP_NO_LOT_TRANS=No de lot DRE sur trois caractères
            'On ne met le no de lot DRE que s'il est différent de '000'
            If Val(Microsoft.VisualBasic.Right(NoLot, 3)) = 0 Then
                rs.Fields("ERSP_NO_LOT_TRANS").Value = Microsoft.VisualBasic.Right(NoLot, 3)
            Else
                ' Format with 0 drops leading zeros, so 012 is stored as 12. A zero value keeps
                ' its raw three characters.
                rs.Fields("ERSP_NO_LOT_TRANS").Value = VB6.Format(Microsoft.VisualBasic.Right(NoLot, 3), "0")
            End If
            '
            'Sinon on renseigne les 2 rubriques ERSP_NO_LOT et ERSP_NO_LOT_RSP avec Nolot en cours = la totalité du code DRE.... ???
            'A DANGER...
        Else
            ' Without a matching lot, ERSP_NO_LOT takes the first 30 characters of NoLot.
            rs.Fields("ERSP_NO_LOT").Value = Microsoft.VisualBasic.Left(NoLot, 30)
        End If
        rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        ' MoveLast reads the ident of the last row of the dynaset, taken as the one just added,
        ' for a later 295 record.
        rs.MoveLast()
        RSPident294 = rs.Fields("ersp_ident").Value
        rs.Close()
        rs = Nothing
        rs295.Close()
        rs295 = Nothing
        'Ménage non nécessaire ???'
        sql = "SELECT DISTINCTROW stockage_DES.SDES_CODE, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TRANSMISE, stockage_DES.SDES_ARL From stockage_DES WHERE (((stockage_DES.SDES_CODE)=" & Trim(Str(nofacture)) & "));"
        rs = base_envoi.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not rs.EOF Then
            rs.Edit()
            rs.Fields("SDES_ACCEPTEE").Value = False
            rs.Fields("SDES_TRANSMISE").Value = True
            rs.Fields("SDES_ARL").Value = True
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        Else
            'sortie
            sig = "FSE " & Trim(Str(nofacture)) & " non trouvée en réception RSP"
            Call Mmain.Log(sig)
        End If
        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Runs after a file is processed. It first offers the DRE cancellation generation when
    ''' RSPdreannulagenere is set. It then flags every ERREURS_RSP row not yet signaled with the
    ''' current date and time and asks whether to open the error list. Any error jumps to L0, and
    ''' the method ends without a message.
    ''' </summary>
    Public Sub RSPAfficherRejets()
        Dim sql As String
        Dim rs As DAO.Recordset
        Dim msg As String
        Dim n, i As Integer


        On Error GoTo L0

        If RSPdreannulagenere = True Then
            msg = "Vous avez reçu des erreurs de traitement de la part AMO qui rejettent toute la facture." & vbCrLf & _
            "Voulez-vous générer maintenant les DRE d'annulation ? "
            If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
                ftableausuivitierspayants.EV79genererDREannulation()
            End If
        End If

        sql = "SELECT * From ERREURS_RSP WHERE (((ERREURS_RSP.ERSP_SIGNALEE)=False));"
        rs = base_envoi.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Rows are flagged before the user answers, so declining still marks them. The message
        ' points to the menu where the list can be opened later.
        If Not rs.EOF Then
            Do Until rs.EOF
                rs.Edit()
                rs.Fields("ERSP_SIGNALEE").Value = True
                rs.Fields("ERSP_DATE_SIGN").Value = Today & " " & TimeOfDay
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rs.MoveNext()
            Loop
            msg = "Vous avez reçu des erreurs de traitement. Voulez-vous visualiser maintenant la liste des erreurs ? " & vbCrLf & vbCrLf & _
            "Vous pouvez accéder à cette liste à tout moment par le menu 'Transmission', option 'Erreurs de traitement'."
            If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then ErreursTrans.ShowDialog()
        Else

        End If
        rs.Close()
        rs = Nothing
        Exit Sub
L0:
    End Sub

End Module
