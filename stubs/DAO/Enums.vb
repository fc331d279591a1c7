' Stand-in for DAO (the Jet database engine, a COM library that is not here): the enumerations
' that the parts name, with the values that callers passing plain numbers rely on.
Namespace DAO

    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
    End Enum

    Public Enum RecordsetOptionEnum
        dbReadOnly = 4
        dbAppendOnly = 8
        dbSeeChanges = 512
    End Enum

    Public Enum LockTypeEnum
        dbOptimistic = 3
    End Enum

    Public Enum UpdateTypeEnum
        dbUpdateRegular = 1
    End Enum

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
    End Enum

    Public Enum FieldAttributeEnum
        dbAutoIncrField = 16
    End Enum

    Public Enum SetOptionEnum
        dbPageTimeout = 6
        dbMaxBufferSize = 8
        dbLockRetry = 57
        dbUserCommitSync = 58
        dbImplicitCommitSync = 59
        dbExclusiveAsyncDelay = 60
        dbSharedAsyncDelay = 61
        dbMaxLocksPerFile = 62
        dbLockDelay = 63
        dbFlushTransactionTimeout = 66
    End Enum

    Public Enum IdleEnum
        dbFreeLocks = 1
        dbRefreshCache = 8
    End Enum

    Public Enum WorkspaceTypeEnum
        dbUseJet = 2
    End Enum

End Namespace

''' <summary>
''' The recordset constants by their bare names, as the files that import DAO (or RecordsetConst) write them.
''' </summary>
Public Module RecordsetConst
    Public Const dbOpenDynaset As DAO.RecordsetTypeEnum = DAO.RecordsetTypeEnum.dbOpenDynaset
    Public Const dbOpenForwardOnly As DAO.RecordsetTypeEnum = DAO.RecordsetTypeEnum.dbOpenForwardOnly
End Module
