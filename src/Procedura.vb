''' <summary>
''' Classe contenente dati procedure
''' Variabili pubbliche
''' </summary>
<System.Serializable()> Public Class Procedura
    Public Anno As Integer = 0
    ''' <summary>
    ''' Empty-string defaults keep these fields non-Nothing until assigned.
    ''' </summary>
    Public IdProcedura As String = ""
    Public NomePrecedura As String = ""
End Class
