' Serializable error report holding an error nature plus the message as text, CDATA or Base64,
' with member order set by each DataMember.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MessageErreurTraitement

    ''' <summary>
    ''' The unnumbered members follow aucune, so the two login codes are 1 and 2.
    ''' </summary>
    Public Enum DATACONTRACT_ENUM_NATUREERREUR As Integer
        aucune = 0

        ' Login et authentification
        erreur_authentification_login_bad
        erreur_authentification_login_failed
    End Enum

    <DataMember(Order:=1)>
    Public m_storage_flags As Integer ' 1er paramètre TEXT, 2nd paramètre CDATA, 3rd paramètre BASE64

    <DataMember(Order:=2)>
    Public m_NatureErreur As DATACONTRACT_ENUM_NATUREERREUR

    <DataMember(Order:=3)>
    Public m_msgtext As String

    <DataMember(Order:=4)>
    Public m_msgcdata As String

    <DataMember(Order:=5)>
    Public m_msgbase64 As String

End Class
