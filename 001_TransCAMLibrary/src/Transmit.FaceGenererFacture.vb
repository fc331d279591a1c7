' Works out invoice states, exports stored invoice blocks to text files for inspection, and reads
' settings from the profile file named by tcecini to build mailbox paths, find a practitioner's
' mail address and run the connection and disconnection commands. EtatFacture turns the flags of
' one stockage_DES row into a single ETATFSE value. The two export routines read stockage_FSE rows
' and pass each block through a GroupeSV instance. RSPAfficherRejets marks unreported processing
' errors as reported and then offers to show them. The routines share module-level state such as
' bdd, base_envoi, iprotocole, tcecini and attenteconnexion rather than taking it as parameters.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.ServiceModel

Partial Module Transmit


#Region "Fonctions de la face Generer Facture"


    ''' <summary>
    ''' Reads the stockage_DES row for nofact from the database d as a snapshot and returns one
    ''' ETATFSE value, or INCONNU when no row exists. Rows with SDES_TYPE_FSE "T" take the TLA
    ''' branch and every other type takes the invoice branch. In the invoice branch the first flag
    ''' found true, in the order cancelled, ARL received, transmitted, transmission requested,
    ''' signed, decides the result.
    ''' </summary>
    Public Function EtatFacture(ByRef d As DAO.Database, ByRef nofact As Integer) As ETATFSE
        Dim rs As DAO.Recordset
        Const lpapp As String = "general"
        Const lpRet As String = ""
        Dim lpkey As String = ""
        Dim res As Short
        Const nsz As Integer = 255
        Dim s As String
        Dim EtatFactureParDefaut As ETATFSE

        rs = d.OpenRecordset("select * from stockage_DES where SDES_CODE = " & nofact, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF Then
            EtatFacture = ETATFSE.INCONNU
            rs.Close()
            rs = Nothing
        Else
            If rs.Fields("SDES_TYPE_FSE").Value = "T" Then
                'c'est une TLA
                If rs.Fields("SDES_ANNULEE").Value Then
                    'TLA Annulée
                    EtatFacture = ETATFSE.TLA_ANNULEE
                Else
                    ' The state and the load count are both read through NullDonneZero before
                    ' comparison. For example, state 0 with count 0 gives TLA_ACHARGER, and state
                    ' 0 with count 2 gives TLA_ARECHARGER. State 1 with count 1 gives TLA_CHARGEE,
                    ' and state 1 with count 3 gives TLA_RECHARGEE. Any other state gives INCONNU.
                    Select Case NullDonneZero(rs.Fields("SDES_ETAT_TLA"))
                        Case 0S
                            'à charger
                            If NullDonneZero(rs.Fields("SDES_NB_CHARG_TLA")) = 0 Then
                                EtatFacture = ETATFSE.TLA_ACHARGER
                            Else
                                EtatFacture = ETATFSE.TLA_ARECHARGER
                            End If
                        Case 1S
                            'chargée
                            If NullDonneZero(rs.Fields("SDES_NB_CHARG_TLA")) = 1 Then
                                EtatFacture = ETATFSE.TLA_CHARGEE
                            Else
                                EtatFacture = ETATFSE.TLA_RECHARGEE
                            End If
                        Case Else
                            EtatFacture = ETATFSE.INCONNU
                    End Select
                End If
            Else
                'c'est une facture
                If rs.Fields("SDES_ANNULEE").Value Then
                    'une facture annulee retrounera rs.fields("SDES_ARL").value = true
                    If rs.Fields("SDES_TRAITEMAN").Value Then
                        ' A cancelled invoice is checked for manual handling first, and
                        ' SDES_TRAITEMAN wins over SDES_ATRAITERMAN. Because this test comes
                        ' before the ARL test, a cancelled invoice never reports as transmitted or
                        ' refused.
                        EtatFacture = ETATFSE.PDT_TRAITEEMAN
                    ElseIf rs.Fields("SDES_ATRAITERMAN").Value Then
                        EtatFacture = ETATFSE.PDT_ATRAITERMAN
                    Else
                        EtatFacture = ETATFSE.PDT_ANNULEE
                    End If
                ElseIf rs.Fields("SDES_ARL").Value Then
                    ' Once the ARL flag is set, SDES_ACCEPTEE alone chooses between transmitted
                    ' and refused, whatever the transmission flags hold.
                    If rs.Fields("SDES_ACCEPTEE").Value Then
                        EtatFacture = ETATFSE.PDT_TRANSMISE
                    Else
                        EtatFacture = ETATFSE.PDT_REFUSEE
                    End If
                ElseIf rs.Fields("SDES_TRANSMISE").Value Then
                    EtatFacture = ETATFSE.PDT_TRANSENCOURS
                ElseIf rs.Fields("SDES_TRANS_DEMANDEE").Value Then
                    EtatFacture = ETATFSE.PDT_TRANSDEMANDEE
                ElseIf rs.Fields("SDES_FSE_SIGNEE").Value Then
                    ' Among signed invoices, type "D" reports as presigned (5) and every other
                    ' non-"T" type reports as signed (6).
                    If rs.Fields("SDES_TYPE_FSE").Value = "D" Then
                        EtatFacture = ETATFSE.PDT_PRESIGNEE
                    Else
                        EtatFacture = ETATFSE.PDT_SIGNEE
                    End If
                Else
                    ' No flag set at all means the invoice is not yet signed.
                    EtatFacture = ETATFSE.PDT_NONSIGNEE
                End If
            End If
            rs.Close()
            rs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Asks, in one message box per invoice, whether to print it. A positive nofact prompts for
    ''' that invoice. A positive NoLot first asks about the whole lot and then walks every
    ''' stockage_des row of that lot in base_envoi, asking about each invoice in turn. A zero or
    ''' negative number skips its part, so one call can handle both parts.
    ''' </summary>
    Public Sub TransImpressionTraitementManuel(nofact As Integer, NoLot As Integer)
        'Impression de la facture
        Dim lettre As Char
        Dim prat As Integer
        Dim s As String
        Dim res As Short
        Dim rs As DAO.Recordset
        Dim Titre As Object
        Dim Type_Rep As Object
        Titre = "TransCAM"
        ' 36 is the Yes/No buttons (4) plus the question icon (32). Adding DefaultButton2 makes No
        ' the default, so pressing Enter prints nothing.
        Type_Rep = 36 + MsgBoxStyle.DefaultButton2

        If nofact > 0 Then
            'Impression de la facture
            res = MsgBox("Traitement manuel de la facture : " & vbNewLine & "Voulez-vous imprimer la facture N° " & nofact & " ?", Type_Rep, Titre)

            If res = MsgBoxResult.Yes Then
                interface_librairie.TransImpressionFacture(nofact)

            End If
        End If

        If NoLot > 0 Then
            res = MsgBox("Traitement manuel du lot : " & vbNewLine & "Voulez-vous imprimer le lot N° " & NoLot & " ?", Type_Rep, Titre)

            If res = MsgBoxResult.Yes Then
                'recherche de fse associées à ce lot
                '------------------------------------
                rs = base_envoi.OpenRecordset("select * from stockage_des where sdes_no_lot = " & NoLot, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' Declining the lot question skips this loop entirely. Inside the loop, each
                ' answer affects only its own invoice.
                Do While Not rs.EOF()
                    res = MsgBox("Traitement manuel de la facture : " & vbNewLine & "Voulez-vous imprimer la facture N° " & rs.Fields("sdes_code").Value & " ?", Type_Rep, Titre)

                    If res = MsgBoxResult.Yes Then
                        'Impression de la facture
                        interface_librairie.TransImpressionFacture(rs.Fields("sdes_code").Value)

                    End If

                    rs.MoveNext()
                Loop

                rs.Close()
                rs = Nothing
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends every unsigned stockage_FSE block of the invoice, in sfse_code order, to
    ''' TC_FACT_&lt;number&gt;.txt in the log directory through GroupeSV.ExporterPourDebug. It then
    ''' reports either the file name or that no group was found.
    ''' </summary>
    Public Sub ExporterBlocsFacture(ByRef inofacture As Integer)
        Dim lettre As Char
        Dim prat As Integer
        Dim s As String
        Dim res As Short
        Dim rs As DAO.Recordset
        Dim Retfs As Integer
        Dim sims As Object
        Dim SIMS2 As Object
        Dim groupe As Short
        Dim mill As Object
        Dim DEF_TIPS As Object
        Dim chl As Short
        Dim G As New GroupeSV
        Dim i As Integer
        Dim fname As String
        Dim leComplement As String
        Dim varChamp As String
        Dim oldChamp As String
        Dim TofendJ As Boolean
        Dim lefichier As Integer
        Dim trouve As Boolean

        i = 1
        ' Any earlier dump for this invoice is deleted first, so each run starts without an
        ' existing file.
        If Dir(interface_entree_generale_librairie.GetTCLogDir() & "TC_FACT_" & inofacture & ".txt") <> "" Then
            Kill(GetTCLogDir() & "TC_FACT_" & inofacture & ".txt")
        End If
        rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & inofacture & " and SFSE_SIGNEE = false order by sfse_code", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Do While Not rs.EOF And groupe <> 2


            ' trouve becomes True as soon as one row is read and is never reset; it picks the
            ' closing message.
            trouve = True

            ' Each row's SFSE_SSVBLOC is assigned to the same GroupeSV instance before export, and
            ' i is passed as 1 for every row.
            G.Buffer = rs.Fields("SFSE_SSVBLOC").Value

            G.ExporterPourDebug("Groupe ", GetTCLogDir() & "TC_FACT_" & inofacture & ".txt", i)

            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        If trouve Then
            MsgBox("La facture a été exportée dans le fichier " & GetTCLogDir() & "TC_FACT_" & inofacture & ".txt")
        Else
            MsgBox("Aucun groupe n'a été trouvé pour la facture " & inofacture)
        End If

    End Sub

    ''' <summary>
    ''' Unlike ExporterBlocsFacture, takes the signed blocks and writes one file per group type.
    ''' Each field is listed under a numbered "Champ" heading. The names of all files written are
    ''' collected in msgretour for the final message.
    ''' </summary>
    Public Sub ExporterB2Facture(ByRef inofacture As Integer)
        Dim lettre As Char
        Dim prat As Integer
        Dim s As String
        Dim res As Short
        Dim rs As DAO.Recordset
        Dim Retfs As Integer
        Dim sims As Object
        Dim SIMS2 As Object
        Dim groupe As Short
        Dim mill As Object
        Dim DEF_TIPS As Object
        Dim chl As Short
        Dim G As New GroupeSV
        Dim i As Integer
        Dim fname As String
        Dim leComplement As String
        Dim varChamp As String
        Dim oldChamp As String
        Dim TofendJ As Boolean
        Dim lefichier As Integer
        Dim msgretour As String

        ' Any failure, such as a missing log folder or an unreadable block, stops the export and
        ' is reported.
        On Error GoTo erreurexport

        msgretour = ""
        rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & inofacture & " and SFSE_SIGNEE = true order by sfse_code", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Do While Not rs.EOF
            G.Buffer = rs.Fields("SFSE_SSVBLOC").Value

            ' For invoice 42, the name is TC_B2_42_ followed by the group's TypeDeGroupe and .txt.
            fname = GetTCLogDir() & "TC_B2_" & inofacture & "_" & G.TypeDeGroupe & ".txt"
            ' The file is deleted just before it is opened for append, so a later row with the
            ' same group type replaces the earlier row's file.
            If Dir(fname) <> "" Then
                Kill(fname)
            End If

            msgretour = msgretour & fname & vbCrLf

            ' File number 69 is fixed, and the error handler also closes it, so a failure
            ' mid-write does not leave the file open.
            FileOpen(69, fname, OpenMode.Append)
            ' Fields are indexed from 0 but numbered from 1 in the output; a group with 3 fields
            ' writes Champ 1 to Champ 3.
            For i = 0 To (G.NombreDeChamps - 1)

                PrintLine(69, "Champ " & (i + 1))
                PrintLine(69, G(i))
                ' Printing vbCrLf through PrintLine adds two line breaks, leaving two blank lines
                ' between fields.
                PrintLine(69, vbCrLf)
            Next i
            FileClose(69)
            rs.MoveNext()

        Loop
        rs.Close()
        rs = Nothing

        ' msgretour is non-empty only if at least one signed block was exported, which picks the
        ' message.
        If Len(msgretour) > 0 Then
            MsgBox("La facture a été exportée dans le(s) fichier(s) suivant(s) : " & vbCrLf & vbCrLf & msgretour)
        Else
            MsgBox("Aucun groupe B2 n'a été trouvé pour la facture " & inofacture)
        End If
        Exit Sub
' On error, msgretour is reused to hold the error text, and the recordset is closed if it was
' opened.
erreurexport:
        msgretour = Err.Description
        FileClose(69)
        If Not rs Is Nothing Then rs.Close()
        MsgBox("L'export de la facture " & inofacture & " a échoué : " & msgretour)

    End Sub


    ''' <summary>
    ''' Reads the practitioner row for NumeroPS, but only if both billing identifiers are set, and
    ''' returns "ERREUR!" when no such row exists. Otherwise it builds a section name from a prefix,
    ''' "0", an identifier and its key. It then returns the MailAddr entry of that section from the
    ''' profile file chosen by iprotocole.
    ''' </summary>
    Public Function GetBALSesamVitale(ByRef NumeroPS As Integer) As String
        Dim RepRSS As String
        Dim rs As DAO.Recordset
        Dim myNIR As String
        Dim myCle As String
        Dim prefixe As String
        Dim inifile As String
        Dim IdentSecteurKey As String
        Dim IdentSecteur As Compatibility.VB6.FixedLengthString
        Dim ret As Integer

        prefixe = ""
        inifile = ""

        IdentSecteur = New Compatibility.VB6.FixedLengthString(255)
        rs = bdd.OpenRecordset("select * from praticien where idps = " & NumeroPS & " and noidentfac is not null and cleidentfac is not null", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF = True Then
            GetBALSesamVitale = "ERREUR!"
        Else
            ' Protocol 1 uses the first 8 characters of the national identifier with its key.
            ' Every other protocol uses the billing identifier and its key.
            If iprotocole = 1 Then
                ' les clés pour la feuille de soin electronique
                myNIR = VB.Left(rs.Fields("noIdentNat").Value, 8)
                myCle = rs.Fields("cleIdentNat").Value
            Else
                ' les clés pour feuille de soins electronique
                myNIR = rs.Fields("noIdentFac").Value
                myCle = rs.Fields("cleIdentFac").Value
            End If

            ' Protocol 1 reads rss.ini, while 2 and 3 read fisisv32.ini, and only 3 adds the WS_
            ' prefix. For example, protocol 3 with identifier 12345678 and key 9 gives section
            ' WS_0123456789. Any other protocol leaves inifile empty.
            Select Case iprotocole
                Case 1
                    inifile = "rss.ini"
                    prefixe = ""

                Case 2
                    inifile = "fisisv32.ini"
                    prefixe = ""

                Case 3
                    inifile = "fisisv32.ini"
                    prefixe = "WS_"
            End Select

            'définition de la clé de recherche et de la section
            'dans le fichier ini
            If iprotocole = 1 Then
                IdentSecteurKey = prefixe & "0" & myNIR & myCle
            Else
                IdentSecteurKey = prefixe & "0" & myNIR & myCle
            End If

            ' récupération de la ligne du fichier init
            ret = GetPrivateProfileString(IdentSecteurKey, "MailAddr", "", IdentSecteur.Value, 255, inifile)


            ' GetPrivateProfileString returns the number of characters copied, so cutting at ret
            ' removes the padding of the 255-character buffer. A missing entry gives an empty
            ' string.
            GetBALSesamVitale = VB.Left(IdentSecteur.Value, ret)
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Builds every mailbox path from the profile file tcecini and returns the one chosen by
    ''' TypeBAL. The choices are the root, the practitioner folder (the root plus the first 8
    ''' characters of IdentFacturation), or its in, out, err, div or conv subfolder. Each value read
    ''' is cut to the returned length, trimmed and given a trailing backslash. With default values
    ''' and an identifier starting 12345678, in_ yields the root followed by 12345678\In\. A TypeBAL
    ''' outside these cases returns an empty string.
    ''' </summary>
    Public Function TransRecupererCheminBAL(ByRef IdentFacturation As String, ByRef TypeBAL As eBAL) As String

        Const apprss As String = "RSS"
        Const lpRet As String = ""
        Const nsz As Integer = 255
        Dim lpRepRSS As String
        Dim lpkey As String
        Dim noBAL As String
        Dim res As Integer
        Dim RepRSS As String
        Dim RepRSSMed As String
        Dim RepRSSin As String
        Dim RepRSSout As String
        Dim RepRSSerr As String
        Dim RepRSSconv As String
        Dim RepRSSdiv As String
        TransRecupererCheminBAL = ""

        'récupération du chemin du balp dans le fichier init
        lpRepRSS = New String(CType(" ", Char), nsz)

        res = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail

        lpRepRSS = Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSS = lpRepRSS 'c'est le path de base des BALP
        RepRSSMed = lpRepRSS & VB.Left(IdentFacturation, 8) & "\" 'BAL du médecin
        'récupération dur sous-répertoire in
        lpRepRSS = New String(CType(" ", Char), nsz)
        res = GetPrivateProfileString("inbox", "balinpath", "In\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail
        lpRepRSS = VB.Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSSin = RepRSSMed & lpRepRSS 'c'est le path de la BAL in
        'récupération dur sous-répertoire out
        lpRepRSS = New String(CType(" ", Char), nsz)
        ' The out subfolder comes from the outbox section under the key balinpath, the same key
        ' name the in subfolder reads from the inbox section. The err, div and conv subfolders
        ' come from the RSS section.
        res = GetPrivateProfileString("outbox", "balinpath", "Out\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail
        lpRepRSS = VB.Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSSout = RepRSSMed & lpRepRSS 'c'est le path de la BAL out
        'récupération dur sous-répertoire err
        lpRepRSS = New String(CType(" ", Char), nsz)
        res = GetPrivateProfileString("RSS", "balerrpath", "Err\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail
        lpRepRSS = VB.Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSSerr = RepRSSMed & lpRepRSS 'c'est le path de la BAL err
        'récupération dur sous-répertoire div
        lpRepRSS = New String(CType(" ", Char), nsz)
        res = GetPrivateProfileString("RSS", "baldivpath", "Div\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail
        lpRepRSS = VB.Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSSdiv = RepRSSMed & lpRepRSS 'c'est le path de la BAL div
        'récupération dur sous-répertoire conv
        lpRepRSS = New String(CType(" ", Char), nsz)
        res = GetPrivateProfileString("RSS", "balconvpath", "Conv\", lpRepRSS, 255, tcecini)
        'Lecture du répertoire de travail
        lpRepRSS = VB.Trim(VB.Left(lpRepRSS, res))
        If VB.Right(lpRepRSS, 1) <> "\" Then
            lpRepRSS = lpRepRSS & "\"
        End If
        RepRSSconv = RepRSSMed & lpRepRSS 'c'est le path de la BAL conv
        Select Case TypeBAL
            Case eBAL.racine_
                TransRecupererCheminBAL = RepRSS
            Case eBAL.racine_medecin
                TransRecupererCheminBAL = RepRSSMed
            Case eBAL.in_
                TransRecupererCheminBAL = RepRSSin
            Case eBAL.out_
                TransRecupererCheminBAL = RepRSSout
            Case eBAL.err_
                TransRecupererCheminBAL = RepRSSerr
            Case eBAL.conv_
                TransRecupererCheminBAL = RepRSSconv
            Case eBAL.div_
                TransRecupererCheminBAL = RepRSSdiv
        End Select


    End Function

    ''' <summary>
    ''' Returns noidentfac for the current practitioner (identtableprat) when both billing
    ''' identifiers are set. Otherwise it reports a serious error through erreur and returns an
    ''' empty string.
    ''' </summary>
    Public Function TransRecupererIdentFacturation() As String
        Dim rsIdent As DAO.Recordset
        rsIdent = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsIdent.EOF Then
            Call erreur("Erreur grave : Impossible de récupérer l'identification de facturation du praticien en cours")
            TransRecupererIdentFacturation = ""
        Else
            TransRecupererIdentFacturation = rsIdent.Fields("noidentfac").Value
        End If
        rsIdent.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' When RASconnexion is 1 in ParamEnv, dials the named entry with rasdial, passing the user and
    ''' password on the command line. It then runs any chaineconnexion command hidden and yields to
    ''' the message loop 10000 times. If attenteconnexion is positive, it enables timerConnection
    ''' and spins on DoEvents. That loop ends only when code reached through the message loop sets
    ''' attenteconnexion to 0 or less.
    ''' </summary>
    Public Sub RASconnexion(ByRef timerConnection As System.Windows.Forms.Timer)
        Dim res As Integer
        Dim entrees As Integer
        Dim RASnomconnexion As String
        Dim RASconnexionuser, RASconnexionpass As String


        entrees = GetPrivateProfileint("ParamEnv", "RASconnexion", 0, tcecini)
        If entrees = 1 Then
            RASnomconnexion = Space(255)
            res = GetPrivateProfileString("ParamEnv", "RASconnexiona", "", RASnomconnexion, 255, tcecini)
            RASnomconnexion = VB.Left(RASnomconnexion, res)
            RASconnexionuser = Space(255)
            res = GetPrivateProfileString("ParamEnv", "rasconnexionuser", "", RASconnexionuser, 255, tcecini)
            RASconnexionuser = VB.Left(RASconnexionuser, res)
            RASconnexionpass = Space(255)
            res = GetPrivateProfileString("ParamEnv", "rasconnexionpass", "", RASconnexionpass, 255, tcecini)
            RASconnexionpass = VB.Left(RASconnexionpass, res)
            ' res here holds the length of the password read last, so an empty password skips
            ' dialling even when a connection name is set.
            If res > 0 Then
                res = Shell("rasdial " & RASnomconnexion & " " & RASconnexionuser & " " & RASconnexionpass, AppWinStyle.NormalFocus)
            End If

        End If
        RASnomconnexion = Space(255)
        res = GetPrivateProfileString("ParamEnv", "chaineconnexion", "", RASnomconnexion, 255, tcecini)

        If res > 0 Then
            ' A failure to start the custom command is ignored, so the wait below still runs.
            On Error Resume Next
            res = Shell(VB.Left(RASnomconnexion, res), AppWinStyle.Hide)
            On Error GoTo 0
        End If

        For res = 1 To 10000
            System.Windows.Forms.Application.DoEvents()
        Next
        attenteconnexion = GetPrivateProfileint("ParamEnv", "attenteconnexion", 0, tcecini)
        If attenteconnexion > 0 Then
            timerConnection.Enabled = True
        End If
        Do While attenteconnexion > 0
            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub

    ''' <summary>
    ''' Mirrors RASconnexion: when enabled, hangs up the named entry with rasdial /disconnect and
    ''' runs any chainedeconnexion command hidden. It then yields to the message loop 10000 times,
    ''' with no timed wait.
    ''' </summary>
    Public Sub RASdeconnexion()
        Dim RASconnexion As String
        Dim res As Integer
        Dim entrees As Integer

        entrees = GetPrivateProfileint("ParamEnv", "RASconnexion", 0, tcecini)
        If entrees = 1 Then
            RASconnexion = Space(255)
            res = GetPrivateProfileString("ParamEnv", "RASconnexiona", "", RASconnexion, 255, tcecini)
            If res > 0 Then
                res = Shell("rasdial " & VB.Left(RASconnexion, res) & " /disconnect", AppWinStyle.Hide)
            End If

        End If
        RASconnexion = Space(255)
        res = GetPrivateProfileString("ParamEnv", "chainedeconnexion", "", RASconnexion, 255, tcecini)

        If res > 0 Then
            res = Shell(VB.Left(RASconnexion, res), AppWinStyle.Hide)
        End If

        For res = 1 To 10000
            System.Windows.Forms.Application.DoEvents()
        Next res
    End Sub


    ''' <summary>
    ''' When the orgadest flag in the telechargement section is 1, opens a download page in the
    ''' browser and sets the flag back to 0, so this happens once per flag. Errors from either call
    ''' are ignored.
    ''' </summary>
    Public Sub transvoirfichiersamettreajour()
        Dim ret As Integer

        If GetPrivateProfileint("telechargement", "orgadest", 0, tcecini) = 1 Then
            On Error Resume Next


            ret = ShellExecute(0, "open", "iexplore.exe", "www.editeur-logiciel.example/download/orgadest_actuel.exe", My.Application.Info.DirectoryPath, 1)

            ret = WritePrivateProfileString("telechargement", "orgadest", "0", tcecini)

        End If

    End Sub

    ''' <summary>
    ''' Returns the field value unchanged when NullDonneZero gives a string, "?" when it gives 0,
    ''' and the value otherwise. For example, a numeric field holding 0 shows as "?".
    ''' </summary>
    Public Function PointInterro(ByVal p As Object) As String

        If TypeOf NullDonneZero(p) Is String Then
            PointInterro = p.value
        ElseIf NullDonneZero(p) = 0 Then
            PointInterro = "?"
        Else
            PointInterro = p.value
        End If

    End Function

    ''' <summary>
    ''' First offers to generate cancellation DREs when RSP_dre_annulation_a_generer is set. It then
    ''' stamps every unreported ERREURS_RSP row in base_envoi as reported, with the current date and
    ''' time, and only after that asks whether to show the list. Rows are marked before the
    ''' question, so declining still leaves them reported. Any error jumps to the empty handler and
    ''' ends the routine.
    ''' </summary>
    Public Sub RSPAfficherRejets()
        Dim rs As DAO.Recordset
        ' on affiche la liste des erreurs non signalées
        On Error GoTo traitementerreur

        ' génération automatique d'une DRE d'annulation s'il y a besoin
        If RSP_dre_annulation_a_generer Then
            If MsgBox("Vous avez reçu des erreurs de traitement de la part AMO qui rejettent toute la facture." & vbCrLf & "Voulez-vous générer maintenant les DRE d'annulation ? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "TransCAM") = MsgBoxResult.Yes Then
                EV79genererDREannulation()
            End If
        End If

        ' A dynaset is opened because these rows are edited; the snapshots used elsewhere in this
        ' module are read-only.
        rs = base_envoi.OpenRecordset("SELECT * From ERREURS_RSP WHERE (((ERREURS_RSP.ERSP_SIGNALEE)=False));", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not rs.EOF Then
            Do While Not rs.EOF
                rs.Edit()
                rs.Fields("ERSP_SIGNALEE").Value = True
                ' The stamp is stored as text built from Today and TimeOfDay, so its format
                ' follows the current culture settings.
                rs.Fields("ERSP_DATE_SIGN").Value = CStr(VB.Today) & " " & CStr(VB.TimeOfDay)
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                rs.MoveNext()
            Loop
            If MsgBox("Vous avez reçu des erreurs de traitement. Voulez-vous visualiser maintenant la liste des erreurs ? " & vbCrLf & vbCrLf & "Vous pouvez accéder à cette liste à tout moment par le menu 'Transmission', option 'Erreurs de traitement'.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "TransCAM") = MsgBoxResult.Yes Then
                interface_librairie.AfficherErreursTransmission()
            End If
        End If
        rs.Close()
        rs = Nothing
        Exit Sub
traitementerreur:

    End Sub

    ''' <summary>
    ''' The values are not in declaration order: the manual-handling states are 13 and 14, after the
    ''' TLA states 8 to 12, and INCONNU is 99. Code that stores or compares these numbers must rely
    ''' on the explicit values.
    ''' </summary>
    Public Enum ETATFSE
        PDT_ANNULEE = 0
        PDT_TRANSMISE = 1
        PDT_REFUSEE = 2
        PDT_TRANSENCOURS = 3
        PDT_TRANSDEMANDEE = 4
        PDT_PRESIGNEE = 5
        PDT_SIGNEE = 6
        PDT_NONSIGNEE = 7
        PDT_ATRAITERMAN = 13
        PDT_TRAITEEMAN = 14
        TLA_ACHARGER = 8
        TLA_ARECHARGER = 9
        TLA_CHARGEE = 10
        TLA_RECHARGEE = 11
        TLA_ANNULEE = 12
        INCONNU = 99
    End Enum

#End Region

End Module
