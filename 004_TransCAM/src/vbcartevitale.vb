Option Compare Text

Partial Module vbcartevitale
    ''' <summary>
    ''' Module fields exist once for the whole program and are shared by every form and thread, with
    ''' no locking here.
    ''' </summary>
    Public modifautocontrat As Boolean
    Public cetaitunecmu As Boolean
    Public cetaitcmusortant As Boolean

    Public datefinmaterniteancienne As String
    Public lecturemanuellevitale As Boolean
    Public oldnum As String
    Public oldnompre As String

    Public assurecomp131 As SSVBloc
    ''' <summary>
    ''' VITALE is a value-type structure, so assigning it to a local copies every field, and changes
    ''' to that copy never reach this shared instance.
    ''' </summary>
    Public eccbenvit As Boolean
    Public alsacemoselle As String
    Public tbv As String
    ' The number of blocks of the Vitale card read by the library, one past its last beneficiary.
    Public Property indbvit As Short
        Get
            Return TransCAM_Library.vbcartevitale.indbvit
        End Get
        Set(value As Short)
            TransCAM_Library.vbcartevitale.indbvit = value
        End Set
    End Property
    Public timerlongvit As Integer
    Public timercourtvit As Integer
    Public vitpresente As Boolean
    ''' <summary>
    ''' These field indexes are variables, not constants, and read as 0 until assigned.
    ''' </summary>










    ''' <summary>
    ''' Reads as the default Date until set.
    ''' </summary>
    Public datelecturevitale As Date

    ''' <summary>
    ''' Declare Ansi marshals strings as ANSI text, and ByRef lets the DLL write back the reader
    ''' name and the three counter, presence and power values. The DLL is only loaded on the first
    ''' call, so a missing or mismatched lcc.DLL shows up as an exception at that call, not at
    ''' startup.
    ''' </summary>
    Public Declare Ansi Function LireCompteurCarte Lib "lcc.DLL" (ByRef NomRessourceLecteur As String, ByVal NumCoupleur As Short, ByRef pValueCompteur As Integer, ByRef pEtatPresence As Integer, ByRef pEtatTension As Integer) As Integer


End Module
