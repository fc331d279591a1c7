' Walks an XML file one byte at a time and copies the text of known elements into patientnvxml,
' patientxml, facxml.ident and the per-line arrays of saisiexml. A path string, dansbalise, gets
' each opening tag name appended and each closing tag name cut off, so it always names the element
' whose text is being collected. Text builds up in strxml and is only assigned when the next "<"
' arrives, by matching the current path against a fixed list of keys. Lines of acts are built step
' by step: a date tag opens a new line and grows a set of parallel arrays, and per-line counters
' track how many values each sub-array of that line holds. Option Compare Text makes every string
' comparison here, including Select Case and the "O"/"N" tests, case-insensitive.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module trfsexml
    '----------------------------------------------------------------------------------------------------------------
    '   Transcode le fichier xml dans la structure xml
    '----------------------------------------------------------------------------------------------------------------
    Public Sub trtcontenuxml()
        ' Holds the path with the closing tag's name removed; it is only used while a closing tag
        ' is handled.
        Dim nomtable As String
        ' strxml collects either a tag name (between "<" and ">") or element text (between ">" and
        ' "<"). Each branch below clears it once used, so it must start empty.
        strxml = ""
        nombalise = ""
        ' balisefin is set by a "/" right after "<" and consumed at the next ">". Starting False
        ' means the first tag read is treated as an opening tag.
        balisefin = False
        ' Patient fields are blanked here, so a tag absent from the file leaves an empty value
        ' rather than whatever the field held before; rangsv starts at 0.
        patientxml.nom = ""
        patientxml.prenom = ""
        patientxml.rg = ""
        patientxml.datnais = ""
        patientxml.datnaisc = ""
        patientxml.sEXE = ""
        patientxml.ssassure = ""
        patientxml.ssbenef = ""
        patientxml.rangsv = 0
        ' razfsexml runs after the patient reset and before any character is read, so whatever it
        ' sets is in place when the first tag is dispatched.
        razfsexml()
        ' Reading starts from the current deplaxml, which this method does not reset, and stops at
        ' the file length. File number 1 must already be open on fichierxml for FileGet to work.
        Do While deplaxml < FileLen(fichierxml)
            ' FileGet fills carxml.Value from file 1 at position deplaxml, and the position then
            ' moves on by one, so the file is scanned byte by byte with no XML library involved.
            FileGet(1, carxml.Value, deplaxml)
            deplaxml = deplaxml + 1
            Select Case carxml.Value
                Case "<"
                    ' bec marks that the scanner is inside a tag, from this "<" until the next
                    ' ">". The "/" branch relies on it.
                    bec = True
                    ' dansbalise holds the open element names joined with no separator. For
                    ' example, <IDFSE><DATEFSE>x</DATEFSE> gives IDFSEDATEFSE when the "<" of
                    ' </DATEFSE> is reached, with strxml = x. This branch runs at every "<", so an
                    ' element's text is assigned only when the next tag starts. Text met before a
                    ' child tag is tested under the parent's path and usually falls to Case Else.
                    Select Case UCase(dansbalise)
                        Case "PATIENTASSURENOM"
                            ' Insured-person fields are copied as read, without Trim, so spaces or
                            ' line breaks inside the element are kept.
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

                        Case "PATIENTBENEFICIAIRENOM"
                            ' Beneficiary fields follow the same rule: the raw text is stored, and
                            ' a repeated tag overwrites the earlier value.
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




                            'patient
                        Case "BENEFNOM"
                            ' Patient values are stored untrimmed, unlike most ident fields below.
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
                            ' Val reads leading digits and gives 0 for non-numeric text. So "2x"
                            ' stores 2, and an empty element stores 0.
                            patientxml.rangsv = Val(strxml)

                            'ident
                        Case "IDFSEDATEFSE"
                            ' Any value IsDate rejects, including an empty element, is replaced by
                            ' the current date and time from Now().
                            If IsDate(strxml) = True Then
                                facxml.ident.DateFSE = strxml
                            Else
                                facxml.ident.DateFSE = Now()
                            End If

                        Case "IDFSEDATEPJ"
                            ' Only a valid date is kept. It is reformatted with VB6 format codes,
                            ' where mm after dd means month. Otherwise datepj keeps its earlier
                            ' value.
                            If IsDate(strxml) Then facxml.ident.datepj = VB6.Format(CDate(strxml), "dd/mm/yyyy")

                        Case "IDFSEORIGPJ"
                            ' Accepts only numeric text of at most three characters once trimmed.
                            ' For example, "12" is kept and "1234" is ignored.
                            If IsNumeric(strxml) And Len(Trim(strxml)) < 4 Then facxml.ident.origpj = Trim(strxml)

                        Case "IDFSENATUREPJ"
                            If IsNumeric(strxml) Then
                                ' natpj must lie between 1 and the item count of
                                ' Formsoin.Combonpj. With 5 items, "3" is stored and "0" or "6" is
                                ' ignored. The combo box must be filled before this runs.
                                If Val(strxml) <= Formsoin.Combonpj.Items.Count And Val(strxml) > 0 Then facxml.ident.natpj = Val(strxml)
                            End If

                        Case "IDFSESITUATIONSSVITALE"
                            ' Len is checked on the untrimmed text, so exactly five characters are
                            ' needed, spaces included, and the trimmed value is what gets stored.
                            ' For example, " 1234" passes and stores "1234".
                            If Len(strxml) = 5 Then patientxml.situationssvitale = Trim(strxml)

                        Case "IDFSELIBELLEVITALEVITALE"
                            patientxml.libellevitale = Trim(strxml)

                        Case "IDFSEFORCERMODE"
                            ' Only 0, 1 or 2 change forcermode; any other text leaves the previous
                            ' value.
                            If Trim(strxml) = "0" Then facxml.ident.forcermode = 0
                            If Trim(strxml) = "1" Then facxml.ident.forcermode = 1
                            If Trim(strxml) = "2" Then facxml.ident.forcermode = 2
                        Case "IDFSELIEUEXEC"
                            ' Only 0 or 1 change lieuexec; anything else is ignored.
                            If Trim(strxml) = "0" Then facxml.ident.lieuexec = 0
                            If Trim(strxml) = "1" Then facxml.ident.lieuexec = 1
                        Case "IDFSETPAMO"
                            ' The O/N flags here and below change only on "O" or "N" (lowercase
                            ' too, through Option Compare Text). Any other text, empty included,
                            ' leaves the field as it was.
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
                            ' Same O/N rule, but the field is stored as a Boolean rather than the
                            ' letter.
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
                            ' IDFSEDATEACC, IDFSEDATEACCT and IDFSEDATEMAT all write dateaccmat,
                            ' so whichever appears last in the file wins.
                            facxml.ident.dateaccmat = Trim(strxml)
                        Case "IDFSEDATEACCT"
                            facxml.ident.dateaccmat = Trim(strxml)
                        Case "IDFSEDATEMAT"
                            facxml.ident.dateaccmat = Trim(strxml)
                        Case "IDFSEACTSERIE"
                            If Trim(strxml) = "O" Then facxml.ident.actserie = True
                            If Trim(strxml) = "N" Then facxml.ident.actserie = False
                        Case "IDFSEIDPRESCRIPTEUR"
                            ' Free-text ident fields are stored trimmed with no format check, so
                            ' an empty element overwrites any earlier value with an empty string.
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
                            facxml.ident.IPS = Trim(strxml)
                        Case "IDFSEPARCOURSNOM"
                            facxml.ident.nomoriente = Trim(strxml)
                        Case "IDFSEPARCOURSPRENOM"
                            facxml.ident.prenomoriente = Trim(strxml)
                            'actes
                        Case "ACTESLIGNEACTEDATEACTES"
                            ' Each DATEACTES element opens a new line of acts: the count goes up
                            ' and every per-line array grows to match, so slot nblignesxml is the
                            ' current line and index 0 is never filled here. All other acts tags
                            ' write into saisiexml(nblignesxml), so the date must come before the
                            ' other fields of its line. Fields placed ahead of it land in the
                            ' previous line.
                            nblignesxml = nblignesxml + 1
                            If nblignesxml = 1 Then
                                ' On the first line the arrays are allocated fresh, discarding
                                ' anything left over. The counters at the new slot start at zero.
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
                                ' Preserve keeps the earlier lines. The new slot's counters start
                                ' at zero, which the per-field counters below rely on.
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
                            ' Set last, once the arrays have room for the new line.
                            saisiexml(nblignesxml).datesaisie = Trim(strxml)

                        ' Two tag names feed the same field; the later one read wins.
                        Case "ACTESLIGNEACTESAISIEACTES", "ACTESLIGNEACTEACTES"
                            saisiexml(nblignesxml).prestasaisie = Trim(strxml)
                        Case "ACTESLIGNEACTEAPPAREIL"
                            saisiexml(nblignesxml).appasaisi = Trim(strxml)
                        Case "ACTESLIGNEACTEALD"
                            saisiexml(nblignesxml).ald = Trim(strxml)
                        Case "ACTESLIGNEACTECODEENTENTE"
                            saisiexml(nblignesxml).codeentente = Trim(strxml)
                        Case "ACTESLIGNEACTEDATEENTENTE"
                            saisiexml(nblignesxml).dateentente = Trim(strxml)
                        Case "ACTESLIGNEACTEDETAIL"
                            ' Each ind...xml counter holds how many values the matching sub-array
                            ' of the current line has. Incrementing it, growing the array to that
                            ' index and writing there appends one value.
                            inddetailxml(nblignesxml) = inddetailxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).detail(inddetailxml(nblignesxml))
                            saisiexml(nblignesxml).detail(inddetailxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTEPRIX"
                            ' Non-numeric prices are skipped without taking a slot, so the next
                            ' price takes the slot this one would have used. The price is stored
                            ' untrimmed, unlike the other act fields.
                            If IsNumeric(strxml) Then
                                indprixxml(nblignesxml) = indprixxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).prix(indprixxml(nblignesxml))
                                saisiexml(nblignesxml).prix(indprixxml(nblignesxml)) = strxml
                            End If
                        Case "ACTESLIGNEACTEFERIE"
                            If Trim(strxml) = "O" Then saisiexml(nblignesxml).ferie = True
                            If Trim(strxml) = "N" Then saisiexml(nblignesxml).ferie = False
                        Case "ACTESLIGNEACTENUIT"
                            If Trim(strxml) = "O" Then saisiexml(nblignesxml).nuit = True
                            If Trim(strxml) = "N" Then saisiexml(nblignesxml).nuit = False

                        ' Before the new act code is appended, each per-act array shorter than the
                        ' current act count gets one empty slot. This way an earlier act with no
                        ' price, quantity and so on still owns a position, and index k of every
                        ' array refers to act k. For example, if act 1 had only DETAIL, then
                        ' indacte=1 and indprix=0, so prix grows to 1 and act 2's price lands at
                        ' index 2. This alignment holds when ACTE is read before the other fields
                        ' of its detail group.
                        Case "ACTESLIGNEACTELDETAILACTE", "ACTESLIGNEACTELDETAILACTES"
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
                            ' The act count rises only now. So the padding above stops at the
                            ' previous act, and the fields that follow in this group append at the
                            ' new act's index.
                            indactexml(nblignesxml) = indactexml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).acte(indactexml(nblignesxml))
                            saisiexml(nblignesxml).acte(indactexml(nblignesxml)) = Trim(strxml)
                            ' The CCAM arrays are padded against the new count, after the
                            ' increment, because their handlers below write at the current index
                            ' without growing the array. This step is what gives each act its CCAM
                            ' slot.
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


                        ' Appends to detail; two DETAIL values in one group use two slots.
                        Case "ACTESLIGNEACTELDETAILDETAIL"
                            inddetailxml(nblignesxml) = inddetailxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).detail(inddetailxml(nblignesxml))
                            saisiexml(nblignesxml).detail(inddetailxml(nblignesxml)) = Trim(strxml)

                        Case "ACTESLIGNEACTELDETAILPRIX"
                            ' Same numeric check as the line-level price; both tags append to the
                            ' same prix array.
                            If IsNumeric(strxml) Then
                                indprixxml(nblignesxml) = indprixxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).prix(indprixxml(nblignesxml))
                                saisiexml(nblignesxml).prix(indprixxml(nblignesxml)) = strxml
                            End If
                        ' qd, cp, just and rmo accept any text, empty included, so each such
                        ' element always uses one slot.
                        Case "ACTESLIGNEACTELDETAILQD"
                            indqdxml(nblignesxml) = indqdxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).qd(indqdxml(nblignesxml))
                            saisiexml(nblignesxml).qd(indqdxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILCP"
                            indcpxml(nblignesxml) = indcpxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).cp(indcpxml(nblignesxml))
                            saisiexml(nblignesxml).cp(indcpxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILQTE"
                            ' qte, pu, tauxr, ep and formule append only numeric text. Otherwise
                            ' the act keeps the empty slot from padding, if one was made.
                            If IsNumeric(strxml) Then
                                indqtexml(nblignesxml) = indqtexml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).qte(indqtexml(nblignesxml))
                                saisiexml(nblignesxml).qte(indqtexml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILPU"
                            If IsNumeric(strxml) Then
                                indpuxml(nblignesxml) = indpuxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).pu(indpuxml(nblignesxml))
                                saisiexml(nblignesxml).pu(indpuxml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILTAUXR"
                            If IsNumeric(strxml) Then
                                indtauxrxml(nblignesxml) = indtauxrxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).tauxr(indtauxrxml(nblignesxml))
                                saisiexml(nblignesxml).tauxr(indtauxrxml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILJUST"
                            indjustxml(nblignesxml) = indjustxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).just(indjustxml(nblignesxml))
                            saisiexml(nblignesxml).just(indjustxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILRMO"
                            indrmoxml(nblignesxml) = indrmoxml(nblignesxml) + 1
                            ReDim Preserve saisiexml(nblignesxml).rmo(indrmoxml(nblignesxml))
                            saisiexml(nblignesxml).rmo(indrmoxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILEP"
                            If IsNumeric(strxml) Then
                                indepxml(nblignesxml) = indepxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).ep(indepxml(nblignesxml))
                                saisiexml(nblignesxml).ep(indepxml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILDATEP"
                            ' datep appends only text IsDate accepts, stored trimmed but not
                            ' reformatted.
                            If IsDate(strxml) Then
                                inddatepxml(nblignesxml) = inddatepxml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).datep(inddatepxml(nblignesxml))
                                saisiexml(nblignesxml).datep(inddatepxml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILFORMULE"
                            If IsNumeric(strxml) Then
                                indformulexml(nblignesxml) = indformulexml(nblignesxml) + 1
                                ReDim Preserve saisiexml(nblignesxml).formule(indformulexml(nblignesxml))
                                saisiexml(nblignesxml).formule(indformulexml(nblignesxml)) = Trim(strxml)
                            End If
                        Case "ACTESLIGNEACTELDETAILACTCCAM"
                            ' These write into the slot reserved for the latest act by the ACTE
                            ' step rather than appending, so they need an ACTE earlier in the same
                            ' line. A repeated tag overwrites the value.
                            If IsNumeric(strxml) Then saisiexml(nblignesxml).actccam(indactccamxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILPTCCAM"
                            If IsNumeric(strxml) Then saisiexml(nblignesxml).ptccam(indptccamxml(nblignesxml)) = Trim(strxml)
                        Case "ACTESLIGNEACTELDETAILASSCCAM"
                            If IsNumeric(strxml) Then saisiexml(nblignesxml).assccam(indassccamxml(nblignesxml)) = Trim(strxml)
                        ' Both tags are matched and do nothing, so reccam and scccam keep the
                        ' empty slots created in the ACTE step.
                        Case "ACTESLIGNEACTELDETAILRECCAM", "ACTESLIGNEACTELDETAILSCCCCAM"
                        Case "ACTESLIGNEACTELDETAILMODCCAM"
                            ' Unlike the three above, there is no numeric check; any text is
                            ' stored.
                            saisiexml(nblignesxml).modCCAM(indmodccamxml(nblignesxml)) = Trim(strxml)
                        ' Unlisted paths are ignored, including parent paths reached when a child
                        ' tag opens.
                        Case Else
                    End Select
                    ' Cleared so the tag name after this "<" is collected from scratch.
                    strxml = ""
                Case ">" 'Fin de la balise
                    ' strxml now holds everything between "<" and ">", without a leading "/" (the
                    ' "/" branch consumed it). nombalise is that name, upper-cased to match
                    ' dansbalise.
                    nombalise = UCase(strxml)
                    If balisefin = True Then
                        If dansbalise <> "" Then
                            ' A closing tag removes as many characters from the end of the path as
                            ' its own name has. For example, ACTESLIGNEACTE closing LIGNEACTE
                            ' leaves ACTES. The name itself is not compared, so the path stays
                            ' right only while tags nest properly. A name longer than the path
                            ' leaves the path unchanged.
                            If Len(dansbalise) >= Len(nombalise) Then
                                nomtable = Left(dansbalise, Len(dansbalise) - Len(nombalise))
                            Else
                                nomtable = dansbalise
                            End If
                            dansbalise = nomtable
                        End If
                    ElseIf Right(nombalise, 1) <> "/" Then
                        dansbalise = dansbalise & nombalise
                    End If
                    ' Leaving the tag: a later "/" is data again, and the flags and buffer are
                    ' ready for the element's text.
                    bec = False
                    balisefin = False
                    strxml = ""
                Case "/"
                    ' bec is true only between "<" and ">". A slash right after "<" therefore marks
                    ' the tag as closing, while any other slash, such as a date separator, an
                    ' attribute value or the end of a self-closing tag, is kept as data.
                    If bec And strxml = "" Then
                        balisefin = True
                    Else
                        strxml = strxml & carxml.Value
                    End If
                Case Else
                    ' Any other character, spaces and line breaks included, accumulates as either
                    ' tag name or element text.
                    strxml = strxml & carxml.Value
            End Select
        Loop
    End Sub
End Module
