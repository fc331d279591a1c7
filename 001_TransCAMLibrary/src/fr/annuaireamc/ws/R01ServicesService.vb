Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace fr.annuaireamc.ws

    ''' <summary>
    ''' SOAP client for the directory search operation. The endpoint comes from application
    ''' settings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="R01ServicesBinding", [Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class R01ServicesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Holds the delegate handed to InvokeAsync as the completion callback. It is Nothing until
        ''' the first searchAsync call, then points at OnsearchOperationCompleted for the life of
        ''' this instance.
        ''' </summary>
        Private searchOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Records whether the caller set UseDefaultCredentials. If not, moving the URL from a
        ''' local to a remote endpoint turns default credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' The settings value must be assigned before the local test below, because that test reads
        ''' Me.Url. During this first assignment the previous URL is whatever the base class holds.
        ''' If that is Nothing, IsLocalFileSystemWebService returns False and the setter leaves
        ''' credentials untouched.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowing Url setter below, which checks the previous URL before
            ' assigning.
            Me.Url = My.MySettings.Default.TransCAM_Library_fr_annuaireamc_ws_R01ServicesService
            ' A local endpoint gets the current Windows user's credentials, and the flag stays
            ' False so a later move to a remote URL removes them. Any other URL counts as
            ' explicitly set, so the Url setter never changes credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing UseDefaultCredentials setter, which also sets
                ' useDefaultCredentialsSetExplicitly to True.
                Me.UseDefaultCredentials = true
                ' Must follow the line above, because it undoes the flag that the property setter
                ' just raised. Swapping the two lines would leave the flag True, and then the Url
                ' setter would never clear these credentials on a move to a remote host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows rather than Overrides, so the credential check runs only when the URL is set
        ''' through a reference typed as R01ServicesService. A reference typed as
        ''' SoapHttpClientProtocol or another base class assigns the base Url directly and skips the
        ''' check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when the previous URL was local, the new one is
                ' not, and the caller never set them. For example, moving from localhost port 8080
                ' to a remote host clears them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly instead of going through
                    ' Me.UseDefaultCredentials, so the flag stays False. The shadowing setter
                    ' would instead mark the credentials as chosen by the caller.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The check above must run first because it reads the old value from MyBase.Url,
                ' which this line replaces. Because AndAlso short-circuits, the new value is
                ' parsed only when the old URL is local and the flag is False. A malformed new URL
                ' then throws UriFormatException before anything changes.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Also Shadows. Setting this through a base-typed reference changes the credentials
        ''' without raising the flag, so a later Url change through this class can still clear them.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any set, even to the same value, stops the Url setter from changing credentials
                ' afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised only from OnsearchOperationCompleted, so it belongs to the searchAsync path; the
        ''' synchronous search function never raises it.
        ''' </summary>
        Public Event searchCompleted As searchCompletedEventHandler

        ''' <summary>
        ''' Document/literal wrapped binding. The SOAP body carries one element named search in the
        ''' service namespace, and the argument goes inside it as an unqualified element named after
        ''' the parameter. The SOAPAction header is the first string of this attribute, and the
        ''' response element is unwrapped the same way.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://ws.annuaireamc.fr/#search", RequestNamespace:="https://ws.annuaireamc.fr/", ResponseNamespace:="https://ws.annuaireamc.fr/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function search(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal paramsObj As InputData) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> OutputData
            ' Invoke raises SoapException for a SOAP fault and WebException for transport errors.
            ' On success, the result array holds one element, the OutputData.
            Dim results() As Object = Me.Invoke("search", New Object() {paramsObj})
            ' If the response element deserialized to Nothing, CType passes Nothing through.
            ' Callers should therefore test the returned object before reading reponse,
            ' etat_demande or resultats.
            Return CType(results(0),OutputData)
        End Function

        ''' <summary>
        ''' Passes Nothing as the user state, so handlers see Nothing in UserState and cannot tell
        ''' apart several calls started through this overload.
        ''' </summary>
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData)
            Me.searchAsync(paramsObj, Nothing)
        End Sub

        ''' <summary>
        ''' Each pending call needs a distinct userState. The base class rejects, with an
        ''' ArgumentException, a non-Nothing state object that a still-pending call is already
        ''' using.
        ''' </summary>
        Public Overloads Sub searchAsync(ByVal paramsObj As InputData, ByVal userState As Object)
            ' The callback delegate is created once and reused for every asynchronous call.
            If (Me.searchOperationCompleted Is Nothing) Then
                Me.searchOperationCompleted = AddressOf Me.OnsearchOperationCompleted
            End If
            ' userState is the key CancelAsync matches, and it is handed back in the completion
            ' event.
            Me.InvokeAsync("search", New Object() {paramsObj}, Me.searchOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs built by the base class. In the event-based
        ''' asynchronous pattern the callback is posted to the synchronization context captured when
        ''' searchAsync started, so in a UI application handlers run on the thread that started the
        ''' call.
        ''' </summary>
        Private Sub OnsearchOperationCompleted(ByVal arg As Object)
            ' Raised only when a handler is attached. The error and cancel state are passed
            ' through unchanged, so handlers must check them before reading results.
            If (Not (Me.searchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed to searchCompletedEventArgs unchanged, along
                ' with the userState given to searchAsync, so handlers can match each completion
                ' to its call.
                RaiseEvent searchCompleted(Me, New searchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending call started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base class, so calling it through a base-typed reference has
            ' the same effect.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Treats a URL as a local endpoint only when its host name is localhost, compared without
        ''' regard to case, and its port is 1024 or above. A loopback IP address therefore never
        ''' counts. For example, localhost on port 8080 or LOCALHOST on port 5000 is local, while
        ''' localhost with no port uses port 80 and is not.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing counts as not local. This lets the constructor's first Url assignment
                ' pass the setter's check without parsing when the base class holds no URL yet.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string, so a bad
            ' endpoint in settings makes the constructor fail.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When the URL names no port, Uri.Port reports the scheme default, 80 for http and 443
            ' for https. Both are below 1024, so such a localhost URL is not treated as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Search request in three parts. With IsNullable set, a part left as Nothing is sent as an
    ''' xsi:nil element rather than omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class InputData

        ''' <summary>
        ''' Backing fields for the three request parts. The class never fills them, so each starts
        ''' as Nothing until the caller assigns it.
        ''' </summary>
        Private requeteField As Requete

        Private adressageField As Adressage

        Private typageField As Typage

        ''' <summary>
        ''' Element names are the property names, written without a namespace because of the
        ''' Unqualified form, even though the type itself is declared in the service namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property requete() As Requete
            Get
                Return Me.requeteField
            End Get
            Set
                Me.requeteField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same nil rule as requete: leaving this as Nothing still writes an adressage
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property adressage() As Adressage
            Get
                Return Me.adressageField
            End Get
            Set
                Me.adressageField = value
            End Set
        End Property

        ''' <summary>
        ''' Typage holds only the type_adresse list, so the request nests three levels here: typage,
        ''' then type_adresse, then one item element per entry.
        ''' </summary>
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
    ''' Request header. Every value is a string sent exactly as given; date_demande gets no date
    ''' formatting here. Any value left as Nothing is omitted from the message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class Requete

        ''' <summary>
        ''' Unlike InputData's parts, these elements are not nullable. An empty string therefore
        ''' still sends an element with no text, which differs from the omission that Nothing
        ''' causes.
        ''' </summary>
        Private versionField As String

        Private date_demandeField As String

        Private editeurField As String

        Private logicielField As String

        Private version_logicielField As String

        ''' <summary>
        ''' With no Order settings, the serializer writes elements in the order it finds these
        ''' properties, which in practice follows declaration order. Moving a property can reorder
        ''' the request XML.
        ''' </summary>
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
    ''' One entry of OutputData.resultats. Every field stays a string, and missing elements come
    ''' back as Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class Resultat

        ''' <summary>
        ''' On reading, an absent element leaves its field Nothing, while an element present with no
        ''' text gives an empty string, so callers can tell the two cases apart.
        ''' </summary>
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

        ''' <summary>
        ''' This property maps to a child element also named resultat inside each item element. The
        ''' path in the response is therefore resultats, then item, then resultat.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property resultat() As String
            Get
                Return Me.resultatField
            End Get
            Set
                Me.resultatField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as free text. It is not checked against the values requested in
        ''' Typage.type_adresse, so a result may carry any value the service sends.
        ''' </summary>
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

        ''' <summary>
        ''' The contact fields are read independently, so any of them may be Nothing while the
        ''' others are filled.
        ''' </summary>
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
    ''' Status block of the response. All values are strings with no parsing applied.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class EtatDemande

        ''' <summary>
        ''' Kept as text, so comparisons against expected codes are string comparisons in which
        ''' leading zeros, spaces and case all count.
        ''' </summary>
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

        ''' <summary>
        ''' Stored as a plain string, not a Uri, and never validated here.
        ''' </summary>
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
    ''' Response dates and durations stay strings; the caller must parse them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class Reponse

        ''' <summary>
        ''' No XML date or duration typing is applied. Whatever text the response carries is stored,
        ''' including an empty string.
        ''' </summary>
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
    ''' Search response. A missing or nil resultats element leaves the array as Nothing, while an
    ''' empty one gives zero items, so check for Nothing before looping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class OutputData

        Private reponseField As Reponse

        Private etat_demandeField As EtatDemande

        ''' <summary>
        ''' When reading, the serializer builds this array from the item elements in document order
        ''' and assigns it as a whole.
        ''' </summary>
        Private resultatsField() As Resultat

        ''' <summary>
        ''' Because the element is nullable, the service may send it as xsi:nil. That reads back as
        ''' Nothing, exactly like a missing element, so callers cannot tell the two apart.
        ''' </summary>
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
        ''' Results arrive as "item" children of the resultats wrapper, and none of them may be nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property resultats() As Resultat()
            Get
                ' Returns the stored array itself, since arrays are reference types, so changing
                ' its entries changes this response object.
                Return Me.resultatsField
            End Get
            Set
                ' Stores the caller's array reference, so later changes the caller makes to that
                ' array show up here and in any request built from it.
                Me.resultatsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Requested address types, sent as "item" children of type_adresse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
    Public Class Typage

        ''' <summary>
        ''' Holds the requested address types in the order they will be sent.
        ''' </summary>
        Private type_adresseField() As String

        ''' <summary>
        ''' Nothing sends the type_adresse wrapper as xsi:nil, and an empty array sends the wrapper
        ''' with no children. Each entry becomes one item element with the string as its text, so an
        ''' array of two strings gives two item elements in array order.
        ''' </summary>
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

End Namespace
