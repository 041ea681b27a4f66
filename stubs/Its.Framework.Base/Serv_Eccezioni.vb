' Stand-in del framework: Serv_Eccezioni.GestoreEccezioni.
Imports System.Text

Namespace Serv_Eccezioni

    Public Class GestoreEccezioni
        ''' <summary>
        ''' Tipo, messaggio e stack dell'eccezione e delle sue interne, una voce per riga
        ''' </summary>
        Public Shared Function DettaglioEccezione(ByVal ex As Exception) As String
            Dim sbDettaglio As New StringBuilder
            Dim objEccezione As Exception = ex
            While objEccezione IsNot Nothing
                sbDettaglio.AppendLine(objEccezione.GetType.FullName)
                sbDettaglio.AppendLine(objEccezione.Message)
                If String.IsNullOrEmpty(objEccezione.StackTrace) = False Then
                    sbDettaglio.AppendLine(objEccezione.StackTrace)
                End If
                objEccezione = objEccezione.InnerException
            End While
            Return sbDettaglio.ToString
        End Function
    End Class

End Namespace
