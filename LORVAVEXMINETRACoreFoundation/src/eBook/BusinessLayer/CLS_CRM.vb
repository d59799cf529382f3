' Works out, once at construction, whether a given book is a CRM list and, if so, loads its master
' book's document and a table of field info. LoadCRMData first checks for the CRM install by
' searching for an internal book named CRM_LISTS. Only then does it ask CLS_CRM_LISTCATALOG
' whether the current book is a list and which master book it belongs to. setNumDocto and
' FieldisinParentBook rely on that loaded state, and they do nothing or return False when it is
' missing. Most errors are written to the console rather than raised.
Imports System.io
Imports System.Linq

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects


Namespace eBook.BusinessLayer
Public Class CLS_CRM
    ''' <summary>
    ''' Set only by LoadCRMData, and only when the current book is a CRM list whose master book
    ''' loads with Id &gt; 0.
    ''' </summary>
    Private _ParentBook As EntityObjects.CLS_BookInfo
    Private _IsCRMList As Boolean
    Private _CurrentBook As EntityObjects.CLS_BookInfo
    Private _CRMInstalled As Boolean
    Private _MasterDocument As CLS_Book_Document
    Private _dtFieldsInfo As DataTable

    Public Sub New(ByVal CurrentBook As EntityObjects.CLS_BookInfo)
        _CurrentBook = CurrentBook
        ' All CRM state is computed here once. Assigning CurrentBook later does not recompute
        ' _IsCRMList, _MasterDocument or _dtFieldsInfo.
        LoadCRMData()
    End Sub

    Public ReadOnly Property CurrentBookisCRMList As Boolean
        Get
            Return _IsCRMList
        End Get
    End Property

    Public Property CurrentBook As EntityObjects.CLS_BookInfo
        Get
            Return _CurrentBook
        End Get
        Set(ByVal value As EntityObjects.CLS_BookInfo)
            _CurrentBook = value
        End Set
    End Property

    Public ReadOnly Property isCRMInstalled As Boolean
        Get
            Return _CRMInstalled
        End Get
    End Property

    Public Property MasterDocument As CLS_Book_Document
        Get
            Return _MasterDocument
        End Get
        Set(ByVal value As CLS_Book_Document)
            _MasterDocument = value
        End Set
    End Property

    Public ReadOnly Property dtFieldsInfo As DataTable
        Get
            Return _dtFieldsInfo
        End Get
    End Property

    Private Sub LoadCRMData()
        ' Every exception, including the one CheckCRMInstalled rethrows, is caught and logged
        ' here, so construction does not fail. Fields not yet assigned keep their defaults.
        Try

            _CRMInstalled = CheckCRMInstalled()

            ' A Nothing book, an Id of 0 or less, or no CRM install leaves _IsCRMList False and
            ' skips all other loading.
            If Not _CurrentBook Is Nothing AndAlso _CurrentBook.Id > 0 AndAlso _CRMInstalled Then

                _IsCRMList = isCRMUserList(_CurrentBook.Id)
                If _IsCRMList Then
                    _ParentBook = GetMasterBook(_CurrentBook.Id)
                    If Not _ParentBook Is Nothing AndAlso _ParentBook.Id > 0 Then

                        _MasterDocument = New CLS_Book_Document(_ParentBook)
                        ' Looked up by the list's own id, not the master's. It is assigned only
                        ' after _ParentBook is confirmed, so a non-Nothing dtFieldsInfo implies a
                        ' loaded _ParentBook.
                        _dtFieldsInfo = CLS_CRM_LISTMASTERFIELDS.GetFieldsInfo(_CurrentBook.Id)
                    Else
                        Console.WriteLine("El bloq padre del CRM no pudo cargarse")
                    End If
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error en LoadCRNData: " & ex.Message)
        End Try
    End Sub
    Private Function CheckCRMInstalled() As Boolean
        Try
            Dim bref As New EntityObjects.CLS_BookInfo
            ' The search object asks for an internal book named CRM_LISTS; a single match counts
            ' as installed.
            bref.Name = "CRM_LISTS"
            bref.IsInternalBook = True
            Dim x As New CLS_Conf_Bloq
            Dim res As List(Of EntityObjects.CLS_BookInfo) = x.SimpleHelp_FindBy(bref)
            If Not res Is Nothing AndAlso res.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            With ex
                Dim strerror As String = String.Format("Error en isCRMInstalled: {0}", .Message)
                Console.WriteLine(strerror)
                ' Rethrows a new Exception that carries only the message, and LoadCRMData catches
                ' it.
                Throw New Exception(strerror)
            End With
        End Try
        Return False
    End Function

    ''' <summary>
    ''' On an exception the function reaches its end without a Return, so it yields False, the
    ''' Boolean default.
    ''' </summary>
    Private Function isCRMUserList(listid As Integer) As Boolean
        Try
            Return CLS_CRM_LISTCATALOG.isCRMList(listid)
        Catch ex As Exception
            Console.WriteLine("errro en GetMasterBook: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the master book only when the catalog gives an id greater than 0; for example, an id
    ''' of 0 returns Nothing. Failures are rethrown as a new Exception carrying the message.
    ''' </summary>
    Public Function GetMasterBook(listid As Integer) As EntityObjects.CLS_BookInfo
        Dim bookid As Integer
        Dim blnexec As Boolean

        Try
            bookid = CLS_CRM_LISTCATALOG.GetCRMMasterBookId(listid)
            blnexec = bookid > 0
            If blnexec Then
                Return New CLS_Conf_Bloq().GetBook(bookid)
            End If


        Catch ex As Exception
            With ex
                Dim strerror As String = String.Format("Error en isCRMInstalled: {0}", .Message)
                Console.WriteLine(strerror)
                Throw New Exception(strerror)
            End With
        End Try
        Return Nothing
    End Function

    Public Sub setNumDocto(ByVal DocumentNumber As Integer)
        Try
            ' No-op unless the book is a CRM list whose master document was built; exceptions are
            ' logged and swallowed.
            Dim Execute As Boolean = _IsCRMList AndAlso Not _MasterDocument Is Nothing
            If Execute Then
                _MasterDocument.SetNumDocto(DocumentNumber)
            End If
        Catch ex As Exception
            Console.WriteLine("Error en setNumDocto: " & ex.Message)
            Exit Sub
        End Try
    End Sub

    Public Function FieldisinParentBook(ByVal FieldName As String) As Boolean
        Try
            ' Nothing, blank or whitespace-only names, and reserved column names return False
            ' without touching the table.
            Dim blnexec As Boolean = Not FieldName Is Nothing AndAlso FieldName.Trim <> String.Empty AndAlso Not isReservedColumn(FieldName)
            If blnexec Then
                Dim fieldfilter As DataRow()
                blnexec = Not Me.dtFieldsInfo Is Nothing AndAlso Me.dtFieldsInfo.Rows.Count > 0
                If blnexec Then
                    ' Single quotes are doubled so that a name like O'Neil stays inside the
                    ' filter's string literal.
                    fieldfilter = Me.dtFieldsInfo.Select("c_name='" & FieldName.Replace("'", "''") & "'", String.Empty, DataViewRowState.CurrentRows)
                    ' Only the first matching row is checked. Its c_bookuid is compared with the
                    ' parent's Name after trimming and upper-casing both, so " crm_a " matches
                    ' "CRM_A". _ParentBook is non-Nothing here, because dtFieldsInfo is set only
                    ' after it loads.
                    Return (If(fieldfilter.Length > 0, fieldfilter(0)("c_bookuid").ToString.Trim.ToUpper = _ParentBook.Name.Trim.ToUpper, False))
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error en FieldisinMasterBook: " & ex.Message)
        End Try
        Return False
    End Function

    Private Function isReservedColumn(ByVal Fieldname As String) As Boolean
        Dim reservedcolumnames As String() = {"NUM_DOCTO", "MASTER_BOOK_ID", "INSERTED_LIST_BOOKS", "REVISION_COUNTER", "APPROVERS_FORREVISION", "RESERVED_COLUMN"}
        ' The loop runs from 1 to 6 and indexes with a - 1, covering all six names. UCase makes
        ' the match case-insensitive, but there is no trim, so " NUM_DOCTO" is not treated as
        ' reserved.
        For a As Integer = 1 To reservedcolumnames.Length
            If UCase(Fieldname) = UCase(reservedcolumnames(a - 1)) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
