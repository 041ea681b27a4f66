' Test di CancellaSoggetti: immobili e soggetti in MariaDB, poi gli archivi dei server di conversione.
Imports System.Data
Imports Its.Framework.Base.Acda_Accesso

''' <summary>
''' Each test builds its own database and archive contents with _NuovoSDImportConSoggetti, then
''' deletes subjects with CancellaSoggetti and checks both MariaDB and the archive files of the
''' three conversion servers.
''' </summary>
Public Class CancellaSoggettiTests

    ''' <summary>
    ''' These two codes are used in the database rows and also as the first field of each archive
    ''' record. One constant therefore drives both the MariaDB checks and the archive-file checks.
    ''' </summary>
    Private Const _strRossi As String = "RSSMRA80A01H501U"
    Private Const _strBianchi As String = "BNCLGU70B02F205X"

    ''' <summary>
    ''' Drive nuovo con i database creati: ROSSI (soggetto 1) possiede da solo il terreno 1 e il
    ''' fabbricato 1, con BIANCHI (soggetto 2) il terreno 2, e detiene da solo il terreno 3; il
    ''' fabbricato 2 è di BIANCHI e detenuto da ROSSI. Gli archivi dei tre server hanno un record
    ''' per soggetto.
    ''' </summary>
    Private Function _NuovoSDImportConSoggetti() As SDImport
        Dim objSDImport As SDImport = NuovoSDImport("cancellasoggetti")
        ' Dropping all six databases first makes CreaDatabase build them from scratch. Otherwise
        ' rows left by an earlier test could clash with the fixed ids inserted below.
        For Each strDb As String In {"ITANAGRATAB", "ITANAGRAARC", "ITBD2004TAB", "ITIMMOBILITAB", "ITIMMOBILIARC", "ITIMMOBILITMP"}
            If AcdaDataBase.ExistDataBase(strDb) Then AcdaDataBase.DropDataBase(strDb)
        Next
        Assert.True(objSDImport.CreaDatabase().Esito)

        Dim objComandi As New ComandiDB
        ' Parcel 2 has two ownership rows (owners 1 and 2), so it must survive when subject 1 is
        ' deleted. Parcels 1 and 3 and building 1 link only to subject 1. Building 2 is owned by
        ' subject 2 and only held by subject 1, so only its holder row should go.
        For Each strSql As String In {
                "INSERT INTO ITANAGRAARC.A001DatiAnagrafica (PK_NumIdAna, A001_CodFis) VALUES (1, 'RSSMRA80A01H501U'), (2, 'BNCLGU70B02F205X')",
                "INSERT INTO ITIMMOBILIARC.A001Proprietari (PK_NumIdProprietario, A001_NumIdAna) VALUES (1, 1), (2, 2)",
                "INSERT INTO ITIMMOBILIARC.A050Detentori (PK_NumIdDetentore, A050_NumIdAna) VALUES (1, 1)",
                "INSERT INTO ITIMMOBILIARC.A010Terreni (PK_NumId) VALUES (1), (2), (3)",
                "INSERT INTO ITIMMOBILIARC.A002PossessoTerreni (PK_NumId, PK_NumIdProprietario) VALUES (1, 1), (2, 1), (2, 2)",
                "INSERT INTO ITIMMOBILIARC.A030DetentoriTerreni (PK_NumId, PK_NumIdDetentore) VALUES (3, 1)",
                "INSERT INTO ITIMMOBILIARC.A020Fabbricati (PK_NumId) VALUES (1), (2)",
                "INSERT INTO ITIMMOBILIARC.A004PossessoFabbricati (PK_NumId, PK_NumIdProprietario) VALUES (1, 1), (2, 2)",
                "INSERT INTO ITIMMOBILIARC.A040DetentoriFabbricati (PK_NumId, PK_NumIdDetentore) VALUES (2, 1)"}
            ' Each statement runs on "master" and names its tables as database.table, so one
            ' connection fills tables in several databases.
            objComandi.EseguiCommand("master", strSql)
        Next

        For Each strServer As String In {"740", "750", "760"}
            ' One archive per conversion server (740, 750 and 760) sits under the drive's
            ' GestImport folders. Each holds one semicolon record per subject, with the tax code
            ' as the first field.
            Dim strArchivi As String = Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", "Evol", "GestImport" & strServer, "Archivi")
            Directory.CreateDirectory(strArchivi)
            File.WriteAllLines(Path.Combine(strArchivi, "Archivio001.txt"), {_strRossi & ";ROSSI;MARIO", _strBianchi & ";BIANCHI;LUIGI"})
        Next
        Return objSDImport
    End Function

    ''' <summary>
    ''' Righe di una tabella di prova, come "colonna1-colonna2..." in ordine
    ''' </summary>
    Private Function _Righe(ByVal strTabella As String) As String()
        ' Only the first two columns of each row are joined. A NULL second column becomes an empty
        ' string, so a row with only its key set reads as "2-". Sorting the strings makes the
        ' comparison independent of the query's row order.
        Return New ComandiDB().EseguiAggregazione("master", "SELECT * FROM " & strTabella).Tables(0).Rows.Cast(Of DataRow) _
            .Select(Function(r) String.Join("-", r.ItemArray.Take(2).Select(Function(v) Convert.ToString(v)))).OrderBy(Function(s) s).ToArray
    End Function

    <Fact>
    Public Sub CancellaSoggetti_TieneGliImmobiliConAltriSoggettiECancellaIlRestoAncheNegliArchivi()
        Dim objSDImport As SDImport = _NuovoSDImportConSoggetti()

        Dim objResult As RisultatoOperazione = objSDImport.CancellaSoggetti(New List(Of String) From {_strRossi})

        Assert.True(objResult.Esito, String.Join(vbLf, objResult.LogEsito.Cast(Of String)))
        ' After subject 1 is deleted, only subject 2 is left. Parcel 2 keeps just its ownership
        ' row by owner 2 ("2-2"), while building 2 survives without its holder row.
        Assert.Equal({"2-"}, _Righe("ITANAGRAARC.A001DatiAnagrafica"))
        Assert.Equal({"2-2"}, _Righe("ITIMMOBILIARC.A001Proprietari"))
        Assert.Empty(_Righe("ITIMMOBILIARC.A050Detentori"))
        Assert.Equal({"2-"}, _Righe("ITIMMOBILIARC.A010Terreni"))
        Assert.Equal({"2-2"}, _Righe("ITIMMOBILIARC.A002PossessoTerreni"))
        Assert.Empty(_Righe("ITIMMOBILIARC.A030DetentoriTerreni"))
        Assert.Equal({"2-"}, _Righe("ITIMMOBILIARC.A020Fabbricati"))
        Assert.Equal({"2-2"}, _Righe("ITIMMOBILIARC.A004PossessoFabbricati"))
        Assert.Empty(_Righe("ITIMMOBILIARC.A040DetentoriFabbricati"))
        For Each strServer As String In {"740", "750", "760"}
            ' All three server archives must keep only the record of _strBianchi, so the deletion
            ' has to reach every server, not just the first.
            Assert.Equal({_strBianchi & ";BIANCHI;LUIGI"}, File.ReadAllLines(Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", "Evol", "GestImport" & strServer, "Archivi", "Archivio001.txt")))
        Next
    End Sub

    <Fact>
    Public Sub CancellaSoggetti_UnElencoVuotoDaEsitoFalseENonCancellaNulla()
        Dim objSDImport As SDImport = _NuovoSDImportConSoggetti()

        ' An empty list gives Esito False. The counts below equal the setup (2 subjects, 3
        ' parcels, 3 ownership rows, 2 archive records), which shows nothing was removed in either
        ' store.
        Dim objResult As RisultatoOperazione = objSDImport.CancellaSoggetti(New List(Of String))

        Assert.False(objResult.Esito)
        Assert.Equal(2, _Righe("ITANAGRAARC.A001DatiAnagrafica").Length)
        Assert.Equal(3, _Righe("ITIMMOBILIARC.A010Terreni").Length)
        Assert.Equal(3, _Righe("ITIMMOBILIARC.A002PossessoTerreni").Length)
        Assert.Equal(2, File.ReadAllLines(Path.Combine(objSDImport.DriveProcedure, "EVOL-STD", "Evol", "GestImport740", "Archivi", "Archivio001.txt")).Length)
    End Sub

End Class
