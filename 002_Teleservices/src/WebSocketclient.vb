Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Serves one accepted TCP connection as the server side of a WebSocket. HandShake must run first
''' to answer the HTTP upgrade request. CheckForDataAvailability2 is then polled to read one frame
''' per call, and envoyerMessage writes text frames back. Frames are read whole by LireTrame and
''' unmasked, and text payloads are passed as strings to messageReceivedHandler. A non-GET request,
''' a close or unknown opcode, or any read error closes the socket and raises onClientDisconnect.
''' </summary>
Public Class WebSocketClient
    Private _TcpClient As TcpClient
    Public Event onClientDisconnect As OnClientDisconnectDelegateHandler
    Public messageReceivedHandler As Structures_publiques_services.StringCallbackMethode = Nothing

    Public Sub New(ByVal tcpClient As TcpClient, ByVal messageReceivedHandler As Structures_publiques_services.StringCallbackMethode)
        Me.messageReceivedHandler = messageReceivedHandler
        _TcpClient = tcpClient
    End Sub

    Public Function isConnected() As Boolean
        Return _TcpClient.Connected
    End Function
    ''' <summary>
    ''' Blocks the caller, spinning while the socket is open and nothing has arrived; only the first
    ''' chunk read is examined, so the whole request must be in it.
    ''' </summary>
    Public Sub HandShake()

        Dim ns As NetworkStream = _TcpClient.GetStream()
        While _TcpClient.Connected
            While ns.DataAvailable
                Dim bytes(_TcpClient.Client.Available) As Byte
                ns.Read(bytes, 0, bytes.Length)

                'translate bytes of request to string
                Dim data As String = Encoding.UTF8.GetString(bytes)

                If (New Regex("^GET").IsMatch(data)) Then

                    ' The key comes from the first Sec-WebSocket-Key line; the dot also matches
                    ' the carriage return, so Trim drops it before the fixed GUID is appended,
                    ' SHA-1 hashed and Base64 encoded as the WebSocket handshake prescribes.
                    Dim response As Byte() = Encoding.UTF8.GetBytes("HTTP/1.1 101 Switching Protocols" + Environment.NewLine + "Connection: Upgrade" + Environment.NewLine + "Upgrade: websocket" + Environment.NewLine + "Sec-WebSocket-Accept: " + Convert.ToBase64String(
                    SHA1.Create().ComputeHash(
                    Encoding.UTF8.GetBytes(
                    New Regex("Sec-WebSocket-Key: (.*)").Match(data).Groups(1).Value.Trim() + "258EAFA5-E914-47DA-95CA-C5AB0DC85B11"
                    )
                    )
                    ) + Environment.NewLine + Environment.NewLine)

                    ns.Write(response, 0, response.Length)
                    Exit Sub

                Else

                    _TcpClient.Close()
                    RaiseEvent onClientDisconnect()
                    Exit Sub

                End If

            End While
        End While
        RaiseEvent onClientDisconnect()

    End Sub

    ''' <summary>
    ''' Handles at most one frame per call and only when bytes are already buffered, so idle clients
    ''' do not block; any exception, including an IOException from a truncated frame, closes the
    ''' socket and raises onClientDisconnect.
    ''' </summary>
    Public Sub CheckForDataAvailability2()
        If _TcpClient.GetStream().DataAvailable = True Then

            Dim stream As NetworkStream = _TcpClient.GetStream()
            Dim offset As Integer = 2

            Dim bytes() As Byte = Nothing

            Dim Data As String

            Dim payloadStart As Integer = 2
            Try
                bytes = LireTrame(stream)
                ' Subtracting &H80 removes the mask bit that client frames carry; 126 or 127 means
                ' a 16-bit or 64-bit big-endian length follows, reversed for BitConverter.
                ' payloadStart ends at the masking key: for 0x85 the length is 5, key bytes 2 to
                ' 5, payload 6 to 10.
                Dim length As UInteger = bytes(1) - &H80
                If length > -1 Then
                    If length = 126 Then
                        length = BitConverter.ToUInt16(New Byte() {bytes(3), bytes(2)}, 0)
                        payloadStart = 4

                    ElseIf length = 127 Then
                        length = BitConverter.ToUInt64(New Byte() {bytes(9), bytes(8), bytes(7), bytes(6), bytes(5), bytes(4), bytes(3), bytes(2)}, 0)
                        payloadStart = 10
                    End If
                End If

                ' Splits the first byte into bits, most significant first: 0x81 gives 10000001, so
                ' FinBit is 1 and the low four bits give opcode 1, a text frame.
                Dim t As Integer = bytes(0)
                Dim tm As New BitArray(8)
                For i As Integer = 0 To 7
                    If (t - System.Math.Pow(2, (7 - i))) >= 0 Then
                        tm(i) = True
                        t -= System.Math.Pow(2, (7 - i))
                    Else
                        tm(i) = False
                    End If
                Next
                Dim sTemp As String = ""
                For Each item In tm
                    If item Then
                        sTemp = sTemp + "1"
                    Else
                        sTemp = sTemp + "0"
                    End If
                Next

                Dim FinBit As Integer = CType(sTemp.Substring(0, 1), Integer)
                Dim RSV1Bit As Integer = CType(sTemp.Substring(1, 1), Integer)
                Dim RSV2Bit As Integer = CType(sTemp.Substring(2, 1), Integer)
                Dim RSV3Bit As Integer = CType(sTemp.Substring(3, 1), Integer)
                Dim ICode As Integer = Convert.ToInt32(sTemp.Substring(4, 4), 2)

                Dim DecodedBytes As Byte() = New Byte(bytes.Length - (offset + 4)) {}
                Dim encodedBytes() As Byte = {bytes(offset), bytes(offset + 1), bytes(offset + 2), bytes(offset + 3)}

                Dim keys As Byte() = {bytes(payloadStart), bytes(payloadStart + 1), bytes(payloadStart + 2), bytes(payloadStart + 3)}
                Dim tIndex As Integer = 0
                For i As Integer = payloadStart + 4 To payloadStart + 3 + length
                    DecodedBytes(tIndex) = CType(bytes(i) Xor (keys(tIndex Mod 4)), Byte)
                    tIndex += 1
                Next

                ' Opcode 1 text goes to messageReceivedHandler, 2 binary gets a fixed text reply,
                ' 8 close ends the connection, 9 and 10 are ignored, and any other value closes
                ' the connection.
                Select Case ICode
                    Case (1)
                        Data = Encoding.UTF8.GetString(DecodedBytes, 0, CInt(length))
                        If Not messageReceivedHandler Is Nothing Then
                            messageReceivedHandler(Data)

                        End If


                    Case (2)
                        Data = Encoding.UTF8.GetString(DecodedBytes)
                        envoyerMessage("Binary Recieved")
                    Case (8)
                        _TcpClient.Close()
                        RaiseEvent onClientDisconnect()
                    Case (9)
                    Case (10)

                    Case Else : _TcpClient.Close()
                        RaiseEvent onClientDisconnect()

                End Select

            Catch ex As System.Exception
                _TcpClient.Close()
                RaiseEvent onClientDisconnect()
            End Try

        End If


    End Sub
    ''' <summary>
    ''' Sends one unmasked final text frame, 129 being FIN plus opcode 1; lengths up to 65535 use
    ''' 126 plus two big-endian bytes, so 300 gives 126, 1, 44, and larger ones use 127 plus eight
    ''' bytes.
    ''' </summary>
    Public Sub envoyerMessage(ByVal message As String)
        Dim bytesMessage As Byte() = Encoding.UTF8.GetBytes(message)
        Dim hd1 As Byte = 129
        Dim header As Byte()
        Dim lg As Integer = bytesMessage.Length
        If lg < 126 Then
            header = New Byte() {hd1, CByte(lg)}
        ElseIf lg <= 65535 Then
            header = New Byte() {hd1, 126, CByte(lg >> 8), CByte(lg And &HFF)}
        Else
            header = New Byte() {hd1, 127, 0, 0, 0, 0, CByte((lg >> 24) And &HFF), CByte((lg >> 16) And &HFF), CByte((lg >> 8) And &HFF), CByte(lg And &HFF)}
        End If

        ' combine header and bytesMessage in buffer
        Dim messageBuffer As Byte() = New Byte(header.Length + (bytesMessage.Length - 1)) {}
        Dim offset As Integer = 0
        Buffer.BlockCopy(header, 0, messageBuffer, offset, header.Length)
        offset += header.Length
        Buffer.BlockCopy(bytesMessage, 0, messageBuffer, offset, bytesMessage.Length)
        offset += bytesMessage.Length

        _TcpClient.GetStream().Write(messageBuffer, 0, messageBuffer.Length)
    End Sub

    ''' <summary>
    ''' Loops because one Read may return fewer bytes than asked; zero means the peer closed and is
    ''' reported as IOException, and a count of zero reads nothing.
    ''' </summary>
    Private Shared Sub LireExactement(ByVal stream As NetworkStream, ByVal tampon As Byte(), ByVal debut As Integer, ByVal nombre As Integer)
        While nombre > 0
            Dim lus As Integer = stream.Read(tampon, debut, nombre)
            If lus <= 0 Then Throw New System.IO.IOException()
            debut += lus
            nombre -= lus
        End While
    End Sub

    ''' <summary>
    ''' Returns the raw frame with its header so callers index by wire offsets: for 0x81 0xFE 0x01
    ''' 0x2C, 126 means two length bytes giving 300, the mask adds 4, and the frame holds 308 bytes.
    ''' </summary>
    Private Shared Function LireTrame(ByVal stream As NetworkStream) As Byte()
        Dim entete(1) As Byte
        LireExactement(stream, entete, 0, 2)
        Dim lg As Integer = entete(1) And &H7F
        Dim tailleExt As Integer = 0
        If lg = 126 Then
            tailleExt = 2
        ElseIf lg = 127 Then
            tailleExt = 8
        End If
        Dim ext(tailleExt - 1) As Byte
        LireExactement(stream, ext, 0, tailleExt)
        Dim lgPayload As Long = lg
        If tailleExt > 0 Then
            lgPayload = 0
            For Each b As Byte In ext
                lgPayload = (lgPayload << 8) Or b
            Next
        End If
        Dim tailleMasque As Integer = If((entete(1) And &H80) <> 0, 4, 0)
        Dim trame(CInt(2 + tailleExt + tailleMasque + lgPayload) - 1) As Byte
        Buffer.BlockCopy(entete, 0, trame, 0, 2)
        Buffer.BlockCopy(ext, 0, trame, 2, tailleExt)
        LireExactement(stream, trame, 2 + tailleExt, trame.Length - 2 - tailleExt)
        Return trame
    End Function

    Public Delegate Sub OnClientDisconnectDelegateHandler()

End Class
