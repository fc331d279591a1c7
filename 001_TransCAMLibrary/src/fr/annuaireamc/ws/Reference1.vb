' Defines the Adressage request type and the searchCompletedEventArgs event data for a SOAP search
' service whose namespace is set in the XML attributes. Adressage holds seven string properties
' that XmlSerializer writes as unqualified child elements, leaving out any that are Nothing.
' searchCompletedEventArgs carries the raw results array from an asynchronous call. It turns that
' array into a typed OutputData only after confirming the call neither failed nor was cancelled.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace fr.annuaireamc.ws
    
    ''' <summary>
    ''' Values are passed through unchecked; formats and lengths are whatever the caller supplies.
    ''' The XmlType namespace must match the one the service expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.annuaireamc.fr/")>  _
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


Namespace fr.annuaireamc.ws
    
    ''' <summary>
    ''' Event data for an asynchronous search. Completion state and userState come from
    ''' AsyncCompletedEventArgs, and the reply from the stored array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class searchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values of the call; the OutputData is expected at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds it, from the completion data of an
        ''' asynchronous call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OutputData
            Get
                ' Throws TargetInvocationException wrapping the error if the call failed, or
                ' InvalidOperationException if it was cancelled, before the array is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OutputData)
            End Get
        End Property
    End Class
    
End Namespace
