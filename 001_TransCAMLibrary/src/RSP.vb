' Parses a text stream of fixed-layout records, where the first three characters give the record
' type, and turns payment, lump-sum and rejection records into rows of the retourpaiements and
' ERREURS_RSP tables of base_envoi. RSPTraiteRSP cuts the input into records and passes each one
' to trtetiq. trtetiq updates the module-level context (rsp_courant, desti, NoLot, nofact,
' datefic) and, for detail records, calls one of the updbdm writers. Every written row copies its
' common columns from that context, so header records must come before the details they describe
' within the same run. A trailing total record makes updbdtotal compare the stored rows with the
' announced total and append a balancing row. Rejections go through updbdr, whose new row ident
' lets updbdr295 append continuation text; traitementretour separately matches a stored invoice's
' expected payments against returned amounts.
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.structures_publiques_fse
Imports structures_publiques_cps
Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.majcsv
Imports TransCAM_Library.declare32
Imports TransCAM_Library.accesbd32
Imports TransCAM_Library.Mmain
Imports TransCAM_Library.donfds
Public Module RSP
    Public rsListeErreur As Recordset
    Public Buffer As SSVBloc
    Public Resultat As String
    ''' <summary>
    ''' Current parsing context, filled field by field by trtetiq and read by every writer. It is
    ''' never reset as a whole here, so a value from an earlier record persists until a later record
    ''' of the same type overwrites it.
    ''' </summary>
    Public rsp_courant As RSPInfos
    ''' <summary>
    ''' Destination taken from the last "040" record; majrsbd and updbdm copy it into the
    ''' destinataire column.
    ''' </summary>
    Public desti As String
    ''' <summary>
    ''' Lot text, set by "080" records (everything after the first five characters) or by "102"
    ''' records (a 3-character lot). It is used as the facture column and by rejection rows.
    ''' </summary>
    Public NoLot As String
    ''' <summary>
    ''' Invoice number as text, set by "100" or "102" records; the writers receive Val(nofact).
    ''' </summary>
    Public nofact As String
    Public bderr As Database
    Public dynerr As Recordset
    Public snaperr As Recordset
    ''' <summary>
    ''' Set to Now at the start of each run and replaced by the "070" file date when that date is
    ''' valid; used for the creation dates of every row.
    ''' </summary>
    Public datefic As Date
    Public RSP_dre_annulation_a_generer As Boolean
    ''' <summary>
    ''' Mandataire filter read from the ini file by RSPTraiteRSP; an empty value lets every detail
    ''' record through.
    ''' </summary>
    Public wmandataire As String
    ''' <summary>
    ''' Fills the columns shared by the payment rows from rsp_courant, desti, NoLot and datefic. The
    ''' recordset must already be positioned by AddNew (or Edit); the caller then sets its own
    ''' columns and calls Update. Date columns are written only when IsDate accepts the text, so a
    ''' malformed value leaves the column at its default instead of raising.
    ''' </summary>
    Public Sub majrsbd(ByRef rs As Recordset, ByVal nofacture As Integer, ByVal ident_rsp As Integer)
        rs.Fields("devise").Value = rsp_courant.RSPdevise
        If DateDiff(DateInterval.Day, CDate(VB6.Format(datefic, "dd/mm/yyyy")), CDate("01/01/2000")) < 0 Then
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")
        Else
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")
        End If
        ' fsecreation receives the numeric invoice number, and identRSP receives the run ident as
        ' trimmed text.
        rs.Fields("fsecreation").Value = nofacture
        rs.Fields("nompatient").Value = Trim(PrepareForSQL(rsp_courant.RSPnompatient))
        rs.Fields("prenompatient").Value = Trim(PrepareForSQL(rsp_courant.RSPprenompatient))
        rs.Fields("facture").Value = Trim(NoLot)
        ' remarques is cleared here; callers that hold the raw record overwrite it afterwards.
        rs.Fields("remarques").Value = ""
        rs.Fields("identRSP").Value = Trim(Str(ident_rsp))
        rs.Fields("regimeemetteur").Value = rsp_courant.RSPregime
        rs.Fields("caisseemetteur").Value = rsp_courant.RSPcaisse
        rs.Fields("centreemetteur").Value = rsp_courant.RSPcentre
        ' If the numeroemetteur column rejects the value, the error is swallowed so the rest of
        ' the row is still filled.
        Try
            rs.Fields("numeroemetteur").Value = rsp_courant.RSPemetteur
        Catch ex As Exception

        End Try
        rs.Fields("archivage").Value = rsp_courant.RSParchivage
        rs.Fields("destinataire").Value = desti
        If IsDate(rsp_courant.RSPdatecomptable) Then
            rs.Fields("datecomptable").Value = rsp_courant.RSPdatecomptable
        End If
        rs.Fields("libellevir1").Value = rsp_courant.RSPlibellevir1
        rs.Fields("libellevir2").Value = rsp_courant.RSPlibellevir2
        rs.Fields("payeur").Value = videsinothing(rsp_courant.RSPpayeur)
        rs.Fields("typeretour").Value = rsp_courant.RSPtyperetour
        rs.Fields("lieuexecution").Value = rsp_courant.RSPlieuexecution
        rs.Fields("complementfacture").Value = rsp_courant.RSPcomplementfacture
        rs.Fields("lot").Value = rsp_courant.RSPlot
        ' "000000" and empty are excluded before IsDate, so a lot without a creation date leaves
        ' datecreationlot unset.
        If rsp_courant.RSPdatecreationlot <> "000000" And rsp_courant.RSPdatecreationlot <> "" And IsDate(rsp_courant.RSPdatecreationlot) Then
            rs.Fields("datecreationlot").Value = rsp_courant.RSPdatecreationlot
        End If
        rs.Fields("typefacturePS").Value = rsp_courant.RSPtypefacturePS
        If IsDate(rsp_courant.RSPdatefacturation) Then
            rs.Fields("datefacturation").Value = rsp_courant.RSPdatefacturation
        End If
        rs.Fields("traitementAMC").Value = rsp_courant.RSPtraitementAMC
        rs.Fields("Natureass").Value = rsp_courant.RSPNatureass
        rs.Fields("immatass").Value = rsp_courant.RSPimmatass
        rs.Fields("cleimmatass").Value = rsp_courant.RSPcleimmatass
        rs.Fields("nomass").Value = Trim(PrepareForSQL(rsp_courant.RSPnomass))
        rs.Fields("nomusageass").Value = Trim(PrepareForSQL(rsp_courant.RSPnomusageass))
        rs.Fields("prenomass").Value = Trim(PrepareForSQL(rsp_courant.RSPprenomass))
        rs.Fields("NIRindiv").Value = rsp_courant.RSPNIRindiv
        rs.Fields("cleNIRindiv").Value = rsp_courant.RSPcleNIRindiv
        rs.Fields("bendnaiss").Value = rsp_courant.RSPbendnaiss
        rs.Fields("benrnaiss").Value = rsp_courant.RSPbenrnaiss
        rs.Fields("bennom").Value = Trim(PrepareForSQL(rsp_courant.RSPbennom))
        rs.Fields("benprenom").Value = Trim(PrepareForSQL(rsp_courant.RSPbenprenom))
        rs.Fields("benunitegest").Value = rsp_courant.RSPbenunitegest
    End Sub
    ''' <summary>
    ''' Appends one retourpaiements row for a "198" record, and also for zero-amount "199" records
    ''' that trtetiq routes here. Complementary columns are zeroed and the raw record is kept in
    ''' remarques. Every caller in this module passes an empty sup, so the signed amount goes to
    ''' montantact; depense and mtamodemande come from the cent fields at characters 15-22 and 6-13.
    ''' </summary>
    Public Sub updbdm198(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        On Error GoTo erreurdttmodbd198
        Dim rs As Recordset
        rs = base_envoi.OpenRecordset("select * from retourpaiements", RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
        rs.AddNew()
        majrsbd(rs, nofacture, ident_rsp)
        rs.Fields("tpcomp").Value = 0
        rs.Fields("mtcomp").Value = 0
        rs.Fields("basecomp").Value = 0
        rs.Fields("remarques").Value = stri
        If sup <> "S" Then
            rs.Fields("montantact").Value = montant
            ' Example: characters 15-22 "00004550" give Val 4550, divided by 100 = 45.50, stored
            ' with two decimals.
            rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 15, 8)) / 100, "######0.00")
            rs.Fields("mtamodemande").Value = Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("tcalsace").Value = "0"
            rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")
            ' Dates in rsp_courant are held as mm/dd/yyyy, because trtetiq formats them that way.
            ' Taking characters 4-5, 1-2 and 7-10 rearranges them to dd/mm/yyyy. Prescription and
            ' care dates are written only when both are known; otherwise the billing date, if any,
            ' fills datedessoins.
            If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdatedessoins, 7, 4)
            ElseIf rsp_courant.RSPdatefacturation <> "" Then
                rs.Fields("datedessoins").Value = rsp_courant.RSPdatefacturation
            End If
        Else
            rs.Fields("montantsup").Value = montant
            If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                 Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                 Mid(rsp_courant.RSPdatedessoins, 7, 4)
            ElseIf rsp_courant.RSPdatefacturation <> "" Then
                rs.Fields("datedessoins").Value = rsp_courant.RSPdatefacturation
            End If
        End If
        ' Character 14 is the status. P, R and D are stored unchanged; any other value leaves
        ' retourtraite unset.
        Select Case Mid(stri, 14, 1)
            Case "P"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1)
            Case "R"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1)
            Case "D"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1)
        End Select
        rs.Update(UpdateTypeEnum.dbUpdateRegular)
        rs.Close()
        rs = Nothing
        Exit Sub
' On any error the row is not saved. The error is logged and the recordset is closed.
erreurdttmodbd198:
        Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 198 non enregistrée")
        ' rs is still Nothing when OpenRecordset itself failed, hence the test before closing.
        If Not rs Is Nothing Then rs.Close()
    End Sub
    ''' <summary>
    ''' Appends a row for a "199" record that carries a complementary amount. tpcomp holds the raw
    ''' integer from characters 6-13 and basecomp the same value divided by 100. mtcomp gets the
    ''' signed amount, and AMCDEST and IDENTAMC come from characters 24-33 and 34-48. trtetiq calls
    ''' it with sup "S", so only the date columns of the second branch are written and montantact
    ''' stays unset.
    ''' </summary>
    Public Sub updbdm199(ByRef sup As String, ByVal montant As Double, ByVal nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        On Error GoTo erreurdttmodbd199
        Dim rs As Recordset
        rs = base_envoi.OpenRecordset("select * from retourpaiements", RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
        rs.AddNew()
        majrsbd(rs, nofacture, ident_rsp)
        rs.Fields("tpcomp").Value = Val(Mid(stri, 6, 8))
        rs.Fields("mtcomp").Value = montant
        rs.Fields("basecomp").Value = Val(Mid(stri, 6, 8)) / 100
        rs.Fields("AMCDEST").Value = Trim(Mid(stri, 24, 10))
        rs.Fields("IDENTAMC").Value = Trim(Mid(stri, 34, 15))
        rs.Fields("remarques").Value = stri
        If sup <> "S" Then
            rs.Fields("montantact").Value = montant
            rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("mtamcdemande").Value = Format(Val(Mid(stri, 6, 8)) / 100, "######0.00")
            rs.Fields("tcalsace").Value = "0"
            rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")
            If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdatedessoins, 7, 4)
            ElseIf rsp_courant.RSPdatefacturation <> "" Then
                rs.Fields("datedessoins").Value = rsp_courant.RSPdatefacturation
            End If
        Else
            If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 7, 4)
                rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                 Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                 Mid(rsp_courant.RSPdatedessoins, 7, 4)
            ElseIf rsp_courant.RSPdatefacturation <> "" Then
                rs.Fields("datedessoins").Value = rsp_courant.RSPdatefacturation
            End If
        End If
        ' Unlike updbdm198, status R is stored as "S" and D as "E"; P is kept as is.
        Select Case Mid(stri, 14, 1)
            Case "P"
                rs.Fields("retourtraite").Value = Mid(stri, 14, 1)
            Case "R"
                rs.Fields("retourtraite").Value = "S"
            Case "D"
                rs.Fields("retourtraite").Value = "E"
        End Select
        rs.Update(UpdateTypeEnum.dbUpdateRegular)
        rs.Close()
        rs = Nothing
        Exit Sub
erreurdttmodbd199:
        ' Same handling as in updbdm198.
        Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 199 non enregistrée")
        ' rs is Nothing when the open failed, so only an opened recordset is closed.
        If Not rs Is Nothing Then rs.Close()
    End Sub
    ''' <summary>
    ''' Completes the row inserted by the latest updbdm261 call, found through RSPident261, with the
    ''' label, period and start/end fields of a "262" record. When RSPident261 is 0 (reset by a
    ''' "103" record) or no row has that ident, nothing is edited.
    ''' </summary>
    Public Sub updbdm262(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        On Error GoTo erreurdttmaj262
        Dim rs As Recordset
        rs = base_envoi.OpenRecordset("select * from retourpaiements where ident=" & rsp_courant.RSPident261, RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF = False And rs.EOF = False Then
            rs.Edit()
            rs.Fields("detlibelle").Value = Mid(stri, 11, 80)
            rs.Fields("detperiode").Value = Mid(stri, 113, 1)
            ' The six characters at 114 and at 120 are tried as xx/xx/xx dates. If IsDate rejects
            ' the slashed form, the raw six characters are stored instead.
            If IsDate(Mid(stri, 114, 2) & "/" & Mid(stri, 116, 2) & "/" & Mid(stri, 118, 2)) Then
                rs.Fields("detdeb").Value = Mid(stri, 114, 2) & "/" & Mid(stri, 116, 2) & "/" & Mid(stri, 118, 2)
            Else
                rs.Fields("detdeb").Value = Mid(stri, 114, 6)
            End If
            If IsDate(Mid(stri, 120, 2) & "/" & Mid(stri, 122, 2) & "/" & Mid(stri, 124, 2)) Then
                rs.Fields("detfin").Value = Mid(stri, 120, 2) & "/" & Mid(stri, 122, 2) & "/" & Mid(stri, 124, 2)
            Else
                rs.Fields("detfin").Value = Mid(stri, 120, 6)
            End If
            ' Successive "262" records for the same lump-sum row accumulate in remarques, each one
            ' prefixed by "@".
            rs.Fields("remarques").Value = videsinull(rs.Fields("remarques")) & "@" & stri
            rs.Update(UpdateTypeEnum.dbUpdateRegular)
        End If
        rs.Close()
        rs = Nothing
        Exit Sub
erreurdttmaj262:
        ' Same handling: the 261 row keeps its state.
        Log("Erreur " & Err.Number & " (" & ErrorToString() & ") ligne 262 non enregistrée")
        If Not rs Is Nothing Then rs.Close()
    End Sub
    ''' <summary>
    ''' Maps a three-letter code to its French label; unknown codes, including empty, give "". "REL"
    ''' also appears in getLibelleNatureDette with another label, so the caller must pick the table
    ''' that matches the field.
    ''' </summary>
    Public Function getLibelleNatureRecuperations(codeNatureRecuperations As String) As String
        Select Case codeNatureRecuperations
            Case "ANT"
                Return "Annulation Totale"
            Case "CIN"
                Return "Constat Initial"
            Case "LOP"
                Return "Main Levée d'Opposition Partielle"
            Case "LOT"
                Return "Main Levée d'Opposition Totale"
            Case "NVP"
                Return "Admission en non Valeur Partielle"
            Case "NVT"
                Return "Admission en non Valeur Totale"
            Case "PAI"
                Return "Paiement"
            Case "PPR"
                Return "Passage en Profit"
            Case "RAS"
                Return "Remboursement à l'Assuré"
            Case "RDP"
                Return "Remise de Dette Partielle"
            Case "RDS"
                Return "Remise de Dette < Seuil"
            Case "RDT"
                Return "Remise de Dette Totale"
            Case "REL"
                Return "Rectif. d'un élément Signalétique"
            Case "RMO"
                Return "Rectification d'un Montant"
            Case "RPR"
                Return "Retenue sur Prestation"
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Same pattern for debt-nature codes: unknown codes return "".
    ''' </summary>
    Public Function getLibelleNatureDette(codeNatureDette As String) As String
        Select Case codeNatureDette
            Case "ACC"
                Return "Acompte sur Prestations"
            Case "AFF"
                Return "Affranchissement"
            Case "API"
                Return "Acompte Caisse Centralisatrice des Paiements"
            Case "APR"
                Return "Avance sur Prestations"
            Case "IEC"
                Return "Indu Suite à Erreur Comptable"
            Case "IND"
                Return "Indu sur Prestations (Erreur Tech. de Dest)"
            Case "IPH"
                Return "Indu sur Avance Pharmacie"
            Case "IPI"
                Return "Créance non Gérée par Caisse Gestionnaire (En Dispositif Caisse Centralisatrice des Paiements)"
            Case "ISP"
                Return "Impaye Mandat ou Virement Solde"
            Case "ODL"
                Return "Opposition Interne Paiement en Double"
            Case "OID"
                Return "Opposition Interne Diverse"
            Case "REL"
                Return "Reliquat"
            Case "VMI"
                Return "Virement ou Mandat Impayé"
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Appends a row for a "250" financial movement. The signed amount computed by trtetiq goes to
    ''' montantsup and depense, and characters 8-17 go to detlibelle. Errors while filling or saving
    ''' are swallowed by the inner Try, so the recordset is still closed. Only a failure to open or
    ''' close reaches the outer handler, which resets datefic to Now and so changes the creation
    ''' date of every later row in the run.
    ''' </summary>
    Public Sub updbdm250(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        Try
            Dim rs As Recordset
            rs = base_envoi.OpenRecordset("select * from retourpaiements", RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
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
                rs.Fields("remarques").Value = stri
                If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" & Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                  Mid(rsp_courant.RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" & Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                           Mid(rsp_courant.RSPdatedessoins, 7, 4)
                ElseIf rsp_courant.RSPdatefacturation <> "" Then
                    rs.Fields("datedessoins").Value = rsp_courant.RSPdatefacturation
                End If
                rs.Update(UpdateTypeEnum.dbUpdateRegular)
            Catch ex As Exception

            End Try
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            datefic = Now
        End Try
    End Sub
    ''' <summary>
    ''' Appends a row for a "261" lump-sum record: the amount goes to montantsup and depense, and
    ''' characters 6-10 to detcodif. The new row's ident is stored in rsp_courant.RSPident261 so
    ''' that following "262" records can update it through updbdm262.
    ''' </summary>
    Public Sub updbdm261(ByRef sup As String, ByRef montant As Double, ByRef nofacture As Integer, ByRef stri As String, ByRef ident_rsp As Integer)
        Try
            Dim rs As Recordset
            rs = base_envoi.OpenRecordset("select * from retourpaiements", RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
            Try
                rs.AddNew()
                majrsbd(rs, nofacture, ident_rsp)
                ' majrsbd does not write datedessoins, so unless the table supplies a value, the
                ' column is filled with datefic.
                If videsinull(rs.Fields("datedessoins")) = "" Then rs.Fields("datedessoins").Value = datefic
                rs.Fields("tpcomp").Value = 0
                rs.Fields("mtcomp").Value = 0
                rs.Fields("basecomp").Value = 0
                rs.Fields("montantsup").Value = montant
                rs.Fields("depense").Value = VB6.Format(montant, "######0.00")
                rs.Fields("tcalsace").Value = "0"
                rs.Fields("mtalsace").Value = VB6.Format(0, "#####0.00")
                rs.Fields("detcodif").Value = Mid(stri, 6, 5)
                rs.Fields("remarques").Value = stri
                rs.Update(UpdateTypeEnum.dbUpdateRegular)
            Catch ex As Exception
                ' When the save fails, RSPident261 is not updated, so later "262" records still
                ' target the previous lump-sum row, or none.
                Log("Erreur (" & ex.Message & ") ligne 261 non enregistrée")
                rs.Close()
                Exit Sub
            End Try
            ' A recordset opened with dbAppendOnly contains only the rows added through it, so
            ' MoveFirst lands on the row just saved and its ident can be read.
            rs.MoveFirst()
            rsp_courant.RSPident261 = rs.Fields("ident").Value
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            ' A failure to open or read the recordset resets datefic.
            datefic = Now
        End Try
    End Sub
    ''' <summary>
    ''' Appends a row for a "210", "212" or "216" act line. It fills the common columns itself
    ''' instead of calling majrsbd, with its own conditions: datecreationlot and datefacturation are
    ''' written whenever they are non-empty, traitementAMC only when non-empty. The insured's
    ''' identity columns are not written here. Any failure abandons the row.
    ''' </summary>
    Public Sub updbdm(ByVal sup As String, ByVal montant As Double, ByVal nofacture As Integer, ByVal stri As String, ByVal ident_rsp As Integer)
        Dim rs As Recordset = Nothing
        Try
            rs = base_envoi.OpenRecordset("select * from retourpaiements", RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
            rs.AddNew()
            rs.Fields("devise").Value = rsp_courant.RSPdevise
            rs.Fields("datecreation").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("dernieredate").Value = VB6.Format(datefic, "dd/mm/yyyy")
            rs.Fields("fsecreation").Value = nofacture
            rs.Fields("nompatient").Value = Trim(PrepareForSQL(rsp_courant.RSPnompatient))
            rs.Fields("prenompatient").Value = Trim(PrepareForSQL(rsp_courant.RSPprenompatient))
            rs.Fields("facture").Value = Trim(NoLot)
            rs.Fields("remarques").Value = stri
            rs.Fields("identRSP").Value = Trim(Str(ident_rsp))
            rs.Fields("regimeemetteur").Value = rsp_courant.RSPregime
            rs.Fields("caisseemetteur").Value = rsp_courant.RSPcaisse
            rs.Fields("centreemetteur").Value = rsp_courant.RSPcentre
            Try
                rs.Fields("numeroemetteur").Value = rsp_courant.RSPemetteur
            Catch ex As Exception

            End Try
            rs.Fields("archivage").Value = rsp_courant.RSParchivage
            rs.Fields("destinataire").Value = desti
            If IsDate(rsp_courant.RSPdatecomptable) Then
                rs.Fields("datecomptable").Value = rsp_courant.RSPdatecomptable
            End If
            rs.Fields("libellevir1").Value = rsp_courant.RSPlibellevir1
            rs.Fields("libellevir2").Value = rsp_courant.RSPlibellevir2
            rs.Fields("payeur").Value = videsinothing(rsp_courant.RSPpayeur)
            rs.Fields("typeretour").Value = rsp_courant.RSPtyperetour
            rs.Fields("lieuexecution").Value = videsinothing(rsp_courant.RSPlieuexecution)
            rs.Fields("complementfacture").Value = rsp_courant.RSPcomplementfacture
            rs.Fields("lot").Value = rsp_courant.RSPlot
            If rsp_courant.RSPdatecreationlot <> "" Then
                rs.Fields("datecreationlot").Value = rsp_courant.RSPdatecreationlot
            End If
            rs.Fields("typefacturePS").Value = rsp_courant.RSPtypefacturePS
            If Trim(rsp_courant.RSPdatefacturation) <> "" Then
                rs.Fields("datefacturation").Value = rsp_courant.RSPdatefacturation
            End If
            If rsp_courant.RSPtraitementAMC <> "" Then
                rs.Fields("traitementAMC").Value = rsp_courant.RSPtraitementAMC
            End If
            rs.Fields("Natureass").Value = videsinothing(rsp_courant.RSPNatureass)
            ' Layout in the record: rate at 99-101, complementary amount at 102-109, base at
            ' 110-117, all in cents except the rate. Character 61 is the sign, and only "P" is
            ' positive. Example: 102-109 "00001500" with character 61 "N" gives mtcomp -15.00.
            rs.Fields("tpcomp").Value = Val(Mid(stri, 99, 3))
            If Mid(stri, 61, 1) = "P" Then
                rs.Fields("mtcomp").Value = Val(Mid(stri, 102, 8)) / 100
                rs.Fields("basecomp").Value = Val(Mid(stri, 110, 8)) / 100
            Else
                rs.Fields("mtcomp").Value = -1 * Val(Mid(stri, 102, 8)) / 100
                rs.Fields("basecomp").Value = -1 * Val(Mid(stri, 110, 8)) / 100
            End If
            ' sup is character 86 of the record. With "S", the amount goes to montantsup, and
            ' depense, mtalsace and tcalsace are not written.
            If sup <> "S" Then
                rs.Fields("montantact").Value = montant
                If Mid(stri, 61, 1) = "P" Then
                    ' depense comes from characters 78-85 and mtalsace from 91-98, both signed by
                    ' character 61; tcalsace is the numeric value of characters 88-90 as text.
                    rs.Fields("depense").Value = VB6.Format(Val(Mid(stri, 78, 8)) / 100, "######0.00")
                    rs.Fields("mtalsace").Value = VB6.Format(Val(Mid(stri, 91, 8)) / 100, "#####0.00")
                Else
                    rs.Fields("depense").Value = VB6.Format(-1 * Val(Mid(stri, 78, 8)) / 100, "######0.00")
                    rs.Fields("mtalsace").Value = VB6.Format(-1 * Val(Mid(stri, 91, 8)) / 100, "#####0.00")
                End If
                rs.Fields("tcalsace").Value = Trim(Str(Val(Mid(stri, 88, 3))))
                ' In this branch, each date is written on its own when present, with no fallback
                ' to the billing date.
                If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                      Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                      Mid(rsp_courant.RSPdatedessoins, 7, 4)
                Else
                    If rsp_courant.RSPdateprescription <> "" Then
                        rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 7, 4)
                    End If
                    If rsp_courant.RSPdatedessoins <> "" Then
                        rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                           Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                           Mid(rsp_courant.RSPdatedessoins, 7, 4)
                    End If
                End If
            Else
                rs.Fields("montantsup").Value = montant
                ' In the "S" branch, dates are written only when both prescription and care dates
                ' are known.
                If rsp_courant.RSPdateprescription <> "" And rsp_courant.RSPdatedessoins <> "" Then
                    rs.Fields("Dateprescription").Value = Mid(rsp_courant.RSPdateprescription, 4, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 1, 2) & "/" &
                       Mid(rsp_courant.RSPdateprescription, 7, 4)
                    rs.Fields("datedessoins").Value = Mid(rsp_courant.RSPdatedessoins, 4, 2) & "/" &
                      Mid(rsp_courant.RSPdatedessoins, 1, 2) & "/" &
                      Mid(rsp_courant.RSPdatedessoins, 7, 4)
                End If
            End If
            rs.Update(UpdateTypeEnum.dbUpdateRegular)
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            ' Any failure here drops the whole row; the error is logged.
            Log("Erreur (" & ex.Message & ") ligne de paiement non enregistrée")
            If Not rs Is Nothing Then rs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Processes one received file. It reads the mandataire filter, derives the ident for this run
    ''' and feeds each record of entree to trtetiq. It returns -1 once the whole text has been
    ''' walked, or 0 after a message box on any error; records already dispatched stay in the
    ''' database. widentnew receives the highest existing REC_CODE (0 when there is none), and every
    ''' record is tagged with widentnew + 1.
    ''' </summary>
    Public Function RSPTraiteRSP(ByVal entree As String, ByRef widentnew As Integer) As Int16
        On Error GoTo Err_RSP_traitement
        Dim stri As String
        Dim ss As Int16
        Dim nba As Int16
        Dim nbf As Int16
        Dim retour2 As String = ""
        Dim i As Integer
        Dim LGrsa As VB6.FixedLengthString
        Dim nbcarlus As Integer
        Dim rs As Recordset
        Dim system As String
        Dim motif As String
        ' The ini key is bloc1cps.Fields(2) followed by "mandataire01", in section "RSP" of the
        ' file tcecini. Up to 250 characters are read into a 255-space buffer, and only the count
        ' returned by GetPrivateProfileString is kept, so a missing key yields "".
        LGrsa = New VB6.FixedLengthString(255)
        LGrsa.Value = Space(255)
        system = "RSP"
        motif = bloc1cps.Fields(2) & "mandataire01"
        nbcarlus = GetPrivateProfileString(system, motif, "", LGrsa.Value, 250, tcecini)
        wmandataire = Left(LGrsa.Value, nbcarlus)
        ' MAX returns a single row holding Null on an empty table, hence the IsDBNull test
        ' alongside EOF/BOF.
        rs = base_envoi.OpenRecordset("select max(REC_CODE) as [maxcode] from reception_arl", RecordsetTypeEnum.dbOpenSnapshot)
        If (rs.EOF And rs.BOF) OrElse IsDBNull(rs.Fields("maxcode").Value) Then
            widentnew = 0
        Else
            widentnew = rs.Fields("maxcode").Value
        End If
        rs.Close()
        rs = Nothing
        stri = ""
        ss = 0
        nba = 0
        nbf = 0
        ' datefic restarts at the current time; a valid "070" record later replaces it.
        datefic = Now
        '1 ere boucle d'examen de tous les caractères du fichier
        For i = 1 To Len(entree)
            ' "@" ends a record and is not kept, and CR and LF are dropped, so a record may span
            ' several lines. trtetiq empties stri through its ByRef parameter, so each record
            ' starts from an empty buffer.
            If Mid(entree, i, 1) = "@" Then
                trtetiq(stri, retour2, ss, nba, nbf, widentnew + 1)
            ElseIf Mid(entree, i, 1) = vbCr Or Mid(entree, i, 1) = vbLf Then
                stri = stri
            Else
                stri = stri & Mid(entree, i, 1)
            End If
            ' ss holds the level trtetiq took from characters 4-5 of the previous record. While it
            ' is 0, a buffer reaching 128 characters is dispatched without waiting for "@"; any
            ' non-zero level turns this cut off until a record of level 0 arrives.
            If ss = 0 And Len(stri) = 128 Then
                trtetiq(stri, retour2, ss, nba, nbf, widentnew + 1)
            End If
        Next
        RSPTraiteRSP = -1
        Exit Function
Err_RSP_traitement:
        MsgBox("Erreur " & Err.Number & "(" & ErrorToString() & ") en cours de traitement d'un fichier Rejets/Signalement/Paiements", vbExclamation, "TransCAM")
        RSPTraiteRSP = 0
    End Function
    ''' <summary>
    ''' Dispatches one record by its first three characters. Header types update rsp_courant, desti,
    ''' NoLot, nofact or datefic; detail types call the writers; "290", "294" and "295" record
    ''' rejections; unknown types are reported in retour. After every type, niveau is set, the whole
    ''' rsp_courant is passed to interface_librairie.receptionRSP, and wstr is emptied, which clears
    ''' the caller's buffer.
    ''' </summary>
    Public Sub trtetiq(ByRef wstr As String, ByRef retour As String, ByRef niveau As Int16, ByRef nba As Int16, ByRef nbf As Int16, ByVal identRSP As Integer)
        Dim mydecision As String
        Dim datefinmois As String
        Dim stri As String
        mydecision = Left(wstr, 3)
        Select Case mydecision
            Case "000"
                rsp_courant.RSPregime = "00"
                rsp_courant.RSPcaisse = "000"
                rsp_courant.RSPcentre = "000"
                ' Sender number from characters 6-19. Regime, caisse and centre start at "00",
                ' "000" and "000", and only the sender types listed below replace them with
                ' characters 12-13, 14-16 and 17-19.
                rsp_courant.RSPemetteur = Mid(wstr, 6, 14)
                Select Case Mid(wstr, 4, 2)
                    Case "CS"
                    Case "OC"
                    ' "CS", "OC" and any unlisted sender type keep the default values.
                    Case "AN", "BF", "CC", "CE", "CF", "CI", "CM", "CP", "CR", "CT", "EN", "MA", "OT", "PB", "RP", "SE", "SI", "SM", "SR", "TE", "TP"
                        rsp_courant.RSPregime = Mid(wstr, 12, 2)
                        rsp_courant.RSPcaisse = Mid(wstr, 14, 3)
                        rsp_courant.RSPcentre = Mid(wstr, 17, 3)
                End Select
                rsp_courant.RSParchivage = ""
                ' Character 70 selects the code stored in RSPdevise: "U" gives "E", anything else
                ' gives "F".
                If Mid(wstr, 70, 1) = "U" Then
                    rsp_courant.RSPdevise = "E"
                Else
                    rsp_courant.RSPdevise = "F"
                End If
                ' Norm codes at 62-64 that appear in the list pass silently; any other code is
                ' logged with the run ident, and processing continues.
                Select Case Mid(wstr, 62, 3)
                    Case "576", "578", "580", "603", "613", "900"
                    Case Else
                        Log("RSP " & Trim(Str(identRSP)) & " Norme : " & Mid(wstr, 62, 3))
                End Select
            Case "010"
                retour = retour
            Case "020"
                ' Everything after character 11 is the mandataire. Spaces become "0" before the
                ' filter comparisons made by the detail records.
                rsp_courant.RSPmandataire = Right(wstr, Len(wstr) - 11)
                rsp_courant.RSPmandataire = rsp_courant.RSPmandataire.Replace(" ", "0")
            Case "040"
                ' A repeated destination is not reported again; a new one is appended to retour
                ' and becomes desti.
                If Mid(wstr, 6, 15) = desti Then Exit Select
                retour = retour & "Destinataire: " & Right(wstr, Len(wstr) - 7) & vbCrLf
                desti = Mid(wstr, 6, 15)
            Case "070"
                ' Characters 6-11 are read as xx/xx/xx. When IsDate accepts the text, it is
                ' assigned to datefic by implicit conversion, so the day/month order follows the
                ' current culture.
                If IsNumeric(Mid(wstr, 6, 6)) Then
                    If IsDate(Mid(wstr, 6, 2) & "/" & Mid(wstr, 8, 2) & "/" & Mid(wstr, 10, 2)) Then
                        datefic = Mid(wstr, 6, 2) & "/" & Mid(wstr, 8, 2) & "/" & Mid(wstr, 10, 2)
                    End If
                End If
            Case "080"
                NoLot = Right(wstr, Len(wstr) - 5)
            Case "150"
            Case "100"
                nofact = Right(wstr, Len(wstr) - 5)
                rsp_courant.RSPnumFacture = nofact
            Case "110"
                rsp_courant.RSPassure = Trim(Right(wstr, Len(wstr) - 5))
            Case "120"
                rsp_courant.RSPnompatient = Trim(Mid(wstr, 13, 25))
                rsp_courant.RSPprenompatient = Trim(Mid(wstr, 38, 15))
            ' The archive reference keeps everything after character 5, cut to 30 characters for
            ' the stored value; retour shows it uncut.
            Case "160"
                rsp_courant.RSParchivage = Right(wstr, Len(wstr) - 5)
                If Len(rsp_courant.RSParchivage) > 30 Then
                    rsp_courant.RSParchivage = Left(rsp_courant.RSParchivage, 30)
                End If
                retour = retour & "Archivage: " & Right(wstr, Len(wstr) - 5) & vbCrLf
            Case "210", "212", "216"
                ' The six-digit fields at 16, 22 and 28 give prescription, start and end of care.
                ' Each is stored as mm/dd/yyyy when numeric and a valid date, otherwise as "",
                ' which makes the writers skip it.
                If IsNumeric(Mid(wstr, 16, 6)) Then
                    If IsDate(Mid(wstr, 16, 2) & "/" & Mid(wstr, 18, 2) & "/" & Mid(wstr, 20, 2)) Then
                        rsp_courant.RSPdateprescription = VB6.Format(CDate(Mid(wstr, 16, 2) & "/" & Mid(wstr, 18, 2) & "/" & Mid(wstr, 20, 2)), "mm/dd/yyyy")
                    Else
                        rsp_courant.RSPdateprescription = ""
                    End If
                Else
                    rsp_courant.RSPdateprescription = ""
                End If
                If IsNumeric(Mid(wstr, 22, 6)) Then
                    If IsDate(Mid(wstr, 22, 2) & "/" & Mid(wstr, 24, 2) & "/" & Mid(wstr, 26, 2)) Then
                        rsp_courant.RSPdatedessoins = VB6.Format(CDate(Mid(wstr, 22, 2) & "/" & Mid(wstr, 24, 2) & "/" & Mid(wstr, 26, 2)), "mm/dd/yyyy")
                    Else
                        rsp_courant.RSPdatedessoins = ""
                    End If
                Else
                    rsp_courant.RSPdatedessoins = ""
                End If
                If IsNumeric(Mid(wstr, 28, 6)) Then
                    If IsDate(Mid(wstr, 28, 2) & "/" & Mid(wstr, 30, 2) & "/" & Mid(wstr, 32, 2)) Then
                        rsp_courant.RSPdatefinsoins = VB6.Format(CDate(Mid(wstr, 28, 2) & "/" & Mid(wstr, 30, 2) & "/" & Mid(wstr, 32, 2)), "mm/dd/yyyy")
                    Else
                        rsp_courant.RSPdatefinsoins = ""
                    End If
                Else
                    rsp_courant.RSPdatefinsoins = ""
                End If
                retour = retour & " Facture : " & nofact & vbCrLf & vbCrLf
                ' Mandataire filter used before every writer call. A row is written when no filter
                ' is configured, when the filter equals the record's mandataire, or when that
                ' mandataire equals bloc1cps.Fields(2).
                If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                    ' Example: characters 53-60 "00012345" with character 61 "N" give montantAmo
                    ' -123.45. Both signed amounts are added to the running totals before the row
                    ' is written, with character 86 as sup.
                    Dim montantAmo As Double = Val(Mid(wstr, 53, 8)) / 100
                    Dim montantComp As Double = Val(Mid(wstr, 102, 8)) / 100
                    If Mid(wstr, 61, 1) <> "P" Then
                        montantAmo = -montantAmo
                        montantComp = -montantComp
                    End If
                    rsp_courant.RSPtotalMontantAmo = rsp_courant.RSPtotalMontantAmo + montantAmo
                    rsp_courant.RSPtotalMontantComp = rsp_courant.RSPtotalMontantComp + montantComp
                    updbdm(Mid(wstr, 86, 1), montantAmo, Val(nofact), wstr, Val(identRSP))
                End If
            Case "220"
            Case "250"
                retour = retour & "Mouv Financier: " & Right(wstr, Len(wstr) - 5) & vbCrLf
                ' The amount is in characters 30-37 and the sign in character 38. Example:
                ' "00002000" with "P" gives 20.00, any other sign gives -20.00.
                If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                    If Mid(wstr, 38, 1) = "P" Then
                        updbdm250("", Val(Mid(wstr, 30, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    Else
                        updbdm250("", -1 * Val(Mid(wstr, 30, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                    End If
                End If
            Case "261"
                retour = retour & "Paiements ponctuels ou forfait: " & Right(wstr, Len(wstr) - 5) & vbCrLf
                If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                    ' The amount in characters 11-18 is passed unsigned.
                    updbdm261("", Val(Mid(wstr, 11, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                End If
            Case "990"
                ' The announced total is taken only for norms 576/580 with sub-code "003", or norm
                ' 531 with "002". Mid(wstr, 3, 3) starts at the last digit of "990", so "003"
                ' matches when characters 4-5 are "03". The total in characters 31-41 is in cents
                ' and turns negative unless the last character is "P"; updbdtotal then reconciles
                ' it.
                If rsp_courant.RSPnorme = "580" Or rsp_courant.RSPnorme = "576" Then
                    retour = retour & "990 : " & wstr & vbCrLf
                    If Mid(wstr, 3, 3) = "003" Then
                        rsp_courant.RSPtotalMontantPaye = Val(Mid(wstr, 31, 11)) / 100
                        If Not Mid(wstr, Len(wstr), 1) = "P" Then rsp_courant.RSPtotalMontantPaye = -rsp_courant.RSPtotalMontantPaye
                        updbdtotal(Val(identRSP), rsp_courant.RSPtotalMontantPaye)
                    End If
                ElseIf rsp_courant.RSPnorme = "531" Then
                    retour = retour & "990 : " & wstr & vbCrLf
                    If Mid(wstr, 3, 3) = "002" Then
                        rsp_courant.RSPtotalMontantPaye = Val(Mid(wstr, 31, 11)) / 100
                        If Not Mid(wstr, Len(wstr), 1) = "P" Then rsp_courant.RSPtotalMontantPaye = -rsp_courant.RSPtotalMontantPaye
                        updbdtotal(Val(identRSP), rsp_courant.RSPtotalMontantPaye)
                    End If
                End If
            Case "999"
            Case "290"
                ' Blank characters 8-10 mark a count record, and characters 41-45 are added to
                ' nbf. Otherwise the record is a rejection: the text from character 18 up to the
                ' next-to-last character, plus the insured and regime/caisse, is stored through
                ' updbdr, and nba counts it.
                If Mid(wstr, 8, 3) = "   " Then
                    nbf = nbf + Val(Mid(wstr, 41, 5))
                Else
                    retour = retour & "REJET: " & Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                    stri = Trim(Mid(wstr, 18, Len(wstr) - 18)) & " (Assuré : " & Trim(rsp_courant.RSPassure) & " " & rsp_courant.RSPregime & "/" & rsp_courant.RSPcaisse & ")"
                    updbdr(stri, Val(nofact), NoLot)
                    nba = nba + 1
                End If
            Case "071"
                ' A non-numeric or "000000" field gives the zero OLE Automation date from
                ' DateTime.FromOADate(0) instead of a text date.
                If IsNumeric(Mid(wstr, 6, 6)) And Mid(wstr, 6, 6) <> "000000" Then
                    rsp_courant.RSPdatecomptable = Mid(wstr, 6, 2) & "/" & Mid(wstr, 8, 2) & "/" & Mid(wstr, 10, 2)
                Else
                    rsp_courant.RSPdatecomptable = DateTime.FromOADate(0)
                End If
                rsp_courant.RSPlibellevir1 = Trim(Mid(wstr, 12, 32))
                rsp_courant.RSPlibellevir2 = Trim(Mid(wstr, 44, 32))
                rsp_courant.RSPpayeur = Trim(Mid(wstr, 76, 10))
            Case "081"
                rsp_courant.RSPtyperetour = Mid(wstr, 6, 2)
                rsp_courant.RSPlieuexecution = Trim(Mid(wstr, 8, 14))
            Case "102"
                ' The invoice number is nine characters at 6-14, and NoLot is replaced by the
                ' 3-character lot at 21-23.
                nofact = Mid(wstr, 6, 9)
                rsp_courant.RSPcomplementfacture = Trim(Mid(wstr, 15, 6))
                rsp_courant.RSPlot = Mid(wstr, 21, 3)
                NoLot = rsp_courant.RSPlot
                ' These dates are set only when non-zero, so otherwise the previous invoice's
                ' value stays. CDate follows the current culture, and CStr stores the result as
                ' text for majrsbd's IsDate checks.
                If IsNumeric(Mid(wstr, 24, 6)) And Mid(wstr, 24, 6) <> "000000" Then
                    rsp_courant.RSPdatecreationlot = CStr(CDate(Mid(wstr, 24, 2) & "/" & Mid(wstr, 26, 2) & "/" & Mid(wstr, 28, 2)))
                End If
                rsp_courant.RSPtypefacturePS = Mid(wstr, 30, 1)
                If IsNumeric(Mid(wstr, 31, 6)) And Mid(wstr, 31, 6) <> "000000" Then
                    rsp_courant.RSPdatefacturation = CStr(CDate(Mid(wstr, 31, 2) & "/" & Mid(wstr, 33, 2) & "/" & Mid(wstr, 35, 2)))
                End If
                rsp_courant.RSPtraitementAMC = Trim(Mid(wstr, 37, 1))
                rsp_courant.RSPNatureass = Trim(Mid(wstr, 38, 2))
            Case "103"
                ' Characters 108-132 and 133-147 fill both the patient and the beneficiary names.
                rsp_courant.RSPnompatient = Trim(Mid(wstr, 108, 25))
                rsp_courant.RSPprenompatient = Trim(Mid(wstr, 133, 15))
                rsp_courant.RSPimmatass = Trim(Mid(wstr, 6, 13))
                rsp_courant.RSPcleimmatass = Trim(Mid(wstr, 19, 2))
                rsp_courant.RSPassure = rsp_courant.RSPimmatass & "(" & rsp_courant.RSPcleimmatass & ")"
                rsp_courant.RSPnomass = Trim(Mid(wstr, 21, 25))
                rsp_courant.RSPnomusageass = Trim(Mid(wstr, 46, 25))
                rsp_courant.RSPprenomass = Trim(Mid(wstr, 71, 15))
                rsp_courant.RSPNIRindiv = Trim(Mid(wstr, 86, 13))
                rsp_courant.RSPcleNIRindiv = Trim(Mid(wstr, 99, 2))
                rsp_courant.RSPbendnaiss = Trim(Mid(wstr, 101, 6))
                rsp_courant.RSPbenrnaiss = Trim(Mid(wstr, 107, 1))
                rsp_courant.RSPbennom = Trim(Mid(wstr, 108, 25))
                rsp_courant.RSPbenprenom = Trim(Mid(wstr, 133, 15))
                rsp_courant.RSPbenunitegest = Trim(Mid(wstr, 148, 4))
                ' Resetting both idents at each "103" record keeps the following "262" and "295"
                ' records from updating rows of a previous invoice.
                rsp_courant.RSPident261 = 0
                rsp_courant.RSPident294 = 0
            Case "198"
                ' A zero amount (characters 15-22 all "0") is written only for status R or D; a
                ' non-zero amount is always written, subject to the filter. Character 23 is the
                ' sign.
                rsp_courant.RSPdateprescription = ""
                retour = retour & " Facture 580 : " & nofact & vbCrLf & vbCrLf
                If Mid(wstr, 15, 8) = "00000000" Then
                    If Mid(wstr, 14, 1) = "R" Or Mid(wstr, 14, 1) = "D" Then
                        If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                            If Mid(wstr, 23, 1) = "P" Then
                                updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            Else
                                updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            End If
                        End If
                    End If
                Else
                    If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                        If Mid(wstr, 23, 1) = "P" Then
                            updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        Else
                            updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        End If
                    End If
                End If

            Case "199"
                rsp_courant.RSPdateprescription = ""
                retour = retour & " Facture AMC 580 : " & nofact & vbCrLf & vbCrLf
                ' When both amount fields are zero with status R or D, the record is written by
                ' updbdm198 like a "198"; otherwise updbdm199 is called with sup "S".
                If Mid(wstr, 15, 8) = "00000000" And Mid(wstr, 25, 9) = "000000000" Then
                    If Mid(wstr, 14, 1) = "R" Or Mid(wstr, 14, 1) = "D" Then
                        If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                            If Mid(wstr, 23, 1) = "P" Then
                                updbdm198("", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            Else
                                updbdm198("", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                            End If
                        End If
                    End If
                Else
                    If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                        If Mid(wstr, 23, 1) = "P" Then
                            updbdm199("S", Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        Else
                            updbdm199("S", -1 * Val(Mid(wstr, 15, 8)) / 100, Val(nofact), wstr, Val(identRSP))
                        End If
                    End If
                End If
            Case "262"
                rsp_courant.RSPdateprescription = ""
                retour = retour & " Facture 580 : " & nofact & vbCrLf & vbCrLf
                rsp_courant.RSPimmatass = Trim(Mid(wstr, 91, 13))
                rsp_courant.RSPcleimmatass = Trim(Mid(wstr, 104, 2))
                rsp_courant.RSPbendnaiss = Trim(Mid(wstr, 106, 6))
                rsp_courant.RSPbenrnaiss = Trim(Mid(wstr, 112, 1))
                ' Characters 114-119 are tried as an xx/xx/xx date. If valid, the date is stored
                ' as mm/dd/yyyy; otherwise the slashed text is kept as is.
                datefinmois = Mid(wstr, 114, 2) & "/" & Mid(wstr, 116, 2) & "/" & Mid(wstr, 118, 2)
                If IsDate(datefinmois) Then
                    rsp_courant.RSPdatedessoins = VB6.Format(CDate(datefinmois), "mm/dd/yyyy")
                Else
                    rsp_courant.RSPdatedessoins = datefinmois
                End If
                If (wmandataire = "" Or wmandataire = rsp_courant.RSPmandataire Or rsp_courant.RSPmandataire = bloc1cps.Fields(2)) Then
                    updbdm262("", rsp_courant.RSPmontantforfait, Val(nofact), wstr, Val(identRSP))
                End If
            Case "294"
                retour = retour & "REJET: " & Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                ' Character 96 selects the message layout, with fields separated by "#". "L" adds
                ' 98-102, the care date at 103-108 and a trailing text at 123-152, and "A" also
                ' adds 118-122. Other values keep only code, label and insured. updbdr cuts the
                ' result to 100 characters.
                stri = Trim(Mid(wstr, 96, 1))
                Select Case stri
                    Case "L"
                        stri = "" &
                        Trim(Mid(wstr, 6, 10)) & "#" &
                        Trim(Mid(wstr, 16, 80)) & "#" &
                        Trim(Mid(wstr, 96, 1)) & "#" &
                        Trim(Mid(wstr, 98, 5)) & "# Soins du " &
                        Trim(Mid(wstr, 103, 6)) &
                        " (Assuré : " & Trim(rsp_courant.RSPassure) & " " & rsp_courant.RSPregime & "/" & rsp_courant.RSPcaisse & ")  " & Trim(Mid(wstr, 123, 30))
                        updbdr(stri, Val(nofact), NoLot)
                    Case "A"
                        stri = "" &
                        Trim(Mid(wstr, 6, 10)) & "#" &
                        Trim(Mid(wstr, 16, 80)) & "#" &
                        Trim(Mid(wstr, 96, 1)) & "#" &
                        Trim(Mid(wstr, 98, 5)) & "#" &
                        Trim(Mid(wstr, 118, 3)) & "#" &
                        Trim(Mid(wstr, 121, 2)) & "# Soins du " &
                        Trim(Mid(wstr, 103, 6)) &
                        " (Assuré : " & Trim(rsp_courant.RSPassure) & " " & rsp_courant.RSPregime & "/" & rsp_courant.RSPcaisse & ")  " & Trim(Mid(wstr, 123, 30))
                        updbdr(stri, Val(nofact), NoLot)
                    Case Else
                        ' Regime "00" is the default left by a "000" header whose sender type is
                        ' not in the list. In that case the payer replaces regime/caisse in the
                        ' message.
                        If rsp_courant.RSPregime = "00" Then
                            stri = "" &
                            Trim(Mid(wstr, 6, 10)) & "#" &
                            Trim(Mid(wstr, 16, 80)) & "#" &
                            Trim(Mid(wstr, 96, 1)) & "# (Assuré : " & Trim(rsp_courant.RSPassure) & " " & rsp_courant.RSPpayeur & ")"
                            updbdr(stri, Val(nofact), NoLot)
                        Else
                            stri = "" &
                               Trim(Mid(wstr, 6, 10)) & "#" &
                               Trim(Mid(wstr, 16, 80)) & "#" &
                               Trim(Mid(wstr, 96, 1)) & "# (Assuré : " & Trim(rsp_courant.RSPassure) & " " & rsp_courant.RSPregime & "/" & rsp_courant.RSPcaisse & ")"
                            updbdr(stri, Val(nofact), NoLot)
                        End If
                End Select
            Case "295"
                retour = retour & "SUITE REJET: " & Right(wstr, Len(wstr) - 5) & " Lot : " & NoLot & " Facture : " & nofact & vbCrLf
                ' Characters 8-135 are appended to the remarks of the last rejection row through
                ' RSPident294, which is 0 after a "103" reset.
                updbdr295(Trim(Mid(wstr, 8, 128)), rsp_courant.RSPident294)
            Case Else
                If Len(wstr) > 5 Then
                    retour = retour & "ERREUR " & Right(wstr, Len(wstr) - 5) & vbCrLf
                Else
                    retour = retour & "ERREUR " & wstr & vbCrLf
                End If
        End Select
        ' niveau returns to the caller's ss; Val yields 0 for any non-numeric pair as well as for
        ' "CP".
        If Mid(wstr, 4, 2) = "CP" Then
            niveau = 0
        Else
            niveau = Val(Mid(wstr, 4, 2))
        End If
        ' receptionRSP receives the context after every record, including those that changed
        ' nothing.
        interface_librairie.receptionRSP(rsp_courant)
        wstr = ""
    End Sub
    ''' <summary>
    ''' Reconciles a run: it adds montantact, mtcomp, mtalsace and montantsup over every
    ''' retourpaiements row with this identrsp, then compares the sum with the announced total. If
    ''' they differ after rounding to cents, it appends one row whose montantact is the difference.
    ''' </summary>
    Public Sub updbdtotal(ByVal norsp As Int64, ByVal montant As String)
        Dim itot As Double
        Dim rs1 As Recordset
        Dim rs As Recordset
        Dim stri As String
        rs1 = Nothing
        itot = 0
        rs = base_envoi.OpenRecordset("select * from retourpaiements where identrsp=" & norsp, RecordsetTypeEnum.dbOpenSnapshot)
        Do While Not rs.EOF
            itot = itot + zerorsinull(rs.Fields("montantact")) + zerorsinull(rs.Fields("mtcomp")) + zerorsinull(rs.Fields("mtalsace")) + zerorsinull(rs.Fields("montantsup"))
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        ' Example: an announced 100.00 against rows summing 99.97 logs a 0.03 correction and
        ' appends a row with montantact 0.03.
        If Math.Round(itot - CDbl(montant), 2) = 0 Then
            stri = "RSP : " & norsp & " montants unitaires et total identiques "
            Log(stri)
        Else
            stri = "RSP : " & norsp & " montants unitaires et total différents on corrige de " & Format(CDbl(montant) - itot, "######0.00")
            Log(stri)
            rs1 = base_envoi.OpenRecordset("select * from retourpaiements where identrsp=" & norsp, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbAppendOnly)
            rs1.AddNew()
            ' These assignments change the shared context: patient names and NoLot are cleared and
            ' RSPtyperetour is set to 99. They remain so for any record processed after the total.
            rsp_courant.RSPnompatient = ""
            rsp_courant.RSPprenompatient = ""
            NoLot = ""
            rsp_courant.RSPtyperetour = 99
            ' The balancing row has no invoice (fsecreation 0) and carries the run ident in
            ' identRSP.
            majrsbd(rs1, 0, norsp)
            rs1.Fields("tpcomp").Value = 0
            rs1.Fields("mtcomp").Value = 0
            rs1.Fields("basecomp").Value = 0
            rs1.Fields("montantact").Value = Math.Round(CDbl(montant) - itot, 2)
            rs1.Fields("depense").Value = 0
            rs1.Fields("tcalsace").Value = "0"
            rs1.Fields("mtalsace").Value = 0
            rs1.Update(UpdateTypeEnum.dbUpdateRegular)
            rs1.Close()
            rs1 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Appends mess to ERSP_REMARQUES of the ERREURS_RSP row whose ersp_ident is iderr. When no
    ''' such row exists, for instance with iderr 0, nothing changes.
    ''' </summary>
    Public Sub updbdr295(ByVal mess As String, ByVal iderr As Int32)
        Dim rs As Recordset
        sqlstr = "select * from ERREURS_RSP where ersp_ident=" & Trim(Str(iderr))
        rs = base_envoi.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF = False And rs.BOF = False Then
            Dim stri As String
            stri = videsinull(rs.Fields("ERSP_REMARQUES"))
            rs.Edit()
            rs.Fields("ERSP_REMARQUES").Value = stri & mess
            rs.Update(UpdateTypeEnum.dbUpdateRegular)
        End If
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Records one rejection in ERREURS_RSP, linked to the sent lot when one can be found. The new
    ''' row's ident is stored in RSPident294 for later "295" records, and the invoice's stockage_DES
    ''' entry is flagged.
    ''' </summary>
    Public Sub updbdr(ByRef mess As String, ByRef nofacture As Integer, ByVal NoLot As String)
        Dim rs As Recordset
        Dim rs1 As Recordset
        Dim strsql As String

        sqlstr = "select * from ERREURS_RSP"
        rs = base_envoi.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        rs.AddNew()
        ' Messages longer than 100 characters are cut to their first 100.
        If Len(mess) <= 100 Then
            rs.Fields("ERSP_LIBELLE").Value = mess
        Else
            rs.Fields("ERSP_LIBELLE").Value = Left(mess, 100)
        End If
        rs.Fields("ERSP_DATE_RSP").Value = Today & " " & TimeOfDay
        rs.Fields("ERSP_NO_FSE").Value = Trim(Str(nofacture))

        ' The last three characters of NoLot select the lookup. Example: "12345" gives Val 345, so
        ' env_arl_no_lot = 345 is queried. A non-numeric or zero tail such as "A0B" is matched as
        ' text on env_arl_no_lot_dre, with quotes doubled. The highest env_code comes first.
        If Val(Right(NoLot, 3)) = 0 Then
            rs1 = base_envoi.OpenRecordset("select * from envoi_lot where env_arl_no_lot_dre = '" & Replace(UCase(Right(NoLot, 3)), "'", "''") & "' order by env_code desc", RecordsetTypeEnum.dbOpenSnapshot)
        Else
            rs1 = base_envoi.OpenRecordset("select * from envoi_lot where env_arl_no_lot = " & Trim(Str(Val(Right(NoLot, 3)))) & " order by env_code desc", RecordsetTypeEnum.dbOpenSnapshot)
        End If
        If Not rs1.EOF Then
            rs.Fields("ERSP_NO_LOT").Value = rs1.Fields("env_code").Value

            ' When a lot is found, the received lot text (up to 30 characters) and the transmitted
            ' number are stored; numeric tails lose leading zeros, so "007" becomes "7". When none
            ' is found, the raw lot text goes into ERSP_NO_LOT.
            rs.Fields("ERSP_NO_LOT_RSP").Value = Left(NoLot, 30)
            If Val(Right(NoLot, 3)) = 0 Then
                rs.Fields("ERSP_NO_LOT_TRANS").Value = Right(NoLot, 3)
            Else
                rs.Fields("ERSP_NO_LOT_TRANS").Value = VB6.Format(Right(NoLot, 3), "0")
            End If
        Else
            rs.Fields("ERSP_NO_LOT").Value = Left(NoLot, 30)
        End If
        rs.Update(UpdateTypeEnum.dbUpdateRegular)
        ' In a DAO dynaset, added rows appear at its end, so MoveLast reaches the new row and its
        ' ersp_ident.
        rs.MoveLast()
        rsp_courant.RSPident294 = rs.Fields("ersp_ident").Value
        rs.Close()
        rs = Nothing
        rs1.Close()
        rs1 = Nothing

        ' The invoice's entry in stockage_DES is flagged not accepted, transmitted and
        ' acknowledged; a missing entry is only logged.
        strsql = "SELECT DISTINCTROW stockage_DES.SDES_CODE, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TRANSMISE, stockage_DES.SDES_ARL " _
            & "From stockage_DES WHERE (((stockage_DES.SDES_CODE)=" & Trim(Str(nofacture)) & "));"

        rs1 = base_envoi.OpenRecordset(strsql, RecordsetTypeEnum.dbOpenDynaset)
        If Not rs1.EOF Then
            rs1.Edit()
            rs1.Fields("SDES_ACCEPTEE").Value = False
            rs1.Fields("SDES_TRANSMISE").Value = True
            rs1.Fields("SDES_ARL").Value = True
            rs1.Update(UpdateTypeEnum.dbUpdateRegular)
        Else
            Log("FSE " & Trim(Str(nofacture)) & " non trouvée en réception RSP")
        End If
        rs1.Close()
        rs1 = Nothing
    End Sub
    ''' <summary>
    ''' Checks whether the returned amounts settle the stored payment lines of invoice fse in bdd,
    ''' and if so marks those lines paid. The Integer result is the converted Boolean: -1 when the
    ''' lines were settled, 0 otherwise.
    ''' </summary>
    Public Function traitementretour(ByRef fse As Object, ByRef montantacte As Double, ByRef montantsup As Double, ByRef depense As Double, ByRef montantcomp As Double) As Integer
        Dim oktraitepaiement As Boolean
        oktraitepaiement = False
        sqlstr = "select * from paiements where nofse=" & Trim(Str(fse)) & " order by typetierspayant desc"
        Dim rs As Recordset
        Dim dueCPAM As Double
        Dim dueComp As Double
        Dim payeCOMP As Double
        rs = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        ' With no payment line, 0 is returned and nothing changes.
        If rs.BOF And rs.EOF Then
            rs.Close()
            Return oktraitepaiement
        End If
        Do While Not rs.EOF
            ' "CPAM" and "COMP" lines add their due amount; any other type, including empty, adds
            ' its paid amount.
            Select Case videsinull(rs.Fields("typetierspayant"))
                Case "CPAM"
                    dueCPAM = dueCPAM + zerorsinull(rs.Fields("montantdu"))
                Case "COMP"
                    dueComp = dueComp + zerorsinull(rs.Fields("montantdu"))
                Case Else
                    payeCOMP = payeCOMP + zerorsinull(rs.Fields("montantpaye"))
            End Select
            rs.MoveNext()
        Loop
        ' And binds tighter than Or. The lines match either when both direct comparisons agree
        ' after arrondi1, or when both sums are within 0.05 of the returned amounts multiplied by
        ' 6.55957. Example: returned amounts of 10 and depense 10 match dues of 10 directly, or
        ' dues of 65.60 by the second test.
        If arrondi1(dueCPAM + dueComp) = arrondi1(montantacte + montantcomp + montantsup) And
            arrondi1(dueCPAM + dueComp + payeCOMP) = arrondi1(depense) Or
            Math.Abs(dueCPAM + dueComp - (montantacte + montantcomp + montantsup) * 6.55957) < 0.05 And
            Math.Abs(dueCPAM + dueComp + payeCOMP - depense * 6.55957) < 0.05 Then
            oktraitepaiement = True
            rs.MoveFirst()
            Do While Not rs.EOF
                ' Each line with a non-empty type is marked paid with its due amount and its type
                ' is cleared. A second call therefore sees these lines in the "other" group and
                ' only sums their paid amounts.
                If videsinull(rs.Fields("typetierspayant")) <> "" Then
                    rs.Edit()
                    rs.Fields("montantpaye").Value = zerorsinull(rs.Fields("montantdu"))
                    rs.Fields("typetierspayant").Value = ""
                    rs.Update(UpdateTypeEnum.dbUpdateRegular)
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
        Return oktraitepaiement
    End Function
End Module
