' Drives setup, database creation and upgrade, data import and subject deletion for installed
' procedures, reporting mostly through result objects with an Esito flag and a LogEsito list.
' DriveProcedure must be set first: its setter loads the database settings into _objDbConfig,
' accepts only multi-database SQL Server and publishes the menu procedure's configuration into the
' current AppDomain. Each public method then looks up the programs installed on that drive, checks
' the required ones with _IsProgramInstalled and resolves their folders with
' _CompletePathWithDrive. Work is done either by SQL scripts listed in per-procedure XML files or
' by import methods run in another AppDomain, whose results private helpers map to typed lists.
Imports Its.Framework.Base
Imports Its.Framework.Base.Serv_DefBase
Imports Its.Framework.Base.Serv_Persistenza
Imports Its.Framework.Base.Serv_Utility
Imports Its.Framework.Base.Pres_Utenti
Imports Its.Framework.Base.Acda_Accesso
Imports Its.Framework.Base.Acda_AccessoBase
Imports Its.Framework.Base.Serv_Xml
Imports Its.Framework.Base.Pres_Visualizzatore
Imports Its.Framework.Base.Pres_Controlli
Imports Its.Framework.Base.Pres_GestioneFormApplicativo
Imports Its.Framework.Base.Pres_Utility
Imports Its.Framework.Base.Serv_Eccezioni
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Text
Imports System.Xml

''' <summary>
''' The only state kept between calls is the drive string and _objDbConfig, both filled by the
''' DriveProcedure setter; every public operation creates its own ComandiDB, datasets and result
''' object, so operations share nothing else.
''' </summary>
Public Class SDImport

#Region "Tipi Public"

    ''' <summary>
    ''' Enumerativo per la type del codice dei soggetti da importare
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Enum TipoCodAna
        ''' <summary>
        ''' 0) Codice Auto Alfanumerico (++++++++)
        ''' </summary>
        ''' <remarks></remarks>
        CodiceAutoAlfanumerico = 0

        ''' <summary>
        ''' 1) Codice Auto Numerico (00000000)
        ''' </summary>
        ''' <remarks></remarks>
        CodiceAutoNumerico = 1

        ''' <summary>
        ''' 2) Codice Presente nel Tracciato
        ''' </summary>
        ''' <remarks></remarks>
        CodicePresenteInTracciato = 2

    End Enum

#End Region

#Region "Costanti"

    ''' <summary>
    ''' Filled by the DriveProcedure setter and Nothing until then, so CreaDatabase,
    ''' CancellaDatabase and AggiornaDatabase, which read PathScript and PathXmlDb from it, need the
    ''' drive to be set before they are called.
    ''' </summary>
    Private _objDbConfig As DbConfig = Nothing

    ' Key dei files degli errori
    Private Const _strKeyErr_Ter As String = "A"
    ''' <summary>
    ''' Together with the key just before, these letters are compared with X025_TipoErr of the
    ''' import error dataset to decide which user file or which immobile branch a row belongs to;
    ''' their alphabetical order also matters in _ImportImmobili_LogImport, where the immobile-level
    ''' keys A and D sort before their owner and holder keys.
    ''' </summary>
    Private Const _strKeyErr_PTer As String = "B"
    Private Const _strKeyErr_PTerUnico As String = "C"
    Private Const _strKeyErr_Fab As String = "D"
    Private Const _strKeyErr_PFab As String = "E"
    Private Const _strKeyErr_PFabUnico As String = "F"
    Private Const _strKeyErr_DTer As String = "G"
    Private Const _strKeyErr_DFab As String = "H"

#End Region

#Region "Property"

    ''' <summary>
    ''' Raw drive given by the caller, for example "D:"; the getter only returns it, while the
    ''' setter derives all configuration from it.
    ''' </summary>
    Private _strDriveProc As String = ""
    Public Property DriveProcedure() As String
        Get
            Return _strDriveProc
        End Get
        Set(ByVal strValore As String)
            ' The value is stored before any check runs, so when the setter throws, the property
            ' already returns the new drive.
            _strDriveProc = strValore

            ' Leggo la connessione al database da EVOL-STD sull'unità selezionata
            Dim strFolderConnectionString As String = ""
            ' Appends the fixed configuration folder name to the drive, so a drive given as "D:"
            ' yields a folder directly under the root of D.
            strFolderConnectionString = String.Format("{0}\EVOL-STD", Me.DriveProcedure)

            Dim objds As New Serv_Persistenza.dsS520Messaggi
            ' Settings are created and loaded from that folder for the menu procedure key, and
            ' must be loaded before ReadDbSetting, which returns the settings just loaded; the
            ' dataset instance is only handed to CreateDbConfig.
            Its.Framework.Base.Serv_DefBase.DbConfig.LoadDbSetting(Its.Framework.Base.Serv_DefBase.DbConfig.CreateDbConfig(Serv_Utility.ProcedureNET.IdItalMenu, strFolderConnectionString, objds, True))

            ' Carica le configurazioni da DbSetting
            _objDbConfig = Its.Framework.Base.Serv_DefBase.DbConfig.ReadDbSetting

            ' Validation runs straight after loading, so a single-database or unsupported
            ' configuration stops the setter before any installed-program lookup.
            If _IsConfigurazioneCorretta() = False Then
                Throw New Exception("Configurazione non corretta. Tale libreria può essere utilizzata solo su SQLServer multidatabase")
            End If

            ' Verifico che le procedure essenziali siano installate e recup il path della procedura
            Dim objResult As New RisultatoOperazione
            ' Only the menu procedure is requested and required, and the code then takes
            ' astrPrograms(0) as that program, relying on the lookup being filtered to this single
            ' key.
            Dim arrKeyProcedure As New List(Of String)
            arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdItalMenu)

            Dim astrPrograms As List(Of Program) = Nothing
            astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
            ' A property setter cannot return a result object, so lookup failures become an
            ' exception whose message is the LogEsito lines joined by _Log_RetTextErr.
            If objResult.Esito = False Then
                Throw New Exception(_Log_RetTextErr(objResult))
            End If

            If _IsProgramInstalled(objResult, arrKeyProcedure, astrPrograms) = False Then
                Throw New Exception(_Log_RetTextErr(objResult))
            End If

            ' Recupero il path della procedura
            Dim strPathProcedure As String = ""
            ' The _Assembly subfolder is kept, and because the returned path ends with a
            ' separator, _AppDomain_SetData_FileConfig_Italmenu looks for the configuration file
            ' inside this very folder.
            strPathProcedure = _CompletePathWithDrive(astrPrograms(0).Drive, astrPrograms(0).CompletePath, False)

            ' Mettere al momento solo su AppDomain.. per ora non serve settarla su config at
            ' che tanto è la stessa
            _AppDomain_SetData_FileConfig_Italmenu(strPathProcedure)

        End Set

    End Property

#End Region

#Region "Procedure Public"

    ''' <summary>
    ''' Lists the drives registered as subkeys of a fixed HKLM key opened read-only. Esito is set
    ''' True only when the key exists, so a missing key adds nothing to ElencoDrive and leaves Esito
    ''' as the result object was constructed; registry errors such as denied access are logged
    ''' instead of thrown.
    ''' </summary>
    Public Function RetDriveITSProcedure() As RisultatoOperazioneDrive
        Dim objResult As New RisultatoOperazioneDrive

        Dim strKeyRegistro As String = ""

        Try
            Dim keyRegistro As RegistryKey = Nothing

            ' 64x
            keyRegistro = Registry.LocalMachine.OpenSubKey("SOFTWARE\AUTOSETUPINFO_UNIF\InstalledProcInfo\Utenti", False)
            ' The key is closed right after its subkey names are copied, and Close is skipped only
            ' when the key was not found.
            If Not keyRegistro Is Nothing Then
                objResult.Esito = True
                objResult.ElencoDrive.AddRange(keyRegistro.GetSubKeyNames())
                keyRegistro.Close()
            End If

        Catch ex As Exception
            objResult.Esito = False
            ' The exception detail is split on CR and LF characters with empty entries removed, so
            ' each text line becomes one LogEsito entry; every catch in this class logs with the
            ' same pattern.
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
        End Try

        Return objResult

    End Function

    ''' <summary>
    ''' Returns the installed procedures of the drive minus the excluded keys, calling the lookup
    ''' with Nothing as the key list; Esito is preset True so only the lookup can clear it before
    ''' the list is built.
    ''' </summary>
    Public Function RetITSProcedure() As RisultatoOperazioneProcedure
        Dim objResult As New RisultatoOperazioneProcedure
        objResult.Esito = True

        Dim astrPrograms As List(Of Program) = Nothing
        astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, Nothing)
        If objResult.Esito = False Then
            Return objResult
        End If

        objResult.Procedure = New List(Of Procedura)
        Dim objProcedura As Procedura = Nothing
        Dim objProgram As Program = Nothing

        ' GER = ItalGER Ita
        ' ITGESTATT = italGESTATT

        For Each objProgram In astrPrograms
            ' Empty Case branches work as an exclusion list: a matching key leaves the Select
            ' without being added, and only keys that reach Case Else become Procedura entries.
            Select Case objProgram.Key
                Case "GER", Serv_Utility.ProcedureVB6.IdItalDB, Serv_Utility.ProcedureVB6.IdGestioneUtenti
                Case Serv_Utility.ProcedureNET.IdItalMenu, Serv_Utility.ProcedureNET.IdAnagrafica, Serv_Utility.ProcedureNET.IdBancaDati, Serv_Utility.ProcedureNET.IdImmobili
                    ' Procedure non gestite dall'utonomia
                Case Serv_Utility.ProcedureNET.IdBackupUnificato
                Case Else
                    objProcedura = New Procedura
                    ' Anno keeps its default when Year is empty; a non-numeric Year makes
                    ' Convert.ToInt32 throw, and with no Try in this method the exception reaches
                    ' the caller.
                    If (String.IsNullOrEmpty(objProgram.Year) = False) Then
                        objProcedura.Anno = Convert.ToInt32(objProgram.Year)
                    End If
                    objProcedura.IdProcedura = objProgram.Key
                    objProcedura.NomePrecedura = objProgram.Name
                    objResult.Procedure.Add(objProcedura)
            End Select
        Next

        Return objResult

    End Function

    ''' <summary>
    ''' Creates the missing main databases of the anagrafica, banca dati and, when installed,
    ''' immobili procedures, running framework scripts, procedure scripts and a version insert for
    ''' each. Esito is preset True and cleared by the first failure, which also stops the loop so
    ''' later procedures are not created.
    ''' </summary>
    Public Function CreaDatabase() As RisultatoOperazione
        Dim objResult As New RisultatoOperazione()
        objResult.Esito = True

        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdBancaDati)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdImmobili)

        Dim astrPrograms As List(Of Program) = Nothing
        astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If (objResult.Esito = False) Then
            Return objResult
        End If

        ' Verifico che le procedure essenziali siano installate e recup il path della procedura
        arrKeyProcedure.Remove(Serv_Utility.ProcedureNET.IdImmobili)
        ' IdImmobili is removed from the required list only after the lookup, so its program is
        ' still fetched when installed, but its absence does not fail the check.
        If _IsProgramInstalled(objResult, arrKeyProcedure, astrPrograms) = False Then
            Return objResult
        End If

        ' La procedura deve effettuare un ordinamento dei database prima di iniziare la creazione
        ' vado nell'ordine: ItAna - ItBd - ItImmo
        Dim sortProgram As New SortedList

        Dim objProgram As Program = Nothing
        ' Keys 1, 2 and 3 fix the processing order whatever order the lookup returns; programs
        ' with other keys are left out, and a second program with the same key would make
        ' SortedList.Add throw ArgumentException.
        For Each objProgram In astrPrograms
            Select Case (objProgram.Key)
                Case Serv_Utility.ProcedureNET.IdAnagrafica
                    sortProgram.Add(1, objProgram)
                Case Serv_Utility.ProcedureNET.IdBancaDati
                    sortProgram.Add(2, objProgram)
                Case Serv_Utility.ProcedureNET.IdImmobili
                    sortProgram.Add(3, objProgram)
            End Select
        Next

        Dim objComandi As New ComandiDB
        ' The database-list view is created once, before the first procedure is handled; the flag
        ' is cleared only on success, and a failure aborts the whole creation with Exit For.
        Dim bCreazioneVista As Boolean = True
        ' strPathTemp and dsencoScriptFramework are filled lazily by the first procedure that
        ' needs creating and then reused, so every later procedure reads framework scripts from
        ' the same folder and list.
        Dim strPathTemp As String = ""
        Dim dsencoScriptFramework As dsElencoScript = Nothing
        Dim objAcdaAggDatabase As New AcdaAggDatabase

        ' SortedList.Values yields the programs in key order 1, 2, 3, so each procedure's
        ' databases are created only after those of the procedures before it.
        For Each objProgram In sortProgram.Values

            Dim arrInfoScript As New List(Of InfoExecuteScript)
            Dim strNameDb As String = ""
            ' strNameDb is only the probe for the procedure's main database: when it exists, the
            ' procedure is skipped entirely, even if other databases listed in its XML are
            ' missing.
            Select Case objProgram.Key
                Case Serv_Utility.ProcedureNET.IdAnagrafica
                    strNameDb = "ITANAGRATAB"
                Case Serv_Utility.ProcedureNET.IdBancaDati
                    strNameDb = "ITBD2004TAB"
                Case Serv_Utility.ProcedureNET.IdImmobili
                    strNameDb = "ITIMMOBILITAB"
            End Select

            If bCreazioneVista = True Then
                Try
                    objAcdaAggDatabase.CreaVistaElencoDB()
                    bCreazioneVista = False
                Catch ex As Exception
                    objResult.Esito = False
                    objResult.LogEsito.Add("*** Creazione VISTA ELENCO DATABASE ***")
                    objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                    Exit For
                End Try
            End If

            If AcdaDataBase.ExistDataBase(strNameDb) = False Then

                ' Both paths drop the _Assembly segment and append the configured script or XML
                ' subpath; for example, drive "D:" and path "\P\_Assembly" give "D:\P\" followed
                ' by PathScript.
                Dim strPath As String = Me._CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, True) + _objDbConfig.PathScript
                Dim strPathXmlScript As String = Me._CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, True) + _objDbConfig.PathXmlDb

                Dim dsencoScript As New dsElencoScript
                ' The per-procedure XML is named after the program key and supplies the
                ' procedure's databases (S550) and its creation scripts (S551).
                dsencoScript.ReadXml(strPathXmlScript + objProgram.Key + ".xml")

                If dsencoScriptFramework Is Nothing Then
                    Dim strPathXml As String = ""

                    Dim strTypeProcessor As String = ""
                    strTypeProcessor = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
                    Dim strW6432 As String = ""
                    ' L’unico modo per vedere se un processo è 64 bit è controllare la presenza della variabile di ambiente PROCESSOR_ARCHITEW6432= "x86”
                    strW6432 = System.Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432")

                    ' A 32-bit process on 32-bit Windows sees PROCESSOR_ARCHITECTURE as x86 and no
                    ' PROCESSOR_ARCHITEW6432; every other combination, including a 32-bit process
                    ' on 64-bit Windows, takes the folder from the CommonProgramFiles(x86)
                    ' variable.
                    If (strTypeProcessor = "x86") AndAlso (String.IsNullOrEmpty(strW6432)) Then
                        ' Non è un 64 bit
                        strPathTemp = System.String.Format("{0}\Evol-Std\Framework\", System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles))
                    Else
                        ' Se è un 64bit dvo comportarmi diversamente per un fatto solo di doppia chiave
                        strPathTemp = System.String.Format("{0}\Evol-Std\Framework\", System.Environment.GetEnvironmentVariable("CommonProgramFiles(x86)"))
                    End If

                    strPathXml = String.Format("{0}{1}", strPathTemp, _objDbConfig.PathXmlDb)
                    strPathTemp = String.Format("{0}{1}", strPathTemp, _objDbConfig.PathScript)

                    ' Only the script folder's existence is checked; when it is missing, both the
                    ' XML path and the script path switch together to fixed folders on drive C.
                    If System.IO.Directory.Exists(strPathTemp) = False Then
                        strPathXml = "C:\EVOL-STD\Framework\Database\Script\"
                        strPathTemp = "C:\EVOL-STD\Framework\Database\Script\SEP_SQL\"
                    End If

                    dsencoScriptFramework = New dsElencoScript
                    dsencoScriptFramework.ReadXml(System.String.Format("{0}Framework.xml", strPathXml))
                End If

                ' Creo i database della procedura
                Dim objS550Row As dsElencoScript.S550ElencoDatabaseRow = Nothing
                ' Every database listed for the procedure is created before any script is queued
                ' or run; names are upper-cased as in the drop paths, and S550_SetAutoClose is
                ' passed through per database.
                For Each objS550Row In dsencoScript.S550ElencoDatabase
                    AcdaDataBase.CreateDataBase(objS550Row.PK_NomeDb.ToUpper, objS550Row.S550_SetAutoClose)
                Next

                ' Carico gli script del Framework per i database della procedura
                Dim objS551Row As dsElencoScript.S551ElencoScriptRow = Nothing
                ' Each framework script row is paired with the matching databases of this
                ' procedure, so the same framework file can be queued several times, once per
                ' database.
                For Each objS551Row In dsencoScriptFramework.S551ElencoScript
                    Dim objS550RowChild() As dsElencoScript.S550ElencoDatabaseRow = Nothing
                    ' A framework row aimed at ALL applies to every database of the procedure; any
                    ' other value goes through LIKE '%name', a suffix match, so a row for TAB
                    ' would match ITANAGRATAB.
                    If objS551Row.PK_NomeDb = "ALL" Then
                        ' Carico tutti i record della tabella dsEncoScript.S550
                        objS550RowChild = dsencoScript.S550ElencoDatabase.Select
                    Else
                        objS550RowChild = dsencoScript.S550ElencoDatabase.Select(String.Format("{0} LIKE '%{1}' ", dsencoScript.S550ElencoDatabase.PK_NomeDbColumn.ColumnName, objS551Row.PK_NomeDb))
                    End If

                    For Each objS550Row In objS550RowChild
                        ' Each queued entry opens its own StreamReader on the script file with the
                        ' system default encoding; a missing file throws FileNotFoundException,
                        ' which this method does not catch, so it reaches the caller.
                        arrInfoScript.Add(New InfoExecuteScript(objS550Row.PK_NomeDb, New StreamReader(strPathTemp + objS551Row.S551_NomeScript, System.Text.Encoding.Default), objProgram.Key))
                    Next
                Next

                '
                ' STEP 1: Carico gli script standard della creazione del database
                '
                For Each objS551Row In dsencoScript.S551ElencoScript.Select("", dsencoScript.S551ElencoScript.PK_OrdAggiornamentoColumn.ColumnName)
                    ' The empty filter with PK_OrdAggiornamento as sort returns every script row
                    ' in that order, so a row with order 1 runs before one with order 2 whatever
                    ' their position in the XML; these are queued after the framework scripts.
                    arrInfoScript.Add(New InfoExecuteScript(objS551Row.PK_NomeDb, New StreamReader(strPath + objS551Row.S551_NomeScript, System.Text.Encoding.Default), objProgram.Key))
                Next

                '
                ' STEP 2: Inserimento della versione del database associato
                ' Per l'Anagrafica e tutte le altre PROCEDURE
                '
                Dim strFileConfig As String = ""
                Dim objXMLAppConfig As ItsXmlGestione
                ' The same Application.config of the procedure folder, with the assembly subfolder
                ' kept, is reloaded for each database row; its Logo attribute is turned by
                ' GetVersioneNet into the version recorded for each created database.
                For Each objS550Row In dsencoScript.S550ElencoDatabase

                    ' Il file di configurazione è unico per tutte le procedure gestite con bd da nomedb
                    strFileConfig = String.Format("{0}Application.config", _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath))
                    objXMLAppConfig = New ItsXmlGestione
                    objXMLAppConfig.CaricaFile(strFileConfig)

                    ' AGGIUNTO PER AUTOUPDATE
                    Dim strVersionNET As String = ""
                    strVersionNET = ProcedureNET.GetVersioneNet(objXMLAppConfig.LeggiValoreAttributo("Logo"))

                    ' CreateSqlCurrentVersion yields SQL text that records this version, and
                    ' _StringToStreamReader wraps it so it is queued like a script file for this
                    ' database, after all creation scripts.
                    arrInfoScript.Add(New InfoExecuteScript(objS550Row.PK_NomeDb, _StringToStreamReader(objAcdaAggDatabase.CreateSqlCurrentVersion(False, objProgram.Key, New Versione(strVersionNET), "ITAL")), objProgram.Key))
                Next

                ' Esegue gli script sql
                Try
                    ' All queued scripts of this procedure run in one ExecuteScript call, in queue
                    ' order: framework scripts, procedure scripts, then version inserts.
                    objComandi.ExecuteScript(arrInfoScript, True)
                Catch ex As Exception
                    ' On failure only the databases of this procedure, just created above, are
                    ' dropped; those of the other procedures stay, and the loop stops here.
                    objResult.Esito = False
                    objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                    ' concludo eliminando i database appena creati
                    For Each objS550Row In dsencoScript.S550ElencoDatabase
                        Try
                            ' Each drop has its own Try, so one failing drop still lets the
                            ' remaining databases be dropped; drop errors are only appended to the
                            ' log.
                            AcdaDataBase.DropDataBase(objS550Row.PK_NomeDb.ToUpper)
                        Catch exDrop As Exception
                            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(exDrop).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                        End Try
                    Next
                    Exit For
                End Try

            End If

        Next

        Return objResult
    End Function

    ''' <summary>
    ''' Drops every existing database listed in the XML of each found procedure. Unlike creation
    ''' there is no fixed order, and a failure on one database is logged while the loops go on, so
    ''' Esito False can come back after part of the databases were dropped.
    ''' </summary>
    Public Function CancellaDatabase() As RisultatoOperazione
        Dim objResult As New RisultatoOperazione()
        objResult.Esito = True

        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdBancaDati)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdImmobili)

        Dim astrPrograms As List(Of Program) = Nothing
        astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If (objResult.Esito = False) Then
            Return objResult
        End If

        ' Verifico che le procedure essenziali siano installate e recup il path della procedura
        arrKeyProcedure.Remove(Serv_Utility.ProcedureNET.IdImmobili)
        ' As in creation, the immobili key is looked up but not required, so its databases are
        ' dropped only when that procedure is installed.
        If _IsProgramInstalled(objResult, arrKeyProcedure, astrPrograms) = False Then
            Return objResult
        End If

        ' Cancello tutti i database presenti nell'XML
        Dim objProgram As Program = Nothing
        For Each objProgram In astrPrograms
            Dim strPath As String = Me._CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, True) + _objDbConfig.PathXmlDb

            Dim dsencoScript As New dsElencoScript
            dsencoScript.ReadXml(strPath + objProgram.Key + ".xml")

            Dim objS550Row As dsElencoScript.S550ElencoDatabaseRow = Nothing
            ' Existence is checked before each drop, so databases already absent cause no error;
            ' names are upper-cased for both the check and the drop.
            For Each objS550Row In dsencoScript.S550ElencoDatabase
                Try
                    If AcdaDataBase.ExistDataBase(objS550Row.PK_NomeDb.ToUpper) = True Then
                        AcdaDataBase.DropDataBase(objS550Row.PK_NomeDb.ToUpper)
                    End If
                Catch ex As Exception
                    objResult.Esito = False
                    objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                End Try

            Next
        Next

        Return objResult
    End Function

    ''' <summary>
    ''' Brings each procedure's databases from their stored version up to the version declared by
    ''' the application, applying each pending update step in its own transaction and then stamping
    ''' the application version. strSiglaUtente is recorded with every version stamp and passed to
    ''' component upgrade methods. Procedures whose main database does not exist are skipped without
    ''' any log entry.
    ''' </summary>
    Public Function AggiornaDatabase(ByVal strSiglaUtente As String) As RisultatoOperazione
        Dim objResult As New RisultatoOperazione()
        objResult.Esito = True

        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdBancaDati)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdImmobili)

        Dim astrPrograms As List(Of Program) = Nothing
        astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If (objResult.Esito = False) Then
            Return objResult
        End If

        ' Verifico che le procedure essenziali siano installate e recup il path della procedura
        arrKeyProcedure.Remove(Serv_Utility.ProcedureNET.IdImmobili)
        If _IsProgramInstalled(objResult, arrKeyProcedure, astrPrograms) = False Then
            Return objResult
        End If

        ' La procedura deve effettuare un ordinamento dei database prima di iniziare l'aggiornamento
        ' vado nell'ordine: ItAna - ItBd - ItImmo
        Dim sortProgram As New SortedList

        ' Same 1-2-3 ordering as in CreaDatabase, so anagrafica is upgraded before banca dati and
        ' immobili.
        Dim objProgram As Program = Nothing
        For Each objProgram In astrPrograms
            Select Case (objProgram.Key)
                Case Serv_Utility.ProcedureNET.IdAnagrafica
                    sortProgram.Add(1, objProgram)
                Case Serv_Utility.ProcedureNET.IdBancaDati
                    sortProgram.Add(2, objProgram)
                Case Serv_Utility.ProcedureNET.IdImmobili
                    sortProgram.Add(3, objProgram)
            End Select
        Next

        Dim objComandi As New ComandiDB()
        Dim objAcdaAggDatabase As New AcdaAggDatabase()

        Dim strDrive As String = ""

        ' Keeps the _Assembly subfolder and is the folder from which the component assemblies
        ' invoked during each step are loaded.
        Dim strDirProgram As String = ""

        For Each objProgram In sortProgram.Values

            ' Recupero le impostazioni per l'aggiornamento
            If objProgram.Key = Serv_Utility.ProcedureNET.IdItalMenu Then
                strDrive = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)

            Else
                Dim strNameDb As String = ""
                Select Case objProgram.Key
                    Case Serv_Utility.ProcedureNET.IdAnagrafica
                        strNameDb = "ITANAGRATAB"
                    Case Serv_Utility.ProcedureNET.IdBancaDati
                        strNameDb = "ITBD2004TAB"
                    Case Serv_Utility.ProcedureNET.IdImmobili
                        strNameDb = "ITIMMOBILITAB"
                End Select

                ' A missing main database means the procedure was never created, so it is skipped
                ' rather than reported.
                If AcdaDataBase.ExistDataBase(strNameDb) = False Then
                    Continue For
                End If

                ' Mi trovo l'archivio dell'assembly e il file di configurazione
                strDirProgram = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
                Dim strAppConfig As String = String.Format("{0}Application.config", strDirProgram)
                Dim objXMLAppConfig As New ItsXmlGestione
                objXMLAppConfig.CaricaFile(strAppConfig)

                ' Calcolo le versioni da portare a regime
                Dim strVersionApplicazione As String = ""
                strVersionApplicazione = ProcedureNET.GetVersioneNet(objXMLAppConfig.LeggiValoreAttributo("Logo"))

                Dim strVersioneDatabaseAttuale As String = ""
                ' Read once from the main database's Versioning table, for example "3.1.20"; it is
                ' not refreshed after each step, so every step is compared against this starting
                ' value.
                strVersioneDatabaseAttuale = _AggiornaDatabase_RetVersioneDatabase(strNameDb)

                '
                ' Verifico se la versione del Database è inferiore a quella dell'applicativo
                ' 1=   Aggiorno il databse se necessario
                ' 0=   Il databse è al pari della procedura
                ' -1   Il database è più aggiornato dell'applicativo
                Dim intConfronto As Integer = Serv_Utility.GestioneVersioni.CompareVersion(strVersioneDatabaseAttuale, strVersionApplicazione)

                ' Only a database older than the application is upgraded; equal or newer ones fall
                ' through with no change and no log entry.
                If intConfronto = 1 Then
                    Dim strPath As String = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, True) + _objDbConfig.PathScript
                    Dim strPathXmlScript As String = Me._CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, True) + _objDbConfig.PathXmlDb

                    Dim dsencoScript As New dsElencoScript
                    dsencoScript.ReadXml(strPathXmlScript + objProgram.Key + ".xml")

                    ' Adeguo la tabella Versioning e cancello gli eventuali database SYS non più utilizzati
                    Dim objS550Row As dsElencoScript.S550ElencoDatabaseRow = Nothing
                    ' Versioning adjustments and SYS drops run before any step and outside the
                    ' step transactions; an error here stops all remaining procedures with Esito
                    ' False.
                    Try
                        For Each objS550Row In dsencoScript.S550ElencoDatabase
                            ' Databases for which IsVersioningNumericKey returns True get the
                            ' procedure key through AdeguateTabVersioning before any step stamps a
                            ' version into them.
                            If objAcdaAggDatabase.IsVersioningNumericKey(objS550Row.PK_NomeDb) = True Then
                                ' Aggiungo la chiave che manca
                                objAcdaAggDatabase.AdeguateTabVersioning(objS550Row.PK_NomeDb, objProgram.Key)
                            End If

                            ' Se il database che sto controllando finisce con TAB allora verifico se il database SYS esiste
                            If objS550Row.PK_NomeDb.ToUpper.EndsWith("TAB") Then
                                Dim strDatabaseSys As String = ""
                                ' Replace swaps every TAB occurrence for SYS, so ITANAGRATAB maps
                                ' to ITANAGRASYS, and the SYS database is dropped only when it
                                ' exists.
                                strDatabaseSys = objS550Row.PK_NomeDb.ToUpper.Replace("TAB", "SYS")
                                If AcdaDataBase.ExistDataBase(strDatabaseSys) = True Then
                                    ' Procedo alla cancellazione del database SYS
                                    _AggiornaDatabase_DropDataBase(strDatabaseSys)
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        objResult.Esito = False
                        objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                        Exit For
                    End Try

                    Dim conn As IDbConnection = Nothing
                    Dim trans As IDbTransaction = Nothing

                    Dim objS554Row As dsElencoScript.S554VersioniApplicativoRow = Nothing

                    ' Steps are visited in PK_Ordine order, and a step is applied when
                    ' CompareVersion of the starting version against S554_Versione returns 1,
                    ' meaning by the convention noted above that the database started below that
                    ' step.
                    For Each objS554Row In dsencoScript.S554VersioniApplicativo.Select("", dsencoScript.S554VersioniApplicativo.PK_OrdineColumn.ColumnName)

                        If GestioneVersioni.CompareVersion(strVersioneDatabaseAttuale, objS554Row.S554_Versione) = 1 Then
                            ' Each applied step opens its own master connection, with 120 as the
                            ' timeout argument, and a ReadUncommitted transaction shared by the
                            ' scripts, the component methods and the version stamp, so all three
                            ' commit or roll back together.
                            conn = objComandi.OpenConnection(Impostazioni.NameDBMaster, 120)
                            trans = conn.BeginTransaction(IsolationLevel.ReadUncommitted)

                            Dim arrInfoScript As New List(Of InfoExecuteScript)

                            Try
                                Dim dsencoScriptVersione As New dsElencoScript
                                ' The step's own XML sits in the procedure XML folder and is named
                                ' from the key and the step version, for example version 3.2.0
                                ' gives a name ending in "_3.2.0.xml"; it lists the step's scripts
                                ' and components.
                                dsencoScriptVersione.ReadXml(String.Format("{0}\{1}_{2}.xml", strPathXmlScript, objProgram.Key, objS554Row.S554_Versione))

                                '
                                ' STEP 2: Carico gli script del DB di AGGIORNAMENTO se è successiva alla versione corrente
                                For Each objS551Row As dsElencoScript.S551ElencoScriptRow In dsencoScriptVersione.S551ElencoScript.Select("", dsencoScriptVersione.S551ElencoScript.PK_OrdAggiornamentoColumn.ColumnName)
                                    ' Update scripts are read from the step's S554_CartellaUpdate
                                    ' subfolder under the script path and queued in
                                    ' PK_OrdAggiornamento order.
                                    arrInfoScript.Add(New InfoExecuteScript(objS551Row.PK_NomeDb, New StreamReader(String.Format("{0}{1}\{2}", strPath, objS554Row.S554_CartellaUpdate, objS551Row.S551_NomeScript), System.Text.Encoding.Default), objProgram.Key))
                                Next

                                ' Scripts run on the step's connection and transaction before any
                                ' component method, so the components work against the updated
                                ' schema inside the same uncommitted transaction.
                                objComandi.ExecuteScript(conn, trans, arrInfoScript)

                                Dim objS553ComponentiApplicativoRow As dsElencoScript.S553ComponentiApplicativoRow = Nothing
                                For Each objS553ComponentiApplicativoRow In dsencoScriptVersione.S553ComponentiApplicativo
                                    ' Aggiorno tutti gli assembly in modo controllato
                                    Dim objAppDomain As New GestioneAppDomain()
                                    ' Dim objArgs(4) gives five slots, indexes 0 to 4: user code,
                                    ' step version, connection, transaction and False; the open
                                    ' transaction is passed so the component's changes belong to
                                    ' this step.
                                    Dim objArgs(4) As Object
                                    objArgs(0) = strSiglaUtente
                                    objArgs(1) = objS554Row.S554_Versione
                                    objArgs(2) = conn
                                    objArgs(3) = trans
                                    objArgs(4) = False
                                    ' Components are invoked in the current AppDomain and loaded
                                    ' from strDirProgram, one call per S553 row with the assembly,
                                    ' class and method named by that row.
                                    objAppDomain.InvokeMethodIntoAppDomain(System.AppDomain.CurrentDomain, strDirProgram, objS553ComponentiApplicativoRow.S553_Componente, objS553ComponentiApplicativoRow.S553_Classe, objS553ComponentiApplicativoRow.S553_Metodo, objArgs)
                                Next

                                ' Va aggiornata la versione del database
                                For Each objS550Row In dsencoScript.S550ElencoDatabase
                                    ' Every database of the procedure is stamped with the step
                                    ' version inside the same transaction, so a committed step
                                    ' always leaves the stored version matching the scripts
                                    ' applied.
                                    objAcdaAggDatabase.SetCurrentVersion(conn, trans, objS550Row.PK_NomeDb, objProgram.Key, New Versione(objS554Row.S554_Versione), strSiglaUtente)
                                Next

                                ' Commit marks the step as done; the connection is closed here,
                                ' and the Finally only closes it again if it is still open before
                                ' disposing it.
                                trans.Commit()
                                conn.Close()
                            Catch ex As Exception
                                objResult.Esito = False
                                objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))

                                ' A failed step is rolled back and the method returns at once:
                                ' steps committed before it stay applied with their versions
                                ' stamped, and later procedures are not processed; the Finally
                                ' still closes and disposes the connection as the Return
                                ' completes.
                                trans.Rollback()
                                trans.Dispose()
                                trans = Nothing
                                Return objResult
                            Finally
                                If conn.State <> ConnectionState.Closed Then
                                    conn.Close()
                                End If
                                conn.Dispose()
                                conn = Nothing
                            End Try

                        End If
                    Next

                    ' Ora visto che il database è senza errori aggiorno la versione del database con quella dell'applicativo
                    Try
                        ' After the steps the stored version is set to the application version
                        ' itself, which covers versions with no update step; for example, database
                        ' 3.1.0 with steps 3.1.5 and 3.2.0 and application 3.2.1 ends at 3.2.1.
                        conn = objComandi.OpenConnection(Impostazioni.NameDBMaster, 120)
                        trans = conn.BeginTransaction(IsolationLevel.ReadUncommitted)

                        For Each objS550Row In dsencoScript.S550ElencoDatabase
                            objAcdaAggDatabase.SetCurrentVersion(conn, trans, objS550Row.PK_NomeDb, objProgram.Key, New Versione(strVersionApplicazione), strSiglaUtente)
                        Next

                        trans.Commit()
                        conn.Close()
                    Catch ex As Exception
                        objResult.Esito = False
                        objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))

                        ' trans is Nothing, or the committed one of the last step, when the
                        ' connection did not open; its Connection is Nothing once committed.
                        If trans IsNot Nothing AndAlso trans.Connection IsNot Nothing Then
                            trans.Rollback()
                        End If
                        If trans IsNot Nothing Then
                            trans.Dispose()
                        End If
                        trans = Nothing
                        Exit For
                    Finally
                        ' conn is Nothing when OpenConnection threw, hence the check before
                        ' closing and disposing.
                        If conn IsNot Nothing Then
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            conn.Dispose()
                        End If
                        conn = Nothing
                    End Try

                End If

            End If
        Next

        Return objResult
    End Function

    ''' <summary>
    ''' Reads the first Versioning row of the named database and formats it as major.minor.revision,
    ''' for example 3, 1 and 20 give "3.1.20". When the query fails it retries with SYS replaced by
    ''' TAB in the name, and when both fail it rethrows the first exception; an empty Versioning
    ''' table makes Rows(0) throw.
    ''' </summary>
    Private Function _AggiornaDatabase_RetVersioneDatabase(ByVal strNomeDatabaseSys As String) As String
        Dim objComandi As New ComandiDB
        Dim objRow As DataRow = Nothing

        Dim objDataSetBase As DataSetBase = Nothing
        Try
            objDataSetBase = objComandi.EseguiAggregazione(strNomeDatabaseSys, "SELECT * FROM Versioning")
        Catch ex1 As Exception
            ' Forse è un database Tab ... si fa un tentativo usando il nome del Tab al posto di quello SYS
            Try
                Dim strNomeDatabase As String = strNomeDatabaseSys.ToUpper.Replace("SYS", "TAB")
                objDataSetBase = objComandi.EseguiAggregazione(strNomeDatabase, "SELECT * FROM Versioning")
            Catch ex2 As Exception
                Throw ex1
            End Try
        End Try

        objRow = objDataSetBase.Tables(0).Rows(0)
        Return String.Format("{0}.{1}.{2}", GestioneDataTable.ReadColumn(objRow, "Vers_Major").ToString, GestioneDataTable.ReadColumn(objRow, "Vers_Minor").ToString, GestioneDataTable.ReadColumn(objRow, "Vers_Revision").ToString)
    End Function

    ''' <summary>
    ''' Drops a database in two statements: switching it to SINGLE_USER WITH ROLLBACK IMMEDIATE
    ''' rolls back and disconnects other sessions that would otherwise block DROP DATABASE, and USE
    ''' master ahead of each statement keeps the session out of the database being dropped.
    ''' </summary>
    Private Sub _AggiornaDatabase_DropDataBase(ByVal strNomeDb As String)
        Dim objComandi As New ComandiDB()
        Dim strSql As String = ""

        strSql = String.Format("USE {0} ALTER DATABASE [{1}] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE ", Serv_Utility.Impostazioni.NameDBMaster, strNomeDb)
        objComandi.EseguiCommandOnMaster(strNomeDb, strSql)

        strSql = String.Format("USE {0} DROP DATABASE [{1}] ", Serv_Utility.Impostazioni.NameDBMaster, strNomeDb)
        objComandi.EseguiCommandOnMaster(strNomeDb, strSql)

        ' Libero la cache per provvedere ad una INSERT successiva eventuale
        objComandi.EseguiCommandOnMaster(Serv_Utility.Impostazioni.NameDBMaster, "DBCC FREEPROCCACHE")
    End Sub

    ''' <summary>
    ''' Imports subjects from strPathFile through the anagrafica procedure's ElabStart method, run
    ''' in an AppDomain set up from that procedure's folder and Application.config. objTipoCodAna
    ''' travels as its integer in text form, for example CodicePresenteInTracciato as "2". The
    ''' returned Hashtable holds one inner Hashtable per subject, copied field by field into
    ''' DatiSoggetto.
    ''' </summary>
    Public Function ImportAnagrafica(ByVal strSiglaUtente As String, _
                                     ByVal strPathFile As String, _
                                     ByVal objTipoCodAna As TipoCodAna) As RisultatoOperazioneImportAna
        Dim objResult As New RisultatoOperazioneImportAna()

        '
        ' STEP 1: Controllo PRE-IMPORT
        '
        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureVB6.IdOmnibus)

        Dim arrPrograms As List(Of Program) = Nothing
        arrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If objResult.Esito = False Then
            Return objResult
        End If
        ' Only anagrafica is required; the other key is looked up, but its absence is handled by
        ' the folder fallbacks below.
        If _IsProgramInstalled(objResult, Serv_Utility.ProcedureNET.IdAnagrafica, arrPrograms) = False Then
            Return objResult
        End If

        Dim strDriveAnagrafica As String = ""
        Dim strDriveOmnibus As String = ""
        Dim objProgram As Program = Nothing
        For Each objProgram In arrPrograms
            If objProgram.Key = Serv_Utility.ProcedureNET.IdAnagrafica Then
                strDriveAnagrafica = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
            End If

            If objProgram.Key = Serv_Utility.ProcedureVB6.IdOmnibus Then
                strDriveOmnibus = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
            End If
        Next
        ' With no registered program for the second key, the layout folder is guessed: first a
        ' fixed folder under the root of the anagrafica drive, taken as its first two characters
        ' such as "D:", then, if that is missing, "D:\P\_Assembly\" minus "\_Assembly", giving
        ' "D:\P\" plus a fixed folder name.
        If String.IsNullOrEmpty(strDriveOmnibus) Then
            'XP
            strDriveOmnibus = strDriveAnagrafica.Substring(0, 2) & "\EVOL-STD\OMNIBUS"

            'WINDOWS 7
            If System.IO.Directory.Exists(strDriveOmnibus) = False Then
                strDriveOmnibus = String.Format("{0}_Tracciati Omnibus", strDriveAnagrafica.Replace("\_Assembly", ""))
            End If
        End If

        Dim hashArgs1 As Hashtable = Nothing
        '
        ' STEP 2: REcupero dell'argomento X il metodo di import dell'anagrafica
        '
        hashArgs1 = New Hashtable()
        hashArgs1.Add("PathFile", strPathFile)                              ' Percorso del file da importare contenente le ditte
        hashArgs1.Add("PathTracciati", strDriveOmnibus)                     ' Path della sottocartella dei tracciati
        hashArgs1.Add("Sigla", strSiglaUtente)
        hashArgs1.Add("TIPO_COD_ANA", Convert.ToInt32(objTipoCodAna).ToString)      ' Codice da usare per importare (al posto di quello dell'omnibus)
        hashArgs1.Add("TrasSoggAttCess", "0")
        hashArgs1.Add("Import", "Import")
        hashArgs1.Add("AggAnaOmn", False)                                   ' Valore di default per non andare a rimodificare la A007
        hashArgs1.Add("GO", True)
        hashArgs1.Add("SD", True)

        '
        ' STEP 3: Preparo gli argomenti del metodo di import dell'anagrafica
        '
        Dim arArgs(2) As Object
        ' ElabStart receives three arguments in this order: an empty DataSetBase, an empty string
        ' and the argument Hashtable.
        arArgs(0) = New DataSetBase()
        arArgs(1) = ""
        arArgs(2) = hashArgs1

        Try
            objResult.Esito = True

            Dim startDomain As AppDomain
            ' The AppDomain is built for the anagrafica key from the procedure folder and its
            ' Application.config path; InvokeMethodIntoAppDomain then loads the fixed import
            ' assembly from the same folder and calls ElabStart by name.
            startDomain = (New GestioneAppDomain).Add(Serv_Utility.ProcedureNET.IdAnagrafica, strDriveAnagrafica, Nothing, strDriveAnagrafica & System.IO.Path.DirectorySeparatorChar & "Application.config", "", Serv_Utility.ProcedureNET.NomeApplicativo(Serv_Utility.ProcedureNET.IdAnagrafica, ""))

            Dim hashResult1 As Hashtable = Nothing
            hashResult1 = (New GestioneAppDomain).InvokeMethodIntoAppDomain(startDomain, strDriveAnagrafica, "Its.Anagrafica.Base.Doap_ImportDati.dll", "Its.Anagrafica.Base.Doap_ImportDati.DoapImportDati", "ElabStart", arArgs)

            ' The no-data case is recognised only when OMN-ANA is the only key and its Errore text
            ' matches exactly; in any other case every entry, OMN-ANA included, is read as a
            ' subject row below.
            If hashResult1.Count = 1 AndAlso hashResult1.ContainsKey("OMN-ANA") = True Then
                Dim hashErrOmnibus As Hashtable = Nothing
                hashErrOmnibus = hashResult1.Item("OMN-ANA")
                If hashErrOmnibus.ContainsKey("Errore") = True AndAlso Convert.ToString(hashErrOmnibus("Errore")) = "Dati da importare non presenti" Then
                    ' Esco senza proseguire, attenzione serve gestione frontend in seguito
                    objResult.Esito = False
                    objResult.LogEsito.Add(Convert.ToString(hashErrOmnibus("Errore")))
                    Return objResult
                End If
            End If

            ' Istanza del risultato dell'importazione dei Soggetti
            objResult.DatiSoggetto = New List(Of DatiSoggetto)
            ' Recupero il risultato dell'importazione dell'anagrafica
            Dim objDatiSoggetto As DatiSoggetto = Nothing
            Dim hashRowImportInfo As Hashtable = Nothing

            ' Rows come out in Hashtable order, not file order; each Value must be a Hashtable,
            ' and a missing key reads as Nothing, which Convert turns into 0, False or an empty
            ' string.
            Dim enumerator As IDictionaryEnumerator = hashResult1.GetEnumerator
            While enumerator.MoveNext
                hashRowImportInfo = enumerator.Value
                objDatiSoggetto = New DatiSoggetto
                objDatiSoggetto.PK_NumIdAna = Convert.ToInt32(hashRowImportInfo.Item("PK_NumIdAna"))
                objDatiSoggetto.CodiceAna = Convert.ToString(hashRowImportInfo.Item("CodiceAna"))
                objDatiSoggetto.CodiceFiscale = Convert.ToString(hashRowImportInfo.Item("CodiceFiscale"))
                objDatiSoggetto.RagSoc = Convert.ToString(hashRowImportInfo.Item("RagSoc"))
                objDatiSoggetto.SubIns = Convert.ToString(hashRowImportInfo.Item("SubIns"))
                objDatiSoggetto.Tipo = Convert.ToInt32(hashRowImportInfo.Item("Tipo"))
                objDatiSoggetto.Qua_Ana = Convert.ToBoolean(hashRowImportInfo.Item("Qua_Ana"))
                objDatiSoggetto.Qua_AttPrev = Convert.ToBoolean(hashRowImportInfo.Item("Qua_AttPrev"))
                objDatiSoggetto.Qua_DatiGen = Convert.ToBoolean(hashRowImportInfo.Item("Qua_DatiGen"))
                objDatiSoggetto.Qua_DatSoc = Convert.ToBoolean(hashRowImportInfo.Item("Qua_DatSoc"))
                objDatiSoggetto.Qua_Part = Convert.ToBoolean(hashRowImportInfo.Item("Qua_Part"))
                objDatiSoggetto.Qua_SedeP = Convert.ToBoolean(hashRowImportInfo.Item("Qua_SedeP"))
                objDatiSoggetto.Qua_Soci = Convert.ToBoolean(hashRowImportInfo.Item("Qua_Soci"))
                objDatiSoggetto.Errore = Convert.ToString(hashRowImportInfo.Item("Errore"))
                objResult.DatiSoggetto.Add(objDatiSoggetto)
            End While

        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
        End Try

        Return objResult

    End Function

    ''' <summary>
    ''' Imports immobili data from the files chosen by the user through the immobili procedure's
    ''' ImportDatiDaSpoolICI, run in its own AppDomain. bolEseguiBonifica travels as SDAssocia and
    ''' colElencoSoggetti as SDSoggetti, Nothing when omitted. The returned Hashtable points to an
    ''' XML error file that _ImportImmobili_RisultatoImport turns into either per-file errors or
    ''' per-immobile outcomes.
    ''' </summary>
    Public Function ImportImmobili(ByVal strSiglaUtente As String, _
                                   ByVal bolEseguiBonifica As Boolean, _
                                   ByVal objFileImport As FileImportImmobili, _
                                   Optional ByVal colElencoSoggetti As List(Of String) = Nothing) As RisultatoOperazioneImportImm
        ' Istanzio il Risultato da tornare
        ' contiene anche i controlli di importabiltà
        Dim objResult As New RisultatoOperazioneImportImm()

        ' STEP 1: Controlli PRE-IMPORT
        '
        ' Verifico che le procedure siano installate e ne recupero il path
        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdImmobili)

        Dim arrPrograms As List(Of Program) = Nothing
        arrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If objResult.Esito = False Then
            Return objResult
        End If

        ' Both anagrafica and immobili are required here, unlike the database methods, where
        ' immobili is optional.
        If _IsProgramInstalled(objResult, arrKeyProcedure, arrPrograms) = False Then
            Return objResult
        End If

        Dim strDriveAnagrafica As String = ""
        Dim strDriveImmobili As String = ""

        Dim objProgram As Program = Nothing
        For Each objProgram In arrPrograms
            If objProgram.Key = Serv_Utility.ProcedureNET.IdAnagrafica Then
                strDriveAnagrafica = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
            End If

            If objProgram.Key = Serv_Utility.ProcedureNET.IdImmobili Then
                strDriveImmobili = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
            End If
        Next

        ' Creo l'hash degli argomenti, ovvero dei files scelti dall'utente
        Dim hashArgsFiles As New Hashtable()
        ' Only files that have a name are passed, so the import sees only the keys of the supplied
        ' files; for example, selecting only FileNameFab and FileNameTer yields just FileFab and
        ' FileTer.
        If objFileImport.FileNameFab IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNameFab.FileName) = False Then
            hashArgsFiles.Add("FileFab", objFileImport.FileNameFab.FileName)
        End If
        If objFileImport.FileNamePosFab IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNamePosFab.FileName) = False Then
            hashArgsFiles.Add("FilePFab", objFileImport.FileNamePosFab.FileName)
        End If
        If objFileImport.FileNamePosFab730 IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNamePosFab730.FileName) = False Then
            hashArgsFiles.Add("FilePFabUnico", objFileImport.FileNamePosFab730.FileName)
        End If
        If objFileImport.FileNameDetFab IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNameDetFab.FileName) = False Then
            hashArgsFiles.Add("FileDFab", objFileImport.FileNameDetFab.FileName)
        End If
        If objFileImport.FileNameTer IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNameTer.FileName) = False Then
            hashArgsFiles.Add("FileTer", objFileImport.FileNameTer.FileName)
        End If
        If objFileImport.FileNamePosTer IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNamePosTer.FileName) = False Then
            hashArgsFiles.Add("FilePTer", objFileImport.FileNamePosTer.FileName)
        End If
        If objFileImport.FileNamePosTer730 IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNamePosTer730.FileName) = False Then
            hashArgsFiles.Add("FilePTerUnico", objFileImport.FileNamePosTer730.FileName)
        End If
        If objFileImport.FileNameDetTer IsNot Nothing AndAlso String.IsNullOrEmpty(objFileImport.FileNameDetTer.FileName) = False Then
            hashArgsFiles.Add("FileDTer", objFileImport.FileNameDetTer.FileName)
        End If

        ' Creo l'hash degli Argomenti per l'import
        Dim hashArgsSD As New Hashtable
        hashArgsSD.Add("SDImport", True)
        hashArgsSD.Add("SDAssocia", bolEseguiBonifica)
        hashArgsSD.Add("SDSoggetti", colElencoSoggetti)

        ' Arguments go in the order user code, anagrafica folder, file table, options table.
        Dim arArgsImm(3) As Object
        arArgsImm(0) = strSiglaUtente
        arArgsImm(1) = strDriveAnagrafica
        arArgsImm(2) = hashArgsFiles
        arArgsImm(3) = hashArgsSD

        Try
            objResult.Esito = True

            Dim startDomain As AppDomain
            startDomain = (New GestioneAppDomain).Add(Serv_Utility.ProcedureNET.IdImmobili, strDriveImmobili, Nothing, strDriveImmobili & System.IO.Path.DirectorySeparatorChar & "Application.config", "", Serv_Utility.ProcedureNET.NomeApplicativo(Serv_Utility.ProcedureNET.IdImmobili, ""))

            Dim hashResult1 As Hashtable = Nothing
            hashResult1 = (New GestioneAppDomain).InvokeMethodIntoAppDomain(startDomain, strDriveImmobili, "Its.Immobili.Base.Pres_Import.dll", "Its.Immobili.Base.Pres_Import.GestImportSpool", "ImportDatiDaSpoolICI", arArgsImm)
            ' The helper takes objResult and returns it, so the Esito True set above survives
            ' unless the file check reports errors.
            objResult = _ImportImmobili_RisultatoImport(hashResult1, objFileImport, objResult)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
        End Try

        Return objResult
    End Function

    ''' <summary>
    ''' Reads the error dataset from the path returned under SDFileXml and stores the caller's file
    ''' descriptors on the result. When SDControlloFiles is True the files failed validation, so
    ''' Esito becomes False and errors are attached to each file; otherwise, including when that key
    ''' is absent and converts to False, the rows describe the outcome per immobile and subject.
    ''' </summary>
    Private Function _ImportImmobili_RisultatoImport(ByVal aobjResult As Hashtable, ByVal objFileImport As FileImportImmobili, ByVal objResult As RisultatoOperazioneImportImm) As RisultatoOperazioneImportImm
        ' Struttura dei dati import
        ' contiene dati importabiltà
        Dim objdsImportErr As New dsX025ImportError()
        objdsImportErr.ReadXml(Convert.ToString(aobjResult("SDFileXml")))

        ' Salvataggio dei files
        objResult.FileImport = objFileImport

        If Convert.ToBoolean(aobjResult("SDControlloFiles")) = True Then
            ' Il controllo dei files ha rilevato degli errori
            objResult.Esito = False

            ' Loggo il risultato lasciando solo gli errori che riguardano
            ' il controllo delle informazioni dei files dell'utente
            objResult = _ImportImmobili_LogFileErrati(objdsImportErr, objResult)
        Else
            ' Loggo il risultato dell'importazione per ogni immobile e soggetto
            objResult = _ImportImmobili_LogImport(objdsImportErr, objResult)
        End If

        Return objResult
    End Function

    Private Function _ImportImmobili_LogFileErrati(ByVal objdsImportErr As dsX025ImportError, ByVal objResult As RisultatoOperazioneImportImm) As RisultatoOperazioneImportImm
        ' sorto Array
        Dim strSort As String = ""
        strSort = String.Format("{0},{1},{2}", objdsImportErr.X025ImportError.X025_NumIdImmColumn.ColumnName, objdsImportErr.X025ImportError.X025_TipoErrColumn.ColumnName, objdsImportErr.X025ImportError.PK_NumErrColumn.ColumnName)
        Dim arrRows() As dsX025ImportError.X025ImportErrorRow = Nothing
        arrRows = objdsImportErr.X025ImportError.Select("", strSort)

        Dim strErrore As String = ""
        Dim objRow As dsX025ImportError.X025ImportErrorRow = Nothing
        For Each objRow In arrRows
            ' Compongo una stringa secondo i dettami del passato
            strErrore = String.Format("{0} {1}", objRow.X025_NumRigoFile.ToString.PadLeft(8, " "c), objRow.X025_Errore)

            ' Loggo l'errore sul file di riferimento
            Select Case objRow.X025_TipoErr

                Case _strKeyErr_Fab
                    objResult.FileImport.FileNameFab.IsOk = False
                    If objResult.FileImport.FileNameFab.Errors Is Nothing Then
                        objResult.FileImport.FileNameFab.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNameFab.Errors.Add(strErrore)
                    'PAG FAB

                Case _strKeyErr_PFab
                    objResult.FileImport.FileNamePosFab.IsOk = False
                    If objResult.FileImport.FileNamePosFab.Errors Is Nothing Then
                        objResult.FileImport.FileNamePosFab.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNamePosFab.Errors.Add(strErrore)
                    'PAG FAB

                Case _strKeyErr_PFabUnico
                    objResult.FileImport.FileNamePosFab730.IsOk = False
                    If objResult.FileImport.FileNamePosFab730.Errors Is Nothing Then
                        objResult.FileImport.FileNamePosFab730.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNamePosFab730.Errors.Add(strErrore)
                    'PAG FAB

                Case _strKeyErr_DFab
                    objResult.FileImport.FileNameDetFab.IsOk = False
                    If objResult.FileImport.FileNameDetFab.Errors Is Nothing Then
                        objResult.FileImport.FileNameDetFab.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNameDetFab.Errors.Add(strErrore)
                    'PAG FAB

                Case _strKeyErr_Ter
                    objResult.FileImport.FileNameTer.IsOk = False
                    If objResult.FileImport.FileNameTer.Errors Is Nothing Then
                        objResult.FileImport.FileNameTer.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNameTer.Errors.Add(strErrore)
                    'PAG TER

                Case _strKeyErr_PTer
                    objResult.FileImport.FileNamePosTer.IsOk = False
                    If objResult.FileImport.FileNamePosTer.Errors Is Nothing Then
                        objResult.FileImport.FileNamePosTer.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNamePosTer.Errors.Add(strErrore)
                    'PAG TER

                Case _strKeyErr_PTerUnico
                    objResult.FileImport.FileNamePosTer730.IsOk = False
                    If objResult.FileImport.FileNamePosTer730.Errors Is Nothing Then
                        objResult.FileImport.FileNamePosTer730.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNamePosTer730.Errors.Add(strErrore)
                    'PAG TER

                Case _strKeyErr_DTer
                    objResult.FileImport.FileNameDetTer.IsOk = False
                    If objResult.FileImport.FileNameDetTer.Errors Is Nothing Then
                        objResult.FileImport.FileNameDetTer.Errors = New Specialized.StringCollection
                    End If
                    objResult.FileImport.FileNameDetTer.Errors.Add(strErrore)
                    'PAG TER

            End Select
        Next

        Return objResult
    End Function

    ''' <summary>
    ''' Log delle operazioni di import
    ''' </summary>
    ''' <param name="objdsImportErr">Oggetto PRE-Import degli errori</param>
    ''' <param name="objResult">Risult da tornare</param>
    ''' <returns>Risultato operazioni log</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function _ImportImmobili_LogImport(ByVal objdsImportErr As dsX025ImportError, ByVal objResult As RisultatoOperazioneImportImm) As RisultatoOperazioneImportImm
        ' sorto Array
        Dim strSort As String = ""
        ' Sorting by immobile id and then type puts, for each immobile, its immobile-level row (A
        ' or D) before its owner and holder rows (B, C, G or E, F, H), so the DatiImm entry exists
        ' when those rows look it up with Item; an immobile that has only owner or holder rows
        ' makes that lookup throw.
        strSort = String.Format("{0},{1},{2}", objdsImportErr.X025ImportError.X025_NumIdImmColumn.ColumnName, objdsImportErr.X025ImportError.X025_TipoErrColumn.ColumnName, objdsImportErr.X025ImportError.PK_NumErrColumn.ColumnName)
        Dim arrRows() As dsX025ImportError.X025ImportErrorRow = Nothing
        arrRows = objdsImportErr.X025ImportError.Select("", strSort)

        'D = Fab
        'A = ter
        Dim ObjRigaImmFab As DatiImm = Nothing
        Dim objRigaPosFab As DatiPos = Nothing
        Dim objRigaDetFab As DatiDet = Nothing

        Dim objRigaPosTer As DatiPos = Nothing
        Dim objRigaDetTer As DatiDet = Nothing

        Dim objRigaDatiVar As DatiVarImm = Nothing

        Dim objRow As dsX025ImportError.X025ImportErrorRow = Nothing
        For Each objRow In arrRows

            ' Every row becomes one DatiVarImm with the file line as id and the message after its
            ' last hyphen; IsBloccante is computed from the raw text, so a trimmed message
            ' starting with (*) is blocking even though the marker is cut from Messaggio.
            objRigaDatiVar = New DatiVarImm
            objRigaDatiVar.IdVariazione = objRow.X025_NumRigoFile
            objRigaDatiVar.Messaggio = _TrattaTestoErrore(objRow.X025_Errore)
            objRigaDatiVar.IsBloccante = objRow.X025_Errore.Trim.StartsWith("(*)")

            Select Case objRow.X025_TipoErr

                ' The first row of a building creates its DatiImm keyed by X025_NumIdImm, copying
                ' IdImmobile from X025_NumIdImmN only when that row reports an import; later rows
                ' for the same building only add their variation.
                Case _strKeyErr_Fab
                    ' Inserisco l'errore nell'Immobile
                    If objResult.Fabbricati.ContainsKey(objRow.X025_NumIdImm) = False Then
                        ObjRigaImmFab = New DatiImm
                        ObjRigaImmFab.Importato = objRow.X025_ImportImm
                        If ObjRigaImmFab.Importato = True Then
                            ObjRigaImmFab.IdImmobile = objRow.X025_NumIdImmN
                        End If
                        objResult.Fabbricati.Add(objRow.X025_NumIdImm, ObjRigaImmFab)
                    End If
                    objResult.Fabbricati.Item(objRow.X025_NumIdImm).DatiVar.Add(objRigaDatiVar)

                ' Ordinary and single-form owner rows share one DatiPos per fiscal code within the
                ' building; Importato is the row flag ANDed with the building's, so an owner of a
                ' building that was not imported is never marked imported.
                Case _strKeyErr_PFab, _strKeyErr_PFabUnico
                    If (objResult.Fabbricati(objRow.X025_NumIdImm).DatiPos.ContainsKey(objRow.X025_CodFis) = False) Then
                        objRigaPosFab = New DatiPos()
                        objRigaPosFab.CodFiscale = objRow.X025_CodFis
                        objRigaPosFab.DescrSoggetto = objRow.X025_DescrSoggetto
                        objRigaPosFab.IdProprietario = objRow.X025_NumIdSoggetto
                        objRigaPosFab.Importato = objRow.X025_ImportImm
                        objRigaPosFab.Importato = objRigaPosFab.Importato AndAlso objResult.Fabbricati(objRow.X025_NumIdImm).Importato
                        objResult.Fabbricati(objRow.X025_NumIdImm).DatiPos.Add(objRow.X025_CodFis, objRigaPosFab)
                    End If
                    objResult.Fabbricati(objRow.X025_NumIdImm).DatiPos.Item(objRow.X025_CodFis).DatiVar.Add(objRigaDatiVar)

                ' Holder rows follow the same rule, using DatiDet keyed by fiscal code, with
                ' IdDetentore taken from the subject id.
                Case _strKeyErr_DFab
                    If (objResult.Fabbricati.Item(objRow.X025_NumIdImm).DatiDet.ContainsKey(objRow.X025_CodFis) = False) Then
                        objRigaDetFab = New DatiDet()
                        objRigaDetFab.CodFiscale = objRow.X025_CodFis
                        objRigaDetFab.DescrSoggetto = objRow.X025_DescrSoggetto
                        objRigaDetFab.IdDetentore = objRow.X025_NumIdSoggetto
                        objRigaDetFab.Importato = objRow.X025_ImportImm
                        objRigaDetFab.Importato = objRigaDetFab.Importato AndAlso objResult.Fabbricati(objRow.X025_NumIdImm).Importato
                        objResult.Fabbricati(objRow.X025_NumIdImm).DatiDet.Add(objRow.X025_CodFis, objRigaDetFab)
                    End If
                    objResult.Fabbricati(objRow.X025_NumIdImm).DatiDet.Item(objRow.X025_CodFis).DatiVar.Add(objRigaDatiVar)

                ' Land rows mirror the building branches but fill the Terreni dictionary, with the
                ' same parent-first lookup and the same ANDed Importato flags.
                Case _strKeyErr_Ter
                    ' Inserisco l'errore nell'Immobile
                    If objResult.Terreni.ContainsKey(objRow.X025_NumIdImm) = False Then
                        ObjRigaImmFab = New DatiImm
                        ObjRigaImmFab.Importato = objRow.X025_ImportImm
                        If ObjRigaImmFab.Importato = True Then
                            ObjRigaImmFab.IdImmobile = objRow.X025_NumIdImmN
                        End If
                        objResult.Terreni.Add(objRow.X025_NumIdImm, ObjRigaImmFab)
                    End If
                    objResult.Terreni.Item(objRow.X025_NumIdImm).DatiVar.Add(objRigaDatiVar)

                Case _strKeyErr_PTer, _strKeyErr_PTerUnico
                    If (objResult.Terreni.Item(objRow.X025_NumIdImm).DatiPos.ContainsKey(objRow.X025_CodFis) = False) Then
                        objRigaPosTer = New DatiPos()
                        objRigaPosTer.CodFiscale = objRow.X025_CodFis
                        objRigaPosTer.DescrSoggetto = objRow.X025_DescrSoggetto
                        objRigaPosTer.IdProprietario = objRow.X025_NumIdSoggetto
                        objRigaPosTer.Importato = objRow.X025_ImportImm
                        objRigaPosTer.Importato = objRigaPosTer.Importato AndAlso objResult.Terreni.Item(objRow.X025_NumIdImm).Importato
                        objResult.Terreni.Item(objRow.X025_NumIdImm).DatiPos.Add(objRow.X025_CodFis, objRigaPosTer)
                    End If
                    objResult.Terreni.Item(objRow.X025_NumIdImm).DatiPos.Item(objRow.X025_CodFis).DatiVar.Add(objRigaDatiVar)

                Case _strKeyErr_DTer
                    If (objResult.Terreni.Item(objRow.X025_NumIdImm).DatiDet.ContainsKey(objRow.X025_CodFis) = False) Then
                        objRigaDetTer = New DatiDet()
                        objRigaDetTer.CodFiscale = objRow.X025_CodFis
                        objRigaDetTer.DescrSoggetto = objRow.X025_DescrSoggetto
                        objRigaDetTer.IdDetentore = objRow.X025_NumIdSoggetto
                        objRigaDetTer.Importato = objRow.X025_ImportImm
                        objRigaDetTer.Importato = objRigaDetTer.Importato AndAlso objResult.Terreni.Item(objRow.X025_NumIdImm).Importato
                        objResult.Terreni.Item(objRow.X025_NumIdImm).DatiDet.Add(objRow.X025_CodFis, objRigaDetTer)
                    End If
                    objResult.Terreni.Item(objRow.X025_NumIdImm).DatiDet.Item(objRow.X025_CodFis).DatiVar.Add(objRigaDatiVar)

            End Select
        Next

        Return objResult
    End Function

    ''' <summary>
    ''' Keeps the trimmed text after the last hyphen, for example "(*) E1 - Codice errato" gives
    ''' "Codice errato"; a message with no hyphen comes back unchanged, and a hyphen inside the
    ''' message text also cuts there.
    ''' </summary>
    Private Function _TrattaTestoErrore(ByVal strErrore As String) As String
        Dim intPosizione As Integer = 0
        Dim strTestoErrore As String = strErrore
        Dim strDelimiter As String = "-"
        intPosizione = strErrore.LastIndexOf(strDelimiter)
        If intPosizione > -1 Then
            strTestoErrore = strErrore.Substring(intPosizione + strDelimiter.Length).Trim
        End If
        Return strTestoErrore
    End Function

    ''' <summary>
    ''' Runs the telematic import named strNomeItsTel by launching the external server configured
    ''' for that name in the embedded dsConv.xml. Unknown names are rejected before any program
    ''' lookup; otherwise the anagrafica folder, the data file and the optional family file go to
    ''' ImportTel.RunServer_Exe, and the lines of the file it returns, when that file exists, are
    ''' appended to LogEsito.
    ''' </summary>
    Public Function ImportTelematico(ByVal strNomeItsTel As String, ByVal strFileTel As String, Optional ByVal strFileFam As String = "") As RisultatoOperazione
        Dim objResult As New RisultatoOperazione

        '
        ' STEP 1: Carico i parametri delle importazioni telematiche
        ' NomeTabella = A001ParametriConv
        Dim objdsConv As New dsConv()
        ' GetManifestResourceStream with a type resolves the name in that type's namespace, so the
        ' parameters come from a resource compiled into this assembly, not from a file on disk.
        objdsConv.ReadXml(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType, "dsConv.xml"))

        '
        ' STEP 2: Verifico che il NOME dell'Importazione telematica sia gestito
        Dim objA001ParametriConvRow As dsConv.A001ParametriConvRow = Nothing
        ' The name must match a PK_NameConv key exactly; Nothing means the import is not
        ' configured and ends the method with Esito False.
        objA001ParametriConvRow = objdsConv.A001ParametriConv.FindByPK_NameConv(strNomeItsTel)
        If objA001ParametriConvRow Is Nothing Then
            objResult.Esito = False
            objResult.LogEsito.Add(String.Format("L'import telematico {0} non è gestito", strNomeItsTel))
            Return objResult
        End If

        '
        ' STEP 3: Recupero il path dell'Anagrafica
        '
        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)

        Dim astrPrograms As List(Of Program) = Nothing
        astrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If objResult.Esito = False Then
            Return objResult
        End If

        If _IsProgramInstalled(objResult, Serv_Utility.ProcedureNET.IdAnagrafica, astrPrograms) = False Then
            Return objResult
        End If

        Dim strDriveAnagrafica As String = ""
        Dim objProgram As Program
        For Each objProgram In astrPrograms
            If objProgram.Key = ProcedureNET.IdAnagrafica Then
                strDriveAnagrafica = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
                Exit For
            End If
        Next

        '
        ' STEP 4: Recupero il PATH del server procedura
        '
        Dim strPathItsCeSrv As String = String.Format("{0}\EVOL-STD\Evol\GestImport{1}", Me.DriveProcedure, objA001ParametriConvRow.A001_Exe)

        ' The server folder joins the drive, a fixed path and the A001_Exe suffix; A001_PathPrg is
        ' optional and passed as empty when the column is DBNull.
        Dim strPathPrg As String = ""
        If objA001ParametriConvRow.IsA001_PathPrgNull() = False Then
            strPathPrg = objA001ParametriConvRow.A001_PathPrg
        End If

        Dim strFileExec As String = ""
        ' The last argument is Nothing here, while CancellaSoggetti passes its code list in the
        ' same position; the returned value is used as the path of a file whose lines are logged.
        strFileExec = ImportTel.RunServer_Exe(objResult, strPathItsCeSrv, objA001ParametriConvRow.A001_NameServer, strFileTel, objA001ParametriConvRow.A001_NumArchivio, strPathPrg, strDriveAnagrafica, strFileFam, Nothing)

        ' Accodo eventuali errori al LogEsito
        If (String.IsNullOrEmpty(strFileExec) = False AndAlso System.IO.File.Exists(strFileExec) = True) Then
            ' Lines are appended as read, and Esito is left to RunServer_Exe and the earlier
            ' lookups.
            objResult.LogEsito.AddRange(File.ReadAllLines(strFileExec))
        End If

        Return objResult
    End Function

    ''' <summary>
    ''' Deletes the subjects with the given fiscal codes and what hangs on them: for land, then
    ''' buildings, it removes owner and holder links and the immobili left with no link, then the
    ''' owner and holder records, then the anagrafica rows, and finally asks three telematic servers
    ''' to delete their data. Statements run one by one on the master connection with no enclosing
    ''' transaction, so a failure returns with earlier deletions already applied.
    ''' </summary>
    Public Function CancellaSoggetti(ByVal aobjCodFis As List(Of String)) As RisultatoOperazione
        Dim objResult As New RisultatoOperazione()

        '
        ' STEP 1: CALCOLO del PATH delle PROCEDURE
        '
        Dim arrKeyProcedure As New List(Of String)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdAnagrafica)
        arrKeyProcedure.Add(Serv_Utility.ProcedureNET.IdImmobili)

        Dim arrPrograms As List(Of Program) = Nothing
        arrPrograms = SHRUtenti.UtentiGetAllPrograms(objResult, Me.DriveProcedure, arrKeyProcedure)
        If objResult.Esito = False Then
            Return objResult
        End If
        ' Verifico che le procedure essenziali siano installate e recup il path della procedura
        arrKeyProcedure.Remove(Serv_Utility.ProcedureNET.IdImmobili)
        If _IsProgramInstalled(objResult, arrKeyProcedure, arrPrograms) = False Then
            Return objResult
        End If

        Dim strPathAnagrafica As String = ""
        Dim objProgram As Program = Nothing
        For Each objProgram In arrPrograms
            If objProgram.Key = Serv_Utility.ProcedureNET.IdAnagrafica Then
                strPathAnagrafica = _CompletePathWithDrive(objProgram.Drive, objProgram.CompletePath, False)
            End If
        Next

        '
        ' STEP 2: Adeguo CASCADE le Tabelle dei terreni che possono avere corrispondenza con gli archivi da cancellare
        '
        Dim objComandi As New ComandiDB

        ' Recupero gli estremi degli Immobili da cancellare
        Dim strSqlCommand As String = ""

        ' Before any deletion, the union collects the ids of land reached from the subjects either
        ' as owners or as holders; these ids later bound the orphan deletion so unrelated land is
        ' never touched.
        strSqlCommand = _
            "SELECT DISTINCT Tab1.PK_NumId " & _
            "FROM [ITIMMOBILIARC]..[A010Terreni] as Tab1 " & _
                    "INNER JOIN [ITIMMOBILIARC]..[A002PossessoTerreni] AS Tab2 " & _
                    "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                    "INNER JOIN [ITIMMOBILIARC]..[A001Proprietari] AS Tab3 " & _
                    "ON Tab2.PK_NumIdProprietario = Tab3.PK_NumIdProprietario " & _
                    "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab4 " & _
                    "ON Tab3.A001_NumIdAna = Tab4.PK_NumIdAna " & _
            "WHERE Tab4.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")" & _
            " UNION " & _
            "SELECT DISTINCT Tab1.PK_NumId " & _
            "FROM [ITIMMOBILIARC]..[A010Terreni] as Tab1 " & _
                    "INNER JOIN [ITIMMOBILIARC]..[A030DetentoriTerreni] AS Tab2 " & _
                    "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                    "INNER JOIN [ITIMMOBILIARC]..[A050Detentori] AS Tab3 " & _
                    "ON Tab2.PK_NumIdDetentore = Tab3.PK_NumIdDetentore " & _
                    "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab4 " & _
                    "ON Tab3.A050_NumIdAna = Tab4.PK_NumIdAna " & _
            "WHERE Tab4.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        Dim dsIdImmobili As DataSetBase = Nothing
        Try
            ' Three-part names are resolved from the master connection, so one query joins the
            ' immobili and anagrafica archives; a query failure returns before anything is
            ' deleted.
            dsIdImmobili = objComandi.EseguiAggregazione(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return objResult
        End Try

        ' Se ci sono immobili collegati ai soggetti cancello "a catena" i record di riferimento
        If (dsIdImmobili IsNot Nothing) AndAlso (dsIdImmobili.Tables.Count > 0) AndAlso (dsIdImmobili.Tables(0).Rows.Count > 0) Then
            ' Cancello identificativi Terreni
            If _CancellaSoggetto_Terreni_Proprietari(objResult, objComandi, aobjCodFis) = False Then
                Return objResult
            End If
            If _CancellaSoggetto_Terreni_Detentori(objResult, objComandi, aobjCodFis) = False Then
                Return objResult
            End If

            ' Cancello identificativi Terreni
            strSqlCommand = _
                "DELETE [ITIMMOBILIARC]..[A010Terreni] " & _
                "FROM [ITIMMOBILIARC]..[A010Terreni] as Tab1 " & _
                "LEFT OUTER JOIN  " & _
                    "[ITIMMOBILIARC]..[A002PossessoTerreni] AS Tab2 " & _
                    "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                "LEFT OUTER JOIN  " & _
                    "[ITIMMOBILIARC]..[A030DetentoriTerreni] AS Tab3 " & _
                    "ON Tab1.PK_NumId = Tab3.PK_NumId " & _
                "WHERE (Tab2.PK_NumId IS NULL AND Tab3.PK_NumId IS NULL) " & _
                        "AND Tab1.PK_NumId IN (" & Me._SQL_InValori_Imm(dsIdImmobili) & ")"
            ' The link rows were deleted first because this DELETE keeps any land still
            ' referenced: the LEFT JOINs with both link keys NULL select land with no remaining
            ' link, limited to the ids collected earlier, so land shared with another subject
            ' keeps that subject's link and survives.
            Try
                objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
            Catch ex As Exception
                objResult.Esito = False
                objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                Return objResult
            End Try
        End If

        '
        ' STEP 3: Adeguo CASCADE le Tabelle dei Fabbricati che possono avere associazione con gli archivi da cancellare
        '
        ' Recupero gli estremi degli Immobili da cancellare
        strSqlCommand = _
            "SELECT DISTINCT Tab1.PK_NumId " & _
            "FROM [ITIMMOBILIARC]..[A020Fabbricati] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A004PossessoFabbricati] AS Tab2 " & _
                "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                "INNER JOIN [ITIMMOBILIARC]..[A001Proprietari] AS Tab3 " & _
                "ON Tab2.PK_NumIdProprietario = Tab3.PK_NumIdProprietario " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab4 " & _
                "ON Tab3.A001_NumIdAna = Tab4.PK_NumIdAna " & _
            "WHERE Tab4.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")" & _
            " UNION " & _
            "SELECT DISTINCT Tab1.PK_NumId " & _
            "FROM [ITIMMOBILIARC]..[A020Fabbricati] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A040DetentoriFabbricati] AS Tab2 " & _
                "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                "INNER JOIN [ITIMMOBILIARC]..[A050Detentori] AS Tab3 " & _
                "ON Tab2.PK_NumIdDetentore = Tab3.PK_NumIdDetentore " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab4 " & _
                "ON Tab3.A050_NumIdAna = Tab4.PK_NumIdAna " & _
            "WHERE Tab4.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        ' Buildings repeat the same three steps with their own link tables; this id query runs
        ' after the land cleanup but does not depend on it.
        Try
            dsIdImmobili = objComandi.EseguiAggregazione(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return objResult
        End Try

        ' Se ci sono immobili collegati ai soggetti cancello "a catena" i record di riferimento
        If (dsIdImmobili IsNot Nothing) AndAlso (dsIdImmobili.Tables.Count > 0) AndAlso (dsIdImmobili.Tables(0).Rows.Count > 0) Then
            If _CancellaSoggetto_Fabbricati_Proprietari(objResult, objComandi, aobjCodFis) = False Then
                Return objResult
            End If
            If _CancellaSoggetto_Fabbricati_Detentori(objResult, objComandi, aobjCodFis) = False Then
                Return objResult
            End If

            ' Cancello identificativi Fabbricati
            strSqlCommand = _
                "DELETE [ITIMMOBILIARC]..[A020Fabbricati] " & _
                "FROM [ITIMMOBILIARC]..[A020Fabbricati] as Tab1 " & _
                "LEFT OUTER JOIN " & _
                    "[ITIMMOBILIARC]..[A004PossessoFabbricati] AS Tab2 " & _
                    "ON Tab1.PK_NumId = Tab2.PK_NumId " & _
                "LEFT OUTER JOIN " & _
                    "[ITIMMOBILIARC]..[A040DetentoriFabbricati] AS Tab3 " & _
                    "ON Tab1.PK_NumId = Tab3.PK_NumId " & _
                "WHERE (Tab2.PK_NumId IS NULL AND Tab3.PK_NumId IS NULL) " & _
                        "AND Tab1.PK_NumId IN (" & Me._SQL_InValori_Imm(dsIdImmobili) & ")"
            Try
                objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
            Catch ex As Exception
                objResult.Esito = False
                objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
                Return objResult
            End Try

        End If

        '
        ' STEP 4: Cancello le corrispondenze all'interno degli archivi quali proprietari, detentori
        '
        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A001Proprietari] " & _
            "FROM [ITIMMOBILIARC]..[A001Proprietari] AS Tab1 " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab2 " & _
                "ON Tab1.A001_NumIdAna = Tab2.PK_NumIdAna " & _
            "WHERE Tab2.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"
        ' Owner and holder records are removed only now, because the link deletions and id queries
        ' above reach the links by joining these records to A001DatiAnagrafica.
        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return objResult
        End Try

        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A050Detentori] " & _
            "FROM [ITIMMOBILIARC]..[A050Detentori] AS Tab1 " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab2 " & _
                "ON Tab1.A050_NumIdAna = Tab2.PK_NumIdAna " & _
            "WHERE Tab2.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"
        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return objResult
        End Try

        '
        ' STEP 5: Cancello le corrispondenze all'interno dell'anagrafica
        '
        Dim strSqlCommandAnagraf As String = ""

        ' Anagrafica rows go last, since every earlier statement finds its rows through
        ' A001_CodFis in this table; unlike the earlier steps, a failure here is logged without
        ' stopping the method.
        strSqlCommandAnagraf = _
            "DELETE [ITANAGRAARC]..[A001DatiAnagrafica] " & _
            "FROM [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab1 " & _
            "WHERE Tab1.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"
        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommandAnagraf)
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
        End Try

        '
        ' STEP 6: Cancellazione all'interno dei programmi che fanno riferimento all'anagrafica
        '
        ' NomeTabella = A001ParametriConv
        Dim objdsConv As New dsConv()
        ' Same embedded parameter set as in ImportTelematico, read again here.
        objdsConv.ReadXml(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType, "dsConv.xml"))

        Dim objRowParamConv As dsConv.A001ParametriConvRow = Nothing
        For Each objRowParamConv In objdsConv.A001ParametriConv
            Select Case objRowParamConv.PK_NameConv
                ' Only these three conversions are asked to delete data; each server is launched
                ' with an empty data file, an empty family file and the code list, and it reports
                ' through objResult.
                Case "IMPTEL740", "IMPTEL750", "IMPTEL760"
                    ' Eseguo la chiamata al server della procedura contenuto nella cartella
                    ' Evol/GestImport..
                    Dim strPathItsCeSrv As String = String.Format("{0}\EVOL-STD\Evol\GestImport{1}", Me.DriveProcedure, objRowParamConv.A001_Exe)
                    ImportTel.RunServer_Exe(objResult, strPathItsCeSrv, objRowParamConv.A001_NameServer, "", objRowParamConv.A001_NumArchivio, objRowParamConv.A001_PathPrg, strPathAnagrafica, "", aobjCodFis)
            End Select
        Next

        Return objResult

    End Function

    ''' <summary>
    ''' Deletes the land possession links of the owners whose fiscal code is in the list; on failure
    ''' it logs, clears Esito and returns False so the caller can stop.
    ''' </summary>
    Private Function _CancellaSoggetto_Terreni_Proprietari(ByRef objResult As RisultatoOperazione, _
                                                   ByVal objComandi As ComandiDB, _
                                                   ByVal aobjCodFis As List(Of String)) As Boolean
        Dim bolResult As Boolean = True

        Dim strSqlCommand As String = ""
        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A002PossessoTerreni] " & _
            "FROM [ITIMMOBILIARC]..[A002PossessoTerreni] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A001Proprietari] AS Tab2 " & _
                "ON Tab1.PK_NumIdProprietario = Tab2.PK_NumIdProprietario " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab3 " & _
                "ON Tab2.A001_NumIdAna = Tab3.PK_NumIdAna " & _
            "WHERE Tab3.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            bolResult = False
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return bolResult
        End Try

        Return bolResult
    End Function


    ''' <summary>
    ''' Same as the owner variant, but deletes land holder links reached through A050Detentori.
    ''' </summary>
    Private Function _CancellaSoggetto_Terreni_Detentori(ByRef objResult As RisultatoOperazione, _
                                                   ByVal objComandi As ComandiDB, _
                                                   ByVal aobjCodFis As List(Of String)) As Boolean
        Dim bolResult As Boolean = True

        Dim strSqlCommand As String = ""
        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A030DetentoriTerreni] " & _
            "FROM [ITIMMOBILIARC]..[A030DetentoriTerreni] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A050Detentori] AS Tab2 " & _
                "ON Tab1.PK_NumIdDetentore = Tab2.PK_NumIdDetentore " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab3 " & _
                "ON Tab2.A050_NumIdAna = Tab3.PK_NumIdAna " & _
            "WHERE Tab3.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            bolResult = False
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return bolResult

        End Try

        Return bolResult
    End Function

    ''' <summary>
    ''' Deletes the building possession links of the listed subjects as owners, with the same
    ''' failure handling as the land variants.
    ''' </summary>
    Private Function _CancellaSoggetto_Fabbricati_Proprietari(ByRef objResult As RisultatoOperazione, _
                                                   ByVal objComandi As ComandiDB, _
                                                   ByVal aobjCodFis As List(Of String)) As Boolean
        Dim bolResult As Boolean = True

        Dim strSqlCommand As String = ""
        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A004PossessoFabbricati] " & _
            "FROM [ITIMMOBILIARC]..[A004PossessoFabbricati] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A001Proprietari] AS Tab2 " & _
                "ON Tab1.PK_NumIdProprietario = Tab2.PK_NumIdProprietario " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab3 " & _
                "ON Tab2.A001_NumIdAna = Tab3.PK_NumIdAna " & _
            "WHERE Tab3.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            bolResult = False
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return bolResult
        End Try

        Return bolResult
    End Function


    ''' <summary>
    ''' Deletes the building holder links of the listed subjects, joined through A050Detentori.
    ''' </summary>
    Private Function _CancellaSoggetto_Fabbricati_Detentori(ByRef objResult As RisultatoOperazione, _
                                                   ByVal objComandi As ComandiDB, _
                                                   ByVal aobjCodFis As List(Of String)) As Boolean
        Dim bolResult As Boolean = True

        Dim strSqlCommand As String = ""
        strSqlCommand = _
            "DELETE [ITIMMOBILIARC]..[A040DetentoriFabbricati] " & _
            "FROM [ITIMMOBILIARC]..[A040DetentoriFabbricati] as Tab1 " & _
                "INNER JOIN [ITIMMOBILIARC]..[A050Detentori] AS Tab2 " & _
                "ON Tab1.PK_NumIdDetentore = Tab2.PK_NumIdDetentore " & _
                "INNER JOIN [ITANAGRAARC]..[A001DatiAnagrafica] AS Tab3 " & _
                "ON Tab2.A050_NumIdAna = Tab3.PK_NumIdAna " & _
            "WHERE Tab3.A001_CodFis IN (" & Me._SQL_InValori_Ana(aobjCodFis) & ")"

        Try
            objComandi.EseguiCommand(Impostazioni.NameDBMaster, strSqlCommand)
        Catch ex As Exception
            bolResult = False
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return bolResult
        End Try

        Return bolResult
    End Function

    ''' <summary>
    ''' Shows a text spool file in the Visualizzatore form, one report row per line. The InfoReport
    ''' reaches the form through AppDomain data stored under a fresh GUID name that is also passed
    ''' to the constructor. The file is read outside the Try, so a missing file throws to the
    ''' caller; with bolLoadModalForm the call blocks until the form closes, otherwise it returns at
    ''' once.
    ''' </summary>
    Public Function LoadVisualizzatore(ByVal strTitolo As String, _
                               ByVal strFileName As String, _
                               ByVal strCaptionMessage As String, _
                               Optional ByVal bolLandscape As Boolean = False, _
                               Optional ByVal bolLoadModalForm As Boolean = False) As RisultatoOperazione

        Dim objResult As New RisultatoOperazione()
        Dim stcArrReport As New Specialized.StringCollection

        '
        ' STEP 1: leggo il file di testo con spool
        '
        Dim arrRigaSpool() As String = System.IO.File.ReadAllLines(strFileName)

        Dim strRow As String = ""
        For Each strRow In arrRigaSpool
            stcArrReport.Add(strRow)
        Next

        '
        ' STEP 2: costruisco le informazioni per l'istanza del visualizzatore
        '
        Dim objInfoReport As New InfoReport()
        objInfoReport.ResultElab = stcArrReport
        objInfoReport.Landscape = bolLandscape

        '
        ' STEP 3: Istanza del Visualizzatore
        '
        ' carico la variabile che verrà poi recuperata dal visualizzatore
        Dim strNomeVar As String = System.Guid.NewGuid().ToString()
        ' A new GUID per call gives each viewer its own data slot, while the two flag names set
        ' next are shared across the AppDomain and stay set after the call.
        AppDomain.CurrentDomain.SetData(strNomeVar, objInfoReport)
        AppDomain.CurrentDomain.SetData("ItsVisualToSDImport", True)

        ' Se non istanzio la variabile qui di seguito, il grid viene reso con un sore di colonne
        AppDomain.CurrentDomain.SetData("OTTIMIZZA_MEMORIA", True)

        Try
            ' An exception from SHR.dsFontsColore or from building or showing the form is logged
            ' and gives Esito False.
            SHR.dsFontsColore()
            Dim objVisualizzatore As New Visualizzatore(strTitolo, strNomeVar)
            If bolLoadModalForm = True Then
                objVisualizzatore.ShowDialog()
            Else
                objVisualizzatore.Show()
            End If
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
        End Try


        Return objResult
    End Function

    ''' <summary>
    ''' Esito is preset True, and the result object is passed to the lookup together with the drive.
    ''' </summary>
    Public Function RetUtentiAttiviIntoProcedure() As RisultatoOperazioneUtentiAttivi
        Dim objResult As New RisultatoOperazioneUtentiAttivi()
        objResult.Esito = True

        objResult.UtentiAttivi = SHRUtenti.UtentiGetAllProgramsActive(objResult, Me.DriveProcedure)
        Return objResult
    End Function

#End Region

#Region "Procedure Private"

    ''' <summary>
    ''' True only for a supported SQL Server setup with DbUnico False, that is, not single-database;
    ''' the setter rejects every other configuration.
    ''' </summary>
    Private Function _IsConfigurazioneCorretta() As Boolean
        Dim bolResult As Boolean = False
        If (_objDbConfig.TipoSql = DbConfig.enSupportedSql.SQLServerSupportato) AndAlso _objDbConfig.DbUnico = False Then
            bolResult = True
        End If

        Return bolResult

    End Function

    ''' <summary>
    ''' Joins the LogEsito lines with CR LF only between entries, for example "a" and "b" give "a",
    ''' CR LF, "b"; an empty log gives an empty string.
    ''' </summary>
    Private Function _Log_RetTextErr(ByVal objResult As RisultatoOperazione) As String
        Dim strResult As String = ""
        Dim strSeparatore As String = ""

        Dim strRow As String = ""
        Dim enumerator As Specialized.StringEnumerator = objResult.LogEsito.GetEnumerator
        While enumerator.MoveNext
            strRow = enumerator.Current
            strResult = String.Format("{0}{1}{2}", strResult, strSeparatore, strRow)
            strSeparatore = vbCrLf
        End While

        Return strResult

    End Function

    ''' <summary>
    ''' Setta i dati per l'accesso a Italmenu
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <remarks></remarks>
    Private Sub _AppDomain_SetData_FileConfig_Italmenu(ByVal strPath As String)

        ' Costruisco il path del file di configurazione
        Dim strAppConfig As String = ""
        ' strPath ends with a separator, so GetDirectoryName returns that folder itself, for
        ' example "D:\M\_Assembly\" gives "D:\M\_Assembly", to which the configuration file name
        ' is appended.
        strAppConfig = String.Format("{0}\Its.ItalMenu.Base.Pres_ItalMenu.exe.config", System.IO.Path.GetDirectoryName(strPath))

        ' Imposto il path del file di configurazione
        AppDomain.CurrentDomain.SetData("APP_CONFIG_FILE", strAppConfig)

        ' Setto anche il contenuto del file di configurazione
        Dim objXMLdoc As New System.Xml.XmlDocument
        ' With no XmlResolver the document loads without fetching external DTDs or entities; its
        ' text is stored under FILE_ plus the domain name from GetDominioConfig, next to the
        ' APP_CONFIG_FILE path already set.
        objXMLdoc.XmlResolver = Nothing
        objXMLdoc.PreserveWhitespace = False
        objXMLdoc.Load(strAppConfig)
        Dim dominio As String = ItsXmlAppConfig.GetDominioConfig(AppDomain.CurrentDomain)
        AppDomain.CurrentDomain.SetData("FILE_" & dominio, objXMLdoc.OuterXml)

    End Sub

    ''' <summary>
    ''' Encodes the text as ASCII bytes in a memory stream read back with the system default code
    ''' page, so generated SQL can be queued like the script files read from disk.
    ''' </summary>
    Private Function _StringToStreamReader(ByVal strStringa As String) As System.IO.StreamReader
        Dim encodAsciiEncoding As New System.Text.ASCIIEncoding

        Return New System.IO.StreamReader(New System.IO.MemoryStream(encodAsciiEncoding.GetBytes(strStringa)), System.Text.Encoding.Default)

    End Function

    ''' <summary>
    ''' Completa il campo Drive + CompletePath del path di un programma
    ''' </summary>
    ''' <param name="strDrive">drive dove è installata la procedura</param>
    ''' <param name="strCompletePath">path della procedura</param>
    ''' <param name="bolReplaceAssembly">Valore che inidica se deve essere sostituita la stringa "_Assembly"</param>
    ''' <returns> Stringa contenente Drive + Path della procedura richiesta</returns>
    Private Function _CompletePathWithDrive(ByVal strDrive As String, ByVal strCompletePath As String, Optional ByVal bolReplaceAssembly As Boolean = False) As String
        ' Joins drive and path directly, first removing the "\_Assembly" segment when
        ' bolReplaceAssembly is set, and always ensures a trailing separator; for example "D:" and
        ' "\P\_Assembly" give "D:\P\_Assembly\", or "D:\P\" with replacement.
        Dim strComplete As String = String.Format("{0}{1}", strDrive, strCompletePath)

        If bolReplaceAssembly = True Then
            strComplete = String.Format("{0}{1}", strDrive, strCompletePath.Replace("\_Assembly", ""))
        End If

        If strComplete.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
            strComplete = String.Format("{0}{1}", strComplete, System.IO.Path.DirectorySeparatorChar)
        End If

        Return strComplete
    End Function

    ''' <summary>
    ''' Verifica se un programma è installato
    ''' </summary>
    ''' <param name="objResult">Risultato</param>
    ''' <param name="strKeyProgram">Key di un programma dile quale verificare l'istallazione</param>
    ''' <param name="aobjPrograms">Elenco dei programmi installati</param>
    ''' <returns>Valore che indica se il programma è installato</returns>
    ''' <remarks></remarks>
    Private Function _IsProgramInstalled(ByVal objResult As RisultatoOperazione, ByVal strKeyProgram As String, ByVal aobjPrograms As List(Of Program)) As Boolean
        ' Single-key overload that wraps the key in a list and defers to the list version.
        Dim arrKey As New List(Of String)
        arrKey.Add(strKeyProgram)

        Return _IsProgramInstalled(objResult, arrKey, aobjPrograms)
    End Function

    ''' <summary>
    ''' Verifica se un programma è installato
    ''' </summary>
    ''' <param name="objResult">Risultato</param>
    ''' <param name="astrKeysPrograms">Coll di Key di un programmi dile quale verificare l'istallazione</param>
    ''' <param name="aobjPrograms">Elenco dei programmi installati</param>
    ''' <returns>Valore che indica se il programma è installato</returns>
    ''' <remarks></remarks>
    Private Function _IsProgramInstalled(ByVal objResult As RisultatoOperazione, ByVal astrKeysPrograms As List(Of String), ByVal aobjPrograms As List(Of Program)) As Boolean
        ' Checks every key rather than stopping at the first missing one, logging one message per
        ' missing program, named by its NET name or by its VB6 name when the first is empty. Any
        ' miss clears Esito and returns False, while an empty key list returns True.
        Dim bolResult As Boolean = True
        Dim strKey As String = ""
        Dim bolCheck As Boolean = False
        Dim objFound As Program = Nothing

        For Each strKey In astrKeysPrograms
            bolCheck = False
            objFound = Nothing

            ' Controllo se il programma è installato
            For Each objFound In aobjPrograms
                If objFound.Key = strKey Then
                    bolCheck = True
                    Exit For
                End If
            Next

            ' Il programma non è installato quindi si deve dare avviso all'utente e
            ' uscire perchè questa situazione non è gestita
            If bolCheck = False Then
                bolResult = False
                Dim strProgram As String = ""
                strProgram = Its.Framework.Base.Serv_Utility.ProcedureNET.NomeApplicativo(strKey, "")
                If String.IsNullOrEmpty(strProgram) Then
                    strProgram = Its.Framework.Base.Serv_Utility.ProcedureVB6.NomeApplicativo(strKey, "")
                End If
                objResult.Esito = False
                objResult.LogEsito.Add(String.Format("La procedura {0} non è installata nella Gestione Utenti{1}", strProgram, vbCrLf))
            End If
        Next

        Return bolResult
    End Function

    ''' <summary>
    ''' Builds the IN list from the fiscal codes, each formatted by FormattaValoreSql and joined
    ''' with ", ", so two codes give their two formatted values separated by a comma and a space; an
    ''' empty list yields an empty string.
    ''' </summary>
    Private Function _SQL_InValori_Ana(ByVal aobjCodFis As List(Of String)) As String
        Dim strSeparatore As String = ""
        Dim strResult As String = ""
        Dim strCodFis As String = ""

        For Each strCodFis In aobjCodFis
            strResult = String.Format("{0}{1}{2}", strResult.Trim, strSeparatore, ModificaTsql.FormattaValoreSql(strCodFis))
            strSeparatore = ", "
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' Same joining as for fiscal codes, over the PK_NumId column of the first table of the id
    ''' query result.
    ''' </summary>
    Private Function _SQL_InValori_Imm(ByVal objdsImm As DataSetBase) As String
        Dim strSeparatore As String = ""
        Dim strResult As String = ""

        For Each objRow As DataRow In objdsImm.Tables(0).Rows
            strResult = String.Format("{0}{1}{2}", strResult.Trim, strSeparatore, ModificaTsql.FormattaValoreSql(GestioneDataTable.ReadColumn(objRow, "PK_NumId")))
            strSeparatore = ", "
        Next

        Return strResult
    End Function

#End Region

End Class
