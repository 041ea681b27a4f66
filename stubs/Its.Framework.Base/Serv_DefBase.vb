' Stand-in del framework: Serv_DefBase (DataSetBase, DataTableBase, DbConfig).
Imports System.Runtime.Serialization
Imports System.Xml

Namespace Serv_DefBase

    ''' <summary>
    ''' DataSet di base: attraversa gli AppDomain, quindi è serializzabile
    ''' </summary>
    <Serializable()> _
    Public Class DataSetBase
        Inherits DataSet

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' DataTable di base con il database di appartenenza e l'ordine di aggiornamento
    ''' </summary>
    <Serializable()> _
    Public Class DataTableBase
        Inherits DataTable

        Public Property NomeDatabase As String = ""
        Public Property OrdineAggiornamento As Integer = 0

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strNomeTabella As String)
            MyBase.New(strNomeTabella)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Impostazioni di connessione al database, lette dal file DbConfig.xml della cartella EVOL-STD.
    ''' Esempio: &lt;DbConfig TipoSql="SQLServerSupportato" DbUnico="False" Server="127.0.0.1"
    ''' Porta="3306" Utente="sdimport" Password="sdimport" /&gt;
    ''' </summary>
    <Serializable()> _
    Public Class DbConfig

        Public Enum enSupportedSql
            NonSupportato = 0
            SQLServerSupportato = 1
        End Enum

        ''' <summary>
        ''' Nome del file delle impostazioni nella cartella EVOL-STD
        ''' </summary>
        Public Const NomeFileConfig As String = "DbConfig.xml"

        ' Impostazioni caricate per questo AppDomain
        Private Shared _objDbSetting As DbConfig = Nothing

        Public Property TipoSql As enSupportedSql = enSupportedSql.NonSupportato
        Public Property DbUnico As Boolean = False
        Public Property Server As String = ""
        Public Property Porta As Integer = 3306
        Public Property Utente As String = ""
        Public Property Password As String = ""

        Public ReadOnly Property PathScript As String
            Get
                Return "Database\Script\SEP_SQL\"
            End Get
        End Property

        Public ReadOnly Property PathXmlDb As String
            Get
                Return "Database\Script\"
            End Get
        End Property

        ''' <summary>
        ''' Legge le impostazioni dal file DbConfig.xml della cartella indicata
        ''' </summary>
        Public Shared Function CreateDbConfig(ByVal strKeyProcedura As String, ByVal strFolderConfig As String, ByVal objdsMessaggi As Serv_Persistenza.dsS520Messaggi, ByVal bolLeggiServer As Boolean) As DbConfig
            Dim strFileConfig As String = String.Format("{0}\{1}", strFolderConfig, NomeFileConfig)
            If File.Exists(strFileConfig) = False Then
                Throw New FileNotFoundException(String.Format("File delle impostazioni del database '{0}' non trovato", strFileConfig), strFileConfig)
            End If

            Dim objXml As New XmlDocument
            objXml.Load(strFileConfig)
            Dim objNodo As XmlElement = objXml.DocumentElement

            Dim objConfig As New DbConfig
            Dim objTipo As enSupportedSql
            If [Enum].TryParse(objNodo.GetAttribute("TipoSql"), objTipo) = True Then
                objConfig.TipoSql = objTipo
            End If
            objConfig.DbUnico = String.Equals(objNodo.GetAttribute("DbUnico"), "True", StringComparison.OrdinalIgnoreCase)
            objConfig.Server = objNodo.GetAttribute("Server")
            If objNodo.HasAttribute("Porta") Then
                objConfig.Porta = Convert.ToInt32(objNodo.GetAttribute("Porta"))
            End If
            objConfig.Utente = objNodo.GetAttribute("Utente")
            objConfig.Password = objNodo.GetAttribute("Password")
            Return objConfig
        End Function

        ''' <summary>
        ''' Conserva le impostazioni per questo AppDomain
        ''' </summary>
        Public Shared Sub LoadDbSetting(ByVal objConfig As DbConfig)
            _objDbSetting = objConfig
        End Sub

        ''' <summary>
        ''' Restituisce le impostazioni caricate con LoadDbSetting
        ''' </summary>
        Public Shared Function ReadDbSetting() As DbConfig
            Return _objDbSetting
        End Function

    End Class

End Namespace

Namespace Serv_Persistenza

    ''' <summary>
    ''' Messaggi del framework (tabella S520)
    ''' </summary>
    <Serializable()> _
    Public Class dsS520Messaggi
        Inherits Serv_DefBase.DataSetBase

        Public Sub New()
            MyBase.New()
            Me.DataSetName = "dsS520Messaggi"
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

End Namespace
