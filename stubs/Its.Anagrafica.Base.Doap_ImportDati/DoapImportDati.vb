' Stand-in della procedura Anagrafica: import dei soggetti (DoapImportDati.ElabStart).
Imports Its.Framework.Base.Serv_DefBase

''' <summary>
''' Importa il file dei soggetti: un soggetto per riga, con i campi nell'ordine del tracciato
''' Soggetti.txt della cartella dei tracciati di Omnibus (CodiceFiscale;RagSoc;Tipo;SubIns;CodiceAna;Sezioni)
''' </summary>
Public Class DoapImportDati

    ' Sezioni del tracciato e flag Qua_ corrispondente
    Private Shared ReadOnly _aSezioni(,) As String = {{"ANA", "Qua_Ana"}, {"GEN", "Qua_DatiGen"}, {"SEDE", "Qua_SedeP"}, {"ATT", "Qua_AttPrev"}, {"SOC", "Qua_DatSoc"}, {"SOCI", "Qua_Soci"}, {"PART", "Qua_Part"}}

    ''' <summary>
    ''' Restituisce una Hashtable per soggetto (chiave PK_NumIdAna); "OMN-ANA" con l'errore se il file è vuoto
    ''' </summary>
    Public Function ElabStart(ByVal objds As DataSetBase, ByVal strTesto As String, ByVal hashArgs As Hashtable) As Hashtable
        Dim astrCampi() As String = File.ReadAllLines(Path.Combine(CStr(hashArgs("PathTracciati")), "Soggetti.txt"))(0).Split(";"c)
        Dim intTipoCod As Integer = Convert.ToInt32(hashArgs("TIPO_COD_ANA"))
        Dim hashResult As New Hashtable
        Dim intRigo As Integer = 0

        For Each strRiga As String In File.ReadAllLines(CStr(hashArgs("PathFile")))
            intRigo += 1
            If strRiga.Trim = "" Then Continue For
            Dim astrValori() As String = strRiga.Split(";"c)
            If astrValori.Length <> astrCampi.Length Then
                Throw New FormatException(String.Format("Rigo {0}: attesi {1} campi, trovati {2}", intRigo, astrCampi.Length, astrValori.Length))
            End If
            Dim hashCampi As New Hashtable
            For intCampo As Integer = 0 To astrCampi.Length - 1
                hashCampi(astrCampi(intCampo)) = astrValori(intCampo).Trim
            Next

            Dim intIdAna As Integer = hashResult.Count + 1
            Dim hashSoggetto As New Hashtable
            hashSoggetto("PK_NumIdAna") = intIdAna
            Select Case intTipoCod
                Case 0 : hashSoggetto("CodiceAna") = _Base36(intIdAna).PadLeft(8, "0"c)
                Case 1 : hashSoggetto("CodiceAna") = intIdAna.ToString("00000000")
                Case Else : hashSoggetto("CodiceAna") = hashCampi("CodiceAna")
            End Select
            hashSoggetto("CodiceFiscale") = hashCampi("CodiceFiscale")
            hashSoggetto("RagSoc") = hashCampi("RagSoc")
            hashSoggetto("SubIns") = hashCampi("SubIns")
            hashSoggetto("Tipo") = Convert.ToInt32(hashCampi("Tipo"))

            ' Flag delle sezioni presenti, errore con quelle mancanti
            Dim astrPresenti() As String = CStr(hashCampi("Sezioni")).ToUpper.Split({","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim colMancanti As New List(Of String)
            For intSez As Integer = 0 To _aSezioni.GetLength(0) - 1
                Dim bolPresente As Boolean = Array.IndexOf(astrPresenti, _aSezioni(intSez, 0)) >= 0
                hashSoggetto(_aSezioni(intSez, 1)) = bolPresente
                If bolPresente = False Then colMancanti.Add(_aSezioni(intSez, 0))
            Next
            hashSoggetto("Errore") = If(colMancanti.Count = 0, "", "Sezioni mancanti: " & String.Join(", ", colMancanti))
            hashResult.Add(intIdAna, hashSoggetto)
        Next

        If hashResult.Count = 0 Then
            Dim hashErrore As New Hashtable
            hashErrore("Errore") = "Dati da importare non presenti"
            hashResult.Add("OMN-ANA", hashErrore)
        End If
        Return hashResult
    End Function

    ' Numero in base 36 (0-9, A-Z)
    Private Shared Function _Base36(ByVal intNumero As Integer) As String
        Dim strCodice As String = ""
        Do
            strCodice = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"(intNumero Mod 36) & strCodice
            intNumero \= 36
        Loop While intNumero > 0
        Return strCodice
    End Function

End Class
