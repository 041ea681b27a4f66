Option Explicit On

''' <summary>
''' Class di ritorno delle operazioni legate alle infoBoxDrive
''' </summary>
''' <remarks>Class di ritorno delle operazioni legate alle infoBoxDrive</remarks>
<Serializable()> _
Public Class RisultatoOperazioneDrive
    Inherits RisultatoOperazione
    ''' <summary>
    ''' Elenco dei drive disponibili
    ''' </summary>
    ''' <remarks>Elenco dei drive disponibili</remarks>
    Public ElencoDrive As List(Of String)

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
        'Elenco dei drive disponibili
        Me.ElencoDrive = New List(Of String)
    End Sub '[Sub New]

End Class '[Class RisultatoOperazioneDrive]
