' Stand-in del framework: Acda_Accesso (comandi sul database, creazione e versioni dei database).
' Il database è MariaDB al posto di SQL Server.
Imports Its.Framework.Base.Acda_AccessoBase
Imports Its.Framework.Base.Serv_DefBase
Imports Its.Framework.Base.Serv_Utility

Namespace Acda_Accesso

    Public Class ComandiDB
        Public Function OpenConnection(ByVal strNomeDatabase As String, ByVal intTimeout As Integer) As IDbConnection
            Throw New NotImplementedException()
        End Function

        Public Function EseguiCommand(ByVal strNomeDatabase As String, ByVal strSql As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function EseguiAggregazione(ByVal strNomeDatabase As String, ByVal strSql As String) As DataSetBase
            Throw New NotImplementedException()
        End Function

        Public Sub EseguiCommandOnMaster(ByVal strNomeDatabase As String, ByVal strSql As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub ExecuteScript(ByVal arrInfoScript As List(Of InfoExecuteScript), ByVal bolTransazioneUnica As Boolean)
            Throw New NotImplementedException()
        End Sub

        Public Sub ExecuteScript(ByVal objConnessione As IDbConnection, ByVal objTransazione As IDbTransaction, ByVal arrInfoScript As List(Of InfoExecuteScript))
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class AcdaDataBase
        Public Shared Function ExistDataBase(ByVal strNomeDatabase As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Sub CreateDataBase(ByVal strNomeDatabase As String, ByVal bolAutoClose As Boolean)
            Throw New NotImplementedException()
        End Sub

        Public Shared Sub DropDataBase(ByVal strNomeDatabase As String)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class AcdaAggDatabase
        Public Sub CreaVistaElencoDB()
            Throw New NotImplementedException()
        End Sub

        Public Function CreateSqlCurrentVersion(ByVal bolTransazione As Boolean, ByVal strKeyProcedura As String, ByVal objVersione As Versione, ByVal strSiglaUtente As String) As String
            Throw New NotImplementedException()
        End Function

        Public Function IsVersioningNumericKey(ByVal strNomeDatabase As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Sub AdeguateTabVersioning(ByVal strNomeDatabase As String, ByVal strKeyProcedura As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub SetCurrentVersion(ByVal objConnessione As IDbConnection, ByVal objTransazione As IDbTransaction, ByVal strNomeDatabase As String, ByVal strKeyProcedura As String, ByVal objVersione As Versione, ByVal strSiglaUtente As String)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
