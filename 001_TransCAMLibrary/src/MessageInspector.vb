' Adds security assertions to outgoing SOAP requests on a WCF client endpoint. As an endpoint
' behavior, it registers itself as the client's message inspector in ApplyClientBehavior; the
' other behavior hooks and AfterReceiveReply do nothing. Before each request is sent, it parses
' the message into an XDocument and appends the factory's assertion to the WS-Security header,
' plus a second assertion when the constructor flag is set. It then rebuilds the outgoing message
' from the edited XML. The factory and flag are fixed at construction and apply to every request
' through this inspector.
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Description
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.Xml
Imports System.Xml.Linq
Imports System.IO
Imports System.Windows.Forms

Friend Class MessageInspector
    Implements IEndpointBehavior
    Implements IClientMessageInspector

    'Factory d'assertions
    Private factory As TLSi_AssertionLibrary.AssertionFactory

    ''' <summary>
    ''' When True, BeforeSendRequest appends AssertionVitale to the Security header right after
    ''' AssertionPS.
    ''' </summary>
    Private useVitale As Boolean

    ''' <summary>
    ''' Holds the text of the last rebuilt request, taken after the assertions were added.
    ''' </summary>
    Private RequestMessage As String
    Private ResponseMessage As String

    Public Sub New(ByRef f As TLSi_AssertionLibrary.AssertionFactory, useVitale As Boolean)
        factory = f
        Me.useVitale = useVitale
    End Sub


    Public Sub AddBindingParameters(ByVal endpoint As ServiceEndpoint, ByVal bindingParameters As BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters

    End Sub

    Public Sub ApplyClientBehavior(ByVal endpoint As ServiceEndpoint, ByVal clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior

        ' Registering itself here is what makes BeforeSendRequest run for each request sent by
        ' this client.
        clientRuntime.MessageInspectors.Add(Me)
    End Sub

    Public Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior

    End Sub

    Public Sub Validate(ByVal endpoint As ServiceEndpoint) Implements IEndpointBehavior.Validate

    End Sub


    Public Sub AfterReceiveReply(ByRef reply As System.ServiceModel.Channels.Message, correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply
        ' Do nothing
    End Sub

    Public Function BeforeSendRequest(ByRef request As System.ServiceModel.Channels.Message, channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
        Dim xmlDoc As XDocument = XDocument.Parse(request.ToString())
        Dim xmlRequest As XElement = xmlDoc.Root
        'Récupération de la partie <Security>
        Dim ns As XNamespace = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd"
        ' First throws if the message has no WS-Security Security element, so the binding must
        ' already emit that header.
        Dim xmlSecurity As XElement = xmlDoc.Descendants(ns + "Security").First
        'Ajout du jeton généré par Fisi à la fin de l'entête de la requête
        Try
            xmlSecurity.Add(factory.AssertionPS.Root)
        Catch ex As TLSi_AssertionLibrary.AssertionException
            ' Only AssertionException is caught: the error is appended as one semicolon-separated
            ' line to the log file under the startup folder, and the channel is aborted so nothing
            ' is sent.
            Dim str As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & " details : " & ex.ToString & vbNewLine
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiADR.log", str, True)
            channel.Abort()
            Return Nothing
        End Try
        If useVitale = True Then
            xmlSecurity.Add(factory.AssertionVitale.Root)
        End If
        'Conversion du message SOAP sous la forme d'un stream
        Dim stream As New IO.MemoryStream
        Dim myWriter As New StreamWriter(stream)
        xmlDoc.Save(myWriter, SaveOptions.DisableFormatting)
        stream.Position = 0
        Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(stream)

        'Construction du Message SOAP
        request = System.ServiceModel.Channels.Message.CreateMessage(reader, Integer.MaxValue, request.Version)

        'Affichage de la requete SOAP( pour le debug)
        RequestMessage = request.ToString()
#If DEBUG Then
        ' In debug builds, overwrites the file on every call, so only the last request is kept.
        XDocument.Parse(RequestMessage).Save(Application.StartupPath & "/TLSI/MessageSOAPEnvoye.xml")
#End If

        ' Returns no correlation state, which is fine because AfterReceiveReply ignores it.
        Return Nothing

    End Function


End Class
