' Reads an XML file one character at a time from file number 1 and copies element texts into
' module-level records: patientxml and patientnvxml, facxml.ident, and the per-line array
' saisiexml with its parallel counter arrays. A small state machine drives the parse. bec is set
' while a tag is being read, balisefin is set when that tag is a closing one, and dansbalise holds
' the uppercased names of all open elements joined together, so each leaf is known by its full
' path. Text between tags collects in strxml. It is handled when the next "<" arrives, so a leaf's
' value is stored when its closing tag begins. The caller must open the file and place deplaxml
' beforehand; razfsexml runs before reading starts.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module trfsexml
	''' <summary>
	''' Callers must open fichierxml as file number 1 in a mode that FileGet can read by position,
	''' and set deplaxml to the first position to read. deplaxml, dansbalise and bec are not reset
	''' in these lines. Paths only match the cases below if dansbalise holds no leftover prefix on
	''' entry.
	''' </summary>
	Sub trtcontenuxml()
        ' Scratch buffer for dansbalise after the closing tag's name is cut from its end.
        Dim b As String

        ' Text buffer, last tag name and closing flag start empty, so the first characters read
        ' are treated as text outside any tag.
        strxml = ""
        nombalise = ""
        balisefin = False
        ' The beneficiary fields are cleared so that a BENEF tag absent from this file leaves an
        ' empty value rather than one from an earlier run. patientnvxml and facxml are not cleared
        ' in these lines, so a missing tag leaves whatever value they held after razfsexml.
        patientxml.nom = ""
        patientxml.prenom = ""
        patientxml.rg = ""
        patientxml.datnais = ""
        patientxml.datnaisc = ""
        patientxml.sEXE = ""
        patientxml.ssassure = ""
        patientxml.ssbenef = ""
        ' rangsv is numeric and starts at zero; BENEFRANGSV below fills it through Val.
        patientxml.rangsv = 0
        ' Called after the local resets and before the loop, so nothing it sets can be overwritten
        ' by a tag until reading begins.
        razfsexml()

        '======Boucle de lecture de caractères dans la fseXML à l'avancement du pointeur deplaxml
        '=================================================================================================================
        Do While deplaxml < FileLen(fichierxml)
            '----------Retourne le prochain caractère dans carxml...
            Dim ippp As Integer = 1
            ' FileGet reads into carxml at position deplaxml of file number 1, the same number the
            ' caller must have opened. Each pass reads one value, and everything below works on
            ' that single character.
            FileGet(ippp, carxml.Value, deplaxml)

            ' The position advances before the character is handled. The loop ends once deplaxml
            ' reaches the length FileLen reports, which is read again on every pass.
            deplaxml = deplaxml + 1
            '------------------------------------------------------------------------------------------------------------------------
            '----------Début de la constitution de chaque ligne retournée à partir du fichier ----------
            '------------------------------------------------------------------------------------------------------------------------
            '---------Teste si jusqu'à la présence d'un caractère d'entrée de balise "<"...
            Select Case carxml.Value
                ' A "<" ends the text of the element just read. The text in strxml is dispatched
                ' on the current path before the tag itself is read. For example,
                ' "<Actes><LigneActe><Prix>12.5</Prix>" gives the path ACTESLIGNEACTEPRIX and the
                ' text 12.5 when the "<" of "</Prix>" arrives. For the "<" of a child's opening
                ' tag, the path is the parent's, which matches no case, so whitespace between tags
                ' is dropped.
                Case "<"
                    ' Records that a tag has started, so a "/" that comes next is read as the
                    ' closing mark and not as text.
                    bec = True
                    ' Accumulation dans la chaine strxml
                    '-------------------------------------------------------------------------------
                    Select Case UCase(dansbalise)
                        '-------------------------------------------------------------
                        '------------ Début de la zone Patient--------------------
                        '-------------------------------------------------------------
                        Case "PATIENTASSURENOM"
                            ' Patient fields are copied from strxml untrimmed, unlike most IDFSE
                            ' fields. Spaces or line breaks around the element text stay in the
                            ' stored value.
                            patientnvxml.assurenom = strxml
                        Case "PATIENTASSUREPRENOM"
                            patientnvxml.assureprenom = strxml
                        Case "PATIENTASSUREADRESSE"
                            patientnvxml.assureadresse = strxml
                        Case "PATIENTASSURECP"
                            patientnvxml.assurecp = strxml
                        Case "PATIENTASSUREVILLE"
                            patientnvxml.assureville = strxml
                        Case "PATIENTASSURESECU"
                            patientnvxml.assuresecu = strxml
                        Case "PATIENTASSURECLESECU"
                            patientnvxml.assureclesecu = strxml
                        Case "PATIENTASSUREREGIME"
                            patientnvxml.assureregime = strxml
                        Case "PATIENTASSURECAISSE"
                            patientnvxml.assurecaisse = strxml
                        Case "PATIENTASSURECENTRE"
                            patientnvxml.assurecentre = strxml
                        Case "PATIENTASSUREGESTION"
                            patientnvxml.assuregestion = strxml
                        Case "PATIENTASSUREMUTUELLE"
                            patientnvxml.assuremutuelle = strxml
                        Case "PATIENTASSUREADHERENT"
                            patientnvxml.assureadherent = strxml
                        Case "PATIENTASSUREFINDROITS"
                            patientnvxml.assurefindroits = strxml

                        ' Beneficiary values on the PATIENT path are also stored raw, with no
                        ' trimming or format check, even for the birth date.
                        Case "PATIENTBENEFICIAIRENOM"
                            patientnvxml.beneficiairenom = strxml
                        Case "PATIENTBENEFICIAIREPRENOM"
                            patientnvxml.beneficiaireprenom = strxml
                        Case "PATIENTBENEFICIAIREADRESSE"
                            patientnvxml.beneficiaireadresse = strxml
                        Case "PATIENTBENEFICIAIRECP"
                            patientnvxml.beneficiairecp = strxml
                        Case "PATIENTBENEFICIAIREVILLE"
                            patientnvxml.beneficiaireville = strxml
                        Case "PATIENTBENEFICIAIREDATENAISSANCE"
                            patientnvxml.beneficiairedatenaissance = strxml
                        Case "PATIENTBENEFICIAIREQUALITE"
                            patientnvxml.beneficiairequalite = strxml
                        Case "PATIENTBENEFICIAIRETYPEIMMAT"
                            patientnvxml.beneficiairetypeimmat = strxml
                        Case "PATIENTBENEFICIAIRERANGGEM"
                            patientnvxml.beneficiaireranggem = strxml
                        Case "PATIENTBENEFICIAIRELIBELLEVITALE"
                            patientnvxml.beneficiairelibellevitale = strxml

                        ' The BENEF group fills patientxml, whose fields were cleared at entry.
                        ' Any BENEF tag missing from the file therefore leaves an empty string, or
                        ' zero for rangsv.
                        Case "BENEFNOM"
                            patientxml.nom = strxml
                        Case "BENEFPRENOM"
                            patientxml.prenom = strxml
                        Case "BENEFRG"
                            patientxml.rg = strxml
                        Case "BENEFDATNAIS"
                            patientxml.datnais = strxml
                        Case "BENEFDATNAISC"
                            patientxml.datnaisc = strxml
                        Case "BENEFSEXE"
                            patientxml.sEXE = strxml
                        Case "BENEFSSASSURE"
                            patientxml.ssassure = strxml
                        Case "BENEFSSBENEF"
                            patientxml.ssbenef = strxml
                        Case "BENEFRANGSV"
                            ' Val keeps only the leading numeric part of the text, so "2" gives 2,
                            ' "2a" gives 2 and empty text gives 0, with no error raised.
                            patientxml.rangsv = Val(strxml)
                        Case "IDFSEDATEFSE"
                            ' If the text is not a valid date, the current date and time are used,
                            ' so DateFSE is set whenever the tag is present.
                            If IsDate(strxml) = True Then
                                facxml.ident.DateFSE = CDate(strxml)
                            Else
                                facxml.ident.DateFSE = Now
                            End If

                            '-----------------------------------------------------------------------------
                            '   Identification de la PJ
                            '-----------------------------------------------------------------------------
                        Case "IDFSEDATEPJ"
                            ' Exit Select leaves only this Select block, so an invalid date is
                            ' ignored and reading goes on with the next character.
                            If Not IsDate(strxml) Then Exit Select
                            ' A valid date is stored as text rebuilt in day/month/year order,
                            ' whatever form it had in the file.
                            facxml.ident.datepj = VB6.Format(CDate(strxml), "dd/mm/yyyy")
                        Case "IDFSEORIGPJ"
                            ' The text must be numeric and at most three characters long once
                            ' trimmed. "12" is accepted, while "1234" or "A1" leave origpj
                            ' unchanged.
                            If Not (IsNumeric(strxml) And Len(Trim(strxml)) < 4) Then Exit Select
                            facxml.ident.origpj = Trim(strxml)
                        Case "IDFSENATUREPJ"
                            If Not IsNumeric(strxml) Then Exit Select
                            ' The nature must lie from 1 to MAX_NATURE_PJ. Zero, negative values
                            ' and anything above the limit are ignored.
                            If Not (Val(strxml) <= MAX_NATURE_PJ And Val(strxml) > 0) Then Exit Select
                            facxml.ident.natpj = Val(strxml)
                        Case "IDFSESITUATIONSSVITALE"
                            ' The length check runs on the untrimmed text and the value is stored
                            ' trimmed. "  123" passes as five characters and is stored as "123",
                            ' while "12345 " fails.
                            If Len(strxml) <> 5 Then Exit Select
                            patientxml.situationssvitale = Trim(strxml)
                        Case "IDFSELIBELLEVITALEVITALE"
                            ' No check is made here; any text, empty included, replaces the value.
                            patientxml.libellevitale = Trim(strxml)

                        Case "IDFSEFORCERMODE"
                            ' Only the exact texts "0", "1" and "2" set forcermodeXML. Any other
                            ' value leaves it as it was.
                            If Trim(strxml) = "0" Then forcermodeXML = 0
                            If Trim(strxml) = "1" Then forcermodeXML = 1
                            If Trim(strxml) = "2" Then forcermodeXML = 2

                        Case "IDFSELIEUEXEC"
                            ' Only "0" and "1" are taken; any other text leaves lieuexec
                            ' unchanged.
                            If Trim(strxml) = "0" Then facxml.ident.lieuexec = 0
                            If Trim(strxml) = "1" Then facxml.ident.lieuexec = 1

                        Case "IDFSETPAMO"
                            ' O/N flags compare the trimmed text case-sensitively, because only
                            ' tag names are uppercased. "o", "n" or other letters leave the field
                            ' unchanged. This group keeps the letter as text, while the groups
                            ' below turn it into a Boolean.
                            If Trim(strxml) = "O" Then facxml.ident.tpamo = "O"
                            If Trim(strxml) = "N" Then facxml.ident.tpamo = "N"

                        Case "IDFSEALDFSE"
                            If Trim(strxml) = "O" Then facxml.ident.aldfse = "O"
                            If Trim(strxml) = "N" Then facxml.ident.aldfse = "N"

                        Case "IDFSETPCOMP"
                            If Trim(strxml) = "O" Then facxml.ident.tpcomp = "O"
                            If Trim(strxml) = "N" Then facxml.ident.tpcomp = "N"

                        Case "IDFSECONTRATCOMP"
                            facxml.ident.contratcomp = Trim(strxml)

                        Case "IDFSEATTCMU"
                            ' Same O/N rule, but the result is stored as True or False, so a field
                            ' is only set when the text is exactly O or N.
                            If Trim(strxml) = "O" Then facxml.ident.attcmu = True
                            If Trim(strxml) = "N" Then facxml.ident.attcmu = False

                        Case "IDFSETOPM"
                            If Trim(strxml) = "O" Then facxml.ident.TopM = True
                            If Trim(strxml) = "N" Then facxml.ident.TopM = False

                        Case "IDFSEACCFSE"
                            If Trim(strxml) = "O" Then facxml.ident.accfse = "O"
                            If Trim(strxml) = "N" Then facxml.ident.accfse = "N"

                        Case "IDFSEACCTFSE"
                            If Trim(strxml) = "O" Then facxml.ident.acctfse = "O"
                            If Trim(strxml) = "N" Then facxml.ident.acctfse = "N"

                        Case "IDFSEMATFSE"
                            If Trim(strxml) = "O" Then facxml.ident.matfse = "O"
                            If Trim(strxml) = "N" Then facxml.ident.matfse = "N"

                        Case "IDFSEDATEACC"
                            ' DATEACC, DATEACCT and DATEMAT all write dateaccmat. When more than
                            ' one is present, the one that comes last in the file wins.
                            facxml.ident.dateaccmat = Trim(strxml)

                        Case "IDFSEDATEACCT"
                            facxml.ident.dateaccmat = Trim(strxml)

                        Case "IDFSEDATEMAT"
                            facxml.ident.dateaccmat = Trim(strxml)

                        Case "IDFSEACTSERIE"
                            If Trim(strxml) = "O" Then facxml.ident.actserie = True
                            If Trim(strxml) = "N" Then facxml.ident.actserie = False

                        Case "IDFSEIDPRESCRIPTEUR"
                            ' The fields from here are trimmed copies with no format check. Their
                            ' empty tags store an empty string.
                            facxml.ident.idprescripteur = Trim(strxml)

                        Case "IDFSENOMPRESCRIPTEUR"
                            facxml.ident.nomprescrip = Trim(strxml)

                        Case "IDFSEDATEPRESCRIPTION"
                            facxml.ident.datpres = Trim(strxml)

                        Case "IDFSEDATEENTENTE"
                            facxml.ident.dateentente = Trim(strxml)

                        Case "IDFSECODEENTENTE"
                            facxml.ident.codeentente = Trim(strxml)

                        Case "IDFSETOPCOMP"
                            facxml.ident.topcomp = Trim(strxml)

                        Case "IDFSEADHCOMP"
                            facxml.ident.adhcomp = Trim(strxml)

                        Case "IDFSEROUTAGECOMP"
                            facxml.ident.routagecomp = Trim(strxml)

                        Case "IDFSEDOMAINECOMP"
                            facxml.ident.domainecomp = Trim(strxml)

                        Case "IDFSETRAITEMENTCOMP"
                            facxml.ident.traitementcomp = Trim(strxml)

                        Case "IDFSEASSURECOMP"
                            facxml.ident.assurecomp = Trim(strxml)

                        Case "IDFSECODESTS"
                            facxml.ident.codests = Trim(strxml)

                        Case "IDFSEDEBVALIDCOMP"
                            facxml.ident.debvalidcomp = Trim(strxml)

                        Case "IDFSEFINVALIDCOMP"
                            facxml.ident.finvalidcomp = Trim(strxml)

                        Case "IDFSEATTESTATIONCOMP"
                            If Trim(strxml) = "O" Then facxml.ident.attestationcomp = True
                            If Trim(strxml) = "N" Then facxml.ident.attestationcomp = False

                        Case "IDFSEPCCOMP"
                            If Trim(strxml) = "O" Then facxml.ident.pccomp = True
                            If Trim(strxml) = "N" Then facxml.ident.pccomp = False

                        Case "IDFSENOPCCOMP"
                            facxml.ident.nopccomp = Trim(strxml)

                        Case "IDFSEENTDEFCOMP"
                            If Trim(strxml) = "O" Then facxml.ident.entdefcomp = True
                            If Trim(strxml) = "N" Then facxml.ident.entdefcomp = False

                        Case "IDFSENOACCT"
                            facxml.ident.noacct = Trim(strxml)

                        Case "IDFSECLEACCT"
                            facxml.ident.cleacct = Trim(strxml)

                        Case "IDFSEREGACCT"
                            facxml.ident.regacct = Trim(strxml)

                        Case "IDFSECAIACCT"
                            facxml.ident.caiacct = Trim(strxml)

                        Case "IDFSECENTACCT"
                            facxml.ident.centacct = Trim(strxml)

                        Case "IDFSEPRESCSAL"
                            If Trim(strxml) = "O" Then facxml.ident.prescsal = True
                            If Trim(strxml) = "N" Then facxml.ident.prescsal = False

                        Case "IDFSEPRESCSPECIA"
                            facxml.ident.prescspecia = Trim(strxml)

                        Case "IDFSEDESYNCHRO"
                            If Trim(strxml) = "O" Then facxml.ident.desynchro = True
                            If Trim(strxml) = "N" Then facxml.ident.desynchro = False

                        Case "IDFSEDRE"
                            If Trim(strxml) = "O" Then facxml.ident.DRE = True
                            If Trim(strxml) = "N" Then facxml.ident.DRE = False

                        Case "IDFSEDRESSFSE"
                            If Trim(strxml) = "O" Then facxml.ident.dressfse = True
                            If Trim(strxml) = "N" Then facxml.ident.dressfse = False

                            'Ident Fse dispositif d'identité
                        Case "IDFSEACTIONPREV"
                            If Trim(strxml) = "O" Then facxml.ident.actionprev = True
                            If Trim(strxml) = "N" Then facxml.ident.actionprev = False

                        Case "IDFSEACTENN"
                            If Trim(strxml) = "O" Then facxml.ident.actenn = True
                            If Trim(strxml) = "N" Then facxml.ident.actenn = False

                        Case "IDFSEEXOHORSFACT"
                            If Trim(strxml) = "O" Then facxml.ident.exohorsfact = True
                            If Trim(strxml) = "N" Then facxml.ident.exohorsfact = False

                        Case "IDFSESTSFORMULE"
                            facxml.ident.stsformule = Trim(strxml)
                            ' The formula is written both to facxml and to Strfse.facfse.ident.
                            ' Each tag occurrence keeps the two in step.
                            Strfse.facfse.ident.stsFormuleXML = Trim(strxml)

                        Case "IDFSEPARCOURSJEMT"
                            If Trim(strxml) = "O" Then facxml.ident.JEMT = True
                            If Trim(strxml) = "N" Then facxml.ident.JEMT = False

                        Case "IDFSEPARCOURSAUTMT"
                            If Trim(strxml) = "O" Then facxml.ident.AUTMT = True
                            If Trim(strxml) = "N" Then facxml.ident.AUTMT = False

                        Case "IDFSEPARCOURSPASMT"
                            If Trim(strxml) = "O" Then facxml.ident.PASMT = True
                            If Trim(strxml) = "N" Then facxml.ident.PASMT = False

                        Case "IDFSEPARCOURSIPS"
                            ' IPS and the two name fields below are stored trimmed, with no check.
                            facxml.ident.IPS = Trim(strxml)

                        Case "IDFSEPARCOURSNOM"
                            facxml.ident.nomoriente = Trim(strxml)

                        Case "IDFSEPARCOURSPRENOM"
                            facxml.ident.prenomoriente = Trim(strxml)

                            '-----------------------------------------------------------------------------
                            '   Identification des lignes d'actes
                            '-----------------------------------------------------------------------------
                        Case "ACTESLIGNEACTEDATEACTES"
                            ' Each DATEACTES starts a new line of acts, so it must come before the
                            ' other fields of that line. Every ACTESLIGNEACTE case below writes
                            ' into saisiexml(nblignesxml) and adds to that line's counters.
                            nblignesxml = nblignesxml + 1
                            ' The first line uses a plain ReDim to create the arrays; later lines
                            ' use ReDim Preserve, so earlier lines survive growth. Three DATEACTES
                            ' tags give upper bound 3 in every array, and slot 0 is never filled.
                            If nblignesxml = 1 Then
                                ReDim saisiexml(nblignesxml)
                                ReDim inddetailxml(nblignesxml)
                                ReDim indprixxml(nblignesxml)
                                ReDim indactexml(nblignesxml)
                                ReDim indcpxml(nblignesxml)
                                ReDim indqdxml(nblignesxml)
                                ReDim indqtexml(nblignesxml)
                                ReDim indpuxml(nblignesxml)
                                ReDim indtauxrxml(nblignesxml)
                                ReDim indjustxml(nblignesxml)
                                ReDim indrmoxml(nblignesxml)
                                ReDim indepxml(nblignesxml)
                                ReDim inddatepxml(nblignesxml)
                                ReDim indformulexml(nblignesxml)
                                ReDim indeccamxml(nblignesxml)
                                ReDim indactccamxml(nblignesxml)
                                ReDim indptccamxml(nblignesxml)
                                ReDim indassccamxml(nblignesxml)
                                ReDim indreccamxml(nblignesxml)
                                ReDim indscccamxml(nblignesxml)
                                ReDim indmodccamxml(nblignesxml)
                            Else
                                ReDim Preserve saisiexml(nblignesxml)
                                ReDim Preserve inddetailxml(nblignesxml)
                                ReDim Preserve indprixxml(nblignesxml)
                                ReDim Preserve indactexml(nblignesxml)
                                ReDim Preserve indcpxml(nblignesxml)
                                ReDim Preserve indqdxml(nblignesxml)
                                ReDim Preserve indqtexml(nblignesxml)
                                ReDim Preserve indpuxml(nblignesxml)
                                ReDim Preserve indtauxrxml(nblignesxml)
                                ReDim Preserve indjustxml(nblignesxml)
                                ReDim Preserve indrmoxml(nblignesxml)
                                ReDim Preserve indepxml(nblignesxml)
                                ReDim Preserve inddatepxml(nblignesxml)
                                ReDim Preserve indformulexml(nblignesxml)
                                ReDim Preserve indeccamxml(nblignesxml)
                                ReDim Preserve indactccamxml(nblignesxml)
                                ReDim Preserve indptccamxml(nblignesxml)
                                ReDim Preserve indassccamxml(nblignesxml)
                                ReDim Preserve indreccamxml(nblignesxml)
                                ReDim Preserve indscccamxml(nblignesxml)
                                ReDim Preserve indmodccamxml(nblignesxml)
                            End If
                            ' The new line's slot already exists after the resize above, so the
                            ' date can be stored straight away.
                            saisiexml(nblignesxml).datesaisie = Trim(strxml)

                        Case "ACTESLIGNEACTESAISIEACTES"
                            ' SAISIEACTES and ACTES both write prestasaisie. Whichever comes later
                            ' in the file wins.
                            saisiexml(nblignesxml).prestasaisie = Trim(strxml)

                        Case "ACTESLIGNEACTEACTES"
                            saisiexml(nblignesxml).prestasaisie = Trim(strxml)

                        Case "ACTESLIGNEACTEAPPAREIL"
                            ' Unlike the fields guarded by IsNumeric, this one converts straight
                            ' away. CInt raises a conversion error on non-numeric text.
                            saisiexml(nblignesxml).appasaisi = CInt(Trim(strxml))

                        Case "ACTESLIGNEACTEALD"
                            saisiexml(nblignesxml).ald = Trim(strxml)

                        Case "ACTESLIGNEACTECODEENTENTE"
                            saisiexml(nblignesxml).codeentente = Trim(strxml)

                        Case "ACTESLIGNEACTEDATEENTENTE"
                            saisiexml(nblignesxml).dateentente = Trim(strxml)

                        Case "ACTESLIGNEACTEDETAIL"
                            ' Each detail appends: the line's counter grows by one and the array
                            ' is resized to match, so slot 0 stays unused and values keep file
                            ' order. This counter is shared with LDETAIL DETAIL below.
                            inddetailxml(nblignesxml) = inddetailxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).detail(inddetailxml(nblignesxml))
                            saisiexml(nblignesxml).detail(inddetailxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTEPRIX"
                            ' Non-numeric text is dropped without changing the counter. The next
                            ' valid price then takes the slot this one would have used.
                            If Not IsNumeric(strxml) Then Exit Select
                            indprixxml(nblignesxml) = indprixxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).prix(indprixxml(nblignesxml))
                            saisiexml(nblignesxml).prix(indprixxml(nblignesxml)) = CDbl(strxml)

                        Case "ACTESLIGNEACTEFERIE"
                            ' Night and holiday flags follow the O/N rule; other text leaves them
                            ' unchanged.
                            If Trim(strxml) = "O" Then saisiexml(nblignesxml).ferie = True
                            If Trim(strxml) = "N" Then saisiexml(nblignesxml).ferie = False

                        Case "ACTESLIGNEACTENUIT"
                            If Trim(strxml) = "O" Then saisiexml(nblignesxml).nuit = True
                            If Trim(strxml) = "N" Then saisiexml(nblignesxml).nuit = False

                        ' -- Debut du detail de l'acte --
                        Case "ACTESLIGNEACTELDETAILACTE", "ACTESLIGNEACTELDETAILACTES"
                            ' Before the new act is counted, each per-act array that lags behind
                            ' the act count gets one empty slot. This keeps slot k of prix,
                            ' detail, qd, cp, qte, pu, just, ep, datep, formule, tauxr and rmo aligned with
                            ' act k, even when the previous act omitted that field. Example: act 1
                            ' gave PRIX but no QD, so indactexml is 1, indprixxml is 1 and
                            ' indqdxml is 0. When act 2 starts, qd is padded to 1, the act count
                            ' becomes 2, and the next QD lands in slot 2.
                            If indactexml(nblignesxml) > indprixxml(nblignesxml) Then
                                indprixxml(nblignesxml) = indprixxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).prix(indprixxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > inddetailxml(nblignesxml) Then
                                inddetailxml(nblignesxml) = inddetailxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).detail(inddetailxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indqdxml(nblignesxml) Then
                                indqdxml(nblignesxml) = indqdxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).qd(indqdxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indcpxml(nblignesxml) Then
                                indcpxml(nblignesxml) = indcpxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).cp(indcpxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indqtexml(nblignesxml) Then
                                indqtexml(nblignesxml) = indqtexml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).qte(indqtexml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indpuxml(nblignesxml) Then
                                indpuxml(nblignesxml) = indpuxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).pu(indpuxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indjustxml(nblignesxml) Then
                                indjustxml(nblignesxml) = indjustxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).just(indjustxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indepxml(nblignesxml) Then
                                indepxml(nblignesxml) = indepxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).ep(indepxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > inddatepxml(nblignesxml) Then
                                inddatepxml(nblignesxml) = inddatepxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).datep(inddatepxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indformulexml(nblignesxml) Then
                                indformulexml(nblignesxml) = indformulexml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).formule(indformulexml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indtauxrxml(nblignesxml) Then
                                indtauxrxml(nblignesxml) = indtauxrxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).tauxr(indtauxrxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indrmoxml(nblignesxml) Then
                                indrmoxml(nblignesxml) = indrmoxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).rmo(indrmoxml(nblignesxml))
                            End If

                            ' The act count rises only after the padding above. The non-CCAM
                            ' counters therefore cover the previous act, and this act's values are
                            ' appended by their own cases once the act is known.
                            indactexml(nblignesxml) = indactexml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).acte(indactexml(nblignesxml))
                            saisiexml(nblignesxml).acte(indactexml(nblignesxml)) = Trim(strxml)

                            ' The CCAM arrays are padded after the act count rises, so act k's
                            ' CCAM slot exists before its CCAM fields arrive. Those cases
                            ' overwrite that slot instead of appending, so an ACTE must come
                            ' before its CCAM fields. Padding only raises counters and never
                            ' lowers them, so slot k matches act k only while each act gives each
                            ' field at most once.
                            If indactexml(nblignesxml) > indeccamxml(nblignesxml) Then
                                indeccamxml(nblignesxml) = indeccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).eccam(indeccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indactccamxml(nblignesxml) Then
                                indactccamxml(nblignesxml) = indactccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).actccam(indactccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indptccamxml(nblignesxml) Then
                                indptccamxml(nblignesxml) = indptccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).ptccam(indptccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indassccamxml(nblignesxml) Then
                                indassccamxml(nblignesxml) = indassccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).assccam(indassccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indreccamxml(nblignesxml) Then
                                indreccamxml(nblignesxml) = indreccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).reccam(indreccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indscccamxml(nblignesxml) Then
                                indscccamxml(nblignesxml) = indscccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).scccam(indscccamxml(nblignesxml))
                            End If

                            If indactexml(nblignesxml) > indmodccamxml(nblignesxml) Then
                                indmodccamxml(nblignesxml) = indmodccamxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).modCCAM(indmodccamxml(nblignesxml))
                            End If
                        ' Shares the detail counter with ACTESLIGNEACTEDETAIL, so details from
                        ' both paths fill one array in file order.
                        Case "ACTESLIGNEACTELDETAILDETAIL"
                            inddetailxml(nblignesxml) = inddetailxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).detail(inddetailxml(nblignesxml))
                            saisiexml(nblignesxml).detail(inddetailxml(nblignesxml)) = Trim(strxml)

                        ' Appends to the same price array as ACTESLIGNEACTEPRIX. A non-numeric
                        ' price is skipped, and padding at the next act fills the gap.
                        Case "ACTESLIGNEACTELDETAILPRIX"
                            If Not IsNumeric(strxml) Then Exit Select
                            indprixxml(nblignesxml) = indprixxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).prix(indprixxml(nblignesxml))
                            saisiexml(nblignesxml).prix(indprixxml(nblignesxml)) = CDbl(strxml)

                        ' QD and CP append any text, empty included, with no check.
                        Case "ACTESLIGNEACTELDETAILQD"
                            indqdxml(nblignesxml) = indqdxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).qd(indqdxml(nblignesxml))
                            saisiexml(nblignesxml).qd(indqdxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILCP"
                            indcpxml(nblignesxml) = indcpxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).cp(indcpxml(nblignesxml))
                            saisiexml(nblignesxml).cp(indcpxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILQTE"
                            ' Quantity, unit price and rate are kept only if numeric, then stored
                            ' as Double from the trimmed text.
                            If Not IsNumeric(strxml) Then Exit Select
                            indqtexml(nblignesxml) = indqtexml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).qte(indqtexml(nblignesxml))
                            saisiexml(nblignesxml).qte(indqtexml(nblignesxml)) = CDbl(Trim(strxml))

                        Case "ACTESLIGNEACTELDETAILPU"
                            If Not IsNumeric(strxml) Then Exit Select
                            indpuxml(nblignesxml) = indpuxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).pu(indpuxml(nblignesxml))
                            saisiexml(nblignesxml).pu(indpuxml(nblignesxml)) = CDbl(Trim(strxml))

                        Case "ACTESLIGNEACTELDETAILTAUXR"
                            If Not IsNumeric(strxml) Then Exit Select
                            indtauxrxml(nblignesxml) = indtauxrxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).tauxr(indtauxrxml(nblignesxml))
                            saisiexml(nblignesxml).tauxr(indtauxrxml(nblignesxml)) = CDbl(Trim(strxml))

                        ' JUST appends any text with no check.
                        Case "ACTESLIGNEACTELDETAILJUST"
                            indjustxml(nblignesxml) = indjustxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).just(indjustxml(nblignesxml))
                            saisiexml(nblignesxml).just(indjustxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILRMO"
                            indrmoxml(nblignesxml) = indrmoxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).rmo(indrmoxml(nblignesxml))
                            ' CBool takes True or False text or a number, where non-zero gives
                            ' True. Other text, O or N included, raises a conversion error.
                            saisiexml(nblignesxml).rmo(indrmoxml(nblignesxml)) = CBool(Trim(strxml))

                        Case "ACTESLIGNEACTELDETAILEP"
                            ' The check is numeric, but the value is stored as trimmed text, not
                            ' converted.
                            If Not IsNumeric(strxml) Then Exit Select
                            indepxml(nblignesxml) = indepxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).ep(indepxml(nblignesxml))
                            saisiexml(nblignesxml).ep(indepxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILDATEP"
                            ' DATEP is appended only when IsDate accepts the text, and it is
                            ' stored as text in its original form.
                            If Not IsDate(strxml) Then Exit Select
                            inddatepxml(nblignesxml) = inddatepxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).datep(inddatepxml(nblignesxml))
                            saisiexml(nblignesxml).datep(inddatepxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILFORMULE"
                            ' FORMULE follows the same rule as EP: it must be numeric and is
                            ' stored as trimmed text.
                            If Not IsNumeric(strxml) Then Exit Select
                            indformulexml(nblignesxml) = indformulexml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).formule(indformulexml(nblignesxml))
                            saisiexml(nblignesxml).formule(indformulexml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILACTCCAM"

                            If Not IsNumeric(strxml) Then Exit Select

                            ' ACTCCAM does not append. It writes into the slot the padding made
                            ' when this act's ACTE arrived, so a second ACTCCAM in the same act
                            ' replaces the first.
                            saisiexml(nblignesxml).actccam(indactccamxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILPTCCAM"
                            If Not IsNumeric(strxml) Then Exit Select
                            ' PTCCAM and ASSCCAM follow the same overwrite rule and keep only
                            ' numeric text.
                            saisiexml(nblignesxml).ptccam(indptccamxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILASSCCAM"
                            If Not IsNumeric(strxml) Then Exit Select
                            saisiexml(nblignesxml).assccam(indassccamxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILRECCAM"
                        Case "ACTESLIGNEACTELDETAILSCCCCAM"

                        Case "ACTESLIGNEACTELDETAILMODCCAM"
                            ' MODCCAM overwrites the current act's slot with any text, since no
                            ' numeric check is made here.
                            saisiexml(nblignesxml).modCCAM(indmodccamxml(nblignesxml)) = Trim(strxml)

                    End Select
                    '-----------------------------------------------------------------------------------------------------------------------
                    ' Fin de l'accumulation - remise à zéro des chaines de travail
                    '-----------------------------------------------------------------------------------------------------------------------
                    strxml = ""
                ' At ">", strxml holds everything typed since "<", minus a leading "/" for a
                ' closing tag. That text becomes the tag name used to grow or shrink the element
                ' path.
                Case ">"
                    '----------- Dès qu'un caractère de fin de balise ">" est recontré, la chaine Nombalise fait office de tampon
                    ' et va recevoir le code de la balise
                    '----------------------------------------------------------------------------------------------------------------------
                    nombalise = UCase(strxml)
                    If balisefin = True Then
                        ' With an empty path, a closing tag changes nothing.
                        If dansbalise <> "" Then
                            'suppression du dernier tag
                            If Len(dansbalise) >= Len(nombalise) Then
                                ' The closing name's length is cut from the end of the path. With
                                ' "ACTESLIGNEACTEPRIX" (18 characters) and "PRIX" (4), the first
                                ' 14 characters are kept, giving "ACTESLIGNEACTE". Only the length
                                ' is used; the text is not compared.
                                b = Microsoft.VisualBasic.Left$(dansbalise, Len(dansbalise) - Len(nombalise))
                            Else
                                ' If the closing name is longer than the path, the path is kept
                                ' whole.
                                b = dansbalise
                            End If
                            dansbalise = b
                        End If
                    ElseIf Right(nombalise, 1) <> "/" Then
                        ' For an opening tag, the name is appended to the path; a self-closing
                        ' tag leaves it as is.
                        dansbalise = dansbalise & nombalise
                    End If
                    ' Both flags drop at the end of every tag, so a "/" in the element text that
                    ' follows is kept as text.
                    bec = False
                    balisefin = False
                    ' Clearing the buffer keeps the tag name out of the element text that follows.
                    strxml = ""
                    '-------------------Fin de la lecture d'un tag----------------------------------------
                Case "/"
                    ' A slash counts as the closing mark only right after "<". In element text,
                    ' such as a dd/mm/yyyy date, in an attribute value or at the end of a
                    ' self-closing tag, it is kept.
                    If bec = True And strxml = "" Then
                        ' Nothing is added to strxml, so the tag name read next has no slash, and
                        ' its length matches the opening name removed from the path.
                        balisefin = True
                    Else
                        strxml = strxml & carxml.Value
                    End If
                Case Else
                    ' Every other character is appended as is. Whitespace, line breaks and entity
                    ' references such as &amp; are not decoded, so they reach the stored fields
                    ' unchanged, apart from the Trim on most fields.
                    strxml = strxml & carxml.Value
            End Select
        Loop
        '-------------------- Fin de la boucle de lecture de la fseXML ------------------------------
    End Sub
End Module
