Option Strict Off
Option Explicit On

Imports DAO

''' <summary>
''' One shared DAO engine, created when this module is first accessed.
''' </summary>
Module UpgradeSupport
	'UPGRADE_ISSUE: DBEngine objet a une propriete par d‚faut non prise en charge. Cliquez ici pour obtenir de l'aide.
    Friend DAODBEngine_definst As DBEngine = New DBEngineClass

End Module	
