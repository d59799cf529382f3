Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBOOK.DataLayer
''' <summary>
''' Wraps one DataTable bound to a single database table. Construction loads the table's schema, and
''' setting Num_Doc fills the table with one document's rows. Update then writes the edited rows
''' back through the same adapter.
''' </summary>
Public Class CLS_Book_Document

#Region "Atributos"
    Private _Data As CLS_SQL_DATA
    Private _nameTabla As String
    ''' <summary>
    ''' Set once the insert command has been wrapped, so later header updates don't append the
    ''' identity suffix a second time.
    ''' </summary>
    Private _bAddCommand As Boolean = False
    Private _connectionString As String
    Private _dtDoc As DataTable
    Private _num_Doc As Integer
    ''' <summary>
    ''' Appended to the document query with AND. It must be set before Num_Doc to affect the load,
    ''' and it must not be Nothing, because LoadDocument trims it.
    ''' </summary>
    Private _filterPredefinded As String = String.Empty
#End Region

#Region "Contructor"
    Public Sub New(ByVal TableName As String)
        Inicialize(TableName, CONFIG.SystemConnectionString)
    End Sub

    Public Sub New(ByVal TableName As String, ByVal ConnectionString As String)
        Inicialize(TableName, ConnectionString)
    End Sub
#End Region

#Region "Propiedades"
    Public Property dtDocument() As DataTable
        Get
            Return _dtDoc
        End Get
        Set(ByVal Value As DataTable)
            _dtDoc = Value
        End Set
    End Property

    WriteOnly Property Num_Doc() As Integer
        Set(ByVal Value As Integer)
            _num_Doc = Value
            ' Assigning a number reloads the table at once and discards any rows that were not
            ' saved.
            LoadDocument(Value)
        End Set
    End Property

    WriteOnly Property PredefinedFilter() As String
        Set(ByVal Value As String)
            _filterPredefinded = Value
        End Set
    End Property
#End Region

#Region "Funciones y Procedimientos"

    ''' <summary>
    ''' _Data is created before Schema runs because Schema uses its adapter. The DataTable keeps the
    ''' untrimmed name while queries use the trimmed one, and a Nothing TableName fails on Trim.
    ''' </summary>
    Sub Inicialize(ByVal TableName As String, ByVal ConnectionString As String)
        _connectionString = ConnectionString
        _Data = New CLS_SQL_DATA(ConnectionString)
        _dtDoc = New DataTable(TableName)
        _nameTabla = TableName.Trim
        Schema()
    End Sub

    Sub Schema()
        Try
            If (Not (_nameTabla Is Nothing)) AndAlso (_nameTabla.Trim <> String.Empty) Then
                _Data.SetDataAdapter_("SELECT * FROM " & _nameTabla)
                ' The mapped schema gives the columns, types and keys without loading rows, so new
                ' rows can be added before any document is read.
                _Data.DataAdapter.FillSchema(_dtDoc, SchemaType.Mapped)
                If _dtDoc.Columns.Contains("Deleted") Then _dtDoc.Columns("Deleted").DefaultValue = 0
                If (Not (_dtDoc Is Nothing)) AndAlso (_dtDoc.Columns.Contains("gui_id")) Then
                    ' Guid.NewGuid runs once here, so every row added afterwards gets this same
                    ' value until LoadDocument assigns a fresh one.
                    _dtDoc.Columns("gui_id").DefaultValue = Guid.NewGuid
                End If
            End If
        Catch ex As Exception
            Dim msg As String = "Error al generar Schema Table EB_DOCS:  " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub


    Private Sub LoadDocument(ByVal num_doc As Integer)
        Try
            If (Not (_nameTabla Is Nothing)) AndAlso ( _
            _nameTabla.Trim <> String.Empty) AndAlso (_dtDoc IsNot Nothing) Then
                ' With num_doc 5 and filter "Deleted = 0", the query is "SELECT * FROM T WHERE
                ' num_doc = 5  AND Deleted = 0". With no filter, only a trailing space is added.
                _Data.DataAdapter.SelectCommand.CommandText = String.Format("SELECT * FROM {0} WHERE num_doc = {1} {2}", _nameTabla, num_doc, IIf(_filterPredefinded.Trim <> String.Empty, " AND " & _filterPredefinded, String.Empty))
                ' Clearing first keeps rows of a previously loaded document out of the table.
                _dtDoc.Clear()
                _Data.DataAdapter.Fill(_dtDoc)
                If (Not (_dtDoc Is Nothing)) AndAlso (_dtDoc.Columns.Contains("gui_id")) Then
                    _dtDoc.Columns("gui_id").DefaultValue = Guid.NewGuid
                End If
                ' Leaves all loaded rows Unchanged, so a later Update sends only the edits made
                ' after the load.
                _dtDoc.AcceptChanges()
            End If
        Catch ex As Exception
            Dim msg As String = "Error al tratar de obtener documento " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    Function Update(ByVal isHeader As Boolean) As Integer
        Dim msg As String
        Update = 0
        Try
            ' A table that is empty, or that has no columns, is not written and raises nothing.
            If (_dtDoc IsNot Nothing) AndAlso (_dtDoc.Columns.Count > 0) AndAlso (_dtDoc.Rows.Count > 0) Then
                ' Only a header save swaps in the identity-aware insert command, and only on the
                ' first such call for this instance.
                If (isHeader) AndAlso (_bAddCommand = False) Then
                    ModifyInsertCommand()
                    _bAddCommand = True
                End If
                _Data.DataAdapter.Update(_dtDoc)
            End If
        Catch ex As Exception
            msg = "Error Al tratar de hacer Update " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the adapter's insert command so the inserted row's num_doc comes back. A NULL
    ''' num_doc is replaced by the new identity, and that value is written into the table.
    ''' </summary>
    Function ModifyInsertCommand() As Integer
        Dim msg As String
        Dim AsFisicalName_Header As String = String.Empty
        Dim AsfisicalName_Detail As String = String.Empty
        Try
            If (_dtDoc IsNot Nothing) AndAlso (_dtDoc.Columns.Count > 0) AndAlso (_dtDoc.Rows.Count > 0) Then
                For Each oParam As SqlParameter In _Data.DataAdapter.InsertCommand.Parameters
                    ' Matching is trimmed and case-insensitive. If several parameters map to
                    ' NUM_DOC the last one wins, and if none do, the command is left unchanged.
                    If oParam.SourceColumn.Trim.ToUpper = "NUM_DOC" Then
                        AsFisicalName_Header = oParam.ParameterName
                    End If
                Next
                ' The header key CVE_ENC is an identity: the new document takes it as its number.
                AsfisicalName_Detail = "[" & _nameTabla.Replace("]", "]]") & "]"
                If (AsFisicalName_Header.Trim <> String.Empty) AndAlso (AsfisicalName_Detail.Trim <> String.Empty) Then
                    Dim sIns As SqlCommand
                    Dim modifiedSqlInsert As String
                    Dim cmdModifySqlInsert As SqlCommand
                    sIns = _Data.DataAdapter.InsertCommand
                    ' For a row inserted with num_doc NULL and identity 42, the parameter becomes
                    ' 42 and the row's NUM_DOC is updated to 42. A row inserted with num_doc 7
                    ' keeps 7.
                    modifiedSqlInsert = _Data.DataAdapter.InsertCommand.CommandText & "; Select " & AsFisicalName_Header & " = ISNULL(" & AsFisicalName_Header & ", SCOPE_IDENTITY())" & vbCrLf & "UPDATE " & AsfisicalName_Detail & " SET NUM_DOC = " & AsFisicalName_Header & " WHERE CVE_ENC = SCOPE_IDENTITY();"
                    cmdModifySqlInsert = New SqlCommand
                    cmdModifySqlInsert.CommandText = modifiedSqlInsert
                    cmdModifySqlInsert.CommandTimeout = sIns.CommandTimeout
                    cmdModifySqlInsert.CommandType = sIns.CommandType
                    cmdModifySqlInsert.Connection = sIns.Connection
                    If sIns.Parameters.Count > 0 Then
                        For Each oparam As SqlParameter In sIns.Parameters
                            Select Case oparam.SourceColumn.Trim.ToUpper
                                Case "NUM_DOC"
                                    Dim oParamtmp As New SqlParameter(oparam.ParameterName, oparam.SqlDbType, oparam.Size, oparam.SourceColumn)
                                    ' InputOutput lets the adapter copy the value assigned by the
                                    ' SELECT back into the DataRow's num_doc column after each
                                    ' insert.
                                    oParamtmp.Direction = ParameterDirection.InputOutput
                                    cmdModifySqlInsert.Parameters.Add(oParamtmp)
                                Case Else
                                    ' Only the name, type, size and source column are copied to
                                    ' the new parameters.
                                    cmdModifySqlInsert.Parameters.Add(New SqlParameter(oparam.ParameterName, oparam.SqlDbType, oparam.Size, oparam.SourceColumn))
                            End Select
                        Next
                    End If
                    _Data.DataAdapter.InsertCommand = cmdModifySqlInsert
                    sIns = Nothing
                End If
            End If
        Catch ex As Exception
            msg = "Error al modificar Command Insert " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the CVE_ENC stored for the first row's num_doc. Without a CVE_ENC column, rows or a
    ''' num_doc value, it returns 0.
    ''' </summary>
    Public Function GetCve_Enc() As Integer
        Dim msg As String
        Try
            If (_dtDoc IsNot Nothing) AndAlso (_dtDoc.Columns.Contains("CVE_ENC")) AndAlso (_dtDoc.Rows.Count > 0) AndAlso ( _
            Not IsDBNull(_dtDoc.Rows(0).Item("num_doc"))) Then
                Dim sql As String
                sql = String.Format("SELECT CVE_ENC FROM {0} WHERE num_doc = {1}", _nameTabla, _dtDoc.Rows(0).Item("num_doc"))
                Return SqlHelper.ExecuteScalar(sql, _connectionString)
            End If
        Catch ex As Exception
            msg = String.Format("Error al tratar de obtener maxima  Id Doc {0} ", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


#End Region
End Class
End Namespace
