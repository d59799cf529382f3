' Loads, saves, soft-deletes, imports and copies one book document, which is split into a header
' table and a detail table. Each table is handled by its own data-layer CLS_Book_Document, bound
' to the book's table name. The constructor resolves those names and the current user. Callers
' then pick a document with SetNumDocto, edit dtEnc and dtDet, and persist them with Save, Update
' or Delete. Save writes the header before the details because the detail rows are filled with the
' header key (Cve_Enc) and the document number that the header write yields. The shared Binding
' method reads a related table into a property/value table for template fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DataCommon = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBook.BusinessLayer
''' <summary>
''' An instance keeps state between calls: the two data-layer objects, the header key from the last
''' Save and the parent book id. Both Save and CopyDocumentTo depend on that state.
''' </summary>
Public Class CLS_Book_Document
    ''' <summary>
    ''' Uses the system connection string from the global configuration. The second overload lets
    ''' the caller supply another connection string.
    ''' </summary>
    Public Sub New(ByVal Book As CLS_BookInfo)
        InitializeHelper_Book_Document(Book, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Sub
    Public Sub New(ByVal Book As CLS_BookInfo, ConnectionString As String)
        InitializeHelper_Book_Document(Book, ConnectionString)
    End Sub

    ''' <summary>
    ''' Exposes the header data-layer table directly, so edits made through it are what Save and
    ''' Update write. If the book had no usable header table name, enc stays Nothing and using this
    ''' property raises a NullReferenceException.
    ''' </summary>
    Public Property dtEnc() As DataTable
        Get
            Return Me.enc.dtDocument
        End Get
        Set(ByVal Value As DataTable)
            Me.enc.dtDocument = Value
        End Set
    End Property

    ''' <summary>
    ''' Same as dtEnc but for the detail table. It is Nothing-backed in the same way when the book
    ''' has no detail table name.
    ''' </summary>
    Public Property dtDet() As DataTable
        Get
            Return Me.det.dtDocument
        End Get
        Set(ByVal Value As DataTable)
            Me.det.dtDocument = Value
        End Set
    End Property

    ''' <summary>
    ''' Save writes this value into the header's parent-book column on both new and existing
    ''' documents.
    ''' </summary>
    Public WriteOnly Property ParentBook As Integer
        Set(value As Integer)
            Me.Id_Book_Header = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the header key that the data layer reported after the last successful header write
    ''' in Save. It is 0 before then.
    ''' </summary>
    Public ReadOnly Property HDRId As Integer
        Get
            Return Me.Cve_Enc
        End Get
    End Property

    ''' <summary>
    ''' Set in the constructor to the same object as gUser_Created. Save takes its Login as the
    ''' creator or updater name and uses "SYS" if it has been set to Nothing.
    ''' </summary>
    Public Property UserInfo As PROCNASA.Classes.CLS_USUARIO

    ''' <summary>
    ''' Shared by both constructors. The data-layer objects are created only for non-blank table
    ''' names, so later methods check enc and det for Nothing before using them.
    ''' </summary>
    Private Sub InitializeHelper_Book_Document(ByVal BookInfo As CLS_BookInfo, ByVal ConnectionString As String)
        Dim ObjUs As String
        Me.m_BookInfo = BookInfo
        ' A book made without table names has the engine's (CLS_Book.CreateNormalBookTables: bloqenc_<Id>, bloqdet_<Id>).
        If String.IsNullOrEmpty(m_BookInfo.HeaderTableName) AndAlso m_BookInfo.Id > 0 Then m_BookInfo.HeaderTableName = Functions.GetHeaderTableName(m_BookInfo.Id, ConnectionString)
        If String.IsNullOrEmpty(m_BookInfo.DetailTableName) AndAlso m_BookInfo.Id > 0 Then m_BookInfo.DetailTableName = Functions.GetDetailTableName(m_BookInfo.Id, ConnectionString)
        ' A name that is only whitespace counts as missing, so enc stays Nothing and every header
        ' step below is skipped.
        If m_BookInfo.HeaderTableName IsNot Nothing AndAlso m_BookInfo.HeaderTableName.Trim <> String.Empty Then
            Me.enc = New eBOOK.DataLayer.CLS_Book_Document(m_BookInfo.HeaderTableName, ConnectionString)
        End If
        If m_BookInfo.DetailTableName IsNot Nothing AndAlso m_BookInfo.DetailTableName.Trim <> String.Empty Then
            Me.det = New eBOOK.DataLayer.CLS_Book_Document(m_BookInfo.DetailTableName, ConnectionString)
        End If
        PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "SYSTEM_KEY_PLACEHOLDER"
        ' With no global user logged in, the user record for the "SYS" login is loaded instead.
        If PROCNASA.GLOBAL.gUsuario IsNot Nothing Then
            ObjUs = PROCNASA.GLOBAL.gUsuario.Login
        Else
            ObjUs = "SYS"
        End If
        ' ValidateDocumentforModification reads permission 10 from this object, not from the
        ' global user.
        Me.gUser_Created = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(ObjUs)
        Me.UserInfo = Me.gUser_Created
    End Sub

    ''' <summary>
    ''' Assigning Num_Doc on the data-layer objects selects which document their tables hold.
    ''' ImportDocument reads dtEnc right after this call, so it relies on the tables being filled by
    ''' the assignment.
    ''' </summary>
    Public Sub SetNumDocto(ByVal Num_Doc As Integer)

        Try
            If Not Me.enc Is Nothing Then
                Me.enc.Num_Doc = Num_Doc
            End If
            If Not Me.det Is Nothing Then
                Me.det.Num_Doc = Num_Doc
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("SetNumDocto (Book_Document): {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the header filter before the number, so the filter is already in place when the number
    ''' is applied. The detail table gets no filter in this overload.
    ''' </summary>
    Public Sub SetNumDocto(ByVal Num_Doc As Integer, ByVal PredefinedFilter As String)

        Try
            If Not Me.enc Is Nothing Then
                Me.enc.PredefinedFilter = PredefinedFilter
                Me.enc.Num_Doc = Num_Doc
            End If
            If Not Me.det Is Nothing Then
                Me.det.Num_Doc = Num_Doc
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("SetNumDocto (Book_Document): {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

    ''' <summary>
    ''' Like the previous overload, but each table gets its own filter, again assigned before
    ''' Num_Doc.
    ''' </summary>
    Public Sub SetNumDocto(ByVal Num_Doc As Integer, ByVal PredefinedFilterENC As String, ByVal PredefinedFilterDET As String)
        Try
            If Not Me.enc Is Nothing Then
                Me.enc.PredefinedFilter = PredefinedFilterENC
                Me.enc.Num_Doc = Num_Doc
            End If
            If Not Me.det Is Nothing Then
                Me.det.PredefinedFilter = PredefinedFilterDET
                Me.det.Num_Doc = Num_Doc
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("SetNumDocto (Book_Document): {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the header (argument True) and then the details (argument False). A negative result
    ''' from the header returns at once, so the details are not written. It returns the detail
    ''' result when both tables exist, the header result when only the header exists, and 0 when
    ''' neither does.
    ''' </summary>
    Public Function Update() As Integer
        Dim Res As Integer = 0
        Try
            If Not Me.enc Is Nothing Then
                Res = Me.enc.Update(True)
                If Res < 0 Then
                    Return Res
                End If
            End If
            If Not Me.det Is Nothing Then
                Res = Me.det.Update(False)
                If Res < 0 Then
                    Return Res
                End If
            End If
            Return Res
        Catch ex As Exception
            Dim Message As String = String.Format("Update Manual Usuario (Book_Document): {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Soft delete: a row with a positive document number has it negated, so 42 becomes -42, and
    ''' gets a delete date, then Update persists the change. Rows whose number is already zero,
    ''' negative, null or non-numeric are left alone, so calling Delete twice does not turn numbers
    ''' back to positive.
    ''' </summary>
    Public Function Delete() As Integer
        Try
            Dim NMD As Integer = 0
            Dim Changed As Boolean = If(Not Me.enc Is Nothing AndAlso Not Me.enc.dtDocument Is Nothing AndAlso Me.enc.dtDocument.Rows.Count > 0, True, False)
            Dim drc As DataRow
            If Changed Then
                For Each dr As DataRow In Me.enc.dtDocument.Rows
                    ' Header rows also record the deleting login when a global user exists. Detail
                    ' rows below get only the date.
                    If Not IsDBNull(dr(CLS_BOOK.Column_NUM_DOC)) AndAlso IsNumeric(dr(CLS_BOOK.Column_NUM_DOC)) AndAlso CInt(dr(CLS_BOOK.Column_NUM_DOC)) > 0 Then
                        NMD = dr(CLS_BOOK.Column_NUM_DOC)
                        drc = dr
                        dr(CLS_BOOK.Column_NUM_DOC) = drc(CLS_BOOK.Column_NUM_DOC) * -1
                        dr(CLS_BOOK.Column_BOOK_DELETE_DATE) = Now
                        If Not PROCNASA.GLOBAL.gUsuario Is Nothing Then
                            dr(CLS_BOOK.Column_BOOK_DELETE_BY) = PROCNASA.GLOBAL.gUsuario.Login
                        End If
                    End If
                Next
            End If

            Changed = If(Not Me.det Is Nothing AndAlso Not Me.det.dtDocument Is Nothing AndAlso Me.det.dtDocument.Rows.Count > 0, True, False)
            Dim rows As DataRow() = Nothing
            If Changed Then
                ' CurrentRows leaves out rows already marked Deleted, because reading their values
                ' would throw.
                rows = Me.det.dtDocument.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                If rows.Length > 0 Then
                    For Each FR As DataRow In rows
                        Changed = Not IsDBNull(FR(CLS_BOOK.Column_NUM_DOC)) AndAlso IsNumeric(FR(CLS_BOOK.Column_NUM_DOC)) AndAlso CInt(FR(CLS_BOOK.Column_NUM_DOC)) > 0
                        If Changed Then
                            drc = FR
                            drc(CLS_BOOK.Column_NUM_DOC) = drc(CLS_BOOK.Column_NUM_DOC) * -1
                            FR(CLS_BOOK.Column_BOOK_DELETE_DATE) = Now
                        End If
                    Next
                End If
            End If

            ' The audit entry is pushed even when Update returns a negative result. The caller
            ' receives that result unchanged.
            Dim Res As Integer = Me.Update
            Dim Bit As Welravia.BusinessLayer.CLS_Bitacora = New Welravia.BusinessLayer.CLS_Bitacora
            ' NMD is the last positive number found in the header rows, or 0 if none was found.
            ' The entry is logged only when gUsuario is set.
            If Not PROCNASA.GLOBAL.gUsuario Is Nothing Then
                Bit.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, Welravia.EntityObjects.CLS_BitacoraInfo.eType.BOK, String.Format("Deleted due to eBook delete; BookId: {0}", NMD))
            End If
            Return Res
        Catch ex As Exception
            Dim Message As String = "(CLS_Book_Document.Delete!) " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 only when a header row is loaded, its creator differs from the current login and
    ''' the user lacks permission 10. Otherwise it returns 1, including when no header is loaded.
    ''' The creator comparison trims and ignores case, so " abc " matches "ABC". A loaded header
    ''' with no global user makes Login fail, and the error is rethrown.
    ''' </summary>
    Public Function ValidateDocumentforModification() As Integer
        Try
            Dim dt As DataTable
            Dim res As Boolean
            If Not Me.enc Is Nothing AndAlso Not Me.enc.dtDocument Is Nothing AndAlso Me.enc.dtDocument.Rows.Count > 0 Then
                dt = Me.enc.dtDocument
                ' A matching creator gives False, meaning allowed. Any other creator gives the
                ' negation of permission 10, so a user holding that permission is still allowed.
                res = If(dt.Rows(0)(CLS_HELP.COLUMN_TABEST_CREATED_BY).ToString.Trim.ToUpper = PROCNASA.GLOBAL.gUsuario.Login.Trim.ToUpper, False, Not CType(Me.gUser_Created, PROCNASA.Classes.CLS_ELEMENTO).Permisos(10))
                If res Then
                    Return 0
                End If
                dt = Nothing
            End If
            Return 1
        Catch ex As Exception
            Dim Message As String = "(Functions.ValidateDocumentforModification) " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing and returns 0 when the header table has no rows. A null document number in the
    ''' first header row marks a new document. Otherwise the document is treated as existing.
    ''' </summary>
    Public Function Save() As Integer
        Dim NewCode_Enc As Integer
        Dim ChgCMsg As String = String.Empty
        Dim drArr() As DataRow = Nothing
        Dim dr As DataRow
        Dim mdh As DataTable = Nothing

        Try
            Dim isUpdate As Boolean = If(Not Me.enc Is Nothing AndAlso Not Me.enc.dtDocument Is Nothing AndAlso Me.enc.dtDocument.Rows.Count > 0, True, False)

            If isUpdate Then
                Dim CurrentUserName As String = "SYS"
                Dim isAssigned As Boolean = If(Not UserInfo Is Nothing, True, False)
                If (isAssigned) Then
                    CurrentUserName = UserInfo.Login
                End If
                mdh = Me.enc.dtDocument
                ' For a new document, the creation fields, delete mark and parent book are set,
                ' and the document number is left for the header write to assign.
                If IsDBNull(mdh.Rows(0)(CLS_BOOK.Column_BOOK_NUM_DOCUMENT)) Then
                    mdh.Rows(0)(CLS_BOOK.Column_Book_Id) = Me.m_BookInfo.Id

                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_CREATION_DATE) = Now
                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_CREATED_BY) = CurrentUserName
                    mdh.Rows(0)(CLS_BOOK.Column_Book_DeleteMark) = 0
                    mdh.Rows(0)(CLS_BOOK.Column_Book_ParentBook) = Me.Id_Book_Header
                    If mdh.Columns.Contains(CLS_BOOK.Column_BOOK_CHANGE_STATUS) Then
                        mdh.Rows(0)(CLS_BOOK.Column_BOOK_CHANGE_STATUS) = 1
                    End If
                Else
                    ' For an existing document, the update stamp is refreshed, the query count is
                    ' reset to 0 and the delete mark is cleared to 0. A soft-deleted number keeps
                    ' its negative sign.
                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_UPDATE_DATE) = DateTime.Now
                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_UPDATE_DATE) = DateTime.Now
                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_UPDATE_BY) = CurrentUserName
                    mdh.Rows(0)(CLS_BOOK.Column_BOOK_QUERY_COUNT) = 0
                    mdh.Rows(0)(CLS_BOOK.Column_Book_DeleteMark) = 0
                    mdh.Rows(0)(CLS_BOOK.Column_Book_ParentBook) = Me.Id_Book_Header
                    If mdh.Columns.Contains(CLS_BOOK.Column_BOOK_CHANGE_STATUS) Then
                        mdh.Rows(0)(CLS_BOOK.Column_BOOK_CHANGE_STATUS) = 1
                    End If
                End If
                ' The header result is held as text and converted back for the sign check. A
                ' negative value is returned as is, and the details are then not touched.
                ChgCMsg = Me.enc.Update(True)
                If ChgCMsg < 0 Then
                    Return ChgCMsg
                End If

                ' Read after the header write so it holds the key of the row just stored. The
                ' detail rows below are filled with it.
                Me.Cve_Enc = Me.enc.GetCve_Enc

                If Not Me.det Is Nothing AndAlso Not Me.det.dtDocument Is Nothing Then
                    ' The document number is read back from the header row after the write, so a
                    ' new document must have received its number by this point.
                    If Not IsDBNull(Me.enc.dtDocument.Rows(0)(CLS_BOOK.Column_BOOK_NUM_DOCUMENT)) Then
                        NewCode_Enc = Me.enc.dtDocument.Rows(0)(CLS_BOOK.Column_BOOK_NUM_DOCUMENT)
                        ' Both the number and the key must be positive. If either is zero or less,
                        ' the save stops with an exception after the header has already been
                        ' written.
                        If NewCode_Enc > 0 AndAlso Me.Cve_Enc > 0 Then
                            drArr = Me.det.dtDocument.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                            If drArr.Length > 0 Then
                                For Each dr In drArr
                                    ' Only null cells are filled, so detail rows that already
                                    ' exist keep their original book, header, number and creation
                                    ' values.
                                    If IsDBNull(dr(CLS_BOOK.Column_Book_Id)) Then
                                        dr(CLS_BOOK.Column_Book_Id) = Me.m_BookInfo.Id
                                    End If
                                    If IsDBNull(dr(CLS_BOOK.Column_BOOK_HEADER_ID)) Then
                                        dr(CLS_BOOK.Column_BOOK_HEADER_ID) = Me.Cve_Enc
                                    End If
                                    If IsDBNull(dr(CLS_BOOK.Column_BOOK_NUM_DOCUMENT)) Then
                                        dr(CLS_BOOK.Column_BOOK_NUM_DOCUMENT) = NewCode_Enc
                                    End If
                                    If IsDBNull(dr(CLS_BOOK.Column_BOOK_CREATION_DATE)) Then
                                        dr(CLS_BOOK.Column_BOOK_CREATION_DATE) = DateTime.Now
                                    End If
                                    If IsDBNull(dr(CLS_BOOK.Column_BOOK_CREATED_BY)) Then
                                        dr(CLS_BOOK.Column_BOOK_CREATED_BY) = CurrentUserName
                                    End If

                                    If Me.det.dtDocument.Columns.Contains(CLS_BOOK.Column_BOOK_CHANGE_STATUS) AndAlso IsDBNull(dr(CLS_BOOK.Column_BOOK_CHANGE_STATUS)) Then
                                        dr(CLS_BOOK.Column_BOOK_CHANGE_STATUS) = 1
                                    End If

                                    ' Added rows stay Added and are not stamped here. Assigning
                                    ' any null cell above also turns an Unchanged row into
                                    ' Modified, so such a row gets the update stamp too.
                                    If dr.RowState = DataRowState.Modified Then
                                        dr(CLS_BOOK.Column_BOOK_QUERY_COUNT) = 0
                                        dr(CLS_BOOK.Column_BOOK_UPDATE_DATE) = Now
                                    End If

                                Next
                            End If
                            ' The detail result is not checked. The method returns the document
                            ' number whatever the detail write reports.
                            ChgCMsg = Me.det.Update(False)
                            ' Errors from the relational-id calls are swallowed so they cannot
                            ' fail a save whose header and detail tables are already written.
                            Try
                                CLS_IDRELACIONAL.Save(Me.m_BookInfo.Id, NewCode_Enc)
                                CLS_IDRELACIONAL.Update(Me.m_BookInfo.Id, NewCode_Enc, Me.Cve_Enc)
                            Catch
                            End Try
                            Dim Bit As New Welravia.BusinessLayer.CLS_Bitacora
                            If Not PROCNASA.GLOBAL.gUsuario Is Nothing Then
                                Bit.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, Welravia.EntityObjects.CLS_BitacoraInfo.eType.BOK, String.Format("Created by eBook {0} save. Num_Doc/BookId: {1}", Me.m_BookInfo.Name, NewCode_Enc))
                            End If
                            ' Returns the document number, not the header key. The key is
                            ' available through HDRId.
                            Return NewCode_Enc
                        Else
                            Throw New Exception("Could not get a consecutive for this document.")
                        End If
                    End If
                End If
                mdh = Nothing
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("Save Manual Usuario (Book_Document): {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

    ''' <summary>
    ''' Replaces this document's tables with a copy of document ImportDocument from book
    ''' ImportBookId. Columns that isReservedName accepts are left at their new-row defaults, and
    ''' only the first source header row is copied.
    ''' </summary>
    Public Sub ImportDocument(ByVal ImportBookId As Integer, ByVal ImportDocument As Integer)

        Dim dr As DataRow
        Dim dr2 As DataRow
        Dim dc As DataColumn
        Dim dc2 As DataColumn
        Try

            Dim Doc As New CLS_Book_Document(New CLS_Book().GetBook(ImportBookId))
            Doc.SetNumDocto(ImportDocument)

            If Not Doc Is Nothing Then
                If Not Doc.dtEnc Is Nothing AndAlso Doc.dtEnc.Rows.Count > 0 Then
                    If Not Me.dtEnc Is Nothing Then
                        ' Clear followed by AcceptChanges drops the old rows without leaving
                        ' deletions to persist, so a later Save sees only the rows added below.
                        Me.dtEnc.Clear()
                        Me.dtEnc.AcceptChanges()
                    Else
                        Throw New Exception("Could not verify current document status (Encabezados: null)")
                    End If
                    If Not Me.dtDet Is Nothing Then
                        Me.dtDet.Clear()
                        Me.dtDet.AcceptChanges()
                    Else
                        Throw New Exception("Could not verify current document status (Detalles: null)")
                    End If

                    ' The new header row becomes Rows(0), which is the only row after the clear.
                    Me.dtEnc.Rows.Add(Me.dtEnc.NewRow)
                    For Each dc In Me.dtEnc.Columns
                        If Not eBOOK.DataLayer.Functions.isReservedName(dc.ColumnName) Then
                            ' Every non-reserved column of this header must also exist in the
                            ' source header. Otherwise the indexer throws, and the error is
                            ' rethrown with this method's prefix.
                            Me.dtEnc.Rows(0)(dc.ColumnName) = Doc.dtEnc.Rows(0)(dc.ColumnName)
                        End If
                    Next

                    If Not Doc.dtDet Is Nothing AndAlso Doc.dtEnc.Rows.Count > 0 Then
                        ' Each source detail row becomes one new Added row here, copying the same
                        ' set of columns as the header.
                        For Each dr In Doc.dtDet.Rows
                            dr2 = Me.dtDet.NewRow
                            For Each dc2 In Me.dtDet.Columns
                                If Not eBOOK.DataLayer.Functions.isReservedName(dc2.ColumnName) Then
                                    dr2(dc2.ColumnName) = dr(dc2.ColumnName)
                                End If
                            Next
                            Me.dtDet.Rows.Add(dr2)
                        Next
                    End If
                Else
                    Throw New Exception(".")
                End If
            Else
                Throw New Exception(".")
            End If
        Catch ex As Exception
            Dim Message As String = "(Book_Document.ImportDocument) " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a document object for the destination book, appends one header row and the detail
    ''' rows, and saves it. The result is what Save returns, normally the new document number. Only
    ''' columns that are non-reserved and present on both sides are copied, so books with different
    ''' layouts can be copied between.
    ''' </summary>
    Public Function CopyDocumentTo(ByVal DestinationBook As Integer) As Integer
        Try
            ' A destination id of zero or less is rejected before any book lookup.
            If DestinationBook <= 0 Then
                Throw New Exception(".")
            End If
            Dim Doc As New CLS_Book_Document(New CLS_Book().GetBook(DestinationBook))
            Dim dr As DataRow
            Dim dr2 As DataRow
            Dim dc As DataColumn
            Dim dc2 As DataColumn
            If Not dtEnc Is Nothing AndAlso dtEnc.Rows.Count > 0 Then
                ' No number is set on the destination object, and the copied header row is read as
                ' Rows(0), so its header table is expected to start empty.
                Doc.dtEnc.Rows.Add(Doc.dtEnc.NewRow)
                For Each dc In Doc.dtEnc.Columns
                    If Not eBOOK.DataLayer.Functions.isReservedName(dc.ColumnName) AndAlso dtEnc.Columns.Contains(dc.ColumnName) Then
                        Doc.dtEnc.Rows(0)(dc.ColumnName) = Me.dtEnc.Rows(0)(dc.ColumnName)
                    End If
                Next
                If Not dtDet Is Nothing AndAlso dtDet.Rows.Count > 0 Then
                    For Each dr In dtDet.Rows
                        dr2 = Doc.dtDet.NewRow
                        For Each dc2 In Doc.dtDet.Columns
                            If Not eBOOK.DataLayer.Functions.isReservedName(dc2.ColumnName) AndAlso dtDet.Columns.Contains(dc2.ColumnName) Then
                                dr2(dc2.ColumnName) = dr(dc2.ColumnName)
                            End If
                        Next
                        Doc.dtDet.Rows.Add(dr2)
                    Next
                End If
                ' The reserved columns are left as DBNull, so if the document-number column is
                ' among them, Save treats the copy as a new document.
                Return Doc.Save
            Else
                Throw New Exception(".")
            End If
        Catch ex As Exception
            Dim Message As String = "(Book_Document.CopyTo) " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies first and soft-deletes this document only after the copy returns. If the copy throws,
    ''' Delete is never reached and the source stays intact. Delete's result is ignored, and the
    ''' copy's result is returned.
    ''' </summary>
    Public Function MoveDocumentTo(ByVal DestinationBook As Integer) As Integer
        Dim Res As Integer = Me.CopyDocumentTo(DestinationBook)
        Me.Delete()
        Return Res
    End Function

    ''' <summary>
    ''' Asks the data layer only when a header table name exists and the loaded header row has a
    ''' positive numeric header id. In every other case the function returns False.
    ''' </summary>
    Public Function DocumentisUsedbyAnother() As Boolean
        Try
            If Me.m_BookInfo.HeaderTableName IsNot Nothing AndAlso Me.m_BookInfo.HeaderTableName.Trim <> String.Empty _
                AndAlso Not Me.dtEnc Is Nothing AndAlso Me.dtEnc.Rows.Count > 0 _
                AndAlso Not IsDBNull(Me.dtEnc.Rows(0)(CLS_BOOK.Column_BOOK_HEADER_ID)) AndAlso IsNumeric(Me.dtEnc.Rows(0)(CLS_BOOK.Column_BOOK_HEADER_ID)) _
                AndAlso CInt(Me.dtEnc.Rows(0)(CLS_BOOK.Column_BOOK_HEADER_ID)) > 0 Then
                Return eBOOK.DataLayer.CLS_IDRELACIONAL.DocumentisUsedinHelp(Me.m_BookInfo.HeaderTableName, CInt(Me.dtEnc.Rows(0)(CLS_BOOK.Column_BOOK_HEADER_ID)))
            End If
        Catch ex As Exception
            Dim Message As String = "(Book_Document.DocumentisUsedbyAnother) " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Descriptor of the book. Its table names may have been filled in by the constructor.
    ''' </summary>
    Private m_BookInfo As CLS_BookInfo
    ''' <summary>
    ''' Header (enc) and detail (det) data-layer objects. Either is Nothing when the book has no
    ''' usable table name for it.
    ''' </summary>
    Private enc As eBOOK.DataLayer.CLS_Book_Document
    Private det As eBOOK.DataLayer.CLS_Book_Document
    Private gUser_Created As PROCNASA.Classes.CLS_USUARIO
    ''' <summary>
    ''' Written by ParentBook and stored in the header by Save.
    ''' </summary>
    Private Id_Book_Header As Integer
    ''' <summary>
    ''' Header key set by Save after the header write, and exposed as HDRId.
    ''' </summary>
    Private Cve_Enc As Integer

#Region "Static Methods"
    ''' <summary>
    ''' Returns a table with one property/value row per template field that shares the key field's
    ''' binding table, using the first row that the query on that table returns. It returns Nothing
    ''' when an input check fails or the related table has no name. It returns an empty table when
    ''' the query finds no rows.
    ''' </summary>
    Public Shared Function Binding(Fields As CLS_Template_Field_Collection, KeyField As CLS_Template_Fields, KeyValue As String, NumDocValue As Object) As DataTable
        Dim res As DataTable = Nothing
        Dim jtres As DataTable
        Dim CField As CLS_Template_Fields
        Dim dr As DataRow

        Dim fr(0) As DataCommon.CLS_GENERAL_FILTER
        Dim hrel As CLS_TabEstInfo
        Dim XRes As DataTable

        If Not Fields Is Nothing AndAlso Fields.Count > 0 Then
            If Not KeyField Is Nothing AndAlso KeyField.BindingTable > 0 AndAlso KeyField.isKeyField AndAlso KeyField.BindingField IsNot Nothing AndAlso KeyField.BindingField.Trim <> String.Empty Then
                Dim fdc As CLS_Template_Field_Collection = CmpFieldsBelong2SameTable(Fields, KeyField)
                If Not fdc Is Nothing AndAlso Fields.Count > 0 Then
                    jtres = New DataTable(eBook.DataLayer.CLS_Book_Document.Column_Book_Document_DocProperties)
                    jtres.Columns.Add(CLS_HELP.Field_Property, GetType(String))
                    jtres.Columns.Add(CLS_HELP.Field_Value, GetType(String))

                    Dim TbM As New CLS_HELP
                    hrel = TbM.GetHelp(KeyField.BindingTable)

                    If Not String.IsNullOrEmpty(hrel.TableName) Then
                        ' When the key field is a relation field with a help id and the related
                        ' table's first field is the document-number column, the key's binding
                        ' field is matched against NumDocValue instead of KeyValue.
                        If (String.Compare(KeyField.FieldType, CLS_HELP.FIELD_TYPE_RELATION, True) = 0 AndAlso KeyField.HelpId > 0) And String.Compare(hrel.Field1, CLS_BOOK.Column_NUM_DOC, True) = 0 Then
                            fr(0) = New DataCommon.CLS_GENERAL_FILTER(DataCommon.CLS_GENERAL_FILTER.JoinFilterOperator.None, KeyField.BindingField, DataCommon.CLS_GENERAL_FILTER.Comparators.Equal, NumDocValue)
                        Else
                            fr(0) = New DataCommon.CLS_GENERAL_FILTER(DataCommon.CLS_GENERAL_FILTER.JoinFilterOperator.None, KeyField.BindingField, DataCommon.CLS_GENERAL_FILTER.Comparators.Equal, KeyValue)
                        End If
                        ' The second filter either fixes the document number to NumDocValue when
                        ' it is a positive number, or else requires a number greater than 0. The
                        ' second case leaves out rows whose number was negated the way Delete
                        ' does.
                        If Not NumDocValue Is Nothing AndAlso IsNumeric(NumDocValue) AndAlso CInt(NumDocValue > 0) Then
                            ReDim Preserve fr(1)
                            fr(1) = New DataCommon.CLS_GENERAL_FILTER(DataCommon.CLS_GENERAL_FILTER.JoinFilterOperator.None, CLS_BOOK.Column_NUM_DOC, DataCommon.CLS_GENERAL_FILTER.Comparators.Equal, NumDocValue)
                        Else
                            ReDim Preserve fr(1)
                            fr(1) = New DataCommon.CLS_GENERAL_FILTER(DataCommon.CLS_GENERAL_FILTER.JoinFilterOperator.None, CLS_BOOK.Column_NUM_DOC, DataCommon.CLS_GENERAL_FILTER.Comparators.Greater_than, 0)
                        End If

                        XRes = eBOOK.DataLayer.Functions.GetSimpleQueryTable(Nothing, hrel.TableName, fr)

                        If Not XRes Is Nothing AndAlso XRes.Rows.Count > 0 Then
                            ' Fields whose binding column is missing from the query result are
                            ' skipped. Values are trimmed strings taken from the first row only.
                            For Each CField In fdc
                                If Not CField Is Nothing AndAlso XRes.Columns.Contains(CField.BindingField) Then
                                    dr = jtres.NewRow
                                    dr(CLS_HELP.Field_Property) = CField.FieldName
                                    dr(CLS_HELP.Field_Value) = XRes.Rows(0)(CField.BindingField).ToString.Trim
                                    jtres.Rows.Add(dr)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If

        Return jtres
    End Function
    ''' <summary>
    ''' Walks Fields in collection order and gathers the non-key fields that come after the key
    ''' field (by higher TabIndex) and are bound to the same table as the key field. Table names are
    ''' compared ignoring case. It returns Nothing when the key field's table has no name, and an
    ''' empty collection when no field qualifies.
    ''' </summary>
    Private Shared Function CmpFieldsBelong2SameTable(ByVal Fields As CLS_Template_Field_Collection, ByVal KeyField As CLS_Template_Fields) As CLS_Template_Field_Collection
        Dim ResColl As CLS_Template_Field_Collection = Nothing
        Dim TempArr As CLS_Template_Field_Collection = Nothing
        Dim CField As CLS_Template_Fields
        Dim hrel As CLS_TabEstInfo
        Dim BaseTable As String
        Dim CompareTable As String
        If Not Fields Is Nothing AndAlso Fields.Count > 0 AndAlso Not KeyField Is Nothing Then
            Dim TbM As New DataLayer.CLS_TAB_EST
            hrel = TbM.GetTab_Est(KeyField.BindingTable)
            TempArr = New CLS_Template_Field_Collection
            If Not String.IsNullOrEmpty(hrel.TableName) Then
                BaseTable = hrel.TableName
                For Each CField In Fields
                    ' Example, for a collection in ascending TabIndex order with the key at 3 on
                    ' table T: a field at 4 on T is added, one at 5 on another table is skipped,
                    ' and one at 6 that is a key on T stops the walk. The fields gathered so far
                    ' are returned.
                    If Not CField Is Nothing AndAlso CField.TabIndex > KeyField.TabIndex AndAlso CField.BindingTable > 0 Then
                        hrel = TbM.GetTab_Est(CField.BindingTable)
                        If Not String.IsNullOrEmpty(hrel.TableName) Then
                            CompareTable = hrel.TableName
                            If String.Compare(BaseTable, CompareTable, True) = 0 Then
                                If Not CField.isKeyField Then
                                    TempArr.Add(CField)
                                Else
                                    Return TempArr
                                End If
                            End If
                        End If
                    End If
                Next
                ResColl = TempArr
            End If
        End If
        Return ResColl
    End Function
#End Region

End Class
End Namespace
