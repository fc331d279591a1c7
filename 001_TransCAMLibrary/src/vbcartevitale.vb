Imports System.Runtime.InteropServices
Imports Fisigrille
Imports LordeRia
Imports System.Security.Cryptography
Imports System.Windows

Public Partial Module vbcartevitale
    Public CVcompteur As Integer
    Public CVetatpresence As Integer
    Public CVetattension As Integer
    Public cetaitunecmu As Boolean
    Public cetaitcmusortant As Boolean
    Public datefinmaterniteancienne As String
    Public lecturemanuellevitale As Boolean
    Public oldnum As String
    Public oldnompre As String
    ' Vitale 2 Group IO
    Public assurecomp131 As SSVBloc
    ' The insured's number of the card on the sheet: the teleservices' one, which the program's
    ' beneficiary choice sets too.
    Public Property identvit As String
        Get
            Return Teleservices.Vitale_declaration.identvit
        End Get
        Set(value As String)
            Teleservices.Vitale_declaration.identvit = value
        End Set
    End Property
    Public tbv As String
    ' One past the card's last beneficiary: the teleservices' count, which an ApCV read sets too.
    Public Property indbvit As Short
        Get
            Return Teleservices.Vitale_declaration.indbvit
        End Get
        Set(value As Short)
            Teleservices.Vitale_declaration.indbvit = value
        End Set
    End Property
    Public timerlongvit As Integer
    Public timercourtvit As Integer
    Public datelecturevitale As DateTime
    ''' <summary>
    ''' Declare without Ansi or Unicode passes the reader name as an ANSI string; the three ByRef
    ''' integers receive the card counter, presence and tension states.
    ''' </summary>
    Public Declare Function LireCompteurCarte Lib "lcc.DLL" (ByVal NomRessourceLecteur As String, ByVal NumCoupleur As Short, _
                        ByRef pValueCompteur As Integer, ByRef pEtatPresence As Integer, _
                        ByRef pEtatTension As Integer) As Integer
    ' Anomalies CDC : Récupération du libellé CDC
    Public listeIdentifiantsLibelleVitale As List(Of Short) = New List(Of Short)()

End Module
