' Stand-in del server di conversione della suite (ItsConvSrv740/750/760.exe): importa un file telematico
' (e uno dei familiari) nel suo archivio, o ne toglie i record dei codici fiscali dati.
' Argomenti: -tel FILE -arc NUMERO -prg PERCORSO -ana CARTELLA -fam FILE -codfis FILE -out FILE.
' L'archivio è <prg>\Archivio<arc>.txt, con prg relativo alla cartella di lavoro (quella del server).
Imports System.Text.RegularExpressions

Module ItsConvSrv

    Function Main(ByVal aArgs() As String) As Integer
        ' Argomenti a coppie nome valore
        Dim dicArg As New Dictionary(Of String, String)
        For intI As Integer = 0 To aArgs.Length - 2 Step 2
            dicArg(aArgs(intI).ToLower) = aArgs(intI + 1)
        Next
        Dim strNumArchivio As String = _Argomento(dicArg, "-arc")
        Dim colEsito As New List(Of String)
        Dim intEsito As Integer = 0

        Try
            Dim strPathPrg As String = _Argomento(dicArg, "-prg")
            If strPathPrg <> "" Then
                Directory.CreateDirectory(strPathPrg)
            End If
            Dim strArchivio As String = Path.Combine(strPathPrg, "Archivio" & strNumArchivio & ".txt")
            Dim colArchivio As New List(Of String)
            If File.Exists(strArchivio) Then
                colArchivio.AddRange(File.ReadAllLines(strArchivio))
            End If

            If _Argomento(dicArg, "-codfis") <> "" Then
                ' Cancellazione: tolgo i record dei codici fiscali dati
                Dim colCodFis As New HashSet(Of String)(File.ReadAllLines(_Argomento(dicArg, "-codfis")).Select(Function(s) s.Trim.ToUpper))
                Dim colRimossi As List(Of String) = colArchivio.Where(Function(s) colCodFis.Contains(_CodFis(s))).ToList
                For Each strRecord As String In colRimossi
                    colEsito.Add(String.Format("Rimosso dall'archivio {0}: {1}", strNumArchivio, strRecord))
                Next
                colEsito.Add(String.Format("Record rimossi dall'archivio {0}: {1}", strNumArchivio, colRimossi.Count))
                File.WriteAllLines(strArchivio, colArchivio.Where(Function(s) colCodFis.Contains(_CodFis(s)) = False).ToArray)
            Else
                ' Importazione: file telematico e, se dato, file dei familiari
                Dim intAggiunti As Integer = 0
                For Each strTipo As String In {"telematico", "familiari"}
                    Dim strFile As String = _Argomento(dicArg, If(strTipo = "telematico", "-tel", "-fam"))
                    If strFile = "" AndAlso strTipo = "familiari" Then
                        Continue For
                    End If
                    If File.Exists(strFile) = False Then
                        Throw New FileNotFoundException(String.Format("Il file {0} '{1}' non esiste", strTipo, strFile))
                    End If
                    Dim astrRighe() As String = File.ReadAllLines(strFile)
                    For intRiga As Integer = 1 To astrRighe.Length
                        Dim strCodFis As String = _CodFis(astrRighe(intRiga - 1))
                        If astrRighe(intRiga - 1).Trim = "" Then
                            Continue For
                        ElseIf Regex.IsMatch(strCodFis, "^([A-Z0-9]{16}|[0-9]{11})$") Then
                            colArchivio.Add(astrRighe(intRiga - 1))
                            intAggiunti += 1
                        Else
                            colEsito.Add(String.Format("File {0}, riga {1}: codice fiscale '{2}' non valido", strTipo, intRiga, strCodFis))
                        End If
                    Next
                Next
                colEsito.Add(String.Format("Record aggiunti all'archivio {0}: {1}", strNumArchivio, intAggiunti))
                File.WriteAllLines(strArchivio, colArchivio.ToArray)
            End If
        Catch ex As Exception
            colEsito.Add(ex.Message)
            Console.Error.WriteLine(ex.Message)
            intEsito = 1
        End Try

        If _Argomento(dicArg, "-out") <> "" Then
            File.WriteAllLines(_Argomento(dicArg, "-out"), colEsito.ToArray)
        End If
        Return intEsito
    End Function

    ' Valore di un argomento, "" se manca
    Private Function _Argomento(ByVal dicArg As Dictionary(Of String, String), ByVal strNome As String) As String
        Return If(dicArg.ContainsKey(strNome), dicArg(strNome), "")
    End Function

    ' Codice fiscale di un record: il primo campo
    Private Function _CodFis(ByVal strRecord As String) As String
        Return strRecord.Split(";"c)(0).Trim.ToUpper
    End Function

End Module
