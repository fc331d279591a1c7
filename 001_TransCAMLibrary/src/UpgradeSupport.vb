' Holds one shared DAO database engine, created once per application.
Option Strict Off
Option Explicit On
Public Module UpgradeSupport
    Public DAODBEngine_definst As DAO.DBEngine = New DAO.DBEngineClass()
End Module
