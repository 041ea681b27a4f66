Option Explicit On

''' <summary>
''' Class di ritorno delle operazioni legate alle infoBox
''' </summary>
''' <remarks>Class di ritorno delle operazioni legate alle infoBox</remarks>
<Serializable()> _
Public Class RisultatoOperazioneImportAna
    Inherits RisultatoOperazione
    ''' <summary>
    ''' Collection dei soggetti caricati
    ''' </summary>
    Public DatiSoggetto As List(Of DatiSoggetto)

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
        'Collection dei soggetti caricati
        Me.DatiSoggetto = New List(Of DatiSoggetto)
    End Sub '[Sub New]

End Class '[Class RisultatoOperazioneImportAna]
