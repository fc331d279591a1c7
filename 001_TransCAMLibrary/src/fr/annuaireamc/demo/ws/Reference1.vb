' Client proxy and message types for a SOAP service with one operation, search, which takes an
' InputData request and returns an OutputData response. R01ServicesService reads its endpoint from
' application settings and sends calls through the SoapHttpClientProtocol base class. A call
' either blocks, through search, or is queued through searchAsync, whose completion is raised as a
' searchCompleted event carrying searchCompletedEventArgs. InputData groups Requete, Adressage and
' Typage parts, and OutputData brings back Reponse, EtatDemande and an array of Resultat entries.
' The XML attributes on every class fix element names, qualification and namespace on the wire, so
' renaming a property changes the messages exchanged. The client also turns default credentials on
' for a localhost endpoint and off again when the Url moves away, unless the caller has set
' UseDefaultCredentials explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace fr.annuaireamc.demo.ws
    
    ''' <summary>
    ''' The binding name and namespace in these attributes must match the service for requests to be
    ''' accepted. Each instance keeps its own Url, credentials flag and completion callback, so
    ''' changing one instance leaves the others untouched.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="R01ServicesBinding", [Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class R01ServicesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback handed to InvokeAsync. It is created on the first searchAsync call
        ''' and reused for every later one, so all asynchronous calls on this instance report
        ''' through OnsearchOperationCompleted.
        ''' </summary>
        Private searchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Starts False, the Boolean default. It stays False only while credentials were switched
        ''' on automatically for a local endpoint. Any explicit UseDefaultCredentials assignment, or
        ''' a non-local starting Url, sets it True, and nothing sets it back afterwards.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Picks the endpoint from settings, then decides who controls UseDefaultCredentials: the
        ''' Url setter for a local endpoint, the caller otherwise.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter below rather than straight to the base. With
            ' the flag still False, the setter only clears credentials if the previous base Url
            ' was already local.
            Me.Url = My.MySettings.Default.TransCAM_Library_fr_annuaireamc_demo_ws_R01ServicesService
            ' For a local endpoint such as localhost on port 8080, credentials are switched on
            ' through the shadowed property, which sets the flag True. That is why the next line
            ' must come after it: it resets the flag to False, so that a later move to a remote
            ' Url can switch credentials off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint marks the setting as decided, so later Url changes
                ' never alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving the endpoint can undo credentials that were only
        ''' turned on because the endpoint was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when all three conditions hold: the current Url
                ' is local, nobody set credentials explicitly, and the new value is not local.
                ' Example: localhost:8080 to a remote host turns them off, while localhost:8080 to
                ' localhost:9090 leaves them on. A malformed value throws here, before the base
                ' Url changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False and the setter
                    ' keeps control.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check because the check needs the old address still held in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment, even of the current value, is
        ''' remembered and the Url setter stops managing credentials from then on.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised when a searchAsync call completes, and only if at least one handler is attached
        ''' at that moment.
        ''' </summary>
        Public Event searchCompleted As searchCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal, wrapped style: the request is a search element in the service
        ''' namespace holding an unqualified paramsObj element. The base class unwraps the reply
        ''' into a one-element results array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://ws.demo.annuaireamc.fr/#search", RequestNamespace:="https://ws.demo.annuaireamc.fr/", ResponseNamespace:="https://ws.demo.annuaireamc.fr/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function search(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal paramsObj As InputData) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> OutputData
            ' Invoke blocks until the reply arrives. A SOAP fault or a transport failure surfaces
            ' as an exception here rather than as a return value.
            Dim results() As Object = Me.Invoke("search", New Object() {paramsObj})
            ' The single return value sits at index 0 and is cast to OutputData.
            Return CType(results(0),OutputData)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so in a searchCompleted handler this call cannot be
        ''' told apart from other calls started the same way.
        ''' </summary>
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData)
            Me.searchAsync(paramsObj, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the call on the base class and returns at once. userState comes back in the event
        ''' args and is the key CancelAsync uses to find the call.
        ''' </summary>
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData, ByVal userState As Object)
            If (Me.searchOperationCompleted Is Nothing) Then
                Me.searchOperationCompleted = AddressOf Me.OnsearchOperationCompleted
            End If
            ' The reply is later handed to OnsearchOperationCompleted through the callback, posted
            ' by the base class's async operation, typically to the context that was current when
            ' searchAsync was called.
            Me.InvokeAsync("search", New Object() {paramsObj}, Me.searchOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base class's completion data into searchCompletedEventArgs and raises
        ''' searchCompleted.
        ''' </summary>
        Private Sub OnsearchOperationCompleted(ByVal arg As Object)
            ' searchCompletedEvent is the backing delegate VB declares for the event. When it is
            ' Nothing, no args are built and the result is dropped.
            If (Not (Me.searchCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs here. Its Results, Error,
                ' Cancelled and UserState are passed on as they are.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent searchCompleted(Me, New searchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call started with the same userState. A cancelled call still raises
        ''' searchCompleted with Cancelled set, and reading Result there throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty yields False without parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed url makes the Uri constructor throw UriFormatException,
            ' which reaches whoever set Url, including the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When no port is written, Uri supplies the scheme default, 80 for http and 443 for
            ' https, so such addresses never count as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request body for search. All three parts are nullable elements, so a part left as Nothing is
    ''' still sent, as an empty element marked xsi:nil, instead of being omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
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
    ''' Request header made only of strings. Every value, date_demande included, goes out exactly as
    ''' the caller formats it, and a Nothing property is left out of the XML because these elements
    ''' are not nullable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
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
    
    ''' <summary>
    ''' One entry of OutputData.resultats. All values arrive as strings, and an element absent from
    ''' the reply leaves its property Nothing after deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class Resultat
        
        Private resultatField As String
        
        Private type_adresseField As String
        
        Private code_type_conventionField As String
        
        Private code_csrField As String
        
        Private libelle_csrField As String
        
        Private libelle_reseauField As String
        
        Private commentaire_psField As String
        
        Private nom_contactField As String
        
        Private prenom_contactField As String
        
        Private mail_contactField As String
        
        Private telephone_contactField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property resultat() As String
            Get
                Return Me.resultatField
            End Get
            Set
                Me.resultatField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property type_adresse() As String
            Get
                Return Me.type_adresseField
            End Get
            Set
                Me.type_adresseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_type_convention() As String
            Get
                Return Me.code_type_conventionField
            End Get
            Set
                Me.code_type_conventionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_csr() As String
            Get
                Return Me.code_csrField
            End Get
            Set
                Me.code_csrField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property libelle_csr() As String
            Get
                Return Me.libelle_csrField
            End Get
            Set
                Me.libelle_csrField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property libelle_reseau() As String
            Get
                Return Me.libelle_reseauField
            End Get
            Set
                Me.libelle_reseauField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property commentaire_ps() As String
            Get
                Return Me.commentaire_psField
            End Get
            Set
                Me.commentaire_psField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nom_contact() As String
            Get
                Return Me.nom_contactField
            End Get
            Set
                Me.nom_contactField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property prenom_contact() As String
            Get
                Return Me.prenom_contactField
            End Get
            Set
                Me.prenom_contactField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property mail_contact() As String
            Get
                Return Me.mail_contactField
            End Get
            Set
                Me.mail_contactField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property telephone_contact() As String
            Get
                Return Me.telephone_contactField
            End Get
            Set
                Me.telephone_contactField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Status block of a response. Its values are plain strings, so any test of code_retour or
    ''' type_ko against expected codes is left to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class EtatDemande
        
        Private code_retourField As String
        
        Private type_koField As String
        
        Private messageField As String
        
        Private url_annuaireField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_retour() As String
            Get
                Return Me.code_retourField
            End Get
            Set
                Me.code_retourField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property type_ko() As String
            Get
                Return Me.type_koField
            End Get
            Set
                Me.type_koField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property url_annuaire() As String
            Get
                Return Me.url_annuaireField
            End Get
            Set
                Me.url_annuaireField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response header. date_reponse and duree_validite stay unparsed strings, so converting them
    ''' is up to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class Reponse
        
        Private date_reponseField As String
        
        Private duree_validiteField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property date_reponse() As String
            Get
                Return Me.date_reponseField
            End Get
            Set
                Me.date_reponseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duree_validite() As String
            Get
                Return Me.duree_validiteField
            End Get
            Set
                Me.duree_validiteField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply of search, obtained either as the return value of search or from
    ''' searchCompletedEventArgs.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class OutputData
        
        Private reponseField As Reponse
        
        Private etat_demandeField As EtatDemande
        
        Private resultatsField() As Resultat
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property reponse() As Reponse
            Get
                Return Me.reponseField
            End Get
            Set
                Me.reponseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property etat_demande() As EtatDemande
            Get
                Return Me.etat_demandeField
            End Get
            Set
                Me.etat_demandeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as a resultats element wrapping one item element per Resultat. A Nothing
        ''' array is written as a nil resultats element, while entries themselves are never written
        ''' as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property resultats() As Resultat()
            Get
                Return Me.resultatsField
            End Get
            Set
                Me.resultatsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the list of type_adresse strings sent with the request, laid out like resultats as
    ''' one item element per value inside a nullable wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class Typage
        
        Private type_adresseField() As String
        
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property type_adresse() As String()
            Get
                Return Me.type_adresseField
            End Get
            Set
                Me.type_adresseField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Addressing block of the request. Its seven strings are sent unchecked as given, and any that
    ''' is Nothing is left out of the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.demo.annuaireamc.fr/")>  _
    Public Class Adressage
        
        Private numero_amcField As String
        
        Private code_type_conventionField As String
        
        Private code_csrField As String
        
        Private domaine_conventionnelField As String
        
        Private code_serviceField As String
        
        Private code_norme_serviceField As String
        
        Private version_norme_serviceField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property numero_amc() As String
            Get
                Return Me.numero_amcField
            End Get
            Set
                Me.numero_amcField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_type_convention() As String
            Get
                Return Me.code_type_conventionField
            End Get
            Set
                Me.code_type_conventionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_csr() As String
            Get
                Return Me.code_csrField
            End Get
            Set
                Me.code_csrField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property domaine_conventionnel() As String
            Get
                Return Me.domaine_conventionnelField
            End Get
            Set
                Me.domaine_conventionnelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_service() As String
            Get
                Return Me.code_serviceField
            End Get
            Set
                Me.code_serviceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property code_norme_service() As String
            Get
                Return Me.code_norme_serviceField
            End Get
            Set
                Me.code_norme_serviceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property version_norme_service() As String
            Get
                Return Me.version_norme_serviceField
            End Get
            Set
                Me.version_norme_serviceField = value
            End Set
        End Property
    End Class
    
End Namespace


Namespace fr.annuaireamc.demo.ws
    
    ''' <summary>
    ''' Event data for searchCompleted. It keeps the raw results array from the base class and
    ''' exposes it as a typed Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class searchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array taken from InvokeCompletedEventArgs.Results. When the call succeeded, the
        ''' OutputData sits at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly creates it; OnsearchOperationCompleted does so
        ''' from the base class's completion data.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OutputData
            Get
                ' Throws first if the call failed (TargetInvocationException wrapping Error) or
                ' was cancelled (InvalidOperationException), so the cast below runs only for a
                ' completed call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OutputData)
            End Get
        End Property
    End Class
    
End Namespace
