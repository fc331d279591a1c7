''' <summary>
''' Holds shared results of an ADR comparison: one Boolean per difference category with its text,
''' plus the AMO and AMC data texts; values persist until reassigned.
''' </summary>
Public Module mDifferencesAdr
    Public differencesCritiques As Boolean
    Public differencesGenerales As Boolean
    Public differencesAssuranceMaladie As Boolean
    Public differencesAt As Boolean
    Public differencesCouverture As Boolean

    Public donneesADRAMOText As String
    Public donneesADRAMCText As String
    Public differencesCritiquesText As String
    Public differencesGeneralesText As String
    Public differencesAssuranceMaladieText As String
    Public differencesMutuelleText As String
    Public differencesAtText As String
    Public differencesCouvertureText As String

End Module
