' Stand-in del framework: Serv_Xml (lettura dei file di configurazione).
Imports System.Xml

Namespace Serv_Xml

    Public Class ItsXmlAppConfig
        ''' <summary>
        ''' Nome del dominio di configurazione: il nome dell'AppDomain
        ''' </summary>
        Public Shared Function GetDominioConfig(ByVal objDominio As AppDomain) As String
            Return objDominio.FriendlyName
        End Function
    End Class

    ''' <summary>
    ''' Gestione di un file XML di configurazione
    ''' </summary>
    Public Class ItsXmlGestione
        Private _objXml As XmlDocument = Nothing

        Public Sub CaricaFile(ByVal strFile As String)
            _objXml = New XmlDocument
            _objXml.XmlResolver = Nothing
            _objXml.Load(strFile)
        End Sub

        ''' <summary>
        ''' Valore del primo attributo con il nome dato, "" se manca
        ''' </summary>
        Public Function LeggiValoreAttributo(ByVal strAttributo As String) As String
            Dim objNodo As XmlNode = _objXml.SelectSingleNode(String.Format("//@{0}", strAttributo))
            If objNodo Is Nothing Then
                Return ""
            End If
            Return objNodo.Value
        End Function
    End Class

End Namespace
