' Records payments and deletes rows tied to an invoice number in a DAO database.
' supprimerreglement and supprimeractes delete each paiements or actes row for one nofse.
' enregregfsetla rebuilds the paiements rows for a stored invoice by walking its unsigned FSE
' groups. reglementpartiel adds one partial payment to the module-wide ereglement batch. Within
' one pass of enregregfsetla, the exemption flag from group 1410 and the rebate total from groups
' 1610 are only read when group 1910 is met, so those groups must come before it in sfse_code
' order.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Public Module mreglement

    Public listeIdentifiantsReglements As New List(Of Short)
    Public listeIdentifiantsTiersPayants As New List(Of Short)
    ''' <summary>
    ''' Amount and currency of the latest type 99 payment taken by reglementpartiel, a payment that
    ''' is left out of qtepai2035.
    ''' </summary>
    Public montantareporter As Double
    Public monnaieareporter As String
    ''' <summary>
    ''' Payment batch filled by reglementpartiel, which writes pai at index nbpai after raising it
    ''' and caps nbpai at 9.
    ''' </summary>
    Public ereglement As mpaiements.reglements

    Public complementprestationnuit, anciencomplementprestationnuit As Double
    Public anciennedatecomplementprestationnuit As Date
    Public complementprestationferie As Double
    Public complementprestationurgence As Double
    Public complementprestationnuitsfi As Double
    Public complementprestationferiesfi As Double

    ''' <summary>
    ''' Walks a dynaset of the matching paiements rows, deleting the current row before moving on,
    ''' and returns 0 once done; a DAO error is raised to the caller rather than turned into a
    ''' return code.
    ''' </summary>
    Function supprimerreglement(ByRef db As dao.Database, ByVal nofse As Integer)
        Dim rs As dao.Recordset
        Dim sqlstr As String
        Dim chaine As String

        chaine = "Suppression reglements identifiant : " + Trim(Str(nofse))
        Log(chaine)

        sqlstr = "select * from paiements where nofse=" + Trim(Str(nofse)) + ";"
        rs = db.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
        ' Testing EOF and BOF together skips the loop on an empty result.
        If Not (rs.EOF And rs.BOF) Then
            While rs.EOF = False
                rs.Delete()
                rs.MoveNext()
            End While
        End If
        rs.Close()
        rs = Nothing

        supprimerreglement = 0
    End Function

    ''' <summary>
    ''' Same pattern as supprimerreglement, applied to the actes table.
    ''' </summary>
    Function supprimeractes(ByRef db As dao.Database, ByVal nofse As Integer)
        Dim rs As dao.Recordset
        Dim sqlstr As String
        Dim chaine As String

        chaine = "Suppression actes identifiant : " + Trim(Str(nofse))
        Log(chaine)

        sqlstr = "select * from actes where nofse=" + Trim(Str(nofse)) + ";"
        rs = db.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
        ' An unknown nofse deletes nothing and still returns 0.
        If Not (rs.EOF And rs.BOF) Then
            While rs.EOF = False
                rs.Delete()
                rs.MoveNext()
            End While
        End If
        rs.Close()
        rs = Nothing

        supprimeractes = 0
    End Function

    ''' <summary>
    ''' Replaces the paiements rows of one stored invoice with rows built from its FSE groups,
    ''' splitting the amount between patient, CPAM and COMP according to the exemption flag and the
    ''' complementary amount.
    ''' </summary>
    Sub enregregfsetla(ByVal nofact As Integer)
        Dim identmaxpai As Object
        Dim typexo As String = ""
        Dim rssv As dao.Recordset
        Dim rsdes As dao.Recordset
        Dim gr As GroupeSV = New GroupeSV
        Dim temppse(202) As String
        Dim montantRemisesConventionnelles As Double
        Dim chamber As String = ""
        montantRemisesConventionnelles = 0
        ' Numbers below 1000000 are taken as a stored DES code, larger ones as a TLA invoice
        ' number. A TLA number is swapped for the matching sdes_code, so the FSE and paiements
        ' queries below use the stored code; for example 1000042 is looked up in SDES_NO_FACT_TLA
        ' and, if found, nofact becomes its sdes_code.
        If nofact < 1000000 Then
            rsdes = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " + CStr(nofact) + "")
        Else
            rsdes = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA = " + CStr(nofact) + "")
            If rsdes.EOF = False And rsdes.EOF = False Then
                nofact = rsdes.Fields("sdes_code").Value
            End If
        End If

        ' Only unsigned FSE groups are read, in sfse_code order, and that order decides which
        ' groups have already been seen when group 1910 is reached.
        rssv = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " + CStr(nofact) + " and SFSE_SIGNEE = false order by sfse_code")
        If Not rssv.EOF Then
            rssv.MoveFirst()
            Do While rssv.EOF = False
                ' Loading the stored block into gr.Buffer is what makes TypeDeGroupe and Champ
                ' reflect the current row.
                gr.Buffer = rssv.Fields("SFSE_SSVBLOC").Value
                Select Case gr.TypeDeGroupe
                    Case 1410
                        ' Kept for the later 1910 group, where a value of "1" gives a single
                        ' patient row with no third-party split.
                        typexo = gr.Champ(0)
                    Case 1610
                        ' Champ(0) indexes temppse, so it must lie between 0 and 202 or the access
                        ' fails. The amount in Champ(5) is counted as a rebate only when
                        ' estforfaitdentaireCMU accepts Champ(3), and later totals and patient
                        ' amounts subtract it.
                        If temppse(CInt(Val(gr.Champ(0)))) = "" Then
                            If donfds.estforfaitdentaireCMU(gr.Champ(3)) Then
                                montantRemisesConventionnelles = montantRemisesConventionnelles + MontantSSV2Double(gr.Champ(5))
                            End If
                        End If
                    Case 1910
                        ' chamber gathers a text summary of the totals with two decimals, the
                        ' total being Champ(1) less rebates.
                        chamber = chamber + vbCrLf + "TOTAL : " + VB6.Format(MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles, "#0.00") + "€ "
                        ' A typexo of "1" replaces the AMO, complementary and patient breakdown
                        ' with a no-third-party note.
                        If typexo <> "1" Then
                            chamber = chamber + "  AMO : " + VB6.Format(MontantSSV2Double(gr.Champ(2)), "#0.00") + "€ "
                            If MontantSSV2Double(gr.Champ(5)) > 0 Then
                                chamber = chamber + "  COMP : " + VB6.Format(MontantSSV2Double(gr.Champ(5)), "#0.00") + "€ "
                                ' The patient share shown here is the same figure the patient row
                                ' uses below.
                                chamber = chamber + "  ASSURE : " + VB6.Format(MontantSSV2Double(gr.Champ(3)) - MontantSSV2Double(gr.Champ(5)) - montantRemisesConventionnelles, "#0.00") + "€ "
                            Else
                                chamber = chamber + "  ASSURE : " + VB6.Format(MontantSSV2Double(gr.Champ(3)) - montantRemisesConventionnelles, "#0.00") + "€ "
                            End If
                        Else
                            chamber = chamber + " -  PAS DE TIERS PAYANT"
                        End If

                        chamber = chamber + vbCrLf
                        Dim rs As DAO.Recordset
                        ' Existing rows for the invoice are removed first, so a rerun or a second
                        ' 1910 group replaces the rows instead of adding to them.
                        rs = bdd.OpenRecordset("select * from paiements where nofse = " + CStr(nofact) + "")
                        If Not (rs.EOF And rs.BOF) Then
                            While rs.EOF = False
                                rs.Delete()
                                rs.MoveNext()
                            End While
                        End If
                        rs.Close()
                        rs = Nothing
                        ' identpaiement is assigned in code: the current maximum, read through
                        ' zerosinull, is raised by one before each new row.
                        sqlstr = "select max (identpaiement) as [maxpai] from paiements"
                        rs = bdd.OpenRecordset(sqlstr, dao.RecordsetTypeEnum.dbOpenDynaset)
                        ' On an empty result the sub shows a message and exits without writing any
                        ' row.
                        If rs.EOF And rs.BOF Then MsgBox("Enregistrement des paiements impossible ") : Exit Sub
                        identmaxpai = zerosinull(rs.Fields("maxpai"))
                        rs.Close()
                        rs = Nothing

                        ' rsdes must sit on a DES row at this point, because its fields supply the
                        ' patient name, id and dates of each row written.
                        rs = bdd.OpenRecordset("select * from paiements where nofse = " + CStr(nofact) + "", dao.RecordsetTypeEnum.dbOpenDynaset)
                        ' Exempt case: a single row where the patient pays the whole total less
                        ' rebates, recorded both as paid and as due.
                        If typexo = "1" Then
                            identmaxpai = identmaxpai + 1
                            rs.AddNew()
                            rs.Fields("nofse").Value = nofact
                            rs.Fields("montantpaye").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                            rs.Fields("montantdu").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                            rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                            rs.Fields("novisite").Value = nofact
                            rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                            rs.Fields("hp").Value = "1"
                            rs.Fields("identps").Value = identtableprat
                            rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                            rs.Fields("devise").Value = "E"
                            ' The FSE date from the DES row serves as invoice, payment and visit
                            ' date.
                            rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                            rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                            rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                            rs.Fields("remisenbanque").Value = ""
                            rs.Fields("banquepayeur").Value = ""
                            rs.Fields("modereglement").Value = "0"
                            rs.Fields("typetierspayant").Value = ""
                            rs.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                            rs.Fields("identpaiement").Value = identmaxpai
                            rs.Update(1)
                        Else
                            ' A complementary amount in Champ(5) splits the bill three ways: first
                            ' a patient row, written only when Champ(3) minus Champ(5) minus
                            ' rebates is positive, then an unpaid CPAM row due Champ(2) and an
                            ' unpaid COMP row due Champ(5). With Champ(1)=50, Champ(2)=35,
                            ' Champ(3)=15, Champ(5)=10 and no rebates, the rows are patient paid
                            ' 5, CPAM due 35 and COMP due 10, each with total 50.
                            If MontantSSV2Double(gr.Champ(5)) > 0 Then
                                If MontantSSV2Double(gr.Champ(3)) - MontantSSV2Double(gr.Champ(5)) - montantRemisesConventionnelles > 0 Then
                                    identmaxpai = identmaxpai + 1
                                    rs.AddNew()
                                    rs.Fields("nofse").Value = nofact
                                    rs.Fields("montantpaye").Value = MontantSSV2Double(gr.Champ(3)) - MontantSSV2Double(gr.Champ(5)) - montantRemisesConventionnelles
                                    rs.Fields("montantdu").Value = 0
                                    rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                                    rs.Fields("novisite").Value = nofact
                                    rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                    rs.Fields("hp").Value = "1"
                                    rs.Fields("identps").Value = identtableprat
                                    rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                                    rs.Fields("devise").Value = "E"
                                    rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("remisenbanque").Value = ""
                                    rs.Fields("banquepayeur").Value = ""
                                    rs.Fields("modereglement").Value = "0"
                                    rs.Fields("typetierspayant").Value = ""
                                    rs.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                    rs.Fields("identpaiement").Value = identmaxpai
                                    rs.Update(1)
                                End If
                                ' The CPAM row is written whether or not a patient row was.
                                identmaxpai = identmaxpai + 1
                                rs.AddNew()
                                rs.Fields("nofse").Value = nofact
                                rs.Fields("montantpaye").Value = 0
                                rs.Fields("montantdu").Value = MontantSSV2Double(gr.Champ(2))
                                rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                                rs.Fields("novisite").Value = nofact
                                rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                rs.Fields("hp").Value = "1"
                                rs.Fields("identps").Value = identtableprat
                                rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                                rs.Fields("devise").Value = "E"
                                rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("remisenbanque").Value = ""
                                rs.Fields("banquepayeur").Value = ""
                                rs.Fields("modereglement").Value = "0"
                                rs.Fields("typetierspayant").Value = "CPAM"
                                rs.Fields("payeur").Value = "CPAM"
                                rs.Fields("identpaiement").Value = identmaxpai
                                rs.Update(1)
                                identmaxpai = identmaxpai + 1
                                rs.AddNew()
                                rs.Fields("nofse").Value = nofact
                                rs.Fields("montantpaye").Value = 0
                                rs.Fields("montantdu").Value = MontantSSV2Double(gr.Champ(5))
                                rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                                rs.Fields("novisite").Value = nofact
                                rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                rs.Fields("hp").Value = "1"
                                rs.Fields("identps").Value = identtableprat
                                rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                                rs.Fields("devise").Value = "E"
                                rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("remisenbanque").Value = ""
                                rs.Fields("banquepayeur").Value = ""
                                rs.Fields("modereglement").Value = "0"
                                rs.Fields("typetierspayant").Value = "COMP"
                                rs.Fields("payeur").Value = "COMP"
                                rs.Fields("identpaiement").Value = identmaxpai
                                rs.Update(1)
                            Else
                                ' Without a complementary amount, the patient row takes Champ(3)
                                ' less rebates and is again written only when positive. With
                                ' Champ(3)=15 and rebates of 15, no patient row is written and
                                ' only the CPAM row remains.
                                If MontantSSV2Double(gr.Champ(3)) - montantRemisesConventionnelles > 0 Then
                                    identmaxpai = identmaxpai + 1
                                    rs.AddNew()
                                    rs.Fields("nofse").Value = nofact
                                    rs.Fields("montantpaye").Value = MontantSSV2Double(gr.Champ(3)) - montantRemisesConventionnelles
                                    rs.Fields("montantdu").Value = 0
                                    rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                                    rs.Fields("novisite").Value = nofact
                                    rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                    rs.Fields("hp").Value = "1"
                                    rs.Fields("identps").Value = identtableprat
                                    rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                                    rs.Fields("devise").Value = "E"
                                    rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                                    rs.Fields("remisenbanque").Value = ""
                                    rs.Fields("banquepayeur").Value = ""
                                    rs.Fields("modereglement").Value = "0"
                                    rs.Fields("typetierspayant").Value = ""
                                    rs.Fields("payeur").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                    rs.Fields("identpaiement").Value = identmaxpai
                                    rs.Update(1)
                                End If
                                identmaxpai = identmaxpai + 1
                                rs.AddNew()
                                rs.Fields("nofse").Value = nofact
                                rs.Fields("montantpaye").Value = 0
                                rs.Fields("montantdu").Value = MontantSSV2Double(gr.Champ(2))
                                rs.Fields("montanttotal").Value = MontantSSV2Double(gr.Champ(1)) - montantRemisesConventionnelles
                                rs.Fields("novisite").Value = nofact
                                rs.Fields("patient").Value = Trim(videsinull(rsdes.Fields("sdes_nompatient"))) + " " + Trim(videsinull(rsdes.Fields("sdes_prenompatient")))
                                rs.Fields("hp").Value = "1"
                                rs.Fields("identps").Value = identtableprat
                                rs.Fields("identpatient").Value = rsdes.Fields("SDES_NOPATIENT").Value
                                rs.Fields("devise").Value = "E"
                                rs.Fields("datefds").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datepaiement").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("datevisite").Value = rsdes.Fields("sdes_datfse").Value
                                rs.Fields("remisenbanque").Value = ""
                                rs.Fields("banquepayeur").Value = ""
                                rs.Fields("modereglement").Value = "0"
                                rs.Fields("typetierspayant").Value = "CPAM"
                                rs.Fields("payeur").Value = "CPAM"
                                rs.Fields("identpaiement").Value = identmaxpai
                                rs.Update(1)
                            End If
                        End If
                        rs.Close()
                        rs = Nothing
                End Select
                ' Groups of other types are passed over without effect.
                rssv.MoveNext()
            Loop
        End If
        rssv.Close()
        rssv = Nothing
        rsdes.Close()
        rsdes = Nothing
    End Sub

    ''' <summary>
    ''' Returns 0 on success or on a zero amount. It returns -1, after a message, when the amount is
    ''' not numeric, no payment mode was chosen or nine payments are already held. montantRegle is
    ''' ByRef and on success is overwritten with the remaining balance, the amount due minus the
    ''' running total paid.
    ''' </summary>
    Public Function reglementpartiel(ByRef montantRegle As String, ByVal indexReglement As Integer, ByVal typePaiement As Integer, ByVal payeur As String, ByVal montantAPayer As String, ByVal codeBanque As String, ByVal dateEncaissement As String, ByVal banqueHorsRegion As Boolean) As Integer
        If IsNumeric(montantRegle) = False Then
            MsgBox("Montant réglé non numérique !")
            reglementpartiel = -1
            Exit Function
        End If
        ' A zero amount is accepted without recording anything, but qtepai2035 is still refreshed
        ' from nbpai.
        If CDbl(montantRegle) = 0 Then
            reglementpartiel = 0
            qtepai2035 = ereglement.nbpai
            Exit Function
        End If
        ' An index of -1 means no payment mode was picked.
        If indexReglement = -1 Then
            MsgBox("Choisissez un mode de règlement")
            reglementpartiel = -1
            Exit Function
        End If

        ' nbpai is raised first and rolled back when it passes 9, so the batch never grows beyond
        ' nine and a refused call leaves it unchanged.
        ereglement.nbpai = ereglement.nbpai + 1
        If ereglement.nbpai > 9 Then
            ereglement.nbpai = ereglement.nbpai - 1
            MsgBox("Plus de règlement partiel possible")
            reglementpartiel = -1
            Exit Function
        End If

        ' The currency follows devisepaiement: 0 gives "F" and any other value "E", so this first
        ' assignment is always replaced.
        ereglement.pai(ereglement.nbpai).monnaie = "F"
        If devisepaiement = 0 Then
            ereglement.pai(ereglement.nbpai).monnaie = "F"
        Else
            ereglement.pai(ereglement.nbpai).monnaie = "E"
        End If
        If banqueHorsRegion Then
            ereglement.pai(ereglement.nbpai).hp = 1
        Else
            ereglement.pai(ereglement.nbpai).hp = 0
        End If
        ereglement.pai(ereglement.nbpai).payeur = payeur
        ereglement.pai(ereglement.nbpai).typetp = typePaiement
        ereglement.pai(ereglement.nbpai).modereg = indexReglement
        ereglement.pai(ereglement.nbpai).codbanq = codeBanque
        ereglement.pai(ereglement.nbpai).datenc = dateEncaissement
        ereglement.pai(ereglement.nbpai).montantpaye = CDbl(montantRegle)
        ' montanttotalregle builds up across calls for the same facfse, each amount first passed
        ' through conversiondevisetarif.
        facfse.ident.montanttotalregle = facfse.ident.montanttotalregle + conversiondevisetarif(CDbl(montantRegle))
        ' Example: with "50" due, nothing paid before and "20" entered, if both conversions return
        ' their input then montanttotalregle becomes 20 and montantRegle comes back as "30.00".
        montantRegle = VB6.Format(mpaiements.conversiondevisepaiement(CDbl(montantAPayer) - facfse.ident.montanttotalregle), "#######0.00")
        reglementpartiel = 0
        qtepai2035 = ereglement.nbpai

        ' A type 99 payment is still stored and counted in montanttotalregle, but its amount and
        ' currency go to the carry-over fields and qtepai2035 is set one below nbpai.
        If ereglement.pai(ereglement.nbpai).typetp = 99 Then
            montantareporter = ereglement.pai(ereglement.nbpai).montantpaye
            monnaieareporter = ereglement.pai(ereglement.nbpai).monnaie
            qtepai2035 = qtepai2035 - 1
        End If
    End Function
End Module
