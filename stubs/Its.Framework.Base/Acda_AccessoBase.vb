' Stand-in del framework: Acda_AccessoBase (elenco degli script, script da eseguire, formattazione T-SQL).

Namespace Acda_AccessoBase

    ''' <summary>
    ''' Script da eseguire su un database
    ''' </summary>
    Public Class InfoExecuteScript
        Public NomeDatabase As String
        Public Script As StreamReader
        Public KeyProcedura As String

        Public Sub New(ByVal strNomeDatabase As String, ByVal objScript As StreamReader, ByVal strKeyProcedura As String)
            Me.NomeDatabase = strNomeDatabase
            Me.Script = objScript
            Me.KeyProcedura = strKeyProcedura
        End Sub
    End Class

    Public Class ModificaTsql
        ''' <summary>
        ''' Letterale SQL: testo tra apici con gli apici raddoppiati, numeri come sono
        ''' </summary>
        Public Shared Function FormattaValoreSql(ByVal objValore As Object) As String
            If objValore Is Nothing OrElse IsDBNull(objValore) Then
                Return "NULL"
            End If
            If TypeOf objValore Is String Then
                Return "'" & CStr(objValore).Replace("'", "''") & "'"
            End If
            Return Convert.ToString(objValore, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
