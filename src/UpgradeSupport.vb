' Holds one shared DAO database engine instance for the whole project.
Option Strict Off
Option Explicit On

Imports DAO

Friend Module UpgradeSupport
	Friend DAODBEngine_definst As DAO.DBEngine = New DAO.DBEngine
End Module
