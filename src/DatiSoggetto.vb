Option Explicit On

''' <summary>
''' Dati del soggetto
''' </summary>
''' <remarks>Dati del soggetto</remarks>
<Serializable()> _
Public Class DatiSoggetto

    ''' <summary>
    ''' Chiave anagrafica
    ''' </summary>
    ''' <remarks>Chiave anagrafica</remarks>
    Public PK_NumIdAna As Integer
    ''' <summary>
    ''' Codice univoco dell' ente
    ''' </summary>
    ''' <remarks>Codice univoco dell' ente</remarks>
    Public CodiceAna As String
    ''' <summary>
    ''' Codice fiscale del soggetto
    ''' </summary>
    ''' <remarks>Codice fiscale del soggetto</remarks>
    Public CodiceFiscale As String
    ''' <summary>
    ''' Sub Entratel
    ''' </summary>
    ''' <remarks>Sub Entratel</remarks>
    Public SubIns As String
    ''' <summary>
    ''' Ragione sociale del soggetto
    ''' </summary>
    ''' <remarks>Ragione sociale del soggetto</remarks>
    Public RagSoc As String
    ''' <summary>
    ''' Tipo soggetto
    ''' </summary>
    ''' <remarks>Tipo soggetto</remarks>
    Public Tipo As Integer   '1-Soggetto giuridico, 2-Soggetto fisico, 5-Soggetto giuridico sede
    ''' <summary>
    ''' Dati anagrafici
    ''' </summary>
    ''' <remarks>Dati anagrafici</remarks>
    Public Qua_Ana As Boolean
    ''' <summary>
    ''' Dati generali
    ''' </summary>
    ''' <remarks>Dati generali</remarks>
    Public Qua_DatiGen As Boolean
    ''' <summary>
    ''' Sede principale
    ''' </summary>
    ''' <remarks>Sede principale</remarks>
    Public Qua_SedeP As Boolean
    ''' <summary>
    ''' Attività prevalente
    ''' </summary>
    ''' <remarks>Attività prevalente</remarks>
    Public Qua_AttPrev As Boolean
    ''' <summary>
    ''' Dati societari
    ''' </summary>
    ''' <remarks>Dati societari</remarks>
    Public Qua_DatSoc As Boolean
    ''' <summary>
    ''' Soci
    ''' </summary>
    ''' <remarks>Soci</remarks>
    Public Qua_Soci As Boolean
    ''' <summary>
    ''' Partecipazioni
    ''' </summary>
    ''' <remarks>Partecipazioni</remarks>
    Public Qua_Part As Boolean

    ''' <summary>
    ''' Elenco dei dati quadratura assenti
    ''' </summary>
    ''' <remarks>Elenco dei dati quadratura assenti</remarks>
    Public Errore As String

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        ' -1 means that no record key or subject type has been set yet. Tipo is otherwise
        ' expected to be 1, 2 or 5, as noted on its field.
        Me.PK_NumIdAna = -1
        Me.Tipo = -1
        ' Strings start as "" rather than Nothing, so callers can concatenate or compare them
        ' without null checks.
        Me.CodiceAna = ""
        Me.CodiceFiscale = ""
        Me.SubIns = ""
        Me.RagSoc = ""
        ' Every Qua_ flag starts False, so each section counts as absent until a load sets it.
        Me.Qua_Ana = False
        Me.Qua_AttPrev = False
        Me.Qua_DatiGen = False
        Me.Qua_DatSoc = False
        Me.Qua_Part = False
        Me.Qua_SedeP = False
        Me.Qua_Soci = False
        ' Empty means that no missing section has been recorded.
        Me.Errore = ""
    End Sub
End Class
