' Test di ImportTelematico: il server di conversione stand-in importa nel suo archivio
' <drive>\EVOL-STD\Evol\GestImport<A001_Exe>\Archivi\Archivio<A001_NumArchivio>.txt.

Public Class TelematicoTests

    ''' <summary>
    ''' The first file has three rows. The first two use 16-character codes and the third an
    ''' 11-digit one. The family file's first code has only 10 digits. Rejected rows are logged with
    ''' their source file and 1-based row number.
    ''' </summary>
    <Fact>
    Public Sub ImportTelematico_ScartaLeRigheSenzaCodiceFiscaleValidoEArchiviaLeAltre()
        Dim objSDImport As SDImport = NuovoSDImport("telematico")
        Dim strTel As String = Path.Combine(objSDImport.DriveProcedure, "dich740.txt")
        Dim strFam As String = Path.Combine(objSDImport.DriveProcedure, "fam740.txt")
        File.WriteAllLines(strTel, {"RSSMRA80A01H501U;ROSSI;MARIO", "XX123;BIANCHI;LUCA", "01234567890;ALFA SRL;"})
        File.WriteAllLines(strFam, {"1234567890;NERI;ANNA", "VRDLGU85B02F205Z;VERDI;LUIGI"})

        ' The name "IMPTEL740" selects the GestImport740 folder and archive 001, as the asserted
        ' log line and archive path show.
        Dim objResult As RisultatoOperazione = objSDImport.ImportTelematico("IMPTEL740", strTel, strFam)

        ' Joining the log into the failure message shows why the import failed if the assertion
        ' trips.
        Assert.True(objResult.Esito, String.Join(vbLf, objResult.LogEsito.Cast(Of String)))
        Assert.Equal({"File telematico, riga 2: codice fiscale 'XX123' non valido",
                      "File familiari, riga 1: codice fiscale '1234567890' non valido",
                      "Record aggiunti all'archivio 001: 3"}, objResult.LogEsito.Cast(Of String).ToArray)
        ' The archive keeps accepted rows in input order, telematic rows before family rows: 2 + 1
        ' gives the count of 3 in the log.
        Assert.Equal({"RSSMRA80A01H501U;ROSSI;MARIO", "01234567890;ALFA SRL;", "VRDLGU85B02F205Z;VERDI;LUIGI"},
                     File.ReadAllLines(objSDImport.DriveProcedure & "/EVOL-STD/Evol/GestImport740/Archivi/Archivio001.txt"))
    End Sub

    <Fact>
    Public Sub ImportTelematico_NomeSconosciutoServerMancanteOFallitoDannoEsitoFalse()
        Dim objSDImport As SDImport = NuovoSDImport("telematico")
        Dim strTel As String = Path.Combine(objSDImport.DriveProcedure, "dich.txt")
        File.WriteAllLines(strTel, {"RSSMRA80A01H501U;ROSSI;MARIO"})

        ' An unsupported name fails with exactly one log line.
        Dim objResult As RisultatoOperazione = objSDImport.ImportTelematico("IMPTEL999", strTel)
        Assert.False(objResult.Esito)
        Assert.Equal({"L'import telematico IMPTEL999 non è gestito"}, objResult.LogEsito.Cast(Of String).ToArray)

        ' Server che termina con errore: file telematico inesistente
        objResult = objSDImport.ImportTelematico("IMPTEL750", strTel & ".manca")
        ' The server exits with code 1 on the missing input, and only the first log line is
        ' checked.
        Assert.False(objResult.Esito)
        Assert.Equal("Il server di conversione 'ItsConvSrv750.exe' è terminato con il codice 1", objResult.LogEsito(0))

        File.Delete(objSDImport.DriveProcedure & "/EVOL-STD/Evol/GestImport760/ItsConvSrv760.exe")
        objResult = objSDImport.ImportTelematico("IMPTEL760", strTel)
        Assert.False(objResult.Esito)
        ' The expected path uses backslashes, unlike the forward-slash path used to delete the
        ' executable.
        Assert.Equal({String.Format("Il server di conversione '{0}\EVOL-STD\Evol\GestImport760\ItsConvSrv760.exe' non è presente", objSDImport.DriveProcedure)}, objResult.LogEsito.Cast(Of String).ToArray)
    End Sub

End Class
