' Loads the patient's insurance situation and complementary-coverage data from the XML invoice
' input into shared module state before billing. chargerssvitalexml sets the sans-Vitale situation
' code on facfse, either directly from patientxml or through a lookup in the libellevitale table.
' forcecontratcompxml overwrites one card beneficiary's complementary data in VITALE with the
' contract fields of facxml.ident. Both work only on globals (patientxml, facfse, facxml, VITALE,
' bdd, tbv), so these must be filled first. The VITALE block arrays are used from index 1, and
' each nb counter is kept equal to its array's upper bound.
Option Strict Off
Option Explicit On

Imports System
Imports TransCAM_Library.structures_publiques_xml
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module trfsexml

    ''' <summary>
    ''' Returns 0 on success, or -1 after showing a message when the situation is not numeric or the
    ''' label is unknown.
    ''' </summary>
    Public Function chargerssvitalexml() As Integer
        ' An explicit situation code takes priority; only when it is empty is the label looked up.
        If patientxml.situationssvitale <> "" Then
            If IsNumeric(patientxml.situationssvitale) Then
                facfse.ident.situationsansvitale = patientxml.situationssvitale
            Else
                MsgBox("Situation invalide en mode sans VITALE")
                Return -1
            End If
        Else
            ' Single quotes are doubled so a label containing an apostrophe still forms a valid
            ' SQL literal.
            sqlstr = "select * from libellevitale where libelle='" & Replace(Trim(patientxml.libellevitale), "'", "''") & "'"
            Dim rs = bdd.OpenRecordset(sqlstr)
            ' EOF and BOF both true means no row matched the label.
            If rs.EOF And rs.BOF Then
                MsgBox(" libellé vitale inconnu en mode sans VITALE")
                rs.Close()
                Return -1
            End If
            ' With no equivalent coverage code, the default situation "00100" is used.
            If videsinull(rs.Fields("couvertequiv")) = "" Then
                facfse.ident.situationsansvitale = "00100"
            Else
                ' Builds a five-character code from the first digit of couvertequiv, the two-digit
                ' regime from the card's insured block, and the last two digits of couvertequiv.
                ' For example, couvertequiv 40021 with regime 1 gives "4" + "01" + "21" = "40121".
                ' This needs VITALE.assure to be loaded.
                facfse.ident.situationsansvitale = Left(VB6.Format(rs.Fields("couvertequiv").Value, "00000"), 1) + VB6.Format(VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME), "00") + Right(VB6.Format(rs.Fields("couvertequiv").Value, "00000"), 2)
            End If
            rs.Close()
        End If

        Return 0
    End Function

    ''' <summary>
    ''' indicebenef selects the card beneficiary, and dateavoir picks which existing mutuelle period
    ''' gets the contract number.
    ''' </summary>
    Public Sub forcecontratcompxml(ByVal indicebenef As Short, ByVal nocontrat As String, ByVal dateavoir As Date)
        Dim i As Integer
        Dim datestr As String
        Dim dtc1, dtc2 As Date

        ' In management mode 2, or when the contract number is longer than 8 characters, the data
        ' goes into a complementary block of type 109. Otherwise it goes into mutuelle and period
        ' blocks of types 107 and 108. Each branch clears the other kind first.
        If facfse.ident.cc.modegestion = 2 Or Len(facxml.ident.contratcomp) > 8 Then
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Or VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                VITALE.cbenef(indicebenef).nbpermutuelle = 0
                ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                ReDim VITALE.cbenef(indicebenef).perdmut(0)
                VITALE.cbenef(indicebenef).nbmutuelle = 0
            End If
            ' à priori, si on est en mode TL
            i = vbcartevitale.inddroitscomp140(indicebenef, date_de_reference_AMC)
            ' When the lookup returns 0 but blocks exist, the first block is overwritten.
            If i = 0 And VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then i = 1

            ' With no block present, one is created at index 1 with 12 fields (0 to 11).
            If VITALE.cbenef(indicebenef).nbdonneescomp = 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = VITALE.cbenef(indicebenef).nbdonneescomp + 1
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp)
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).Fields(11)
                VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).FieldsCount = 12
                i = VITALE.cbenef(indicebenef).nbdonneescomp
                VITALE.cbenef(indicebenef).donneescomp(i).Type = 109
            End If
            ' Dates are written as eight digits followed by four literal zeros, 12 characters in
            ' all.
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID) = VB6.Format(facxml.ident.debvalidcomp, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID) = VB6.Format(facxml.ident.finvalidcomp, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_COMPB2) = UCase(RTrim(facxml.ident.contratcomp))
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_ADHERENT) = UCase(facxml.ident.adhcomp)
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_ROUTAGE) = UCase(facxml.ident.routagecomp)
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DOMAINE) = UCase(facxml.ident.domainecomp)
            ' The default "00" is written back into facxml, so later code reading it also sees
            ' "00".
            If facxml.ident.traitementcomp = "" Then facxml.ident.traitementcomp = "00"
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_INDICTRT) = VB6.Format(facxml.ident.traitementcomp, "00")
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_IDENTHOTE) = facxml.ident.hotecomp
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_AIGUILLAGESTS) = facxml.ident.codests
            ' The STS service fields and the EDI field are blanked, not kept from the card.
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_TYPSERVSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_SERVICESSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_COMPEDI) = ""
        Else
            ' In this branch, complementary blocks are dropped so only mutuelle data remains.
            If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = 0
                ReDim VITALE.cbenef(indicebenef).donneescomp(0)
            End If
            ' When both mutuelle and period data exist, they are kept. Only the identifier of the
            ' first period covering dateavoir is replaced, since period i pairs with mutuelle i.
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 And VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    ' The stored yyyymmdd prefix is rebuilt as dd/mm/yyyy for IsDate and CDate.
                    datestr = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" _
                            & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" _
                            & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' The first unreadable date stops the search, and no identifier is changed
                    ' from that point on.
                    If Not IsDate(datestr) Then Exit For
                    dtc1 = CDate(datestr)
                    datestr = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" _
                            & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" _
                            & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(datestr) Then Exit For
                    dtc2 = CDate(datestr)
                    ' Both bounds are inclusive: dtc1 on or before dateavoir, and dtc2 on or after
                    ' it.
                    If DateDiff(DateInterval.Day, dateavoir, dtc1) <= 0 And DateDiff(DateInterval.Day, dateavoir, dtc2) >= 0 Then
                        VITALE.cbenef(indicebenef).mutuelle(i).Fields(structures_publiques_cartevitale.VITALE_MUT_IDENT) = facxml.ident.contratcomp
                        Exit For
                    End If
                Next
            Else

                ' Otherwise everything is rebuilt: periods and mutuelles are cleared, then exactly
                ' one of each is added.
                If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbpermutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).perdmut(0)

                End If

                ' à priori, si on est en mode TL
                If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbmutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                End If
                VITALE.cbenef(indicebenef).nbmutuelle = VITALE.cbenef(indicebenef).nbmutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle)
                ' The block is initialised from SSVBuffer2Bloc(tbv), then resized to 6 fields and
                ' typed 107.
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle) = SSVBuffer2Bloc(tbv)
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(5)
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).FieldsCount = 6
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Type = 107
                ' A numeric identifier is left-padded to eight digits, e.g. 1234 becomes 00001234.
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_IDENT) = VB6.Format(UCase(facxml.ident.contratcomp), "00000000")
                ' All eight guarantee flags are set to "O".
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_GARANTIES) = "OOOOOOOO"
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_INDICTRT) = VB6.Format(facxml.ident.traitementcomp, "00")
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_TYPSERVSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_SERVICESSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_AIGUILLAGESTS) = facxml.ident.codests
                ' The matching period block (2 fields, type 108) reuses the contract validity
                ' dates, keeping its index equal to the mutuelle's.
                VITALE.cbenef(indicebenef).nbpermutuelle = VITALE.cbenef(indicebenef).nbpermutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle) = SSVBuffer2Bloc(tbv)
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(1)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).FieldsCount = 2
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Type = 108
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_DEBUTDROITS) = VB6.Format(facxml.ident.debvalidcomp, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(structures_publiques_cartevitale.VITALE_MUT_FINDROITS) = VB6.Format(facxml.ident.finvalidcomp, "yyyymmdd0000")
            End If
        End If
    End Sub
End Module
