' Test dei lavori di configurazione: DriveProcedure, RetDriveITSProcedure, RetITSProcedure,
' RetUtentiAttiviIntoProcedure.

Public Class ConfigurazioneTests

    <Fact>
    Public Sub DriveProcedure_CaricaLaConfigurazioneDiItalMenuNellAppDomain()
        Dim strDrive As String = NuovoDrive("configurazione")
        Dim objSDImport As New SDImport
        ' The AppDomain slot is cleared first, so the assertion can only pass if setting
        ' DriveProcedure writes the configuration text again, rather than finding text left by an
        ' earlier test in the shared AppDomain.
        AppDomain.CurrentDomain.SetData("FILE_" & AppDomain.CurrentDomain.FriendlyName, Nothing)
        objSDImport.DriveProcedure = strDrive

        Assert.Contains("<add key=""Applicazione"" value=""ItalMenu"" />", CStr(AppDomain.CurrentDomain.GetData("FILE_" & AppDomain.CurrentDomain.FriendlyName)))
    End Sub

    <Fact>
    Public Sub DriveProcedure_RifiutaIlDatabaseUnicoEUnDriveSenzaGestioneUtenti()
        Dim objSDImport As New SDImport
        Dim strDrive As String = NuovoDrive("configurazione")
        Dim strConfig As String = strDrive & "/EVOL-STD/DbConfig.xml"
        ' Changing only DbUnico to True in the drive's DbConfig.xml is enough to make the
        ' DriveProcedure setter throw the message below.
        File.WriteAllText(strConfig, File.ReadAllText(strConfig).Replace("DbUnico=""False""", "DbUnico=""True"""))
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() objSDImport.DriveProcedure = strDrive)
        Assert.Equal("Configurazione non corretta. Tale libreria può essere utilizzata solo su SQLServer multidatabase", ex.Message)

        strDrive = NuovoDrive("configurazione")
        ' A second fresh drive keeps this check separate. With only GestioneUtenti.mdb removed,
        ' the message names the expected path under EVOL-STD\UTENTI.
        File.Delete(strDrive & "/EVOL-STD/UTENTI/GestioneUtenti.mdb")
        ex = Assert.Throws(Of Exception)(Sub() objSDImport.DriveProcedure = strDrive)
        Assert.Equal(String.Format("Attenzione, '{0}\EVOL-STD\UTENTI\GestioneUtenti.mdb' non è un percorso di GestioneUtenti valido", strDrive), ex.Message)
    End Sub

    <Fact>
    Public Sub RetDriveITSProcedure_ElencaIDriveRegistrati()
        ' Creating a drive named "configurazione" is what puts that name into ElencoDrive.
        NuovoDrive("configurazione")
        Dim objResult As RisultatoOperazioneDrive = New SDImport().RetDriveITSProcedure()
        Assert.True(objResult.Esito)
        Assert.Contains("configurazione", objResult.ElencoDrive)
    End Sub

    <Fact>
    Public Sub RetITSProcedure_LasciaFuoriLeProcedureDelFrameworkETieneAnnoZeroPerUnAnnoVuoto()
        Dim objResult As RisultatoOperazioneProcedure = NuovoSDImport("configurazione").RetITSProcedure()
        Assert.True(objResult.Esito)
        ' The expected array fixes both content and order. Framework procedures do not appear, and
        ' a procedure with an empty year comes back with year 0, as in "OMNI:0".
        Assert.Equal({"OMNI:0", "UNICO:2025", "IVA:2024"}, objResult.Procedure.Select(Function(p) p.IdProcedura & ":" & p.Anno).ToArray)
        Assert.Equal("Redditi Unico", objResult.Procedure(1).NomePrecedura)
    End Sub

    <Fact>
    Public Sub RetUtentiAttiviIntoProcedure_TogliePrimaRigaELasciaFuoriGliUtentiSenzaSessioni()
        Dim objResult As RisultatoOperazioneUtentiAttivi = NuovoSDImport("configurazione").RetUtentiAttiviIntoProcedure()
        Assert.True(objResult.Esito)
        ' A single user key with exactly two table names must remain, so users without sessions
        ' and the first row of the source do not show up.
        Assert.Equal({"MARIO"}, objResult.UtentiAttivi.Keys.ToArray)
        Assert.Equal({"A001DatiAnagrafica", "A010Terreni"}, objResult.UtentiAttivi("MARIO").ToArray)
    End Sub

End Class
