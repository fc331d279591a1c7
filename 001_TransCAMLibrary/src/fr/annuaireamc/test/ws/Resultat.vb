' Data class that the XmlSerializer fills from one entry of a search reply's result list. Its
' eleven String properties each pass straight through to a private backing field. Every property
' maps to an unqualified child element with the same name, so element names in the reply must
' match exactly, and a missing element leaves its property Nothing. Nothing is validated or
' converted here, so any parsing of codes or contact details is left to the caller.
Namespace fr.annuaireamc.test.ws
'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://ws.test.annuaireamc.fr/")>  _
Public Class Resultat
    
    ''' <summary>
    ''' Each backing field starts as Nothing and stays that way until the serializer reads the
    ''' matching element or a caller sets the property.
    ''' </summary>
    Private resultatField As String
    
    Private type_adresseField As String
    
    Private code_type_conventionField As String
    
    Private code_csrField As String
    
    Private libelle_csrField As String
    
    Private libelle_reseauField As String
    
    Private commentaire_psField As String
    
    ''' <summary>
    ''' The four contact fields that follow are independent strings, and nothing here requires them
    ''' to be filled together.
    ''' </summary>
    Private nom_contactField As String
    
    Private prenom_contactField As String
    
    Private mail_contactField As String
    
    Private telephone_contactField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property resultat() As String
        Get
            ' Returns the stored reference as is, so a caller gets Nothing rather than an empty
            ' string when the element was absent.
            Return Me.resultatField
        End Get
        Set
            ' Stores the value without trimming or length checks; the serializer uses this setter
            ' when it reads the reply.
            Me.resultatField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property type_adresse() As String
        Get
            Return Me.type_adresseField
        End Get
        Set
            Me.type_adresseField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property code_type_convention() As String
        Get
            ' Kept as text, so every character of the code is preserved as received and
            ' comparisons against it must be string comparisons.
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
    Public Property libelle_csr() As String
        Get
            Return Me.libelle_csrField
        End Get
        Set
            Me.libelle_csrField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property libelle_reseau() As String
        Get
            Return Me.libelle_reseauField
        End Get
        Set
            Me.libelle_reseauField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property commentaire_ps() As String
        Get
            Return Me.commentaire_psField
        End Get
        Set
            Me.commentaire_psField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nom_contact() As String
        Get
            Return Me.nom_contactField
        End Get
        Set
            Me.nom_contactField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property prenom_contact() As String
        Get
            Return Me.prenom_contactField
        End Get
        Set
            Me.prenom_contactField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property mail_contact() As String
        Get
            Return Me.mail_contactField
        End Get
        Set
            Me.mail_contactField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property telephone_contact() As String
        Get
            Return Me.telephone_contactField
        End Get
        Set
            ' Same pass-through pattern as every other property here: the text is kept exactly as
            ' received, with no format imposed.
            Me.telephone_contactField = value
        End Set
    End Property
End Class
End Namespace
