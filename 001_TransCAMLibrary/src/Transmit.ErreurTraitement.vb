' Records processing errors in the ERREURS_RSP table, loads the VITALE card opposition list from a
' received file, counts back working days, and totals the pending send lots. All of them use the
' shared DAO database base_envoi. The opposition loader reports its own failures through
' TransGenererErreurTraitement, which also increments the shared counter trans_nberreurtrait for
' each error row it writes.
Option Explicit On
Imports System.IO
Imports System.IO.Compression
Imports DAO
Imports Microsoft.VisualBasic.Compatibility

Partial Module Transmit

    '--------------------------------------------------------------------------------
    'Mise en place d'un traitement d'erreur applicatif
    '--------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------
    Function TransGenererErreurTraitement(ByVal nofse As Integer, ByVal NoLot As Integer, ByVal libelle As String, ByVal remarques As String, ByVal codebal As Object, ByVal nomfichier As Object, ByVal cheminfichier As Object,
                                          Optional ByVal sujet_message As String = "", Optional ByVal typeLotFSE As String = "", Optional ByVal typeLotDRE As String = "") As Object 'Crée une erreur de traitement

        ' Under Resume Next, a failing statement is skipped and the function still reaches the
        ' end, so it returns True even when nothing was written.
        On Error Resume Next


        Dim rserreur As Recordset
        typeLotFSE = Trim(typeLotFSE) 'trim sur le string tu filtres exactement ce que tu veux !


        rserreur = base_envoi.OpenRecordset("select * from ERREURS_RSP", RecordsetTypeEnum.dbOpenDynaset)
        Dim bouclegen As Boolean = False

        ' When a subject is given, one error row is written per matching envoi_lot row (narrowed
        ' to ENV_CODE = NoLot when NoLot is non-zero), and nofse is ignored for those rows.
        If Not IsNothing(sujet_message) Then
            If (Trim(sujet_message) <> "") Then
                Dim rsmessage As Recordset
                If (NoLot = 0) Then
                    rsmessage = base_envoi.OpenRecordset("select * from envoi_lot where env_rss_sujet = '" & Replace(sujet_message, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
                Else
                    rsmessage = base_envoi.OpenRecordset("select * from envoi_lot where env_rss_sujet = '" & Replace(sujet_message, "'", "''") & "' and ENV_CODE = " & NoLot, RecordsetTypeEnum.dbOpenDynaset)

                End If
                While Not rsmessage.EOF

                    Dim TrtIfLot As Boolean = False
                    If NullDonneZero(rsmessage.Fields("ENV_ARL_NO_LOT")) > 0 Then
                        ' And binds tighter than Or, so an empty filter accepts every lot;
                        ' otherwise the lot's type must appear inside the filter string. Lots that
                        ' have an ENV_ARL_NO_LOT use the FSE filter, and the others use the DRE
                        ' filter.
                        If (Len(typeLotFSE) = 0) Or (Len(typeLotFSE) > 0) And (InStr(typeLotFSE, TransRecupTypeLot(rsmessage.Fields("ENV_CODE").Value)) <> 0) Then TrtIfLot = True
                    Else
                        If (Len(typeLotDRE) = 0) Or (Len(typeLotDRE) > 0) And (InStr(typeLotDRE, TransRecupTypeLot(rsmessage.Fields("ENV_CODE").Value)) <> 0) Then TrtIfLot = True
                    End If
                    If (TrtIfLot = True) Then
                        rserreur.AddNew()
                        ' The timestamp is stored as text built from the current culture's date
                        ' and time formats.
                        rserreur.Fields("ERSP_DATE_RSP").Value = CStr(Today) & " " & CStr(TimeOfDay)
                        rserreur.Fields("ERSP_NO_FSE").Value = 0
                        rserreur.Fields("ERSP_NO_LOT").Value = rsmessage.Fields("ENV_CODE").Value
                        ' A null or zero ENV_ARL_NO_LOT means the lot is a DRE lot, so its DRE
                        ' transmission number is recorded instead.
                        If NullDonneZero(rsmessage.Fields("ENV_ARL_NO_LOT")) = 0 Then
                            rserreur.Fields("ERSP_NO_LOT_TRANS").Value = rsmessage.Fields("ENV_ARL_NO_LOT_DRE").Value
                        Else
                            rserreur.Fields("ERSP_NO_LOT_TRANS").Value = rsmessage.Fields("ENV_ARL_NO_LOT").Value
                        End If
                        ' Text is cut to the column widths: 100 characters for the label, 255 for
                        ' the file name and path.
                        rserreur.Fields("ERSP_LIBELLE").Value = Left(libelle, 100)
                        rserreur.Fields("ERSP_REMARQUES").Value = remarques
                        rserreur.Fields("ERSP_CODEBAL").Value = codebal
                        rserreur.Fields("ERSP_NOM_FICHIER").Value = Left(CStr(nomfichier), 255)
                        rserreur.Fields("ERSP_CHEMIN_FICHIER").Value = Left(CStr(cheminfichier), 255)
                        rserreur.Update()
                        trans_nberreurtrait = trans_nberreurtrait + 1
                    End If
                    ' This is set for every row with the subject, even one rejected by the type
                    ' filter, so a subject that matches only filtered-out lots produces no error
                    ' row at all.
                    bouclegen = True
                    rsmessage.MoveNext()

                End While
                rsmessage.Close()
            End If
        End If
        ' Fallback path: exactly one error row carries nofse and NoLot as given, and its
        ' transmission number is looked up from the lot when NoLot is non-zero.
        If Not bouclegen Then
            'Ajout de l'erreur
            rserreur.AddNew()
            rserreur.Fields("ERSP_DATE_RSP").Value = CStr(Today) & " " & CStr(TimeOfDay)
            rserreur.Fields("ERSP_NO_FSE").Value = nofse
            rserreur.Fields("ERSP_NO_LOT").Value = NoLot
            If (NoLot <> 0) Then
                Dim rsmessage As Recordset = base_envoi.OpenRecordset("select * from envoi_lot where env_code = " & NoLot, RecordsetTypeEnum.dbOpenDynaset)
                If (Not rsmessage.EOF) Then
                    If NullDonneZero(rsmessage.Fields("ENV_ARL_NO_LOT")) = 0 Then
                        rserreur.Fields("ERSP_NO_LOT_TRANS").Value = rsmessage.Fields("ENV_ARL_NO_LOT_DRE").Value
                    Else
                        rserreur.Fields("ERSP_NO_LOT_TRANS").Value = rsmessage.Fields("ENV_ARL_NO_LOT").Value
                    End If
                End If
                rsmessage.Close()
            End If
            rserreur.Fields("ERSP_LIBELLE").Value = Left(libelle, 100)
            rserreur.Fields("ERSP_REMARQUES").Value = remarques
            rserreur.Fields("ERSP_CODEBAL").Value = codebal
            ' DBNull is stored as is rather than passed through CStr and Left, so callers can
            ' leave the file columns empty.
            If nomfichier Is System.DBNull.Value Then
                rserreur.Fields("ERSP_NOM_FICHIER").Value = nomfichier
            Else
                rserreur.Fields("ERSP_NOM_FICHIER").Value = Left(CStr(nomfichier), 255)
            End If
            If cheminfichier Is System.DBNull.Value Then
                rserreur.Fields("ERSP_CHEMIN_FICHIER").Value = cheminfichier
            Else
                rserreur.Fields("ERSP_CHEMIN_FICHIER").Value = Left(CStr(cheminfichier), 255)
            End If
            rserreur.Update()
            trans_nberreurtrait = trans_nberreurtrait + 1
        End If

        rserreur.Close()
        TransGenererErreurTraitement = True
    End Function

    '
    '
    '  Traitement des listes d'opposition VITALE
    '
    '
    Function TransGenererListeOpposition(ByRef pFile As String) As Boolean

        ' The error handler leaves the return value at its default of False.
        On Error GoTo traite_erreur

        MsgBox("Vous avez reçu une nouvelle liste d'opposition VITALE." & vbCrLf _
               & "Le traitement de cette liste peut prendre plusieurs minutes " & vbCrLf _
               & "et ne doit pas être interrompu." & vbCrLf & vbCrLf _
               & "Appuyez sur OK pour commencer le traitement...", MsgBoxStyle.Information, "TransCAM")

        ' Init variables:
        Dim vMoisRef As String, _
                    version As String, nbnoserie As Short, nbtot As String, _
                    fincrc As String
        Dim i As Integer, nosecu As Integer
        Dim rs As Recordset

        Dim monnoserie As String
        Dim mydate As Date

        Dim result As Integer

        ' The CRC check runs before anything is deleted. Codes -1 (incomplete) and -2 (bad CRC)
        ' log an error and return True, so the file counts as handled. Code -3 (unreadable)
        ' returns False so the file can be tried again.
        result = FISISV_VerifCRCFichier(pFile)
        Select Case result
            Case -1
                TransGenererErreurTraitement(0, 0, "Erreur de traitement d'une liste d'opposition.", "Vous avez recu une liste de cartes Vitale en opposition permanente (Fichier " & pFile & ") mais cette liste est incomplète et ne peut pas être traitée. Vous devez demander demander l'envoi d'une nouvelle liste.", DBNull.Value, DBNull.Value, DBNull.Value)
                TransGenererListeOpposition = True
                Exit Function

            Case -2
                TransGenererErreurTraitement(0, 0, "Erreur de traitement d'une liste d'opposition.", "Vous avez recu une liste de cartes Vitale en opposition permanente (Fichier " & pFile & ") mais cette liste est incorrecte et ne peut pas être traitée (Erreur de CRC). Vous devez demander demander l'envoi d'une nouvelle liste.", DBNull.Value, DBNull.Value, DBNull.Value)
                TransGenererListeOpposition = True
                Exit Function

            Case -3
                TransGenererErreurTraitement(0, 0, "Erreur de traitement d'une liste d'opposition.", "Impossible de lire le fichier " & pFile & ". Fermez toute vos applications et essayez de nouveau.", DBNull.Value, DBNull.Value, DBNull.Value)
                TransGenererListeOpposition = False
                Exit Function
            Case Else

        End Select
        '
        ' read the file
        FileOpen(1, pFile, OpenMode.Binary)

        ' Header layout as read: 20 and 2 skipped characters, 12 characters starting with the list
        ' date as yyyymmdd, a 4-character version, and an 8-character entry count.
        InputString(1, 20)
        InputString(1, 2)
        fincrc = InputString(1, 12)
        version = InputString(1, 4)
        nbtot = InputString(1, 8)
        ' and convert it in DATE
        mydate = CDate(Mid(fincrc, 7, 2) & "/" & Mid(fincrc, 5, 2) & "/" & Left(fincrc, 4))

        ' Get the reference month
        vMoisRef = VB6.Format(DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, mydate), "mmmm yyyy")
        ' The stored reference is the 8-digit date followed by "0000", and the displayed month is
        ' the one after the list date.
        EcrireParametre(bdd, "DATE_REF_OPPV", Left(fincrc, 8) & "0000")
        ' The whole table is emptied before the loop, so an error part-way through leaves a
        ' partial list.
        base_envoi.Execute("delete from oppositionvitale")

        ' Get the length of an printer number
        nbnoserie = Val((Right(version, 1)))
        ' The serial number width comes from the last digit of the version. Each entry is that
        ' many BCD bytes, stored as a 20-digit zero-padded string and inserted only if not already
        ' present, so duplicates in the file collapse to one row.
        For i = 1 To Val(nbtot)
            ' avoid "not responding"
            monnoserie = InputString(1, nbnoserie)
            nosecu = Bcd2Long(monnoserie)
            rs = base_envoi.OpenRecordset("select * from oppositionvitale where noserie ='" & VB6.Format(nosecu, "00000000000000000000") & "'", RecordsetTypeEnum.dbOpenDynaset)
            If rs.EOF Then
                rs.AddNew()
                rs.Fields("noserie").Value = VB6.Format(nosecu, "00000000000000000000")
                rs.Update()
            End If
            ' This keeps the window responsive during the long loop.
            System.Windows.Forms.Application.DoEvents()
            rs.Close()
        Next

        InputString(1, 2)


        ' Teminate
        FileClose(1)

        MsgBox("La nouvelle liste d'opposition VITALE a été prise en compte." _
               & vbCrLf & vbCrLf _
               & "Mois de référence : " & vMoisRef & vbCrLf _
               & "Nombre de cartes VITALE en opposition : " & VB6.Format(nbtot, "0"), MsgBoxStyle.Information, "TransCAM")

        TransGenererListeOpposition = True
        Exit Function

traite_erreur:
        ' File number 1 is hard-coded, so the handler closes it whether or not it was opened.
        FileClose(1)
        erreur("Erreur dans la fonction TransGenererListeOpposition")
        MsgBox("Impossible de traiter la liste d'opposition " & pFile, MsgBoxStyle.Critical, "TransCAM")

    End Function

    ''' <summary>
    ''' Walks backwards from datedebut, which is never counted itself, and returns the date n
    ''' working days earlier. With n = 0 it returns datedebut unchanged. From a Monday with n = 1
    ''' and no holiday in between, it returns the previous Friday.
    ''' </summary>
    Public Function YaNJoursOuvres(ByRef datedebut As Date, ByRef n As Short) As Date
        Dim jo As Short
        Dim jourSemaine As Short
        Dim cd As Date
        cd = datedebut
        jo = 0
        Do While jo < n
            'changement de date
            cd = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, cd)
            'si ce n'est pas un jour férié, ni un week end
            jourSemaine = VB6.Format(cd, "w")
            ' A day counts only when the combined holiday-or-weekend test is zero.
            If (ssvfse.isferie(cd) Or (jourSemaine = 1) Or (jourSemaine = 7)) = 0 Then
                jo = jo + 1
            End If
        Loop
        YaNJoursOuvres = cd

        Exit Function

    End Function

    ''' <summary>
    ''' Returns, through the ByRef arguments, the number of sendable lots and the summed length of
    ''' their decoded blocks. Both are reset to zero first.
    ''' </summary>
    Public Sub recupererStatistiquesLots(ByVal codeRegroupement As String, ByVal fichierUnique As Boolean, ByRef lYEnACombien As Integer, ByRef lCestGrosComment As Integer)
        Dim lDateDuJour As String
        Dim rsLots As Recordset
        Dim sRequete As String

        ' Access date literals between # signs are read month-first, so today's date is formatted
        ' mm/dd/yyyy.
        lDateDuJour = VB6.Format(Today, "mm/dd/yyyy")

        lYEnACombien = 0
        lCestGrosComment = 0
        sRequete = ""
        ' Lots qualify when ENV_ETAT = 1 and their date is empty or not later than today. With a
        ' single file, every grouping counts; otherwise only codeRegroupement counts.
        If fichierUnique Then
            sRequete = " SELECT DISTINCTROW ENVOI_LOT.* " _
                & "From " _
                & "ENVOI_LOT " _
                & "Where (ENVOI_LOT.ENV_ETAT = 1 AND (ENVOI_LOT.ENV_DATE_LOT IS NULL OR ENVOI_LOT.ENV_DATE_LOT <= #" & lDateDuJour & "#)) " _
                & "ORDER BY ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_CODE;"

        Else
            sRequete = "SELECT DISTINCTROW ENVOI_LOT.* " _
                        & "From " _
                        & "ENVOI_LOT " _
                        & "Where ((ENVOI_LOT.ENV_REGROUP_FIC = '" & Replace(codeRegroupement, "'", "''") & "') " _
                        & " And ENVOI_LOT.ENV_ETAT = 1 AND (ENVOI_LOT.ENV_DATE_LOT IS NULL OR ENVOI_LOT.ENV_DATE_LOT <= #" & lDateDuJour & "#)) " _
                        & "ORDER BY ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_CODE;"
        End If

        rsLots = base_envoi.OpenRecordset(sRequete, RecordsetTypeEnum.dbOpenDynaset)

        Do While Not rsLots.EOF
            lYEnACombien += 1

            ' The size adds the length of the first field of the block decoded from ENV_BLOC, not
            ' the length of the raw ENV_BLOC text.
            lCestGrosComment += Len(InterfaceSSV.SSVBuffer2Bloc(CStr(rsLots.Fields("ENV_BLOC").Value)).Fields(0))

            rsLots.MoveNext()
        Loop

        rsLots.Close()
        rsLots = Nothing

    End Sub

End Module
