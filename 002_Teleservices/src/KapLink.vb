' Runs a WebSocket server for a signature tablet and lets callers ask it for a signature.
' LireSignature starts StartWebSocketServer on a background thread, which reads the address and
' port from the KapLink section of the ini file and wires messageReceived as the message handler.
' demanderSignature sends a signatureRequest to the first connected client, then blocks on res for
' up to 10 seconds. messageReceived runs when a reply arrives, pulls out the signaturePngBase64
' value into the shared png and signals res.
Imports System.Net.Sockets
Imports System.Security.Cryptography
Public Module KapLink


    ''' <summary>
    ''' demanderSignature resets this before sending, so a signal left over from an earlier reply
    ''' cannot end the new wait early.
    ''' </summary>
    Private res As New System.Threading.AutoResetEvent(False)
    Public png As String = ""
    ''' <summary>
    ''' Becomes True only if startServer returns without throwing.
    ''' </summary>
    Dim connecte As Boolean = False


    Public KapLinkServerWebSocket As WebSocketServer

    Public Event SignatureRecue As Structures_publiques_services.StringCallbackMethode


    Public Sub LireSignature()

        MainServerKapLink()

    End Sub


    Public Sub MainServerKapLink()
        ' The caller returns at once, so a demanderSignature call made straight afterwards can
        ' still see connecte False and get "".
        Dim messageThread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf StartWebSocketServer))
        messageThread.Start()
    End Sub

    Public Sub StartWebSocketServer()
        Try


            ' adresse et port du serveur de la tablette de signature : section [KapLink] de tcsoin.ini
            Dim adresse As String = Space(255)
            ' The call fills adresse: it is read apart, before Left takes the filled value.
            Dim lu As Integer = GetPrivateProfileString("KapLink", "adresse", "192.168.1.125", adresse, 255, tcecini)
            adresse = Left(adresse, lu)
            KapLinkServerWebSocket = New WebSocketServer(adresse, GetPrivateProfileInt("KapLink", "port", 45002, tcecini))
            KapLinkServerWebSocket.messageReceivedHandler = New Structures_publiques_services.StringCallbackMethode(AddressOf KapLink.messageReceived)
            KapLinkServerWebSocket.clientConnected = New WebSocketServer.OnClientConnectDelegate(AddressOf KapLink.clientConnected)
            KapLinkServerWebSocket.startServer()
            ' connection active
            connecte = True
        Catch ex As Exception
            OutilsCommunication.Log("KapLink : " & ex.Message)
        End Try
    End Sub

    Public Sub clientConnected(ByVal sender As Object, ByRef Client As WebSocketClient)

    End Sub


    Public Function demanderSignature() As String

        If Not connecte Then
            demanderSignature = ""
            Exit Function
        End If

        ' With no client connected, no request is sent and the caller gets "" without waiting.
        If KapLinkServerWebSocket.ClientCollection.Count = 0 Then

            demanderSignature = ""
            Exit Function
        End If


        png = ""
        res.Reset()

        '{
        '    "messageType": "signatureRequest",
        '    "displayText": "Signature pour le devis"
        '}
        Dim JSON As String = ""

        JSON = JSON + "{"
        JSON = JSON + """messageType"": ""signatureRequest"",""displayText"": ""Devis""}" & vbCr & vbLf

        ' Only the first client in the collection receives the request.
        KapLinkServerWebSocket.ClientCollection(0).envoyerMessage(JSON)

        ' attend la réponse ou timeout après 10s
        res.WaitOne(10000)

        ' On timeout this is whatever the last messageReceived left, usually "".
        demanderSignature = png

    End Function

    Public Sub messageReceived(ByVal message As String)
        Dim p() As String
        p = message.Split(CType(vbLf, Char))
        png = ""

        For i As Integer = 0 To p.Length - 1
            p(i) = p(i).Replace(vbCr, "")
            p(i) = p(i).Replace(" ", "")

            ' on cherche la signaturePngBase64 : 

            Dim a() As String = p(i).Split(CType(":", Char))

            ' Spaces are already removed, so a line such as "signaturePngBase64": "abc", with
            ' exactly one colon gives a(1) as "abc", and the next steps strip it to abc. A line
            ' with more colons is skipped.
            If a.Length = 2 Then
                If a(0).Contains("signaturePngBase64") Then
                    png = a(1)
                    png = png.Replace(Chr(34), "")
                    png = png.Replace(" ", "")
                    png = png.Replace(",", "")
                    Exit For
                End If
            End If

        Next

        ' Messages without the field leave png empty and do not wake the waiting caller.
        If png.Length > 0 Then
            res.Set()
        End If

    End Sub


End Module
