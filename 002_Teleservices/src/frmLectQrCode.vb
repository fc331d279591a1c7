' Captures scanner input typed into tbQrCode, then polls it on a background thread until the text
' looks complete for the current read type. It passes the cleaned text and its TraduireCodeBarre
' result to LectQrCode.lectQrCode_Instance.LireTexteQrCode. The shared frmQrCode holds the one
' instance; initialiserCallBacks makes LectQrCode's callbacks run this form's delegates on the UI
' thread of locSync, locSyncAMC or locSyncGeneric. bloqueChangeText lets only the first keystroke
' after each display start a reader, and failures land in messageErreur rather than propagating.
' Option Compare Text makes the "=" string comparisons below case-insensitive.
Option Compare Text
Imports System.Threading
Imports LordeRia
Public Class frmLectQrCode
    Public Shared frmQrCode As frmLectQrCode = Nothing

    ''' <summary>
    ''' Requires frmQrCode and its locSync to be set first; locSyncGeneric falls back to locSync if
    ''' unset. Each lambda reads the frmQrCode field when it fires, so reassigning a delegate later,
    ''' as the Vitale authentication form does, takes effect without calling this again.
    ''' </summary>
    Public Shared Sub initialiserCallBacks()
        If frmQrCode.locSyncGeneric Is Nothing Then
            frmQrCode.locSyncGeneric = frmQrCode.locSync
        End If
        ' Form.Invoke is synchronous: the reader thread waits until the delegate has finished on
        ' the UI thread.
        LectQrCode.lectQrCode_Instance.majIdPrescAPCV = Sub(param As String) frmQrCode.locSync.Invoke(frmQrCode.majIdPrescAPCV, New Object() {param})
        ' The AMC path uses locSyncAMC, which gets no default here and must be assigned
        ' separately.
        LectQrCode.lectQrCode_Instance.majIdPrescAMC = Sub() frmQrCode.locSyncAMC.Invoke(frmQrCode.majIdPrescAMC)
        LectQrCode.lectQrCode_Instance.majIdPrescIdentite = Sub() frmQrCode.locSync.Invoke(frmQrCode.majIdPrescIdentite)

        LectQrCode.lectQrCode_Instance.majIdPresc = Sub() frmQrCode.locSync.Invoke(frmQrCode.majIdPresc)
        LectQrCode.lectQrCode_Instance.majIdPrescGeneric = Sub() frmQrCode.locSyncGeneric.Invoke(frmQrCode.majIdPrescGeneric)

        ' Only the serial-reader refresh is guarded against an unset delegate.
        LectQrCode.lectQrCode_Instance.rafraichirLecteursSeries = Sub()
                                                                      If frmQrCode.rafraichirLecteursSeries IsNot Nothing Then
                                                                          frmQrCode.locSync.Invoke(frmQrCode.rafraichirLecteursSeries)
                                                                      End If
                                                                  End Sub
    End Sub

    ''' <summary>
    ''' Set by the first TextChanged so one read runs per display; cleared again in VisibleChanged.
    ''' </summary>
    Public bloqueChangeText As Boolean = False
    Public locSync As Form
    Public locSyncAMC As Form
    Public locSyncGeneric As Form = Nothing
    Public majIdPrescAPCV As StringCallbackMethode = Nothing

    Public majIdPrescAMC As BasicCallbackMethode = Nothing
    Public majIdPrescIdentite As BasicCallbackMethode = Nothing
    Public majIdPresc As BasicCallbackMethode = Nothing
    Public majIdPrescGeneric As BasicCallbackMethode = Nothing
    Public rafraichirLecteursSeries As BasicCallbackMethode = Nothing

    Dim thr As Thread
    Public Sub New()
        InitializeComponent()
        LectQrCode.lectQrCode_Instance.messageErreur = "" ' sert a indiquer au main si une erreur est apparue. celle ci est remontée auprès de l'utilisateur
    End Sub

    ''' <summary>
    ''' Losing focus aborts an in-progress read, leaving its wait loops unfinished, and hides the
    ''' form.
    ''' </summary>
    Private Sub frmLectQrCode_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
        If Not (thr Is Nothing) Then
            thr.Abort()
            thr = Nothing
        End If
        Me.Visible = False
    End Sub

    Private Sub frmLectQrCode_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        LectQrCode.lectQrCode_Instance.idPresc = ""
        tbQrCode.Focus()
    End Sub

    ''' <summary>
    ''' Runs on the thread started by tbQrCode_TextChanged, polling the box every 100 ms while the
    ''' scanner keeps typing, then parses whatever has arrived.
    ''' </summary>
    Public Sub LireQrCode()
        Dim codeBarre As String = ""
        If LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.AMC Then
            ' AMC waits for at least 4 characters, then until the raw text or its translation
            ' contains "/".
            While (tbQrCode.Text.Length < 4)
                Threading.Thread.Sleep(100)
            End While

            While Not tbQrCode.Text.Contains("/") And Not codeBarre.Contains("/")
                Dim affiche = tbQrCode.Text
                codeBarre = LectQrCode.TraduireCodeBarre(tbQrCode.Text)

                Threading.Thread.Sleep(100)
            End While
        End If

        ' A generic read, which LireTexteQrCode sorts by the code's first characters (an ApCV's
        ' "PB83N8"), waits for the whole code as these do.
        If LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.ePrescription Or LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.apcv Or LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.generique Then
            ' Waits for 6 characters, then until the text ends with "=" plus CRLF, or until it
            ' stops growing: 40 characters before a 100 ms sleep and still 40 after ends the wait.
            While (tbQrCode.Text.Length < 6)
                Threading.Thread.Sleep(100)
            End While

            While Not (Strings.Right(tbQrCode.Text, 4) = "==" & vbCrLf) And Not (Strings.Right(tbQrCode.Text, 3) = "=" & vbCrLf)
                Dim len As Integer = tbQrCode.Text.Length
                Threading.Thread.Sleep(100)
                If (len = tbQrCode.Text.Length) Then
                    Exit While
                End If
            End While
            Dim texte As String = tbQrCode.Text
        End If

        ' After a fixed 1.5 s pause, waits while the text is under 326 characters and either has
        ' no "{" or unbalanced braces. 200 characters with three "{" and three "}" ends the wait,
        ' as does reaching 326.
        If LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.carteIdentite Then
            Threading.Thread.Sleep(1500)
            Dim affiche = tbQrCode.Text
            While (tbQrCode.Text.Length < 326) And (tbQrCode.Text.Count(Function(c As Char) As Boolean
                                                                            Return c = "{"
                                                                        End Function) = 0 Or tbQrCode.Text.Count(Function(c As Char) As Boolean
                                                                                                                     Return c = "{"
                                                                                                                 End Function) <> tbQrCode.Text.Count(Function(c As Char) As Boolean
                                                                                                                                                          Return c = "}"
                                                                                                                                                      End Function))
                affiche = tbQrCode.Text
                Threading.Thread.Sleep(100)
            End While
        End If

        ' INS reads only wait for 32 characters.
        If LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.INS Then
            While (tbQrCode.Text.Length < 32)
                Threading.Thread.Sleep(100)
            End While
        End If


        Try
            Dim texte As String = tbQrCode.Text
            ' Line breaks are stripped before translating, so the scanner's trailing CRLF never
            ' reaches LireTexteQrCode.
            texte = texte.Replace(vbCr, "")
            texte = texte.Replace(vbLf, "")

            codeBarre = LectQrCode.TraduireCodeBarre(texte)

            ' The code is translated before the "\000026" prefix is removed; only the text passed
            ' alongside it loses the prefix, so "\000026ABC" becomes "ABC".
            If (texte.Length > 6) Then
                If (Strings.Left(texte, 7) = "\000026") Then
                    texte = texte.Substring(7)
                End If
            End If
            LectQrCode.lectQrCode_Instance.LireTexteQrCode(codeBarre, texte)
        Catch ex As Exception
            LectQrCode.lectQrCode_Instance.messageErreur = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Later keystrokes only extend the text that the running thread polls.
    ''' </summary>
    Private Sub tbQrCode_TextChanged(sender As Object, e As EventArgs) Handles tbQrCode.TextChanged
        If bloqueChangeText = False Then
            bloqueChangeText = True
            thr = New Thread(AddressOf LireQrCode)
            thr.IsBackground = True
            thr.Start()
        End If

    End Sub
    ''' <summary>
    ''' On each display, an ApCV read reopens the serial listener if the port is missing or closed,
    ''' then the read state is cleared.
    ''' </summary>
    Private Sub frmLectQrCode_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged

        If Me.Visible Then
            If LectQrCode.CompteurAffichages Mod 2 = 1 Then
                LectQrCode.CompteurAffichages = LectQrCode.CompteurAffichages
            End If
            LectQrCode.CompteurAffichages = LectQrCode.CompteurAffichages + 1
            Dim tonPortEstOuvert = True
            If LectQrCode.lectQrCode_Instance.port Is Nothing Then
                tonPortEstOuvert = False
            Else
                tonPortEstOuvert = LectQrCode.lectQrCode_Instance.port.IsOpen
            End If

            If LectQrCode.lectQrCode_Instance.type = LectQrCode.typeLecture.apcv And tonPortEstOuvert = False Then
                LectQrCode.lectQrCode_Instance.EcouterLecteurQrCode(LectQrCode.lectQrCode_Instance.type)
            End If

            LectQrCode.lectQrCode_Instance.messageErreur = ""
            LectQrCode.lectQrCode_Instance.idPresc = ""
            tbQrCode.ForeColor = Color.White
            ' Cleared while bloqueChangeText is still set from the previous read, so emptying the
            ' box starts no reader thread.
            tbQrCode.Text = ""
            tbQrCode.Focus()
            ' Centres on the primary screen: a 1920-pixel screen and a 400-pixel form give Left =
            ' 760.
            Me.Left = (Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2)
            Me.Top = (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2)
            Me.TopMost = True
            ' Re-arms TextChanged only after the box is reset, so the next scanned character
            ' starts a new read.
            bloqueChangeText = False
        End If
    End Sub

    Private Sub tbQrCode_KeyDown(sender As Object, e As KeyEventArgs) Handles tbQrCode.KeyDown

    End Sub

    ''' <summary>
    ''' Fills the global VITALE structure and ApcvService.ins_assure_apcv from identity-card data as
    ''' if a Vitale card had been read, with a single beneficiary at index 1. Any failure, such as a
    ''' missing birth date, is stored in messageErreur instead of being thrown.
    ''' </summary>
    Public Sub creerStructureVitaleDeIdentite(ByRef infosIdentite As LectQrCode.InfosCarteIdentiteClass)
        Try
            chargerconstcommelirevitale()
            chargerconstcommedroitsvitaleunquarante()
            ApcvService.ins_assure_apcv.Clear() 'sert à gerer les données de l'apcv
            Dim assure As New INDIVIDU_INS
            numserie = ""
            VITALE = New cartevitale
            VITALE.accidenttravail.Type = 0
            VITALE.accidenttravail.Fields = New String(0) {}
            VITALE.accidenttravail.FieldsCount = 0
            VITALE.amofamille.Type = 0
            VITALE.amofamille.Fields = New String(0) {}
            VITALE.amofamille.FieldsCount = 0
            VITALE.Initialize()
            VITALE.cbenef(1).nbdonneescomp = 0
            VITALE.cbenef(1).nbmutuelle = 0
            VITALE.cbenef(1).nbpercc = 0
            VITALE.cbenef(1).nbperdamo = 0
            VITALE.cbenef(1).nbpermutuelle = 0
            VITALE.assure.Fields = New String(14) {}
            VITALE.assure.Type = 101
            VITALE.assure.Fields(VITALE_NUMERO_SERIE) = ""
            VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION) = ""
            ' The INS is split into all but its last two characters and a two-character key, so
            ' "123456789012345" gives "1234567890123" and "45"; an empty INS leaves both empty.
            If infosIdentite.ins.Length > 0 Then
                VITALE.assure.Fields(VITALE_NUMERO_IMMAT) = Mid(infosIdentite.ins, 1, infosIdentite.ins.Length - 2)
                VITALE.assure.Fields(VITALE_CLE_MATRICULE) = Strings.Right(infosIdentite.ins, 2)
            Else
                VITALE.assure.Fields(VITALE_NUMERO_IMMAT) = ""
                VITALE.assure.Fields(VITALE_CLE_MATRICULE) = ""
            End If
            VITALE.assure.Fields(VITALE_CODE_REGIME) = "00"
            VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0000"
            VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "000"
            VITALE.assure.Fields(VITALE_CODE_GESTION) = "00"
            ' New SSVBloc(1) creates slots 0 and 1; only slot 1 is filled.
            VITALE.benef = New SSVBloc(1) {}
            assure.ins_histo = New List(Of INS)
            Dim insIdentite As New INS
            insIdentite.OID = infosIdentite.insOID
            insIdentite.dateVerif = Date.Now
            If infosIdentite.ins.Length > 0 Then
                insIdentite.num_identifiant = Mid(infosIdentite.ins, 1, infosIdentite.ins.Length - 2)
                insIdentite.cle = Strings.Right(infosIdentite.ins, 2)
            Else
                insIdentite.num_identifiant = ""
                insIdentite.cle = ""
            End If
            assure.ins_histo.Add(insIdentite)
            assure.NirIndividu = infosIdentite.ins
            assure.sexe = infosIdentite.genre
            ' dateDeNaissance.Value throws if no date was read, which the Catch turns into
            ' messageErreur.
            assure.DateNaissance = infosIdentite.dateDeNaissance.Value.ToString("yyyy-MM-dd")
            assure.LieuNaissance = infosIdentite.lieuNaissance
            assure.nom_naissance = infosIdentite.nomFamille

            assure.prenom = infosIdentite.prenom
            ' With no single first name, the first space-separated word of prenoms is used, so
            ' "Jean Paul" gives "Jean".
            If assure.prenom.Length = 0 Then
                assure.prenom = infosIdentite.prenoms.Split(" ")(0)
            End If
            assure.prenoms = infosIdentite.prenoms
            assure.nom_utilise = infosIdentite.nomUtilise
            ApcvService.ins_assure_apcv.Add(assure)
            ' New String(17) gives 18 slots, matching FieldsCount.
            VITALE.benef(1).Fields = New String(17) {}
            VITALE.benef(1).FieldsCount = 18
            VITALE.benef(1).Type = 104
            VITALE.benef(1).Fields(VITALE_NOM_PATRO) = videsinothing(infosIdentite.nomFamille)
            VITALE.benef(1).Fields(VITALE_NOM_USUEL) = assure.nom_utilise
            VITALE.benef(1).Fields(VITALE_PRENOM) = assure.prenom
            Dim splitdate = infosIdentite.dateDeNaissance.Value.ToString("yyyy-MM-dd")
            ' Rebuilds the date as yyyyMMdd plus "0000", so 1985-03-07 becomes "198503070000".
            VITALE.benef(1).Fields(VITALE_DATE_NAISSANCE) = splitdate.Substring(0, 4) & splitdate.Substring(5, 2) & splitdate.Substring(8, 2) & "0000"
            VITALE.benef(1).Fields(VITALE_RANG_GEMELLAIRE) = "1"
            If infosIdentite.ins.Length > 0 Then
                VITALE.benef(1).Fields(VITALE_NIR_CERTIFIE) = Mid(infosIdentite.ins, 1, infosIdentite.ins.Length - 2)
                VITALE.benef(1).Fields(VITALE_CLE_NIR_CERTIFIE) = Strings.Right(infosIdentite.ins, 2)

            Else
                VITALE.benef(1).Fields(VITALE_NIR_CERTIFIE) = ""
                VITALE.benef(1).Fields(VITALE_CLE_NIR_CERTIFIE) = ""
            End If

            VITALE.benef(1).Fields(VITALE_QUALITE) = "0"
            indbvit = 2
        Catch ex As Exception
            LectQrCode.lectQrCode_Instance.messageErreur = ex.Message
        End Try
    End Sub
End Class
