' Esempio: SDImportExample DRIVE COMANDO [argomenti]. Crea SDImport, imposta DriveProcedure
' (non per il comando drives), esegue il lavoro e stampa Esito, LogEsito e i dati del risultato.
Imports Its.SDImport.Base.Serv_UtilitySD

Module Program

    ''' <summary>
    ''' Main returns the process exit code. It returns 2 for the usage text or an unknown command,
    ''' and 1 when DriveProcedure is refused or Esito is False. It returns 0 only when the chosen
    ''' operation reports Esito True.
    ''' </summary>
    Function Main(ByVal aArgs() As String) As Integer
        ' With fewer than two arguments, no SDImport is created, because the drive and the command
        ' are both required.
        If aArgs.Length < 2 Then
            Console.WriteLine("Uso: SDImportExample DRIVE drives|procedure|utenti|creadb|cancelladb|aggiornadb SIGLA|importana SIGLA FILE TIPO|importimm SIGLA BONIFICA Chiave=file... [CODFIS...]|importtel NOME FILE [FILEFAM]|cancellasoggetti CODFIS...|visualizza TITOLO FILE [landscape]")
            Return 2
        End If

        Dim objSDImport As New SDImport
        ' The command is lowercased, so "CreaDB" and "creadb" match the same case. Everything
        ' after the command becomes aParametri. For example, "D: importana AB soggetti.txt 1"
        ' gives {"AB", "soggetti.txt", "1"}.
        Dim strComando As String = aArgs(1).ToLower
        Dim aParametri() As String = aArgs.Skip(2).ToArray

        ' Only the drives command runs without DriveProcedure, since it is the one that looks up
        ' the drives. Any exception from setting the drive ends the program with code 1.
        If strComando <> "drives" Then
            Try
                objSDImport.DriveProcedure = aArgs(0)
            Catch ex As Exception
                Console.WriteLine("DriveProcedure rifiutato: " & ex.Message)
                Return 1
            End Try
        End If

        ' Each handled case assigns objResult, and Case Else returns first, so it is never Nothing
        ' when Esito is read below.
        Dim objResult As RisultatoOperazione = Nothing
        ' Each case reads its parameters by position, in the order shown by the usage text.
        Select Case strComando
            Case "drives"
                Dim objDrive As RisultatoOperazioneDrive = objSDImport.RetDriveITSProcedure()
                objResult = objDrive
                For Each strDrive As String In objDrive.ElencoDrive
                    Console.WriteLine("Drive: " & strDrive)
                Next
            Case "procedure"
                Dim objProcedure As RisultatoOperazioneProcedure = objSDImport.RetITSProcedure()
                objResult = objProcedure
                For Each objProcedura As Procedura In objProcedure.Procedure
                    Console.WriteLine("Procedura: {0} {1} anno {2}", objProcedura.IdProcedura, objProcedura.NomePrecedura, objProcedura.Anno)
                Next
            Case "utenti"
                Dim objUtenti As RisultatoOperazioneUtentiAttivi = objSDImport.RetUtentiAttiviIntoProcedure()
                objResult = objUtenti
                ' UtentiAttivi can be Nothing. Each entry pairs a user (Key) with the tables that
                ' user holds open (Value).
                If objUtenti.UtentiAttivi IsNot Nothing Then
                    For Each objUtente In objUtenti.UtentiAttivi
                        Console.WriteLine("Utente attivo: {0} tabelle: {1}", objUtente.Key, String.Join(", ", objUtente.Value))
                    Next
                End If
            Case "creadb"
                objResult = objSDImport.CreaDatabase()
            Case "cancelladb"
                objResult = objSDImport.CancellaDatabase()
            Case "aggiornadb"
                objResult = objSDImport.AggiornaDatabase(aParametri(0))
            Case "importana"
                ' The third parameter is a number that is cast to TipoCodAna. For example, "1"
                ' becomes the enum member whose value is 1.
                Dim objAna As RisultatoOperazioneImportAna = objSDImport.ImportAnagrafica(aParametri(0), aParametri(1), CType(Convert.ToInt32(aParametri(2)), SDImport.TipoCodAna))
                objResult = objAna
                For Each objSoggetto As DatiSoggetto In objAna.DatiSoggetto
                    Console.WriteLine("Soggetto: {0} {1} {2} codice {3} tipo {4} subins {5} errore '{6}'", objSoggetto.PK_NumIdAna, objSoggetto.CodiceFiscale, objSoggetto.RagSoc, objSoggetto.CodiceAna, objSoggetto.Tipo, objSoggetto.SubIns, objSoggetto.Errore)
                Next
            Case "importimm"
                objResult = _ImportImmobili(objSDImport, aParametri)
            Case "importtel"
                ' The family file is optional and becomes "" when only NOME and FILE are given.
                objResult = objSDImport.ImportTelematico(aParametri(0), aParametri(1), If(aParametri.Length > 2, aParametri(2), ""))
            Case "cancellasoggetti"
                ' Every parameter after the command is passed as a codice fiscale.
                objResult = objSDImport.CancellaSoggetti(aParametri.ToList)
            Case "visualizza"
                ' "landscape" may appear anywhere among the parameters to set that flag. The third
                ' argument is always "" and the last is always True.
                objResult = objSDImport.LoadVisualizzatore(aParametri(0), aParametri(1), "", aParametri.Contains("landscape"), True)
            Case Else
                Console.WriteLine("Comando sconosciuto: " & strComando)
                Return 2
        End Select

        Console.WriteLine("Esito: " & objResult.Esito.ToString)
        For Each strRiga As String In objResult.LogEsito
            Console.WriteLine("LogEsito: " & strRiga)
        Next
        ' The exit code mirrors Esito.
        Return If(objResult.Esito, 0, 1)
    End Function

    ''' <summary>
    ''' importimm SIGLA BONIFICA Chiave=file... [CODFIS...], con le chiavi FileFab, FilePFab,
    ''' FilePFabUnico, FileDFab, FileTer, FilePTer, FilePTerUnico, FileDTer
    ''' </summary>
    Private Function _ImportImmobili(ByVal objSDImport As SDImport, ByVal aParametri() As String) As RisultatoOperazione
        ' The first two parameters are SIGLA and BONIFICA. Each later one is either Chiave=file or
        ' a bare codice fiscale.
        Dim objFile As New FileImportImmobili
        ' colSoggetti stays Nothing unless at least one codice fiscale is given, so ImportImmobili
        ' can tell "no filter" from a list.
        Dim colSoggetti As List(Of String) = Nothing
        For Each strParametro As String In aParametri.Skip(2)
            ' Split takes every '='. For "FileTer=a=b", aCoppia(1) is "a", and a parameter with no
            ' '=' at all is taken as a codice fiscale.
            Dim aCoppia() As String = strParametro.Split("="c)
            If aCoppia.Length = 1 Then
                If colSoggetti Is Nothing Then colSoggetti = New List(Of String)
                colSoggetti.Add(strParametro)
                Continue For
            End If
            Dim objInfo As New FileImportImmobili.InfoFile With {.FileName = aCoppia(1)}
            ' A key not in this list is ignored, and its file is simply not imported.
            Select Case aCoppia(0)
                Case "FileFab" : objFile.FileNameFab = objInfo
                Case "FilePFab" : objFile.FileNamePosFab = objInfo
                Case "FilePFabUnico" : objFile.FileNamePosFab730 = objInfo
                Case "FileDFab" : objFile.FileNameDetFab = objInfo
                Case "FileTer" : objFile.FileNameTer = objInfo
                Case "FilePTer" : objFile.FileNamePosTer = objInfo
                Case "FilePTerUnico" : objFile.FileNamePosTer730 = objInfo
                Case "FileDTer" : objFile.FileNameDetTer = objInfo
            End Select
        Next

        ' BONIFICA goes through Convert.ToBoolean, so it must read True or False in any letter
        ' case; other text throws.
        Dim objImm As RisultatoOperazioneImportImm = objSDImport.ImportImmobili(aParametri(0), Convert.ToBoolean(aParametri(1)), objFile, colSoggetti)
        _StampaImmobili("Fabbricato", objImm.Fabbricati)
        _StampaImmobili("Terreno", objImm.Terreni)
        ' The eight file slots are checked in a fixed order. A slot is skipped when it was not set
        ' on the command line or when it reports no Errors.
        If objImm.FileImport IsNot Nothing Then
            For Each objInfo As FileImportImmobili.InfoFile In {objFile.FileNameFab, objFile.FileNamePosFab, objFile.FileNamePosFab730, objFile.FileNameDetFab, objFile.FileNameTer, objFile.FileNamePosTer, objFile.FileNamePosTer730, objFile.FileNameDetTer}
                If objInfo IsNot Nothing AndAlso objInfo.Errors IsNot Nothing Then
                    Console.WriteLine("File {0} IsOk {1}", objInfo.FileName, objInfo.IsOk)
                    For Each strErrore As String In objInfo.Errors
                        Console.WriteLine("  errore: " & strErrore)
                    Next
                End If
            Next
        End If
        Return objImm
    End Function

    ''' <summary>
    ''' For each immobile keyed in the dictionary, this prints the immobile's own variations and
    ''' then each owner and each holder with their variations. The nesting is shown by two or four
    ''' spaces of indent.
    ''' </summary>
    Private Sub _StampaImmobili(ByVal strTipo As String, ByVal colImmobili As Dictionary(Of Integer, DatiImm))
        For Each objImm In colImmobili
            Console.WriteLine("{0} {1}: importato {2} nuovo id {3}", strTipo, objImm.Key, objImm.Value.Importato, objImm.Value.IdImmobile)
            _StampaVariazioni("  ", objImm.Value.DatiVar)
            For Each objPos As DatiPos In objImm.Value.DatiPos.Values
                Console.WriteLine("  Proprietario {0} {1} id {2} importato {3}", objPos.CodFiscale, objPos.DescrSoggetto, objPos.IdProprietario, objPos.Importato)
                _StampaVariazioni("    ", objPos.DatiVar)
            Next
            For Each objDet As DatiDet In objImm.Value.DatiDet.Values
                Console.WriteLine("  Detentore {0} {1} id {2} importato {3}", objDet.CodFiscale, objDet.DescrSoggetto, objDet.IdDetentore, objDet.Importato)
                _StampaVariazioni("    ", objDet.DatiVar)
            Next
        Next
    End Sub

    ''' <summary>
    ''' strRientro sets the indent. Blocking variations get the "(bloccante)" suffix.
    ''' </summary>
    Private Sub _StampaVariazioni(ByVal strRientro As String, ByVal colVar As List(Of DatiVarImm))
        For Each objVar As DatiVarImm In colVar
            Console.WriteLine("{0}rigo {1}: {2}{3}", strRientro, objVar.IdVariazione, objVar.Messaggio, If(objVar.IsBloccante, " (bloccante)", ""))
        Next
    End Sub

End Module
