Option Explicit On

Imports Its.Framework.Base

''' <summary>
''' Dati dell'immobile
''' </summary>
''' <remarks>Dati dell'immobile</remarks>
<Serializable()> _
Public Class DatiImm

    ''' <summary>
    ''' Spunta dell'importazione
    ''' </summary>
    ''' <remarks>Spunta dell'importazione</remarks>
    Public Importato As Boolean
    ''' <summary>
    ''' Identificativo dell'immobile
    ''' </summary>
    ''' <remarks>Identificativo dell'immobile</remarks>
    Public IdImmobile As Integer
    ''' <summary>
    ''' Elenco delle variazioni subite dall'immobile
    ''' </summary>
    ''' <remarks>Elenco delle variazioni subite dall'immobile</remarks>
    Public DatiVar As List(Of DatiVarImm) = Nothing
    ''' <summary>
    ''' Collection dei proprietari
    ''' </summary>
    ''' <remarks>Collection dei proprietari</remarks>
    Public DatiPos As Generic.Dictionary(Of String, DatiPos) = Nothing
    ''' <summary>
    ''' Collection dei detentori
    ''' </summary>
    ''' <remarks>Collection dei detentori</remarks>
    Public DatiDet As Generic.Dictionary(Of String, DatiDet) = Nothing

    ''' <summary>
    ''' New della classe
    ''' </summary>
    ''' <remarks>New della classe</remarks>
    Public Sub New()
        ' -1 means that no building or land record has been read yet.
        Me.IdImmobile = -1
        Me.Importato = False
        ' The collections are created here because the field initializers set them to Nothing.
        ' Any constructed instance has non-null collections. Adding a repeated key to DatiPos
        ' or DatiDet throws.
        Me.DatiVar = New List(Of DatiVarImm)
        Me.DatiPos = New Generic.Dictionary(Of String, DatiPos)
        Me.DatiDet = New Generic.Dictionary(Of String, DatiDet)
    End Sub
End Class
