' Stand-in del componente di aggiornamento (S553) della procedura Anagrafica: AggiornaDatabase lo
' chiama a ogni passo di aggiornamento, nella transazione del passo.
Imports System.Data

Public Class AggiornamentoDatabase

    ''' <summary>
    ''' Registra in ITANAGRATAB.A990Aggiornamenti, nella transazione del chiamante, che il passo
    ''' strVersione è stato eseguito per l'utente. bolInterattivo: messaggi all'utente (qui nessuno).
    ''' </summary>
    Public Sub Aggiorna(ByVal strSiglaUtente As String, ByVal strVersione As String, ByVal objConnessione As IDbConnection, ByVal objTransazione As IDbTransaction, ByVal bolInterattivo As Boolean)
        Using objComando As IDbCommand = objConnessione.CreateCommand
            objComando.Transaction = objTransazione
            objComando.CommandText = "INSERT INTO `ITANAGRATAB`.`A990Aggiornamenti` (A990_Versione, A990_SiglaUtente, A990_Data) VALUES (@Versione, @SiglaUtente, NOW())"
            For Each aValore As String() In {New String() {"@Versione", strVersione}, New String() {"@SiglaUtente", strSiglaUtente}}
                Dim objParametro As IDbDataParameter = objComando.CreateParameter
                objParametro.ParameterName = aValore(0)
                objParametro.Value = aValore(1)
                objComando.Parameters.Add(objParametro)
            Next
            objComando.ExecuteNonQuery()
        End Using
    End Sub

End Class
