Option Compare Text

Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Description
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports TLSi_AssertionLibrary

''' <summary>
''' Shared state for every service call. The factory is created on first use by whichever entry
''' point runs first, and the same instance is reused after that.
''' </summary>
Module ServiceCommon

    ' instance de la factory d'assertion
    Dim factory As AssertionFactory = Nothing
    ' indique si les attributs pour la dentisterie sont initialisés
    Dim attributs_initialises As Boolean = False

    ' indique si c'est une carte de test
    Public carte_de_test As Boolean = False


    ''' <summary>
    ''' retourne le message d'erreur code + message en style chaine javascript
    ''' </summary>
    '''<param name="faultException">exception</param>
    Public Function GetMessageFault(ByVal faultException As FaultException, ByRef returnCode As String) As String

        Dim returnMessage As String = ""
        Dim messageFault As MessageFault = faultException.CreateMessageFault()
        Dim messageError As String = "EXCEPTION MESSAGE:" & vbNewLine & faultException.Message & vbNewLine
        Dim errornameSpace As String = "CODE NAMESPACE   : " & faultException.Code.Namespace
        Dim errorName As String = "CODE NAME        : " & faultException.Code.Name

        ' Get the errors collection from a message fault.
        Dim logicalErrors As New Dictionary(Of String, String)
        If (messageFault.HasDetail = True) Then
            Using reader As XmlDictionaryReader = messageFault.GetReaderAtDetailContents
                ' Each element is read whole by ReadElementString, which moves the reader past it.
                ' End tags are consumed separately, so the loop only stops at EOF.
                While (reader.EOF = False)
                    If (reader.NodeType <> XmlNodeType.EndElement) Then
                        Dim KeyInfo As String = reader.LocalName
                        Dim code As String = ""
                        If (reader.AttributeCount <> 0) Then
                            code = reader.GetAttribute("code")
                        End If
                        ' For code "E12" and text "Carte absente", the entry becomes "E12)", two
                        ' line breaks, then "Carte absente".
                        Dim DetailMessage As String = code & ")" & System.Environment.NewLine & System.Environment.NewLine & reader.ReadElementString
                        ' Entries are keyed by element local name. A second element with the same
                        ' name makes Add throw ArgumentException.
                        logicalErrors.Add(KeyInfo, DetailMessage)
                    Else
                        reader.ReadEndElement()
                    End If

                End While
            End Using
        End If

        ' When detail entries exist, only a short header is written and the details follow.
        ' Otherwise the header carries the fault namespace, name and exception message.
        If (logicalErrors.Count > 0) Then

            Dim CodeLibelleErreur As String = "erreur inconnue"
            ' The sub-code may be absent. In that case the label falls back to "erreur inconnue".
            If (Not (messageFault.Code.SubCode Is Nothing)) Then
                CodeLibelleErreur = messageFault.Code.SubCode.Name
            End If
            returnMessage = "erreur lors de l'appel : (" & CodeLibelleErreur & ", " & vbNewLine & "reason = " & messageFault.Reason.ToString & ","
        Else
            returnMessage = errornameSpace & vbNewLine & errorName & vbNewLine & messageError & vbNewLine & "erreur lors de l'appel : (" & messageFault.Code.SubCode.Name & ")" & vbNewLine & "reason = " & messageFault.Reason.ToString() & vbNewLine
        End If

        For Each detailEnumerator As KeyValuePair(Of String, String) In logicalErrors
            returnMessage = returnMessage + detailEnumerator.Value + System.Environment.NewLine
        Next
        returnCode = messageFault.Code.SubCode.Name
        Return returnMessage

    End Function

    Public Function deserializeFromFile(ByVal fichier As String, ByVal type As Type, ByVal namespaceUrl As String) As Object
        Dim rep As Object = Nothing
        ' The file is opened before the Try, so a missing or locked file throws to the caller.
        ' Serialization errors instead go to the console, and Nothing is returned.
        Dim StreamReader As System.IO.StreamReader = New IO.StreamReader(fichier)
        Try
            Dim ser As XmlSerializer = New XmlSerializer(type, namespaceUrl)
            rep = ser.Deserialize(StreamReader)
        Catch ex As Exception
            Console.WriteLine(ex)
        Finally
            StreamReader.Close()
        End Try
        Return rep
    End Function

    ' permet de sérializer un objet dans un fichier
    ' le namespaceUrl est déduit à partir de la première page du wsdl
    Public Sub serializeToFile(ByVal fichier As String, ByVal rep As Object, ByVal namespaceUrl As String)
        ' StreamWriter replaces any existing file. A serialization error is only written to the
        ' console, which can leave a partial or empty file.
        Dim tw As New IO.StreamWriter(fichier)
        Try
            Dim ser As XmlSerializer = New XmlSerializer(rep.GetType(), namespaceUrl)
            ser.Serialize(tw, rep)
        Catch ex As Exception
            Console.WriteLine(ex)
        Finally
            tw.Close()
        End Try
    End Sub

    Public Function initialiser_carte_vitale(ByVal g_resVitale As String, ByRef compteur As Integer) As Boolean
        Try
            If factory Is Nothing Then
                factory = New AssertionFactory
            End If
            ' compteur is passed by reference to the factory, which may update it. Only Lecteur_OK
            ' counts as success.
            Dim statutLecteur As AssertionFactory.Statut_Lecteur = factory.initialiserCarteVitale(g_resVitale, compteur)
            If statutLecteur = AssertionFactory.Statut_Lecteur.Lecteur_OK Then
                Return True
            End If

            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

    Public Sub lireCartePS_Internal(ByVal g_cps As String, ByVal g_resVitale As String, ByVal code_porteur As String)
        Try
            If factory Is Nothing Then
                factory = New AssertionFactory
            End If

            factory.initialize_cps_signature(g_cps, g_resVitale, code_porteur)
            ' Reading a new practitioner card clears the flag. The next service initialization
            ' then rebuilds the attribute statement.
            attributs_initialises = False
        Catch ex As Exception
            ' Log line fields are separated by semicolons: timestamp, REQUETE, ERR, then the
            ' message and full exception text. The line is appended, never overwritten.
            Dim trace As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";" & "ERR" & ";" & ex.Message & " details : " & ex.ToString & vbNewLine
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiADR.log", trace, True)
        End Try
    End Sub

    Public Sub lire_carte_ps_pour_callback(ByVal cpsResource As String, ByVal vitaleResource As String, ByVal codePin As String)
        Fisisv32.FISISV_LireCartePS(cpsResource, vitaleResource, codePin)
    End Sub

    ''' <summary>
    ''' insère les entêtes http
    ''' </summary>
    ''' <param name="endPoint">le point d'accès du service</param>
    Public Function common_service_initialization(ByRef endPoint As ServiceEndpoint, ByVal useVitale As Boolean, ByVal identifiant_Type As String, ByVal code_specialite As String, ByVal cps_id As String, ByVal vitale_id As String, ByVal compteur As Integer, ByVal g_cps As String, ByVal g_resVitale As String) As Boolean

        Dim url As String = ""
        ' Either condition switches every call to the qualification endpoint instead of
        ' production.
        If Mmain.encoursagrement = 1 Or carte_de_test = True Then
            url = "https://qualiflps.services-ps.ameli.fr/lps"
        Else
            url = "https://services-ps.ameli.fr/lps"
        End If
        endPoint.Address = New EndpointAddress(url)
        ' ajout des assertions
        If factory Is Nothing Then
            factory = New AssertionFactory
        End If
        ' The attribute statement is built once and kept across calls until lireCartePS_Internal
        ' clears the flag.
        If attributs_initialises = False Then
            factory.avecSignatureVitale = False
            Dim a1 As New TLSi_AssertionLibrary.SamlAttribute("identifiantFacturation", identifiant_Type)
            Dim a8 As New TLSi_AssertionLibrary.SamlAttribute("codeSpecialiteAMO", "80")
            factory.AttributeStatementPS = New SamlAttributeStatement
            factory.AttributeStatementPS.addAttribute(a1)
            factory.AttributeStatementPS.addAttribute(a8)

            attributs_initialises = True
        End If
        Try
            If factory.initialize_assertions(False, cps_id, vitale_id, compteur, useVitale, g_cps, g_resVitale, 0) = False Then
                Return False
            End If
        Catch ex As AssertionException
            ' An invalid practitioner card is reported as False, like any other init failure.
            ' Every other AssertionException still reaches the caller.
            If (ex.ToString.Contains("CPS non valide")) Then
                Return False
            Else
                Throw 'throw du milieu ... privilégier plutot la propagation de l'exception "AssertionException"
            End If
        End Try

        ' The inspector is built only after the assertions were initialized successfully, so it
        ' works from the factory state set up just above.
        Dim inspector As MessageInspector = New MessageInspector(factory, useVitale) 'throws AssertionException
        endPoint.Behaviors.Add(inspector)
        Return True
    End Function


End Module
