Option Explicit On

''' <summary>
''' Class di ritorno delle operazioni legate alle infoBox
''' </summary>
''' <remarks>Class di ritorno delle operazioni legate alle infoBox</remarks>
<Serializable()> _
Public Class RisultatoOperazioneUtentiAttivi
    Inherits RisultatoOperazione
    ''' <summary>
    ''' Collection complessiva degli utenti attivi 
    ''' </summary>
    ''' <remarks>Collection complessiva degli utenti attivi </remarks>
    Public UtentiAttivi As Generic.Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
        'Collection complessiva degli utenti attivi 
        Me.UtentiAttivi = New Generic.Dictionary(Of String, List(Of String))
    End Sub '[Sub New]

End Class '[Class RisultatoOperazioneUtentiAttivi]
