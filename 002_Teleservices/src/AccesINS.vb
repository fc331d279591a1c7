' Prepares and launches INS lookups (interrogerINS) and INS verifications (verifierINS). It fills
' the shared INSservice settings and the identity objects insBENEC and ins_verif from the caller's
' traits and from the stored NIR globals, which it normalises in place. Helpers build a square
' DataMatrix image and embed it in RTF as a hex-encoded PNG, and afficheRecapINS shows a patient's
' INS when one is active. appelINS_preparation swallows every exception silently, whereas
' verifINS_preparation logs it.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Text

Imports Teleservices.ServiceCommon


Public Module accesINS

    ''' <summary>
    ''' Carries the identity traits and callbacks for one lookup. iniPath defaults to tcecini, and
    ''' an empty codeLieuNaissance is sent as no birthplace.
    ''' </summary>
    Public Class appelINS_preparation_params
        Public numPatientBase As String
        Public nomNaissance As String
        Public prenom As String
        Public dateNaissance As String
        Public sexe As String
        Public codeLieuNaissance As String = ""
        Public callback_Succes_INS As BasicCallbackMethode = Nothing
        Public frmSync As Form = Nothing
        Public iniPath As String = Nothing
        Public typeDoc As String = ""
        Public callback_validation As BasicCallbackMethode = Nothing

    End Class

    Public Sub appelINS_preparation(params As appelINS_preparation_params)


        Try

            If params.iniPath Is Nothing Then params.iniPath = tcecini
            Compteur = CVcompteur

            Dim parametresINS As AppelTeleserviceStructure
            ' IXRANIX without a card builds the request from the stored NIRs and returns
            ' silently when there is no insured NIR. Every other case uses the standard
            ' beneficiary structure.
            If nomApplication = "IXRANIX" Then
                If vitale_presente Then

                    parametresINS = InitialiserStructureTeleservice(benec, True)
                Else

                    parametresINS = New AppelTeleserviceStructure()
                    If NIR_Assure Is Nothing Then Return

                    ' A NIR longer than 13 characters carries its key. The global is cut in place
                    ' to 13 characters and the two characters after them go to the key global, so
                    ' later calls see the split form.
                    If NIR_Assure.Length > 13 Then

                        Cle_NIR_Assure = NIR_Assure.Substring(13, 2)
                        NIR_Assure = NIR_Assure.Substring(0, 13)
                    End If
                    parametresINS.nirAssure = NIR_Assure

                    ' The key is computed from the 13-character NIR only when none was stored.
                    If Cle_NIR_Assure.Length = 0 Then Cle_NIR_Assure = getCleNir(NIR_Assure)
                    parametresINS.cle_nir_assure = Cle_NIR_Assure


                    If NIR_Beneficiaire Is Nothing Then NIR_Beneficiaire = ""
                    If NIR_Beneficiaire.Length > 13 Then
                        Cle_NIR_Beneficiaire = NIR_Beneficiaire.Substring(13, 2)
                        NIR_Beneficiaire = NIR_Beneficiaire.Substring(0, 13)

                    End If

                    parametresINS.nir_beneficiaire = NIR_Beneficiaire


                    ' Unlike the insured key, the beneficiary key is handled when it is Nothing as
                    ' well as when it is empty.
                    If Cle_NIR_Beneficiaire Is Nothing Then
                        Cle_NIR_Beneficiaire = getCleNir(NIR_Beneficiaire)
                    Else
                        If Cle_NIR_Beneficiaire.Length = 0 Then Cle_NIR_Beneficiaire = getCleNir(NIR_Beneficiaire)
                    End If

                    parametresINS.cle_nir_beneficiaire = Cle_NIR_Beneficiaire
                    parametresINS.dateNaissance = Date_Naissance
                    parametresINS.rang = rang
                End If

            Else

                parametresINS = InitialiserStructureTeleservice(benec, vitale_presente)
            End If


            InitialiserServiceDeStructure(parametresINS)
            INSservice.useVitale = vitale_presente
            INSservice.numPatientBase = params.numPatientBase
            insBENEC = New Teleservices.ServiceICIR.TraitsDIdentite1

            ' First names are split on spaces, so "A B" yields two entries, and consecutive spaces
            ' yield empty entries.
            insBENEC.Prenom = Split(params.prenom, " ")
            insBENEC.DateNaissance = params.dateNaissance
            insBENEC.NomNaissance = params.nomNaissance
            insBENEC.Sexe = params.sexe

            INSservice.typeDocumentIdentite = params.typeDoc

            Numerodinstancelps = getInstanceTransCAM(params.iniPath)
            If params.codeLieuNaissance.Length = 0 Then
                insBENEC.LieuNaissance = Nothing
            Else
                insBENEC.LieuNaissance = params.codeLieuNaissance
            End If

            interrogerINS(params.callback_Succes_INS, params.frmSync, params.callback_validation, Nothing)
            ' Reset only after interrogerINS returns without an exception; an exception leaves the
            ' flag as it was.
            verificationAutomatiqueSansClic = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The instance id is read from iniPath when given, otherwise from tcecini. With
    ''' verificationSansMajINS set, the existing ins_verif and insBENEC are reused unchanged.
    ''' Otherwise both are rebuilt from the arguments.
    ''' </summary>
    Public Sub verifINS_preparation(ByVal numPatientBase As String, nom As String, prenom As String, dateNaissance As String, sexe As String, Optional ByVal callback As BasicCallbackMethode = Nothing, Optional frmSync As Form = Nothing, Optional iniPath As String = Nothing)

        Try
            Dim valeur As String = Space(255)
            Dim longueur As Integer

            If iniPath Is Nothing Then
                longueur = GetPrivateProfileString("general", "instanceTranscam", "", valeur, 255, tcecini)
            Else
                longueur = GetPrivateProfileString("general", "instanceTranscam", "", valeur, 255, iniPath)
            End If


            ' A missing instance id is replaced by a new GUID, which is always written to tcecini
            ' even when iniPath was given. Left trims the 255-character buffer to the length
            ' actually read.
            If longueur = 0 Then
                valeur = System.Guid.NewGuid.ToString
                WritePrivateProfileString("general", "instanceTranscam", valeur, tcecini)

            Else
                valeur = Left(valeur, longueur)
            End If
            Dim parametresINS As New AppelTeleserviceStructure
            ' CDate parses the text under the current culture, and the result is formatted as
            ' year, month and day followed by four zeros.
            parametresINS.dateNaissance = CDate(dateNaissance).ToString("yyyyMMdd0000")
            parametresINS.nirAssure = NIR_Assure
            InitialiserServiceDeStructure(parametresINS)
            INSservice.useVitale = vitale_presente
            INSservice.numPatientBase = numPatientBase
            ' This check comes after InitialiserServiceDeStructure, so without an insured NIR the
            ' service is initialised but verifierINS is never called.
            If NIR_Assure Is Nothing Then Return

            If NIR_Assure.Length > 13 Then

                Cle_NIR_Assure = NIR_Assure.Substring(13, 2)
                NIR_Assure = NIR_Assure.Substring(0, 13)
            End If
            parametresINS.nirAssure = NIR_Assure

            If Cle_NIR_Assure.Length = 0 Then Cle_NIR_Assure = getCleNir(NIR_Assure)
            parametresINS.cle_nir_assure = Cle_NIR_Assure

            If verificationSansMajINS = False Then

                ins_verif = New Teleservices.ServiceIDIR.Individu
                ins_verif.TraitsIdentiteIndividu = New Teleservices.ServiceIDIR.TraitsDIdentite

                ins_verif.TraitsIdentiteIndividu.ListePrenom = prenom
                ins_verif.TraitsIdentiteIndividu.NomNaissance = nom
                ins_verif.TraitsIdentiteIndividu.DateNaissance = GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(dateNaissance)
                ins_verif.TraitsIdentiteIndividu.Sexe = sexe
                ins_verif.TraitsIdentiteIndividu.LieuNaissance = Nothing
                insBENEC = New Teleservices.ServiceICIR.TraitsDIdentite1

                ' The whole first-name string goes into a single entry here, while
                ' appelINS_preparation splits it. ins_verif receives the date converted to
                ' year-month-day, but insBENEC keeps the caller's text.
                insBENEC.Prenom = {""}
                insBENEC.Prenom(0) = prenom
                insBENEC.DateNaissance = dateNaissance
                insBENEC.NomNaissance = nom
                insBENEC.Sexe = sexe
                ins_verif.INSFourni = New Teleservices.ServiceIDIR.IdentifiantNationalSante
                ins_verif.INSFourni.IdIndividu = New Teleservices.ServiceIDIR.Matricule

            End If
            ' The id read above is used directly rather than through getInstanceTransCAM.
            Numerodinstancelps = valeur

            verifierINS(callback, frmSync, Nothing)

        Catch ex As Exception
            Dim msg As String = "verifierNirINSRecu erreur " & ex.Message & vbNewLine & ex.StackTrace
            Call Log(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Traced values: Chr(1) gives 1, a space 3, '0' (48) gives 4 and '9' gives 13, 'A' (65) gives
    ''' 14 and 'Z' gives 39; anything else, including lowercase letters, gives 0.
    ''' </summary>
    Public Function valCar(car As Char) As Integer
        If car = Chr(1) Then
            Return 1
        ElseIf car = " "c Then
            Return 3
        ElseIf Char.IsDigit(car) Then
            Return Asc(car) - 44
        Else
            Dim code As Integer
            code = Asc(car)
            If code >= Asc("A"c) And code <= Asc("Z"c) Then Return code - 51
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Only strips accents and upper-cases the text; no other transformation is applied before it
    ''' is returned.
    ''' </summary>
    Public Function encodeC40(data As String) As String
        data = SupprimeTousLesAccents(data)
        data = data.ToUpper

        Return data
    End Function


    ''' <summary>
    ''' Requests a square DataMatrix symbol at 60 by 60 pixels for the given text.
    ''' </summary>
    Function getImageDataMatrix(texteorigine As String) As Image
        Dim writer As ZXing.BarcodeWriter = New ZXing.BarcodeWriter
        writer.Format = ZXing.BarcodeFormat.DATA_MATRIX
        Dim options As ZXing.Datamatrix.DatamatrixEncodingOptions = New ZXing.Datamatrix.DatamatrixEncodingOptions
        options.Width = 60
        options.Height = 60

        options.SymbolShape = ZXing.Datamatrix.Encoder.SymbolShapeHint.FORCE_SQUARE
        writer.Options = options

        Return writer.Write(texteorigine)

    End Function


    ''' <summary>
    ''' L'image en RTF : une image PNG (\pngblip) de sa taille en pixels (15 twips le pixel), agrandie
    ''' des échelles données en pour cent.
    ''' </summary>
    Function InsertWmfImage(image As Image, scaleX As Single, scaleY As Single) As String
        Dim png As New IO.MemoryStream
        image.Save(png, Drawing.Imaging.ImageFormat.Png)
        Dim rtf As New System.Text.StringBuilder("{\pict\pngblip")
        rtf.Append("\picw" & image.Width & "\pich" & image.Height)
        rtf.Append("\picwgoal" & image.Width * 15 & "\pichgoal" & image.Height * 15)
        rtf.Append("\picscalex" & CInt(scaleX) & "\picscaley" & CInt(scaleY) & " ")
        ' Each byte becomes two lowercase hex digits, so a PNG of n bytes adds 2n characters. The
        ' space appended after picscaley separates the control words from this data.
        For Each b As Byte In png.ToArray()
            rtf.Append(b.ToString("x2"))
        Next
        rtf.Append("}")
        Return rtf.ToString()
    End Function

    Function getRTFImageDataMatrix(texteorigine As String) As String

        Dim scaleX As Double
        Dim scaleY As Double
        scaleX = 0.264583333
        scaleY = 0.264583333

        Dim userScaleX, userScaleY As Single

        ' 20 divided by 0.264583333 is about 75.59, which CInt in InsertWmfImage rounds to 76.
        ' Both scale words therefore become 76, and a 60-pixel-wide image is given a goal width of
        ' 900 twips.
        userScaleX = 20 / scaleX
        userScaleY = 20 / scaleY


        Dim image1 As Image = getImageDataMatrix(texteorigine)
        If image1 Is Nothing = False Then
            Return InsertWmfImage(image1, userScaleX, userScaleY)

        End If

        ' An empty string is returned when no image was produced, so callers insert nothing.
        Return ""
    End Function

    Public Sub afficheRecapINS(numPatient As String, dateNaissance As String)
        Dim ins As INDIVIDU_INS = teleservices_lib_dmp.getIndividusINS(numPatient)
        ' The dialog opens only when the history has entries and its first entry has a positive
        ' statut. The birth date passed in overwrites the loaded record's date before display.
        If ins.ins_histo.Count > 0 AndAlso ins.ins_histo(0).statut > 0 Then
            ins.DateNaissance = dateNaissance
            Dim objfrmResultINS As ResultINS = New ResultINS(ins, Nothing)
            objfrmResultINS.ShowDialog()
        Else
            teleservices_librairie.afficherPopUp("Aucun INS Actif pour le patient", PopupErreurType.information)
        End If
    End Sub

End Module
