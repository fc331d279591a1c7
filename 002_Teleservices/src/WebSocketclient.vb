Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text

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
    Public Sub HandShake()

        Dim ns As NetworkStream = _TcpClient.GetStream()
        While _TcpClient.Connected
            While ns.DataAvailable
                Dim bytes(_TcpClient.Client.Available) As Byte
                ns.Read(bytes, 0, bytes.Length)

                'translate bytes of request to string
                Dim data As String = Encoding.UTF8.GetString(bytes)

                If (New Regex("^GET").IsMatch(data)) Then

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

                End If

            End While
        End While
        RaiseEvent onClientDisconnect()

    End Sub

    Public Sub CheckForDataAvailability2()
        If _TcpClient.GetStream().DataAvailable = True Then

            Dim stream As NetworkStream = _TcpClient.GetStream()
            Dim offset As Integer = 2

            Dim bytes() As Byte = New Byte(_TcpClient.Client.Available) {}
            stream.Read(bytes, 0, bytes.Length)

            Dim Data As String

            Dim payloadStart As Integer = 2
            Try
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
                For i As Integer = payloadStart To payloadStart + length
                    DecodedBytes(tIndex) = CType(bytes(i) Xor (keys(tIndex Mod 4)), Byte)
                    tIndex += 1
                Next

                Select Case ICode
                    Case (1)
                        Dim DecodedBytesCor As Byte()
                        ReDim DecodedBytesCor(DecodedBytes.Length)
                        Dim z As Integer = 0
                        While DecodedBytes(z) = 0
                            z += 1
                        End While
                        Dim iCor As Integer = 0
                        Do Until DecodedBytes(z) = 0
                            DecodedBytesCor(iCor) = DecodedBytes(z)
                            z += 1
                            iCor += 1
                        Loop

                        DecodedBytesCor(iCor) = 0
                        Data = Encoding.UTF8.GetString(DecodedBytesCor)
                        If Not messageReceivedHandler Is Nothing Then
                            messageReceivedHandler(Data)

                        End If


                    Case (2)
                        Data = Encoding.UTF8.GetString(DecodedBytes)
                        Dim X As Byte() = Encoding.UTF8.GetBytes("Binary Recieved")
                        stream.Write(X, 0, X.Length)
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
    Public Sub envoyerMessage(ByVal message As String)
        Dim bytesMessage As Byte() = Encoding.UTF8.GetBytes(message)
        Dim hd1 As Byte = 129
        Dim header As Byte() = New Byte() {hd1, Convert.ToByte(bytesMessage.Length)}

        ' combine header and bytesMessage in buffer
        Dim messageBuffer As Byte() = New Byte(header.Length + (bytesMessage.Length - 1)) {}
        Dim offset As Integer = 0
        Buffer.BlockCopy(header, 0, messageBuffer, offset, header.Length)
        offset += header.Length
        Buffer.BlockCopy(bytesMessage, 0, messageBuffer, offset, bytesMessage.Length)
        offset += bytesMessage.Length

        _TcpClient.GetStream().Write(messageBuffer, 0, messageBuffer.Length)
    End Sub

    Public Delegate Sub OnClientDisconnectDelegateHandler()

End Class
