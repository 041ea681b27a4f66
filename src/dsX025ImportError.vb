' Defines an in-memory typed dataset holding one table of import error records, with typed column
' accessors and a typed row class that turns database nulls into plain defaults. The outer class
' owns the table and rebuilds it either from scratch or from an XML schema carried in serialized
' data. Both paths must end by binding the cached column fields, through the table's InitVars or
' InitClass, before any row property is used. Rows read and write their values through those
' cached columns, truncating strings to each column's MaxLength and storing empty strings or zero
' integers as DBNull.
Option Strict Off
Option Explicit On

Imports Its.Framework.Base.Serv_DefBase
Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

<System.Serializable(), _
System.Diagnostics.DebuggerStepThrough()> _
Friend Class dsX025ImportError
    Inherits DataSetBase
    ''' <summary>
    ''' Typed handle to the single table, kept in step with Me.Tables by InitClass and InitVars so
    ''' the X025ImportError property needs no lookup by name.
    ''' </summary>
    Private dtX025ImportError As X025ImportErrorDataTable

    ''' <summary>
    ''' Builds an empty dataset whose table and columns are created from code, not read from any
    ''' schema.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitClass()
    End Sub

    ''' <summary>
    ''' Deserialization constructor: when the stream carries an XmlSchema string the table is
    ''' rebuilt from that schema; otherwise the default schema from InitClass is used.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()
        Dim strSchema As String

        strSchema = CStr(info.GetValue("XmlSchema", GetType(System.String)))
        If Not (strSchema Is Nothing) Then
            Dim ds As New DataSet
            ' Only the schema is read into a scratch dataset; it gives the table definition,
            ' dataset name and constraint setting copied below.
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("X025ImportError") Is Nothing) Then
                ' This constructor of the typed table sets only the name and base settings and
                ' adds no columns, so the table stays empty of columns until the Merge below.
                Me.Tables.Add(New X025ImportErrorDataTable(ds.Tables("X025ImportError")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with MissingSchemaAction.Add copies the schema's columns and constraints into
            ' the typed table added above; InitVars must follow it, because before the merge the
            ' column lookups would find nothing.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            InitVars()
        Else
            InitClass()
        End If
        ' Runs in both branches, after the schema is in place, to load the serialized contents
        ' into the rebuilt table.
        GetSerializationData(info, context)
    End Sub

    ''' <summary>
    ''' Rebinds the cached table field and, through the table's own InitVars, its column fields by
    ''' name; needed after any path that fills Me.Tables without InitClass, such as deserialization
    ''' or Clone.
    ''' </summary>
    Friend Sub InitVars()
        dtX025ImportError = CType(Me.Tables("X025ImportError"), X025ImportErrorDataTable)
        If Not (dtX025ImportError Is Nothing) Then
            dtX025ImportError.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Creates the table with its full column set in code and registers it, leaving the cached
    ''' field and Me.Tables pointing to the same instance.
    ''' </summary>
    Private Sub InitClass()
        Me.DataSetName = "dsX025ImportError"
        Me.EnforceConstraints = True
        dtX025ImportError = New X025ImportErrorDataTable
        Me.Tables.Add(dtX025ImportError)
    End Sub

    ''' <summary>
    ''' Returning False tells the DataSet machinery not to persist the Tables collection as a
    ''' separate property; the table is rebuilt by the constructors.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Same as ShouldSerializeTables, for the Relations collection.
    ''' </summary>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns the first table whose runtime type is exactly objtype, compared with Is, so a
    ''' subclass or base type does not match; yields Nothing when no table matches. For example,
    ''' GetType(X025ImportErrorDataTable) returns the one table this dataset holds.
    ''' </summary>
    Public Function GetTabellaByType(ByVal objtype As System.Type) As DataTableBase
        Dim dtb As System.Data.DataTable
        For Each dtb In Me.Tables
            If dtb.GetType Is objtype Then
                Return CType(dtb, DataTableBase)
            End If
        Next
        Return Nothing
    End Function

    Public ReadOnly Property X025ImportError() As X025ImportErrorDataTable
        Get
            Return dtX025ImportError
        End Get
    End Property

    ''' <summary>
    ''' MyBase.Clone makes a new dsX025ImportError carrying the schema but with no cached fields
    ''' set, so InitVars is called to bind them before the copy is returned.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim ds As dsX025ImportError = CType(MyBase.Clone, dsX025ImportError)
        ds.InitVars()
        Return ds
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class X025ImportErrorDataTable
        Inherits DataTableBase
        Implements System.Collections.IEnumerable

        Private dcPK_NumErr As DataColumn
        Private dcX025_TipoErr As DataColumn
        Private dcX025_DescrTipo As DataColumn
        Private dcX025_NumRigoFile As DataColumn
        Private dcX025_Errore As DataColumn
        Private dcX025_NumIdImm As DataColumn
        Private dcX025_NumIdImmN As DataColumn
        Private dcX025_ImportImm As DataColumn
        Private dcX025_CodFis As DataColumn
        Private dcX025_DescrSoggetto As DataColumn
        Private dcX025_NumIdSoggetto As DataColumn

        ''' <summary>
        ''' Used by the dataset's InitClass: builds all columns in code and then sets the base
        ''' settings shared with the other constructor.
        ''' </summary>
        Friend Sub New()
            MyBase.New("X025ImportError")
            InitClass()
            NomeDatabase = "ITIMMOBILITMP"
            OrdineAggiornamento = 0
        End Sub

        ''' <summary>
        ''' Used when rebuilding from a schema: takes only the name from the given table, so the
        ''' columns must be added later, for example by Merge, and then bound through InitVars.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            NomeDatabase = "ITIMMOBILITMP"
            OrdineAggiornamento = 0
        End Sub

        ''' <summary>
        ''' Looks up each column by its name and caches it; a name absent from the schema leaves
        ''' that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            dcPK_NumErr = Me.Columns("PK_NumErr")
            dcX025_TipoErr = Me.Columns("X025_TipoErr")
            dcX025_DescrTipo = Me.Columns("X025_DescrTipo")
            dcX025_NumRigoFile = Me.Columns("X025_NumRigoFile")
            dcX025_Errore = Me.Columns("X025_Errore")
            dcX025_NumIdImm = Me.Columns("X025_NumIdImm")
            dcX025_NumIdImmN = Me.Columns("X025_NumIdImmN")
            dcX025_ImportImm = Me.Columns("X025_ImportImm")
            dcX025_CodFis = Me.Columns("X025_CodFis")
            dcX025_DescrSoggetto = Me.Columns("X025_DescrSoggetto")
            dcX025_NumIdSoggetto = Me.Columns("X025_NumIdSoggetto")
        End Sub

        Private Sub InitClass()
            ' PK_NumErr disallows nulls and, through the constraint at the end, acts as the key
            ' used by FindByKey.
            dcPK_NumErr = New Data.DataColumn("PK_NumErr", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            dcPK_NumErr.AllowDBNull = False
            Me.Columns.Add(dcPK_NumErr)
            dcX025_TipoErr = New Data.DataColumn("X025_TipoErr", GetType(System.String), Nothing, System.Data.MappingType.Element)
            ' Each string MaxLength here is matched by the Left call in the row setter for the
            ' same column, so values written through the row properties are truncated before the
            ' column limit is checked.
            dcX025_TipoErr.MaxLength = 1
            Me.Columns.Add(dcX025_TipoErr)
            dcX025_DescrTipo = New Data.DataColumn("X025_DescrTipo", GetType(System.String), Nothing, System.Data.MappingType.Element)
            dcX025_DescrTipo.MaxLength = 50
            Me.Columns.Add(dcX025_DescrTipo)
            dcX025_NumRigoFile = New Data.DataColumn("X025_NumRigoFile", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(dcX025_NumRigoFile)
            dcX025_Errore = New Data.DataColumn("X025_Errore", GetType(System.String), Nothing, System.Data.MappingType.Element)
            dcX025_Errore.MaxLength = 1000
            Me.Columns.Add(dcX025_Errore)
            dcX025_NumIdImm = New Data.DataColumn("X025_NumIdImm", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(dcX025_NumIdImm)
            dcX025_NumIdImmN = New Data.DataColumn("X025_NumIdImmN", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(dcX025_NumIdImmN)
            dcX025_ImportImm = New Data.DataColumn("X025_ImportImm", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            ' Defaults to False so a new row always has a value for this flag, even if the
            ' property is never set.
            dcX025_ImportImm.DefaultValue = False
            Me.Columns.Add(dcX025_ImportImm)
            dcX025_CodFis = New Data.DataColumn("X025_CodFis", GetType(System.String), Nothing, System.Data.MappingType.Element)
            dcX025_CodFis.MaxLength = 17
            Me.Columns.Add(dcX025_CodFis)
            dcX025_DescrSoggetto = New Data.DataColumn("X025_DescrSoggetto", GetType(System.String), Nothing, System.Data.MappingType.Element)
            dcX025_DescrSoggetto.MaxLength = 60
            Me.Columns.Add(dcX025_DescrSoggetto)
            dcX025_NumIdSoggetto = New Data.DataColumn("X025_NumIdSoggetto", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(dcX025_NumIdSoggetto)

            ' Passing True makes this unique constraint the table's primary key on PK_NumErr,
            ' which is what lets Rows.Find in FindByKey work and rejects duplicate numbers.
            Me.Constraints.Add(New UniqueConstraint("UqcX025ImportError", New DataColumn() {dcPK_NumErr}, True))
        End Sub

        Public ReadOnly Property PK_NumErrColumn() As Data.DataColumn
            Get
                Return dcPK_NumErr
            End Get
        End Property

        Public ReadOnly Property X025_TipoErrColumn() As Data.DataColumn
            Get
                Return dcX025_TipoErr
            End Get
        End Property

        Public ReadOnly Property X025_DescrTipoColumn() As Data.DataColumn
            Get
                Return dcX025_DescrTipo
            End Get
        End Property

        Public ReadOnly Property X025_NumRigoFileColumn() As Data.DataColumn
            Get
                Return dcX025_NumRigoFile
            End Get
        End Property

        Public ReadOnly Property X025_ErroreColumn() As Data.DataColumn
            Get
                Return dcX025_Errore
            End Get
        End Property

        Public ReadOnly Property X025_NumIdImmColumn() As Data.DataColumn
            Get
                Return dcX025_NumIdImm
            End Get
        End Property

        Public ReadOnly Property X025_NumIdImmNColumn() As Data.DataColumn
            Get
                Return dcX025_NumIdImmN
            End Get
        End Property

        Public ReadOnly Property X025_ImportImmColumn() As Data.DataColumn
            Get
                Return dcX025_ImportImm
            End Get
        End Property

        Public ReadOnly Property X025_CodFisColumn() As Data.DataColumn
            Get
                Return dcX025_CodFis
            End Get
        End Property

        Public ReadOnly Property X025_DescrSoggettoColumn() As Data.DataColumn
            Get
                Return dcX025_DescrSoggetto
            End Get
        End Property

        Public ReadOnly Property X025_NumIdSoggettoColumn() As Data.DataColumn
            Get
                Return dcX025_NumIdSoggetto
            End Get
        End Property

        ''' <summary>
        ''' Same as Rows.Count.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the row at a zero-based position, cast to the typed row; an index outside the
        ''' rows fails as DataRowCollection does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As X025ImportErrorRow
            Get
                Return CType(Me.Rows(index), X025ImportErrorRow)
            End Get
        End Property

        Public Overrides Function Clone() As DataTable
            ' The base clone gives a copy of the schema without the cached column fields, so
            ' InitVars rebinds them on the copy.
            Dim dt As X025ImportErrorDataTable = CType(MyBase.Clone, X025ImportErrorDataTable)
            dt.InitVars()
            Return dt
        End Function

        ''' <summary>
        ''' Creates a detached typed row; it joins the table only after AddX025ImportErrorRow, and
        ''' the cast works because NewRowFromBuilder builds typed rows.
        ''' </summary>
        Public Function NewX025ImportErrorRow() As X025ImportErrorRow
            Return CType(Me.NewRow, X025ImportErrorRow)
        End Function

        Public Sub RemoveX025ImportErrorRow(ByVal row As X025ImportErrorRow)
            Me.Rows.Remove(row)
        End Sub

        Public Sub AddX025ImportErrorRow(ByVal row As X025ImportErrorRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Exposes the rows for For Each over the table itself; items come back as DataRow objects
        ''' and may be cast to the typed row.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' With GetRowType below, makes every row the table creates an X025ImportErrorRow, which
        ''' the casts in Item, NewX025ImportErrorRow and FindByKey depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New X025ImportErrorRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(X025ImportErrorRow)
        End Function

        ''' <summary>
        ''' Searches by primary key; when no row has that number, Rows.Find gives Nothing and so
        ''' does this function.
        ''' </summary>
        Public Function FindByKey(ByVal PK_NumErr As System.Int32) As X025ImportErrorRow
            Return CType(Me.Rows.Find(New Object() {PK_NumErr}), X025ImportErrorRow)
        End Function
    End Class

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class X025ImportErrorRow
        Inherits DataRow
        ''' <summary>
        ''' Cached owning table, used to reach the column objects without looking them up by name on
        ''' each access.
        ''' </summary>
        Private dtX025ImportError As X025ImportErrorDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            dtX025ImportError = CType(Me.Table, X025ImportErrorDataTable)
        End Sub

        Public Property PK_NumErr() As Integer
            Get
                Try
                    ' A DBNull value cannot be cast to Integer, so the InvalidCastException is
                    ' caught and 0 is returned; the same pattern appears in every getter below.
                    Return CType(Me(dtX025ImportError.PK_NumErrColumn), Integer)
                Catch e As InvalidCastException
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Stored as given, even 0, because this column disallows nulls; every other
                ' integer setter turns 0 into DBNull.
                Me(dtX025ImportError.PK_NumErrColumn) = Value
            End Set
        End Property

        Public Property X025_TipoErr() As String
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_TipoErrColumn), String)
                Catch e As InvalidCastException
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                ' Both Nothing and "" compare equal to "" in Visual Basic, so either clears the
                ' column to DBNull; reading it back then gives "".
                If Value = "" Then
                    Me(dtX025ImportError.X025_TipoErrColumn) = System.Convert.DBNull
                Else
                    ' Keeps only the first character, matching MaxLength 1; for example "AB" is
                    ' stored as "A".
                    Me(dtX025ImportError.X025_TipoErrColumn) = Microsoft.VisualBasic.Left(Value, 1)
                End If
            End Set
        End Property

        Public Property X025_DescrTipo() As String
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_DescrTipoColumn), String)
                Catch e As InvalidCastException
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Me(dtX025ImportError.X025_DescrTipoColumn) = System.Convert.DBNull
                Else
                    ' Truncated to 50 characters, matching the column's MaxLength.
                    Me(dtX025ImportError.X025_DescrTipoColumn) = Microsoft.VisualBasic.Left(Value, 50)
                End If
            End Set
        End Property

        Public Property X025_NumRigoFile() As Integer
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_NumRigoFileColumn), Integer)
                Catch e As InvalidCastException
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Zero is treated as no value and stored as DBNull, so a stored 0 and a missing
                ' value both read back as 0.
                If (Value = 0) Then
                    Me(dtX025ImportError.X025_NumRigoFileColumn) = System.Convert.DBNull
                Else
                    Me(dtX025ImportError.X025_NumRigoFileColumn) = Value
                End If
            End Set
        End Property

        Public Property X025_Errore() As String
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_ErroreColumn), String)
                Catch e As InvalidCastException
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Me(dtX025ImportError.X025_ErroreColumn) = System.Convert.DBNull
                Else
                    ' Truncated to 1000 characters; a longer message keeps only its first 1000.
                    Me(dtX025ImportError.X025_ErroreColumn) = Microsoft.VisualBasic.Left(Value, 1000)
                End If
            End Set
        End Property

        Public Property X025_NumIdImm() As Integer
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_NumIdImmColumn), Integer)
                Catch e As InvalidCastException
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' As in X025_NumRigoFile, zero clears the column to DBNull.
                If (Value = 0) Then
                    Me(dtX025ImportError.X025_NumIdImmColumn) = System.Convert.DBNull
                Else
                    Me(dtX025ImportError.X025_NumIdImmColumn) = Value
                End If
            End Set
        End Property

        Public Property X025_NumIdImmN() As Integer
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_NumIdImmNColumn), Integer)
                Catch e As InvalidCastException
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Same zero-to-DBNull rule as the other optional integer columns.
                If (Value = 0) Then
                    Me(dtX025ImportError.X025_NumIdImmNColumn) = System.Convert.DBNull
                Else
                    Me(dtX025ImportError.X025_NumIdImmNColumn) = Value
                End If
            End Set
        End Property

        Public Property X025_ImportImm() As Boolean
            Get
                Try
                    ' The column has a default of False, so the catch is reached only if the value
                    ' was explicitly set to DBNull.
                    Return CType(Me(dtX025ImportError.X025_ImportImmColumn), Boolean)
                Catch e As InvalidCastException
                    Return False
                End Try
            End Get
            Set(ByVal Value As Boolean)
                ' Written as given; False is a real value here, not a null.
                Me(dtX025ImportError.X025_ImportImmColumn) = Value
            End Set
        End Property

        Public Property X025_CodFis() As String
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_CodFisColumn), String)
                Catch e As InvalidCastException
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Me(dtX025ImportError.X025_CodFisColumn) = System.Convert.DBNull
                Else
                    ' Truncated to 17 characters; for example a 20-character value keeps its first
                    ' 17.
                    Me(dtX025ImportError.X025_CodFisColumn) = Microsoft.VisualBasic.Left(Value, 17)
                End If
            End Set
        End Property

        Public Property X025_DescrSoggetto() As String
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_DescrSoggettoColumn), String)
                Catch e As InvalidCastException
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Me(dtX025ImportError.X025_DescrSoggettoColumn) = System.Convert.DBNull
                Else
                    ' Truncated to 60 characters, matching the column's MaxLength.
                    Me(dtX025ImportError.X025_DescrSoggettoColumn) = Microsoft.VisualBasic.Left(Value, 60)
                End If
            End Set
        End Property

        Public Property X025_NumIdSoggetto() As Integer
            Get
                Try
                    Return CType(Me(dtX025ImportError.X025_NumIdSoggettoColumn), Integer)
                Catch e As InvalidCastException
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Zero is stored as DBNull, like the other optional integer columns.
                If (Value = 0) Then
                    Me(dtX025ImportError.X025_NumIdSoggettoColumn) = System.Convert.DBNull
                Else
                    Me(dtX025ImportError.X025_NumIdSoggettoColumn) = Value
                End If
            End Set
        End Property

    End Class

End Class
