Option Explicit On

''' <summary>
''' Class generica del risultato delle operazioni
''' </summary>
''' <remarks>Class generica del risultato delle operazioni</remarks>
<Serializable()> _
Public Class RisultatoOperazione

    ''' <summary>
    ''' Spunta per l'esito dell'operazione
    ''' </summary>
    ''' <remarks>Spunta per l'esito dell'operazione</remarks>
    Public Esito As Boolean
    ''' <summary>
    ''' Collection che deve essere riempita con eventuali dettagli 
    ''' dell'operazione
    ''' </summary>
    Public LogEsito As Specialized.StringCollection


    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
    End Sub '[Sub New]

End Class '[Class RisultatoOperazione]
