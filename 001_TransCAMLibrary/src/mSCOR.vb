' Builds, sends and tracks SCOR attachment batches for invoice lots. Scanned documents stored per
' invoice under the mailbox folder are encrypted into a staging folder, described by an
' ENTSCANORDO header XML and one SCANORDO XML per invoice, then zipped and recorded in
' stockage_scor. creerLotPJScor sizes each invoice's files, loads the invoices into mFseList and
' counts the parts, then creerLotPJSCOR_interne builds one ZIP per part and calls itself for the
' next. These steps share module fields (counters, staging folder, certificate path, current
' invoice) that must be reset and set in that order. envoyerLotPJScor mails a built ZIP and marks
' its row sent, while TraiterARLScor and traiterMessageDeServiceSCOR read the replies and move the
' row to accepted, resend, rebuild or manual handling.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.IO.Compression
Imports System.Xml

Imports Ionic.Zip

Imports Teleservices.accesMSSante
Imports Teleservices.CryptoUtil
Imports Teleservices.fonctionsCommunes
Imports Teleservices.ImprimanteUtil
Imports Teleservices.StreamUtil
Imports Teleservices.structures_publiques_generalesVB.teleservices_librairie

Module mSCOR

    ''' <summary>
    ''' Comma-separated Identification values of every attachment added to the current part, in the
    ''' order ajouteListePJ emits them; creerLotPJSCOR_interne resets it for each part and saves it
    ''' to SSCOR_REFERENCES_PJ.
    ''' </summary>
    Friend referencesPiecesJointes As String
    ''' <summary>
    ''' Incremented once per part built and once per send; on five digits it ends both the header
    ''' Identification and the header file name, so a value of 7 gives "00007".
    ''' </summary>
    Public compteurScor As Integer = 0

    ''' <summary>
    ''' ENV_CODE of the stockage_scor row for the part being built; creerIdentifiantRG_TT057 writes
    ''' it on seven digits, so 124 becomes "0000124".
    ''' </summary>
    Public idStockageScor As Integer = 0

    ''' <summary>
    ''' The header and its Document and Lien elements use the ENTSCANORDO namespace, while each
    ''' per-invoice file built by creerScanOrdo uses the SCANORDO one.
    ''' </summary>
    Dim mainNamespaceEntScanOrdo As String = "http://www.interregime.fr/ENTSCANORDO"
    Dim mainNamespaceScanOrdo As String = "http://www.interregime.fr/SCANORDO"
    ''' <summary>
    ''' Staging folder of the part being built; the startup-path value is replaced, first by "" and
    ''' then by creerEnteteScanOrdo with the lot folder, before anything is written there.
    ''' </summary>
    Dim dirZipScor As String = Application.StartupPath & "/TLSI/SCOR"
    ''' <summary>
    ''' Running byte total of the signed (non-PAPIER) files. creerLotPJScor and
    ''' creerLotPJSCOR_interne reset it, creerElementDocuments and getListFSScor add to it, and it
    ''' is compared with tailleMaxLot to split a lot into parts.
    ''' </summary>
    Dim tailleLot As Integer = 0
    ''' <summary>
    ''' Counts the SCANORDO files of the current part. The D-NNN names in creerScanOrdo follow it,
    ''' and it advances under the same condition as nbFse in creerElementDocuments, so the header's
    ''' D-NNN.pkcs7 links match the files produced.
    ''' </summary>
    Dim indexScanOrdo As Integer = 0

    ''' <summary>
    ''' Documents in the current part: one per invoice description plus one per encrypted
    ''' attachment. It is written into NbrDoc and used as the last two digits of attachment
    ''' identifiers.
    ''' </summary>
    Dim nombreDePiecesJointes As Integer = 0

    ''' <summary>
    ''' One DiagDocument node of a received ARL. TraiterARLScor fills it from the Mindex and
    ''' Diagnostic children, and gererErreurLot uses the entries whose etat is "R".
    ''' </summary>
    Public Structure DiagDocument
        Dim numDocument As String
        Dim dateRetour As DateTime
        Dim etat As String
        Dim Cause As String
        Dim Libelle As String
        ''' <summary>
        ''' Taken from Mindex/Archive, which creerElementDocuments wrote as the invoice SDES_CODE on
        ''' nine digits, so it converts back to the invoice number.
        ''' </summary>
        Dim noFSE As Integer


    End Structure


    ''' <summary>
    ''' Invoice currently being described. It must be set before creerIdentifiantRG_TT057
    ''' (prescriber check) and creerScanOrdo (amounts, beneficiary) run.
    ''' </summary>
    Dim mFse As Strfse.facture

    ''' <summary>
    ''' Invoices of the lot keyed by SDES_CODE, loaded by creerLotPJScor. Any later lookup throws
    ''' KeyNotFoundException if a build starts without that load.
    ''' </summary>
    Dim mFseList As New Dictionary(Of Integer, Strfse.facture)


    '    ''Cette fonction cherche le certificat utilisé pour chiffrer avec le cms de propos selon l'adresse email du destinataire.
    '    ''adresse : l'adresse email du destinataire du message
    Public Function getCertificatScor(ByVal adresse As String) As String
        ' The PEM file is cached per recipient address: once written it is reused on later calls,
        ' and the certificate is fetched again only when the file is missing.
        Dim emplacementCertificatEmailCour As String = cheminRessourcesApplication & "\CertificatScor." & adresse & ".pem"
        If Not System.IO.File.Exists(emplacementCertificatEmailCour) Then
            Teleservices.CertificateUtil.ExportToPEM(Teleservices.SMTPUtil.getCertificate(adresse, True), emplacementCertificatEmailCour)
        End If
        Return emplacementCertificatEmailCour
    End Function

    ''' <summary>
    ''' Each creerLotPJScor call overwrites this with the tailleLotPJScor option, whose default
    ''' there is 4000000 bytes, so this initial value applies only before the first build.
    ''' </summary>
    Dim tailleMaxLot As Integer = 4194304 '4 mo
    ''' <summary>
    ''' Number of parts computed by creerLotPJScor and written to every header as InfoNBLOT.
    ''' </summary>
    Dim nombreDeParties As Integer = 1
    ''' <summary>
    ''' Set True by creerLotPJSCOR_interne when saving a part's ZIP fails, at any recursion depth;
    ''' creerLotPJScor clears it before the build and returns its negation.
    ''' </summary>
    Dim erreurLotPJScor As Boolean = False

    ''' <summary>
    ''' Identifier of the form FINESS.nature.timestamp.index; with FINESS F, nature ORDN, 18 Jan
    ''' 2016 10:03:56 and index 5 it yields "F.ORDN.20160118100356.005".
    ''' </summary>
    Function creerIdentifiantVersionInconnue(naturePJ As String, dateEnvoi As Date, indexPJScanOrdo As Integer)

        Dim FINESS As String = ""
        ' In replacement mode the replaced identifier is used, and its key is added only when it
        ' is not already nine characters long; otherwise the type identifier and its key are
        ' joined. The same choice is repeated in creerIdentifiantRG_TT057, creerEnteteScanOrdo and
        ' envoyerLotPJScor, so a change must be made in all of them.
        If moderemplacement = 1 Then
            If identremplace.Length = 9 Then
                FINESS = identremplace
            Else
                FINESS = identremplace & cleidentremplace
            End If
        Else
            FINESS = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
        End If

        Return FINESS & "." & naturePJ & "." & dateEnvoi.ToString("yyyyMMddHHmmss") & "." & indexPJScanOrdo.ToString("000")
    End Function
    ''' <summary>
    ''' Builds the attachment Identification written by ajouteListePJ. It reads mFse, RCCimpfds,
    ''' idStockageScor and nombreDePiecesJointes, so it must run while a part is being built.
    ''' </summary>
    Function creerIdentifiantRG_TT057(naturePJ As String, datePJ As Date, indexPJScanOrdo As Integer)

        Dim FINESS As String = ""
        If moderemplacement = 1 Then
            If identremplace.Length = 9 Then
                FINESS = identremplace
            Else
                FINESS = identremplace & cleidentremplace
            End If
        Else
            FINESS = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
        End If

        Dim NumEJSP As String = FINESS


        'Si la carte a un RPPS et que le document est une ordonance, mettre ce RPPS dans NumEJSP
        If naturePJ = "ORDN" And mFse.ident.idprescripteur.Length > 0 Then
            NumEJSP = mFse.ident.idprescripteur
        End If

        '    *1/ identifiant de la plateforme émettrice trame EJ 
        '    *2/ nature de la PJ 
        '    *3/ identifiant de l'émetteur NumEJsp Trame EJ 
        '    *4/ front FSE de l'organisme destinataire 
        '    *5/ Date de production 
        '    *6/ Index idstockagescor de l'emplacement de stockage du lot 
        'Exemple : 789000329.ORDN.010000792.315.20160118100356.0124

        Dim FINESSEJ As String = FINESS
        ' creerLotPJSCOR_interne sets RCCimpfds from the last eight characters of
        ' ENV_DESTINATAIRE; spaces are removed here.
        Dim RCC = RCCimpfds.Replace(" ", "")
        Dim DateEnvoiScor = datePJ.ToString("yyyyMMddHHmmss")


        ' The last field joins two counters with no separator, so idStockageScor 124 and
        ' nombreDePiecesJointes 3 give "000012403".
        Return NumEJsp & "." & naturePJ & "." & FINESSEJ & "." & RCC & "." & DateEnvoiScor & "." & idStockageScor.ToString("0000000") & nombreDePiecesJointes.ToString("00")


    End Function
    ''' <summary>
    ''' Adds one Lien or LienExterne element per file to a Document element, oldest file first by
    ''' last write time; names without an underscore are skipped. The part before the first
    ''' underscore is the nature, except that a PAPIER prefix makes the second part the nature and
    ''' marks a paper-only reference with no file sent. indexPJScanOrdo is ByRef and counts only the
    ''' encrypted files, so the caller learns how many were added.
    ''' </summary>
    Sub ajouteListePJ(ByVal listFs As Dictionary(Of String, DateTime), ByRef document As XmlDocument, ByRef Document_element As XmlElement, ByVal indexScanOrdo As Integer, ByRef indexPJScanOrdo As Integer)
        Dim lien As Object
        Dim adresse As Object

        For Each kvp As KeyValuePair(Of String, DateTime) In listFs.OrderBy(Function(x) x.Value)
            Dim type As String() = (IO.Path.GetFileName(kvp.Key)).Split("_")
            If type.Length > 1 Then
                Dim nature As String = type(0)
                Dim Docref As String = ""
                ' Paper references get no Adresse and do not advance the counter.
                If nature = "PAPIER" Then
                    nature = type(1)
                    lien = document.CreateElement("LienExterne", mainNamespaceEntScanOrdo)
                    Dim typePapier As XmlElement = document.CreateElement("Type", mainNamespaceEntScanOrdo)
                    typePapier.SetAttribute("Q", "PDF")
                    typePapier.InnerText = "PAPIER"
                    lien.AppendChild(typePapier)
                Else
                    indexPJScanOrdo += 1
                    ' With Document number 2 and the third signed file this gives
                    ' "P-002-003.pkcs7", the name the encrypted file gets in the staging folder
                    ' below.
                    Docref = "P-" & indexScanOrdo.ToString("000") & "-" & indexPJScanOrdo.ToString("000") & ".pkcs7"
                    lien = document.CreateElement("Lien", mainNamespaceEntScanOrdo)
                    adresse = document.CreateElement("Adresse", mainNamespaceEntScanOrdo)
                    adresse.InnerText = Docref
                    lien.AppendChild(adresse)

                    Dim typeLien As XmlElement = document.CreateElement("Type", mainNamespaceEntScanOrdo)
                    typeLien.SetAttribute("Q", "PDF")
                    typeLien.InnerText = "PKCS7"
                    lien.AppendChild(typeLien)
                End If

                Dim elementNature As XmlElement = document.CreateElement("Nature", mainNamespaceEntScanOrdo)
                elementNature.InnerText = nature
                lien.AppendChild(elementNature)

                Dim identifiant As XmlElement = document.CreateElement("Identification", mainNamespaceEntScanOrdo)
                ' The file's last write time supplies the date field of the identifier.
                identifiant.InnerText = creerIdentifiantRG_TT057(nature, kvp.Value, indexPJScanOrdo)
                lien.AppendChild(identifiant)

                ' Every identifier, paper ones included, joins the part's reference list.
                If referencesPiecesJointes.Length > 0 Then
                    referencesPiecesJointes = referencesPiecesJointes & ","
                End If
                referencesPiecesJointes = referencesPiecesJointes & identifiant.InnerText

                If type(0) = "PAPIER" Then
                    Dim infomodeenvoi As XmlElement = document.CreateElement("InfoModeEnvoi", mainNamespaceEntScanOrdo)
                    infomodeenvoi.InnerText = "PAPIER"

                    lien.AppendChild(infomodeenvoi)
                End If

                Document_element.AppendChild(lien)

                If type(0) <> "PAPIER" Then
                    ' The file is encrypted with the recipient's certificate (currentCertificat)
                    ' straight into the staging folder, so creerLotPJSCOR_interne must set both
                    ' before the header is built.
                    encryptFileOpenSSL(kvp.Key, currentCertificat, dirZipScor & "/" & Docref)
                End If

            End If
        Next

    End Sub

    ''/**
    '' Cette fonction écrit dans l'élement elementBody tous les documents a envoyé via SCOR.
    '' dateEnvoi la date de l'envoi
    '' document le xml doc
    '' elementBody l'emplement dans xml
    '' rsFSenv dairyset des fses 
    '' indexFse indexdufse
    '' la fonction retourne le thombre de fses ajoute.
    Function creerElementDocuments(ByVal dateEnvoi As Date, ByRef document As XmlDocument, ByRef elementBody As XmlElement, ByRef rsFSenv As DAO.Recordset, indexFse As Integer) As Integer
        rsFSenv.MoveFirst()
        Dim nbFse = 0
        Dim nombreDefse = 0
        ' The recordset is walked forward from the first record because the previous part stopped
        ' after indexFse invoices.
        For i = 0 To indexFse - 1
            rsFSenv.MoveNext()
        Next
        Dim dirFse As String
        While Not rsFSenv.EOF
            ' mFse must be current before ajouteListePJ builds identifiers for this invoice.
            mFse = mFseList(rsFSenv.Fields("SDES_CODE").Value)

            dirFse = getBalScor(rsFSenv.Fields("SDES_CODE").Value)

            Dim listFsS As Dictionary(Of String, DateTime)
            Dim listFsP As Dictionary(Of String, DateTime)
            listFsS = New Dictionary(Of String, DateTime)
            listFsP = New Dictionary(Of String, DateTime)



            If IO.Directory.Exists(dirFse) Then
                For Each fichier As String In IO.Directory.EnumerateFiles(dirFse)
                    Dim type As String() = (IO.Path.GetFileName(fichier)).Split("_")
                    If type.Length > 1 Then
                        Dim nature As String = type(0)
                        Dim infoFileRecu As System.IO.FileInfo = New System.IO.FileInfo(fichier)
                        If (nature = "PAPIER") Then
                            listFsP.Add(fichier, infoFileRecu.LastWriteTime)
                        Else
                            ' Only signed files count toward the size limit; PAPIER references are
                            ' never sent.
                            tailleLot += infoFileRecu.Length
                            listFsS.Add(fichier, infoFileRecu.LastWriteTime)
                        End If
                    End If
                Next
            End If

            ' creerLotPJScor rejects any invoice larger than tailleMaxLot on its own, and
            ' tailleLot starts at 0 for each part, so the first invoice of a part always fits and
            ' every part consumes at least one invoice. With a 4,000,000-byte limit and signed
            ' files of 1.5 MB, 2 MB and 1 MB, the third invoice reaches 4.5 MB and starts the next
            ' part.
            If tailleLot > tailleMaxLot Then
                Exit While
            End If


            nombreDefse += 1

            ' Invoices without signed files still count as consumed, but they get no Document
            ' element.
            If listFsS.Count = 0 Then
                rsFSenv.MoveNext()
                Continue While
            End If


            nbFse += 1

            Dim document_element As XmlElement = document.CreateElement("Document", mainNamespaceEntScanOrdo)
            Dim mindex As XmlElement = document.CreateElement("Mindex", mainNamespaceEntScanOrdo)

            Dim profil As XmlElement = document.CreateElement("Profil", mainNamespaceEntScanOrdo)
            profil.InnerText = "SCANORDO"
            mindex.AppendChild(profil)

            Dim identification As XmlElement = document.CreateElement("Identification", mainNamespaceEntScanOrdo)
            identification.InnerText = nbFse.ToString("000")
            mindex.AppendChild(identification)

            Dim temps As XmlElement = document.CreateElement("Temps", mainNamespaceEntScanOrdo)
            ' creerLotPJSCOR_interne passes the date in UTC; T and Z are literal characters in
            ' this pattern.
            temps.InnerText = dateEnvoi.ToString("yyyy-MM-ddTHH:mm:ssZ")
            mindex.AppendChild(temps)

            Dim descriptif As XmlElement = document.CreateElement("Descriptif", mainNamespaceEntScanOrdo)
            descriptif.InnerText = "1"
            mindex.AppendChild(descriptif)

            Dim Archive As XmlElement = document.CreateElement("Archive", mainNamespaceEntScanOrdo)
            ' SDES_CODE on nine digits, so 42 gives "000000042"; TraiterARLScor reads it back as
            ' DiagDocument.noFSE.
            Archive.InnerText = CLng(rsFSenv.Fields("SDES_CODE").Value).ToString("000000000")
            mindex.AppendChild(Archive)

            document_element.AppendChild(mindex)


            Dim Lien As XmlElement = document.CreateElement("Lien", mainNamespaceEntScanOrdo)

            Dim Adresse As XmlElement = document.CreateElement("Adresse", mainNamespaceEntScanOrdo)
            ' This must match the "D-NNN.pkcs7" file that creerScanOrdo writes from indexScanOrdo
            ' for the same invoice.
            Adresse.InnerText = "D-" & nbFse.ToString("000") & ".pkcs7"
            Lien.AppendChild(Adresse)


            Dim typeLien As XmlElement = document.CreateElement("Type", mainNamespaceEntScanOrdo)
            typeLien.SetAttribute("Q", "XML")
            typeLien.InnerText = "PKCS7"
            Lien.AppendChild(typeLien)

            document_element.AppendChild(Lien)
            ' One count for the invoice description, then the signed attachments counted by
            ' ajouteListePJ are added.
            nombreDePiecesJointes += 1
            Dim tmp As Integer = 0
            ajouteListePJ(listFsS, document, document_element, nbFse, tmp)
            nombreDePiecesJointes += tmp

            ' Paper references come after the signed ones and are not counted in the number of
            ' documents.
            ajouteListePJ(listFsP, document, document_element, nbFse, tmp)


            elementBody.AppendChild(document_element)


            rsFSenv.MoveNext()

        End While
        Return nombreDefse
    End Function


    ''' <summary>
    ''' Builds the Emetteur element: identity, name, an eleven-character RPPS, the reply address,
    ''' region, specialty and agreement. In health-centre mode the identity, RPPS and specialty come
    ''' from the card situation and from the practitioner linked to the lot's first invoice;
    ''' otherwise they come from the card and the replacement settings.
    ''' </summary>
    Function creerEmetteur(ByRef document As XmlDocument, ByRef rsFSenv As DAO.Recordset) As XmlElement
        Dim pString As String = Space(255)
        Dim Res As Integer

        Dim emetteur As XmlElement = document.CreateElement("Emetteur", mainNamespaceEntScanOrdo)

        Dim identite As XmlElement = document.CreateElement("Identite", mainNamespaceEntScanOrdo)
        identite.SetAttribute("R", "FINESS")
        If modecentredesante Then
            identite.InnerText = structures_publiques_cps.situcps(situec).Fields(5)
        Else
            If moderemplacement = 1 Then
                If identremplace.Length = 9 Then
                    identite.InnerText = identremplace
                Else
                    identite.InnerText = identremplace & cleidentremplace
                End If
            Else
                identite.InnerText = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
            End If
        End If
        emetteur.AppendChild(identite)

        Dim nom As XmlElement = document.CreateElement("Nom", mainNamespaceEntScanOrdo)
        ' Any non-zero replacement mode uses the replaced practitioner's name, while the identity
        ' above changes only when the mode is 1.
        If moderemplacement <> 0 Then
            nom.InnerText = nomremplace
        Else
            ' The company name is preferred; the practitioner name is used when it is null, empty
            ' or blank.
            If Len(Trim(NullDonneVide(rsFSenv.Fields("SDES_RAISON_SOCIALE")))) = 0 Then
                nom.InnerText = rsFSenv.Fields("SDES_NOM_PRAT").Value
            Else
                nom.InnerText = rsFSenv.Fields("SDES_RAISON_SOCIALE").Value
            End If
        End If

        emetteur.AppendChild(nom)

        ' The first ten characters of card field 2 plus the first character of field 3 form the
        ' eleven-character RPPS.
        Dim rpps As String = Left(bloc1cps.Fields(2), 10) & Mid(bloc1cps.Fields(3), 1, 1)

        Dim retInfo As New structures_publiques_generales.infoPraticien

        If modecentredesante Then
            Dim codePrat As Integer = rsFSenv.Fields("SDES_CODE_PRATICIEN").Value
            retInfo = teleservices_librairie.getInfosPraticien(codePrat)

            rpps = Left(retInfo.rppsPs, 11)

        End If


        ' Fallback order: the RPPS saved in the ini file, then a value typed by the user, which is
        ' saved for next time. A typed value of any length other than eleven aborts the build with
        ' an exception.
        If rpps.Length <> 11 Then
            Res = GetPrivateProfileString("general", "RPPS", "", pString, 255, tcecini)
            rpps = Left(pString, Res)
            If rpps.Length <> 11 Then
                rpps = InputBox("Le numéro RPPS n'a pas pu être récupéré de la carte CPS, Veuillez rentrer le votre ci dessous")
                If rpps.Length <> 11 Then
                    Throw New Exception("RPPS invalide")
                Else
                    WritePrivateProfileString("general", "RPPS", rpps, tcecini)
                End If

            End If


        End If

        Dim elementRPPS As XmlElement = document.CreateElement("RPPS", mainNamespaceEntScanOrdo)
        elementRPPS.InnerText = rpps
        emetteur.AppendChild(elementRPPS)



        Dim telecom As XmlElement = document.CreateElement("Telecom", mainNamespaceEntScanOrdo)
        Dim type As XmlElement = document.CreateElement("Type", mainNamespaceEntScanOrdo)
        type.InnerText = "EM"
        telecom.AppendChild(type)

        Dim section As String = ""
        Dim IniFilePath As String = ""
        Teleservices.SMTPUtil.retrieveConnectionIniInfos(section, IniFilePath, ServiceCommon.identifiant_Type, ServiceCommon.cle_Identifiant_Type)


        Res = GetPrivateProfileString(section, "MailAddr", "", pString, 255, IniFilePath)

        Dim adresseMssante As String = Left(pString, Res)

        Dim elementNumero As XmlElement = document.CreateElement("Numero", mainNamespaceEntScanOrdo)
        ' With the useOct option, octTypeRetourScor selects the return addresses: 0 or less gives
        ' the practitioner's mailbox, 1 the configured OCT address, 2 both. Type 2 with a pair
        ' value gives "PS:a;PRT:b;PAIR:c". A type above 2 leaves the number empty before the
        ' optional PAIR suffix.
        If GetPrivateProfileInt(section, "useOct", 0, IniFilePath) = 1 Then
            Res = GetPrivateProfileString(section, "octAdresseDeDestination", "", pString, 255, IniFilePath)
            Dim adresseOct As String = Left(pString, Res)
            Res = GetPrivateProfileString(section, "octPairScor", "", pString, 255, IniFilePath)
            Dim paiSCOR As String = Left(pString, Res)
            Dim typeScor As Integer = GetPrivateProfileInt(section, "octTypeRetourScor", 0, IniFilePath)

            If typeScor <= 0 Then

                elementNumero.InnerText = "PS:" & adresseMssante

            ElseIf typeScor = 1 Then

                elementNumero.InnerText = "PRT:" & adresseOct

            ElseIf typeScor = 2 Then

                elementNumero.InnerText = "PS:" & adresseMssante & ";PRT:" & adresseOct

            End If

            If paiSCOR.Length > 0 Then
                elementNumero.InnerText = elementNumero.InnerText & ";PAIR:" & paiSCOR
            End If

        Else
            elementNumero.InnerText = "PS:" & adresseMssante
        End If

        telecom.AppendChild(elementNumero)

        emetteur.AppendChild(telecom)

        Dim qualite As XmlElement = document.CreateElement("Qualite", mainNamespaceEntScanOrdo)
        qualite.InnerText = "OPORDO"
        emetteur.AppendChild(qualite)


        Dim region As XmlElement = document.CreateElement("Region", mainNamespaceEntScanOrdo)

        ' The region comes from the first two characters of card field 2; creerLotPJSCOR_interne
        ' uses the same derivation as its fallback.
        Dim regionCode = ChoixRegion.getRegionCodeDeDepartement(Left(bloc1cps.Fields(2), 2))
        region.InnerText = regionCode
        emetteur.AppendChild(region)


        Dim specilitePs As XmlElement = document.CreateElement("SpecialitePS", mainNamespaceEntScanOrdo)
        If modecentredesante Then
            specilitePs.InnerText = retInfo.specialite
        Else
            specilitePs.InnerText = situcps(situec).Fields(13)
        End If

        emetteur.AppendChild(specilitePs)


        Dim agrement As XmlElement = document.CreateElement("Agrement", mainNamespaceEntScanOrdo)

        Dim id As XmlElement = document.CreateElement("Id", mainNamespaceEntScanOrdo)
        ' Test cards get the test agreement values and all other cards the production ones; the
        ' same flag selects the header Fonction and the mail file type.
        If carte_de_test Then
            id.InnerText = "TESTCNDA"
            agrement.AppendChild(id)
            Dim version As XmlElement = document.CreateElement("Version", mainNamespaceEntScanOrdo)
            version.InnerText = "1418"
            agrement.AppendChild(version)
        Else
            id.InnerText = "VUJW2G0J"
            agrement.AppendChild(id)
            Dim version As XmlElement = document.CreateElement("Version", mainNamespaceEntScanOrdo)
            version.InnerText = "0217"
            agrement.AppendChild(version)
        End If


        emetteur.AppendChild(agrement)

        creerEmetteur = emetteur
    End Function

    ''' <summary>
    ''' Writes the ENTSCANORDO header of one part and returns its file name without extension. It
    ''' recreates the part's staging folder and fills header fields from the lot and its first
    ''' invoice. creerElementDocuments then adds the documents and encrypts their attachments.
    ''' indexFse comes in as the position of the part's first invoice and goes out advanced past the
    ''' invoices it consumed.
    ''' </summary>
    Function creerEnteteScanOrdo(ByVal dateEnvoi As Date, ByRef rsListeLot As DAO.Recordset, numPart As Integer, ByRef indexFse As Integer) As String

        Dim requeteFse As String
        requeteFse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"

        Dim RSFS As DAO.Recordset
        RSFS = bdd.OpenRecordset(requeteFse, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        RSFS.MoveFirst()
        If Not RSFS.EOF Then

            dirZipScor = getBalLotScor(RSFS, rsListeLot.Fields("ENV_CODE").Value)
            ' Parts after the first get their own folder, so lot 35 part 1 uses
            ' ".../SCORLOT/35_1"; deleting an existing folder removes files left by an earlier
            ' build of that part.
            If numPart > 0 Then dirZipScor = dirZipScor & "_" & numPart
            If IO.Directory.Exists(dirZipScor) Then IO.Directory.Delete(dirZipScor, True)
            IO.Directory.CreateDirectory(dirZipScor)
        End If


        Dim document As New XmlDocument
        Dim xmldecl As XmlDeclaration
        xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        document.AppendChild(xmldecl)


        Dim Entete As XmlElement = document.CreateElement("Entete", mainNamespaceEntScanOrdo)
        Entete.SetAttribute("PGMD_Profil", "ENTSCANORDO")
        Entete.SetAttribute("Profil_Version", "04.00")

        Dim Identification As XmlElement = document.CreateElement("Identification", mainNamespaceEntScanOrdo)
        Dim FINESS As String = ""
        If moderemplacement = 1 Then
            If identremplace.Length = 9 Then
                FINESS = identremplace
            Else
                FINESS = identremplace & cleidentremplace
            End If
        Else
            FINESS = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
        End If



        ' The Identification is the FINESS, a hyphen, the timestamp and compteurScor on five
        ' digits; TraiterARLScor rebuilds the header name from it to find the stockage_scor row.
        Identification.InnerText = FINESS & "-" & dateEnvoi.ToString("yyyyMMddHHmmss") & compteurScor.ToString("00000")
        Entete.AppendChild(Identification)

        Dim Temps As XmlElement = document.CreateElement("Temps", mainNamespaceEntScanOrdo)
        Temps.InnerText = dateEnvoi.ToString("yyyy-MM-ddTHH:mm:ssZ")
        Entete.AppendChild(Temps)

        Dim Fonction As XmlElement = document.CreateElement("Fonction", mainNamespaceEntScanOrdo)
        If carte_de_test Then
            Fonction.InnerText = "53"
        Else
            Fonction.InnerText = "9"
        End If

        Entete.AppendChild(Fonction)

        Dim InfoIDXLOT As XmlElement = document.CreateElement("InfoIDXLOT", mainNamespaceEntScanOrdo)
        ' The part index is one-based, so part 0 is written "01"; InfoNBLOT gives the total
        ' computed before building.
        InfoIDXLOT.InnerText = (numPart + 1).ToString("00")
        Entete.AppendChild(InfoIDXLOT)

        Dim InfoNBLOT As XmlElement = document.CreateElement("InfoNBLOT", mainNamespaceEntScanOrdo)
        InfoNBLOT.InnerText = (nombreDeParties).ToString("00")
        Entete.AppendChild(InfoNBLOT)

        Dim InfoModeEnvoi As XmlElement = document.CreateElement("InfoModeEnvoi", mainNamespaceEntScanOrdo)
        InfoModeEnvoi.InnerText = "TELETRANS"
        Entete.AppendChild(InfoModeEnvoi)

        Dim emetteur As XmlElement = creerEmetteur(document, RSFS)
        Entete.AppendChild(emetteur)

        Dim orgaDest = mFseList(RSFS.Fields("SDES_CODE").Value).ident.orgadest

        Dim recepteur As XmlElement = document.CreateElement("Recepteur", mainNamespaceEntScanOrdo)
        Dim identiteRecepteur As XmlElement = document.CreateElement("Identite", mainNamespaceEntScanOrdo)
        ' Characters 12 and 13 of SDES_REGROUP_LOT, the same pair creerLotPJSCOR_interne uses as
        ' destination region, prefix the destination organisation of the first invoice.
        identiteRecepteur.InnerText = Mid(RSFS.Fields("SDES_REGROUP_LOT").Value, 12, 2) & orgaDest
        identiteRecepteur.SetAttribute("R", "CGRORGDEST")
        recepteur.AppendChild(identiteRecepteur)

        Dim qualite As XmlElement = document.CreateElement("Qualite", mainNamespaceEntScanOrdo)
        qualite.InnerText = "OPAMO"
        recepteur.AppendChild(qualite)
        Entete.AppendChild(recepteur)

        Dim trace As XmlElement = document.CreateElement("Trace", mainNamespaceEntScanOrdo)

        Dim Activite As XmlElement = document.CreateElement("Activite", mainNamespaceEntScanOrdo)
        Activite.InnerText = "LOTFSE"
        trace.AppendChild(Activite)

        Dim TempsTrace As XmlElement = document.CreateElement("Temps", mainNamespaceEntScanOrdo)
        TempsTrace.InnerText = dateEnvoi.ToString("yyyy-MM-dd") & "T00:00:00"
        trace.AppendChild(TempsTrace)

        Dim Archive As XmlElement = document.CreateElement("Archive", mainNamespaceEntScanOrdo)
        ' ENV_ARL_NO_LOT is echoed back in the ARL Trace/Archive, and gererErreurLot uses it to
        ' find the lot.
        Archive.InnerText = rsListeLot.Fields("ENV_ARL_NO_LOT").Value
        trace.AppendChild(Archive)

        Dim InfoType As XmlElement = document.CreateElement("InfoType", mainNamespaceEntScanOrdo)

        ' The lot's first invoice decides the type: E or S gives 1, anything else gives 2.
        If RSFS.Fields("SDES_TYPE_FSE").Value = "E" Or RSFS.Fields("SDES_TYPE_FSE").Value = "S" Then
            InfoType.InnerText = "1"
        Else
            InfoType.InnerText = "2"
        End If

        trace.AppendChild(InfoType)

        Dim InfoNBFACT As XmlElement = document.CreateElement("InfoNBFACT", mainNamespaceEntScanOrdo)
        ' DAO reports the full RecordCount only after moving to the last record, so InfoNBFACT
        ' counts every invoice of the lot, not only those in this part.
        RSFS.MoveLast()
        InfoNBFACT.InnerText = RSFS.RecordCount.ToString("000")
        trace.AppendChild(InfoNBFACT)
        Entete.AppendChild(trace)


        Dim nombre = creerElementDocuments(dateEnvoi, document, Entete, RSFS, indexFse)

        indexFse += nombre


        Dim NbrDoc As XmlElement = document.CreateElement("NbrDoc", mainNamespaceEntScanOrdo)
        NbrDoc.InnerText = nombreDePiecesJointes
        ' NbrDoc is inserted right after Fonction only now, because nombreDePiecesJointes is known
        ' only after the documents are built.
        Entete.InsertAfter(NbrDoc, Fonction)


        document.AppendChild(Entete)

        RSFS.MoveFirst()


        ' Name of the form E-FINESS-ENTSCANORDO-<timestamp><counter>; envoyerLotPJScor takes the
        ' part after the last hyphen for the mail subject.
        Dim nomFichierScanOrdo = "E-" & FINESS & "-ENTSCANORDO-" & dateEnvoi.ToString("yyyyMMddHHmmss") & compteurScor.ToString("00000")


        ' The header itself is saved unencrypted into the staging folder, so it goes into the ZIP
        ' with the encrypted files.
        document.Save(dirZipScor + "/" + nomFichierScanOrdo & ".xml")
        RSFS.Close()


        Return nomFichierScanOrdo

    End Function

    ''' <summary>
    ''' Path of the recipient's PEM certificate for the lot being built; creerLotPJSCOR_interne sets
    ''' it and every encryption in this module uses it.
    ''' </summary>
    Dim currentCertificat As String = ""


    ''' <summary>
    ''' Writes the SCANORDO description of the current invoice mFse for the record that rsFSE points
    ''' to, then encrypts it as D-NNN.pkcs7 into the staging folder. The plain XML is first saved in
    ''' the application resources folder under the same D-NNN name, so each call replaces the
    ''' previous file with that index.
    ''' </summary>
    Public Sub creerScanOrdo(ByVal dateEnvoi As Date, ByRef rsFSE As DAO.Recordset)

        Dim document As New XmlDocument
        Dim xmldecl As XmlDeclaration
        xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        document.AppendChild(xmldecl)

        Dim scanOrdo As XmlElement = document.CreateElement("SCANORDO", mainNamespaceScanOrdo)

        scanOrdo.SetAttribute("Nature", "SCANORDO")
        scanOrdo.SetAttribute("Version", "02.03")

        Dim identifiant As XmlElement = document.CreateElement("Identifiant", mainNamespaceScanOrdo)
        ' The caller increments indexScanOrdo before each call, so the first file of a part is
        ' "001".
        identifiant.InnerText = indexScanOrdo.ToString("000")

        scanOrdo.AppendChild(identifiant)

        Dim temps As XmlElement = document.CreateElement("Temps", mainNamespaceScanOrdo)
        temps.InnerText = dateEnvoi.ToString("yyyy-MM-ddTHH:mm:ssZ")
        scanOrdo.AppendChild(temps)

        Dim facture As XmlElement = document.CreateElement("Facture", mainNamespaceScanOrdo)

        Dim idFacture As XmlElement = document.CreateElement("Identifiant", mainNamespaceScanOrdo)
        idFacture.InnerText = CLng(rsFSE.Fields("SDES_CODE").Value).ToString("000000000")
        facture.AppendChild(idFacture)

        Dim renouvellement As XmlElement = document.CreateElement("Renouvellement", mainNamespaceScanOrdo)
        renouvellement.InnerText = "0"
        facture.AppendChild(renouvellement)


        Dim MtTotal As XmlElement = document.CreateElement("MtTotal", mainNamespaceScanOrdo)
        ' Amounts are formatted in the current culture and a decimal comma is turned into a point:
        ' under a French culture 23.5 gives "000023,50" and then "000023.50".
        MtTotal.InnerText = mFse.ident.montant_global.ToString("000000.00").Replace(",", ".")
        facture.AppendChild(MtTotal)



        Dim MtCaisse As XmlElement = document.CreateElement("MtCaisse", mainNamespaceScanOrdo)
        MtCaisse.InnerText = mFse.ident.montant_RO_demande.ToString("000000.00").Replace(",", ".")
        facture.AppendChild(MtCaisse)


        Dim MtComplementaire As XmlElement = document.CreateElement("MtComplementaire", mainNamespaceScanOrdo)
        MtComplementaire.InnerText = mFse.ident.montant_RC_demande.ToString("000000.00").Replace(",", ".")
        facture.AppendChild(MtComplementaire)


        Dim Beneficiaire As XmlElement = document.CreateElement("Beneficiaire", mainNamespaceScanOrdo)


        Dim NIRAssure As XmlElement = document.CreateElement("NIRAssure", mainNamespaceScanOrdo)
        NIRAssure.InnerText = mFse.ident.immatriculation_assure & mFse.ident.cle_immatriculation_assure

        Beneficiaire.AppendChild(NIRAssure)

        Dim DateNai As XmlElement = document.CreateElement("DateNai", mainNamespaceScanOrdo)
        DateNai.InnerText = ServiceCommon.GetDateText_YYYY_MM_DD_FromXMLDate(mFse.ident.date_naissance_beneficiaire)

        Beneficiaire.AppendChild(DateNai)

        Dim RangNai As XmlElement = document.CreateElement("RangNai", mainNamespaceScanOrdo)
        RangNai.InnerText = mFse.ident.rang_naissance_beneficiaire

        Beneficiaire.AppendChild(RangNai)

        facture.AppendChild(Beneficiaire)


        Dim Organisme As XmlElement = document.CreateElement("Organisme", mainNamespaceScanOrdo)

        Dim identiteOrganisme As XmlElement = document.CreateElement("Identite", mainNamespaceScanOrdo)
        identiteOrganisme.InnerText = RCCimpfds.Replace(" ", "")
        ' Shorter codes are right-padded with zeros to nine characters, so an eight-character code
        ' gets one trailing "0".
        identiteOrganisme.InnerText = identiteOrganisme.InnerText.PadRight(9, "0")

        Organisme.AppendChild(identiteOrganisme)

        facture.AppendChild(Organisme)

        scanOrdo.AppendChild(facture)
        document.AppendChild(scanOrdo)

        Dim fileName As String = cheminRessourcesApplication & "/D-" & indexScanOrdo.ToString("000") & ".xml"
        document.Save(fileName)

        Dim fileNameCrypted = dirZipScor + "/" + "D-" & indexScanOrdo.ToString("000") & ".pkcs7"

        encryptFileOpenSSL(fileName, currentCertificat, fileNameCrypted)
    End Sub


    ''' <summary>
    ''' Returns the destination mailbox for a lot. The debug option, agreement mode or a test card
    ''' select one of two fixed test addresses by region. Otherwise the local part is the region
    ''' followed by either the destination organisation (region "01") or codeRegion: region "03"
    ''' with codeRegion "12" gives local part "03.12" on that region's domain.
    ''' </summary>
    Public Function TransRecupAdressDestScor(ByRef pReg As String, ByRef pOrgaDest As String, ByVal codeRegion As String) As String
        If GetPrivateProfileInt("FORCAGE_DEBUG", "destinataire", 0, tcecini) <> 0 Or encoursagrement = 1 Or carte_de_test = True Then
            If pReg = "02" Then 'ile de france
                TransRecupAdressDestScor = "02.99@02.cnda.scor.rss.fr"
            Else
                TransRecupAdressDestScor = "01.349@01.cnda.scor.rss.fr"
            End If
        Else
            If pReg = "01" Then 'ile de france
                TransRecupAdressDestScor = pReg & "." & pOrgaDest & "@" & pReg & ".scor.rss.fr"
            Else
                TransRecupAdressDestScor = pReg & "." & codeRegion & "@" & pReg & ".scor.rss.fr"

            End If

        End If
    End Function


    ''' <summary>
    ''' Opens the attachment form for one invoice and waits until it is closed.
    ''' </summary>
    Sub ajouterPJSCORPourFSE(numFSE As Integer)
        Dim frm As New frmPJScor(numFSE)


        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Returns True as soon as any file, whatever its name, exists in the SCOR folder of any
    ''' invoice of the lot; the invoice recordset is closed on both exits.
    ''' </summary>
    Function aDesPiecesJointes(numLot As Integer, Optional rsListeLot As DAO.Recordset = Nothing) As Boolean
        If rsListeLot Is Nothing Then
            rsListeLot = bdd.OpenRecordset("select * from envoi_lot where env_code = " & Format(numLot, "0"))
        Else
            ' A supplied lot list is repositioned with FindFirst instead of being reopened;
            ' creerLotPJScor does the same.
            rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))

        End If

        Dim requeteFse As String
        requeteFse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"

        Dim RSFS As DAO.Recordset
        RSFS = bdd.OpenRecordset(requeteFse, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        RSFS.MoveFirst()

        While Not RSFS.EOF
            Dim dirFse = getBalScor(RSFS.Fields("SDES_CODE").Value)

            Dim listFsS As New Dictionary(Of String, DateTime)

            If IO.Directory.Exists(dirFse) Then
                For Each fichier As String In IO.Directory.EnumerateFiles(dirFse)

                    RSFS.Close()
                    Return True

                Next
            End If
            RSFS.MoveNext()
        End While
        RSFS.Close()
        Return False

    End Function


    ''' <summary>
    ''' Entry point for building a lot's attachment ZIPs. It loads every invoice into mFseList, sums
    ''' each invoice's files in its SCOR folder and counts how many parts the lot needs, then hands
    ''' over to creerLotPJSCOR_interne for part 0. It returns False without building when a single
    ''' invoice exceeds tailleMaxLot, and also when saving any ZIP failed.
    ''' </summary>
    Function creerLotPJScor(numLot As Integer, Optional rsListeLot As DAO.Recordset = Nothing) As Boolean

        InitialiserServiceDeStructure(New Structures_publiques_services.AppelTeleserviceStructure())

        tailleMaxLot = GetPrivateProfileInt("options", "tailleLotPJScor", 4000000, tcecini)

        mFseList.Clear()

        ' Only a list opened here is closed here; a caller's recordset stays open.
        Dim listeOuverteIci As Boolean = rsListeLot Is Nothing
        If rsListeLot Is Nothing Then
            rsListeLot = bdd.OpenRecordset("select * from envoi_lot where env_code = " & Format(numLot, "0"))
        Else
            rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))

        End If

        tailleLot = 0
        nombreDeParties = 1
        Dim requeteFse As String
        requeteFse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"

        Dim RSFS As DAO.Recordset
        RSFS = bdd.OpenRecordset(requeteFse, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        RSFS.MoveFirst()

        While Not RSFS.EOF
            Dim tmp As Integer = 0

            Dim database As DAO.Recordset = Nothing
            ' The reader may return a recordset it opened, which is closed here.
            mFse = FSE.LireFactureDansByNumFse(RSFS.Fields("SDES_CODE").Value, database)
            If database IsNot Nothing Then database.Close()

            mFseList.Add(RSFS.Fields("SDES_CODE").Value, mFse)



            Dim dirFse = getBalScor(RSFS.Fields("SDES_CODE").Value)

            Dim listFsS As New Dictionary(Of String, DateTime)

            If IO.Directory.Exists(dirFse) Then
                For Each fichier As String In IO.Directory.EnumerateFiles(dirFse)
                    Dim infoFileRecu As New System.IO.FileInfo(fichier)

                    ' This check counts all files, PAPIER ones included, which is at least what
                    ' creerElementDocuments counts later, so an invoice that passes here always
                    ' fits alone in a part.
                    tmp += infoFileRecu.Length

                    listFsS.Add(fichier, infoFileRecu.LastWriteTime)

                Next
            End If
            If tmp > tailleMaxLot Then

                Log("Impossible de générer le lot, taille des pièces jointes de la FSE " & RSFS.Fields("SDES_CODE").Value & " trop importante")
                RSFS.Close()
                If listeOuverteIci Then rsListeLot.Close()
                Return False
            End If
            tailleLot += tmp

            ' Parts are counted greedily: the invoice that overflows starts a new part whose total
            ' is its own size. This is the same rule creerElementDocuments uses to stop a part,
            ' but here all files are counted.
            If tailleLot > tailleMaxLot Then
                nombreDeParties += 1

                tailleLot = tmp
            End If

            RSFS.MoveNext()
        End While

        RSFS.Close()
        erreurLotPJScor = False
        creerLotPJSCOR_interne(numLot, rsListeLot)
        If listeOuverteIci Then rsListeLot.Close()

        Return Not erreurLotPJScor

    End Function

    ''' <summary>
    ''' Builds one part, then recurses for the next. It resets the per-part counters and opens or
    ''' creates the part's stockage_scor row. It resolves the destination address and certificate,
    ''' then writes the header, which encrypts the attachments. Finally it writes one SCANORDO file
    ''' per invoice of the part, zips the staging folder into the lot's SCORLOT folder and records
    ''' the result.
    ''' </summary>
    Sub creerLotPJSCOR_interne(numLot As Integer, ByRef rsListeLot As DAO.Recordset, Optional numPart As Integer = 0, Optional indexFse As Integer = 0)

        compteurScor += 1
        indexScanOrdo = 0
        nombreDePiecesJointes = 0
        tailleLot = 0
        referencesPiecesJointes = ""
        Dim RSInsertEnvoi As DAO.Recordset


        ' Part 0 reuses the lot's existing stockage_scor rows and must find at least one; the
        ' first row's ENV_CODE becomes idStockageScor. A later part inserts an empty row and takes
        ' the highest ENV_CODE as its own.
        If numPart = 0 Then
            RSInsertEnvoi = bdd.OpenRecordset("Select * From stockage_scor WHERE SSCOR_NO_LOT = " & numLot)
            idStockageScor = RSInsertEnvoi.Fields("ENV_CODE").Value
            RSInsertEnvoi.Edit()
        Else
            RSInsertEnvoi = bdd.OpenRecordset("Select * From stockage_scor")
            RSInsertEnvoi.AddNew()
            RSInsertEnvoi.Update()
            RSInsertEnvoi.Close()
            Dim db As Object = base_envoi.OpenRecordset("Select max(ENV_CODE) As [maxcode] from stockage_SCOR", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
            idStockageScor = zerosinull(db.Fields("maxcode"))
            db.Close()
            db = Nothing


            RSInsertEnvoi = bdd.OpenRecordset("Select * From stockage_scor WHERE ENV_CODE = " & idStockageScor)
            RSInsertEnvoi.Edit()
            RSInsertEnvoi.Fields("NB_TRANS").Value = 0
        End If



        Dim requeteFse As String
        requeteFse = "Select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"

        Dim RSFS As DAO.Recordset
        RSFS = bdd.OpenRecordset(requeteFse, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        RSFS.MoveFirst()

        Dim bal As String = ""
        If Not RSFS.EOF Then
            bal = getBalBase(RSFS)

            ' Moves to the first invoice of this part.
            For i = 0 To indexFse - 1
                RSFS.MoveNext()
            Next
        End If


        ' Characters 12 and 13 of this value give the destination region used below.
        Dim regroup As String = RSFS.Fields("SDES_REGROUP_LOT").Value


        Dim pString As String = Space(256)
        Dim Res As Integer
        Res = GetPrivateProfileString("reclamation", "codeRegion", "00", pString, 255, tcecini)

        Dim codeRegion As String = Left(pString, 2)

        ' The codeRegion from the reclamation section wins unless it is absent or "00"; in that
        ' case it is derived from the card's department, as in creerEmetteur.
        If codeRegion = "00" Then
            codeRegion = ChoixRegion.getRegionCodeDeDepartement(Left(bloc1cps.Fields(2), 2))
        End If

        Dim section As String = ""
        Dim IniFilePath As String = ""
        Teleservices.SMTPUtil.retrieveConnectionIniInfos(section, IniFilePath, situcps(situec).Fields(8), situcps(situec).Fields(9))

        Dim orgaSMTP As String = ""

        ' With useOct the part goes to the address configured in the ini section; otherwise the
        ' address is derived from the region and from the part's first invoice.
        If GetPrivateProfileInt(section, "useOct", 0, IniFilePath) = 1 Then

            pString = Space(255)

            Res = GetPrivateProfileString(section, "octAdresseDeDestination", "", pString, 255, IniFilePath)
            orgaSMTP = Left(pString, Res)

        Else
            'recup orgadest
            Dim orgaDest = mFseList(RSFS.Fields("SDES_CODE").Value).ident.orgadest


            'récupération de l'adresse destinataire
            Dim regiondest As String = Mid(regroup, 12, 2)
            orgaSMTP = TransRecupAdressDestScor(regiondest, orgaDest, codeRegion)

        End If

        'récupération adresse destinataire

        currentCertificat = getCertificatScor(orgaSMTP)

        ' Cleared here; creerEnteteScanOrdo sets the real folder before anything is written to it.
        dirZipScor = ""

        'trouver la region du lot

        RCCimpfds = Right$(rsListeLot.Fields("ENV_DESTINATAIRE").Value, 8)
        ' One UTC instant dates the header, the documents and the file names of this part.
        Dim date1 = DateTime.UtcNow
        'creation du dossier temporaire du zip

        Dim index As Integer = indexFse
        ' index starts equal to indexFse and comes back advanced by the number of invoices the
        ' header consumed; the loop below walks the same invoices and stops there.
        Dim nomPJentete As String = creerEnteteScanOrdo(date1, rsListeLot, numPart, index)


        While Not RSFS.EOF

            indexFse += 1

            Dim dirFse = getBalScor(RSFS.Fields("SDES_CODE").Value)

            ' This is the same condition as the Document test in creerElementDocuments (at least
            ' one signed file), so the D-NNN files line up with the header's links.
            If IO.Directory.Exists(dirFse) AndAlso getListFSScor(RSFS.Fields("SDES_CODE").Value).Any() Then
                indexScanOrdo += 1
                mFse = mFseList(RSFS.Fields("SDES_CODE").Value)
                creerScanOrdo(date1, RSFS)
            End If
            RSFS.MoveNext()

            If indexFse = index Then Exit While
        End While

        Dim needsupplementaryLot As Boolean = False
        ' Invoices remain after this part, so another part is needed: for a lot of 5 invoices
        ' whose first part consumed 3, the recursion starts at position 3.
        If index < RSFS.RecordCount Then
            needsupplementaryLot = True
        End If

        RSFS.Close()
        RSFS = Nothing


        ' If saving the ZIP fails, the row of part 0 is left as it was, a row added for a later
        ' part is removed, and no further part is built.
        Try

            ' Ionic.Zip adds the whole staging folder: the header XML plus the encrypted D- and P-
            ' files.
            Dim zip As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile()

            zip.AddDirectory(dirZipScor)

            ' Saved as <mailbox>/SCORLOT/<header name>.ZIP, the path envoyerLotPJScor reads back.
            zip.Save(bal & "/SCORLOT/" & nomPJentete & ".ZIP")

            zip.Dispose()
        Catch ex As Exception

            MsgBox(ex.Message)
            erreurLotPJScor = True
            RSInsertEnvoi.CancelUpdate()
            If numPart > 0 Then RSInsertEnvoi.Delete()
            RSInsertEnvoi.Close()
            Exit Sub
        End Try


        ' The row is marked ready to send, not yet acknowledged and not accepted.
        RSInsertEnvoi.Fields("SSCOR_NO_LOT").Value = numLot
        RSInsertEnvoi.Fields("SSCOR_ARL").Value = False
        RSInsertEnvoi.Fields("ENV_ACCEPTE").Value = False
        RSInsertEnvoi.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_AENVOYER


        ' nom du fichier
        RSInsertEnvoi.Fields("SSCOR_NOM_ENTETE").Value = nomPJentete


        RSInsertEnvoi.Fields("ENV_RSS_DEST").Value = Trim(orgaSMTP)

        RSInsertEnvoi.Fields("SSCOR_REFERENCES_PJ").Value = referencesPiecesJointes

        RSInsertEnvoi.Update()

        ' Part 0 opened every stockage_scor row of the lot, so the rows after the first belong to
        ' parts from an earlier build. They are deleted, and any following calls recreate the
        ' ones still needed. For later parts the recordset holds one row and this loop finds
        ' nothing.
        RSInsertEnvoi.MoveNext()
        ' Rows of earlier parts are deleted while walking forward from the updated row.
        While Not RSInsertEnvoi.EOF
            RSInsertEnvoi.Delete()
            RSInsertEnvoi.MoveNext()
        End While
        RSInsertEnvoi.Close()

        ' The recursion builds the remaining parts with the same rsListeLot and the advanced
        ' index; erreurLotPJScor reports a failure at any depth.
        If needsupplementaryLot Then
            creerLotPJSCOR_interne(numLot, rsListeLot, numPart + 1, index)

        End If
    End Sub

    ''' <summary>
    ''' Mails a built part: reads its ZIP from the emitter's SCORLOT folder, attaches it and sends
    ''' it to ENV_RSS_DEST. On success the row's transmission count is incremented, and the date,
    ''' the subject and the sent state are stored. traiterMessageDeServiceSCOR matches a reply
    ''' against that stored subject. The function returns False when sending fails or throws.
    ''' </summary>
    Function envoyerLotPJScor(ByRef rsScor As DAO.Recordset, nofact As String) As Boolean
        compteurScor += 1

        Dim smtpStrut As New Teleservices.SMTPUtil.appelSmtpStructure

        Dim dateEnvoi As DateTime = Now


        Try

            Teleservices.SMTPUtil.initialiserClientSMTPDeFISISV32_Ini()

            InitialiserServiceDeStructure(New Structures_publiques_services.AppelTeleserviceStructure())

            Dim FINESS As String = ""
            If moderemplacement = 1 Then
                If identremplace.Length = 9 Then
                    FINESS = identremplace
                Else
                    FINESS = identremplace & cleidentremplace
                End If
            Else
                FINESS = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
            End If


            Dim nomEnvoi As String = rsScor.Fields("SSCOR_NOM_ENTETE").Value

            Dim nomDecoupe = nomEnvoi.Split("-")


            ' The subject ends with the last hyphen segment of the header name, so
            ' "E-F-ENTSCANORDO-2016011810035600007" gives a subject ending in
            ' "/2016011810035600007".
            Dim objetMail = "SO213000/" & FINESS & "/" & nomDecoupe(nomDecoupe.Length - 1)

            Dim typeFichier As String = ""

            If carte_de_test Then
                typeFichier = "ORDOTEST/SEH"
            Else
                typeFichier = "ORDO/SEH"
            End If

            smtpStrut.nomCertificat = ""
            smtpStrut.adresseDestinataire = rsScor.Fields("ENV_RSS_DEST").Value
            smtpStrut.sujetMessage = objetMail
            smtpStrut.typeFichier = typeFichier
            smtpStrut.piecesJointes = New List(Of Teleservices.accesMSSante.pieceJointe)

            ' nofact is used as an emitter number to find the mailbox; the path matches where the
            ' ZIP was saved only when it resolves to the same mailbox as the invoices'
            ' SDES_NO_EMETTEUR.
            Dim CurrentStream = System.IO.File.Open(getBalBaseFromNoPS(nofact) + "/SCORLOT/" + rsScor.Fields("SSCOR_NOM_ENTETE").Value & ".ZIP", IO.FileMode.Open)

            Dim pj As New Teleservices.accesMSSante.pieceJointe
            pj.nomPiece = rsScor.Fields("SSCOR_NOM_ENTETE").Value & ".zip"
            pj.contenu = GetBytesFromStream(CurrentStream)

            CurrentStream.Close()
            smtpStrut.piecesJointes.Add(pj)

            If Teleservices.SMTPUtil.envoyerSMTP(smtpStrut, True, True) Then

                trans_nblotsPJ += 1


                rsScor.Edit()
                ' NB_TRANS above 1 makes later rejections go to manual handling instead of
                ' rebuilding or resending.
                rsScor.Fields("NB_TRANS").Value += 1
                rsScor.Fields("SSCOR_DATE").Value = dateEnvoi
                rsScor.Fields("ENV_RSS_SUJET").Value = smtpStrut.sujetMessage
                rsScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ENVOYE

                rsScor.Update()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the current lot list row after confirmation. A lot already prepared for transmission
    ''' (ENVOIEC state with a file name) cannot be deleted. The deletion runs inside a DAO
    ''' transaction that is rolled back on error.
    ''' </summary>
    Function supprimerLotScor(numLot As Integer, ByRef rsListeLot As DAO.Recordset, poserQuestion As Boolean) As Boolean
        rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))
        If rsListeLot.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ENVOIEC And Len(NullDonneVide(rsListeLot.Fields("ENV_FICHIER"))) > 0 Then
            MsgBox("TransCAM a déjà préparé la télétransmission de ce lot de Pièces jointes. Il vous est impossible de le supprimer.", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If
        Dim rep As Object = MsgBoxResult.Yes


        ' Both branches ask the same question; without poserQuestion, rep stays Yes and the lot is
        ' deleted without asking.
        If rsListeLot.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARLRECU And rsListeLot.Fields("ENV_ACCEPTE").Value = True Then

            If poserQuestion Then
                rep = MsgBox("Vous allez supprimer le lot de Pièces jointes N° " & rsListeLot.Fields("ENV_CODE").Value & vbCr & vbLf & vbCr & vbLf & "Etes-vous sûr de vouloir continuer ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "TransCAM")

            End If
        Else
            If poserQuestion Then
                rep = MsgBox("Vous allez supprimer le lot de Pièces jointes N° " & rsListeLot.Fields("ENV_CODE").Value & vbCr & vbLf & vbCr & vbLf & "Etes-vous sûr de vouloir continuer ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "TransCAM")
            Else
                rep = MsgBoxResult.Yes
            End If
        End If


        If rep = MsgBoxResult.Yes Then

            ' Deletion is wrapped in a transaction so that a failing Delete leaves the database
            ' unchanged and returns False.
            Teleservices.UpgradeSupport.DAODBEngine_definst.BeginTrans()
            Try

                rsListeLot.Delete()

            Catch ex As Exception
                Teleservices.UpgradeSupport.DAODBEngine_definst.Rollback()
                erreur("")
                Return False


            End Try

            Teleservices.UpgradeSupport.DAODBEngine_definst.CommitTrans()
            Return True

        Else
            Return False

        End If

    End Function


    'Fonction permettant de récupérer la bal lot Scor
    ''  returns : le chemin de la BAL
    Function getBalLotScor(ByRef rsFSE As DAO.Recordset, numLot As Integer) As String
        ' Lot 35 gives <mailbox>/SCORLOT/35, the staging folder of part 0.
        getBalLotScor = getBalBase(rsFSE) + "/SCORLOT/" & numLot
    End Function


    ''' <summary>
    ''' The mailbox root comes from the balpath option, which has a default; a trailing backslash is
    ''' added if missing, then the emitter's mailbox folder is appended.
    ''' </summary>
    Function getBalBaseFromNoPS(nocps As String) As String
        Dim pString As String = Space(255)
        Dim Chemin As String
        Dim res As Object


        res = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", pString, 255, tcecini)

        Chemin = Trim(Left(pString, CInt(res)))
        If Right(Chemin, 1) <> "\" Then Chemin = Chemin & "\"
        Return Chemin & TransGetRacineBAL(nocps, 1)

    End Function

    Function getBalBase(ByRef rsFSE As DAO.Recordset) As String
        Return getBalBaseFromNoPS(rsFSE.Fields("SDES_NO_EMETTEUR").Value)
    End Function

    ''' <summary>
    ''' Per-invoice attachment folder &lt;mailbox&gt;\SCOR\&lt;invoice&gt;. An unknown invoice shows
    ''' a message and returns "", and callers then find no folder and no files.
    ''' </summary>
    Function getBalScor(_numFse As Integer, Optional creerRepertoire As Boolean = False) As String
        Dim rsFacture As DAO.Recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & _numFse)


        If rsFacture.EOF Then
            MessageBox.Show("FSE inconnue")
            rsFacture.Close()
            Return ""
        End If

        Dim BalBase = getBalBase(rsFacture)

        rsFacture.Close()

        Dim BalScor = BalBase & "\SCOR\" & _numFse

        If creerRepertoire AndAlso Not IO.Directory.Exists(BalScor) Then
            IO.Directory.CreateDirectory(BalScor)
        End If

        Return BalScor

    End Function

    ''' <summary>
    ''' Signed attachments of an invoice, oldest first; PAPIER files and names without an underscore
    ''' are left out. The size of each listed file is also added to tailleLot.
    ''' </summary>
    Function getListFSScor(noFse As Integer) As IOrderedEnumerable(Of KeyValuePair(Of String, DateTime))

        Dim dirFse = getBalScor(noFse)

        Dim listFsS As New Dictionary(Of String, DateTime)
        Dim listFsP As New Dictionary(Of String, DateTime)

        If IO.Directory.Exists(dirFse) Then
            For Each fichier As String In IO.Directory.EnumerateFiles(dirFse)

                Dim type As String() = (IO.Path.GetFileName(fichier)).Split("_")
                If type.Length > 1 Then
                    Dim nature As String = type(0)
                    Dim infoFileRecu As New System.IO.FileInfo(fichier)
                    If (nature = "PAPIER") Then
                        listFsP.Add(fichier, infoFileRecu.LastWriteTime)
                    Else

                        tailleLot += infoFileRecu.Length
                        listFsS.Add(fichier, infoFileRecu.LastWriteTime)
                    End If

                End If
            Next
        End If

        Return listFsS.OrderBy(Function(x) x.Value)

    End Function

    ''' <summary>
    ''' Reads a received ARL ZIP. It finds the D-ARLSCANORDO XML entry, reads the ARL header
    ''' diagnosis and the per-document diagnoses, records a reception row and an ARL row, and
    ''' updates the matching stockage_scor row. Nothing is recorded unless an ARL root element was
    ''' found.
    ''' </summary>
    Sub TraiterARLScor(ByRef rsarl As DAO.Recordset, ByRef rsARL2 As DAO.Recordset, _
                       ByVal pFile As String, ByVal pCodeBal As String, ByVal pPathName As String)
        Dim listeRetour As New List(Of DiagDocument)

        Dim ArlOk As Boolean = False

        Dim libelleTraitement As String = ""
        Dim cause As String = ""
        Dim typeRetour As String = "R"
        Dim DateRetour As DateTime = Date.Now
        Dim nolot As Integer = 0
        Dim identification As String = ""


        ' The file stream and the archive are released in the Finally block, whether or not
        ' parsing succeeds.
        Dim ms As FileStream = New FileStream(pPathName, FileMode.Open)
        Dim archive As ZipArchive = Nothing
        Try
        archive = New ZipArchive(ms, ZipArchiveMode.Read)

        For Each entry As ZipArchiveEntry In archive.Entries
            If entry.Name.ToUpper.Contains("ENTARLSCANORDO") Then

                Dim flux As Stream = entry.Open
                Dim reader As New MemoryStream


                reader.SetLength(entry.Length)


                CopyTo(flux, reader)
                reader.Position = 0

                reader.Position = 0
                reader.Close()
                flux.Close()

            End If
        Next

        libelleTraitement = ""
        cause = ""
        typeRetour = "R"
        DateRetour = Date.Now
        nolot = 0
        identification = ""

        For Each entry As ZipArchiveEntry In archive.Entries
            Dim begin As String = "D-ARLSCANORDO"
            ' Under Option Compare Text the prefix test ignores case; the extension is lowercased
            ' explicitly.
            If Left(entry.Name, begin.Length) = begin And System.IO.Path.GetExtension(entry.Name).ToLower = ".xml" Then
                Dim flux As Stream = entry.Open
                Dim reader As New MemoryStream


                reader.SetLength(entry.Length)


                CopyTo(flux, reader)
                reader.Position = 0

                reader.Position = 0
                Dim xmldoc As New XmlDocument
                xmldoc.Load(reader)

                ' Only the document's ARL root is processed, and within it only the DiagEntete
                ' children are read.
                For Each entete As XmlNode In xmldoc.ChildNodes
                    If entete.LocalName = "ARL" Then
                        libelleTraitement = ""

                        For Each element As XmlNode In entete.ChildNodes
                            If element.LocalName = "DiagEntete" Then
                                For Each enteteSansDoc As XmlNode In element.ChildNodes
                                    If enteteSansDoc.LocalName = "Identification" Then
                                        identification = enteteSansDoc.InnerText

                                    ElseIf enteteSansDoc.LocalName = "Temps" Then
                                        ' Parsed with the same pattern creerEnteteScanOrdo writes,
                                        ' so T and Z are literal characters.
                                        DateRetour = Date.ParseExact(enteteSansDoc.InnerText, "yyyy-MM-ddTHH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture)

                                    ElseIf enteteSansDoc.LocalName = "Trace" Then
                                        For Each trace As XmlNode In enteteSansDoc.ChildNodes
                                            If trace.LocalName = "Archive" Then
                                                ' nolot receives the number creerEnteteScanOrdo
                                                ' wrote from ENV_ARL_NO_LOT.
                                                nolot = trace.InnerText
                                            End If
                                        Next
                                    ElseIf enteteSansDoc.LocalName = "Diagnostic" Then
                                        For Each diag As XmlNode In enteteSansDoc.ChildNodes
                                            If diag.LocalName = "Cause" Then
                                                cause = diag.InnerText
                                            ElseIf diag.LocalName = "Libelle" Then
                                                ' The label is prefixed with the cause read so far,
                                                ' so a Cause node must come before Libelle; an Etat
                                                ' node also replaces the label with cause:Etat.
                                                libelleTraitement = cause + ":" + diag.InnerText
                                            ElseIf diag.LocalName = "Etat" Then
                                                ' typeRetour keeps its "R" default when no Etat is
                                                ' present, so such an ARL is handled as a rejection.
                                                typeRetour = diag.InnerText

                                                libelleTraitement = cause + ":" + diag.InnerText
                                            End If
                                        Next

                                    ElseIf enteteSansDoc.LocalName = "DiagDocument" Then

                                        Dim retour As New DiagDocument
                                        For Each noeudDiagDocument As XmlNode In enteteSansDoc.ChildNodes


                                            If noeudDiagDocument.LocalName = "Diagnostic" Then
                                                For Each diag As XmlNode In noeudDiagDocument.ChildNodes
                                                    If diag.LocalName = "Cause" Then
                                                        retour.Cause = diag.InnerText
                                                    ElseIf diag.LocalName = "Libelle" Then

                                                        retour.Libelle = diag.InnerText
                                                    ElseIf diag.LocalName = "Etat" Then

                                                        retour.etat = diag.InnerText

                                                    End If
                                                Next
                                            ElseIf noeudDiagDocument.LocalName = "Mindex" Then
                                                For Each mindex As XmlNode In noeudDiagDocument.ChildNodes
                                                    If mindex.LocalName = "Identification" Then
                                                        retour.numDocument = mindex.InnerText

                                                    ElseIf mindex.LocalName = "Temps" Then
                                                        retour.dateRetour = Date.ParseExact(mindex.InnerText, "yyyy-MM-ddTHH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture)

                                                    ElseIf mindex.LocalName = "Archive" Then
                                                        ' The nine-digit Archive value converts to the
                                                        ' invoice number.
                                                        retour.noFSE = mindex.InnerText
                                                    End If
                                                Next
                                            End If

                                        Next

                                        listeRetour.Add(retour)

                                    End If

                                Next

                            End If
                        Next
                        ArlOk = True


                    End If
                Next
                reader.Close()
                flux.Close()
            End If
        Next

        Finally
        If archive IsNot Nothing Then archive.Dispose()
        archive = Nothing
        ms.Close()
        ms = Nothing
        End Try

        Dim valRetourARL As Integer = 0
        If ArlOk = True Then
            valRetourARL = valRetourARL + 1

            ' The reception row is written and then re-read as the last record so that its
            ' generated REC_CODE can be linked from the ARL row.
            rsarl.AddNew()
            'Il faut récupérer la valeur du code généré automatiquement.
            rsarl.Fields("REC_CODEBAL").Value = pCodeBal
            rsarl.Fields("REC_NOM_FICHIER").Value = pFile
            rsarl.Fields("REC_CHEMIN_FICHIER").Value = pPathName
            rsarl.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
            rsarl.Update()
            rsarl.MoveLast()


            'Ajout d'un lot d'ARL
            rsARL2.AddNew()
            rsARL2.Update()
            rsARL2.MoveLast()

            'Récupération de la plus grande valeur de l'identifiant automatique :
            rsARL2.Edit()
            Dim codeARL As Integer = rsARL2.Fields("ARL_CODE").Value
            rsARL2.Fields("ARL_CODE_RECEPTION").Value = rsarl.Fields("REC_CODE").Value
            rsARL2.Fields("ARL_NUMERO").Value = 0
            rsARL2.Fields("ARL_DATE_CREATION").Value = Date.Now
            rsARL2.Fields("ARL_TYPE_EMETTEUR").Value = 99
            rsARL2.Fields("ARL_NO_LOT").Value = nolot
            rsARL2.Fields("ARL_DATE_RECEPT").Value = DateRetour
            rsARL2.Fields("ARL_CODE_TRAIT").Value = typeRetour

            ' The Identification has the form FINESS-<timestamp><counter>, from which the header
            ' name is rebuilt: "F-2016011810035600007" gives
            ' "E-F-ENTSCANORDO-2016011810035600007".
            Dim identificationSplited = identification.Split("-")
            Dim ident = identificationSplited(0)
            Dim dat As String = ""
            If identificationSplited.Length > 1 Then
                dat = identificationSplited(1)
            End If

            Dim nomEntete As String = "E-" & identificationSplited(0) & "-ENTSCANORDO-" & identificationSplited(1)

            Dim rsstockageScor As DAO.Recordset = bdd.OpenRecordset("Select * FROM Stockage_Scor WHERE SSCOR_NOM_ENTETE = '" & nomEntete.Replace("'", "''") & "'")

            ' When no part matches, the header name is put at the top of the label, so the ARL row
            ' still shows which part it concerned.
            If rsstockageScor.EOF Then
                libelleTraitement = nomEntete & vbCrLf & libelleTraitement
            Else

                rsstockageScor.Edit()
                rsstockageScor.Fields("ENV_DATE_ARL").Value = DateRetour
                rsstockageScor.Fields("SSCOR_ENV_CODE_ARL").Value = codeARL


                ' A rejection is dispatched on its cause. The first and third groups rebuild the
                ' part, or ask for manual handling once it has been sent more than once. The
                ' second group sends it again as it is. The third group and any unlisted cause
                ' also report the rejected documents through gererErreurLot, and an unlisted cause
                ' leaves ENV_ETAT unchanged. Causes are compared as text except in the range test,
                ' which converts them to numbers.
                If typeRetour = "R" Then

                    If cause = "5020" Or cause = "5030" Or cause = "5050" Or cause = "5060" Then

                        If rsstockageScor.Fields("NB_TRANS").Value > 1 Then
                            rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT

                        Else
                            rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER

                        End If


                    ElseIf cause = "1010" Or cause = "1020" Or cause = "1030" Or cause = "1031" Or cause = "1040" Or cause = "1050" Or cause = "1060" Or cause = "1061" Or cause = "1062" Or cause = "1063" Or cause = "1064" Or cause = "1070" Or cause = "1080" Or cause = "1082" Or cause = "9999" Then

                        rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_AENVOYER


                    ElseIf (cause >= 5100 And cause <= 5200 And cause <> 5150) Or cause = 5999 Then

                        If rsstockageScor.Fields("NB_TRANS").Value > 1 Then
                            rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT

                        Else
                            rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER

                        End If
                        gererErreurLot(nolot, libelleTraitement, listeRetour)

                    Else
                        gererErreurLot(nolot, libelleTraitement, listeRetour)
                    End If
                Else
                    ' A non-rejection marks the ARL as received, and "A" also accepts the part.
                    rsstockageScor.Fields("SSCOR_ARL").Value = True

                    If typeRetour = "A" Then
                        rsstockageScor.Fields("ENV_ACCEPTE").Value = True
                        rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARLRECU
                        rsstockageScor.Fields("ENV_DATE_ARL").Value = DateRetour

                    ElseIf typeRetour = "R" Then
                        rsstockageScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER
                        rsstockageScor.Fields("ENV_DATE_ARL").Value = DateRetour

                    End If

                End If
                rsstockageScor.Update()


            End If



            ' The label is cut to 80 characters.
            rsARL2.Fields("ARL_LIBELLE_TRAIT").Value = Left(libelleTraitement, 80)
            rsARL2.Update()

            rsstockageScor.Close()



        End If

    End Sub

    ''' <summary>
    ''' Reports a rejected ARL. It finds the lot list row whose ENV_ARL_NO_LOT equals the number
    ''' echoed in the ARL, marks each invoice of a rejected document as waiting for attachments, and
    ''' raises a processing error whose label is extended with each rejected document's label.
    ''' Nothing happens when no lot row matches.
    ''' </summary>
    Sub gererErreurLot(ByVal noLot As Integer, ByVal libelleErreur As String, ByRef listeRetour As List(Of DiagDocument))
        Dim rs As DAO.Recordset

        rs = bdd.OpenRecordset("select * from ENVOI_LOT where ENV_ARL_NO_LOT = " & noLot)


        If Not rs.EOF Then
            For i = 0 To listeRetour.Count - 1
                If listeRetour.Item(i).etat = "R" Then
                    libelleErreur = libelleErreur & vbCrLf & listeRetour.Item(i).Libelle

                    Dim rsfse As DAO.Recordset

                    rsfse = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & listeRetour.Item(i).noFSE)


                    Dim listFS As Object

                    listFS = getListFSScor(listeRetour.Item(i).noFSE)


                    rsfse.Edit()
                    rsfse.Fields("SDES_EN_ATTENTE_PJ").Value = True
                    rsfse.Update()
                    rsfse.Close()
                End If
            Next

            Call TransGenererErreurTraitement(noLot, rs.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif SCOR", _
                                              libelleErreur, Nothing, Nothing, Nothing, "", "", "")
        End If

        rs.Close()


    End Sub


    ''' <summary>
    ''' Handles a service reply whose subject carries '/'-separated fields: the FINESS after the
    ''' first separator, a lot field between the second and the last, and an error code after the
    ''' last. Without replyTo, the code is written to pNewFile and the parts sent in the 30 minutes
    ''' before the lot field's timestamp are searched. With replyTo, the part whose stored subject
    ''' equals it is searched. The first matching part whose lot belongs to that FINESS is updated,
    ''' then the reply is shown.
    ''' </summary>
    Sub traiterMessageDeServiceSCOR(bodystr As String, subject As String, pNewFile As String, replyTo As String)
        subject = subject.Replace("\", "/")

        Dim separateur_de_nofse As String = "/"

        Dim indexpremierseparateur As Short = subject.IndexOf(separateur_de_nofse)
        Dim indexSecondSeparateur As Short = subject.IndexOf(separateur_de_nofse, indexpremierseparateur + 1)

        Dim indexDernierSeparateur As Short = subject.LastIndexOfAny(separateur_de_nofse)


        ' The subject "X/F/2016011810035600007/1020" gives FINESSEJ "F", lot field
        ' "2016011810035600007" and code "1020".
        Dim FINESSEJ As String = subject.Substring(indexpremierseparateur + 1, indexSecondSeparateur - indexpremierseparateur - 1)
        Dim codeArl As String = subject.Substring(indexDernierSeparateur + 1, subject.Length - indexDernierSeparateur - 1)

        Dim rs As DAO.Recordset
        If replyTo.Length = 0 Then

            Dim numLot As String = subject.Substring(indexSecondSeparateur + 1, indexDernierSeparateur - indexSecondSeparateur - 1)

            WritePrivateProfileString("TransCAM", "Erreur", codeArl, pNewFile)

            ' The first 14 characters of the lot field are read as the send timestamp.
            Dim heure = Date.ParseExact(numLot.Substring(0, 14), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture)

            Dim deltaHeure = heure.AddMinutes(-30)
            ' The window excludes both ends and lists the newest sends first.
            Dim requeteScor As String = "SELECT * From STOCKAGE_SCOR Where (SSCOR_DATE > #" + deltaHeure.ToString("yyyy-MM-dd HH:mm:ss") + "# AND " + "SSCOR_DATE < #" + heure.ToString("yyyy-MM-dd HH:mm:ss") + "#) ORDER BY SSCOR_DATE DESC"
            rs = bdd.OpenRecordset(requeteScor)

        Else


            ' The subject stored by envoyerLotPJScor is matched exactly, newest send first.
            Dim requeteScor As String = "SELECT * From STOCKAGE_SCOR Where (ENV_RSS_SUJET = '" & replyTo.Replace("'", "''") & "') ORDER BY SSCOR_DATE DESC"
            rs = bdd.OpenRecordset(requeteScor)
        End If

        Dim nolot As Integer = 0
        Dim dateVal As Date = Nothing
        While Not rs.EOF
            nolot = rs.Fields("SSCOR_NO_LOT").Value
            Dim rsPS = bdd.OpenRecordset("SELECT ENV_NO_EMETTEUR FROM ENVOI_LOT WHERE ENV_CODE = " & nolot)
            If Not rsPS.EOF Then

                ' A FINESS that is not nine characters long matches any emitter.
                If rsPS.Fields("ENV_NO_EMETTEUR").Value = FINESSEJ Or FINESSEJ.Length <> 9 Then
                    ' Code 5030 ends the search at the matching part without changing its state.
                    If codeArl <> "5030" Then

                        Dim env_code As Integer = rs.Fields("ENV_CODE").Value
                        dateVal = rs.Fields("SSCOR_DATE").Value

                        rs.Edit()

                        If codeArl = "5020" Or codeArl = "5050" Or codeArl = "5060" Then

                            If rs.Fields("NB_TRANS").Value > 1 Then
                                rs.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                            Else
                                rs.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER
                            End If
                        ElseIf Left(codeArl, 2) = "10" Then
                            If rs.Fields("NB_TRANS").Value > 1 Then
                                rs.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                            Else
                                rs.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_AENVOYER
                            End If
                        End If
                        rs.Update()
                    End If
                    rsPS.Close()
                    Exit While
                End If
            End If
            rsPS.Close()
            rs.MoveNext()
        End While
        rs.Close()


        Dim message As String = "Retour SCOR = " & bodystr

        If nolot > 0 Then
            message += vbCrLf & "Pour le lot " & nolot & " envoyé le " & dateVal
        End If


        MsgBox(message)

    End Sub
    ''' <summary>
    ''' Builds the ZIPs of every lot of the emitter (the replaced practitioner in replacement mode)
    ''' whose stockage_scor state is 8, ordered by mailbox and file. A lot that fails to build does
    ''' not stop the others, and False is returned only on an exception.
    ''' </summary>
    Public Function INTERNETConstituerSCOR(ByRef nocps As String, ByRef bJeCause As Short) As Boolean
        Try
            Dim SQLquery As Object
            Dim numPs As String
            If moderemplacement = 1 Then
                numPs = identremplace + cleidentremplace
            Else
                numPs = nocps

            End If

            SQLquery = "Select DISTINCT SSCOR_NO_LOT From STOCKAGE_SCOR INNER JOIN ENVOI_LOT On STOCKAGE_SCOR.SSCOR_NO_LOT = ENVOI_LOT.ENV_CODE Where (ENVOI_LOT.ENV_NO_EMETTEUR = '" + numPs + "') And ((STOCKAGE_SCOR.ENV_ETAT = 8)) order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER"
            rs = base_envoi.OpenRecordset(SQLquery, DAO.RecordsetTypeEnum.dbOpenDynaset, structures_publiques_generales.dbOptions)


            If Not rs.EOF Then
                ' MoveLast makes RecordCount complete for the log line.
                rs.MoveLast()
                Log("Nombre théorique de fichiers à envoyer : " + CStr(rs.RecordCount))

                rs.MoveFirst()
                While Not rs.EOF

                    creerLotPJScor(rs.Fields("SSCOR_NO_LOT").Value, Nothing)

                    rs.MoveNext()
                End While
            End If
            rs.Close()
            Return True
        Catch e As Exception
            Log("erreur pendant la transmission SCOR : " + e.Message + vbCrLf + e.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends every part of the emitter with state 1. Outside agreement mode, test cards and the
    ''' EnvoiDirectScor option, the lot itself must also be accepted. It stops and returns False at
    ''' the first part that fails to send.
    ''' </summary>
    Public Function INTERNETEnvoyerSCOR(ByRef nocps As String, ByRef bJeCause As Short) As Boolean

        Try
            Dim SQLquery As Object
            Dim numPs As String
            If moderemplacement = 1 Then
                numPs = identremplace + cleidentremplace
            Else
                numPs = nocps

            End If

            SQLquery = "SELECT STOCKAGE_SCOR.ENV_CODE, STOCKAGE_SCOR.ENV_ETAT,STOCKAGE_SCOR.SSCOR_DATE, " & _
                   "STOCKAGE_SCOR.SSCOR_NOM_ENTETE,STOCKAGE_SCOR.SSCOR_NO_LOT,STOCKAGE_SCOR.ENV_RSS_SUJET,STOCKAGE_SCOR.ENV_RSS_DEST,STOCKAGE_SCOR.NB_TRANS,ENVOI_LOT.ENV_DATE_ENVOI " & _
                     "From STOCKAGE_SCOR " & _
                                 "INNER JOIN ENVOI_LOT ON STOCKAGE_SCOR.SSCOR_NO_LOT = ENVOI_LOT.ENV_CODE" & _
                                 " Where (ENVOI_LOT.ENV_NO_EMETTEUR = '" & numPs & "') And (STOCKAGE_SCOR.ENV_ETAT = 1)"

            ' Reads EnvoiDirectScor, which lifts the acceptance requirement below.
            Dim envoyerDirectScor As Integer = GetPrivateProfileInt("general", "EnvoiDirectScor", 0, tcecini)

            If Not (encoursagrement = 1 Or carte_de_test = True Or envoyerDirectScor = 1) Then
                SQLquery = SQLquery & " AND (ENVOI_LOT.ENV_ACCEPTE = true)"
            End If

            rs = base_envoi.OpenRecordset(SQLquery, DAO.RecordsetTypeEnum.dbOpenDynaset, structures_publiques_generales.dbOptions)

            If Not rs.EOF Then
                rs.MoveLast()
                Log("Nombre théorique de fichiers à envoyer : " + CStr(rs.RecordCount))

                rs.MoveFirst()
                While Not rs.EOF

                    ' nocps is passed as the emitter number used to locate the ZIP.
                    If Not envoyerLotPJScor(rs, nocps) Then

                        rs.Close()
                        Return False
                    End If

                    rs.MoveNext()
                End While
            End If
            rs.Close()
            Return True
        Catch e As Exception
            Log("erreur pendant la transmission SCOR : " + e.Message + vbCrLf + e.StackTrace)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Tells whether a paper copy of a type G or S invoice is still needed. It returns True when
    ''' the invoice has no SCOR folder or no invoice PDF in it. It returns False when such a PDF
    ''' exists, for unknown invoices and for other types.
    ''' </summary>
    Function neccessiteCopieFSEPapierDegradeScor(noFse As Integer) As Boolean
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & noFse)
        If rs.EOF Then
            rs.Close()
            Return False
        End If

        If rs.Fields("SDES_TYPE_FSE").Value <> "G" And rs.Fields("SDES_TYPE_FSE").Value <> "S" Then

            rs.Close()
            Return False
        End If

        Dim dosierFSE = getBalBase(rs) & "\SCOR\" & noFse


        If Not IO.Directory.Exists(dosierFSE) Then
            rs.Close()

            Return True
        End If

        Dim infos As structures_publiques_generales.infoPraticien = teleservices_librairie.getInfosPraticien(rs.Fields("SDES_CODE_PRATICIEN").Value)

        Dim typeFSE As String = ""


        ' These specialties expect an FSNC PDF and all others an FSDE PDF;
        ' getStatutPJScorSpecialite uses the same list.
        If infos.specialite = "24" Or infos.specialite = "86" Or infos.specialite = "26" Or infos.specialite = "21" Or infos.specialite = "27" Or infos.specialite = "28" Or infos.specialite = "29" Then
            typeFSE = "FSNC"
        Else
            typeFSE = "FSDE"


        End If

        Dim allFs As Object = IO.Directory.GetFiles(dosierFSE, "*" & typeFSE & "_*.pdf")

        Dim FSnotPrint = False

        If allFs.Length > 0 Then
            If allFs(0) IsNot Nothing Then
                FSnotPrint = True
            End If
        End If


        If FSnotPrint Then
            rs.Close()

            Return False
        Else
            rs.Close()

            Return True
        End If
    End Function

    ''' <summary>
    ''' PJ_ERREUR is returned only by getStatutPjScorFSE, for an unknown invoice.
    ''' </summary>
    Public Enum StatutPJSCOR
        PJ_ERREUR = -1
        PJ_NON_NECESSAIRES = 0
        PJ_NON_PRESENTES = 1
        PJ_PARTIELLEMENT_PRESENTES = 2
        PJ_PRESENTES = 3
    End Enum


    ''' <summary>
    ''' Decides the attachment status from the practitioner specialty, the billed acts and the
    ''' invoice type, by looking for PDF files whose name contains a nature tag followed by an
    ''' underscore. Specialties 24 and 86 need a DSIP file when the acts contain AIS and an ORDN
    ''' file otherwise. Specialties 26, 21, 27, 28 and 29 need an ORDN file, except 21 with
    ''' necessitePrescription 2; other specialties need none. A type G invoice also needs an invoice
    ''' PDF, and the two results are combined.
    ''' </summary>
    Function getStatutPJScorSpecialite(specialite As String, actes As String, type_fse As String, pBal_SCOR As String, Optional necessitePrescription As Integer = 0) As StatutPJSCOR
        Dim statutPJScor As StatutPJSCOR = StatutPJSCOR.PJ_NON_NECESSAIRES
        Dim listPJ(0) As String
        If specialite = "24" Or specialite = "86" Then

            ' String.Contains is case-sensitive, unlike the = comparisons under Option Compare
            ' Text.
            If (actes.Contains("AIS")) Then
                If IO.Directory.Exists(pBal_SCOR) Then
                    listPJ = IO.Directory.GetFiles(pBal_SCOR, "*DSIP_*.pdf")
                    If listPJ.Length > 0 Then
                        statutPJScor = StatutPJSCOR.PJ_PRESENTES
                    Else

                        statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES
                    End If
                Else

                    statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES
                End If
            Else

                If IO.Directory.Exists(pBal_SCOR) Then
                    listPJ = IO.Directory.GetFiles(pBal_SCOR, "*ORDN_*.pdf")
                    If listPJ.Length > 0 Then

                        statutPJScor = StatutPJSCOR.PJ_PRESENTES
                    Else
                        statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES

                    End If
                Else

                    statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES
                End If
            End If

        ElseIf (specialite = "26") Or (specialite = "21") Or (specialite = "27") Or (specialite = "28") Or (specialite = "29") Then
            If specialite = "21" And necessitePrescription = 2 Then
                statutPJScor = StatutPJSCOR.PJ_PRESENTES
            Else
                If IO.Directory.Exists(pBal_SCOR) Then
                    listPJ = IO.Directory.GetFiles(pBal_SCOR, "*ORDN_*.pdf")
                    If listPJ.Length > 0 Then

                        statutPJScor = StatutPJSCOR.PJ_PRESENTES

                    Else

                        statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES
                    End If
                Else
                    statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES

                End If
            End If

        End If

        If type_fse = "G" Then

            Dim typeFSE As String = ""

            If specialite = "24" Or specialite = "86" Or specialite = "26" Or specialite = "21" Or specialite = "27" Or specialite = "28" Or specialite = "29" Then
                typeFSE = "FSNC"
            Else
                typeFSE = "FSDE"

            End If
            ' The array is declared with one empty element, so when the folder is missing Length
            ' is still 1 and the IsNot Nothing test is what detects absence.
            Dim allFs(0) As String

            If IO.Directory.Exists(pBal_SCOR) Then
                allFs = IO.Directory.GetFiles(pBal_SCOR, "*" & typeFSE & "_*.pdf")
            End If

            Dim FSnotPrint = False
            If allFs.Length > 0 Then
                If allFs(0) IsNot Nothing Then
                    FSnotPrint = True
                End If
            End If

            ' For type G, having the invoice PDF turns missing into partial, and not-needed or
            ' present into present. Without it, present becomes partial and not-needed becomes
            ' missing. Specialty 26 with an ORDN file but no FSNC file gives present, then
            ' partial.
            If FSnotPrint Then
                If statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES Then
                    statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES
                ElseIf statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES Then
                    statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES
                Else
                    statutPJScor = StatutPJSCOR.PJ_PRESENTES
                End If

            Else

                If statutPJScor = StatutPJSCOR.PJ_PRESENTES Then
                    statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES
                ElseIf statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES Then
                    statutPJScor = StatutPJSCOR.PJ_PARTIELLEMENT_PRESENTES
                Else
                    statutPJScor = StatutPJSCOR.PJ_NON_PRESENTES
                End If
            End If


        End If

        ' When nothing is required, any file in the folder makes the status present.
        If statutPJScor = StatutPJSCOR.PJ_NON_NECESSAIRES Then

            Dim allpj(0) As String

            If IO.Directory.Exists(pBal_SCOR) Then
                allpj = IO.Directory.GetFiles(pBal_SCOR, "*")
            End If

            Dim PJprint = False
            If allpj.Length > 0 Then
                If allpj(0) IsNot Nothing Then
                    PJprint = True
                End If
            End If

            If PJprint Then
                statutPJScor = StatutPJSCOR.PJ_PRESENTES
            End If

        End If

        Return statutPJScor
    End Function

#Region "pj"


    ''' <summary>
    ''' Called after attachments are added to an invoice. It flags the invoice as using SCOR and
    ''' clears its waiting flag once all required attachments are present. If the invoice already
    ''' belongs to a lot, it rebuilds the lot's ZIPs, first creating the stockage_scor row when the
    ''' lot has none.
    ''' </summary>
    Sub ajouterPieceJointeScor(noFse As Integer)
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & noFse)
        If rs.EOF Then
            rs.Close()
            Exit Sub
        End If


        Try
            Dim infos As structures_publiques_generales.infoPraticien = teleservices_librairie.getInfosPraticien(rs.Fields("SDES_CODE_PRATICIEN").Value)

            rs.Edit()
            rs.Fields("SDES_AVEC_SCOR").Value = True

            ' The status reads the files on disk, so it reflects the attachments already saved in
            ' the folder.
            Dim statut As StatutPJSCOR = getStatutPJScorSpecialite(infos.specialite, videsinull(rs.Fields("SDES_ACTES_FACTURE")), rs.Fields("SDES_TYPE_FSE").Value, getBalScor(noFse))

            If statut = StatutPJSCOR.PJ_PRESENTES Then
                rs.Fields("SDES_EN_ATTENTE_PJ").Value = False
            End If
            rs.Update()

            If zerosinull(rs.Fields("SDES_NO_LOT")) > 0 Then
                Dim rs2 As DAO.Recordset = bdd.OpenRecordset("Select * From stockage_scor WHERE SSCOR_NO_LOT = " & zerosinull(rs.Fields("SDES_NO_LOT")))
                Dim ret As Boolean = Not rs2.EOF

                rs2.Close()


                If ret Then
                    creerLotPJScor(zerosinull(rs.Fields("SDES_NO_LOT")))
                Else
                    creerStockageScor(zerosinull(rs.Fields("SDES_NO_LOT")), False, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace)

        End Try
        rs.Close()
    End Sub
    ''' <summary>
    ''' Status of one invoice's attachments, or PJ_ERREUR when the invoice is unknown. The folder
    ''' path is built directly rather than through getBalScor, so no message box is shown.
    ''' </summary>
    Function getStatutPjScorFSE(ByVal _numFse As Integer, ByRef raisonManque As String) As StatutPJSCOR
        raisonManque = ""
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & _numFse)


        If rs.EOF Then
            rs.Close()
            Return StatutPJSCOR.PJ_ERREUR
        End If

        Dim dosierFSE = getBalBase(rs) & "\SCOR\" & _numFse

        Dim statut As StatutPJSCOR = getStatutPJScorSpecialite(teleservices_librairie.getInfosPraticien(rs.Fields("SDES_CODE_PRATICIEN").Value).specialite, videsinull(rs.Fields("SDES_ACTES_FACTURE")), rs.Fields("SDES_TYPE_FSE").Value, dosierFSE)
        rs.Close()

        Return statut

    End Function

    ''' <summary>
    ''' Manual handling of a lot: asks for each invoice whether to print its attachments, asks for a
    ''' printer once and prints every file of the invoice folder as PDF. Afterwards a lot waiting
    ''' for manual handling is marked handled, whatever was answered for each invoice. It always
    ''' returns True.
    ''' </summary>
    Function traitementManuelLotScor(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        Dim titre As String = nomApplication
        Dim boutons As MsgBoxStyle

        Dim reponse As Object
        boutons = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2

        If numLot > 0 Then
            rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))

            reponse = MsgBox("Traitement manuel du lot : " & vbCrLf & "Voulez-vous traiter le lot de pièces jointes N° " & numLot & " ?", boutons, titre)
            If reponse = MsgBoxResult.Yes Then
                rs = base_envoi.OpenRecordset("select * from stockage_des where sdes_no_lot = " & numLot, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

                While Not rs.EOF ' Pour chaque Pièce jointe

                    reponse = MsgBox("Traitement manuel de la facture : " & vbCrLf & "Voulez-vous imprimer les Pièces jointes de la facture N° " & rs.Fields("sdes_code").Value & " ?", boutons, titre)
                    If reponse = MsgBoxResult.Yes Then
                        If Not imprimanteChoisie Then
                            ' imprimanteChoisie keeps the choice, so the printer is asked for only
                            ' while no choice has been made.
                            imprimanteChoisie = (structures_publiques_librairie.interface_librairie.choix_imprimante() <> 0)
                        End If
                        If imprimanteChoisie Then


                            Dim dirPath As String = getBalScor(rs.Fields("sdes_code").Value)


                            If IO.Directory.Exists(dirPath) Then

                                For Each fichier As String In IO.Directory.EnumerateFiles(dirPath)
                                    Dim documentImpression As Printing.PrintDocument = mimpgrid.PrintDocumentGeneral
                                    Dim parametresImpression = documentImpression.PrinterSettings

                                    printPDF(fichier, parametresImpression)

                                    documentImpression.PrinterSettings = parametresImpression

                                Next

                            End If


                        End If

                    End If

                    rs.MoveNext()

                End While
                rs.Close()

                rs = Nothing

                If rsListeLot.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT Then
                    rsListeLot.Edit()
                    rsListeLot.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_TRAITEMANUELLEMENT
                    rsListeLot.Update()
                End If


            End If
        End If

        Return True
    End Function


#End Region

    ''' <summary>
    ''' Adds the stockage_scor row of a lot with no header name, destination or references yet,
    ''' either waiting for attachments or to be rebuilt.
    ''' </summary>
    Sub creerStockageScor(numLot As Integer, enAttentePj As Boolean, possedePj As Boolean)
        Dim RSStockageLotScor As DAO.Recordset
        RSStockageLotScor = bdd.OpenRecordset("Select * From stockage_scor") 'ouverture table en mode edition
        RSStockageLotScor.AddNew()
        RSStockageLotScor.Fields("SSCOR_NO_LOT").Value = numLot
        RSStockageLotScor.Fields("NB_TRANS").Value = 0

        RSStockageLotScor.Fields("SSCOR_ARL").Value = False
        RSStockageLotScor.Fields("ENV_ACCEPTE").Value = False

        If enAttentePj Then
            RSStockageLotScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ENATTENTEPJ
        Else
            RSStockageLotScor.Fields("ENV_ETAT").Value = structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER
        End If

        RSStockageLotScor.Fields("SSCOR_NOM_ENTETE").Value = ""


        RSStockageLotScor.Fields("ENV_RSS_DEST").Value = ""

        RSStockageLotScor.Fields("SSCOR_REFERENCES_PJ").Value = ""
        RSStockageLotScor.Update()
        RSStockageLotScor.Close()

        ' The ZIP is built immediately only when the lot has attachments and is not waiting; part
        ' 0 of that build then reuses the row added here.
        If possedePj And Not enAttentePj Then

            creerLotPJScor(numLot)
        End If

    End Sub

End Module
