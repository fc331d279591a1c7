' Builds the data structures for one billing sheet (identity, act lines, card patient, created
' patient) and BC99_XML, which sends the sheet's act lines to the Fisisv32 rules engine and writes
' back reimbursement bases. The engine is driven in a fixed order: open the input zone, add a main
' group, add one sub-group and one link group per line, apply the "C-Base" rules, then read one
' result structure per line. Every group is built in the shared object mdetailCCAM.gsvmotcle,
' which is cleared and retyped before each group. Inputs come from saisiefse, facfse and
' vbcartecps, and results are written back into facfse.prest. Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Fisisv32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module trfsexml
    'Incorpor’ en global dans MAJtrf
    
    Public Structure identfsexml
        'informations concernant l'h™pital
        Public DateFSE As Date
        Public actserie As Boolean 'true=h™pital
        Public aldfse As String
        'informations concernant l'accident du travail
        Public matfse As String
        Public accfse As String
        Public acctfse As String
        Public dateaccmat As String
        Public tpamo As String 'InstitutionsFse.tpamofse
        Public tpcomp As String
        Public attcmu As Boolean 'InstitutionsFse.attcmu() 01/06/02
        'informations generales
        Public TopM As Boolean
        Public lieuexec As Short
        Public carnetm As String 'CarnetFse.noregcarnet
        Public atnbjours As String
        Public atdatefin As String
        Public datpres As String 'CarnetFse.datprescarnet
        Public idprescripteur As String
        Public idprescription As String
        Public nomprescrip As String
        Public datepj As String
        Public origpj As String
        Public natpj As Short 'CarnetFse.natpj
        'informations concernant l'accord prealable
        Public codeentente As String
        Public dateentente As String 'entente(i).dateaccord
        'informations concernant la complementaire . : voir convention 14/02/2007
        Public contratcomp As String 'InstitutionsFse.compfse
        Public adhcomp As String 'InstitutionsFse.adhcompfse
        Public routagecomp As String 'InstitutionsFse.routagecomp
        Public domainecomp As String 'InstitutionsFse.domainecomp
        Public hotecomp As String 'InstitutionsFse.hotecomp
        Public traitementcomp As String 'InstitutionsFse.traitementcomp
        Public assurecomp As String 'InstitutionsFse
        Public codests As String 'InstitutionsFse
        Public debvalidcomp As String 'InstitutionsFse.debvalidcomp
        Public finvalidcomp As String 'InstitutionsFse.finvalidcomp
        Public attestationcomp As Boolean 'InstitutionsFse.attestationcomp
        Public pccomp As Boolean
        Public nopccomp As String
        Public entdefcomp As Boolean
        'informations concernant l'executant
        Public noacct As String 'ExecFse.noexecfse
        Public cleacct As String
        Public regacct As String
        Public caiacct As String
        Public centacct As String
        Public prescsal As Boolean
        Public prescspecia As String ' 01/06/02 Pour faire boucle N∞ de prescripteur spé
        Public desynchro As Boolean
        Public DRE As Boolean  ' DRE = true fse anonyme
        Public dressfse As Boolean
        Public actionprev As Boolean
        Public actenn As Boolean
        Public exohorsfact As Boolean
        'informations pour Imprimer
        Public stsformule As String
        Public topcomp As String 'vbcartecps.topcomp utiliser pour H/P
        Public forcermode As Short
        Public JEMT As Boolean
        Public AUTMT As Boolean
        Public PASMT As Boolean
        '< VerifCAM
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> Public IPS() As Char 'Type IdentificationPS
        'EN SOL CP 2007-0065(BR-BI-03) et CP-2007-0191(BR-BI-04)
        Public nomoriente As String
        Public prenomoriente As String
        '/VerifCAM >

    End Structure

    'Structure du parametre d'appel de la DLL (fse seulement)
    Public Structure prestaxml
        Public presta_Renamed As String
        Public complementp As String
        Public quantite As Single
        Public coefficient As Single
        Public prixunitaire As Double
        Public qualifdep As String
        Public naturemajo As String
        Public montantpaye As Double
        Public codjustif As Short
        Public denombrement As Integer 'nbre de cotations de l'acte
        Public rmo As String
        ''' <summary>
        ''' Fixed one-character field marshalled by value. Like every array field in these
        ''' structures, it is Nothing until it is allocated.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> Public ep() As Char 'EPI
        ''' <summary>
        ''' Fixed ten-character field marshalled inline as a by-value array. It must be allocated
        ''' with ten elements before the structure is passed on.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10), VBFixedString(10)> Public datep() As Char
        Public diviseur As Single
        '< CCAM
        Public actedetail As String
        Public detaildent As String
        '/ CCAM >
    End Structure

    Public Structure patientcartexml
        Public nom As String
        Public prenom As String
        Public rg As String
        Public datnais As String
        Public datnaisc As String
        Public sEXE As String
        Public ssassure As String 'cps.numss
        Public ssbenef As String
        Public rangsv As Short 'vbcartecps.situec
        Public libellevitale As String
        Public situationssvitale As String 'vbcartecps.typesitssvitale
    End Structure

    Public Structure patientcreationxml
        Public assurenom As String
        Public assureprenom As String
        Public assureadresse As String
        Public assurecp As String
        Public assureville As String
        Public assuresecu As String
        Public assureclesecu As String
        Public assureregime As String
        Public assurecaisse As String
        Public assurecentre As String
        Public assuregestion As String
        Public assuremutuelle As String
        Public assureadherent As String
        Public assurefindroits As String
        Public beneficiairenom As String
        Public beneficiaireprenom As String
        Public beneficiaireadresse As String
        Public beneficiairecp As String
        Public beneficiaireville As String
        Public beneficiairedatenaissance As String
        Public beneficiairequalite As String
        Public beneficiairetypeimmat As String
        Public beneficiaireranggem As String
        Public beneficiairelibellevitale As String
    End Structure

    'Structure du parametre d'appel de la DLL (fse seulement)
    Public Structure lignexml
        Public datesaisie As String 'datsy,1,9)
        Public prestasaisie As String
        Public appasaisi As Integer
        Public ald As String
        Public ferie As Boolean
        Public nuit As Boolean
        Public codeentente As String
        Public dateentente As String
        '< VerifCAM
        '< CCAM
        Public prestfac() As Short
        Public detail() As String
        Public prix() As Double
        Public qd() As String
        Public cp() As String
        Public qte() As Double
        Public pu() As Double
        Public tauxr() As Double
        Public just() As String
        Public rmo() As Boolean
        Public ep() As String
        Public datep() As String
        Public acte() As String
        Public eccam() As String
        Public actccam() As String
        Public ptccam() As String
        Public assccam() As String
        Public reccam() As String
        Public scccam() As String
        '/ CCAM >
        '/ VerifCAM >
        '< Formule
        Public modCCAM() As String
        Public formule() As String
        '/Formule >

    End Structure

    Public Structure facturexml
        ''' <summary>
        ''' Wraps the identity structure, so whole billing-sheet identity data can be passed as one
        ''' value.
        ''' </summary>
        Public ident As identfsexml
    End Structure


    ''' <summary>
    ''' Returns True only when the "C-Base" rule call returns 0. It returns False (the default) when
    ''' no card situation is selected, when a line's sub-group fails, or when the rules fail. indice
    ''' selects the entry in saisiefse, and d is the act date written on every line.
    ''' </summary>
    Public Function BC99_XML(ByRef indice As Object, ByRef codeconvention As String, ByRef d As Date) As Boolean
        Dim b, c As Integer
        ' A 10000-character buffer that receives each result structure. The same size is passed to
        ' FISISV_RecupStruct, so the two must stay equal.
        Dim A As New VB6.FixedLengthString(10000)
        Dim nlig As Integer
        Nlig = 0
        'declaration de la structure des codes de sortie
        Dim FISISV_STS_OUTPUT As Short
        Dim FISISV_MSG_OUTPUT As String
        ' situec is later used as an index into situcps, so a zero or negative value stops
        ' processing before anything is sent.
        If vbcartecps.situec <= 0 Then Exit Function

        '25/07/2018
        Dim ip As Integer
        Dim t As String
        'debut d'enrichissement
        c = FISISV_SRT_CommencerZoneEntree()
        ip = c
        FISISV_STS_OUTPUT = 0
        FISISV_MSG_OUTPUT = ""
        Fisisv32.TrapSSVError(ip, FISISV_STS_OUTPUT, FISISV_MSG_OUTPUT)

        'initialisation du groupe principal
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        ' The main group carries the convention code and the executant's fund, in that order.
        mdetailCCAM.gsvmotcle.TypeDeGroupe = GSV_GRP_PRINCIPAL

        'constitution du groupe principal avec les informations
        mdetailCCAM.gsvmotcle.AjouterChamp(codeconvention)
        ' "##0" prints at least one digit with no leading zeros, for example 7 gives "7" and 123
        ' gives "123".
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))

        'completer le buffer de la zone d'entree
        t = mdetailCCAM.gsvmotcle.Buffer
        ' The buffer is copied into t, passed to the engine, then written back, so the group
        ' object keeps any change the call makes to t.
        c = FISISV_SRT_CompleterZoneEntree(t, mdetailCCAM.gsvmotcle.Taillebuffer)
        mdetailCCAM.gsvmotcle.Buffer = t
        ip = c
        FISISV_STS_OUTPUT = 0
        FISISV_MSG_OUTPUT = ""
        Fisisv32.TrapSSVError(ip, FISISV_STS_OUTPUT, FISISV_MSG_OUTPUT)

        ' Lines are read from index 1 until the first prestfac value of 0, so billed lines must be
        ' contiguous. nlig counts the lines sent and later sets how many results are read back.
        For b = 1 To 201
            If saisiefse(indice).prestfac(b) = 0 Then Exit For
            nlig = nlig + 1 '
            'r‚initialisation du groupe principal
            mdetailCCAM.gsvmotcle.SupprimerChamps()
            mdetailCCAM.gsvmotcle.TypeDeGroupe = GSV_GRP_SOUSGRP
            ' The line number b, turned into text (3 gives "3"), identifies the sub-group. The
            ' link group that follows reuses the same number.
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(b))
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
            ' The "0" format writes at least one digit for the execution place.
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indice).lieuexec, "0"))
            'Libre
            mdetailCCAM.gsvmotcle.AjouterChamp("")
            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(b).presta_Renamed)
            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(b).activiteCCAM)
            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(b).phasetraitementCCAM)
            ' All four modifier slots are always sent, even when trimming leaves them blank, so
            ' the field count stays fixed.
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).modCCAM.modAMO(1)))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).modCCAM.modAMO(2)))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).modCCAM.modAMO(3)))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).modCCAM.modAMO(4)))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).associationCCAM))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).remboursementexceptionnelCCAM))
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(b).supplementchargeCCAM))
            '25/07/2018
            If Trim(saisiefse(indice).executantligne.numident) = "" Then
                mdetailCCAM.gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).fields(8))
                mdetailCCAM.gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).fields(9))
            Else
                mdetailCCAM.gsvmotcle.AjouterChamp(Trim(saisiefse(indice).executantligne.numident))
                mdetailCCAM.gsvmotcle.AjouterChamp(Trim(saisiefse(indice).executantligne.cleident))
            End If

            'completer le buffer de la zone d'entree
            t = mdetailCCAM.gsvmotcle.Buffer
            c = FISISV_SRT_CompleterZoneEntree(t, mdetailCCAM.gsvmotcle.Taillebuffer)
            mdetailCCAM.gsvmotcle.Buffer = t
            ip = c
            FISISV_STS_OUTPUT = 0
            FISISV_MSG_OUTPUT = ""
            Fisisv32.TrapSSVError(ip, FISISV_STS_OUTPUT, FISISV_MSG_OUTPUT)
            ' Only a failure on this sub-group ends the function. It then returns False and the
            ' rules are never applied.
            If c <> 0 Then Exit Function
            'r‚initialisation du groupe principal
            mdetailCCAM.gsvmotcle.SupprimerChamps()
            ' The link group ties line b to its unit price in hundredths: the price is formatted
            ' to two decimals, read back as a Double and multiplied by 100, for example 23.5 gives
            ' "23.50" and then "2350".
            mdetailCCAM.gsvmotcle.TypeDeGroupe = GSV_GRP_LIENPRESTA
            'constitution du groupe principal avec les informations
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(b))
            'constitution du champ pour appliquer les regles de gestion a la base de cotation AMO
            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(CStr(CDbl(VB6.Format(facfse.prest(b).prixunitaire, "###0.00")) * 100)))
            'completer le buffer de la zone d'entree
            t = mdetailCCAM.gsvmotcle.Buffer
            c = FISISV_SRT_CompleterZoneEntree(t, mdetailCCAM.gsvmotcle.Taillebuffer)
            mdetailCCAM.gsvmotcle.Buffer = t
            ip = c
            FISISV_STS_OUTPUT = 0
            FISISV_MSG_OUTPUT = ""
            Fisisv32.TrapSSVError(ip, FISISV_STS_OUTPUT, FISISV_MSG_OUTPUT)
        Next

        'execution du traitement - Constitution des regles de gestion
        'en quiconque AMO - assure social - (cad non exonere)
        t = "C-Base"
        ' The "C-Base" rule set runs on all groups added above. Its return code decides whether
        ' any results are read.
        c = FISISV_SRT_AppliquerRegle(t)
        ip = c
        FISISV_STS_OUTPUT = 0
        FISISV_MSG_OUTPUT = ""
        Fisisv32.TrapSSVError(ip, FISISV_STS_OUTPUT, FISISV_MSG_OUTPUT)

        If c = 0 Then
            For b = 1 To nlig
                ' Result structure b-1 is read into line b, so results are taken as zero-based and
                ' in the same order as the lines sent. Each call overwrites A, and its return code
                ' is not checked.
                c = FISISV_RecupStruct(b - 1, A.Value, 10000)
                mdetailCCAM.gsvmotcle.Buffer = A.Value
                ' The group type of each returned buffer picks the handling. Any other type leaves
                ' the line unchanged.
                Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe
                    Case 3421 'financier
                        ' When the line's data is not forced, base and AMO theoretical base are
                        ' read from fields 1 and 3 and divided by 100, so "2346" becomes 23.46.
                        ' Val gives 0 for non-numeric text. When forced, the existing base is kept
                        ' and copied into the AMO base. In both cases the base excluding the flat
                        ' rate is then taken from field 2.
                        If Not facfse.prest(b).donneeforcee(2) Then
                            'traitement du group 2 -
                            'UPGRADE_WARNING: Val a ‚t‚ mis … niveau d'Utiliser Double.TryParse pour obtenir des comportements ‚quivalents. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="042E129B-0C94-4938-BF7A-67516259BD73"'
                            facfse.prest(b).baseremb = Val(mdetailCCAM.gsvmotcle.ChampParIndice(1)) / 100
                            facfse.prest(b).baserembthAMO = Val(mdetailCCAM.gsvmotcle.ChampParIndice(3)) / 100
                        Else
                            facfse.prest(b).baserembthAMO = facfse.prest(b).baseremb
                        End If
                        'UPGRADE_WARNING: Val a ‚t‚ mis … niveau d'Utiliser Double.TryParse pour obtenir des comportements ‚quivalents. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="042E129B-0C94-4938-BF7A-67516259BD73"'
                        facfse.prest(b).baserembhorsforfait = Val(mdetailCCAM.gsvmotcle.ChampParIndice(2)) / 100
                    ' This group type only prints a debug message and writes nothing to the line.
                    Case 3531 'Cotation
                        Debug.Print("ATTENTION : BC99_XML non effectué :")

                End Select

            Next b
            ' True is returned even if no line received a financial group.
            BC99_XML = True
        Else
            BC99_XML = False
        End If



    End Function


End Module
