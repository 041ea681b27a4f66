Option Explicit On

Imports Its.Framework.Base

''' <summary>
''' Dati del detentore dell'immobile
''' </summary>
''' <remarks>Dati del detentore dell'immobile</remarks>
<Serializable()> _
Public Class DatiDet

    ''' <summary>
    ''' Spunta dell'importazione
    ''' </summary>
    ''' <remarks>Spunta dell'importazione</remarks>
    Public Importato As Boolean
    ''' <summary>
    ''' Identificativo del detentore
    ''' </summary>
    Public IdDetentore As Integer
    ''' <summary>
    ''' Codice fiscale del detentore
    ''' </summary>
    Public CodFiscale As String
    ''' <summary>
    ''' Descrizione del detentore
    ''' </summary>
    Public DescrSoggetto As String
    ''' <summary>
    ''' Elenco delle variazioni subite dall'immobile
    ''' </summary>
    ''' <remarks>Elenco delle variazioni subite dall'immobile</remarks>
    Public DatiVar As List(Of DatiVarImm) = Nothing

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        ' -1 means that no holder has been read yet. The strings start empty rather than
        ' Nothing.
        Me.IdDetentore = -1
        Me.Importato = False
        Me.CodFiscale = ""
        Me.DescrSoggetto = ""
        ' Created here, overriding the Nothing initializer, so a new holder always has a
        ' usable variation list.
        Me.DatiVar = New List(Of DatiVarImm)
    End Sub
End Class
