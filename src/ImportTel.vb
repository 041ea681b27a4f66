Option Explicit On
Imports System.IO

''' <summary>
''' Esecuzione dei server di conversione delle importazioni telematiche. Come SHRUtenti, contiene
''' solo funzioni condivise e non conserva stato tra le chiamate.
''' </summary>
Friend Class ImportTel

    ''' <summary>
    ''' Privato, così la classe non può essere istanziata.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Avvia il server di conversione della cartella indicata, ne attende la fine e restituisce il
    ''' percorso del file di esito scritto dal server. I codici fiscali, quando dati, passano per un
    ''' file con un codice per riga. Un server mancante o un'esecuzione fallita mettono Esito a False
    ''' con il messaggio in LogEsito.
    ''' </summary>
    ''' <returns>Percorso del file di esito, "" quando il server non è stato eseguito</returns>
    Friend Shared Function RunServer_Exe(ByRef objResult As RisultatoOperazione, _
                                         ByVal strPathServer As String, _
                                         ByVal strNameServer As String, _
                                         ByVal strFileTel As String, _
                                         ByVal strNumArchivio As String, _
                                         ByVal strPathPrg As String, _
                                         ByVal strPathAnagrafica As String, _
                                         ByVal strFileFam As String, _
                                         ByVal colCodFis As List(Of String)) As String

        Dim strFileServer As String = String.Format("{0}\{1}", strPathServer, strNameServer)
        If File.Exists(strFileServer) = False Then
            objResult.Esito = False
            objResult.LogEsito.Add(String.Format("Il server di conversione '{0}' non è presente", strFileServer))
            Return ""
        End If

        ' File di esito scritto dal server e, se servono, file dei codici fiscali
        Dim strFileEsito As String = Path.GetTempFileName()
        Dim strFileCodFis As String = ""
        If colCodFis IsNot Nothing Then
            strFileCodFis = Path.GetTempFileName()
            File.WriteAllLines(strFileCodFis, colCodFis.ToArray)
        End If

        Dim strArgomenti As String = String.Format("-tel ""{0}"" -arc ""{1}"" -prg ""{2}"" -ana ""{3}"" -fam ""{4}"" -codfis ""{5}"" -out ""{6}""", _
                                                   strFileTel, strNumArchivio, strPathPrg, strPathAnagrafica, strFileFam, strFileCodFis, strFileEsito)
        Try
            Using objProcesso As New Process()
                objProcesso.StartInfo.FileName = strFileServer
                objProcesso.StartInfo.Arguments = strArgomenti
                objProcesso.StartInfo.WorkingDirectory = strPathServer
                objProcesso.StartInfo.UseShellExecute = False
                objProcesso.Start()
                objProcesso.WaitForExit()

                If objProcesso.ExitCode <> 0 Then
                    objResult.Esito = False
                    objResult.LogEsito.Add(String.Format("Il server di conversione '{0}' è terminato con il codice {1}", strNameServer, objProcesso.ExitCode))
                End If
            End Using
        Catch ex As Exception
            objResult.Esito = False
            objResult.LogEsito.AddRange(Its.Framework.Base.Serv_Eccezioni.GestoreEccezioni.DettaglioEccezione(ex).Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            Return ""
        Finally
            If String.IsNullOrEmpty(strFileCodFis) = False Then
                File.Delete(strFileCodFis)
            End If
        End Try

        Return strFileEsito
    End Function

End Class '[Class ImportTel]
