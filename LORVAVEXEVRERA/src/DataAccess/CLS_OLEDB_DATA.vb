' Builds OLE DB connections and data adapters whose insert, update and delete commands are
' generated from a select query, so that a filled DataTable can be saved back through the adapter.
' The connection string comes either from the caller or from one row of an XML settings file. It
' is kept privately until SetConnection_ turns it into the Connection property. SetDataAdapter_
' then pairs a query with that connection, creating the connection on first use.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.OleDb

Namespace DataAccess
Public Class CLS_OLEDB_DATA
    Property Connection As OleDbConnection
    ReadOnly Property DataAdapter As OleDbDataAdapter
    Private Property CommandBuilder As OleDbCommandBuilder
    Property Command As OleDbCommand = New OleDbCommand
    Private StringConnection As String
    Private dt_Config As DataSet
    Public Sub New()

    End Sub
    Public Sub New(ByVal StringConnection As String)
        Me.StringConnection = StringConnection
    End Sub
    ''' <summary>
    ''' Reads the XML file into a DataSet and takes row Registro of its first table. The columns
    ''' server, bd, usuario and password must exist, and an index past the last row throws. When the
    ''' file is absent, the string stays Nothing.
    ''' </summary>
    Public Sub New(ByVal PathConfig As String, ByVal Registro As Integer)
        Dim server As String
        Dim DB As String
        Dim User As String
        Dim Pass As String
        If File.Exists(PathConfig) Then
            dt_Config = New DataSet
            dt_Config.ReadXml(PathConfig)
            server = dt_Config.Tables(0).Rows(Registro)("server")
            DB = dt_Config.Tables(0).Rows(Registro)("bd")
            User = dt_Config.Tables(0).Rows(Registro)("usuario")
            Pass = dt_Config.Tables(0).Rows(Registro)("password")
            ' Uses the SQLOLEDB provider with a SQL login. Persist Security Info=False keeps the
            ' password out of the connection's ConnectionString once it has been opened.
            StringConnection = "Provider=SQLOLEDB;Data Source=" & server & ";User ID=" & User & ";Password=" & Pass & "; Persist Security Info=False;Initial Catalog=" & DB
        End If
    End Sub
    Public Sub SetConnection_()
        Me.SetConnection_(StringConnection)
    End Sub
    Public Sub SetConnection_(ByVal StringConnection As String)
        Try
            Me.Connection = New OleDbConnection(StringConnection)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reuses the current Connection if one exists, so a second call keeps the earlier connection
    ''' instead of rebuilding it from the stored string.
    ''' </summary>
    Public Sub SetDataAdapter_(ByVal query As String)
        If Me.Connection Is Nothing Then SetConnection_()
        SetDataAdapter_(query, Me.Connection)

    End Sub
    ''' <summary>
    ''' Always replaces Connection, even when one is already set.
    ''' </summary>
    Public Sub SetDataAdapter_(ByVal query As String, ByVal StringConnection As String)
        SetConnection_(StringConnection)
        SetDataAdapter_(query, Me.Connection)
    End Sub
    Public Sub SetDataAdapter_(ByVal Query As String, ByVal Connection As OleDbConnection)
        Try
            ' Assigns the backing field, because DataAdapter is read-only from outside the class.
            Me._DataAdapter = New OleDbDataAdapter(Query, Connection)
            ' The builder derives the commands from the select's schema, so the query should read
            ' one table that has a primary key or unique column; otherwise the update and delete
            ' commands can't be generated.
            Me.CommandBuilder = New OleDbCommandBuilder(Me.DataAdapter)
            Me.DataAdapter.InsertCommand = Me.CommandBuilder.GetInsertCommand()
            Me.DataAdapter.UpdateCommand = Me.CommandBuilder.GetUpdateCommand()
            Me.DataAdapter.DeleteCommand = Me.CommandBuilder.GetDeleteCommand()
        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace
