' Declares the serializable types of a search web-service exchange and the event plumbing for its
' event-based asynchronous call. OutputData is the reply shape: one Reponse, one EtatDemande and
' an array of Resultat, each of which may come back Nothing. When the asynchronous search
' completes, code in this assembly builds a searchCompletedEventArgs around the raw result array
' and passes it to a searchCompletedEventHandler. Reading Result then rethrows any stored failure
' or cancellation before it casts the first slot to OutputData.
Namespace fr.annuaireamc.test.ws
'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class EtatDemande
    
    ''' <summary>
    ''' All four status fields are raw strings, so code_retour is never converted to a number and
    ''' any check on it must be textual.
    ''' </summary>
    Private code_retourField As String
    
    Private type_koField As String
    
    Private messageField As String
    
    Private url_annuaireField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_retour() As String
        Get
            Return Me.code_retourField
        End Get
        Set
            Me.code_retourField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property type_ko() As String
        Get
            Return Me.type_koField
        End Get
        Set
            Me.type_koField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property message() As String
        Get
            Return Me.messageField
        End Get
        Set
            Me.messageField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class Reponse
    
    ''' <summary>
    ''' Date and duration are held as raw strings with no parsing, so whatever format the reply uses
    ''' passes through unchanged.
    ''' </summary>
    Private date_reponseField As String
    
    Private duree_validiteField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property date_reponse() As String
        Get
            Return Me.date_reponseField
        End Get
        Set
            Me.date_reponseField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class OutputData
    
    ''' <summary>
    ''' The three parts of the reply are independent, and any of them can be Nothing after
    ''' deserialization.
    ''' </summary>
    Private reponseField As Reponse
    
    Private etat_demandeField As EtatDemande
    
    ''' <summary>
    ''' Each entry is written and read as an unqualified item child inside the resultats wrapper
    ''' element.
    ''' </summary>
    Private resultatsField() As Resultat
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
    Public Property reponse() As Reponse
        Get
            ' Because IsNullable is set, an explicit nil element deserializes to Nothing, just as
            ' an absent one does, so check for Nothing before reading members.
            Return Me.reponseField
        End Get
        Set
            Me.reponseField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
    Public Property etat_demande() As EtatDemande
        Get
            Return Me.etat_demandeField
        End Get
        Set
            Me.etat_demandeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
     System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property resultats() As Resultat()
        Get
            ' Can be Nothing when the wrapper is nil or absent, or an array with no entries, so
            ' check both before indexing.
            Return Me.resultatsField
        End Get
        Set
            Me.resultatsField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class Typage
    
    ''' <summary>
    ''' Serialized as one type_adresse element that holds an unqualified item child for each string
    ''' in the array.
    ''' </summary>
    Private type_adresseField() As String
    
    '''<remarks/>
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

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class Adressage
    
    ''' <summary>
    ''' Seven String fields, each serialized as an unqualified element named like its property; the
    ''' XmlSerializer writes them in declaration order, so reordering the properties changes the XML
    ''' produced.
    ''' </summary>
    Private numero_amcField As String
    
    Private code_type_conventionField As String
    
    Private code_csrField As String
    
    Private domaine_conventionnelField As String
    
    Private code_serviceField As String
    
    Private code_norme_serviceField As String
    
    Private version_norme_serviceField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property numero_amc() As String
        Get
            Return Me.numero_amcField
        End Get
        Set
            ' No validation happens here: whatever string is assigned is serialized as is.
            Me.numero_amcField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_type_convention() As String
        Get
            Return Me.code_type_conventionField
        End Get
        Set
            Me.code_type_conventionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_csr() As String
        Get
            Return Me.code_csrField
        End Get
        Set
            Me.code_csrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property domaine_conventionnel() As String
        Get
            Return Me.domaine_conventionnelField
        End Get
        Set
            Me.domaine_conventionnelField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_service() As String
        Get
            Return Me.code_serviceField
        End Get
        Set
            Me.code_serviceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_norme_service() As String
        Get
            Return Me.code_norme_serviceField
        End Get
        Set
            Me.code_norme_serviceField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
Public Delegate Sub searchCompletedEventHandler(ByVal sender As Object, ByVal e As searchCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class searchCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw result array handed over by the completing call; Result only ever reads index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend constructor, so only code in this assembly creates these arguments; the base class
    ''' keeps the error, cancel flag and user state that RaiseExceptionIfNecessary checks.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stores the array reference without copying it, so a later change to that array shows
        ' through Result.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As OutputData
        Get
            ' Runs before the cast. If an error was stored it throws a TargetInvocationException
            ' wrapping that error, and if the call was cancelled it throws
            ' InvalidOperationException, so no value is returned from a failed or cancelled
            ' search.
            Me.RaiseExceptionIfNecessary
            ' Casts slot 0 to OutputData: a Nothing slot gives Nothing, a slot of another type
            ' raises InvalidCastException, and an empty array raises IndexOutOfRangeException.
            Return CType(Me.results(0),OutputData)
        End Get
    End Property
End Class
End Namespace
