Option Explicit On

''' <summary>
''' Class dei file contenenti i dati riguardanti gli importi immobili
''' </summary>
''' <remarks>Class dei file contenenti i dati riguardanti gli importi immobili</remarks>
<Serializable()> _
Public Class FileImportImmobili

    ''' <summary>
    ''' Fabbricati - Dati variabili immobile
    ''' </summary>
    ''' <remarks>Fabbricati - Dati variabili immobile</remarks>
    Public FileNameFab As InfoFile = Nothing
    ''' <summary>
    ''' Fabbricati - Dati variabili possessore
    ''' </summary>
    ''' <remarks>Fabbricati - Dati variabili possessore</remarks>
    Public FileNamePosFab As InfoFile = Nothing
    ''' <summary>
    ''' Fabbricati - Dati variabili Posseosre 703
    ''' </summary>
    ''' <remarks>Fabbricati - Dati variabili Posseosre 703</remarks>
    Public FileNamePosFab730 As InfoFile = Nothing
    ''' <summary>
    ''' Fabbricati - Dati variabili Detentore
    ''' </summary>
    ''' <remarks>Fabbricati - Dati variabili Detentore</remarks>
    Public FileNameDetFab As InfoFile = Nothing
    ''' <summary>
    ''' Terreni - Dati variabili immobile
    ''' </summary>
    ''' <remarks>Terreni - Dati variabili immobile</remarks>
    Public FileNameTer As InfoFile = Nothing
    ''' <summary>
    ''' Terreni - Dati variabili possessore
    ''' </summary>
    ''' <remarks>Terreni - Dati variabili possessore</remarks>
    Public FileNamePosTer As InfoFile = Nothing
    ''' <summary>
    ''' Terreni - Dati variabili possessore
    ''' </summary>
    ''' <remarks>Terreni - Dati variabili possessore</remarks>
    Public FileNamePosTer730 As InfoFile = Nothing
    ''' <summary>
    ''' Terreni - Dati variabili detentore
    ''' </summary>
    ''' <remarks>Terreni - Dati variabili detentore</remarks>
    Public FileNameDetTer As InfoFile = Nothing

    ''' <summary>
    ''' Class dell'informazione della tabella
    ''' </summary>
    ''' <remarks>Class dell'informazione della tabella</remarks>
    <Serializable()> _
    Public Class InfoFile

        ''' <summary>
        ''' Nome del file
        ''' </summary>
        Public FileName As String = ""
        ''' <summary>
        ''' Spunta della validazione
        ''' </summary>
        Public IsOk As Boolean = True
        ''' <summary>
        ''' Collection dei messaggi di errore 
        ''' </summary>
        Public Errors As Specialized.StringCollection = Nothing

    End Class '[InfoFile]

End Class '[Class FileImportImmobili]
