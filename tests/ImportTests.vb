' Test degli import in un AppDomain proprio: ImportAnagrafica e ImportImmobili.

Public Class ImportTests

    ' Scrive un file di prova nella cartella del drive e ne restituisce il percorso
    Private Function _File(ByVal strDrive As String, ByVal strNome As String, ByVal ParamArray astrRighe() As String) As String
        ' Files go into the test's own drive folder, which NuovoDrive copies fresh, so the same
        ' names can be reused across tests.
        Dim strFile As String = Path.Combine(strDrive, strNome)
        ' With no lines given, the file is written empty, as the empty-file test needs.
        File.WriteAllLines(strFile, astrRighe)
        Return strFile
    End Function

    Private Function _Info(ByVal strFile As String) As FileImportImmobili.InfoFile
        ' Only FileName is set. IsOk and Errors are read after ImportImmobili, so the import fills
        ' them in on this same object.
        Return New FileImportImmobili.InfoFile With {.FileName = strFile}
    End Function

    <Fact>
    Public Sub ImportAnagrafica_RestituisceISoggettiConIlCodiceCheIlTipoChiede()
        Dim objSDImport As SDImport = NuovoSDImport("importana")
        ' Fields are tax code; name; type; user; code; sections. The first record separates
        ' sections with commas, the second with spaces, and both are read, as the assertions show.
        Dim strFile As String = _File(objSDImport.DriveProcedure, "soggetti.txt",
                                      "RSSMRA80A01H501U;Rossi Mario;2;MARIO;R01;ANA,GEN,SEDE",
                                      "BNCLCU75B41F205X;Bianchi Lucia;1;LUCIA;B02;ANA GEN SEDE ATT SOC SOCI PART")

        ' With CodiceAutoNumerico, ids start at 1 and the code is eight zero-padded digits
        ' ("00000001"); the code field of the file is ignored.
        Dim objResult As RisultatoOperazioneImportAna = objSDImport.ImportAnagrafica("MARIO", strFile, SDImport.TipoCodAna.CodiceAutoNumerico)
        Assert.True(objResult.Esito, String.Join(vbLf, objResult.LogEsito.Cast(Of String)))
        Dim objRossi As DatiSoggetto = objResult.DatiSoggetto.Single(Function(s) s.CodiceFiscale = "RSSMRA80A01H501U")
        Assert.Equal({1, "00000001", "Rossi Mario", "MARIO", 2}, {objRossi.PK_NumIdAna, objRossi.CodiceAna, objRossi.RagSoc, objRossi.SubIns, objRossi.Tipo})
        Assert.True(objRossi.Qua_Ana AndAlso objRossi.Qua_DatiGen AndAlso objRossi.Qua_SedeP)
        Assert.False(objRossi.Qua_AttPrev OrElse objRossi.Qua_DatSoc OrElse objRossi.Qua_Soci OrElse objRossi.Qua_Part)
        ' Of the seven sections, the three present set their flags, and the four missing ones are
        ' listed in this order in Errore.
        Assert.Equal("Sezioni mancanti: ATT, SOC, SOCI, PART", objRossi.Errore)
        ' The second subject gets id 2, and since it lists all seven sections its Errore is empty,
        ' not Nothing.
        Assert.Equal("", objResult.DatiSoggetto.Single(Function(s) s.PK_NumIdAna = 2).Errore)

        ' The same file with CodicePresenteInTracciato takes the fifth field ("R01", "B02") as the
        ' code instead.
        objResult = objSDImport.ImportAnagrafica("MARIO", strFile, SDImport.TipoCodAna.CodicePresenteInTracciato)
        Assert.Equal({"B02", "R01"}, objResult.DatiSoggetto.Select(Function(s) s.CodiceAna).OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub ImportAnagrafica_FileSenzaSoggettiDaEsitoFalseColMessaggioDellImport()
        Dim objSDImport As SDImport = NuovoSDImport("importana")
        Dim objResult As RisultatoOperazioneImportAna = objSDImport.ImportAnagrafica("MARIO", _File(objSDImport.DriveProcedure, "vuoto.txt"), SDImport.TipoCodAna.CodiceAutoAlfanumerico)
        Assert.False(objResult.Esito)
        ' The log holds exactly one message, the import's own text for an empty file.
        Assert.Equal({"Dati da importare non presenti"}, objResult.LogEsito.Cast(Of String).ToArray)
        Assert.Empty(objResult.DatiSoggetto)
    End Sub

    <Fact>
    Public Sub ImportImmobili_RestituisceFabbricatiETerreniConProprietariEDetentori()
        Dim objSDImport As SDImport = NuovoSDImport("importimm")
        Dim strDrive As String = objSDImport.DriveProcedure
        ' Building 4 has two owners and one holder; parcel 9 has one owner and one holder. One
        ' owner of the building and the parcel's holder are not in the requested list.
        Dim objFile As New FileImportImmobili With {
            .FileNameFab = _Info(_File(strDrive, "fab.txt", "4;Appartamento")),
            .FileNamePosFab = _Info(_File(strDrive, "pfab.txt", "4;RSSMRA80A01H501U;Rossi Mario", "4;VRDGPP60C03L219Z;Verdi Giuseppe")),
            .FileNameDetFab = _Info(_File(strDrive, "dfab.txt", "4;BNCLCU75B41F205X;Bianchi Lucia")),
            .FileNameTer = _Info(_File(strDrive, "ter.txt", "9;Seminativo")),
            .FileNamePosTer = _Info(_File(strDrive, "pter.txt", "9;RSSMRA80A01H501U;Rossi Mario")),
            .FileNameDetTer = _Info(_File(strDrive, "dter.txt", "9;VRDGPP60C03L219Z;Verdi Giuseppe"))}

        ' Solo i soggetti richiesti
        Dim objResult As RisultatoOperazioneImportImm = objSDImport.ImportImmobili("MARIO", False, objFile, New List(Of String) From {"RSSMRA80A01H501U", "BNCLCU75B41F205X"})
        Assert.True(objResult.Esito, String.Join(vbLf, objResult.LogEsito.Cast(Of String)))
        Dim objFab As DatiImm = objResult.Fabbricati(4)
        Assert.True(objFab.Importato)
        Assert.Equal(1, objFab.IdImmobile)
        ' Only requested tax codes become DatiPos keys, so the unrequested co-owner of building 4
        ' is left out.
        Assert.Equal({"RSSMRA80A01H501U"}, objFab.DatiPos.Keys.ToArray)
        Assert.Equal("Rossi Mario", objFab.DatiPos("RSSMRA80A01H501U").DescrSoggetto)
        Assert.Equal("Bianchi Lucia", objFab.DatiDet("BNCLCU75B41F205X").DescrSoggetto)
        Dim objTer As DatiImm = objResult.Terreni(9)
        Assert.True(objTer.Importato AndAlso objTer.DatiPos("RSSMRA80A01H501U").Importato)
        ' The same subject gets one IdProprietario, shared by building and parcel.
        Assert.Equal(objFab.DatiPos("RSSMRA80A01H501U").IdProprietario, objTer.DatiPos("RSSMRA80A01H501U").IdProprietario)
        ' The parcel's only holder is not requested, so DatiDet is empty, not missing.
        Assert.Empty(objTer.DatiDet)
    End Sub

    <Fact>
    Public Sub ImportImmobili_FileCheNonPassaIlControlloEIlSoloNonOkConIRighiAllineati()
        Dim objSDImport As SDImport = NuovoSDImport("importimm")
        Dim strDrive As String = objSDImport.DriveProcedure
        Dim objFile As New FileImportImmobili With {
            .FileNameFab = _Info(_File(strDrive, "fab.txt", "1;Appartamento", "2;Box")),
            .FileNamePosFab = _Info(_File(strDrive, "pfab.txt", "1;RSSMRA80A01H501U;Rossi Mario", "3;BNCLCU75B41F205X;Bianchi Lucia", "2;manca il nome")),
            .FileNameTer = _Info(_File(strDrive, "ter.txt", "9;Seminativo"))}

        ' Files never set (holders, parcel owners) are not checked. The check covers the building,
        ' building-owner and parcel files.
        Dim objResult As RisultatoOperazioneImportImm = objSDImport.ImportImmobili("MARIO", False, objFile)
        Assert.False(objResult.Esito)
        ' A single file failing the check leaves the whole result without buildings, even though
        ' the building file itself is OK.
        Assert.Empty(objResult.Fabbricati)
        Assert.True(objFile.FileNameFab.IsOk AndAlso objFile.FileNameTer.IsOk)
        Assert.Null(objFile.FileNameFab.Errors)
        Assert.False(objFile.FileNamePosFab.IsOk)
        ' Row 2 names building 3, absent from the building file; row 3 has 2 fields where 3 are
        ' expected. Each entry starts with the row number padded to eight characters, and sorting
        ' makes the order irrelevant.
        Assert.Equal({"       2 (*) Rigo 2 - Immobile 3 assente nel file FileFab", "       3 (*) Rigo 3 - Campi attesi 3, trovati 2"},
                     objFile.FileNamePosFab.Errors.Cast(Of String).OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub ImportImmobili_ProprietariUnitiPerCodiceFiscaleEImportatiSoloColFabbricato()
        Dim objSDImport As SDImport = NuovoSDImport("importimm")
        Dim strDrive As String = objSDImport.DriveProcedure
        Dim objFile As New FileImportImmobili With {
            .FileNameFab = _Info(_File(strDrive, "fab.txt", "1;Appartamento", "2;")),
            .FileNamePosFab = _Info(_File(strDrive, "pfab.txt", "1;RSSMRA80A01H501U;Rossi Mario", "2;RSSMRA80A01H501U;Rossi Mario")),
            .FileNamePosFab730 = _Info(_File(strDrive, "pfab730.txt", "1;rssmra80a01h501u;Rossi Mario"))}

        Dim objResult As RisultatoOperazioneImportImm = objSDImport.ImportImmobili("MARIO", False, objFile)
        Assert.True(objResult.Esito, String.Join(vbLf, objResult.LogEsito.Cast(Of String)))
        Dim objPos As DatiPos = objResult.Fabbricati(1).DatiPos.Values.Single
        Assert.True(objPos.Importato)
        ' The merged owner of building 1 is one DatiPos carrying two DatiVar entries.
        Assert.Equal(2, objPos.DatiVar.Count)
        Assert.False(objResult.Fabbricati(2).Importato)
        ' Building 2 is not imported and gets IdImmobile -1. Its owner entry there is also not
        ' imported, although the same subject is imported for building 1.
        Assert.Equal(-1, objResult.Fabbricati(2).IdImmobile)
        Assert.False(objResult.Fabbricati(2).DatiPos("RSSMRA80A01H501U").Importato)
    End Sub

    <Fact>
    Public Sub ImportImmobili_MessaggioDopoLUltimoTrattinoEBloccanteColPrefissoAsterisco()
        Dim objSDImport As SDImport = NuovoSDImport("importimm")
        ' "Prato - pascolo" exercises the text after the last dash; "6;" exercises a missing
        ' description.
        Dim objFile As New FileImportImmobili With {.FileNameTer = _Info(_File(objSDImport.DriveProcedure, "ter.txt", "5;Prato - pascolo", "6;"))}

        Dim objResult As RisultatoOperazioneImportImm = objSDImport.ImportImmobili("MARIO", False, objFile)
        Dim objVar As DatiVarImm = objResult.Terreni(5).DatiVar.Single
        ' The message is "pascolo", non-blocking, with IdVariazione 1.
        Assert.Equal({"1", "pascolo", "False"}, {objVar.IdVariazione.ToString, objVar.Messaggio, objVar.IsBloccante.ToString})
        objVar = objResult.Terreni(6).DatiVar.Single
        ' IdVariazione continues across parcels (1, then 2). The missing description gives a
        ' blocking message.
        Assert.Equal({"2", "Descrizione mancante, immobile non importato", "True"}, {objVar.IdVariazione.ToString, objVar.Messaggio, objVar.IsBloccante.ToString})
    End Sub

End Class
