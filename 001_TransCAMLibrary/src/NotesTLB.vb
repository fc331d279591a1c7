' Builds a plain-text snapshot of the billing state held in shared structures and writes it to a
' file in the log directory, optionally opening it in Notepad. The shared structures are the
' card-reader blocks, the patient card, the invoice being built, its entered lines, the
' correspondence table, the equipment record, the price list and the raw SSV blocks. DumpFacture
' reads those globals directly and appends one labelled line per field, using tabs to show
' nesting. It calls the private Dump helpers to render arrays as "[a,b,c]" and SSVBloc records as
' fields joined by "<#F>". Each helper returns "null" instead of raising when its input cannot be
' read. Blocks whose Type is 0 and entries with an empty key are skipped, so mostly populated data
' shows up. The VB6 alias is needed only for the Format call that stamps the file name.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module NotesTLB
    Public Sub DumpFacture(ByRef AvecVisu As Boolean, ByRef NomAvecDateHeure As Boolean)
        'INPUT AvecVisu Boolean - affiche le texte en visu si vrai sinon cree seulement le fichier
        'INPUT NomAvecDateHeure Boolean - Si vrai, ajoute la date et l'heure au nom du fichier temporaire
        Dim sdump As String = ""
        ' Full path of the output file, chosen from NomAvecDateHeure just before writing.
        Dim Sortie As String
        Dim i As Integer
        Dim j As Integer
        ' Set once the "cbenef(j)" header has been written for the current j, so the header
        ' appears once and only for beneficiaries with at least one non-empty block.
        Dim GotIt As Boolean

        ' Any failing statement from here to the fsessv section is skipped and execution continues
        ' at the next line. An unreadable field therefore just drops its line or part of it
        ' instead of aborting the whole dump.
        On Error Resume Next
        'ecrire dans un fichier les variables principales
        sdump = sdump & vbNewLine
        ' DumpSSVbloc gives a one-line "Type<#F>field<#F>...<#F>" rendering, or "null" if the
        ' block cannot be read.
        sdump = sdump & "bloc1cps:" & DumpSSVbloc(structures_publiques_cps.bloc1cps) & vbNewLine
        sdump = sdump & vbNewLine
        sdump = sdump & "situec:" & structures_publiques_cps.situec & vbNewLine
        sdump = sdump & "situcps() {SSVbloc}" & vbNewLine
        ' Only slots 1 to 5 are scanned; a Type of 0 marks an unused slot and it is left out.
        For i = 1 To 5
            If structures_publiques_cps.situcps(i).Type <> 0 Then
                sdump = sdump & vbTab & "situcps(" & i & "):" & DumpSSVbloc(structures_publiques_cps.situcps(i)) & vbNewLine
            End If
        Next
        sdump = sdump & vbNewLine
        sdump = sdump & "benec:" & structures_publiques_cartevitale.benec & vbNewLine
        sdump = sdump & "VITALE {cartevitale}" & vbNewLine
        ' Each card sub-block is written only when its Type is non-zero, which the dump treats as
        ' "present".
        If structures_publiques_cartevitale.VITALE.assure.Type <> 0 Then
            sdump = sdump & vbTab & "assure:" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.assure) & vbNewLine
        End If
        If structures_publiques_cartevitale.VITALE.amofamille.Type <> 0 Then
            sdump = sdump & vbTab & "amofamille:" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.amofamille) & vbNewLine
        End If
        If structures_publiques_cartevitale.VITALE.accidenttravail.Type <> 0 Then
            sdump = sdump & vbTab & "accidenttravail:" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.accidenttravail) & vbNewLine
        End If
        ' The benef array can be unallocated, so it is checked for Nothing before indexing;
        ' otherwise every benef(i) access would fail and be silently skipped.
        If structures_publiques_cartevitale.VITALE.benef Is Nothing Then
            sdump = sdump & vbTab & "benef() {Nothing}" & vbNewLine
        Else
            sdump = sdump & vbTab & "benef() {SSVbloc}" & vbNewLine
            ' Fixed range 1 to 19 rather than UBound, so the array must have at least 20 slots for
            ' every index to be read; out-of-range reads are dropped by Resume Next.
            For i = 1 To 19
                If structures_publiques_cartevitale.VITALE.benef(i).Type <> 0 Then
                    sdump = sdump & vbTab & vbTab & "benef(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.benef(i)) & vbNewLine
                End If
            Next
        End If
        ' Same Nothing guard as benef, for the per-beneficiary complement records.
        If structures_publiques_cartevitale.VITALE.cbenef Is Nothing Then
            sdump = sdump & vbTab & vbTab & "cbenef() {Nothing}" & vbNewLine
        Else
            sdump = sdump & vbTab & vbTab & "cbenef() {complementbeneficiaire140}" & vbNewLine
            ' GotIt is reset for each beneficiary so each j gets its own header. For example, if
            ' only cbenef(3).percc(2) is non-empty, the output has a single "cbenef(3)" header
            ' followed by one "percc(2):" line.
            For j = 1 To 19
                GotIt = False
                ' Each sub-array is walked only up to its own counter (nbperdamo, nbpercc, and so
                ' on). A counter of 0 writes nothing, and entries beyond the counter are ignored
                ' even if filled.
                For i = 1 To structures_publiques_cartevitale.VITALE.cbenef(j).nbperdamo
                    If structures_publiques_cartevitale.VITALE.cbenef(j).perdamo(i).Type <> 0 Then
                        If Not GotIt Then
                            sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                            GotIt = True
                        End If
                        sdump = sdump & vbTab & vbTab & vbTab & vbTab & "perdamo(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).perdamo(i)) & vbNewLine
                    End If
                Next
                For i = 1 To structures_publiques_cartevitale.VITALE.cbenef(j).nbpercc
                    If structures_publiques_cartevitale.VITALE.cbenef(j).percc(i).Type <> 0 Then
                        If Not GotIt Then
                            sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                            GotIt = True
                        End If
                        sdump = sdump & vbTab & vbTab & vbTab & vbTab & "percc(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).percc(i)) & vbNewLine
                    End If
                Next
                For i = 1 To structures_publiques_cartevitale.VITALE.cbenef(j).nbmutuelle
                    If structures_publiques_cartevitale.VITALE.cbenef(j).mutuelle(i).Type <> 0 Then
                        If Not GotIt Then
                            sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                            GotIt = True
                        End If
                        sdump = sdump & vbTab & vbTab & vbTab & vbTab & "mutuelle(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).mutuelle(i)) & vbNewLine
                    End If
                Next
                For i = 1 To structures_publiques_cartevitale.VITALE.cbenef(j).nbpermutuelle
                    If structures_publiques_cartevitale.VITALE.cbenef(j).perdmut(i).Type <> 0 Then
                        If Not GotIt Then
                            sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                            GotIt = True
                        End If
                        sdump = sdump & vbTab & vbTab & vbTab & vbTab & "perdmut(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).perdmut(i)) & vbNewLine
                    End If
                Next
                For i = 1 To structures_publiques_cartevitale.VITALE.cbenef(j).nbdonneescomp
                    If structures_publiques_cartevitale.VITALE.cbenef(j).donneescomp(i).Type <> 0 Then
                        If Not GotIt Then
                            sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                            GotIt = True
                        End If
                        sdump = sdump & vbTab & vbTab & vbTab & vbTab & "donneescomp(" & i & "):" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).donneescomp(i)) & vbNewLine
                    End If
                Next
                ' rufcomp is a single block, not an array, but it uses the same lazy header so it
                ' still lands under its "cbenef(j)" line.
                If structures_publiques_cartevitale.VITALE.cbenef(j).rufcomp.Type <> 0 Then
                    If Not GotIt Then
                        sdump = sdump & vbTab & vbTab & vbTab & "cbenef(" & j & ")" & vbNewLine
                        GotIt = True
                    End If
                    sdump = sdump & vbTab & vbTab & vbTab & vbTab & "rufcomp:" & DumpSSVbloc(structures_publiques_cartevitale.VITALE.cbenef(j).rufcomp) & vbNewLine
                End If
            Next
        End If
        ' These two card fields are plain values and are written unconditionally, even when empty.
        sdump = sdump & vbTab & "orgadest:" & structures_publiques_cartevitale.VITALE.orgadest & vbNewLine
        sdump = sdump & vbTab & "centreinfo:" & structures_publiques_cartevitale.VITALE.centreinfo & vbNewLine
        sdump = sdump & vbNewLine

        'Facture
        sdump = sdump & "facfse {facture}" & vbNewLine
        sdump = sdump & vbTab & "facfse.ident {identfse}" & vbNewLine
        sdump = sdump & vbTab & vbTab & "fsevalid:" & Strfse.facfse.ident.fsevalid & vbNewLine
        ' posmax 0 tells DumpTableauLong to go up to UBound(nofse), so the whole array from index
        ' 1 is listed.
        sdump = sdump & vbTab & vbTab & "nofse():" & DumpTableauLong(Strfse.facfse.ident.nofse, 1, 0) & vbNewLine
        sdump = sdump & vbTab & vbTab & "couvfse() {couverturefse}" & vbNewLine
        ' All 10 coverage slots are written unconditionally, empty or not, two lines each.
        For i = 1 To 10
            sdump = sdump & vbTab & vbTab & vbTab & "couvfse(" & i & ").ald:" & Strfse.facfse.ident.couvfse(i).ald & vbNewLine
            sdump = sdump & vbTab & vbTab & vbTab & "couvfse(" & i & ").situation:" & Strfse.facfse.ident.couvfse(i).situation & vbNewLine
        Next
        sdump = sdump & vbTab & vbTab & "nofseann:" & Strfse.facfse.ident.nofseann & vbNewLine
        sdump = sdump & vbTab & vbTab & "datefseann:" & Strfse.facfse.ident.datefseann & vbNewLine
        sdump = sdump & vbTab & vbTab & "ACS:" & Strfse.facfse.ident.ACS & vbNewLine
        sdump = sdump & vbTab & vbTab & "Contrat ACS:" & Strfse.facfse.ident.ACScontratTPI & vbNewLine
        sdump = sdump & vbTab & vbTab & "natop:" & Strfse.facfse.ident.natop & vbNewLine
        sdump = sdump & vbTab & vbTab & "datfse:" & Strfse.facfse.ident.datfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "nbprest:" & Strfse.facfse.ident.nbprest & vbNewLine
        sdump = sdump & vbTab & vbTab & "aldfse:" & Strfse.facfse.ident.aldfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "prevention:" & Strfse.facfse.ident.prevention & vbNewLine
        sdump = sdump & vbTab & vbTab & "matfse:" & Strfse.facfse.ident.matfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "accfse:" & Strfse.facfse.ident.accfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "acctfse:" & Strfse.facfse.ident.acctfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "dateaccmat:" & Strfse.facfse.ident.dateaccmat & vbNewLine
        sdump = sdump & vbTab & vbTab & "noacc:" & Strfse.facfse.ident.noacc & vbNewLine
        sdump = sdump & vbTab & vbTab & "cleacct:" & Strfse.facfse.ident.cleacct & vbNewLine
        sdump = sdump & vbTab & vbTab & "tpamo:" & Strfse.facfse.ident.tpamo & vbNewLine
        sdump = sdump & vbTab & vbTab & "tpcomp:" & Strfse.facfse.ident.tpcomp & vbNewLine
        sdump = sdump & vbTab & vbTab & "lieuexecfse:" & Strfse.facfse.ident.lieuexecfse & vbNewLine
        sdump = sdump & vbTab & vbTab & "carnetm:" & Strfse.facfse.ident.carnetm & vbNewLine
        sdump = sdump & vbTab & vbTab & "atnbjours:" & Strfse.facfse.ident.atnbjours & vbNewLine
        sdump = sdump & vbTab & vbTab & "atdatefin:" & Strfse.facfse.ident.atdatefin & vbNewLine
        sdump = sdump & vbTab & vbTab & "datpres:" & Strfse.facfse.ident.datpres & vbNewLine
        sdump = sdump & vbTab & vbTab & "idprescripteur:" & Strfse.facfse.ident.idprescripteur & vbNewLine
        sdump = sdump & vbTab & vbTab & "speciaprescripteur:" & Strfse.facfse.ident.speciaprescripteur & vbNewLine
        sdump = sdump & vbTab & vbTab & "idprescription:" & Strfse.facfse.ident.idprescription & vbNewLine
        sdump = sdump & vbTab & vbTab & "nomprescrip:" & Strfse.facfse.ident.nomprescrip & vbNewLine
        sdump = sdump & vbTab & vbTab & "mttotal:" & Strfse.facfse.ident.mttotal & vbNewLine
        sdump = sdump & vbTab & vbTab & "mtdu:" & Strfse.facfse.ident.mtdu & vbNewLine
        sdump = sdump & vbTab & vbTab & "mutuelleforcee:" & Strfse.facfse.ident.mutuelleforcee & vbNewLine
        sdump = sdump & vbTab & vbTab & "fsesansvitale:" & Strfse.facfse.ident.fsesansvitale & vbNewLine
        sdump = sdump & vbTab & vbTab & "pourletla:" & Strfse.facfse.ident.pourletla & vbNewLine
        sdump = sdump & vbTab & vbTab & "patientmedecinreferent:" & Strfse.facfse.ident.patientmedecinreferent & vbNewLine
        sdump = sdump & vbTab & vbTab & "topcmu:" & Strfse.facfse.ident.topcmu & vbNewLine
        sdump = sdump & vbTab & vbTab & "tpcoordonne:" & Strfse.facfse.ident.tpcoordonne & vbNewLine
        sdump = sdump & vbTab & vbTab & "abandonpatient:" & Strfse.facfse.ident.abandonpatient & vbNewLine
        sdump = sdump & vbTab & vbTab & "actenouveaune:" & Strfse.facfse.ident.actenouveaune & vbNewLine
        sdump = sdump & vbTab & vbTab & "actionprevention:" & Strfse.facfse.ident.actionprevention & vbNewLine
        sdump = sdump & vbTab & vbTab & "acteexoneranthorsfact:" & Strfse.facfse.ident.acteexoneranthorsfact & vbNewLine
        ' The cc sub-structure is indented one level deeper to show it belongs to ident.
        sdump = sdump & vbTab & vbTab & "cc {complemebtairemutuelle}" & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "modegestion:" & Strfse.facfse.ident.cc.modegestion & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "typecontrat:" & Strfse.facfse.ident.cc.typecontrat & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "contrat:" & Strfse.facfse.ident.cc.contrat & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "contratEDI:" & Strfse.facfse.ident.cc.contratEDI & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "noadherent:" & Strfse.facfse.ident.cc.noadherent & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "identifiantassureAMC:" & Strfse.facfse.ident.cc.identifiantassureAMC & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "indictrt:" & Strfse.facfse.ident.cc.indictrt & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "Routage:" & Strfse.facfse.ident.cc.Routage & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "hote:" & Strfse.facfse.ident.cc.hote & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "domaine:" & Strfse.facfse.ident.cc.domaine & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "aiguillage:" & Strfse.facfse.ident.cc.aiguillage & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "typeservice:" & Strfse.facfse.ident.cc.typeservice & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "service:" & Strfse.facfse.ident.cc.service & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "piecejustif:" & Strfse.facfse.ident.cc.piecejustif & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "nonaccordAMO:" & Strfse.facfse.ident.cc.nonaccordAMO & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "typeconvention:" & Strfse.facfse.ident.cc.typeconvention & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "criteresecondaire:" & Strfse.facfse.ident.cc.criteresecondaire & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "normeretour:" & Strfse.facfse.ident.cc.normeretour & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "desactivationSTS:" & Strfse.facfse.ident.cc.desactivationSTS & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "referencejustif:" & Strfse.facfse.ident.cc.referencejustif & vbNewLine
        sdump = sdump & vbTab & vbTab & vbTab & "operateurreglement:" & Strfse.facfse.ident.cc.operateurreglement & vbNewLine
        sdump = sdump & vbTab & vbTab & "justifcomp:" & Strfse.facfse.ident.justifcomp & vbNewLine
        sdump = sdump & vbTab & vbTab & "FormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.FormuleSTSfacture) & vbNewLine
        sdump = sdump & vbTab & vbTab & "DescFormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.DescFormuleSTSfacture) & vbNewLine
        sdump = sdump & vbTab & vbTab & "LibFormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.LibFormuleSTSfacture) & vbNewLine
        sdump = sdump & vbTab & vbTab & "ChoixFormuleSTSacte() {SSVbloc}" & vbNewLine
        ' Bounded by the stored count; with nbChoixFormuleSTSfacture = 0 only the header line
        ' above appears.
        For i = 1 To Strfse.facfse.ident.nbChoixFormuleSTSfacture
            sdump = sdump & vbTab & vbTab & vbTab & "ChoixFormuleSTSfacture(" & i & "):" & DumpSSVbloc(Strfse.facfse.ident.ChoixFormuleSTSfacture(i)) & vbNewLine
        Next
        sdump = sdump & vbTab & vbTab & "STSidentModule:" & Strfse.facfse.ident.STSidentModule & vbNewLine
        sdump = sdump & vbTab & vbTab & "STSversionModule:" & Strfse.facfse.ident.STSversionModule & vbNewLine
        ' The count is wrapped in parentheses so it is passed as a temporary. When the count is 0,
        ' DumpTableauString reassigns posmax to UBound of the array; without the parentheses that
        ' would overwrite nbforcageFACAMO in the invoice. For example, with a count of 0 and
        ' UBound 5, elements 1 to 5 are listed; with UBound 0 the result is "null".
        sdump = sdump & vbTab & vbTab & "forcageFACAMO():" & DumpTableauString(Strfse.facfse.ident.forcageFACAMO, 1, (Strfse.facfse.ident.nbforcageFACAMO)) & vbNewLine
        sdump = sdump & vbTab & vbTab & "forcageFACAMC():" & DumpTableauString(Strfse.facfse.ident.forcageFACAMC, 1, (Strfse.facfse.ident.nbforcageFACAMC)) & vbNewLine
        sdump = sdump & vbTab & vbTab & "topMT:" & Strfse.facfse.ident.topMT & vbNewLine
        sdump = sdump & vbTab & vbTab & "IPS:" & Strfse.facfse.ident.IPS & vbNewLine
        sdump = sdump & vbTab & vbTab & "majorationok:" & Strfse.facfse.ident.majorationok & vbNewLine
        sdump = sdump & vbTab & vbTab & "signalementmaj:" & Strfse.facfse.ident.signalementmaj & vbNewLine
        sdump = sdump & vbTab & vbTab & "depassementok:" & Strfse.facfse.ident.depassementok & vbNewLine
        sdump = sdump & vbTab & vbTab & "signalementdep:" & Strfse.facfse.ident.signalementdep & vbNewLine
        sdump = sdump & vbTab & vbTab & "modulationtaux:" & Strfse.facfse.ident.modulationtaux & vbNewLine
        sdump = sdump & vbTab & vbTab & "nomorienteur:" & Strfse.facfse.ident.nomorienteur & vbNewLine
        sdump = sdump & vbTab & vbTab & "prenomorienteur:" & Strfse.facfse.ident.prenomorienteur & vbNewLine

        'Tableau des prestations
        For j = 0 To 201
            If Strfse.facfse.prest(j).presta_Renamed <> "" Then
                sdump = sdump & vbTab & "facfse.prest(" & j & ") {prestation_facturee}" & vbNewLine
                sdump = sdump & vbTab & vbTab & "presta:" & Strfse.facfse.prest(j).presta_Renamed & vbNewLine
                sdump = sdump & vbTab & vbTab & "complementp:" & Strfse.facfse.prest(j).complementp & vbNewLine
                sdump = sdump & vbTab & vbTab & "quantite:" & Strfse.facfse.prest(j).quantite & vbNewLine
                sdump = sdump & vbTab & vbTab & "coefficient:" & Strfse.facfse.prest(j).coefficient & vbNewLine
                sdump = sdump & vbTab & vbTab & "prixunitaire:" & Strfse.facfse.prest(j).prixunitaire & vbNewLine
                sdump = sdump & vbTab & vbTab & "qualifdep:" & Strfse.facfse.prest(j).qualifdep & vbNewLine
                sdump = sdump & vbTab & vbTab & "naturemajo:" & Strfse.facfse.prest(j).naturemajo & vbNewLine
                sdump = sdump & vbTab & vbTab & "montantpaye:" & Strfse.facfse.prest(j).montantpaye & vbNewLine
                sdump = sdump & vbTab & vbTab & "tauxremb:" & Strfse.facfse.prest(j).tauxremb & vbNewLine
                sdump = sdump & vbTab & vbTab & "codjustif:" & Strfse.facfse.prest(j).codjustif & vbNewLine
                sdump = sdump & vbTab & vbTab & "codjustifCCAM:" & Strfse.facfse.prest(j).codjustifCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "baseremb:" & Strfse.facfse.prest(j).baseremb & vbNewLine
                sdump = sdump & vbTab & vbTab & "rembamo:" & Strfse.facfse.prest(j).rembamo & vbNewLine
                sdump = sdump & vbTab & vbTab & "rembcomp:" & Strfse.facfse.prest(j).rembcomp & vbNewLine
                sdump = sdump & vbTab & vbTab & "rembcompforce:" & Strfse.facfse.prest(j).rembcompforce & vbNewLine
                sdump = sdump & vbTab & vbTab & "denombrement:" & Strfse.facfse.prest(j).denombrement & vbNewLine
                sdump = sdump & vbTab & vbTab & "rmo:" & Strfse.facfse.prest(j).rmo & vbNewLine
                sdump = sdump & vbTab & vbTab & "ep:" & Strfse.facfse.prest(j).ep & vbNewLine
                sdump = sdump & vbTab & vbTab & "datep:" & Strfse.facfse.prest(j).datep & vbNewLine
                sdump = sdump & vbTab & vbTab & "diviseur:" & Strfse.facfse.prest(j).diviseur & vbNewLine
                sdump = sdump & vbTab & vbTab & "actedetail:" & Strfse.facfse.prest(j).actedetail & vbNewLine
                sdump = sdump & vbTab & vbTab & "detaildent:" & Strfse.facfse.prest(j).detaildent & vbNewLine
                sdump = sdump & vbTab & vbTab & "prestaCCAM:" & Strfse.facfse.prest(j).prestaCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "extensionCCAM:" & Strfse.facfse.prest(j).extensionCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "activiteCCAM:" & Strfse.facfse.prest(j).activiteCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "phasetraitementCCAM:" & Strfse.facfse.prest(j).phasetraitementCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "associationCCAM:" & Strfse.facfse.prest(j).associationCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "remboursementexceptionnelCCAM:" & Strfse.facfse.prest(j).remboursementexceptionnelCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "supplementchargeCCAM:" & Strfse.facfse.prest(j).supplementchargeCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "DonneesCCAM:" & Strfse.facfse.prest(j).DonneesCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "regroupementCCAM:" & Strfse.facfse.prest(j).regroupementCCAM & vbNewLine
                sdump = sdump & vbTab & vbTab & "modCCAM {tableaumodificateursCCAM}" & vbNewLine
                ' Both modifier tables are printed in full, four entries each, whether filled or
                ' not.
                For i = 1 To 4
                    sdump = sdump & vbTab & vbTab & vbTab & "modCCAM.modAMO(" & i & "):" & Strfse.facfse.prest(j).modCCAM.modAMO(i) & vbNewLine
                Next
                For i = 1 To 4
                    sdump = sdump & vbTab & vbTab & vbTab & "modCCAM.modAMC(" & i & "):" & Strfse.facfse.prest(j).modCCAM.modAMC(i) & vbNewLine
                Next
                sdump = sdump & vbTab & vbTab & "baserembthAMO:" & Strfse.facfse.prest(j).baserembthAMO & vbNewLine
                sdump = sdump & vbTab & vbTab & "baserembhorsforfait:" & Strfse.facfse.prest(j).baserembhorsforfait & vbNewLine
                sdump = sdump & vbTab & vbTab & "montantpersonnelpresta:" & Strfse.facfse.prest(j).montantpersonnelpresta & vbNewLine
                sdump = sdump & vbTab & vbTab & "topexofacture:" & Strfse.facfse.prest(j).topexofacture & vbNewLine
                ' Parenthesised count again, so a zero count expands to the whole array inside the
                ' helper without changing nbforcageCCAM.
                sdump = sdump & vbTab & vbTab & "forcageCCAM():" & DumpTableauString(Strfse.facfse.prest(j).forcageCCAM, 1, (Strfse.facfse.prest(j).nbforcageCCAM)) & vbNewLine
                ' A zero count is written as "null" here instead of letting the helper fall back
                ' to UBound. Because the count passed below is then always non-zero, the helper
                ' never reassigns it, even though it is passed without parentheses.
                If Strfse.facfse.prest(j).nbforcageAMO = 0 Then
                    sdump = sdump & vbTab & vbTab & "forcageAMO():null" & vbNewLine
                Else
                    sdump = sdump & vbTab & vbTab & "forcageAMO():" & DumpTableauString(Strfse.facfse.prest(j).forcageAMO, 1, Strfse.facfse.prest(j).nbforcageAMO) & vbNewLine
                End If
                sdump = sdump & vbTab & vbTab & "forcageAMC():" & DumpTableauString(Strfse.facfse.prest(j).forcageAMC, 1, (Strfse.facfse.prest(j).nbforcageAMC)) & vbNewLine
                ' With no NGAP overrides the line is omitted altogether, unlike the AMO and AMC
                ' lines, which always appear.
                If Strfse.facfse.prest(j).nbforcageacteNGAP > 0 Then
                    sdump = sdump & vbTab & vbTab & "forcageacteNGAP():" & DumpTableauString(Strfse.facfse.prest(j).forcageacteNGAP, 1, Strfse.facfse.prest(j).nbforcageacteNGAP) & vbNewLine
                End If
                sdump = sdump & vbTab & vbTab & "FormuleSTSacte:" & DumpSSVbloc(Strfse.facfse.prest(j).FormuleSTSacte) & vbNewLine
                sdump = sdump & vbTab & vbTab & "DescFormuleSTSacte:" & DumpSSVbloc(Strfse.facfse.prest(j).DescFormuleSTSacte) & vbNewLine
                sdump = sdump & vbTab & vbTab & "LibFormuleSTSacte:" & DumpSSVbloc(Strfse.facfse.prest(j).LibFormuleSTSacte) & vbNewLine
                sdump = sdump & vbTab & vbTab & "ChoixFormuleSTSacte() {SSVbloc}" & vbNewLine
                ' Same count-bounded walk as for the invoice-level choices, here per prestation.
                For i = 1 To Strfse.facfse.prest(j).nbChoixFormuleSTSacte
                    sdump = sdump & vbTab & vbTab & vbTab & "ChoixFormuleSTSacte(" & i & "):" & DumpSSVbloc(Strfse.facfse.prest(j).ChoixFormuleSTSacte(i)) & vbNewLine
                Next
                ' posmax 0 means "to UBound", so every flag from index 1 is printed as True or
                ' False.
                sdump = sdump & vbTab & vbTab & "donneeforcee(1->5):" & DumpTableauBoolean(Strfse.facfse.prest(j).donneeforcee, 1, 0) & vbNewLine
                sdump = sdump & vbTab & vbTab & "mtm:" & Strfse.facfse.prest(j).mtm & vbNewLine
            End If
        Next
        sdump = sdump & vbNewLine

        'Lignes saisies
        sdump = sdump & "saisiefse() {lignesaisie}" & vbNewLine
        ' Entered lines are also scanned over 0 to 201 and kept only when prestasaisie is
        ' non-empty.
        For j = 0 To 201
            If Strfse.saisiefse(j).prestasaisie <> "" Then
                If Strfse.saisiefse(j).prestasaisie <> "" Then
                    sdump = sdump & vbTab & "saisiefse(" & j & ") {lignesaisie}" & vbNewLine
                    sdump = sdump & vbTab & vbTab & "datesaisie:" & Strfse.saisiefse(j).datesaisie & vbNewLine
                    sdump = sdump & vbTab & vbTab & "prestasaisie:" & Strfse.saisiefse(j).prestasaisie & vbNewLine
                    sdump = sdump & vbTab & vbTab & "complementp:" & Strfse.saisiefse(j).complementp & vbNewLine
                    sdump = sdump & vbTab & vbTab & "ordo:" & Strfse.saisiefse(j).ordo & vbNewLine
                    sdump = sdump & vbTab & vbTab & "prescri:" & Strfse.saisiefse(j).prescri & vbNewLine
                    sdump = sdump & vbTab & vbTab & "mthono:" & Strfse.saisiefse(j).mthono & vbNewLine
                    sdump = sdump & vbTab & vbTab & "depass:" & Strfse.saisiefse(j).depass & vbNewLine
                    sdump = sdump & vbTab & vbTab & "fraisid:" & Strfse.saisiefse(j).fraisid & vbNewLine
                    sdump = sdump & vbTab & vbTab & "fraisikn:" & Strfse.saisiefse(j).fraisikn & vbNewLine
                    sdump = sdump & vbTab & vbTab & "fraisikm:" & Strfse.saisiefse(j).fraisikm & vbNewLine
                    sdump = sdump & vbTab & vbTab & "totaldu:" & Strfse.saisiefse(j).totaldu & vbNewLine
                    sdump = sdump & vbTab & vbTab & "prestfac() {Integer}" & vbNewLine
                    ' prestfac maps this entered line to invoice prestations; only non-zero links
                    ' are printed, with their index.
                    For i = 0 To 201
                        If Strfse.saisiefse(j).prestfac(i) <> 0 Then
                            sdump = sdump & vbTab & vbTab & vbTab & "prestfac(" & i & "):" & Strfse.saisiefse(j).prestfac(i) & vbNewLine
                        End If
                    Next
                    sdump = sdump & vbTab & vbTab & "appasaisi:" & Strfse.saisiefse(j).appasaisi & vbNewLine
                    sdump = sdump & vbTab & vbTab & "ald:" & Strfse.saisiefse(j).ald & vbNewLine
                    sdump = sdump & vbTab & vbTab & "wald:" & Strfse.saisiefse(j).wald & vbNewLine
                    ' The coverage fields are indented one extra level to show they belong to
                    ' couvertureligne.
                    sdump = sdump & vbTab & vbTab & vbTab & "couvertureligne.ald:" & Strfse.saisiefse(j).couvertureligne.ald & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "couvertureligne.situation:" & Strfse.saisiefse(j).couvertureligne.situation & vbNewLine
                    sdump = sdump & vbTab & vbTab & "executantligne {executant}" & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "numident:" & Strfse.saisiefse(j).executantligne.numident & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "cleident:" & Strfse.saisiefse(j).executantligne.cleident & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "specia:" & Strfse.saisiefse(j).executantligne.specia & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "zonetarif:" & Strfse.saisiefse(j).executantligne.zonetarif & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "condexer:" & Strfse.saisiefse(j).executantligne.condexer & vbNewLine
                    sdump = sdump & vbTab & vbTab & vbTab & "codeconv:" & Strfse.saisiefse(j).executantligne.codeconv & vbNewLine
                    sdump = sdump & vbTab & vbTab & "lieuexercice:" & Strfse.saisiefse(j).lieuexercice & vbNewLine
                    sdump = sdump & vbTab & vbTab & "identreseau:" & Strfse.saisiefse(j).identreseau & vbNewLine
                    sdump = sdump & vbTab & vbTab & "lieuexec:" & Strfse.saisiefse(j).lieuexec & vbNewLine
                    sdump = sdump & vbTab & vbTab & "wlieuexec:" & Strfse.saisiefse(j).wlieuexec & vbNewLine
                    sdump = sdump & vbTab & vbTab & "preventioncommune:" & Strfse.saisiefse(j).preventioncommune & vbNewLine
                    sdump = sdump & vbTab & vbTab & "cpreventionc:" & Strfse.saisiefse(j).cpreventionc & vbNewLine
                End If
            End If
        Next
        sdump = sdump & vbNewLine

        ' corr_prest is a two-row table indexed by column j from 1.
        sdump = sdump & "corr_prest(2,) {Int}" & vbNewLine
        For j = 1 To 201
            ' A column is written when either row is non-zero. Column 1 is always written so the
            ' section is never empty; for example, an all-zero table yields the single line
            ' "corr_prest(1,1),corr_prest(2,1):0,0".
            If ssvfse.corr_prest(1, j) <> 0 Or ssvfse.corr_prest(2, j) <> 0 Or j = 1 Then
                sdump = sdump & vbTab & "corr_prest(1," & j & "),corr_prest(2," & j & "):" & ssvfse.corr_prest(1, j) & "," & ssvfse.corr_prest(2, j) & vbNewLine
            End If
        Next
        sdump = sdump & vbNewLine

        ' The equipment record is a flat structure, written field by field without any filtering.
        sdump = sdump & "apparmt {appareil}" & vbNewLine
        sdump = sdump & vbTab & "ident:" & Strfse.apparmt.ident & vbNewLine
        sdump = sdump & vbTab & "libelle:" & Strfse.apparmt.libelle & vbNewLine
        sdump = sdump & vbTab & "discipline:" & Strfse.apparmt.discipline & vbNewLine
        sdump = sdump & vbTab & "modetraitement:" & Strfse.apparmt.modetraitement & vbNewLine
        sdump = sdump & vbTab & "identification:" & Strfse.apparmt.identification & vbNewLine
        sdump = sdump & vbTab & "Dateinstallation:" & Strfse.apparmt.Dateinstallation & vbNewLine
        sdump = sdump & vbTab & "Puissance:" & Strfse.apparmt.Puissance & vbNewLine
        sdump = sdump & vbTab & "zoneimplantation:" & Strfse.apparmt.zoneimplantation & vbNewLine
        sdump = sdump & vbTab & "numeroordre:" & Strfse.apparmt.numeroordre & vbNewLine
        sdump = sdump & vbNewLine

        sdump = sdump & "SP_PrixPresta() {tSP_PrixPresta}" & vbNewLine
        ' Index 0 of the price list is never shown. A list with UBound 0 produces only the header;
        ' when UBound fails, Resume Next skips the whole If.
        If UBound(structures_publiques_librairie.SP_PrixPresta) > 0 Then
            For j = 1 To UBound(structures_publiques_librairie.SP_PrixPresta)
                sdump = sdump & vbTab & "SP_PrixPresta(" & j & "): (" & structures_publiques_librairie.SP_PrixPresta(j).presta_Renamed & "," & structures_publiques_librairie.SP_PrixPresta(j).prix & ")" & vbNewLine
            Next
        End If

        ' From here on, any error leaves the fsessv listing and jumps straight to writing the
        ' file, so what was gathered so far is still saved.
        On Error GoTo SuiteDump
        sdump = sdump & vbNewLine
        sdump = sdump & "fsessv() {SSVbloc}" & vbNewLine
        ' Raw blocks are listed from index 0, skipping those with Type 0; if fsessv cannot be
        ' bounded, the jump above ends the section right after its header.
        For j = 0 To UBound(Strfse.fsessv)
            If Strfse.fsessv(j).Type <> 0 Then
                sdump = sdump & vbTab & "fsessv(" & j & "):" & DumpSSVbloc(Strfse.fsessv(j)) & vbNewLine
            End If
        Next
' Everything above only builds sdump; the file is written once, here.
SuiteDump:

        ' Without the timestamp the same TC_dump.txt is reused and overwritten on each call. With
        ' it, each call made in a different second gets its own file.
        If NomAvecDateHeure Then
            ' In the VB6 Format syntax, NN is minutes, so the stamp reads
            ' year-month-day_hour-minute-second.
            Sortie = GetTCLogDir() & "TC_dump_" & VB6.Format(Now, "YYYY-MM-DD_HH-NN-SS") & ".txt"
        Else
            Sortie = GetTCLogDir() & "TC_dump.txt"
        End If
        ' Output mode creates the file or empties an existing one before the whole dump is written
        ' in one PrintLine, which also adds a trailing line break.
        FileOpen(1, Sortie, OpenMode.Output)
        PrintLine(1, sdump)
        FileClose(1)
        ' The file is always written; AvecVisu only decides whether Notepad is launched on it,
        ' maximised and focused.
        If AvecVisu Then
            Call Shell("notepad.exe " & Sortie, AppWinStyle.MaximizedFocus)
        End If
    End Sub

    'aide Dumpfactures
    Private Function DumpTableauString(ByRef t() As String, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        ' Joins t(posmin..posmax) as "[a,b,c]". When posmax is 0 it means "up to UBound(t)", and
        ' the new value is written back through ByRef to the caller's variable.
        Dim i As Integer
        Dim Sortie As String
        On Error GoTo erreur
        Sortie = "["
        ' Unlike the other array helpers, an array with UBound 0 is reported as "null" rather than
        ' printed. Unallocated arrays also end up at the error label.
        If posmax = 0 Then
            If UBound(t) = 0 Then GoTo erreur
            posmax = UBound(t)
        End If
        For i = posmin To posmax
            ' The comma is added only once something beyond "[" has been written, so empty strings
            ' at the start vanish without separators. For example, elements "", "", "X" give
            ' "[X]", while "X", "", "Y" give "[X,,Y]".
            If Sortie <> "[" Then Sortie = Sortie & ","
            Sortie = Sortie & t(i)
        Next
        ' An empty range, such as posmin 1 with posmax 0 after a UBound of 0, is already caught
        ' above; any other failure, such as an index past the end, goes to the error label.
        DumpTableauString = Sortie & "]"
        Exit Function
erreur:
        ' Any failure gives "null", so the caller's line still appears with a marker instead of
        ' being dropped.
        DumpTableauString = "null"
    End Function

    'aide Dumpfactures
    Private Function DumpSSVbloc(ByRef S As SSVBloc) As String
        ' Renders a block as its Type, then each field, each followed by "<#F>". For example, Type
        ' 3 with fields "A" and "B" gives "3<#F>A<#F>B<#F>".
        Dim i As Integer
        Dim Sortie As String
        On Error GoTo erreur
        Sortie = CStr(S.Type) & "<#F>"
        For i = 0 To S.FieldsCount - 1
            ' The separator is added only once the text differs from the Type prefix. Leading
            ' empty fields therefore collapse: fields "", "B" give "3<#F>B<#F>", and FieldsCount 0
            ' gives "3<#F><#F>".
            If Sortie <> CStr(S.Type) & "<#F>" Then Sortie = Sortie & "<#F>"
            Sortie = Sortie & S.Fields(i)
        Next

        DumpSSVbloc = Sortie & "<#F>"
        Exit Function
' An unreadable block, such as one with no Fields array, gives "null" rather than raising into
' DumpFacture.
erreur:
        DumpSSVbloc = "null"
    End Function

    'aide Dumpfactures
    Private Function DumpTableauBoolean(ByRef t() As Boolean, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        ' Same "[a,b]" format for Boolean arrays, each value written as True or False. There is no
        ' UBound-0 check: posmax 0 with UBound 0 and posmin 1 simply gives "[]".
        Dim i As Integer
        Dim Sortie As String
        On Error GoTo erreur
        Sortie = "["
        ' As in the other helpers, this assignment writes back to the caller's posmax variable
        ' when one is passed by reference.
        If posmax = 0 Then
            posmax = UBound(t)
        End If
        For i = posmin To posmax
            If Sortie <> "[" Then Sortie = Sortie & ","
            Sortie = Sortie & t(i)
        Next
        DumpTableauBoolean = Sortie & "]"
        Exit Function
erreur:
        DumpTableauBoolean = "null"
    End Function

    'aide Dumpfacture
    Private Function DumpTableauInteger(ByRef t() As Short, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        ' Same rendering for Short arrays: posmax 0 means UBound, an empty range gives "[]", and
        ' errors give "null".
        Dim i As Integer
        Dim Sortie As String
        On Error GoTo erreur
        Sortie = "["
        If posmax = 0 Then
            posmax = UBound(t)
        End If
        For i = posmin To posmax
            If Sortie <> "[" Then Sortie = Sortie & ","
            Sortie = Sortie & t(i)
        Next
        DumpTableauInteger = Sortie & "]"
        Exit Function
erreur:
        DumpTableauInteger = "null"
    End Function

    'aide Dumpfactures
    Private Function DumpTableauLong(ByRef t() As Integer, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        ' Same rendering for Integer arrays. DumpFacture calls it with posmin 1 and posmax 0 for
        ' nofse, so the list runs from index 1 to the last element.
        Dim i As Integer
        Dim Sortie As String
        On Error GoTo erreur
        Sortie = "["
        If posmax = 0 Then
            posmax = UBound(t)
        End If
        ' If posmin is greater than the upper bound, the loop does not run and the result is "[]".
        For i = posmin To posmax
            If Sortie <> "[" Then Sortie = Sortie & ","
            Sortie = Sortie & t(i)
        Next
        DumpTableauLong = Sortie & "]"
        Exit Function
erreur:
        ' An unallocated array or an out-of-range index ends here with "null".
        DumpTableauLong = "null"
    End Function

End Module
