' Wraps the storage and setup of books: it reads, saves and deactivates book records, works out a
' book's type code, and builds each book's header and detail tables. Most calls pass straight to
' the data-access object created in the constructor. Table creation, attachment lookup and
' table-name lookup instead create a new helper object per call, giving it the current connection
' string. The creation path runs VerifyBookStruct, then CreateBook, then Save,
' CreateNormalBookTables and VerifyDefaultBookHelps, in that order. Most failures are written to
' the console and rethrown as a new Exception with a Spanish message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Reflection
Imports LORVAVEX.EVRERA

Namespace eBook.BusinessLayer
    Public Class CLS_Book

#Region " Members "

        ''' <summary>
        ''' Data-access object created once in the constructor and used by most methods. The
        ''' ConnectionString setter keeps its connection string in step with this instance.
        ''' </summary>
        Private _dao As CLS_Conf_Bloq
        ''' <summary>
        ''' Connection string read at each call by the helper objects created per call (CLS_MAESTRA,
        ''' CLS_FileAttach and the nested CLS_Book in VerifyBookStruct). It stays Nothing when the
        ''' global configuration is absent, until the ConnectionString property is set.
        ''' </summary>
        Private _strConnectionString As String

#End Region

#Region " Properties "

        Public Sub New()
            ' The global configuration is optional, so _dao is still created, with a Nothing
            ' connection string, and callers must set ConnectionString before using this instance.
            If Not [GLOBAL].CONFIG Is Nothing Then
                _strConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
            _dao = New CLS_Conf_Bloq(_strConnectionString)
        End Sub

        Public Property ConnectionString() As String
            Get
                Return _strConnectionString
            End Get
            Set(ByVal value As String)
                ' The field is updated first so helper objects created later use the new value,
                ' and the same value is then pushed into the existing _dao.
                _strConnectionString = value
                If Not _dao Is Nothing Then
                    _dao.ConnectionString = _strConnectionString
                End If
            End Set
        End Property

        Public Function GetBook(ByVal BookId As Integer) As CLS_BookInfo
            Return _dao.GetBook(BookId)
        End Function

        Public Function GetBook(ByVal BookName As String) As CLS_BookInfo
            Return _dao.GetBook(BookName)
        End Function

        ''' <summary>
        ''' Chooses insert or update from the Id: 0 means a new record. The Id returned by the
        ''' insert is written back onto the caller's object, so the same instance can then be passed
        ''' to CreateNormalBookTables, which requires Id &gt; 0.
        ''' </summary>
        Public Function Save(ByVal BookInfo As CLS_BookInfo) As Integer
            Try
                If Not BookInfo Is Nothing Then
                    With BookInfo
                        If .Id = 0 Then
                            Dim intBookId As Integer = _dao.Insert(BookInfo)
                            .Id = intBookId
                        Else
                            _dao.Update(BookInfo)
                        End If
                        Return BookInfo.Id
                    End With
                Else
                    ' This exception is caught just below and wrapped again, so the caller sees it
                    ' prefixed with the insert-failure message.
                    Throw New Exception("Información Inválida. Imposible almacenar el Libro.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("No se pudo Insertar el Libro. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                ' Only the original message is carried into the new exception; the caller gets a
                ' plain Exception whose text is the formatted message.
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Eliminación Virtual de un Libro
        ''' </summary>
        ''' <param name="BookId">Id del Libro a Eliminar Logicamente. Sólo Cambia el Estado del Libro a Inactivo</param>
        ''' <returns>Número de filas Modificadas</returns>
        ''' <remarks></remarks>
        Public Function DeleteLogic(ByVal BookId As Integer) As Integer
            ' The result comes straight from _dao, with no wrapping or logging.
            Return _dao.DeleteLogic(BookId)
        End Function

        ''' <summary>
        ''' Looks up attachments whose ProgramSec is "Bloq" and whose IdSec is the book id. Only the
        ''' first match is used, and only its file-name part is returned: "docs\manual.pdf" gives
        ''' "manual.pdf". With no match the result is an empty string.
        ''' </summary>
        Public Function GetRelatedFileName(ByVal BookId As Integer) As String
            Try
                Dim fileAttachDao As New CLS_FileAttach
                ' The attachment object gets this instance's connection string, so it reads from
                ' the same database as _dao.
                fileAttachDao.ConnectionString = ConnectionString
                Dim fileAttachInfo As New CLS_FileAttachInfo
                fileAttachInfo.ProgramSec = "Bloq"
                fileAttachInfo.IdSec = BookId
                Dim listAttach As List(Of CLS_FileAttachInfo) = fileAttachDao.SimpleHelpFindBy(fileAttachInfo)
                If Not listAttach Is Nothing AndAlso listAttach.Count > 0 Then
                    Return IO.Path.GetFileName(listAttach(0).FileName)
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("No se pudieron obtener los Documentos Asociados. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Obtener el Tipo del Libro
        ''' </summary>
        ''' <param name="BookInfo">Información del Libro a Verificar</param>
        ''' <returns>E=Excel,I=Interno(System), W=Directorio de TRabjo, N=Normal</returns>
        ''' <remarks></remarks>
        Public Function GetBookType(ByVal BookInfo As CLS_BookInfo) As String
            Try
                ' Each later flag overrides the earlier ones, so the last true flag in this order
                ' wins. A book that is both Excel and for a module returns "F", and a book with no
                ' flags returns "N".
                Dim rta As String = "N"
                With BookInfo
                    If .IsExcelBook Then
                        rta = "E"
                    End If
                    If .IsInternalBook Then
                        rta = "I"
                    End If
                    If .IsWorkSpace Then
                        rta = "W"
                    End If
                    If .IsVirtualBook Then
                        rta = "V"
                    End If
                    If .isMonthlyBook Then
                        rta = "M"
                    End If
                    If .IsForModule Then
                        rta = "F"
                    End If
                End With
                Return rta
            Catch ex As Exception
                ' On any failure, including a Nothing BookInfo, the error is only written to the
                ' console and an empty string is returned instead of throwing.
                Console.WriteLine("Error en GetBookType: " & ex.TargetSite.Name & "Mensaje: " & ex.Message)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Crear las 2 tablas (Enc y Det) asociadas a un LIbro Normal de MineTra.
        ''' </summary>
        ''' <param name="BookInfo">Información del Libro</param>
        ''' <returns>Id del Libro Creado</returns>
        ''' <remarks></remarks>
        Public Function CreateNormalBookTables(ByVal BookInfo As CLS_BookInfo) As Integer
            Try
                If Not BookInfo Is Nothing Then
                    With BookInfo
                        ' An Id of 0 or less means the book was never saved, because the default
                        ' table names below are built from the Id.
                        If .Id > 0 Then
                            ' An empty or missing stored name falls back to a name built from the
                            ' Id: book 42 gives bloqenc_42 here and bloqdet_42 for the detail
                            ' table. IIf evaluates both branches, so the format call always runs.
                            Dim strTabEnc As String = IIf(Not String.IsNullOrEmpty(.HeaderTableName), .HeaderTableName, String.Format("bloqenc_{0}", .Id))
                            Dim strTabDet As String = IIf(Not String.IsNullOrEmpty(.DetailTableName), .DetailTableName, String.Format("bloqdet_{0}", .Id))
                            Dim daoMaestra As New CLS_MAESTRA With {.ConnectionString = _strConnectionString}
                            Dim intId As Integer = daoMaestra.CreateTabEnc(strTabEnc, .TemplateId)
                            ' The detail table is created only when the header call returns a
                            ' value of 0 or more. A negative result aborts with the header-table
                            ' error, and the value returned on success is the detail call's
                            ' result, not the book Id.
                            If intId >= 0 Then
                                intId = daoMaestra.CreateTabDet(strTabDet, .TemplateId)
                                If intId >= 0 Then
                                    Return intId
                                Else
                                    Throw New Exception("No se pudo Crear la Tabla Detalle del Libro!!!")
                                End If
                            Else
                                Throw New Exception("No se pudo Crear la Tabla Encabezado del Libro!!!")
                            End If
                        Else
                            ' Both the unsaved-book case and the Nothing case raise the same
                            ' message, and it is then wrapped by the catch below.
                            Throw New Exception("Información Errada!!! posible causa: Libro no Almacenado o información nula.")
                        End If
                    End With
                Else
                    Throw New Exception("Información Errada!!! posible causa: Libro no Almacenado o información nula.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("Error Creando las Tablas por Defecto del LIbro/Tipo. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Crear las 2 tablas (Enc y Det) asociadas a un LIbro Normal de MineTra solo con los campos 
        ''' fijos del sistema sin campos personalizados .
        ''' </summary>
        ''' <param name="BookId">Id del Libro</param>
        ''' <returns>Booleano</returns>
        ''' <remarks></remarks>
        Public Function CreateBookTablesOnlyFixedFields(ByVal BookId As Integer) As Boolean
            Dim ok As Boolean
            ' A new CLS_MAESTRA is created per call with the current connection string, and its
            ' Boolean result is returned without any exception handling here.
            Dim daoMaestra As New CLS_MAESTRA With {.ConnectionString = _strConnectionString}
            ok = daoMaestra.CreateBookTablesOnlyFixedFields(BookId)
            Return ok
        End Function

        ''' <summary>
        ''' Obtener el último Consecutivo Asignado en un Libro
        ''' </summary>
        ''' <param name="BookId">Id del Libro</param>
        ''' <returns>Número del Último Consecutivo Registrado</returns>
        ''' <remarks></remarks>
        Public Function GetLastAssignedDocumentNumber(ByVal BookId As Integer) As Integer
            ' Calls the shared method of the data-layer class of the same name. Only the id is
            ' passed, so this instance's connection string is not handed to it.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Book.GetLastAssignedDocumentNumber(BookId)
        End Function

        Public Function GetLastAssignedDocumentNumber(ByVal BookName As String) As Integer
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Book.GetLastAssignedDocumentNumber(BookName)
        End Function

        Public Function ChkifBookExists(ByVal BookName As String) As Boolean
            ' Any id of 0 or less counts as not existing.
            Return _dao.GetBookId(BookName) > 0
        End Function

        Public Function GetBookName(ByVal BookId As Integer) As String
            Dim strName As String = String.Empty
            Try
                Dim bookFilter As New CLS_BookInfo
                bookFilter.Id = BookId
                ' Searches with a filter that sets only Id. The first row's name is used only if
                ' its Id is positive; otherwise the result stays an empty string.
                Dim Books As List(Of CLS_BookInfo) = _dao.SimpleHelp_FindBy(bookFilter)
                If Not Books Is Nothing AndAlso Books.Count > 0 AndAlso Books(0).Id > 0 Then
                    strName = Books(0).Name
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("No se pudo obtener el Nombre del Libro. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
            Return strName
        End Function

        ''' <summary>
        ''' Obtener los Campos Obligatorios de un Libro para un Tipo de Sección Específico
        ''' </summary>
        ''' <param name="Tiposec">Tipo de Sección</param>
        ''' <returns>Colección de Campos Fijos, Null si hubo errores</returns>
        ''' <remarks></remarks>
        Public Function GetFixedFields(ByVal Tiposec As String) As CLS_Template_Field_Collection
            Dim Colec As CLS_Template_Field_Collection = Nothing
            Try
                ' Only section type "E" is recognized, and the comparison is case-sensitive. Any
                ' other value, including "e" or Nothing, returns Nothing rather than an empty
                ' collection.
                If Tiposec = "E" Then
                    ' Builds nine fixed header fields in a fixed order: DOCNUM, Estado,
                    ' HIDFECHADOC, HIDCONSECUTIVO, REGISTRO, ENC, GRUP, SUBGRUP and MARCA. Every
                    ' field gets SectionType "E", and a fresh CLS_Template_Fields is created for
                    ' each so no entry is shared.
                    Colec = New CLS_Template_Field_Collection()
                    Dim field As CLS_Template_Fields
                    field = New CLS_Template_Fields()
                    With field
                        .Description = "Documento"
                        .FieldName = "DOCNUM"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.NUMERIC
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Estado"
                        .FieldName = "Estado"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.CHARACTER
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Fecha"
                        .FieldName = "HIDFECHADOC"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.CHARACTER
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Consecutivo "
                        .FieldName = "HIDCONSECUTIVO"
                        ' The field type is set to the raw value 5 here and for REGISTRO, while
                        ' the other fields use named FIELD_TYPES members.
                        .FieldType = 5
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Detalle/línea"
                        .FieldName = "REGISTRO"
                        .FieldType = 5
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Encabezado"
                        .FieldName = "ENC"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.NUMERIC
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Grupo 1"
                        .FieldName = "GRUP"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.NUMERIC
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Grupo 2"
                        .FieldName = "SUBGRUP"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.NUMERIC
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                    field = New CLS_Template_Fields
                    With field
                        .Description = "Marca"
                        .FieldName = "MARCA"
                        .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateStructure.FIELD_TYPES.NUMERIC
                        .SectionType = "E"c
                    End With
                    Colec.Add(field)

                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("No se pudo obtener el Nombre del Libro. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
            Return Colec

        End Function


        ''' <summary>
        ''' Both searches pass the filter object straight to _dao; their difference lies entirely in
        ''' the data-access object.
        ''' </summary>
        Public Function SimpleHelp_FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return _dao.SimpleHelp_FindBy(Book)
        End Function

        Public Function FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return _dao.FindBy(Book)
        End Function

        ''' <summary>
        ''' Looks the book up by its table name through a new CLS_MAESTRA. GetId below looks it up
        ''' by book name through _dao instead.
        ''' </summary>
        Public Function GetBookId(ByVal TableName As String) As Integer
            Dim daoMaestra As New CLS_MAESTRA With {.ConnectionString = _strConnectionString}
            Return daoMaestra.GetBookIdbyTableName(TableName)
        End Function

        Public Function GetId(ByVal BookName As String) As Integer
            Return _dao.GetBookId(BookName)
        End Function

        Public Function GetBookSimpleReport() As System.Data.DataTable
            Return _dao.GetBookSimpleReport()
        End Function

        Public Function GetSimpleHelpTable() As System.Data.DataTable
            Return _dao.GetSimpleHelpTable()
        End Function

        Public Function GetSimpleHelpTable(ByVal TemplateId As Integer) As System.Data.DataTable
            Return _dao.GetSimpleHelpTable(TemplateId)
        End Function

        ''' <summary>
        ''' Verificar si un libro existe, suministrando la información requerida del libro y de la plantilla. Si el libro no existe,
        ''' se crea
        ''' </summary>
        ''' <param name="Book">Información el Libro que se desea verificar/crear</param>
        ''' <param name="Template">Información de la Plantilla</param>
        ''' <param name="BookCreated">Si el libro se creó</param>
        ''' <returns>Id del libro, 0 si el libro no pudo ser creado.</returns>
        ''' <remarks></remarks>
        Public Function VerifyBookStruct(ByVal Book As CLS_BookInfo, ByVal Template As CLS_Template, ByRef BookCreated As Boolean) As Integer
            Try
                BookCreated = False
                ' Requires a book with a non-blank name and a template with at least one field. A
                ' book whose Name is Nothing fails on Trim and ends up wrapped by the outer catch,
                ' like the explicit invalid-structure exception.
                If Not Book Is Nothing AndAlso Book.Name.Trim() <> String.Empty AndAlso Not Template Is Nothing AndAlso Not Template.Fields Is Nothing AndAlso Template.Fields.Count > 0 Then
                    Dim intId As Integer = _dao.GetBookId(Book.Name)
                    If intId > 0 Then
                        BookCreated = False
                        ' The stored record is reloaded and only three properties are taken from
                        ' the caller's book, so the other stored values stay unchanged. Because
                        ' the reloaded record has a positive Id, Save takes the update path.
                        Dim ol As CLS_BookInfo = _dao.GetBook(intId)
                        ol.ModuleName = Book.ModuleName
                        ol.MandatoryProcess = Book.MandatoryProcess
                        ol.MandatoryParameters = Book.MandatoryParameters
                        ' Save failures here are swallowed so an existing book's id is still
                        ' returned. The new CLS_Book is given this instance's
                        ' ConnectionString.
                        Try
                            Dim bookLogic As New CLS_Book()
                            bookLogic.ConnectionString = _strConnectionString
                            bookLogic.Save(ol)
                        Catch ex As Exception
                        End Try
                        ' The template structure is verified again only when the stored book
                        ' already points to a template. The alreadyverified flag it reports is not
                        ' used.
                        If ol.TemplateId > 0 Then
                            Dim alreadyverified As Boolean
                            Template.VerifyTemplateStruct(_strConnectionString, alreadyverified)
                        End If
                        Return intId
                    Else
                        ' BookCreated is set before CreateBook runs, so if creation throws, the
                        ' flag is already True when the exception reaches the caller.
                        BookCreated = True
                        Return CreateBook(New CLS_BookStructure(Book.Name, Book, "", Template))
                    End If
                Else
                    Throw New Exception("Estructura Inválida. Imposible Verificar el Libro.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("Error intentando Verificar un Libro. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Verificar si un libro existe, usando la Estructura Bloq
        ''' </summary>
        ''' <param name="BookStruct">Estructura del Bloq</param>
        ''' <param name="BookCreated">Si el libro se creó</param>
        ''' <returns>Id del libro, 0 si el libro no pudo ser creado.</returns>
        ''' <remarks></remarks>

        Public Function VerifyBookStruct(ByVal BookStruct As CLS_BookStructure, ByRef BookCreated As Boolean) As Integer
            ' A Nothing BookStruct fails here, outside any Try, so that exception reaches the
            ' caller unwrapped.
            Return VerifyBookStruct(BookStruct.Book, BookStruct.Template, BookCreated)
        End Function

        ''' <summary>
        ''' Crear un Libro, sus tablas asociadas y Ayudas por Defecto (Plantillas/Y Campos).
        ''' </summary>
        ''' <param name="BookStruct">Estructura que Contiene la Información del Libro/Anexo/Tablas Asociadas/Ayudas</param>
        ''' <returns>Libro Creado, 0 si hubo errores intentando crearlo.</returns>
        ''' <remarks></remarks>
        Public Function CreateBook(ByVal BookStruct As CLS_BookStructure) As Integer
            Try
                ' Checks only the structure and the book name. A Nothing Template fails on the
                ' next call and is wrapped by the catch.
                If Not BookStruct Is Nothing AndAlso Not BookStruct.Book.Name Is Nothing AndAlso BookStruct.Book.Name.Trim <> String.Empty Then
                    Dim bolAlreadyCreated As Boolean
                    ' The template is verified or created first so its id can be stored on the
                    ' book before Save writes the record.
                    Dim intTemplate As Integer = BookStruct.Template.VerifyTemplateStruct(_strConnectionString, bolAlreadyCreated)
                    With BookStruct.Book
                        .TemplateId = intTemplate
                        ' Save must run before table creation, because CreateNormalBookTables
                        ' needs the Id that Save writes back onto the same object. The id is held
                        ' as a String and converted back to Integer on return.
                        Dim strId As String = Save(BookStruct.Book)
                        CreateNormalBookTables(BookStruct.Book)
                        ' Default helps are looked up by name, so they run only after the book and
                        ' its tables exist.
                        VerifyDefaultBookHelps(.Name)
                        Return strId
                    End With
                Else
                    Throw New Exception("Estructura Errada o Inválida.")
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("Error Intentando Crear el Bloq. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Function

        ''' <summary>
        ''' Verificar y Crear si aplica las Ayudas (Plantillas y Campos) por Defecto Relacionados al Libro
        ''' </summary>
        ''' <param name="BookName">Nombre del Libro</param>
        ''' <remarks></remarks>
        Public Sub VerifyDefaultBookHelps(ByVal BookName As String)
            Try
                ' Scans the public types of the assembly containing this code. Only types whose
                ' direct base type is CLS_BaseDefaultBook match; a class that derives from one of
                ' those subclasses is skipped.
                Dim types() As Type = System.Reflection.Assembly.GetExecutingAssembly().GetExportedTypes()
                If Not types Is Nothing AndAlso types.Length > 0 Then
                    For Each exportedType As Type In types
                        If GetType(DefaultBooks.CLS_BaseDefaultBook).Equals(exportedType.BaseType) Then
                            ' Each matching type is created by full name through its parameterless
                            ' constructor, with its members then read through late binding.
                            Dim obj As Object = System.Reflection.Assembly.GetExecutingAssembly().CreateInstance(exportedType.FullName)
                            ' The Name property is compared with the trimmed, upper-cased book
                            ' name: " ventas " becomes "VENTAS". A default book therefore matches
                            ' only if its Name is upper case. Every matching type has Verify
                            ' called, not just the first.
                            If obj.GetType().UnderlyingSystemType().GetProperty("Name").GetValue(obj, Nothing) = BookName.Trim.ToUpper Then
                                obj.Verify()
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim strMsg As String = String.Format("Error Intentando Verificar/Crear las Ayudas por Defecto del Libro. Error: {0}", ex.Message)
                System.Console.WriteLine(strMsg)
                Throw New Exception(strMsg)
            End Try
        End Sub

        Public Function DocumentExistsInBook(ByVal BookId As Integer, ByVal DocumentId As Integer) As Boolean
            ' Shared data-layer call that, like GetLastAssignedDocumentNumber, receives no
            ' connection string from this instance.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Book.DocumentExistsInBook(BookId, DocumentId)
        End Function

        Public Function GetNumDocFromFilter(ByVal BookId As Integer, ByVal FilterString As String) As Integer
            ' The filter string is passed to _dao exactly as given, without any checking or
            ' rewriting.
            Return _dao.GetNumDocFromFilter(BookId, FilterString)
        End Function

#End Region

    End Class
End Namespace
