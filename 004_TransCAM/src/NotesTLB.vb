' Writes a plain-text snapshot of the shared billing state to a log file and can open it in
' Notepad. The dump covers the card blocks, the situation and beneficiary blocks, the invoice
' header and billed lines, the entered lines, the line correspondence table, the device, the price
' list and the raw SSV blocks. DumpFacture reads these module-level structures directly, builds
' one large string and writes it in a single step at the end. The private helpers turn each array
' or SSV block into a one-line string and return "null" if formatting raises an error. Option
' Compare Text makes every string comparison here ignore case, including the `<> ""` and `<> "["`
' checks.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Holds the whole-state dump and the formatting helpers it calls, with no state of its own between
''' calls.
''' </summary>
Module NotesTLB


    ' Cas particulier ou l'on veut utiliser une notification NOTES mais au lieu
    ' d'utiliser des strings comme c'est le cas actuellement, on lui passe un type
    Public Sub DumpFacture(ByRef AvecVisu As Boolean, ByRef NomAvecDateHeure As Boolean)
        ' DumpFacture builds the full text in res and only then picks the file name, overwrites or
        ' creates the file, and optionally shows it, so a failure partway through the dump still
        ' ends in a written file.
        Dim sc As String
        Dim res As String

        ' i, ic, ta and te are loop indexes reused across sections; each loop resets its own
        ' index, so the reuse carries no value from one section to the next.
        Dim i As Integer
        Dim ic As Integer
        Dim ta As Integer
        Dim te As Integer

        res = ""
        ' From here until the fsessv section, a statement that raises an error, for example
        ' because it touches an unallocated array, is skipped and the dump goes on, so that entry
        ' is simply missing from the text.
        On Error Resume Next
        res = res & vbCrLf
        ' Each SSV block becomes "Type<#F>field0<#F>...<#F>" through DumpSSVbloc, or "null" if
        ' reading it fails.
        res = res & "bloc1cps:" & DumpSSVbloc(bloc1cps) & vbCrLf
        res = res & vbCrLf
        res = res & "situec:" & CStr(situec) & vbCrLf
        res = res & "situcps() {SSVbloc}" & vbCrLf
        ' Only the five fixed situation slots are scanned, and a slot is written only when its
        ' Type tests true in the If, so empty slots leave no line.
        For i = 1 To 5
            If situcps(i).Type Then
                res = res & vbTab & "situcps(" & i & "):" & DumpSSVbloc(situcps(i)) & vbCrLf
            End If
        Next
        res = res & vbCrLf
        res = res & "benec:" & CStr(benec) & vbCrLf
        res = res & "VITALE {cartevitale}" & vbCrLf
        ' The card's assure, amofamille and accidenttravail blocks are each written only when
        ' their Type tests true, just like the situation slots.
        If VITALE.assure.Type Then
            res = res & vbTab & "assure:" & DumpSSVbloc(VITALE.assure) & vbCrLf
        End If
        If VITALE.amofamille.Type Then
            res = res & vbTab & "amofamille:" & DumpSSVbloc(VITALE.amofamille) & vbCrLf
        End If
        If VITALE.accidenttravail.Type Then
            res = res & vbTab & "accidenttravail:" & DumpSSVbloc(VITALE.accidenttravail) & vbCrLf
        End If
        ' The benef array may never have been allocated, so it is tested against Nothing first and
        ' a "{Nothing}" marker is written in place of indexing it.
        If VITALE.benef Is Nothing Then
            res = res & vbTab & "benef() {Nothing}" & vbCrLf
        Else
            res = res & vbTab & "benef() {SSVbloc}" & vbCrLf
            For i = 1 To 19
                If (VITALE.benef(i).Type) Then res = res & vbTab & vbTab & "benef(" & i & "):" & (DumpSSVbloc(VITALE.benef(i))) & vbCrLf
            Next
        End If

        ' cbenef gets the same Nothing guard, then slots 1 to 19 are walked, matching the benef
        ' loop.
        If VITALE.cbenef Is Nothing Then
            res = res & vbTab & vbTab & "cbenef() {Nothing}" & vbCrLf
        Else
            res = res & vbTab & vbTab & "cbenef() {complementbeneficiaire140}" & vbCrLf
            For ic = 1 To 19
                ' ok makes sure the "cbenef(ic)" heading is written once, just before the first
                ' filled sub-block of that beneficiary. A beneficiary with no filled perdamo,
                ' percc, mutuelle, perdmut, donneescomp or rufcomp block gets no heading at all.
                Dim ok As Boolean

                ok = False
                ' Each sub-array is read only up to its own count field, so a count of 0 skips
                ' that list entirely, whatever the array's size.
                For i = 1 To VITALE.cbenef(ic).nbperdamo
                    If VITALE.cbenef(ic).perdamo(i).Type Then
                        If Not ok Then
                            res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                            ok = True
                        End If
                        res = res & vbTab & vbTab & vbTab & vbTab & "perdamo(" & i & "):" & DumpSSVbloc(VITALE.cbenef(ic).perdamo(i)) & vbCrLf
                    End If
                Next
                For i = 1 To VITALE.cbenef(ic).nbpercc
                    If VITALE.cbenef(ic).percc(i).Type Then
                        If Not ok Then
                            res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                            ok = True
                        End If
                        res = res & vbTab & vbTab & vbTab & vbTab & "percc(" & i & "):" & DumpSSVbloc(VITALE.cbenef(ic).percc(i)) & vbCrLf
                    End If
                Next
                For i = 1 To VITALE.cbenef(ic).nbmutuelle
                    If VITALE.cbenef(ic).mutuelle(i).Type Then
                        If Not ok Then
                            res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                            ok = True
                        End If
                        res = res & vbTab & vbTab & vbTab & vbTab & "mutuelle(" & i & "):" & DumpSSVbloc(VITALE.cbenef(ic).mutuelle(i)) & vbCrLf
                    End If
                Next
                For i = 1 To VITALE.cbenef(ic).nbpermutuelle
                    If VITALE.cbenef(ic).perdmut(i).Type Then
                        If Not ok Then
                            res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                            ok = True
                        End If
                        res = res & vbTab & vbTab & vbTab & vbTab & "perdmut(" & i & "):" & DumpSSVbloc(VITALE.cbenef(ic).perdmut(i)) & vbCrLf
                    End If
                Next
                For i = 1 To VITALE.cbenef(ic).nbdonneescomp
                    If VITALE.cbenef(ic).donneescomp(i).Type Then
                        If Not ok Then
                            res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                            ok = True
                        End If
                        res = res & vbTab & vbTab & vbTab & vbTab & "donneescomp(" & i & "):" & DumpSSVbloc(VITALE.cbenef(ic).donneescomp(i)) & vbCrLf
                    End If
                Next
                ' rufcomp is a single block, not a counted list, so it is only tested on Type, but
                ' it still goes through the same once-only heading logic.
                If (VITALE.cbenef(ic).rufcomp.Type) Then
                    If Not ok Then
                        res = res & vbTab & vbTab & vbTab & "cbenef(" & ic & ")" & vbCrLf
                        ok = True
                    End If
                    res = res & vbTab & vbTab & vbTab & vbTab & "rufcomp:" & DumpSSVbloc(VITALE.cbenef(ic).rufcomp) & vbCrLf
                End If
            Next
        End If

        ' orgadest and centreinfo are written unconditionally, even when empty.
        res = res & vbTab & "orgadest:" & VITALE.orgadest & vbCrLf
        res = res & vbTab & "centreinfo:" & VITALE.centreinfo & vbCrLf


        res = res & vbCrLf
        '-------------- FSE --------------------------
        res = res & "facfse {facture}" & vbCrLf
        res = res & vbTab & "facfse.ident {identfse}" & vbCrLf
        res = res & vbTab & vbTab & "fsevalid:" & Strfse.facfse.ident.datfse & vbCrLf
        ' Only posmin is given, so posmax stays 0 and DumpTableauLong prints nofse from index 1 to
        ' the array's upper bound.
        res = res & vbTab & vbTab & "nofse():" & DumpTableauLong(facfse.ident.nofse, 1) & vbCrLf
        res = res & vbTab & vbTab & "couvfse() {couverturefse}" & vbCrLf
        ' All ten coverage entries are written every time, with no emptiness check.
        For i = 1 To 10
            res = res & vbTab & vbTab & vbTab & "couvfse(" & i & ").ald:" & Strfse.facfse.ident.couvfse(i).ald & vbCrLf
            res = res & vbTab & vbTab & vbTab & "couvfse(" & i & ").situation:" & Strfse.facfse.ident.couvfse(i).situation & vbCrLf
        Next
        res = res & vbTab & vbTab & "nofseann:" & facfse.ident.nofseann & vbCrLf
        res = res & vbTab & vbTab & "datefseann:" & facfse.ident.datefseann & vbCrLf
        res = res & vbTab & vbTab & "ACS:" & facfse.ident.ACS & vbCrLf
        res = res & vbTab & vbTab & "Contrat ACS:" & facfse.ident.ACScontratTPI & vbCrLf
        res = res & vbTab & vbTab & "natop:" & CStr(facfse.ident.natop) & vbCrLf
        res = res & vbTab & vbTab & "datfse:" & facfse.ident.datfse & vbCrLf
        res = res & vbTab & vbTab & "nbprest:" & CStr(facfse.ident.nbprest) & vbCrLf
        res = res & vbTab & vbTab & "aldfse:" & facfse.ident.aldfse & vbCrLf
        res = res & vbTab & vbTab & "prevention:" & facfse.ident.prevention & vbCrLf
        res = res & vbTab & vbTab & "matfse:" & facfse.ident.matfse & vbCrLf
        res = res & vbTab & vbTab & "accfse:" & facfse.ident.accfse & vbCrLf
        res = res & vbTab & vbTab & "acctfse:" & facfse.ident.acctfse & vbCrLf
        res = res & vbTab & vbTab & "dateaccmat:" & facfse.ident.dateaccmat & vbCrLf
        res = res & vbTab & vbTab & "noacc:" & facfse.ident.noacc & vbCrLf
        res = res & vbTab & vbTab & "cleacct:" & facfse.ident.cleacct & vbCrLf
        res = res & vbTab & vbTab & "tpamo:" & facfse.ident.tpamo & vbCrLf
        res = res & vbTab & vbTab & "tpcomp:" & facfse.ident.tpcomp & vbCrLf
        res = res & vbTab & vbTab & "lieuexecfse:" & CStr(facfse.ident.lieuexecfse) & vbCrLf
        res = res & vbTab & vbTab & "carnetm:" & facfse.ident.carnetm & vbCrLf
        res = res & vbTab & vbTab & "atnbjours:" & facfse.ident.atnbjours & vbCrLf
        res = res & vbTab & vbTab & "atdatefin:" & facfse.ident.atdatefin & vbCrLf
        res = res & vbTab & vbTab & "datpres:" & facfse.ident.datpres & vbCrLf
        res = res & vbTab & vbTab & "idprescripteur:" & facfse.ident.idprescripteur & vbCrLf
        res = res & vbTab & vbTab & "speciaprescripteur:" & CStr(facfse.ident.speciaprescripteur) & vbCrLf
        res = res & vbTab & vbTab & "idprescription:" & facfse.ident.idprescription & vbCrLf
        res = res & vbTab & vbTab & "nomprescrip:" & facfse.ident.nomprescrip & vbCrLf
        res = res & vbTab & vbTab & "mttotal:" & CStr(facfse.ident.mttotal) & vbCrLf
        res = res & vbTab & vbTab & "mtdu:" & CStr(facfse.ident.mtdu) & vbCrLf
        res = res & vbTab & vbTab & "mutuelleforcee:" & CStr(facfse.ident.mutuelleforcee) & vbCrLf
        res = res & vbTab & vbTab & "fsesansvitale:" & CStr(facfse.ident.fsesansvitale) & vbCrLf
        res = res & vbTab & vbTab & "pourletla:" & CStr(facfse.ident.pourletla) & vbCrLf
        res = res & vbTab & vbTab & "patientmedecinreferent:" & CStr(facfse.ident.patientmedecinreferent) & vbCrLf
        res = res & vbTab & vbTab & "topcmu:" & CStr(facfse.ident.topcmu) & vbCrLf
        res = res & vbTab & vbTab & "tpcoordonne:" & CStr(facfse.ident.tpcoordonne) & vbCrLf
        res = res & vbTab & vbTab & "abandonpatient:" & CStr(facfse.ident.abandonpatient) & vbCrLf
        res = res & vbTab & vbTab & "actenouveaune:" & CStr(facfse.ident.actenouveaune) & vbCrLf
        ' 22/04/2009 : 0603 change r1157 + r2160 + r2247
        res = res & vbTab & vbTab & "actionprevention:" & CStr(facfse.ident.actionprevention) & vbCrLf
        res = res & vbTab & vbTab & "acteexoneranthorsfact:" & CStr(facfse.ident.acteexoneranthorsfact) & vbCrLf
            res = res & vbTab & vbTab & "cc {complemebtairemutuelle}" & vbCrLf
        res = res & vbTab & vbTab & vbTab & "modegestion:" & CStr(facfse.ident.cc.modegestion) & vbCrLf
            res = res & vbTab & vbTab & vbTab & "typecontrat:" & facfse.ident.cc.typecontrat & vbCrLf
            res = res & vbTab & vbTab & vbTab & "contrat:" & facfse.ident.cc.contrat & vbCrLf
            res = res & vbTab & vbTab & vbTab & "contratEDI:" & facfse.ident.cc.contratEDI & vbCrLf

            res = res & vbTab & vbTab & vbTab & "noadherent:" & facfse.ident.cc.noadherent & vbCrLf
            res = res & vbTab & vbTab & vbTab & "identifiantassureAMC:" & facfse.ident.cc.identifiantassureAMC & vbCrLf
            res = res & vbTab & vbTab & vbTab & "indictrt:" & facfse.ident.cc.indictrt & vbCrLf
            res = res & vbTab & vbTab & vbTab & "Routage:" & facfse.ident.cc.Routage & vbCrLf

            res = res & vbTab & vbTab & vbTab & "hote:" & facfse.ident.cc.hote & vbCrLf
            res = res & vbTab & vbTab & vbTab & "domaine:" & facfse.ident.cc.domaine & vbCrLf
            res = res & vbTab & vbTab & vbTab & "aiguillage:" & facfse.ident.cc.aiguillage & vbCrLf
            res = res & vbTab & vbTab & vbTab & "typeservice:" & facfse.ident.cc.typeservice & vbCrLf
            res = res & vbTab & vbTab & vbTab & "service:" & facfse.ident.cc.service & vbCrLf
            ' 14/01/2009 ajout piecejustif
            res = res & vbTab & vbTab & vbTab & "piecejustif:" & facfse.ident.cc.piecejustif & vbCrLf
            ' MODIF 0604
            res = res & vbTab & vbTab & vbTab & "nonaccordAMO:" & facfse.ident.cc.nonaccordAMO & vbCrLf
            res = res & vbTab & vbTab & vbTab & "typeconvention:" & facfse.ident.cc.typeconvention & vbCrLf
            res = res & vbTab & vbTab & vbTab & "criteresecondaire:" & facfse.ident.cc.criteresecondaire & vbCrLf
            res = res & vbTab & vbTab & vbTab & "normeretour:" & facfse.ident.cc.normeretour & vbCrLf

            res = res & vbTab & vbTab & vbTab & "desactivationSTS:" & facfse.ident.cc.desactivationSTS & vbCrLf
            'MODIF 0604
            res = res & vbTab & vbTab & vbTab & "referencejustif:" & facfse.ident.cc.referencejustif & vbCrLf
            res = res & vbTab & vbTab & vbTab & "operateurreglement:" & facfse.ident.cc.operateurreglement & vbCrLf

        res = res & vbTab & vbTab & "justifcomp:" & CStr(facfse.ident.justifcomp) & vbCrLf

        res = res & vbTab & vbTab & "FormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.FormuleSTSfacture) & vbCrLf
        res = res & vbTab & vbTab & "DescFormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.DescFormuleSTSfacture) & vbCrLf
        res = res & vbTab & vbTab & "LibFormuleSTSfacture:" & DumpSSVbloc(Strfse.facfse.ident.LibFormuleSTSfacture) & vbCrLf
        res = res & vbTab & vbTab & "ChoixFormuleSTSacte() {SSVbloc}" & vbCrLf
        ' The loop bound comes from the count field, not the array size, so a count of 0 writes
        ' only the heading above.
        For i = 1 To CInt(facfse.ident.nbChoixFormuleSTSfacture)
            res = res & vbTab & vbTab & vbTab & "ChoixFormuleSTSfacture(" & i & "):" & DumpSSVbloc(facfse.ident.ChoixFormuleSTSfacture(i)) & vbCrLf
        Next
        res = res & vbTab & vbTab & "STSidentModule:" & facfse.ident.STSidentModule & vbCrLf
        res = res & vbTab & vbTab & "STSversionModule:" & facfse.ident.STSversionModule & vbCrLf
        ' Wrapping the count in parentheses passes a copy to the ByRef posmax, so the helper can
        ' reset posmax without changing the count field. A count of 0 makes the helper fall back
        ' to the array's upper bound.
        res = res & vbTab & vbTab & "forcageFACAMO():" & DumpTableauString(facfse.ident.forcageFACAMO, 1, (facfse.ident.nbforcageFACAMO)) & vbCrLf
        res = res & vbTab & vbTab & "forcageFACAMC():" & DumpTableauString(facfse.ident.forcageFACAMC, 1, (facfse.ident.nbforcageFACAMC)) & vbCrLf

        res = res & vbTab & vbTab & "topMT:" & facfse.ident.topMT & vbCrLf
        res = res & vbTab & vbTab & "IPS:" & facfse.ident.IPS & vbCrLf

        res = res & vbTab & vbTab & "majorationok:" & CStr(facfse.ident.majorationok) & vbCrLf
        res = res & vbTab & vbTab & "signalementmaj:" & CStr(facfse.ident.signalementmaj) & vbCrLf
        res = res & vbTab & vbTab & "depassementok:" & CStr(facfse.ident.depassementok) & vbCrLf
        res = res & vbTab & vbTab & "signalementdep:" & CStr(facfse.ident.signalementdep) & vbCrLf
        res = res & vbTab & vbTab & "modulationtaux:" & CStr(facfse.ident.modulationtaux) & vbCrLf
        res = res & vbTab & vbTab & "nomorienteur:" & facfse.ident.nomorienteur & vbCrLf
        res = res & vbTab & vbTab & "prenomorienteur:" & facfse.ident.prenomorienteur & vbCrLf

        ' Billed lines are scanned over the fixed range 0 to 201, and a line counts as used only
        ' when its presta code is not empty.
        For i = 0 To 201
            If facfse.prest(i).presta_Renamed <> "" Then
                res = res & vbTab & "facfse.prest(" & i & ") {prestation_facturee}" & vbCrLf
                res = res & vbTab & vbTab & "presta:" & facfse.prest(i).presta_Renamed & vbCrLf
                res = res & vbTab & vbTab & "complementp:" & facfse.prest(i).complementp & vbCrLf
                res = res & vbTab & vbTab & "quantite:" & CStr(facfse.prest(i).quantite) & vbCrLf
                res = res & vbTab & vbTab & "coefficient:" & CStr(facfse.prest(i).coefficient) & vbCrLf
                res = res & vbTab & vbTab & "prixunitaire:" & CStr(facfse.prest(i).prixunitaire) & vbCrLf
                res = res & vbTab & vbTab & "qualifdep:" & facfse.prest(i).qualifdep & vbCrLf
                res = res & vbTab & vbTab & "naturemajo:" & facfse.prest(i).naturemajo & vbCrLf

                res = res & vbTab & vbTab & "montantpaye:" & CStr(facfse.prest(i).montantpaye) & vbCrLf
                res = res & vbTab & vbTab & "tauxremb:" & CStr(facfse.prest(i).tauxremb) & vbCrLf
                res = res & vbTab & vbTab & "codjustif:" & CStr(facfse.prest(i).codjustif) & vbCrLf
                res = res & vbTab & vbTab & "codjustifCCAM:" & facfse.prest(i).codjustifCCAM & vbCrLf
                res = res & vbTab & vbTab & "baseremb:" & CStr(facfse.prest(i).baseremb) & vbCrLf
                res = res & vbTab & vbTab & "rembamo:" & CStr(facfse.prest(i).rembamo) & vbCrLf
                res = res & vbTab & vbTab & "rembcomp:" & CStr(facfse.prest(i).rembcomp) & vbCrLf
                res = res & vbTab & vbTab & "rembcompforce:" & CStr(facfse.prest(i).rembcompforce) & vbCrLf

                res = res & vbTab & vbTab & "denombrement:" & CStr(facfse.prest(i).denombrement) & vbCrLf
                res = res & vbTab & vbTab & "rmo:" & facfse.prest(i).rmo & vbCrLf
                res = res & vbTab & vbTab & "ep:" & facfse.prest(i).ep & vbCrLf
                res = res & vbTab & vbTab & "datep:" & facfse.prest(i).datep & vbCrLf
                res = res & vbTab & vbTab & "diviseur:" & CStr(facfse.prest(i).diviseur) & vbCrLf
                res = res & vbTab & vbTab & "actedetail:" & facfse.prest(i).actedetail & vbCrLf
                res = res & vbTab & vbTab & "detaildent:" & facfse.prest(i).detaildent & vbCrLf
                res = res & vbTab & vbTab & "prestaCCAM:" & CStr(facfse.prest(i).prestaCCAM) & vbCrLf
                res = res & vbTab & vbTab & "extensionCCAM:" & facfse.prest(i).extensionCCAM & vbCrLf
                res = res & vbTab & vbTab & "activiteCCAM:" & facfse.prest(i).activiteCCAM & vbCrLf
                res = res & vbTab & vbTab & "phasetraitementCCAM:" & facfse.prest(i).phasetraitementCCAM & vbCrLf
                res = res & vbTab & vbTab & "associationCCAM:" & facfse.prest(i).associationCCAM & vbCrLf
                res = res & vbTab & vbTab & "remboursementexceptionnelCCAM:" & facfse.prest(i).remboursementexceptionnelCCAM & vbCrLf
                res = res & vbTab & vbTab & "supplementchargeCCAM:" & facfse.prest(i).supplementchargeCCAM & vbCrLf
                res = res & vbTab & vbTab & "DonneesCCAM:" & facfse.prest(i).DonneesCCAM & vbCrLf
                ' 0308 FSE2523
                res = res & vbTab & vbTab & "regroupementCCAM:" & facfse.prest(i).regroupementCCAM & vbCrLf

                res = res & vbTab & vbTab & "modCCAM {tableaumodificateursCCAM}" & vbCrLf
                ' Both modifier tables are always printed in full, four AMO then four AMC entries,
                ' even when they are blank.
                For te = 1 To 4
                    res = res & vbTab & vbTab & vbTab & "modCCAM.modAMO(" & te & "):" & facfse.prest(i).modCCAM.modAMO(te) & vbCrLf
                Next
                For te = 1 To 4
                    res = res & vbTab & vbTab & vbTab & "modCCAM.modAMC(" & te & "):" & facfse.prest(i).modCCAM.modAMC(te) & vbCrLf
                Next

                res = res & vbTab & vbTab & "baserembthAMO:" & CStr(facfse.prest(i).baserembthAMO) & vbCrLf
                res = res & vbTab & vbTab & "baserembhorsforfait:" & CStr(facfse.prest(i).baserembhorsforfait) & vbCrLf
                res = res & vbTab & vbTab & "montantpersonnelpresta:" & CStr(facfse.prest(i).montantpersonnelpresta) & vbCrLf
                ' ajout 13/06/2008 pour TIP FSE 3,0 -ACR
                res = res & vbTab & vbTab & "topexofacture:" & facfse.prest(i).topexofacture & vbCrLf

                ' When nbforcageCCAM is 0, DumpTableauString treats posmax as unset and dumps
                ' forcageCCAM up to its upper bound, returning "null" only if that bound is 0 or
                ' the array can't be read.
                res = res & vbTab & vbTab & "forcageCCAM():" & DumpTableauString(facfse.prest(i).forcageCCAM, 1, (facfse.prest(i).nbforcageCCAM)) & vbCrLf

                ' A zero AMO count is written as "null" here rather than being passed on, because
                ' the helper would read a zero posmax as "use the whole array".
                If facfse.prest(i).nbforcageAMO = 0 Then
                    res = res & vbTab & vbTab & "forcageAMO():null" & vbCrLf
                Else
                    res = res & vbTab & vbTab & "forcageAMO():" & DumpTableauString(facfse.prest(i).forcageAMO, 1, (facfse.prest(i).nbforcageAMO)) & vbCrLf
                End If
                res = res & vbTab & vbTab & "forcageAMC():" & DumpTableauString(facfse.prest(i).forcageAMC, 1, (facfse.prest(i).nbforcageAMC)) & vbCrLf
                'MODIF 0604 NGAP 2009
                If facfse.prest(i).nbforcageacteNGAP > 0 Then
                    res = res & vbTab & vbTab & "forcageacteNGAP():" & DumpTableauString(facfse.prest(i).forcageacteNGAP, 1, (facfse.prest(i).nbforcageacteNGAP)) & vbCrLf
                End If
                res = res & vbTab & vbTab & "FormuleSTSacte:" & DumpSSVbloc(facfse.prest(i).FormuleSTSacte) & vbCrLf
                res = res & vbTab & vbTab & "DescFormuleSTSacte:" & DumpSSVbloc(facfse.prest(i).DescFormuleSTSacte) & vbCrLf
                res = res & vbTab & vbTab & "LibFormuleSTSacte:" & DumpSSVbloc(facfse.prest(i).LibFormuleSTSacte) & vbCrLf
                res = res & vbTab & vbTab & "ChoixFormuleSTSacte() {SSVbloc}" & vbCrLf
                ' ta is used here because i is still indexing the billed line being dumped.
                For ta = 1 To CInt(facfse.prest(i).nbChoixFormuleSTSacte)
                    res = res & vbTab & vbTab & vbTab & "ChoixFormuleSTSacte(" & ta & "):" & DumpSSVbloc(facfse.prest(i).ChoixFormuleSTSacte(ta)) & vbCrLf
                Next
                ' posmin 1 skips element 0, and Boolean elements are concatenated as "True" or
                ' "False", for example "[True,False,False,False,False]".
                res = res & vbTab & vbTab & "donneeforcee(1->5):" & DumpTableauBoolean(facfse.prest(i).donneeforcee, 1) & vbCrLf
                res = res & vbTab & vbTab & "mtm:" & CStr(facfse.prest(i).mtm) & vbCrLf
            End If
        Next
        res = res & vbCrLf
        res = res & "saisiefse() {lignesaisie}" & vbCrLf
        ' Entered lines use the same 0 to 201 range and count as used only when prestasaisie is
        ' not empty.
        For i = 0 To 201
            If saisiefse(i).prestasaisie <> "" Then
                If saisiefse(i).prestasaisie <> "" Then
                    res = res & vbTab & "saisiefse(" & i & ") {lignesaisie}" & vbCrLf
                    res = res & vbTab & vbTab & "datesaisie:" & saisiefse(i).datesaisie & vbCrLf
                    res = res & vbTab & vbTab & "prestasaisie:" & saisiefse(i).prestasaisie & vbCrLf
                    res = res & vbTab & vbTab & "complementp:" & saisiefse(i).complementp & vbCrLf
                    res = res & vbTab & vbTab & "ordo:" & saisiefse(i).ordo & vbCrLf
                    res = res & vbTab & vbTab & "prescri:" & saisiefse(i).prescri & vbCrLf
                    res = res & vbTab & vbTab & "mthono:" & saisiefse(i).mthono & vbCrLf
                    res = res & vbTab & vbTab & "depass:" & saisiefse(i).depass & vbCrLf
                    res = res & vbTab & vbTab & "fraisid:" & saisiefse(i).fraisid & vbCrLf
                    res = res & vbTab & vbTab & "fraisikn:" & saisiefse(i).fraisikn & vbCrLf
                    res = res & vbTab & vbTab & "fraisikm:" & saisiefse(i).fraisikm & vbCrLf
                    res = res & vbTab & vbTab & "totaldu:" & saisiefse(i).totaldu & vbCrLf
                    res = res & vbTab & vbTab & "prestfac() {Integer}" & vbCrLf
                    ' prestfac entries are integers, so the If writes only the non-zero ones; a
                    ' line with prestfac(3)=7 and the rest 0 gives a single "prestfac(3):7" row.
                    For ta = 0 To 201
                        If saisiefse(i).prestfac(ta) Then
                            res = res & vbTab & vbTab & vbTab & "prestfac(" & ta & "):" & CStr(saisiefse(i).prestfac(ta)) & vbCrLf
                        End If
                    Next
                    res = res & vbTab & vbTab & "appasaisi:" & CStr(saisiefse(i).appasaisi) & vbCrLf
                    res = res & vbTab & vbTab & "ald:" & saisiefse(i).ald & vbCrLf
                    res = res & vbTab & vbTab & "wald:" & saisiefse(i).wald & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "couvertureligne.ald:" & saisiefse(i).couvertureligne.ald & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "couvertureligne.situation:" & saisiefse(i).couvertureligne.situation & vbCrLf
                    res = res & vbTab & vbTab & "executantligne {executant}" & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "numident:" & saisiefse(i).executantligne.numident & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "cleident:" & saisiefse(i).executantligne.cleident & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "specia:" & saisiefse(i).executantligne.specia & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "zonetarif:" & saisiefse(i).executantligne.zonetarif & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "condexer:" & saisiefse(i).executantligne.condexer & vbCrLf
                    res = res & vbTab & vbTab & vbTab & "codeconv:" & saisiefse(i).executantligne.codeconv & vbCrLf
                    res = res & vbTab & vbTab & "lieuexercice:" & saisiefse(i).lieuexercice & vbCrLf
                    res = res & vbTab & vbTab & "identreseau:" & saisiefse(i).identreseau & vbCrLf
                    res = res & vbTab & vbTab & "lieuexec:" & CStr(saisiefse(i).lieuexec) & vbCrLf
                    res = res & vbTab & vbTab & "wlieuexec:" & CStr(saisiefse(i).wlieuexec) & vbCrLf
                    res = res & vbTab & vbTab & "preventioncommune:" & CStr(saisiefse(i).preventioncommune) & vbCrLf
                    res = res & vbTab & vbTab & "cpreventionc:" & saisiefse(i).cpreventionc & vbCrLf
                End If
            End If
        Next
        res = res & vbCrLf
        res = res & "corr_prest(2,) {Int}" & vbCrLf
        For i = 1 To 201
            ' Row 1 is always written so the table never shows just a bare heading. Any later
            ' index appears only when either column is non-zero: (0,0) at i=5 is skipped, (3,0) is
            ' written as "3,0".
            If ssvfse.corr_prest(1, i) <> 0 Or ssvfse.corr_prest(2, i) <> 0 Or i = 1 Then
                res = res & vbTab & "corr_prest(1," & i & "),corr_prest(2," & i & "):" & CStr(ssvfse.corr_prest(1, i)) & "," & CStr(ssvfse.corr_prest(2, i)) & vbCrLf
            End If
        Next

        '-------------- FSE --------------------------
        res = res & vbCrLf
        res = res & "apparmt {appareil}" & vbCrLf
        res = res & vbTab & "ident:" & CStr(Strfse.apparmt.ident) & vbCrLf
        res = res & vbTab & "libelle:" & (Strfse.apparmt.libelle) & vbCrLf
        res = res & vbTab & "discipline:" & (Strfse.apparmt.discipline) & vbCrLf
        res = res & vbTab & "modetraitement:" & (Strfse.apparmt.modetraitement) & vbCrLf
        res = res & vbTab & "identification:" & (Strfse.apparmt.identification) & vbCrLf
        res = res & vbTab & "Dateinstallation:" & (Strfse.apparmt.Dateinstallation) & vbCrLf
        res = res & vbTab & "Puissance:" & (Strfse.apparmt.Puissance) & vbCrLf
        res = res & vbTab & "zoneimplantation:" & (Strfse.apparmt.zoneimplantation) & vbCrLf
        res = res & vbTab & "numeroordre:" & (Strfse.apparmt.numeroordre) & vbCrLf

        res = res & vbCrLf
        res = res & "SP_PrixPresta() {tSP_PrixPresta}" & vbCrLf
        ' Element 0 of the price list is never printed, and the guard skips the loop when the
        ' upper bound is 0.
        If UBound(SP_PrixPresta) > 0 Then
            For i = 1 To UBound(SP_PrixPresta)
                res = res & vbTab & "SP_PrixPresta(" & i & "): (" & SP_PrixPresta(i).presta_Renamed & "," & SP_PrixPresta(i).prix & ")" & vbCrLf
            Next
        End If
        ' From here on, an error no longer skips a single statement. It jumps straight to file
        ' writing, so a failure in the fsessv loop, including UBound on an unallocated array,
        ' drops the remaining fsessv entries but keeps everything gathered before.
        On Error GoTo L0
        res = res & vbCrLf
        res = res & "fsessv() {SSVbloc}" & vbCrLf
        ' Unlike the other arrays, fsessv is walked from index 0 to its real upper bound.
        For i = 0 To UBound(fsessv)
            If fsessv(i).Type Then res = res & vbTab & "fsessv(" & i & "):" & DumpSSVbloc(fsessv(i)) & vbCrLf
        Next

' Reached either normally or from an error in the fsessv section; res holds whatever was gathered
' by then.
L0:
        If NomAvecDateHeure Then
            ' The file name is appended directly to what GetTCLogDir returns. The timestamp format
            ' gives year-month-day_hour-minute-second (NN is minutes), so two dumps collide only
            ' when made in the same second.
            sc = GetTCLogDir() & "TC_dump_" & VB6.Format(Now, "YYYY-MM-DD_HH-NN-SS") & ".txt"
        Else
            ' With the fixed name, OpenMode.Output replaces the previous dump on every call.
            sc = GetTCLogDir() & "TC_dump.txt"
        End If
        ' on affiche
        FileOpen(1, sc, OpenMode.Output)
        PrintLine(1, res)
        FileClose(1)
        ' Shell starts Notepad maximized and returns at once without waiting for it, so the caller
        ' carries on while the file is on screen.
        If AvecVisu Then Shell("notepad.exe " & sc, AppWinStyle.MaximizedFocus)

    End Sub

    ''' <summary>
    ''' The result has the form "[a,b,c]" for elements posmin to posmax. A zero posmax means "up to
    ''' UBound", and an upper bound of 0 or any error returns "null". For example, t = {"", "A",
    ''' "B", "C"} with posmin 1 and posmax 3 gives "[A,B,C]".
    ''' </summary>
    Private Function DumpTableauString(ByRef t() As String, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        Dim res As String
        Dim i As Integer
        Dim l As Integer

        On Error GoTo L1
        res = "["
        ' Because ByRef posmax is reassigned here, callers pass counts in parentheses so only a
        ' temporary copy changes.
        If posmax = 0 Then
            l = UBound(t)
            ' An upper bound of 0 is reported as "null" rather than as a one-element list.
            If l = 0 Then GoTo L1
            posmax = l
        End If
        ' If posmin is greater than posmax the loop does not run and the result is "[]".
        For i = posmin To posmax
            ' The comma is added only once res has moved past the opening bracket, so a leading
            ' empty string adds no separator: {"", "B"} from 0 gives "[B]".
            If res <> "[" Then res = res & ","
            res = res & t(i)
        Next
        Return res & "]"
' Reached by the explicit jump for an upper bound of 0, or by any runtime error such as an
' unallocated array or an index out of range.
L1:
        Return "null"
    End Function

    '-------------SSV---------------------------------------------------------------
    Private Function DumpSSVbloc(ByRef S As InterfaceSSV.SSVBloc) As String
        ' Any failure while reading the block, such as an unset block or a field index out of
        ' range, returns "null" instead of a partial string.
        On Error GoTo L0
        Dim res As String
        Dim i As Integer
        ' The type tag comes first, then the fields; Type "X" with fields {"a","b"} gives
        ' "X<#F>a<#F>b<#F>".
        res = S.Type & "<#F>"
        ' FieldsCount drives the loop with zero-based indexes, so a block with no fields gives
        ' "X<#F><#F>" (tag, then the closing marker).
        For i = 0 To S.FieldsCount - 1
            ' The separator is skipped only while res still equals the bare tag, so an empty first
            ' field means no separator before the second: fields {"", "b"} give "X<#F>b<#F>".
            If res <> (S.Type & "<#F>") Then res = res & "<#F>"
            res = res & S.Fields(i)
        Next
        ' A trailing marker closes every non-null result.
        Return res & "<#F>"
L0:
        Return "null"
    End Function
    ''' <summary>
    ''' Works like the string version, but a zero posmax always means "up to UBound" with no special
    ''' case for a zero bound, and elements print as "True" or "False".
    ''' </summary>
    Private Function DumpTableauBoolean(ByRef t() As Boolean, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        Dim res As String
        Dim i As Integer

        On Error GoTo L0
        res = "["
        ' When posmax is 0 the upper bound is used; an unallocated array makes UBound raise, which
        ' returns "null".
        If posmax = 0 Then posmax = UBound(t)
        For i = posmin To posmax
            If res <> "[" Then res = res & ","
            res = res & t(i)
        Next
        Return res & "]"
L0:
        Return "null"
    End Function

    ''' <summary>
    ''' Formats a Short array with CStr through the same bracket-and-comma scheme, giving "null" on
    ''' any error.
    ''' </summary>
    Private Function DumpTableauInteger(ByRef t() As Short, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        Dim res As String
        Dim i As Integer

        On Error GoTo L0
        res = "["
        If posmax = 0 Then posmax = UBound(t)
        For i = posmin To posmax
            If res <> "[" Then res = res & ","
            res = res & CStr(t(i))
        Next
        Return res & "]"
L0:
        Return "null"
    End Function
    ''' <summary>
    ''' Integer here is the 32-bit type. The output has the same "[v1,v2]" shape as the other
    ''' helpers, and a zero posmax means "up to UBound".
    ''' </summary>
    Private Function DumpTableauLong(ByRef t() As Integer, Optional ByRef posmin As Integer = 0, Optional ByRef posmax As Integer = 0) As String
        Dim res As String
        Dim i As Integer

        On Error GoTo L0
        res = "["
        If posmax = 0 Then posmax = UBound(t)
        For i = posmin To posmax
            If res <> "[" Then res = res & ","
            ' Each Integer element is turned into text by the & operator, so no explicit CStr is
            ' needed here.
            res = res & t(i)
        Next
        Return res & "]"
L0:
        Return "null"
    End Function

End Module
