' Stand-in del framework: Acda_Accesso (comandi sul database, creazione e versioni dei database).
' Il database è MariaDB al posto di SQL Server: ComandiDB riscrive le forme di SQL Server in quelle di MariaDB.
Imports System.Text.RegularExpressions
Imports MySqlConnector
Imports Its.Framework.Base.Acda_AccessoBase
Imports Its.Framework.Base.Serv_DefBase
Imports Its.Framework.Base.Serv_Utility

Namespace Acda_Accesso

    Public Class ComandiDB

        ''' <summary>
        ''' Connessione aperta sul database dato ("" per nessuno) con le impostazioni caricate da
        ''' DriveProcedure; il database master è creato quando manca
        ''' </summary>
        Friend Shared Function ApriConnessione(ByVal strNomeDatabase As String, ByVal intTimeout As Integer) As MySqlConnection
            Dim objConfig As DbConfig = DbConfig.ReadDbSetting()
            If objConfig Is Nothing Then
                Throw New InvalidOperationException("Impostazioni del database non caricate: impostare DriveProcedure")
            End If
            Dim objStringa As New MySqlConnectionStringBuilder
            objStringa.Server = objConfig.Server
            objStringa.Port = CUInt(objConfig.Porta)
            objStringa.UserID = objConfig.Utente
            objStringa.Password = objConfig.Password
            objStringa.AllowUserVariables = True
            objStringa.Pooling = False
            objStringa.DefaultCommandTimeout = CUInt(intTimeout)

            Dim objConnessione As New MySqlConnection(objStringa.ConnectionString)
            objConnessione.Open()
            Try
                If strNomeDatabase = Impostazioni.NameDBMaster Then
                    Esegui(objConnessione, Nothing, "CREATE DATABASE IF NOT EXISTS " & Identificatore(strNomeDatabase))
                End If
                If strNomeDatabase <> "" Then
                    objConnessione.ChangeDatabase(strNomeDatabase)
                End If
            Catch
                objConnessione.Dispose()
                Throw
            End Try
            Return objConnessione
        End Function

        ''' <summary>
        ''' Nome di database o tabella tra apici inversi (i nomi non possono essere parametri)
        ''' </summary>
        Friend Shared Function Identificatore(ByVal strNome As String) As String
            Return "`" & strNome.Replace("`", "``") & "`"
        End Function

        Friend Shared Function Esegui(ByVal objConnessione As MySqlConnection, ByVal objTransazione As MySqlTransaction, ByVal strSql As String, ByVal ParamArray aParametri() As MySqlParameter) As Integer
            Using objComando As New MySqlCommand(strSql, objConnessione, objTransazione)
                objComando.Parameters.AddRange(aParametri)
                Return objComando.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Riscrive le forme di SQL Server nelle corrispondenti di MariaDB
        ''' </summary>
        Friend Shared Function ConvertiSql(ByVal strSql As String) As String
            ' [db]..[tabella] e [nome]
            strSql = Regex.Replace(strSql, "\[([^\]]+)\]\.\.\[([^\]]+)\]", "`$1`.`$2`")
            strSql = Regex.Replace(strSql, "\[([^\]]+)\]", "`$1`")
            ' DELETE tabella FROM tabella AS alias: MariaDB vuole l'alias dopo DELETE
            strSql = Regex.Replace(strSql, "DELETE\s+(\S+)\s+FROM\s+\1\s+AS\s+(\w+)", "DELETE $2 FROM $1 AS $2", RegexOptions.IgnoreCase)
            ' USE db davanti a un'istruzione
            strSql = Regex.Replace(strSql, "^\s*USE\s+([\w`]+)\s+(?=[^\s;])", "USE $1; ", RegexOptions.IgnoreCase)
            ' SINGLE_USER WITH ROLLBACK IMMEDIATE: chiude le altre sessioni sul database
            strSql = Regex.Replace(strSql, "ALTER\s+DATABASE\s+(`[^`]+`)\s+SET\s+SINGLE_USER\s+WITH\s+ROLLBACK\s+IMMEDIATE",
                                   "USE $1; BEGIN NOT ATOMIC FOR objSessione IN (SELECT ID FROM information_schema.PROCESSLIST WHERE DB = DATABASE() AND ID <> CONNECTION_ID()) DO KILL objSessione.ID; END FOR; END", RegexOptions.IgnoreCase)
            ' DBCC FREEPROCCACHE: lo svuotamento più vicino in MariaDB è quello della cache delle query
            strSql = Regex.Replace(strSql, "DBCC\s+FREEPROCCACHE", "RESET QUERY CACHE", RegexOptions.IgnoreCase)
            Return strSql
        End Function

        Public Function OpenConnection(ByVal strNomeDatabase As String, ByVal intTimeout As Integer) As IDbConnection
            Return ApriConnessione(strNomeDatabase, intTimeout)
        End Function

        Public Function EseguiCommand(ByVal strNomeDatabase As String, ByVal strSql As String) As Integer
            Using objConnessione As MySqlConnection = ApriConnessione(strNomeDatabase, 30)
                Return Esegui(objConnessione, Nothing, ConvertiSql(strSql))
            End Using
        End Function

        Public Function EseguiAggregazione(ByVal strNomeDatabase As String, ByVal strSql As String) As DataSetBase
            Dim objDataSet As New DataSetBase
            Using objConnessione As MySqlConnection = ApriConnessione(strNomeDatabase, 30), objAdapter As New MySqlDataAdapter(ConvertiSql(strSql), objConnessione)
                objAdapter.Fill(objDataSet)
            End Using
            Return objDataSet
        End Function

        ''' <summary>
        ''' Esegue il comando sul master; strNomeDatabase è il database su cui il comando agisce
        ''' </summary>
        Public Sub EseguiCommandOnMaster(ByVal strNomeDatabase As String, ByVal strSql As String)
            EseguiCommand(Impostazioni.NameDBMaster, strSql)
        End Sub

        ''' <summary>
        ''' Esegue gli script su una connessione al master; con bolTransazioneUnica tutti in una
        ''' transazione (in MariaDB il DDL la conferma subito)
        ''' </summary>
        Public Sub ExecuteScript(ByVal arrInfoScript As List(Of InfoExecuteScript), ByVal bolTransazioneUnica As Boolean)
            Using objConnessione As MySqlConnection = ApriConnessione(Impostazioni.NameDBMaster, 0)
                Dim objTransazione As MySqlTransaction = If(bolTransazioneUnica, objConnessione.BeginTransaction, Nothing)
                ExecuteScript(objConnessione, objTransazione, arrInfoScript)
                If objTransazione IsNot Nothing Then
                    objTransazione.Commit()
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Esegue ogni script nel suo database, nella transazione del chiamante; lo script è diviso
        ''' in blocchi sulle righe che contengono solo GO
        ''' </summary>
        Public Sub ExecuteScript(ByVal objConnessione As IDbConnection, ByVal objTransazione As IDbTransaction, ByVal arrInfoScript As List(Of InfoExecuteScript))
            For Each objInfo As InfoExecuteScript In arrInfoScript
                Dim strScript As String = ""
                Using objInfo.Script
                    strScript = objInfo.Script.ReadToEnd
                End Using
                objConnessione.ChangeDatabase(objInfo.NomeDatabase)
                For Each strBlocco As String In Regex.Split(strScript, "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If strBlocco.Trim <> "" Then
                        Esegui(CType(objConnessione, MySqlConnection), CType(objTransazione, MySqlTransaction), ConvertiSql(strBlocco))
                    End If
                Next
            Next
        End Sub
    End Class

    Public Class AcdaDataBase
        Public Shared Function ExistDataBase(ByVal strNomeDatabase As String) As Boolean
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione("", 30), objComando As New MySqlCommand("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE BINARY SCHEMA_NAME = @NomeDb", objConnessione)
                objComando.Parameters.AddWithValue("@NomeDb", strNomeDatabase)
                Return Convert.ToInt32(objComando.ExecuteScalar()) > 0
            End Using
        End Function

        ''' <summary>
        ''' Crea il database; AUTO_CLOSE non esiste in MariaDB, bolAutoClose non ha effetto
        ''' </summary>
        Public Shared Sub CreateDataBase(ByVal strNomeDatabase As String, ByVal bolAutoClose As Boolean)
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione("", 30)
                ComandiDB.Esegui(objConnessione, Nothing, "CREATE DATABASE " & ComandiDB.Identificatore(strNomeDatabase))
            End Using
        End Sub

        Public Shared Sub DropDataBase(ByVal strNomeDatabase As String)
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione("", 30)
                ComandiDB.Esegui(objConnessione, Nothing, "DROP DATABASE " & ComandiDB.Identificatore(strNomeDatabase))
            End Using
        End Sub
    End Class

    Public Class AcdaAggDatabase

        ' Tabella Versioning: una riga per chiave di procedura con la versione e l'utente che l'ha registrata
        Private Const _strSqlTabellaVersioning As String = "CREATE TABLE IF NOT EXISTS {0} (PK_KeyProcedura VARCHAR(10) NOT NULL PRIMARY KEY, Vers_Major INT NOT NULL, Vers_Minor INT NOT NULL, Vers_Revision INT NOT NULL, Vers_SiglaUtente VARCHAR(20) NULL, Vers_Data DATETIME NULL)"
        Private Const _strSqlVersione As String = "INSERT INTO {0} (PK_KeyProcedura, Vers_Major, Vers_Minor, Vers_Revision, Vers_SiglaUtente, Vers_Data) VALUES ({1}, {2}, {3}, {4}, {5}, NOW()) " &
            "ON DUPLICATE KEY UPDATE Vers_Major = VALUES(Vers_Major), Vers_Minor = VALUES(Vers_Minor), Vers_Revision = VALUES(Vers_Revision), Vers_SiglaUtente = VALUES(Vers_SiglaUtente), Vers_Data = VALUES(Vers_Data)"

        ''' <summary>
        ''' Vista master.ElencoDatabase con i nomi dei database
        ''' </summary>
        Public Sub CreaVistaElencoDB()
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione(Impostazioni.NameDBMaster, 30)
                ComandiDB.Esegui(objConnessione, Nothing, "CREATE OR REPLACE VIEW ElencoDatabase AS SELECT SCHEMA_NAME AS NomeDatabase FROM information_schema.SCHEMATA")
            End Using
        End Sub

        ''' <summary>
        ''' SQL che crea Versioning quando manca e vi registra la versione per la procedura e l'utente;
        ''' è testo da eseguire come script, quindi i valori vi sono scritti come letterali.
        ''' Con bolTransazione la registrazione ha una transazione sua.
        ''' </summary>
        Public Function CreateSqlCurrentVersion(ByVal bolTransazione As Boolean, ByVal strKeyProcedura As String, ByVal objVersione As Versione, ByVal strSiglaUtente As String) As String
            Dim strInsert As String = String.Format(_strSqlVersione, "Versioning", ModificaTsql.FormattaValoreSql(strKeyProcedura), objVersione.Major, objVersione.Minor, objVersione.Revision, ModificaTsql.FormattaValoreSql(strSiglaUtente))
            If bolTransazione = True Then
                strInsert = String.Format("START TRANSACTION; {0}; COMMIT", strInsert)
            End If
            Return String.Format(_strSqlTabellaVersioning, "Versioning") & ";" & vbCrLf & strInsert & ";"
        End Function

        ''' <summary>
        ''' True quando la chiave primaria di Versioning è numerica (tabella del vecchio formato)
        ''' </summary>
        Public Function IsVersioningNumericKey(ByVal strNomeDatabase As String) As Boolean
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione("", 30), objComando As New MySqlCommand("SELECT COUNT(*) FROM information_schema.COLUMNS WHERE BINARY TABLE_SCHEMA = @NomeDb AND BINARY TABLE_NAME = 'Versioning' AND COLUMN_KEY = 'PRI' AND DATA_TYPE IN ('tinyint', 'smallint', 'mediumint', 'int', 'bigint', 'decimal')", objConnessione)
                objComando.Parameters.AddWithValue("@NomeDb", strNomeDatabase)
                Return Convert.ToInt32(objComando.ExecuteScalar()) > 0
            End Using
        End Function

        ''' <summary>
        ''' Rifà Versioning con la chiave della procedura, tenendo la versione più alta registrata
        ''' </summary>
        Public Sub AdeguateTabVersioning(ByVal strNomeDatabase As String, ByVal strKeyProcedura As String)
            Using objConnessione As MySqlConnection = ComandiDB.ApriConnessione(strNomeDatabase, 30)
                ComandiDB.Esegui(objConnessione, Nothing, String.Format(_strSqlTabellaVersioning, "VersioningNuova") & "; " &
                    "INSERT INTO VersioningNuova (PK_KeyProcedura, Vers_Major, Vers_Minor, Vers_Revision) SELECT @KeyProcedura, Vers_Major, Vers_Minor, Vers_Revision FROM Versioning ORDER BY Vers_Major DESC, Vers_Minor DESC, Vers_Revision DESC LIMIT 1; " &
                    "DROP TABLE Versioning; RENAME TABLE VersioningNuova TO Versioning", New MySqlParameter("@KeyProcedura", strKeyProcedura))
            End Using
        End Sub

        ''' <summary>
        ''' Registra la versione nel Versioning del database dato, nella transazione del chiamante
        ''' </summary>
        Public Sub SetCurrentVersion(ByVal objConnessione As IDbConnection, ByVal objTransazione As IDbTransaction, ByVal strNomeDatabase As String, ByVal strKeyProcedura As String, ByVal objVersione As Versione, ByVal strSiglaUtente As String)
            ComandiDB.Esegui(CType(objConnessione, MySqlConnection), CType(objTransazione, MySqlTransaction),
                String.Format(_strSqlVersione, ComandiDB.Identificatore(strNomeDatabase) & ".Versioning", "@KeyProcedura", "@Major", "@Minor", "@Revision", "@SiglaUtente"),
                New MySqlParameter("@KeyProcedura", strKeyProcedura), New MySqlParameter("@Major", objVersione.Major), New MySqlParameter("@Minor", objVersione.Minor),
                New MySqlParameter("@Revision", objVersione.Revision), New MySqlParameter("@SiglaUtente", strSiglaUtente))
        End Sub
    End Class

End Namespace
