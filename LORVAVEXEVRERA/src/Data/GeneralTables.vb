Namespace Data
    ''' <summary>
    ''' Typed DataSet with the general-purpose tables: the column definitions of a database table
    ''' (DatabaseSchema), value/description pairs (ValueDescriptionDataTable) and the state of a
    ''' progress bar (ProgressTable).
    ''' </summary>
    Public Class GeneralTables
        Inherits DataSet

        ''' <summary>
        ''' The tables are added in this order, so Tables(0) is DatabaseSchema, Tables(1) is
        ''' ValueDescriptionDataTable and Tables(2) is ProgressTable. DataSetName becomes the root
        ''' element name when the set is written as XML.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.DataSetName = "GeneralTables"
            Me.Tables.Add(New DatabaseSchemaDataTable())
            Me.Tables.Add(New ValueDescriptionDataTableDataTable())
            Me.Tables.Add(New ProgressTableDataTable())
        End Sub

        ''' <summary>One row per column of a table: name, SQL type, default, nullability, identity and a script run after it is created.</summary>
        Public Class DatabaseSchemaDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("DatabaseSchema")
                ' Every column has a default, so a row from NewRow holds empty strings, True for
                ' AllowNull and False for IsIdentity rather than DBNull. That lets the typed
                ' getters read a row before anything is set.
                Me.Columns.Add("FieldName", GetType(String)).DefaultValue = String.Empty
                Me.Columns.Add("SQLTypeName", GetType(String)).DefaultValue = String.Empty
                Me.Columns.Add("DefaultValue", GetType(String)).DefaultValue = String.Empty
                Me.Columns.Add("AllowNull", GetType(Boolean)).DefaultValue = True
                Me.Columns.Add("IsIdentity", GetType(Boolean)).DefaultValue = False
                Me.Columns.Add("InitializeQuery", GetType(String)).DefaultValue = String.Empty
                ' Set by name (row("activeRecord")) on the rows that carry only an InitializeQuery.
                Me.Columns.Add("activeRecord", GetType(Boolean)).DefaultValue = True
            End Sub

            ''' <summary>
            ''' This makes NewRow, and rows loaded into this table, instances of DatabaseSchemaRow,
            ''' which is what lets callers cast a row to the typed class.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New DatabaseSchemaRow(builder)
            End Function

            ''' <summary>
            ''' Reports to DataTable the same row class that NewRowFromBuilder creates.
            ''' </summary>
            Protected Overrides Function GetRowType() As Type
                Return GetType(DatabaseSchemaRow)
            End Function

            ''' <summary>
            ''' Clone and Copy build the new table through this, so a copy stays a
            ''' DatabaseSchemaDataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As DataTable
                Return New DatabaseSchemaDataTable()
            End Function
        End Class

        Public Class DatabaseSchemaRow
            Inherits DataRow

            ''' <summary>
            ''' Rows come from the table's NewRow, which reaches this constructor through
            ''' NewRowFromBuilder.
            ''' </summary>
            Friend Sub New(ByVal rb As DataRowBuilder)
                MyBase.New(rb)
            End Sub

            Public Property FieldName As String
                Get
                    ' ToString turns a DBNull value into an empty string, so this getter returns a
                    ' string even for an empty cell.
                    Return Me("FieldName").ToString()
                End Get
                Set(ByVal value As String)
                    Me("FieldName") = value
                End Set
            End Property

            Public Property SQLTypeName As String
                Get
                    Return Me("SQLTypeName").ToString()
                End Get
                Set(ByVal value As String)
                    Me("SQLTypeName") = value
                End Set
            End Property

            Public Property DefaultValue As String
                Get
                    Return Me("DefaultValue").ToString()
                End Get
                Set(ByVal value As String)
                    Me("DefaultValue") = value
                End Set
            End Property

            Public Property AllowNull As Boolean
                Get
                    ' CBool throws InvalidCastException if the cell holds DBNull. Because the
                    ' column defaults to True, that happens only when a caller stores DBNull
                    ' explicitly.
                    Return CBool(Me("AllowNull"))
                End Get
                Set(ByVal value As Boolean)
                    Me("AllowNull") = value
                End Set
            End Property

            Public Property IsIdentity As Boolean
                Get
                    Return CBool(Me("IsIdentity"))
                End Get
                Set(ByVal value As Boolean)
                    Me("IsIdentity") = value
                End Set
            End Property

            Public Property InitializeQuery As String
                Get
                    Return Me("InitializeQuery").ToString()
                End Get
                Set(ByVal value As String)
                    Me("InitializeQuery") = value
                End Set
            End Property
        End Class

        ''' <summary>Value/description pairs, as shown in a list.</summary>
        Public Class ValueDescriptionDataTableDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("ValueDescriptionDataTable")
                ' These columns have no defaults, so a new row holds DBNull in both. The getters
                ' still return an empty string through ToString.
                Me.Columns.Add("Value", GetType(String))
                Me.Columns.Add("Description", GetType(String))
            End Sub

            ''' <summary>
            ''' The cast holds because NewRowFromBuilder creates ValueDescriptionDataTableRow. The
            ''' row is not yet in the table, so the caller must add it with Rows.Add.
            ''' </summary>
            Public Function NewValueDescriptionDataTableRow() As ValueDescriptionDataTableRow
                Return CType(Me.NewRow(), ValueDescriptionDataTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ValueDescriptionDataTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ValueDescriptionDataTableRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New ValueDescriptionDataTableDataTable()
            End Function
        End Class

        Public Class ValueDescriptionDataTableRow
            Inherits DataRow

            Friend Sub New(ByVal rb As DataRowBuilder)
                MyBase.New(rb)
            End Sub

            Public Property Value As String
                Get
                    Return Me("Value").ToString()
                End Get
                Set(ByVal value As String)
                    Me("Value") = value
                End Set
            End Property

            Public Property Description As String
                Get
                    Return Me("Description").ToString()
                End Get
                Set(ByVal value As String)
                    Me("Description") = value
                End Set
            End Property
        End Class

        ''' <summary>The state of a long task: current value, maximum and the message shown.</summary>
        Public Class ProgressTableDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("ProgressTable")
                ' With these defaults a new row reads as 0 of 100 with no message, and the Integer
                ' getters can run on it without a DBNull cast error.
                Me.Columns.Add("Value", GetType(Integer)).DefaultValue = 0
                Me.Columns.Add("Maximum", GetType(Integer)).DefaultValue = 100
                Me.Columns.Add("Message", GetType(String)).DefaultValue = String.Empty
            End Sub

            ''' <summary>
            ''' As in the other tables, this makes NewRow return a ProgressTableRow.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ProgressTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ProgressTableRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New ProgressTableDataTable()
            End Function
        End Class

        Public Class ProgressTableRow
            Inherits DataRow

            Friend Sub New(ByVal rb As DataRowBuilder)
                MyBase.New(rb)
            End Sub

            Public Property Value As Integer
                Get
                    ' CInt converts the stored Integer, and a DBNull here would throw
                    ' InvalidCastException.
                    Return CInt(Me("Value"))
                End Get
                Set(ByVal value As Integer)
                    Me("Value") = value
                End Set
            End Property

            Public Property Maximum As Integer
                Get
                    ' Nothing here checks Value against Maximum, so a value above it or a Maximum
                    ' of 0 is stored as given.
                    Return CInt(Me("Maximum"))
                End Get
                Set(ByVal value As Integer)
                    Me("Maximum") = value
                End Set
            End Property

            Public Property Message As String
                Get
                    Return Me("Message").ToString()
                End Get
                Set(ByVal value As String)
                    Me("Message") = value
                End Set
            End Property
        End Class
    End Class
End Namespace
