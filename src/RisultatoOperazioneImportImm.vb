Option Explicit On

''' <summary>
''' Class di ritorno delle operazioni di importazione degli immobili
''' </summary>
''' <remarks>Class di ritorno delle operazioni di importazione degli immobili</remarks>
<Serializable()> _
Public Class RisultatoOperazioneImportImm
    Inherits RisultatoOperazione
    ''' <summary>
    ''' File di importazione degli immobili
    ''' </summary>
    ''' <remarks>File di importazione degli immobili</remarks>
    Public FileImport As FileImportImmobili
    ''' <summary>
    ''' Collection dei terreni caricati
    ''' </summary>
    ''' <remarks>Collection dei terreni caricati</remarks>
    Public Terreni As Generic.Dictionary(Of Integer, DatiImm)
    ''' <summary>
    ''' Collection dei fabbricati caricati
    ''' </summary>
    ''' <remarks>Collection dei fabbricati caricati</remarks>
    Public Fabbricati As Generic.Dictionary(Of Integer, DatiImm)

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        'Esito della procedura
        Me.Esito = True
        'Inizializza la variabile dei risultati
        Me.LogEsito = New Specialized.StringCollection
        'File di importazione degli immobili
        Me.FileImport = Nothing
        'Collection dei terreni caricati
        Me.Terreni = New Generic.Dictionary(Of Integer, DatiImm)
        'Collection dei fabbricati caricati
        Me.Fabbricati = New Generic.Dictionary(Of Integer, DatiImm)
    End Sub '[Sub New]

End Class '[Class RisultatoOperazioneImportImm]
