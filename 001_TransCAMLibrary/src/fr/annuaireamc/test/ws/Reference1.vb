' Client proxy and request types for a SOAP service with one search operation, bound to the test
' service namespace given in the attributes. R01ServicesService reads its endpoint from
' application settings and sends an InputData request either blocking, through search, or queued,
' through searchAsync, whose completion is raised as searchCompleted. InputData groups a Requete
' header with Adressage and Typage parts, and the reply is read from index 0 of the results array
' as OutputData. The client also turns default credentials on for a localhost endpoint and off
' again when the Url moves away, unless the caller set UseDefaultCredentials explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace fr.annuaireamc.test.ws
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="R01ServicesBinding", [Namespace]:="https://ws.test.annuaireamc.fr/")>  _
    Public Class R01ServicesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private searchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while credentials were switched on automatically for a local endpoint. An
        ''' explicit assignment, or a non-local starting Url, sets it True, and nothing resets it
        ''' afterwards.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TransCAM_Library_fr_annuaireamc_test_ws_R01ServicesService
            ' Order matters here: the shadowed setter sets the flag True, so it is reset to False
            ' afterwards to leave credentials under the Url setter's control.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: moving from localhost:8080 to a remote host turns default credentials
                ' off unless they were set explicitly, while moving between two local endpoints
                ' changes nothing. The base property is written directly so the flag is not
                ' touched.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned last because the check above reads the old address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event searchCompleted As searchCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://ws.test.annuaireamc.fr/#search", RequestNamespace:="https://ws.test.annuaireamc.fr/", ResponseNamespace:="https://ws.test.annuaireamc.fr/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function search(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal paramsObj As InputData) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> OutputData
            ' Blocks until the reply arrives. SOAP faults and transport failures surface as
            ' exceptions, and the single return value is read from index 0.
            Dim results() As Object = Me.Invoke("search", New Object() {paramsObj})
            Return CType(results(0),OutputData)
        End Function
        
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData)
            Me.searchAsync(paramsObj, Nothing)
        End Sub
        
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData, ByVal userState As Object)
            ' The callback delegate is created once per instance and reused by every later
            ' asynchronous call.
            If (Me.searchOperationCompleted Is Nothing) Then
                Me.searchOperationCompleted = AddressOf Me.OnsearchOperationCompleted
            End If
            ' userState is returned in the event args and is the key CancelAsync uses to find the
            ' call.
            Me.InvokeAsync("search", New Object() {paramsObj}, Me.searchOperationCompleted, userState)
        End Sub
        
        Private Sub OnsearchOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completed result is simply discarded.
            If (Not (Me.searchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent searchCompleted(Me, New searchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the call whose userState matches. Its completion is still reported, with
        ''' Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' localhost in any letter case on port 1024 or above counts as local. localhost:80, an IP
        ''' address or another host do not, and a malformed url throws UriFormatException from the
        ''' Uri constructor.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request body. Each of the three parts is nullable, so Nothing goes out as an xsi:nil element
    ''' rather than being omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
    Public Class InputData
        
        Private requeteField As Requete
        
        Private adressageField As Adressage
        
        Private typageField As Typage
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property requete() As Requete
            Get
                Return Me.requeteField
            End Get
            Set
                Me.requeteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property adressage() As Adressage
            Get
                Return Me.adressageField
            End Get
            Set
                Me.adressageField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property typage() As Typage
            Get
                Return Me.typageField
            End Get
            Set
                Me.typageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header values are sent exactly as given, dates included as plain strings, and each is
    ''' omitted from the XML when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
    Public Class Requete
        
        Private versionField As String
        
        Private date_demandeField As String
        
        Private editeurField As String
        
        Private logicielField As String
        
        Private version_logicielField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property date_demande() As String
            Get
                Return Me.date_demandeField
            End Get
            Set
                Me.date_demandeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property editeur() As String
            Get
                Return Me.editeurField
            End Get
            Set
                Me.editeurField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property logiciel() As String
            Get
                Return Me.logicielField
            End Get
            Set
                Me.logicielField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property version_logiciel() As String
            Get
                Return Me.version_logicielField
            End Get
            Set
                Me.version_logicielField = value
            End Set
        End Property
    End Class
    
End Namespace
