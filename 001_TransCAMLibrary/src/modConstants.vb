''' <summary>
''' Holds shared string constants grouped by region, with no logic or state. The launch-context keys
''' are upper-case strings spelled the same as their constant names, with underscores between the
''' words. The usage types are single letters: Expenses is "A", not "E", which Equipment holds, so
''' the four codes stay distinct. Each services flag is two letters followed by a colon, a fixed
''' three-character prefix. The help request constants supply a default category, a help desk
''' category, a one-letter form key and two request-type words.
''' </summary>
Public Module modConstants

#Region "Forms Launch Context Constants"

    Public Const LaunchSource As String = "LAUNCH_SOURCE"
    Public Const LaunchedFromCopy As String = "LAUNCHED_FROM_COPY"
    Public Const LaunchedFromFilters As String = "LAUNCHED_FROM_FILTERS"
    Public Const LaunchedFromJobTemplates As String = "LAUNCHED_FROM_JOBTEMPLATES"

#End Region

#Region "Teleservices Constants"

#Region "Usage Types"

    Public Const UsageTypeParts As String = "P"
    Public Const UsageTypeEquipment As String = "E"
    Public Const UsageTypeLabor As String = "L"
    Public Const UsageTypeExpenses As String = "A"

#End Region

#End Region

#Region "Services Constants"

    Public Const IncidentFlag As String = "IN:"
    Public Const IncidentPerformedByFlag As String = "PB:"
    Public Const IncidentVerifiedByFlag As String = "VB:"
    Public Const ProblemFlag As String = "PC:"
    Public Const CauseFlag As String = "PR:"
    Public Const RepairFlag As String = "RP:"
    Public Const ServiceTypeFlag As String = "ST:"
    Public Const FaultCodeFlag As String = "TC:"
    Public Const CauseDepartmentFlag As String = "DP:"
    Public Const CauseUnitFlag As String = "CU:"
    Public Const RepairDepartmentFlag As String = "RD:"
    Public Const RepairUnitFlag As String = "RU:"
    Public Const UnitNumberFlag As String = "UN:"
    Public Const CommercialChargeFlag As String = "CC:"

#End Region

#Region "Help Request Constants"

    Public Const HelpRequestDefaultCategory As String = "Monitoring/Reporting"

    Public Const EMHelpDeskCategory As String = "TransCAM EDGE"
    Public Const HelpRequestForm_Database_Key As String = "F"
    Public Const HelpRequestType_GeneralRequest As String = "Request"
    Public Const HelpRequestType_GeneralError As String = "Error"
#End Region

End Module
