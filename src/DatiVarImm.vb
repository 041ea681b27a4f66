''' <summary>
''' Classe contenente i dati di una variazione immediata
''' </summary>
<System.Serializable()> Public Class DatiVarImm
  ''' <summary>
  ''' Defaults to -1, so an unassigned variation differs from id zero.
  ''' </summary>
  Public IdVariazione As Integer = -1
  Public Messaggio As String = ""
  Public IsBloccante As Boolean = False

End Class
