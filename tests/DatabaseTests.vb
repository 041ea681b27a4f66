' Test dei lavori sui database (MariaDB): CreaDatabase, CancellaDatabase, AggiornaDatabase.
Imports System.Data
Imports Its.Framework.Base.Acda_Accesso

Public Class DatabaseTests

    ''' <summary>
    ''' The order matters, because _Esistenti filters in this order and the assertions compare whole
    ''' arrays.
    ''' </summary>
    Private Shared ReadOnly _aDatabase() As String = {"ITANAGRATAB", "ITANAGRAARC", "ITBD2004TAB", "ITIMMOBILITAB", "ITIMMOBILIARC", "ITIMMOBILITMP"}
    ' Con il database SYS che AggiornaDatabase elimina
    Private Shared ReadOnly _aDatabaseESys() As String = _aDatabase.Concat({"ITANAGRASYS"}).ToArray

    ''' <summary>
    ''' SDImport su un drive nuovo, senza i database delle procedure (né ITANAGRASYS)
    ''' </summary>
    Private Function _NuovoSDImportSenzaDatabase() As SDImport
        ' Dropping ITANAGRASYS as well gives each test a server with none of these databases,
        ' whatever the previous test left behind.
        Dim objSDImport As SDImport = NuovoSDImport("database")
        For Each strDb As String In _aDatabaseESys
            If AcdaDataBase.ExistDataBase(strDb) Then AcdaDataBase.DropDataBase(strDb)
        Next
        Return objSDImport
    End Function

    ''' <summary>
    ''' Prima colonna di ogni riga, come testo
    ''' </summary>
    Private Function _Valori(ByVal strSql As String) As String()
        ' The query runs on "master" with qualified names. Only column 0 is read, and
        ' Convert.ToString turns NULL into an empty string.
        Return New ComandiDB().EseguiAggregazione("master", strSql).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r(0))).ToArray
    End Function

    Private Function _Versioning(ByVal strDb As String) As String()
        ' Each Versioning row reads as "key major.minor.revision user", e.g. "ANAG 1.0.0 ITAL".
        ' CONCAT_WS skips a NULL argument, while the inner CONCAT gives NULL if any version part
        ' is NULL.
        Return _Valori(String.Format("SELECT CONCAT_WS(' ', PK_KeyProcedura, CONCAT(Vers_Major, '.', Vers_Minor, '.', Vers_Revision), Vers_SiglaUtente) FROM {0}.Versioning", strDb))
    End Function

    Private Function _Esistenti() As String()
        ' Filtering _aDatabaseESys keeps its declared order, so expected arrays must list
        ' databases in that order, not alphabetically.
        Return _aDatabaseESys.Where(Function(d) AcdaDataBase.ExistDataBase(d)).ToArray
    End Function

    Private Function _Log(ByVal objResult As RisultatoOperazione) As String
        ' The joined log is passed as the assertion message, so a failing Esito shows the reason.
        Return String.Join(vbLf, objResult.LogEsito.Cast(Of String))
    End Function

    ''' <summary>
    ''' Porta il Logo dell'Application.config della procedura alla versione data
    ''' </summary>
    Private Sub _AlzaLogo(ByVal objSDImport As SDImport, ByVal strCartella As String, ByVal strVersione As String)
        Dim strFile As String = Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", strCartella, "_Assembly", "Application.config")
        ' Every occurrence of "1.0.0" in the file is replaced. The version given therefore lands
        ' wherever that text appears in the procedure's Application.config.
        File.WriteAllText(strFile, File.ReadAllText(strFile).Replace("1.0.0", strVersione))
    End Sub

    <Fact>
    Public Sub CreaDatabase_CreaDatabaseTabelleDelFrameworkEDellaProceduraERegistraLaVersione()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Dim objResult As RisultatoOperazione = objSDImport.CreaDatabase()

        Assert.True(objResult.Esito, _Log(objResult))
        ' ITANAGRASYS is not among the databases CreaDatabase creates; only the six procedure
        ' databases exist afterwards.
        Assert.Equal(_aDatabase, _Esistenti)
        ' Script del framework: S510 in tutti i database, S520 nei TAB; poi quelli delle procedure
        Assert.Equal(_aDatabase.OrderBy(Function(d) d).ToArray, _Valori("SELECT TABLE_SCHEMA FROM information_schema.TABLES WHERE TABLE_NAME = 'S510Blocchi' ORDER BY 1"))
        ' S520Messaggi exists only in the three TAB databases, listed alphabetically by ORDER BY
        ' 1.
        Assert.Equal({"ITANAGRATAB", "ITBD2004TAB", "ITIMMOBILITAB"}, _Valori("SELECT TABLE_SCHEMA FROM information_schema.TABLES WHERE TABLE_NAME = 'S520Messaggi' ORDER BY 1"))
        Assert.Equal({"ITANAGRAARC.A001DatiAnagrafica", "ITBD2004TAB.B001Comuni", "ITIMMOBILIARC.A040DetentoriFabbricati"}, _Valori("SELECT CONCAT(TABLE_SCHEMA, '.', TABLE_NAME) FROM information_schema.TABLES WHERE TABLE_NAME IN ('A001DatiAnagrafica', 'B001Comuni', 'A040DetentoriFabbricati') ORDER BY 1"))
        Assert.Equal({"ANAG 1.0.0 ITAL"}, _Versioning("ITANAGRAARC"))
        Assert.Equal({"BDAT 1.0.0 ITAL"}, _Versioning("ITBD2004TAB"))
        ' Each procedure writes its own key (ANAG, BDAT, IMMO) with the initial version "1.0.0
        ' ITAL". This is checked here in one database per procedure.
        Assert.Equal({"IMMO 1.0.0 ITAL"}, _Versioning("ITIMMOBILITMP"))
    End Sub

    <Fact>
    Public Sub CreaDatabase_LasciaStareUnaProceduraIlCuiDatabaseTabEsiste()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        ' ITANAGRATAB stays while ITANAGRAARC is dropped, so Anagrafica still looks installed.
        ' ITBD2004TAB is dropped, so BancaDati looks missing. The run must recreate only
        ' BancaDati.
        AcdaDataBase.DropDataBase("ITANAGRAARC")
        AcdaDataBase.DropDataBase("ITBD2004TAB")

        Dim objResult As RisultatoOperazione = objSDImport.CreaDatabase()

        Assert.True(objResult.Esito, _Log(objResult))
        Assert.False(AcdaDataBase.ExistDataBase("ITANAGRAARC"))
        Assert.Equal({"BDAT 1.0.0 ITAL"}, _Versioning("ITBD2004TAB"))
    End Sub

    <Fact>
    Public Sub CreaDatabase_UnoScriptCheFallisceEliminaSoloIDatabaseDellaProcedura()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        For Each strDb As String In {"ITIMMOBILITAB", "ITIMMOBILIARC", "ITIMMOBILITMP"}
            AcdaDataBase.DropDataBase(strDb)
        Next
        ' An unterminated CREATE TABLE in the Immobili ARC script makes that procedure's creation
        ' fail with a syntax error from the server.
        File.WriteAllText(Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", "IMMOBILI", "Database", "Script", "SEP_SQL", "ITIMMOBILIARC.sql"), "CREATE TABLE A001Rotta (")

        Dim objResult As RisultatoOperazione = objSDImport.CreaDatabase()

        Assert.False(objResult.Esito)
        Assert.Contains("syntax", _Log(objResult))
        ' I database di Anagrafica e BancaDati, che c'erano già, restano con i loro dati
        Assert.Equal({"ITANAGRATAB", "ITANAGRAARC", "ITBD2004TAB"}, _Esistenti)
        Assert.Equal({"ANAG 1.0.0 ITAL"}, _Versioning("ITANAGRAARC"))
    End Sub

    <Fact>
    Public Sub CancellaDatabase_EliminaIDatabaseEsistentiDelleProcedure()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        ' One procedure database is removed beforehand. The run must still give Esito True and
        ' leave none of the listed databases.
        AcdaDataBase.DropDataBase("ITIMMOBILITMP")

        Dim objResult As RisultatoOperazione = objSDImport.CancellaDatabase()

        Assert.True(objResult.Esito, _Log(objResult))
        Assert.Empty(_Esistenti)
    End Sub

    <Fact>
    Public Sub AggiornaDatabase_EsegueInOrdineIPassiNuoviEPortaAllaVersioneDellApplicazione()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        ' The Anagrafica application version becomes 1.2.5 while its databases stay at 1.0.0, so
        ' the update has steps to run. ITANAGRASYS is created so its removal can be checked.
        _AlzaLogo(objSDImport, "ANAGRAFICA", "1.2.5")
        AcdaDataBase.CreateDataBase("ITANAGRASYS", False)

        Dim objResult As RisultatoOperazione = objSDImport.AggiornaDatabase("MARIO")

        Assert.True(objResult.Esito, _Log(objResult))
        ' Il passo 1.0.0 non è più nuovo del database; 1.1.0 e 1.2.0 in ordine di PK_Ordine, con il componente
        Assert.Equal({"1.1.0 MARIO", "1.2.0 MARIO"}, _Valori("SELECT CONCAT(A990_Versione, ' ', A990_SiglaUtente) FROM ITANAGRATAB.A990Aggiornamenti ORDER BY PK_NumId"))
        ' Step effects: one parameter row in ITANAGRATAB and the new A001_Email column in
        ' ITANAGRAARC.
        Assert.Equal({"CONTROLLO_CODFIS"}, _Valori("SELECT PK_Parametro FROM ITANAGRATAB.A900Parametri"))
        Assert.Equal({"A001_Email"}, _Valori("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = 'ITANAGRAARC' AND COLUMN_NAME = 'A001_Email'"))
        Assert.False(AcdaDataBase.ExistDataBase("ITANAGRASYS"))
        ' Both Anagrafica databases take the application version 1.2.5 and the user passed in.
        ' BancaDati, whose config was not raised, stays at 1.0.0 ITAL.
        Assert.Equal({"ANAG 1.2.5 MARIO"}, _Versioning("ITANAGRATAB"))
        Assert.Equal({"ANAG 1.2.5 MARIO"}, _Versioning("ITANAGRAARC"))
        Assert.Equal({"BDAT 1.0.0 ITAL"}, _Versioning("ITBD2004TAB"))
    End Sub

    <Fact>
    Public Sub AggiornaDatabase_UnPassoCheFallisceEAnnullatoENessunPassoSuccessivoGira()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        _AlzaLogo(objSDImport, "ANAGRAFICA", "1.2.5")
        ' Il passo 1.1.0 inserisce un parametro in ITANAGRATAB, poi il suo secondo script fallisce
        File.WriteAllText(Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", "ANAGRAFICA", "Database", "Script", "SEP_SQL", "V110", "ITANAGRAARC.sql"), "UPDATE A001Inesistente SET A001_CodFis = NULL;")

        Dim objResult As RisultatoOperazione = objSDImport.AggiornaDatabase("MARIO")

        Assert.False(objResult.Esito)
        Assert.Contains("A001Inesistente", _Log(objResult))
        ' The parameter from the first script of step 1.1.0 is gone too, so the whole step is
        ' undone, not just its failing script. No A990 row, no column from step 1.2.0 and an
        ' unchanged Versioning confirm nothing later ran.
        Assert.Empty(_Valori("SELECT PK_Parametro FROM ITANAGRATAB.A900Parametri"))
        Assert.Empty(_Valori("SELECT A990_Versione FROM ITANAGRATAB.A990Aggiornamenti"))
        Assert.Empty(_Valori("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = 'ITANAGRAARC' AND COLUMN_NAME = 'A001_Email'"))
        Assert.Equal({"ANAG 1.0.0 ITAL"}, _Versioning("ITANAGRATAB"))
    End Sub

    <Fact>
    Public Sub AggiornaDatabase_AdeguaUnVersioningConChiaveNumerica()
        Dim objSDImport As SDImport = _NuovoSDImportSenzaDatabase()
        Assert.True(objSDImport.CreaDatabase().Esito)
        For Each strDb As String In {"ITANAGRATAB", "ITANAGRAARC"}
            ' Versioning is replaced by a layout keyed on a numeric PK_NumVersione, with no
            ' PK_KeyProcedura or user column, holding version 1.0.0.
            Call New ComandiDB().EseguiCommand(strDb, "DROP TABLE Versioning; CREATE TABLE Versioning (PK_NumVersione INT NOT NULL PRIMARY KEY, Vers_Major INT, Vers_Minor INT, Vers_Revision INT); INSERT INTO Versioning VALUES (1, 1, 0, 0)")
        Next
        _AlzaLogo(objSDImport, "ANAGRAFICA", "1.1.0")

        Dim objResult As RisultatoOperazione = objSDImport.AggiornaDatabase("MARIO")

        Assert.True(objResult.Esito, _Log(objResult))
        ' _Versioning reads PK_KeyProcedura and Vers_SiglaUtente, which the replaced table lacked.
        ' These rows show the update brought the table to the keyed layout with version 1.1.0 and
        ' the given user.
        Assert.Equal({"ANAG 1.1.0 MARIO"}, _Versioning("ITANAGRATAB"))
        Assert.Equal({"ANAG 1.1.0 MARIO"}, _Versioning("ITANAGRAARC"))
    End Sub

End Class
