''' <summary>
''' Keeps module-wide STS state and layouts: a result array with its count and last prestation
''' number, a choice enumeration, and two record structures whose String fields are all public.
''' </summary>
Public Module structures_publiques_sts
    Public STS_Resultats() As SSVBloc
    ''' <summary>
    ''' The count is stored apart from the array, so code that fills STS_Resultats must also update
    ''' STS_NbResultats.
    ''' </summary>
    Public STS_NbResultats As Integer
    Public STS_DernierNoPresta As Integer
    Public wcontratcompm As String
    Public utilisationSTS As Boolean
    Public Enum ACStypechoixenum
        ACS_aucun_choix = 0
        ''' <summary>
        ''' Non-zero values group by tens: value \ 10 gives 0 for A, 1 for B and 2 for C, and Mod 10
        ''' is 1 for TOPM variants and 2 otherwise; e.g. 12 gives 1 and 2, which is ACS_B.
        ''' </summary>
        ACS_A_TOPM = 1
        ACS_A = 2
        ACS_B_TOPM = 11
        ACS_B = 12
        ACS_C_TOPM = 21
        ACS_C = 22
    End Enum
    Public Structure frecord
        Dim waction As String
        Dim wcategories As String
        Dim wspecialites As String
        Dim wreferenceconvention As String
        Dim wmessage As String
        Dim widentsignataire As String
        Dim wlibellesignataire As String
        Dim wconventiongroupee As String
        Dim wtypeconvention As String
        Dim wcriteresecondaire As String
        Dim wtypeaccord As String
        Dim wnumcontrat As String
        Dim wlibelleorganisme As String
        Dim wdesactivationsts As String
        Dim waiguillageSTS As String
        Dim wattestationpapier As String
        Dim wDREannul As String
        Dim wDREmodif As String
        Dim wroutage As String
        Dim whote As String
        Dim wdomaine As String
        Dim wmutnumcorresp As String
        Dim woper As String
    End Structure
    Public Structure frecordc
        Dim waction As String
        Dim wActionAlt As String
        Dim wcategories As String
        Dim wspecialites As String
        Dim wAMC As String
        Dim wlibelleOC As String
        Dim wtypconv As String
        Dim wlibelletyp As String
        Dim wcritsec As String
        Dim worgsignataire As String
        Dim wlibelleOS As String
    End Structure
End Module
