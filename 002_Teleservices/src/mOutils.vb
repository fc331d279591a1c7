' Utility routines for the surrounding program: opening web pages through the shell, starting and
' killing processes, starting a remote-assistance program, copying folder trees, building and
' posting HL7 v2 messages when a patient identity status changes, and listing top-level windows
' through user32. They read globals defined elsewhere, such as nomApplication, situcps, situec,
' tcecini and teleservices_lib_dmp. The HL7 chain runs logChangementStatut, then
' getLogModificationHL7, then getPatientXDSId. Option Compare Text makes every "=" string
' comparison here case-insensitive, including the tests on process and application names.
Option Compare Text

Imports System.Globalization
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Timers
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography

Imports System.Security.Cryptography.X509Certificates


Public Module mOutils

#Region "fisuti32_ListeFenetres"
    ' Liste les fenêtres
    Const CPT_CLASSNAMESIZE As Integer = 256
    ''' <summary>
    ''' Both buffers are built with one extra character beyond these sizes, and the API calls
    ''' receive exactly these sizes, so longer class names or captions are cut off rather than
    ''' overflowing.
    ''' </summary>
    Const CPT_CAPTIONSIZE As Integer = 256
    ''' <summary>
    ''' Marker placed before each field and once after the last one in the text built by
    ''' fisuti32_ListeFenetres.
    ''' </summary>
    Const CPT_SEPAR As String = "<#F>"

    'Teleassistance
    ' Recherche une fenêtre
    Private Declare Auto Function FindWindowEx Lib "user32.dll" ( _
    ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, _
    ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr

    ' Récupère la classe d'une fenêtre
    Public Declare Auto Function GetClassName Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

    ' Récupère le titre d'une fenêtre
    Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal lpWindowText As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

    ' Fonction de récupération du parent de la fenêtre handlée
    Private Declare Auto Function GetParent Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr

    ''' <summary>
    ''' Passes the address in Declare32Struct.siteinternet to ShellExecute with the "Open" verb, so
    ''' the default handler opens it; show command 1 displays the window normally, and the return
    ''' value is discarded.
    ''' </summary>
    Public Sub SiteFISI(ByRef frm As Form)
        Dim retVal As Object
        Dim command As String
        command = "Open"
        retVal = ShellExecute(frm.Handle.ToInt32, command, Declare32Struct.siteinternet, vbNullString, vbNullString, 1)
        Return
    End Sub

    ''' <summary>
    ''' Escapes chaine with Uri.EscapeDataString before appending it as the q parameter of a maps
    ''' search, so "1 rue X" is sent as "1%20rue%20X" and characters such as &amp; cannot break the
    ''' query; chaine itself is not modified.
    ''' </summary>
    Public Sub Plangoogle(ByRef frm As Form, ByRef chaine As String)
        Dim retVal As Object
        Dim command As String
        command = "Open"
        retVal = ShellExecute(frm.Handle.ToInt32, command, "http://maps.google.fr/maps?f=q&hl=fr&geocode=&q=" & Uri.EscapeDataString(chaine), vbNullString, vbNullString, 1)

        Return
    End Sub

    ''' <summary>
    ''' Returns as soon as Start returns and does not wait for the program to exit; exceptions from
    ''' Start reach the caller, and an empty WorkingDirectory leaves the directory choice to
    ''' Process.
    ''' </summary>
    Public Sub LancerProcessSimple(ByVal processName As String, Optional ByVal arguments As String = "", Optional ByVal WorkingDirectory As String = "")
        Dim processStarted As Boolean


        Dim process1 As New Process()
        process1.StartInfo.FileName = processName
        process1.StartInfo.Arguments = arguments

        process1.StartInfo.WorkingDirectory = WorkingDirectory

        process1.EnableRaisingEvents = False

        'Vérification que le logiciel a été suffisamment lancé
        processStarted = process1.Start()

        If processStarted = False Then
            processName = processName
        End If

    End Sub
    ''' <summary>
    ''' Lookups go from the most literal name to the least: "C:\x\app.exe" is tried as "app.exe",
    ''' then "app.exe (32 bits)", then "app.exe (64 bits)", and finally "app" once the extension is
    ''' removed. Every match of the first lookup that succeeds is killed.
    ''' </summary>
    Public Sub killAllProcessByName(ByVal processName As String)
        processName = IO.Path.GetFileName(processName)
        Dim processAr As Diagnostics.Process() = Diagnostics.Process.GetProcessesByName(processName)

        If processAr.Count = 0 Then
            processAr = Diagnostics.Process.GetProcessesByName(processName & " (32 bits)")
        End If
        If processAr.Count = 0 Then
            processAr = Diagnostics.Process.GetProcessesByName(processName & " (64 bits)")
        End If
        If processAr.Count = 0 Then
            processName = IO.Path.GetFileNameWithoutExtension(processName)
            processAr = Diagnostics.Process.GetProcessesByName(processName)
        End If
        If processAr.Count > 0 Then
            For pp As Integer = 0 To processAr.Count - 1
                processAr(pp).Kill()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Starts the remote-assistance program named by processTeleAssistance, trying the external
    ''' launcher first and the direct start only if the launcher path did not succeed; frmSync is
    ''' used only to open the web site after a failure.
    ''' </summary>
    Public Sub lancerTeleassistance(processTeleAssistance As String, ByRef frmSync As Form)
        Try
            Dim processAr As Diagnostics.Process()

            Dim estLanceurExterne As Boolean = False
            Dim lanceurTeleassistance As String = Application.StartupPath & "/Lanceur_Tele_Assistance.exe"
            If (processTeleAssistance = "Teamviewer") And File.Exists(lanceurTeleassistance) Then
                ' The launcher counts as success only if it starts and exits within 5000 ms; a
                ' timeout or any exception leaves estLanceurExterne False, so the direct start
                ' below runs instead.
                Try
                    Using process1 As New Process()

                    process1.StartInfo.FileName = lanceurTeleassistance

                    process1.StartInfo.Arguments = ""

                    process1.EnableRaisingEvents = False

                    'Vérification que le logiciel a été suffisamment lancé
                    If process1.Start AndAlso process1.WaitForExit(5000) Then
                        estLanceurExterne = True
                    End If
                    End Using
                Catch ex As Exception

                End Try
            End If

            ' Running instances are looked up under the plain name and both bitness suffixes;
            ' Cancel disposes them and returns without starting anything, while OK kills each one
            ' before the new start.
            If estLanceurExterne = False Then
                processAr = Diagnostics.Process.GetProcessesByName(processTeleAssistance)

                If processAr.Count = 0 Then
                    processAr = Diagnostics.Process.GetProcessesByName(processTeleAssistance & " (32 bits)")
                End If
                If processAr.Count = 0 Then
                    processAr = Diagnostics.Process.GetProcessesByName(processTeleAssistance & " (64 bits)")
                End If
                If processAr.Count > 0 Then
                    If DialogResult.OK = MessageBox.Show("D'autres instances de " + processTeleAssistance + " sont en cours d'execution, celles -ci vont être fermées?", "", MessageBoxButtons.OKCancel) Then
                        For pp As Integer = 0 To processAr.Count - 1
                            processAr(pp).Kill()
                            processAr(pp).Dispose()
                        Next
                    Else
                        For pp As Integer = 0 To processAr.Count - 1
                            processAr(pp).Dispose()
                        Next
                        Return
                    End If
                End If
                ' For the launcher name, the executable depends on nomApplication; any other name
                ' maps to StartupPath/<name>.exe, so "X" starts StartupPath/X.exe.
                Using process1 As New Process()
                If processTeleAssistance = "Teamviewer" Then
                    If nomApplication = "TELTAREX" Then
                        process1.StartInfo.FileName = Application.StartupPath & "/Tele_Assistance_Teltarex.exe"
                    Else
                        process1.StartInfo.FileName = Application.StartupPath & "/Tele_Assistance_Fisi.exe"
                    End If
                Else
                    process1.StartInfo.FileName = Application.StartupPath & "/" & processTeleAssistance & ".exe"
                End If
                process1.StartInfo.Arguments = ""
                process1.EnableRaisingEvents = False

                'Vérification que le logiciel a été suffisamment lancé
                If Not process1.Start Then
                    ' Start returns False when no new process was created; a missing executable
                    ' raises an exception instead, which is handled by the outer Catch with the
                    ' same messages.
                    If nomApplication = "TELTAREX" Then
                        MessageBox.Show("Impossible de Lancer la Teleassistance")
                    Else
                        'Chercher ou l'installer
                        If MessageBox.Show("Impossible de Lancer la Teleassistance, veuillez la télécharger sur le site Web de FISI" + vbNewLine + "Voulez vous ouvrir le Site Web ?", "Lancement Impossible", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            SiteFISI((frmSync))
                        End If
                    End If
                End If
                End Using

            End If
        Catch ex As Exception
            ' For TELTAREX, failures are silent here.
            If nomApplication = "TELTAREX" Then

            Else
                'Chercher ou l'installer
                If MessageBox.Show("Impossible de Lancer la Teleassistance, veuillez la télécharger sur le site Web de FISI" + vbNewLine + "Voulez vous ouvrir le Site Web ?", "Lancement Impossible", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    SiteFISI(frmSync)
                End If
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Creates the target first, so the file copies always have a folder to land in. Files are
    ''' copied with overwrite on, then each subfolder is recreated and handled by a recursive call,
    ''' so the recursion depth equals the depth of the source tree. Copying a\f.txt and a\b\g.txt
    ''' into c gives c\f.txt and c\b\g.txt.
    ''' </summary>
    Public Sub CopyAllFolder(source As DirectoryInfo, target As DirectoryInfo)
        Directory.CreateDirectory(target.FullName)

        ' Copy each file into the new directory.
        For Each fi As FileInfo In source.GetFiles()
            fi.CopyTo(Path.Combine(target.FullName, fi.Name), True)
        Next

        ' Copy each subdirectory using recursion.
        For Each diSourceSubDir As DirectoryInfo In source.GetDirectories()
            Dim nextTargetSubDir As DirectoryInfo = target.CreateSubdirectory(diSourceSubDir.Name)

            CopyAllFolder(diSourceSubDir, nextTargetSubDir)
        Next
    End Sub

    Public Sub sendHL7Message(message As String)
        ' adresse du serveur HL7 : section [HL7] de tcsoin.ini
        Dim adresse As String = Space(255)
        ' GetPrivateProfileString reads key adresse of section [HL7] in the file tcecini, falls
        ' back to the built-in default, and returns the number of characters copied; Left then
        ' trims the space padding of the 255-character buffer.
        Dim longueur As Integer = GetPrivateProfileString("HL7", "adresse", "https://203.0.113.10:10011", adresse, 255, tcecini)
        adresse = Left(adresse, longueur)
        ' WebRequest.Create yields an HttpWebRequest only for http or https addresses, which the
        ' assignment needs.
        Dim request As Net.HttpWebRequest = Net.WebRequest.Create(adresse)
        request.Method = "POST"

        ' Set the ContentType property of the WebRequest.
        request.ContentType = "application/hl7-v2"

        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(message)

        ' Set the ContentLength property of the WebRequest.
        request.ContentLength = byteArray.Length

        ' Get the request stream.
        Using dataStream As Stream = request.GetRequestStream()
            ' Write the data to the request stream.
            dataStream.Write(byteArray, 0, byteArray.Length)
        End Using

        ' Get the response.
        Using response As Net.HttpWebResponse = request.GetResponse()
            ' Get the stream containing content returned by the server.
            ' The using block ensures the stream is automatically closed.
            Using dataStream As Stream = response.GetResponseStream()
                ' Open the stream using a StreamReader for easy access.
                Using reader As New StreamReader(dataStream)
                    ' Read the content.
                    Dim responseFromServer = reader.ReadToEnd()
                    ' Display the content.
                    Console.WriteLine("Response: " & responseFromServer)
                End Using
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Appends the HL7 text to the .hl7 file under StartupPath/TLSI, each message preceded by a
    ''' newline; this write sits outside the Try, so its errors reach the caller. The history entry
    ''' is written only if the patient is found, and its errors are swallowed.
    ''' </summary>
    Public Sub logChangementStatut(ByVal old_statut As INDIVIDU_INS, ByVal new_statut As INDIVIDU_INS, idPatient As String)

        Dim msgHL7 As String = getLogModificationHL7(idPatient, old_statut, new_statut)

        Dim patientInfos As donnpatass = teleservices_librairie.getInfosPatientBaseIdent(idPatient)
        If msgHL7.Length > 0 Then
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiINS_IHE_PAM.hl7", vbNewLine + msgHL7, True)
        End If

        If Not patientInfos Is Nothing Then
            Try
                Dim txtLog As String = "ANCIEN STATUT : " + old_statut.ins_histo(0).statut.ToString + " -  NOUVEAU STATUT : " + new_statut.ins_histo(0).statut.ToString
                ' Leaving Qualifiee for any other status logs the invalidation text and passes
                ' Nothing instead of the new identity; every other transition passes new_statut.
                If old_statut.ins_histo(0).statut = statutIdentite.Qualifiee And Not new_statut.ins_histo(0).statut = statutIdentite.Qualifiee Then
                    ' Infirmer Matricule INS & NUMID 1
                    INSservice.logMessageSimpleDALNERIA_INS_HISTO(patientInfos, txtLog + ", Matricule INS & OID invalidés", Nothing)
                Else
                    INSservice.logMessageSimpleDALNERIA_INS_HISTO(patientInfos, txtLog, new_statut)
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Gives the identifier for entry indexIns. An index past the end returns "", which the caller
    ''' treats as having no old identifier. Only Qualifiee yields num_identifiant, cle,
    ''' "^^ISO^", OID, "^NH^^" and the check date as yyyyMMdd. Every other status yields seven empty
    ''' components.
    ''' </summary>
    Public Function getPatientXDSId(ByRef ins_histo As List(Of INS), ByVal indexIns As Short, ByVal new_statut As statutIdentite) As String
        ' For a Qualifiee entry with num_identifiant "N", cle "K" and OID "O", the result is
        ' "NK^^ISO^O^NH^^" followed by the check date as eight yyyyMMdd digits.
        If indexIns >= ins_histo.Count Then
            getPatientXDSId = ""
        Else
            Dim newIns As INS = ins_histo.Item(indexIns)
            Dim patientId As String = ""
            If newIns.statut = statutIdentite.Qualifiee Then
                patientId = newIns.num_identifiant + newIns.cle + "^^ISO^" + newIns.OID + "^NH^^"
                patientId += newIns.dateVerif.ToString("yyyyMMdd")
            Else
                patientId = "^^^^^^^"
            End If

            getPatientXDSId = patientId
        End If

    End Function

    ''' <summary>
    ''' Returns "" when there is no DMP library, no patient, no card fields in situcps(situec), or
    ''' any exception. Otherwise it builds an ADT A31 message (MSH, EVN, PID, PV1) and, after a
    ''' status or identifier change, appends an A47 message holding the old identifier.
    ''' </summary>
    Public Function getLogModificationHL7(idPatient As String, old_ins As INDIVIDU_INS, new_ins As INDIVIDU_INS) As String
        Dim currentTime As DateTime = DateTime.Now

        Dim logHL7 As String 'ADT^A05
        Try
            If teleservices_lib_dmp Is Nothing Then
                getLogModificationHL7 = ""
                Exit Function
            End If

            Dim patientInfos As donnpatass = teleservices_librairie.getInfosPatientBaseIdent(idPatient)
            If patientInfos Is Nothing Then
                getLogModificationHL7 = ""
                Exit Function
            End If
            If situcps(situec).Fields Is Nothing Then
                getLogModificationHL7 = ""
                Exit Function
            End If

            ' Fields(7) of the current card entry fills both facility fields; the header ends with
            ' "||" so the message type appended next lands in the same MSH segment.
            Dim enteteMessage As String = "MSH|^~\&|" + nomApplication + "|" + situcps(situec).Fields(7) + "|" + nomApplication + "|" + situcps(situec).Fields(7) + "|" + currentTime.ToString("yyyyMMddHHmmss") + "||"
            Dim enteteEvenement As String = "EVN|A05|" + currentTime.ToString("yyyyMMddHHmmss") + "||" + vbNewLine

            logHL7 = enteteMessage

            ' The control id is "M" followed by the time as yyMMddHHmmss, so two messages built
            ' within the same second share an id.
            logHL7 += "ADT^A31^ADT_A05" + "|" + "M" + Date.Now.ToString("yyMMddHHmmss") + "|" + "P" + "|2.5^FRA^2.4|" + vbNewLine

            logHL7 += enteteEvenement

            Dim datnais As String = ""

            Dim formatDate As DateTime
            ' A birth date such as "05/03/1990" becomes "19900305"; any text not in dd/MM/yyyy
            ' form leaves the field empty.
            If DateTime.TryParseExact(patientInfos.datenais, "dd/MM/yyyy", Nothing, DateTimeStyles.None, formatDate) Then
                datnais = formatDate.ToString("yyyyMMdd")
            End If

            Dim patientXDSId As String = getPatientXDSId(new_ins.ins_histo, 0, new_ins.ins_histo(0).statut)

            Dim adresse As String = ""
            ' CR+LF pairs become the HL7 escape \X0D\ and leftover bare LF characters are removed,
            ' so the street stays within one segment.
            adresse = patientInfos.adresse.Replace(vbNewLine, "\X0D\")
            adresse = adresse.Replace(Chr(10), "")
            ' The birth name is always sent as type L; a non-empty used name that differs is added
            ' as a D repetition, with the first name used and defaulting to prenom. This default
            ' is written back into patientInfos.
            Dim identitePatient As String = patientInfos.nomNaissance + "^" + patientInfos.prenom + "^^^^^L"
            If Not (patientInfos.nom = patientInfos.nomNaissance) And patientInfos.nom.Length > 0 Then
                If patientInfos.prenomUtilise.Length = 0 Then patientInfos.prenomUtilise = patientInfos.prenom
                identitePatient += "~" + patientInfos.nom + "^" + patientInfos.prenomUtilise + "^^^^^D"
            End If
            Dim adresseAutre As String = ""
            ' Douteuse maps to INVA, Qualifiee to VALI, and every other status to
            ' VIDE.
            Dim statutQualification = "VIDE"
            If new_ins.ins_histo(0).statut = statutIdentite.Douteuse Then
                statutQualification = "INVA"
            ElseIf new_ins.ins_histo(0).statut = statutIdentite.Qualifiee Then
                statutQualification = "VALI"
            End If

            ' PID-3 carries the identifier, PID-5 the names, PID-7 the birth date, PID-8 the sex
            ' ("H" sent as "M", other values unchanged) and PID-11 the address as
            ' street^^city^^postcode^FRANCE; the qualification code goes at the end.
            Dim segmentPID As String = "PID|1|" & "|" & patientXDSId & "||" & identitePatient & "||" & datnais & "|" & IIf(patientInfos.sexe = "H", "M", patientInfos.sexe) & "|||" & adresse & "^^" & patientInfos.ville & "^^" & patientInfos.cp & "^FRANCE" & "||" & adresseAutre & "|||U||" & patientInfos.identPatient & "||||||||||||||" & statutQualification & vbNewLine
            logHL7 += segmentPID
            logHL7 += "PV1|1|N||||||||||||||||||||" + vbNewLine

            ' The merge message is added only when the new history has more than one entry and the
            ' status or identifier of entry 0 differs from the old entry 0; it reuses the same
            ' header, EVN and PID and adds MRG with the old identifier.
            If (new_ins.ins_histo.Count > 1) Then

                If Not (old_ins.ins_histo(0).statut = new_ins.ins_histo(0).statut) Or Not (old_ins.ins_histo(0).num_identifiant = new_ins.ins_histo(0).num_identifiant) Then
                    Dim oldPatientXDSId As String = getPatientXDSId(old_ins.ins_histo, 0, new_ins.ins_histo(0).statut)
                    If oldPatientXDSId.Length > 0 Then

                        logHL7 += vbNewLine 'Ajout d'un message pour l'historique

                        Dim logHL7Merge As String 'ADT^A05
                        logHL7Merge = enteteMessage
                        logHL7Merge += "ADT^A47^ADT_A05" + "|" + "M" + Date.Now.ToString("yyMMddHHmmss") + "|" + "P" + "|2.5^FRA^2.4|" + vbNewLine

                        logHL7Merge += enteteEvenement

                        logHL7Merge += segmentPID


                        Dim segmentMRG As String = "MRG|" + oldPatientXDSId + vbNewLine
                        logHL7Merge += segmentMRG

                        logHL7 += logHL7Merge
                    End If
                End If
            End If
        Catch ex As Exception
            getLogModificationHL7 = ""
            Exit Function
        End Try

        Return logHL7

    End Function

    ''' <summary>
    ''' Walks all top-level windows, collecting class and caption as
    ''' "&lt;#F&gt;class&lt;#F&gt;caption" for each kept window, plus a final "&lt;#F&gt;". Returns
    ''' the length and sets pBuf; it returns -1 and leaves pBuf unchanged when lBuf is not positive
    ''' or the text is longer than lBuf.
    ''' </summary>
    Public Function fisuti32_ListeFenetres(ByRef pBuf As String, lBuf As Integer, lWithCaptionOnly As Integer, lAppOnly As Integer) As Integer
        Dim hwndCourante As IntPtr
        Dim hwndSuivante As IntPtr
        Dim hwndParent As IntPtr
        Dim strTemp As New System.Text.StringBuilder(CPT_CLASSNAMESIZE + 1)
        Dim strTemp2 As New System.Text.StringBuilder(CPT_CAPTIONSIZE + 1)
        Dim strBuf As New System.Text.StringBuilder
        Dim lLenBuf As Integer


        If lBuf <= 0 Then
            Return -1
        End If

        'récupération de la 1ere fenêtre de l'utilisateur
        hwndCourante = IntPtr.Zero
        hwndSuivante = IntPtr.Zero
        hwndParent = IntPtr.Zero

        Trace.WriteLine("-------------------------------------")
        Do
            'parcours des fenêtres visibles
            hwndCourante = FindWindowEx(IntPtr.Zero, hwndSuivante, Nothing, Nothing)
            If hwndCourante.Equals(IntPtr.Zero) Then Exit Do 'for fini

            'récupération de la class de la fenetre courante
            GetClassName(hwndCourante, strTemp, CPT_CLASSNAMESIZE)
            GetWindowText(hwndCourante, strTemp2, CPT_CAPTIONSIZE)
            'recupération du parent de la fenêtre courante
            hwndParent = GetParent(hwndCourante)

            ' A non-zero lWithCaptionOnly skips windows with an empty caption; a non-zero lAppOnly
            ' keeps only windows whose GetParent result is zero.
            If (lWithCaptionOnly <> 0 AndAlso strTemp2.Length > 0) OrElse (lWithCaptionOnly = 0) Then
                If (lAppOnly <> 0 AndAlso hwndParent.Equals(IntPtr.Zero)) OrElse (lAppOnly = 0) Then
                    Trace.WriteLine(String.Format("WindowClass={0}     Caption={1}", strTemp.ToString, strTemp2.ToString))
                    strBuf.Append(CPT_SEPAR)
                    strBuf.Append(strTemp.ToString)
                    strBuf.Append(CPT_SEPAR)
                    strBuf.Append(strTemp2.ToString)
                End If
            End If

            hwndSuivante = hwndCourante
        Loop Until hwndCourante.Equals(IntPtr.Zero)

        ' With windows A (caption "x") and B (no caption), and captions required, the text is
        ' "<#F>A<#F>x<#F>", so the length returned is 14; when no window is kept, the text stays
        ' empty and 0 is returned.
        If strBuf.Length > 0 Then strBuf.Append(CPT_SEPAR)

        If strBuf.Length > lBuf Then
            Return -1
        Else
            pBuf = strBuf.ToString
            Return strBuf.Length
        End If

    End Function
#End Region

End Module
