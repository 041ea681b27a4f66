' Stand-in del framework: dsElencoScript, l'elenco dei database (S550), degli script (S551),
' dei componenti (S553) e delle versioni (S554) di una procedura, letto con ReadXml.
Imports System.Runtime.Serialization

Namespace Acda_AccessoBase

    <Serializable()> _
    Public Class dsElencoScript
        Inherits Serv_DefBase.DataSetBase

        Public ReadOnly Property S550ElencoDatabase As S550ElencoDatabaseDataTable
        Public ReadOnly Property S551ElencoScript As S551ElencoScriptDataTable
        Public ReadOnly Property S553ComponentiApplicativo As S553ComponentiApplicativoDataTable
        Public ReadOnly Property S554VersioniApplicativo As S554VersioniApplicativoDataTable

        Public Sub New()
            MyBase.New()
            Me.DataSetName = "dsElencoScript"
            _S550ElencoDatabase = New S550ElencoDatabaseDataTable
            _S551ElencoScript = New S551ElencoScriptDataTable
            _S553ComponentiApplicativo = New S553ComponentiApplicativoDataTable
            _S554VersioniApplicativo = New S554VersioniApplicativoDataTable
            Me.Tables.Add(_S550ElencoDatabase)
            Me.Tables.Add(_S551ElencoScript)
            Me.Tables.Add(_S553ComponentiApplicativo)
            Me.Tables.Add(_S554VersioniApplicativo)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Tabella tipizzata: righe del tipo TRow, enumerabili e restituite tipizzate da Select
        ''' </summary>
        Public MustInherit Class TabellaTipizzata(Of TRow As DataRow)
            Inherits Serv_DefBase.DataTableBase
            Implements IEnumerable(Of TRow)

            Protected Sub New(ByVal strNome As String, ByVal ParamArray aColonne() As DataColumn)
                MyBase.New(strNome)
                Me.Columns.AddRange(aColonne)
            End Sub

            Protected Overrides Function GetRowType() As Type
                Return GetType(TRow)
            End Function

            Public Function GetEnumerator() As IEnumerator(Of TRow) Implements IEnumerable(Of TRow).GetEnumerator
                Return Me.Rows.Cast(Of TRow)().GetEnumerator
            End Function

            Private Function GetEnumeratorBase() As IEnumerator Implements IEnumerable.GetEnumerator
                Return Me.Rows.GetEnumerator
            End Function
        End Class

        Public Class S550ElencoDatabaseDataTable
            Inherits TabellaTipizzata(Of S550ElencoDatabaseRow)
            Public Sub New()
                MyBase.New("S550ElencoDatabase", New DataColumn("PK_NomeDb", GetType(String)), New DataColumn("S550_SetAutoClose", GetType(Boolean)))
            End Sub
            Public ReadOnly Property PK_NomeDbColumn As DataColumn
                Get
                    Return Me.Columns("PK_NomeDb")
                End Get
            End Property
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New S550ElencoDatabaseRow(builder)
            End Function
        End Class

        Public Class S550ElencoDatabaseRow
            Inherits DataRow
            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public ReadOnly Property PK_NomeDb As String
                Get
                    Return CStr(Me("PK_NomeDb"))
                End Get
            End Property
            Public ReadOnly Property S550_SetAutoClose As Boolean
                Get
                    Return Not IsDBNull(Me("S550_SetAutoClose")) AndAlso CBool(Me("S550_SetAutoClose"))
                End Get
            End Property
        End Class

        Public Class S551ElencoScriptDataTable
            Inherits TabellaTipizzata(Of S551ElencoScriptRow)
            Public Sub New()
                MyBase.New("S551ElencoScript", New DataColumn("PK_NomeDb", GetType(String)), New DataColumn("S551_NomeScript", GetType(String)), New DataColumn("PK_OrdAggiornamento", GetType(Integer)))
            End Sub
            Public ReadOnly Property PK_OrdAggiornamentoColumn As DataColumn
                Get
                    Return Me.Columns("PK_OrdAggiornamento")
                End Get
            End Property
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New S551ElencoScriptRow(builder)
            End Function
        End Class

        Public Class S551ElencoScriptRow
            Inherits DataRow
            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public ReadOnly Property PK_NomeDb As String
                Get
                    Return CStr(Me("PK_NomeDb"))
                End Get
            End Property
            Public ReadOnly Property S551_NomeScript As String
                Get
                    Return CStr(Me("S551_NomeScript"))
                End Get
            End Property
        End Class

        Public Class S553ComponentiApplicativoDataTable
            Inherits TabellaTipizzata(Of S553ComponentiApplicativoRow)
            Public Sub New()
                MyBase.New("S553ComponentiApplicativo", New DataColumn("S553_Componente", GetType(String)), New DataColumn("S553_Classe", GetType(String)), New DataColumn("S553_Metodo", GetType(String)))
            End Sub
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New S553ComponentiApplicativoRow(builder)
            End Function
        End Class

        Public Class S553ComponentiApplicativoRow
            Inherits DataRow
            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public ReadOnly Property S553_Componente As String
                Get
                    Return CStr(Me("S553_Componente"))
                End Get
            End Property
            Public ReadOnly Property S553_Classe As String
                Get
                    Return CStr(Me("S553_Classe"))
                End Get
            End Property
            Public ReadOnly Property S553_Metodo As String
                Get
                    Return CStr(Me("S553_Metodo"))
                End Get
            End Property
        End Class

        Public Class S554VersioniApplicativoDataTable
            Inherits TabellaTipizzata(Of S554VersioniApplicativoRow)
            Public Sub New()
                MyBase.New("S554VersioniApplicativo", New DataColumn("PK_Ordine", GetType(Integer)), New DataColumn("S554_Versione", GetType(String)), New DataColumn("S554_CartellaUpdate", GetType(String)))
            End Sub
            Public ReadOnly Property PK_OrdineColumn As DataColumn
                Get
                    Return Me.Columns("PK_Ordine")
                End Get
            End Property
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New S554VersioniApplicativoRow(builder)
            End Function
        End Class

        Public Class S554VersioniApplicativoRow
            Inherits DataRow
            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public ReadOnly Property S554_Versione As String
                Get
                    Return CStr(Me("S554_Versione"))
                End Get
            End Property
            Public ReadOnly Property S554_CartellaUpdate As String
                Get
                    Return CStr(Me("S554_CartellaUpdate"))
                End Get
            End Property
        End Class

    End Class

End Namespace
