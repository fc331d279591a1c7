' Holds the specialty-code lists, a conversion constant and shared state for the majbaseref
' module; Option Compare Text makes its string comparisons case-insensitive.
Option Compare Text
Imports ADODB
Partial Public Module majbaseref

    ''' <summary>
    ''' Codes are comma-separated, and a hyphenated entry such as 2-16 spans a range; one code can
    ''' sit in two lists, for example 33.
    ''' </summary>
    Private Const Liste_Generalistes As String = "1,22,23"
    Private Const Liste_Specialistes As String = "2-16,18,20,31-35,41-49,69-80"
    Private Const Liste_Auxiliaires As String = "24,26-29"
    Private Const Liste_Sage_Femmes As String = "21"
    Private Const Liste_Dentistes As String = "19,36,53,54"
    Private Const Liste_Psys As String = "17,33"
    Private Const Liste_Labos As String = "37-40"
    Private Const Liste_Pharmaciens As String = "50,51"
    Private Const Liste_Prestataires As String = "60-67"

    Public specialitepspourmajbaseref As Short

    Public Const tauxeuro As Double = 6.55957

    Private CorrectionsV2BIS() As String
    Private nbCorrectionsV2BIS As Integer
    ''' <summary>
    ''' Bounds (1, 100) give two rows, 0 to 1, by 101 columns, 0 to 100.
    ''' </summary>
    Private aCorrigerV2BIS(,) As String = New String(1, 100) {}

End Module
