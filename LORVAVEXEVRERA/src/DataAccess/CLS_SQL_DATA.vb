' Plays the same role as the OLE DB class, but over SqlClient. It holds a connection string from
' the caller or from an XML settings row, turns it into a SqlConnection on demand, and builds a
' data adapter whose insert, update and delete commands are generated from a select query. Unlike
' the OLE DB variant, connection-string errors are rethrown to the caller, and generated SQL
' brackets identifiers.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient

Namespace DataAccess
Public Class CLS_SQL_DATA
    Property Connection As SqlConnection
    ReadOnly Property DataAdapter As SqlDataAdapter
    Private Property CommandBuilder As SqlCommandBuilder
    Property Command As SqlCommand = New SqlCommand
    Private StringConnection As String
    Private dt_Config As DataSet
    Public Sub New()

    End Sub
    Public Sub New(ByVal StringConnection As String)
        Me.StringConnection = StringConnection
    End Sub
    ''' <summary>
    ''' Row Registro of the first table in the XML file supplies server, bd, usuario and password; a
    ''' missing file leaves the string Nothing.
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
            ' Uses SQL Server authentication with the stored user and password.
            StringConnection = "Data Source=" & server & "; Initial Catalog=" & DB & ";User Id=" & User & ";Password=" & Pass
        End If
    End Sub
    Public Sub SetConnection_()
        Me.SetConnection_(StringConnection)
    End Sub
    Public Sub SetConnection_(ByVal StringConnection As String)
        Try
            ' A malformed string makes the SqlConnection constructor throw ArgumentException,
            ' which the Throw below passes to the caller unchanged.
            Me.Connection = New SqlConnection(StringConnection)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Sub SetDataAdapter_(ByVal query As String)
        ' Creates a connection only when none exists yet; otherwise the existing one is reused.
        If Me.Connection Is Nothing Then SetConnection_()
        SetDataAdapter_(query, Me.Connection)

    End Sub
    Public Sub SetDataAdapter_(ByVal query As String, ByVal StringConnection As String)
        SetConnection_(StringConnection)
        SetDataAdapter_(query, Me.Connection)
    End Sub
    Public Sub SetDataAdapter_(ByVal query As String, ByVal Connection As SqlConnection)
        Try
            Me._DataAdapter = New SqlDataAdapter(query, Connection)
            Me.CommandBuilder = New SqlCommandBuilder(Me.DataAdapter)
            ' Brackets let generated statements handle column names with spaces or reserved words;
            ' for example, a column Order becomes [Order].
            Me.CommandBuilder.QuotePrefix = "["
            Me.CommandBuilder.QuoteSuffix = "]"
            ' Fixing the generated commands on the adapter means a later Update call uses them
            ' directly.
            Me.DataAdapter.InsertCommand = Me.CommandBuilder.GetInsertCommand()
            Me.DataAdapter.UpdateCommand = Me.CommandBuilder.GetUpdateCommand()
            Me.DataAdapter.DeleteCommand = Me.CommandBuilder.GetDeleteCommand()
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetCommand_(ByVal query As String)
        If Me.Command Is Nothing Then SetConnection_()

    End Sub
End Class
End Namespace
