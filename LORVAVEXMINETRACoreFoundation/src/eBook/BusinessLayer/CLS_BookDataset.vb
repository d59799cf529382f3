' Wraps the data-layer book dataset of the same name. Every constructor creates that object, and
' the class then delegates loading, filtering and saving to it. Each constructor picks the
' matching data-layer overload by book id or name, optional filter, order string, connection
' string or shared transaction, then caches that object's HeaderTable reference. The HeaderTable
' and ConnectionString setters write through to the data-layer object, so both sides hold the same
' values. Update and FillTable forward to it and turn any failure into a new exception whose
' formatted message is also written to the console.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Datasets
Imports DalBookDataset = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Datasets.CLS_BookDataset
Namespace eBook.BusinessLayer
Public Class CLS_BookDataset
    ''' <summary>
    ''' Assigned in every constructor, so the Nothing checks in Update and FillTable only guard the
    ''' call and never switch to another path.
    ''' </summary>
    Private _virtualBook As DalBookDataset
    Private _headerTable As DataTable
    Private _connectionString As String
    ''' <summary>
    ''' Setting the table replaces the reference on this object and on the data-layer dataset, so
    ''' both keep pointing at the same DataTable.
    ''' </summary>
    Property HeaderTable() As DataTable 'Datatable generado durante la edición/procesamiento del libro
        Get
            Return _headerTable
        End Get
        Set(value As DataTable)
            _headerTable = value
            _virtualBook.HeaderTable = _headerTable
        End Set
    End Property
    ''' <summary>
    ''' The getter returns only what was assigned through this setter. The overloads that take
    ''' pConnectionString or a transaction hand their value straight to the data layer and never
    ''' fill this field.
    ''' </summary>
    Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = value
            _virtualBook.ConnectionString = _connectionString
        End Set
    End Property
    Public Sub New(ByVal BookId As Integer)
        _virtualBook = New DalBookDataset(BookId)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookId As Integer, ByVal DesiredFilter As String)
        _virtualBook = New DalBookDataset(BookId, DesiredFilter)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookName As String)
        _virtualBook = New DalBookDataset(BookName)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String)
        _virtualBook = New DalBookDataset(BookName, DesiredFilter)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookId As Integer, ByVal DesiredFilter As String, ByVal OrderString As String)
        _virtualBook = New DalBookDataset(BookId, DesiredFilter, OrderString)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal OrderString As String)
        _virtualBook = New DalBookDataset(BookName, DesiredFilter, OrderString)
        _virtualBook.ConnectionString = _connectionString
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookId As Integer, ByVal DesiredFilter As String, ByVal OrderString As String, ByVal pConnectionString As String)
        _virtualBook = New DalBookDataset(BookId, DesiredFilter, OrderString, pConnectionString)
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal OrderString As String, ByVal pConnectionString As String)
        _virtualBook = New DalBookDataset(BookName, DesiredFilter, OrderString, pConnectionString)
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
        _virtualBook = New DalBookDataset(BookName, DesiredFilter, Transaction)
        _headerTable = _virtualBook.HeaderTable
    End Sub
    Public Sub Update()
        Try
            If _virtualBook IsNot Nothing Then
                _virtualBook.Update()
            End If
        Catch ex As Exception
            ' wrnErrorBook is used as a format string with the original message as argument {0}.
            ' Only that text goes into the new exception, not the original exception object.
            Dim S As String = String.Format(wrnErrorBook, ex.Message)
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Sub
    Public Sub Update(ByVal Transaction As CLS_SqlCommandWithTransaction)
        Try
            If _virtualBook IsNot Nothing Then
                _virtualBook.Update(Transaction)
            End If
        Catch ex As Exception
            Dim S As String = String.Format(wrnErrorBook, ex.Message)
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Sub
    Public Sub FillTable(ByVal predefinedFilter As String)
        Try
            If _virtualBook IsNot Nothing Then
                _virtualBook.FillTable(predefinedFilter)
            End If
        Catch ex As Exception
            ' Same wrapping as Update, but with the wrnErrorBook2 message format.
            Dim S As String = String.Format(wrnErrorBook2, ex.Message)
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Sub
End Class
End Namespace
