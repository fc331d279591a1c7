Imports System.Net
Imports System.Net.Sockets
Imports System.Timers
Imports System.Security.Cryptography

''' <summary>
''' Polls a TcpListener with timers after startServer. A 500 ms timer accepts one pending connection
''' per tick, wraps it in a WebSocketClient and raises OnClientConnect, which this class handles
''' itself. A 50 ms timer then polls each registered client, dropping disconnected ones and stopping
''' when none remain. Timer ticks run on pool threads, so the timer code and Client_Connected use
''' the list only under _ClientLock.
''' </summary>
Public Class WebSocketServer : Inherits TcpListener

    Public Event OnClientConnect As OnClientConnectDelegate
    ''' <summary>
    ''' Copied into each client at accept time, so replacing it later affects only clients accepted
    ''' afterwards.
    ''' </summary>
    Public messageReceivedHandler As Structures_publiques_services.StringCallbackMethode = Nothing
    ''' <summary>
    ''' Invoked at the end of Client_Connected, so it must be assigned before clients connect;
    ''' Invoke on Nothing throws NullReferenceException.
    ''' </summary>
    Public clientConnected As OnClientConnectDelegate = Nothing
    Private WithEvents PendingCheckTimer As Timers.Timer
    Private WithEvents ClientDataAvailableTimer As Timers.Timer


    Private _ClientCollection As List(Of WebSocketClient)
    Private ReadOnly _ClientLock As New Object()

    Public Property ClientCollection() As List(Of WebSocketClient)
        Get
            Return _ClientCollection
        End Get
        Set(ByVal value As List(Of WebSocketClient))
            _ClientCollection = value
        End Set
    End Property
    Public Sub New(ByVal url As String, ByVal port As Integer)
        ' IPAddress.Parse needs an IP literal, and a host name throws FormatException; neither
        ' timer runs until startServer and the first connection.
        MyBase.New(IPAddress.Parse(url), port)

        PendingCheckTimer = New Timers.Timer(500)
        ClientDataAvailableTimer = New Timers.Timer(50)
        ClientCollection = New List(Of WebSocketClient)

    End Sub

    Public Sub startServer()
        Start()

        PendingCheckTimer.Start()


    End Sub
    Public Sub Client_Connected(ByVal sender As Object, ByRef client As WebSocketClient) Handles Me.OnClientConnect
        SyncLock _ClientLock
            ClientCollection.Add(client)
        End SyncLock
        AddHandler client.onClientDisconnect, AddressOf Client_Disconnected
        ' HandShake blocks this handler until the first request chunk is read; calling Start on an
        ' already running timer has no further effect.
        client.HandShake()
        ClientDataAvailableTimer.Start()
        clientConnected.Invoke(sender, client)
    End Sub

    Public Sub Client_Disconnected()

    End Sub

    Public Function isClientDisconnected(ByVal client As WebSocketClient) As Boolean
        Dim response As Boolean = False

        If client.isConnected = False Then
            response = True
        End If


        Return response

    End Function
    Public Function isClientConnected(ByVal client As WebSocketClient) As Boolean
        Dim response As Boolean = False

        If client.isConnected = True Then
            response = True
        End If


        Return response

    End Function


    Private Sub PendingCheckTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles PendingCheckTimer.Elapsed

        If Pending() Then
            RaiseEvent OnClientConnect(Me, New WebSocketClient(AcceptTcpClient, messageReceivedHandler))
        End If

    End Sub


    Private Sub ClientDataAvailableTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles ClientDataAvailableTimer.Elapsed

        SyncLock _ClientLock
            ' isClientDisconnected serves as the RemoveAll predicate; the timer stops once the
            ' list is empty and restarts on the next connection.
            ClientCollection.RemoveAll(AddressOf isClientDisconnected)
            If ClientCollection.Count < 1 Then
                ClientDataAvailableTimer.Stop()
            End If
            For Each client As WebSocketClient In ClientCollection
                client.CheckForDataAvailability2()
            Next
        End SyncLock

    End Sub

    Public Delegate Sub OnClientConnectDelegate(ByVal sender As Object, ByRef Client As WebSocketClient)
End Class
