Public Module UpgradeSupport
    ''' <summary>
    ''' Builds a Jet Engine based on the installed version of Access
    ''' </summary>
    Public DAODBEngine_definst As DAO.DBEngine = New DAO.DBEngineClass

    ''' <summary>
    ''' Returns the shared Jet engine
    ''' </summary>
    Public Function getEngine() As DAO.DBEngine
        ' Every call returns the same engine, created once with the module.
        Return DAODBEngine_definst
    End Function

End Module
