' Stand-in della procedura Immobili: import dei file catastali (GestImportSpool.ImportDatiDaSpoolICI).

''' <summary>
''' Importa fabbricati e terreni con proprietari e detentori e scrive l'esito come XML X025ImportError.
''' Tracciati: immobile "id;descrizione"; proprietario o detentore "id immobile;codice fiscale;nominativo".
''' </summary>
Public Class GestImportSpool

    ' Chiave del file, tipo errore X025 e chiave del file degli immobili a cui si riferisce (vuota per gli immobili)
    Private Shared ReadOnly _aFile(,) As String = {
        {"FileFab", "D", ""}, {"FilePFab", "E", "FileFab"}, {"FilePFabUnico", "F", "FileFab"}, {"FileDFab", "H", "FileFab"},
        {"FileTer", "A", ""}, {"FilePTer", "B", "FileTer"}, {"FilePTerUnico", "C", "FileTer"}, {"FileDTer", "G", "FileTer"}}

    Private _dtErrori As DataTable
    ' Id immobile -> nuovo id (0 se non importato), per file degli immobili; il controllo mette gli id
    Private _hashImmobili As New Dictionary(Of String, Dictionary(Of Integer, Integer))
    ' Codice fiscale -> id del soggetto
    Private _hashSoggetti As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Controlla i file; se sono corretti importa le righe. Restituisce SDFileXml e SDControlloFiles.
    ''' </summary>
    Public Function ImportDatiDaSpoolICI(ByVal strSigla As String, ByVal strPathAnagrafica As String, ByVal hashFiles As Hashtable, ByVal hashArgsSD As Hashtable) As Hashtable
        _dtErrori = _NuovaTabella()
        Dim colSoggetti As List(Of String) = CType(hashArgsSD("SDSoggetti"), List(Of String))

        ' Controllo dei file: tracciato e immobili presenti
        For intFile As Integer = 0 To _aFile.GetLength(0) - 1
            _ElaboraFile(hashFiles, intFile, False, Nothing)
        Next
        Dim bolControlloFiles As Boolean = _dtErrori.Rows.Count > 0

        If bolControlloFiles = False Then
            For intFile As Integer = 0 To _aFile.GetLength(0) - 1
                _ElaboraFile(hashFiles, intFile, True, colSoggetti)
            Next
        End If

        ' File dell'esito nella cartella temporanea, uno per sigla
        Dim strFileXml As String = Path.Combine(Path.GetTempPath, String.Format("X025ImportError_{0}.xml", strSigla))
        _dtErrori.DataSet.WriteXml(strFileXml)
        Dim hashResult As New Hashtable
        hashResult("SDFileXml") = strFileXml
        hashResult("SDControlloFiles") = bolControlloFiles
        Return hashResult
    End Function

    ' Legge un file: nel controllo scrive solo le righe errate, nell'import una riga per rigo
    Private Sub _ElaboraFile(ByVal hashFiles As Hashtable, ByVal intFile As Integer, ByVal bolImport As Boolean, ByVal colSoggetti As List(Of String))
        Dim strChiave As String = _aFile(intFile, 0)
        Dim strTipo As String = _aFile(intFile, 1)
        Dim strFileImm As String = _aFile(intFile, 2)
        If hashFiles.ContainsKey(strChiave) = False Then Return
        Dim bolImmobili As Boolean = strFileImm = ""
        If bolImmobili AndAlso bolImport = False Then _hashImmobili(strChiave) = New Dictionary(Of Integer, Integer)
        Dim intNuovoId As Integer = 0
        Dim intRigo As Integer = 0

        For Each strRiga As String In File.ReadAllLines(CStr(hashFiles(strChiave)))
            intRigo += 1
            If strRiga.Trim = "" Then Continue For
            Dim astrCampi() As String = strRiga.Split(";"c)
            Dim intIdImm As Integer = 0
            Dim bolIdOk As Boolean = Integer.TryParse(astrCampi(0), intIdImm) AndAlso intIdImm > 0

            If bolImport = False Then
                ' Controllo del tracciato
                Dim strErrore As String = ""
                If astrCampi.Length <> If(bolImmobili, 2, 3) Then
                    strErrore = String.Format("Campi attesi {0}, trovati {1}", If(bolImmobili, 2, 3), astrCampi.Length)
                ElseIf bolIdOk = False Then
                    strErrore = String.Format("Id immobile '{0}' non valido", astrCampi(0))
                ElseIf bolImmobili = False AndAlso astrCampi(1).Trim = "" Then
                    strErrore = "Codice fiscale mancante"
                ElseIf bolImmobili = False AndAlso (_hashImmobili.ContainsKey(strFileImm) = False OrElse _hashImmobili(strFileImm).ContainsKey(intIdImm) = False) Then
                    strErrore = String.Format("Immobile {0} assente nel file {1}", intIdImm, strFileImm)
                ElseIf bolImmobili Then
                    _hashImmobili(strChiave)(intIdImm) = 0
                End If
                If strErrore <> "" Then
                    _AggiungiRiga(strTipo, strChiave, intRigo, String.Format("(*) Rigo {0} - {1}", intRigo, strErrore), If(bolIdOk, intIdImm, 0), 0, False, "", "", 0)
                End If

            ElseIf bolImmobili Then
                ' Immobile: importato se ha la descrizione, con un nuovo id
                If astrCampi(1).Trim <> "" Then
                    intNuovoId += 1
                    _hashImmobili(strChiave)(intIdImm) = intNuovoId
                    _AggiungiRiga(strTipo, strChiave, intRigo, String.Format("Rigo {0} - Immobile importato: {1}", intRigo, astrCampi(1).Trim), intIdImm, intNuovoId, True, "", "", 0)
                Else
                    _AggiungiRiga(strTipo, strChiave, intRigo, String.Format("(*) Rigo {0} - Descrizione mancante, immobile non importato", intRigo), intIdImm, 0, False, "", "", 0)
                End If

            Else
                ' Proprietario o detentore: solo i soggetti richiesti, importato se ha il nominativo
                Dim strCodFis As String = Left(astrCampi(1).Trim.ToUpper, 16)
                If colSoggetti IsNot Nothing AndAlso colSoggetti.Contains(strCodFis) = False Then Continue For
                If _hashSoggetti.ContainsKey(strCodFis) = False Then _hashSoggetti(strCodFis) = _hashSoggetti.Count + 1
                Dim strNome As String = Left(astrCampi(2).Trim, 60)
                Dim strMessaggio As String = If(strNome <> "", "Rigo {0} - Soggetto importato", "(*) Rigo {0} - Nominativo mancante, soggetto non importato")
                _AggiungiRiga(strTipo, strChiave, intRigo, String.Format(strMessaggio, intRigo), intIdImm, _hashImmobili(strFileImm)(intIdImm), strNome <> "", strCodFis, strNome, _hashSoggetti(strCodFis))
            End If
        Next
    End Sub

    Private Sub _AggiungiRiga(ByVal strTipo As String, ByVal strDescrTipo As String, ByVal intRigo As Integer, ByVal strErrore As String, ByVal intIdImm As Integer, ByVal intIdImmN As Integer, ByVal bolImport As Boolean, ByVal strCodFis As String, ByVal strNome As String, ByVal intIdSoggetto As Integer)
        _dtErrori.Rows.Add(_dtErrori.Rows.Count + 1, strTipo, strDescrTipo, intRigo, strErrore,
                           If(intIdImm = 0, DBNull.Value, CObj(intIdImm)), If(intIdImmN = 0, DBNull.Value, CObj(intIdImmN)), bolImport,
                           If(strCodFis = "", DBNull.Value, CObj(strCodFis)), If(strNome = "", DBNull.Value, CObj(strNome)), If(intIdSoggetto = 0, DBNull.Value, CObj(intIdSoggetto)))
    End Sub

    ' Tabella con la forma di dsX025ImportError.X025ImportError
    Private Shared Function _NuovaTabella() As DataTable
        Dim objds As New DataSet("dsX025ImportError")
        Dim dt As DataTable = objds.Tables.Add("X025ImportError")
        dt.Columns.Add("PK_NumErr", GetType(Integer))
        dt.Columns.Add("X025_TipoErr", GetType(String))
        dt.Columns.Add("X025_DescrTipo", GetType(String))
        dt.Columns.Add("X025_NumRigoFile", GetType(Integer))
        dt.Columns.Add("X025_Errore", GetType(String))
        dt.Columns.Add("X025_NumIdImm", GetType(Integer))
        dt.Columns.Add("X025_NumIdImmN", GetType(Integer))
        dt.Columns.Add("X025_ImportImm", GetType(Boolean))
        dt.Columns.Add("X025_CodFis", GetType(String))
        dt.Columns.Add("X025_DescrSoggetto", GetType(String))
        dt.Columns.Add("X025_NumIdSoggetto", GetType(Integer))
        Return dt
    End Function

End Class
