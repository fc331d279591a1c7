' Holds key-agreement data from the XML Encryption namespace as an object that XmlSerializer reads
' and writes. The Order values fix the element sequence as nonce, open content, originator key
' info, then recipient key info. Algorithm becomes an attribute of the element. Each setter stores
' the value as given and then calls RaisePropertyChanged, so listeners hear of every assignment,
' even one that repeats the current value.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "AgreementMethodType"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2001/04/xmlenc#")> _
Public Class AgreementMethodType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Written as base64 text under the element name KA-Nonce, which is not a legal property name;
    ''' Nothing leaves the element out, while an empty array still writes the element with no
    ''' content.
    ''' </summary>
    Private kANonceField() As Byte

    ''' <summary>
    ''' XmlText combined with XmlAnyElement lets this array take text nodes as well as unmatched
    ''' elements, so mixed content at this point is kept.
    ''' </summary>
    Private anyField() As System.Xml.XmlNode

    Private originatorKeyInfoField As KeyInfoType

    Private recipientKeyInfoField As KeyInfoType

    Private algorithmField As String

    ''' <remarks/>
    <XmlElementAttribute("KA-Nonce", DataType:="base64Binary", Order:=0)> _
    Public Property KANonce() As Byte()
        Get
            Return Me.kANonceField
        End Get
        Set(ByVal value() As Byte)
            ' The array is kept by reference, so changing its bytes later raises no
            ' PropertyChanged; only assigning a new array does.
            Me.kANonceField = value
            Me.RaisePropertyChanged("KANonce")
        End Set
    End Property

    ''' <remarks/>
    <XmlTextAttribute(), _
     XmlAnyElementAttribute(Order:=1)> _
    Public Property Any() As System.Xml.XmlNode()
        Get
            Return Me.anyField
        End Get
        Set(ByVal value() As System.Xml.XmlNode)
            Me.anyField = value
            Me.RaisePropertyChanged("Any")
        End Set
    End Property

    ''' <remarks/>
    <XmlElementAttribute(Order:=2)> _
    Public Property OriginatorKeyInfo() As KeyInfoType
        Get
            Return Me.originatorKeyInfoField
        End Get
        Set(ByVal value As KeyInfoType)
            Me.originatorKeyInfoField = value
            Me.RaisePropertyChanged("OriginatorKeyInfo")
        End Set
    End Property

    ''' <remarks/>
    <XmlElementAttribute(Order:=3)> _
    Public Property RecipientKeyInfo() As KeyInfoType
        Get
            Return Me.recipientKeyInfoField
        End Get
        Set(ByVal value As KeyInfoType)
            Me.recipientKeyInfoField = value
            Me.RaisePropertyChanged("RecipientKeyInfo")
        End Set
    End Property

    ''' <remarks/>
    <XmlAttributeAttribute(DataType:="anyURI")> _
    Public Property Algorithm() As String
        Get
            Return Me.algorithmField
        End Get
        Set(ByVal value As String)
            Me.algorithmField = value
            Me.RaisePropertyChanged("Algorithm")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Setters pass their property name as a literal, so renaming a property without changing that
    ''' literal leaves listeners waiting for a name that never arrives; with no handler attached,
    ''' RaiseEvent does nothing.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
