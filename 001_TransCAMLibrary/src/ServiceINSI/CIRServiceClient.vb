' Client proxy for a remote service with two lookup operations: one sends a beneficiary record
' (RECVITALE) and one sends identity traits (RECSANSVITALE), each in blocking and Task-based
' forms. The constructors pass endpoint configuration names, addresses or a binding straight to
' ClientBase, which builds the channel every call goes through. Each operation has a message-level
' member that implements ICIRService and forwards a request object to the channel. It also has a
' convenience overload that packs five parts into that request object and calls the interface
' member. The blocking overloads return only the RESULTAT of the response; the asynchronous ones
' return the task for the whole response.
Option Strict Off
Option Explicit On


Namespace ServiceINSI

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members instead of stopping inside
    ''' them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class CIRServiceClient
        Inherits System.ServiceModel.ClientBase(Of ICIRService)
        Implements ICIRService

        ''' <summary>
        ''' Takes the endpoint for ICIRService from the application configuration, so that
        ''' configuration must define one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named configuration's binding and settings but replaces its address with
        ''' remoteAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Reads no configuration: the binding and the address fully define the endpoint.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' EditorBrowsable Advanced hides this message-level form from default IntelliSense. It
        ''' passes the request object unchanged to the ClientBase channel and returns the full
        ''' response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function rechercherInsAvecCarteVitale(ByVal request As ServiceINSI.rechercherInsAvecCarteVitale) As rechercherInsAvecCarteVitaleResponse Implements ICIRService.rechercherInsAvecCarteVitale
            Return MyBase.Channel.rechercherInsAvecCarteVitale(request)
        End Function

        ''' <summary>
        ''' No argument is checked; each value, Nothing included, is copied as given into the
        ''' request object.
        ''' </summary>
        Public Function rechercherInsAvecCarteVitale(ByVal Security() As AssertionType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECVITALE As Beneficiaire) As Resultat
            Dim inValue As ServiceINSI.rechercherInsAvecCarteVitale = New ServiceINSI.rechercherInsAvecCarteVitale()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.ContexteBAM = ContexteBAM
            inValue.RECVITALE = RECVITALE
            ' The cast dispatches to the interface member above, so the call still goes through
            ' the channel. Only RESULTAT is kept and the rest of the response is dropped.
            Return CType(Me, ICIRService).rechercherInsAvecCarteVitale(inValue).RESULTAT
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function rechercherInsAvecCarteVitaleAsync(ByVal request As ServiceINSI.rechercherInsAvecCarteVitale) As System.Threading.Tasks.Task(Of rechercherInsAvecCarteVitaleResponse) Implements ICIRService.rechercherInsAvecCarteVitaleAsync
            Return MyBase.Channel.rechercherInsAvecCarteVitaleAsync(request)
        End Function

        ''' <summary>
        ''' Unlike the blocking overload, this returns the whole response task, so the caller reads
        ''' RESULTAT after awaiting it.
        ''' </summary>
        Public Function rechercherInsAvecCarteVitaleAsync(ByVal Security() As AssertionType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECVITALE As Beneficiaire) As System.Threading.Tasks.Task(Of rechercherInsAvecCarteVitaleResponse)
            Dim inValue As ServiceINSI.rechercherInsAvecCarteVitale = New ServiceINSI.rechercherInsAvecCarteVitale()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.ContexteBAM = ContexteBAM
            inValue.RECVITALE = RECVITALE
            Return CType(Me, ICIRService).rechercherInsAvecCarteVitaleAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function rechercherInsAvecTraitsIdentite(ByVal request As ServiceINSI.rechercherInsAvecTraitsIdentite) As rechercherInsAvecTraitsIdentiteResponse Implements ICIRService.rechercherInsAvecTraitsIdentite
            Return MyBase.Channel.rechercherInsAvecTraitsIdentite(request)
        End Function

        ''' <summary>
        ''' Same five-part packing as the beneficiary lookup, but the last part goes into
        ''' RECSANSVITALE as a TraitsDIdentite1.
        ''' </summary>
        Public Function rechercherInsAvecTraitsIdentite(ByVal Security() As AssertionType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECSANSVITALE As TraitsDIdentite1) As Resultat
            Dim inValue As ServiceINSI.rechercherInsAvecTraitsIdentite = New ServiceINSI.rechercherInsAvecTraitsIdentite()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.ContexteBAM = ContexteBAM
            inValue.RECSANSVITALE = RECSANSVITALE
            Return CType(Me, ICIRService).rechercherInsAvecTraitsIdentite(inValue).RESULTAT
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function rechercherInsAvecTraitsIdentiteAsync(ByVal request As ServiceINSI.rechercherInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of rechercherInsAvecTraitsIdentiteResponse) Implements ICIRService.rechercherInsAvecTraitsIdentiteAsync
            Return MyBase.Channel.rechercherInsAvecTraitsIdentiteAsync(request)
        End Function

        ''' <summary>
        ''' Returns the full response task; RESULTAT is not unwrapped here.
        ''' </summary>
        Public Function rechercherInsAvecTraitsIdentiteAsync(ByVal Security() As AssertionType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECSANSVITALE As TraitsDIdentite1) As System.Threading.Tasks.Task(Of rechercherInsAvecTraitsIdentiteResponse)
            Dim inValue As ServiceINSI.rechercherInsAvecTraitsIdentite = New ServiceINSI.rechercherInsAvecTraitsIdentite()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.ContexteBAM = ContexteBAM
            inValue.RECSANSVITALE = RECSANSVITALE
            Return CType(Me, ICIRService).rechercherInsAvecTraitsIdentiteAsync(inValue)
        End Function
    End Class
End Namespace
