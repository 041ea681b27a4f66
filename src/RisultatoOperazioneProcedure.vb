Option Explicit On

''' <summary>
''' Class di ritorno delle operazioni legate alle infoBox
''' </summary>
''' <remarks>Class di ritorno delle operazioni legate alle infoBox</remarks>
<Serializable()> _
Public Class RisultatoOperazioneProcedure
    Inherits RisultatoOperazione
    ''' <summary>
    ''' Elenco delle procedure disponibili
    ''' </summary>
    ''' <remarks>Elenco delle procedure disponibili</remarks>
    Public Procedure As List(Of Procedura)

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
        'Elenco delle procedure disponibili
        Me.Procedure = New List(Of Procedura)
    End Sub '[Sub New]

End Class '[Class RisultatoOperazioneProcedure]
