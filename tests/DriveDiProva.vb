' Drive di prova per i test: una copia nuova di stubs/drive fatta da stubs/newdrive.sh.

' I test condividono lo stato dell'AppDomain (impostazioni del database, dati dell'AppDomain) e il
' database: non girano in parallelo.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module DriveDiProva

    ''' <summary>
    ''' Radice del repository, dove sta SDImport.sln
    ''' </summary>
    Public Function CartellaRepository() As String
        Dim strCartella As String = AppDomain.CurrentDomain.BaseDirectory
        While File.Exists(Path.Combine(strCartella, "SDImport.sln")) = False
            strCartella = Path.GetDirectoryName(strCartella.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return strCartella
    End Function

    ''' <summary>
    ''' Copia nuova del drive di prova con il nome dato; restituisce la sua cartella
    ''' </summary>
    Public Function NuovoDrive(ByVal strNome As String) As String
        Dim strDrive As String = Path.Combine(CartellaRepository, "tests", "bin", "drive", strNome)
        Dim objInfo As New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}""", Path.Combine(CartellaRepository, "stubs", "newdrive.sh"), strDrive))
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardError = True
        Using objProcesso As Process = Process.Start(objInfo)
            Dim strErrori As String = objProcesso.StandardError.ReadToEnd
            objProcesso.WaitForExit()
            Assert.True(objProcesso.ExitCode = 0, strErrori)
        End Using
        ' Cartella dei file comuni del framework, dove CreaDatabase cerca i suoi script
        Environment.SetEnvironmentVariable("CommonProgramFiles(x86)", Path.Combine(CartellaRepository, "stubs", "CommonFiles"))
        Return strDrive
    End Function

    ''' <summary>
    ''' SDImport con DriveProcedure impostato su una copia nuova del drive di prova
    ''' </summary>
    Public Function NuovoSDImport(ByVal strNome As String) As SDImport
        Dim objSDImport As New SDImport
        objSDImport.DriveProcedure = NuovoDrive(strNome)
        Return objSDImport
    End Function

End Module
