Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBOOK.DataLayer
    ''' <summary>
    '''      Objeto que acece a datos
    ''' </summary>
    Public Class CLS_Conf_Bloq
        ''' <summary>
        '''     Inicializa el objeto de acceso a datos con la cadena de conexión del sistema
        ''' </summary>
        Public Sub New()
            ' Takes the system connection string only when the global configuration object exists.
            ' Otherwise _ConnectionString stays Nothing, and methods that read ConnectionString
            ' pass Nothing to their helper until the caller assigns the ConnectionString property.
            ' GetBookId(String) is the one method that falls back to the global value by itself
            ' when the field is empty.
            If Not [GLOBAL].CONFIG Is Nothing Then
                _ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        '''     Inicializa el objeto de acceso a datos permitiendo la sobrecarga del connection string
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            ' Stores the given string as it is, with no check for Nothing or empty text. A blank
            ' value is only noticed when the first query runs, except in GetBookId(String), which
            ' swaps an empty field for the global system connection string.
            Me._ConnectionString = ConnectionString
        End Sub

        ''' <summary>
        ''' Backing store for ConnectionString. Most methods read it through the property, while
        ''' GetBookId(String) reads the field directly so it can test it for emptiness before
        ''' choosing between it and the global configuration.
        ''' </summary>
        Private _ConnectionString As String

        ''' <summary>
        ''' Obtiene o establece la cadena de conexión que se usará para el acceso a datos
        ''' </summary>
        Public Property [ConnectionString] As String
            Set(ByVal value As String)
                ' A new value affects only calls made afterwards. Each method reads the connection
                ' string when it builds and runs its statement, and this object keeps no open
                ' connection of its own.
                _ConnectionString = value
            End Set

            Get
                Return _ConnectionString
            End Get
        End Property

#Region " Soporte para transacciones "

        ''' <summary>
        ''' Transacción en uso, para uso de coleciones
        ''' </summary>
        Private _Transaction As CLS_SqlCommandWithTransaction

        ''' <summary>
        ''' Obtiene o establece el uso de una transacción, para su uso en colecciones y objetos padres
        ''' </summary>
        Public Property Transaction As CLS_SqlCommandWithTransaction
            Set(ByVal value As CLS_SqlCommandWithTransaction)
                ' Of all the methods here, only GetBookId(String) consults this value, and when it
                ' is set that lookup runs through the transaction command instead of the
                ' connection string. GetBookId(String, String) uses its own connection argument,
                ' and every other method reads ConnectionString and ignores the transaction.
                Me._Transaction = value
            End Set

            Get
                Return Me._Transaction
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Builds, without running it, one batch that inserts a CL_LIBROS row and then selects
        ''' SCOPE_IDENTITY() cast to INT, so whoever executes it gets the new identity as a single
        ''' scalar. Insert depends on that trailing SELECT. Text values pass through sqlEscape and
        ''' are wrapped in single quotes, while numeric members are concatenated unquoted. Being
        ''' Protected Friend Overridable, a derived class can supply a different script that Insert
        ''' will then run.
        ''' </summary>
        Protected Friend Overridable Function GetInsertScript(ByVal BookInfo As CLS_BookInfo) As String
            Dim result As String = Nothing
            Try
                ' A Nothing argument throws inside the Try, so the catch below rewraps it. The
                ' caller sees 'Ocurrio un error al intentar obtener el script de insercion.
                ' Error:Imposible obtener el script de insercion, el elemento es nulo o no
                ' existe'.
                If Not BookInfo Is Nothing Then
                    With BookInfo
                        ' Header and detail table names become quoted literals only when
                        ' non-empty. Nothing or an empty string produces the literal '', so the
                        ' column receives an empty string, never NULL. A name X becomes 'X' after
                        ' escaping. GetBook(DataRow) reads these two columns back trimmed.
                        Dim headerTable As String = CStr(IIf(Not String.IsNullOrEmpty(.HeaderTableName), String.Format("'{0}'", sqlEscape(.HeaderTableName)), "''"))
                        Dim detailTable As String = CStr(IIf(Not String.IsNullOrEmpty(.DetailTableName), String.Format("'{0}'", sqlEscape(.DetailTableName)), "''"))
                        ' The column list and the VALUES list each hold 38 entries matched by
                        ' position, so a column added or moved on one side must be mirrored on the
                        ' other. Status writes ACTIVO only for eStatus.Active and INACTIVO for any
                        ' other value. EsMensual writes Y or N, the flags write 1 or 0, and
                        ' FechaUltimaModificacion comes from the server's GETDATE(). Notas,
                        ' Documentacion and Icono get '', Eliminado gets 0, and PlantillaOrigenId
                        ' repeats TemplateId.
                        Dim strSql As String = "INSERT INTO CL_LIBROS(Nombre, Descripcion, ConfPlantillasId, FolioInicial, FolioActual, " & _
                            "Status, UltimoUsuario, FechaUltimaModificacion, ReporteFinal, Posicion, EsMensual, ReporteIntermedio," & _
                            " OptionalProcess,OptionalParameters, MandatoryProcess, MandatoryParameters, EsVirtual, EsAreaDeTrabajo, " & _
                            "EsLibroInterno, EsLibroExcel, " & _
                            "Parcial1, Parcial2, Parcial3, Parcial4, " & _
                            "Parcial5, ListaTareas1, ListaTareas2, Carpeta, EsForModule, ModuleName, " & _
                            "IdObjetoObligatorio, Notas, Documentacion, Eliminado, PlantillaOrigenId, TablaEncabezado, TablaDetalle, Icono) " & _
                            "VALUES(" & _
                            "'" & sqlEscape(.Name) & "','" & _
                            sqlEscape(.Description) & "'," & _
                            .TemplateId & ", " & _
                            .InitialFolio & "," & _
                            .ActualFolio & ",'" & _
                            IIf(.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & "','" & _
                            sqlEscape(.LastUser) & "',GETDATE(),'" & _
                            sqlEscape(.Report1) & "'," & _
                            .Position & ",'" & _
                            IIf(.isMonthlyBook, "Y", "N") & "','" & _
                            sqlEscape(.Report2) & "','" & _
                            sqlEscape(.OptionalProcess) & "','" & _
                            sqlEscape(.OptionalParameters) & "','" & _
                            sqlEscape(.MandatoryProcess) & "','" & _
                            sqlEscape(.MandatoryParameters) & "'," & _
                            IIf(.IsVirtualBook, "1", "0") & "," & _
                            IIf(.IsWorkSpace, 1, 0) & "," & _
                            IIf(.IsInternalBook, 1, 0) & "," & _
                            IIf(.IsExcelBook, 1, 0) & ",'" & _
                            sqlEscape(.PartialName1) & "','" & _
                            sqlEscape(.PartialName2) & "','" & _
                            sqlEscape(.PartialName3) & "','" & _
                            sqlEscape(.PartialName4) & "','" & _
                            sqlEscape(.PartialName5) & "'," & _
                            .TaskList1 & "," & _
                            .TaskList2 & ",'" & _
                            sqlEscape(.Folder) & "'," & _
                            IIf(.IsForModule, 1, 0) & ",'" & _
                            sqlEscape(.ModuleName) & "'," & _
                            .IdObjetoObligatorio & _
                            ",'" & "" & "','" & "" & "'," & "0, " & .TemplateId & _
                            "," & headerTable & _
                            "," & detailTable & _
                            ", '" & "" & "')" & "; SELECT CAST(SCOPE_IDENTITY() AS INT)"

                        result = strSql
                    End With
                Else
                    Throw New Exception("Imposible obtener el script de insercion, el elemento es nulo o no existe")
                End If
            Catch ex As Exception
                ' Every failure, including the Nothing check above, leaves as a new plain
                ' Exception whose message is this prefix plus the original message. The original
                ' exception is not attached as InnerException, so its type and stack do not reach
                ' the caller. The same text is also written to the console.
                Dim str As String = "Ocurrio un error al intentar obtener el script de insercion. Error:" & ex.Message
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return result
        End Function

        ''' <summary>
        '''     Inserta un nuevo registro y devuelve el identificador del mismo
        ''' </summary>
        ''' <param name="BookInfo"> Objeto que representa los valores a insertar </param>
        ''' <returns> Un entero que representa el code insertado </returns>
        Public Function Insert(ByVal BookInfo As CLS_BookInfo) As Integer
            Dim result As Integer
            Try
                ' Script errors arrive already wrapped once and are wrapped again here. For
                ' example, a Nothing BookInfo surfaces as 'Ocurrio un error al intentar insertar
                ' el registro. Error:Ocurrio un error al intentar obtener el script de insercion.
                ' Error:Imposible obtener el script de insercion, el elemento es nulo o no
                ' existe'.
                Dim strSql As String = GetInsertScript(BookInfo)
                ' The INSERT yields no result set, so the scalar read here is the value of SELECT
                ' CAST(SCOPE_IDENTITY() AS INT), the identity generated in this batch. The column
                ' list omits Id, so the BookInfo Id member plays no part. The returned object is
                ' converted to Integer implicitly on assignment.
                Dim newId As Integer = SqlHelper.ExecuteScalar(strSql, Me.ConnectionString)
                result = newId
            Catch ex As Exception
                Dim str As String = String.Format("Ocurrio un error al intentar insertar el registro. Error:{0}", ex.Message)
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return result
        End Function

        ''' <summary>
        '''     Actualiza un registro 
        ''' </summary>
        ''' <param name="BookInfo"> Objeto que representa los datos a actualizar </param>
        ''' <returns> El resultado devuelto por la ejecución de la actualización </returns>
        Public Function Update(ByVal BookInfo As CLS_BookInfo) As Integer
            Dim result As Integer
            Try
                ' Unlike Insert, a Nothing BookInfo is not an error here: the block is skipped and
                ' the method returns 0 without touching the database. The name is forced to upper
                ' case by UPPER() while Insert stores it as given. Numeric and flag columns are
                ' sent as quoted strings such as EsVirtual='1' or ListaTareas1='3', so SQL Server
                ' converts them to the column types.
                If Not BookInfo Is Nothing Then
                    With BookInfo
                        ' FechaCierre and FechaUltimaModificacion are formatted yyyy/MM/dd, so
                        ' only the day is sent and any time of day never reaches the database. The
                        ' modification date comes from the object's LastModification rather than
                        ' from GETDATE() as in Insert. TablaEncabezado, TablaDetalle, Notas,
                        ' Documentacion, Eliminado, PlantillaOrigenId and Icono are not in the SET
                        ' list, so they keep the values written at insert time. The row is chosen
                        ' by Id alone.
                        Dim strSql As String = "UPDATE CL_LIBROS SET " & _
                            "Nombre=UPPER('" & sqlEscape(.Name) & _
                            "'), Descripcion='" & sqlEscape(.Description) & _
                            "',ConfPlantillasId=" & .TemplateId & _
                            ",FechaCierre='" & Format(.CloseDate, "yyyy/MM/dd") & _
                            "',Status='" & IIf(.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & _
                            "', UltimoUsuario='" & sqlEscape(.LastUser) & _
                            "', fechaultimamodificacion='" & Format(.LastModification, "yyyy/MM/dd") & _
                            "', ReporteFinal='" & sqlEscape(.Report1) & _
                            "',Posicion=" & .Position & _
                            ",EsMensual='" & IIf(.isMonthlyBook, "Y", "N") & _
                            "',ReporteIntermedio='" & sqlEscape(.Report2) & _
                            "',OptionalProcess='" & sqlEscape(.OptionalProcess) & _
                            "',OptionalParameters='" & sqlEscape(.OptionalParameters) & _
                            "',MandatoryProcess='" & sqlEscape(.MandatoryProcess) & _
                            "',MandatoryParameters='" & sqlEscape(.MandatoryParameters) & _
                            "',EsVirtual='" & IIf(.IsVirtualBook, 1, 0) & _
                            "',EsAreaDeTrabajo='" & IIf(.IsWorkSpace, 1, 0) & _
                            "',EsLibroInterno='" & IIf(.IsInternalBook, 1, 0) & _
                            "',EsLibroExcel='" & IIf(.IsExcelBook, 1, 0) & _
                            "',Parcial1='" & sqlEscape(.PartialName1) & _
                            "',Parcial2='" & sqlEscape(.PartialName2) & _
                            "',Parcial3='" & sqlEscape(.PartialName3) & _
                            "',Parcial4='" & sqlEscape(.PartialName4) & _
                            "',Parcial5='" & sqlEscape(.PartialName5) & _
                            "',ListaTareas1='" & .TaskList1 & _
                            "',ListaTareas2='" & .TaskList2 & _
                            "',Carpeta='" & sqlEscape(.Folder) & _
                            "',EsForModule='" & IIf(.IsForModule, 1, 0) & _
                            "',ModuleName='" & sqlEscape(.ModuleName) & _
                            "',IdObjetoObligatorio='" & .IdObjetoObligatorio & _
                            "' WHERE Id=" & .Id & " "
                        ' The result is the affected-row count reported by SqlHelper. A value of 0
                        ' means no row had that Id, which lets callers detect a missing book
                        ' without a separate lookup.
                        Dim updatedRows As Integer = SqlHelper.ExecuteNonQuery(strSql, Me.ConnectionString)
                        result = updatedRows
                    End With
                End If
            Catch ex As Exception
                Dim str As String = String.Format("Ocurrio un error al intentar actualizar el registro. Error:{0}", ex.Message)
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return result
        End Function

        ''' <summary>
        '''     Elimina físicamente un registro
        ''' </summary>
        ''' <param name="BookId"> Identificador del registro a eliminar </param>
        ''' <returns> El resultado devuelto por la ejecución de la eliminación </returns>
        Public Function Delete(ByVal BookId As Integer) As Integer
            Dim result As Integer
            Try
                ' Removes only the CL_LIBROS row with this Id. Rows in the tables that DeleteLogic
                ' clears are left as they are. The returned count is what SqlHelper reports for
                ' this one statement, so it is 0 when the Id is unknown.
                Dim strSql As String = "DELETE FROM CL_LIBROS WHERE Id=" & BookId & " "
                Dim deletedRows As Integer = SqlHelper.ExecuteNonQuery(strSql, ConnectionString)
                result = deletedRows
            Catch ex As Exception
                Dim str As String = "Ocurrio un error al intentar eliminar el registro. Error:" & ex.Message
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return result
        End Function

        ''' <summary>
        '''     Elimina lógicamente un registro
        ''' </summary>
        ''' <param name="BookId"> Identificador del registro a eliminar </param>
        ''' <returns> El resultado devuelto por la ejecución de la eliminación </returns>
        Public Function DeleteLogic(ByVal BookId As Integer) As Integer
            Dim result As Integer
            ' Statements are collected one per line with AppendLine and sent as a single batch
            ' through SQLDisconectedSchema.ExecuteNonQuery. The CL_LIBROS update and the deletes
            ' in the related tables therefore run in one round trip, in the order appended.
            Dim batch As New StringBuilder
            Try
                ' The book row itself is kept: it is marked INACTIVO and stamped with the server
                ' time in FechaEliminacion. Afterwards GetBook(String) no longer finds it, because
                ' that lookup requires STATUS = 'ACTIVO'. GetBook(Integer) and both GetBookId
                ' overloads still return it.
                batch.AppendLine("UPDATE CL_LIBROS SET " & _
                "FechaEliminacion = GETDATE(), " & _
                "Status = 'INACTIVO' " & _
                "WHERE Id = " & BookId & ";")

                ' User assignments for the book are removed by matching LibroId against the book
                ' Id.
                batch.AppendLine("DELETE FROM NC_USUARIOS_LIBROS WHERE LibroId = " & BookId & " ;")

                batch.AppendLine("DELETE FROM CL_CONF_LIBROS_USUARIOS WHERE Id = " & BookId & " ;")

                batch.AppendLine("DELETE FROM CL_LIBROS_SUBTOTALES WHERE Id = " & BookId & " ;")

                ' The header table name is derived by Functions.GetHeaderTableName from the fixed
                ' prefix CL_STA_, not from the book's own TablaEncabezado column. The book's rows
                ' in that table are then removed by IdLibro.
                Dim sqlHeader As String = Functions.GetHeaderTableName("CL_STA_")
                Functions.GetDetailTableName("CL_STA_")

                'La tabla Header y Detail siempre iran en el mismo orden, por que se obtienen de la misma manera 
                batch.AppendLine(String.Format("DELETE FROM {0} WHERE IdLibro = {1}", sqlHeader, BookId))

                ' The count returned is the helper's figure for the whole batch, not a count of
                ' CL_LIBROS rows alone.
                Dim deletedRows As Integer = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(batch.ToString, ConnectionString)
                result = deletedRows
            Catch ex As Exception
                Dim str As String = "Ocurrio un error al intentar eliminar el registro. Error:" & ex.Message
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return result
        End Function

        ''' <summary>
        '''     Busca un CLS_BookInfo por un identificador
        ''' </summary>
        ''' <returns> El objeto CLS_BookInfo encontrado o Nothing </returns>
        Public Function GetBook(ByVal BookId As Integer) As CLS_BookInfo
            ' Returns Nothing when no CL_LIBROS row has this Id, and throws only on database or
            ' mapping errors. Status is not filtered, so inactive and logically deleted books are
            ' returned too.
            Dim book As CLS_BookInfo = Nothing

            Try
                Dim strSql As String = "SELECT * FROM CL_LIBROS WHERE Id=" & BookId
                Dim table As DataTable = SqlHelper.ExecuteDatatable(strSql, Me.ConnectionString)

                Dim hasData As Boolean = If(Not table Is Nothing, table.Rows.Count > 0, False)

                If hasData Then
                    ' Only the first row is mapped. Mapping errors from GetBook(DataRow), such as
                    ' a Nothing row or a column missing from the result, are wrapped by the catch
                    ' below.
                    book = GetBook(table.Rows(0))
                End If
            Catch ex As Exception
                Dim str As String = "Ocurrio un error al intentar obtener el registro. Error:" & ex.Message
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return book
        End Function

        ''' <summary>
        ''' Looks up an active book by exact name. Nothing becomes an empty string before escaping,
        ''' and the name is not trimmed here, although GetBookId trims it. Only rows with STATUS =
        ''' 'ACTIVO' qualify, so logically deleted books are not returned. The query has no ORDER
        ''' BY, so when several active rows share a name, the first row the server returns is the
        ''' one mapped.
        ''' </summary>
        Public Function GetBook(ByVal BookName As String) As CLS_BookInfo
            Dim book As CLS_BookInfo = Nothing

            Try
                Dim strSql As String = "SELECT * FROM CL_LIBROS WHERE Nombre = '" & sqlEscape(If(BookName, String.Empty)) & "' AND STATUS = 'ACTIVO'"
                Dim table As DataTable = SqlHelper.ExecuteDatatable(strSql, Me.ConnectionString)

                Dim hasData As Boolean = If(Not table Is Nothing, table.Rows.Count > 0, False)

                If hasData Then
                    book = GetBook(table.Rows(0))
                End If
            Catch ex As Exception
                Dim str As String = "Ocurrio un error al intentar obtener el registro. Error:" & ex.Message
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return book
        End Function

        ''' <summary>
        '''     Devuelve una clase CLS_BookInfo a partir de un renglon recibido
        ''' </summary>
        ''' <returns> Un objeto CLS_BookInfo que satisface los valores dados </returns>
        Public Function GetBook(ByVal Row As DataRow) As CLS_BookInfo

            ' Maps one row onto a new CLS_BookInfo using the column names in
            ' CLS_BookInfo.FieldMap, so the row must contain every mapped column. Rows from
            ' SimpleHelp_FindBy's three-column query could not pass through here, and that method
            ' maps them itself. Columns guarded by IsDBNull keep the CLS_BookInfo default on NULL.
            ' Text columns use ToString, which turns DBNull into an empty string, followed by
            ' Trim.
            If Not Row Is Nothing Then
                Dim book As CLS_BookInfo = New CLS_BookInfo
                With book
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.Id)) Then
                        .Id = Row(CLS_BookInfo.FieldMap.Id)
                    End If
                    .Name = Row(CLS_BookInfo.FieldMap.Name).ToString.Trim
                    .Description = Row(CLS_BookInfo.FieldMap.Description).ToString.Trim
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.TemplateId)) Then
                        .TemplateId = Row(CLS_BookInfo.FieldMap.TemplateId)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.CreateDate)) Then
                        .CreateDate = Row(CLS_BookInfo.FieldMap.CreateDate)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.CloseDate)) Then
                        .CloseDate = Row(CLS_BookInfo.FieldMap.CloseDate)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.InitialFolio)) Then
                        .InitialFolio = Row(CLS_BookInfo.FieldMap.InitialFolio)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.FolioActual)) Then
                        .ActualFolio = Row(CLS_BookInfo.FieldMap.FolioActual)
                    End If
                    ' Status is set only for the words ACTIVO or INACTIVO after trimming and
                    ' upper-casing, so ' activo ' maps to Active. Any other text leaves Status at
                    ' the CLS_BookInfo default.
                    Select Case Row(CLS_BookInfo.FieldMap.Status).ToString.Trim.ToUpper
                        Case "ACTIVO"
                            .Status = CLS_BookInfo.eStatus.Active
                        Case "INACTIVO"
                            .Status = CLS_BookInfo.eStatus.Inactive
                    End Select

                    .LastUser = Row(CLS_BookInfo.FieldMap.LastUser).ToString.Trim
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.LastModification)) Then
                        .LastModification = Row(CLS_BookInfo.FieldMap.LastModification)
                    End If
                    .Report1 = Row(CLS_BookInfo.FieldMap.Report1).ToString.Trim
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.Position)) Then
                        .Position = Row(CLS_BookInfo.FieldMap.Position)
                    End If
                    ' The monthly flag is set only when the trimmed, upper-cased value equals
                    ' CLS_BookInfo.YES. Insert and Update write Y or N to this column, and NULL or
                    ' any other value leaves the property at its default.
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsMonthlyBook)) AndAlso Row(CLS_BookInfo.FieldMap.IsMonthlyBook).ToString().Trim.ToUpper() = CLS_BookInfo.YES Then
                        .isMonthlyBook = True
                    End If
                    .Report2 = Row(CLS_BookInfo.FieldMap.IntermediateReport).ToString.Trim

                    .OptionalProcess = Row(CLS_BookInfo.FieldMap.OptionalProcess).ToString.Trim
                    .OptionalParameters = Row(CLS_BookInfo.FieldMap.OptionalParameters).ToString.Trim

                    .MandatoryProcess = Row(CLS_BookInfo.FieldMap.MandatoryProcess).ToString.Trim
                    .MandatoryParameters = Row(CLS_BookInfo.FieldMap.MandatoryParameters).ToString.Trim

                    ' EsVirtual is compared with 1 through late binding, so only a value equal to
                    ' 1 sets the flag. The next three flags are instead assigned straight from the
                    ' column value and rely on its conversion to Boolean, where any non-zero
                    ' number becomes True.
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsVirtualBook)) AndAlso Row(CLS_BookInfo.FieldMap.IsVirtualBook) = 1 Then
                        .IsVirtualBook = True
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsWorkSpace)) Then
                        .IsWorkSpace = Row(CLS_BookInfo.FieldMap.IsWorkSpace)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsInternalBook)) Then
                        .IsInternalBook = Row(CLS_BookInfo.FieldMap.IsInternalBook)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsExcelBook)) Then
                        .IsExcelBook = Row(CLS_BookInfo.FieldMap.IsExcelBook)
                    End If
                    .PartialName1 = Row(CLS_BookInfo.FieldMap.PartialName1).ToString.Trim
                    .PartialName2 = Row(CLS_BookInfo.FieldMap.PartialName2).ToString.Trim
                    .PartialName3 = Row(CLS_BookInfo.FieldMap.PartialName3).ToString.Trim
                    .PartialName4 = Row(CLS_BookInfo.FieldMap.PartialName4).ToString.Trim
                    .PartialName5 = Row(CLS_BookInfo.FieldMap.PartialName5).ToString.Trim
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.TaskList1)) Then
                        .TaskList1 = Row(CLS_BookInfo.FieldMap.TaskList1)
                    End If
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.TaskList2)) Then
                        .TaskList2 = Row(CLS_BookInfo.FieldMap.TaskList2)
                    End If
                    .Folder = Row(CLS_BookInfo.FieldMap.Folder).ToString.Trim()
                    ' IsForModule accepts either a numeric 1 or a Boolean True, so the column is
                    ' read correctly whether the provider returns the value as a number or as a
                    ' Boolean.
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IsForModule)) AndAlso (Row(CLS_BookInfo.FieldMap.IsForModule) = 1 OrElse Row(CLS_BookInfo.FieldMap.IsForModule) = True) Then
                        .IsForModule = True
                    End If
                    ' Header and detail table names are read back here, so a loaded book carries
                    ' them into GetInsertScript. Update never writes these two columns.
                    .HeaderTableName = Row(CLS_BookInfo.FieldMap.HeaderTableName).ToString.Trim()
                    .DetailTableName = Row(CLS_BookInfo.FieldMap.DetailTableName).ToString.Trim()
                    .ModuleName = Row(CLS_BookInfo.FieldMap.ModuleName).ToString.Trim()
                    If Not IsDBNull(Row(CLS_BookInfo.FieldMap.IdObjetoObligatorio)) Then
                        .IdObjetoObligatorio = Row(CLS_BookInfo.FieldMap.IdObjetoObligatorio)
                    End If
                End With

                Return book
            Else
                ' This throw sits outside any Try, so direct callers get the message unwrapped.
                ' Calls made through GetBook(Integer), GetBook(String) or FindBy get it wrapped
                ' again by their own catch.
                Throw New Exception("Ocurrio un error al intentar cargar los datos. El renglon recibido es nulo.")
            End If
        End Function

        ''' <summary>
        '''     Obtiene objetos CLS_BookInfo apartir de una consulta dinámica
        ''' </summary>
        ''' <param name="Book">Un objeto BookInfo</param>
        ''' <returns> Una colección de objetos CLS_BookInfo </returns>
        Public Function FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            ' Works as query by example. A fresh CLS_BookInfo supplies the defaults, and every
            ' listed property of Book that differs from its default adds one condition, all joined
            ' with AND. Text properties are compared with String.Compare ignoring case, so a value
            ' that differs from the default only in case adds no filter. Status is never compared
            ' with a default, so it always becomes a condition. Returns Nothing, not an empty
            ' list, when nothing matches.
            Dim bookList As List(Of CLS_BookInfo) = Nothing

            Dim resultList As List(Of CLS_BookInfo) = Nothing
            Dim result As CLS_BookInfo

            Try
                If Not Book Is Nothing Then
                    Dim strSql As String = String.Empty
                    ' itemDefault is built on each call, so the CLS_BookInfo constructor decides
                    ' which values count as "not set". Changing those defaults changes which
                    ' properties this search filters on.
                    Dim itemDefault As New CLS_BookInfo

                    ' Each block appends ' WHERE ...' when nothing has been built yet and ' AND
                    ' ...' otherwise. Because the Status condition below is unconditional, every
                    ' block after it takes the AND branch.
                    If Book.Id <> itemDefault.Id Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Id=" & Book.Id & ""
                        Else
                            strSql = strSql & " AND Id=" & Book.Id & ""
                        End If
                    End If

                    If Book.TemplateId <> itemDefault.TemplateId Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ConfPlantillasId=" & Book.TemplateId & ""
                        Else
                            strSql = strSql & " AND ConfPlantillasId=" & Book.TemplateId & ""
                        End If
                    End If

                    ' Name and Description use LIKE with only a leading %, so they match values
                    ' that end with the given text. Name = 'VENTAS' finds 'LIBRO VENTAS' but not
                    ' 'VENTAS MES'.
                    If String.Compare(Book.Name, itemDefault.Name, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE NOMBRE like '%" & sqlEscape(Book.Name) & "'"
                        Else
                            strSql = strSql & " AND NOMBRE like '%" & sqlEscape(Book.Name) & "'"
                        End If
                    End If

                    ' Status is added whatever its value. eStatus.Active filters ACTIVO and every
                    ' other value filters INACTIVO, so a single call never returns both kinds of
                    ' book.
                    If strSql.Trim = String.Empty Then
                        strSql = strSql & " WHERE status='" & IIf(Book.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & "'"
                    Else
                        strSql = strSql & " AND status='" & IIf(Book.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & "'"
                    End If

                    ' Numeric properties are filtered only when they differ from their default.
                    ' Searching for a value equal to the default therefore adds no condition and
                    ' matches every value of that column.
                    If Book.ActualFolio <> itemDefault.ActualFolio Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE FolioActual=" & Book.ActualFolio & ""
                        Else
                            strSql = strSql & " AND FolioActual=" & Book.ActualFolio & ""
                        End If
                    End If

                    If Book.InitialFolio <> itemDefault.InitialFolio Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE FolioInicial=" & Book.InitialFolio & ""
                        Else
                            strSql = strSql & " AND FolioInicial=" & Book.InitialFolio
                        End If
                    End If

                    If Book.TaskList1 <> itemDefault.TaskList1 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ListaTareas1=" & Book.TaskList1 & ""
                        Else
                            strSql = strSql & " AND ListaTareas1=" & Book.TaskList1
                        End If
                    End If

                    If Book.TaskList2 <> itemDefault.TaskList2 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ListaTareas2=" & Book.TaskList2 & ""
                        Else
                            strSql = strSql & " AND ListaTareas2=" & Book.TaskList2
                        End If
                    End If

                    If String.Compare(Book.Description, itemDefault.Description, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Descripcion LIKE '%" & sqlEscape(Book.Description) & "'"
                        Else
                            strSql = strSql & " AND Descripcion LIKE '%" & sqlEscape(Book.Description) & "'"
                        End If
                    End If

                    If String.Compare(Book.MandatoryParameters, itemDefault.MandatoryParameters, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE MandatoryParameters = '" & sqlEscape(Book.MandatoryParameters) & "'"
                        Else
                            strSql = strSql & " AND MandatoryParameters = '" & sqlEscape(Book.MandatoryParameters) & "'"
                        End If
                    End If

                    If String.Compare(Book.OptionalParameters, itemDefault.OptionalParameters, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE OptionalParameters = '" & sqlEscape(Book.OptionalParameters) & "'"
                        Else
                            strSql = strSql & " AND OptionalParameters = '" & sqlEscape(Book.OptionalParameters) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName1, itemDefault.PartialName1, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial1='" & sqlEscape(Book.PartialName1) & "'"
                        Else
                            strSql = strSql & " AND Parcial1='" & sqlEscape(Book.PartialName1) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName2, itemDefault.PartialName2, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial2='" & sqlEscape(Book.PartialName2) & "'"
                        Else
                            strSql = strSql & " AND Parcial2='" & sqlEscape(Book.PartialName2) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName3, itemDefault.PartialName3, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial3='" & sqlEscape(Book.PartialName3) & "'"
                        Else
                            strSql = strSql & " AND Parcial3='" & sqlEscape(Book.PartialName3) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName4, itemDefault.PartialName4, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial4='" & sqlEscape(Book.PartialName4) & "'"
                        Else
                            strSql = strSql & " AND Parcial4='" & sqlEscape(Book.PartialName4) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName5, itemDefault.PartialName5, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial5='" & sqlEscape(Book.PartialName5) & "'"
                        Else
                            strSql = strSql & " AND Parcial5='" & sqlEscape(Book.PartialName5) & "'"
                        End If
                    End If

                    If String.Compare(Book.MandatoryProcess, itemDefault.MandatoryProcess, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE MandatoryProcess='" & sqlEscape(Book.MandatoryProcess) & "'"
                        Else
                            strSql = strSql & " AND MandatoryProcess='" & sqlEscape(Book.MandatoryProcess) & "'"
                        End If
                    End If

                    If String.Compare(Book.OptionalProcess, itemDefault.OptionalProcess, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE OptionalProcess='" & sqlEscape(Book.OptionalProcess) & "'"
                        Else
                            strSql = strSql & " AND OptionalProcess='" & sqlEscape(Book.OptionalProcess) & "'"
                        End If
                    End If

                    If Book.Position <> itemDefault.Position Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Posicion=" & Book.Position & ""
                        Else
                            strSql = strSql & " AND Posicion=" & Book.Position & ""
                        End If
                    End If

                    If String.Compare(Book.Report2, itemDefault.Report2, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE REPORTEINTERMEDIO='" & sqlEscape(Book.Report2) & "'"
                        Else
                            strSql = strSql & " AND REPORTEINTERMEDIO='" & sqlEscape(Book.Report2) & "'"
                        End If
                    End If

                    If String.Compare(Book.Report1, itemDefault.Report1, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE REPORTEFINAL='" & sqlEscape(Book.Report1) & "'"
                        Else
                            strSql = strSql & " AND REPORTEFINAL='" & sqlEscape(Book.Report1) & "'"
                        End If
                    End If

                    If String.Compare(Book.LastUser, itemDefault.LastUser, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ULTIMOUSUARIO='" & sqlEscape(Book.LastUser) & "'"
                        Else
                            strSql = strSql & " AND ULTIMOUSUARIO='" & sqlEscape(Book.LastUser) & "'"
                        End If
                    End If

                    If String.Compare(Book.Folder, itemDefault.Folder, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Carpeta='" & sqlEscape(Book.Folder) & "'"
                        Else
                            strSql = strSql & " AND Carpeta='" & sqlEscape(Book.Folder) & "'"
                        End If
                    End If

                    ' With TemplateId = 5 and Name = 'ABC' as the only non-default values and
                    ' Status Active, strSql becomes "  WHERE ConfPlantillasId=5 AND NOMBRE like
                    ' '%ABC' AND status='ACTIVO'" appended to CLS_BookInfo.SELECT_ALL. The space
                    ' added here separates the filter from the base query.
                    If strSql.Trim <> String.Empty Then strSql = " " & strSql
                    strSql = CLS_BookInfo.SELECT_ALL & strSql
                    Dim table As DataTable = SqlHelper.ExecuteDatatable(strSql, Me.ConnectionString)

                    ' A Nothing or empty table leaves resultList as Nothing, so callers must test
                    ' for Nothing before iterating.
                    If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
                        bookList = New List(Of CLS_BookInfo)

                        For Each row As DataRow In table.Rows
                            ' Every row goes through GetBook(DataRow), so SELECT_ALL must return
                            ' all the FieldMap columns.
                            result = GetBook(row)

                            If Not result Is Nothing Then
                                bookList.Add(result)
                            End If
                        Next

                        resultList = bookList
                    End If
                Else
                    Throw New Exception("Ocurrio un error al intentar buscar los objetos. La clase recibida es nula.")
                End If
            Catch ex As Exception
                Dim str As String = String.Format("Ocurrio un error al intentar buscar los objetos. Error:{0}", ex.Message)
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return resultList
        End Function

        ''' <summary>
        ''' Applies the same query-by-example filters as FindBy, in the same order and with the same
        ''' always-present Status condition, plus one exact-match filter on ModuleName. It selects
        ''' only ID, NOMBRE and CONFPLANTILLASID directly from CL_LIBROS. The returned objects
        ''' therefore carry just Id, Name and TemplateId, and every other property keeps its
        ''' CLS_BookInfo default. Nothing is returned when no row matches.
        ''' </summary>
        Public Function SimpleHelp_FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Dim bookList As List(Of CLS_BookInfo) = Nothing

            Dim resultList As List(Of CLS_BookInfo) = Nothing

            Try
                If Not Book Is Nothing Then
                    Dim strSql As String = String.Empty
                    Dim itemDefault As New CLS_BookInfo

                    If Book.Id <> itemDefault.Id Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Id=" & Book.Id & ""
                        Else
                            strSql = strSql & " AND Id=" & Book.Id & ""
                        End If
                    End If

                    If Book.TemplateId <> itemDefault.TemplateId Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ConfPlantillasId=" & Book.TemplateId & ""
                        Else
                            strSql = strSql & " AND ConfPlantillasId=" & Book.TemplateId & ""
                        End If
                    End If

                    If String.Compare(Book.Name, itemDefault.Name, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE NOMBRE like '%" & sqlEscape(Book.Name) & "'"
                        Else
                            strSql = strSql & " AND NOMBRE like '%" & sqlEscape(Book.Name) & "'"
                        End If
                    End If

                    If strSql.Trim = String.Empty Then
                        strSql = strSql & " WHERE status='" & IIf(Book.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & "'"
                    Else
                        strSql = strSql & " AND status='" & IIf(Book.Status = CLS_BookInfo.eStatus.Active, "ACTIVO", "INACTIVO") & "'"
                    End If

                    If Book.ActualFolio <> itemDefault.ActualFolio Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE FolioActual=" & Book.ActualFolio & ""
                        Else
                            strSql = strSql & " AND FolioActual=" & Book.ActualFolio & ""
                        End If
                    End If

                    If Book.InitialFolio <> itemDefault.InitialFolio Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE FolioInicial=" & Book.InitialFolio & ""
                        Else
                            strSql = strSql & " AND FolioInicial=" & Book.InitialFolio
                        End If
                    End If

                    If Book.TaskList1 <> itemDefault.TaskList1 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ListaTareas1=" & Book.TaskList1 & ""
                        Else
                            strSql = strSql & " AND ListaTareas1=" & Book.TaskList1
                        End If
                    End If

                    If Book.TaskList2 <> itemDefault.TaskList2 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ListaTareas2=" & Book.TaskList2 & ""
                        Else
                            strSql = strSql & " AND ListaTareas2=" & Book.TaskList2
                        End If
                    End If

                    If String.Compare(Book.Description, itemDefault.Description, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Descripcion LIKE '%" & sqlEscape(Book.Description) & "'"
                        Else
                            strSql = strSql & " AND Descripcion LIKE '%" & sqlEscape(Book.Description) & "'"
                        End If
                    End If

                    If String.Compare(Book.MandatoryParameters, itemDefault.MandatoryParameters, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE MandatoryParameters = '" & sqlEscape(Book.MandatoryParameters) & "'"
                        Else
                            strSql = strSql & " AND MandatoryParameters = '" & sqlEscape(Book.MandatoryParameters) & "'"
                        End If
                    End If

                    If String.Compare(Book.OptionalParameters, itemDefault.OptionalParameters, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE OptionalParameters = '" & sqlEscape(Book.OptionalParameters) & "'"
                        Else
                            strSql = strSql & " AND OptionalParameters = '" & sqlEscape(Book.OptionalParameters) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName1, itemDefault.PartialName1, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial1='" & sqlEscape(Book.PartialName1) & "'"
                        Else
                            strSql = strSql & " AND Parcial1='" & sqlEscape(Book.PartialName1) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName2, itemDefault.PartialName2, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial2='" & sqlEscape(Book.PartialName2) & "'"
                        Else
                            strSql = strSql & " AND Parcial2='" & sqlEscape(Book.PartialName2) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName3, itemDefault.PartialName3, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial3='" & sqlEscape(Book.PartialName3) & "'"
                        Else
                            strSql = strSql & " AND Parcial3='" & sqlEscape(Book.PartialName3) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName4, itemDefault.PartialName4, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial4='" & sqlEscape(Book.PartialName4) & "'"
                        Else
                            strSql = strSql & " AND Parcial4='" & sqlEscape(Book.PartialName4) & "'"
                        End If
                    End If

                    If String.Compare(Book.PartialName5, itemDefault.PartialName5, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Parcial5='" & sqlEscape(Book.PartialName5) & "'"
                        Else
                            strSql = strSql & " AND Parcial5='" & sqlEscape(Book.PartialName5) & "'"
                        End If
                    End If

                    If String.Compare(Book.MandatoryProcess, itemDefault.MandatoryProcess, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE MandatoryProcess='" & sqlEscape(Book.MandatoryProcess) & "'"
                        Else
                            strSql = strSql & " AND MandatoryProcess='" & sqlEscape(Book.MandatoryProcess) & "'"
                        End If
                    End If

                    If String.Compare(Book.OptionalProcess, itemDefault.OptionalProcess, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE OptionalProcess='" & sqlEscape(Book.OptionalProcess) & "'"
                        Else
                            strSql = strSql & " AND OptionalProcess='" & sqlEscape(Book.OptionalProcess) & "'"
                        End If
                    End If

                    If Book.Position <> itemDefault.Position Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Posicion=" & Book.Position & ""
                        Else
                            strSql = strSql & " AND Posicion=" & Book.Position & ""
                        End If
                    End If

                    If String.Compare(Book.Report2, itemDefault.Report2, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE REPORTEINTERMEDIO='" & sqlEscape(Book.Report2) & "'"
                        Else
                            strSql = strSql & " AND REPORTEINTERMEDIO='" & sqlEscape(Book.Report2) & "'"
                        End If
                    End If

                    If String.Compare(Book.Report1, itemDefault.Report1, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE REPORTEFINAL='" & sqlEscape(Book.Report1) & "'"
                        Else
                            strSql = strSql & " AND REPORTEFINAL='" & sqlEscape(Book.Report1) & "'"
                        End If
                    End If

                    If String.Compare(Book.LastUser, itemDefault.LastUser, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ULTIMOUSUARIO='" & sqlEscape(Book.LastUser) & "'"
                        Else
                            strSql = strSql & " AND ULTIMOUSUARIO='" & sqlEscape(Book.LastUser) & "'"
                        End If
                    End If

                    If String.Compare(Book.Folder, itemDefault.Folder, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE Carpeta='" & sqlEscape(Book.Folder) & "'"
                        Else
                            strSql = strSql & " AND Carpeta='" & sqlEscape(Book.Folder) & "'"
                        End If
                    End If

                    ' ModuleName is the one filter FindBy does not have. It is compared for
                    ' equality, not with LIKE.
                    If String.Compare(Book.ModuleName, itemDefault.ModuleName, True) <> 0 Then
                        If strSql.Trim = String.Empty Then
                            strSql = strSql & " WHERE ModuleName='" & sqlEscape(Book.ModuleName) & "'"
                        Else
                            strSql = strSql & " AND ModuleName='" & sqlEscape(Book.ModuleName) & "'"
                        End If
                    End If

                    If strSql.Trim <> String.Empty Then strSql = " " & strSql
                    strSql = "SELECT ID, NOMBRE, CONFPLANTILLASID from CL_LIBROS" & strSql
                    Dim table As DataTable = SqlHelper.ExecuteDatatable(strSql, Me.ConnectionString)

                    If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
                        Dim _result As CLS_BookInfo
                        bookList = New List(Of CLS_BookInfo)
                        For Each row As DataRow In table.Rows
                            _result = New CLS_BookInfo
                            With _result
                                ' Id and TemplateId are assigned without an IsDBNull check, so a
                                ' NULL in either column raises a conversion error. The catch of
                                ' this method then wraps that error.
                                .Id = row(CLS_BookInfo.FieldMap.Id)
                                .Name = row(CLS_BookInfo.FieldMap.Name).ToString.Trim
                                .TemplateId = row(CLS_BookInfo.FieldMap.TemplateId)
                            End With
                            bookList.Add(_result)
                        Next

                        resultList = bookList
                    End If
                Else
                    Throw New Exception("Ocurrio un error al intentar buscar los objetos. La clase recibida es nula.")
                End If
            Catch ex As Exception
                Dim str As String = String.Format("Ocurrio un error al intentar buscar los conceptos biométricos. Error:{0}", ex.Message)
                Console.WriteLine(str)
                Throw New Exception(str)
            End Try

            Return resultList
        End Function

        ''' <summary>
        '''   Obtiene el reporte simplificado
        ''' </summary>
        ''' <returns>Un <see cref="DataTable"></see>DataTable</returns>
        Public Function GetBookSimpleReport() As DataTable
            Dim result As DataTable = Nothing
            Try
                ' Returns Nombre under the alias Libro, plus the description and last-change
                ' columns, for every CL_LIBROS row, active or not. The query runs through
                ' SQLDisconectedSchema rather than SqlHelper.
                Dim query As String = "SELECT Nombre as Libro, Descripcion, UltimoUsuario, FechaUltimaModificacion FROM CL_LIBROS"

                result = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(query, Me.ConnectionString)
            Catch ex As Exception
                Console.WriteLine(String.Format("Ocurrio un error al intentar obtener el reporte. Error:{0}", ex.Message))
                ' Unlike the other methods, this one rethrows the original exception instead of
                ' wrapping it in a new one, so callers see its own type and message. Throw ex
                ' restarts the stack trace at this line.
                Throw ex
            End Try
            Return result
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            ' Lists name, Id and template of every book with no Status filter, so inactive books
            ' appear too. Nothing here catches exceptions, so they reach the caller as SqlHelper
            ' throws them.
            Dim query As String = "SELECT  a.Nombre,a.Id, a.ConfPlantillasId FROM cl_libros a"
            Dim resultTable As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)

            Return resultTable
        End Function


        Public Function GetSimpleHelpTable(TemplateId As Integer) As DataTable
            ' Same list restricted to one template, with the five partial-name columns added.
            ' TemplateId is an Integer formatted into the text, so 7 produces 'where
            ' a.confplantillasId = 7'.
            Dim query As String = "SELECT  a.Nombre,a.Id,a.ConfPlantillasId,a.Parcial1,a.Parcial2,a.Parcial3,a.Parcial4,a.Parcial5 FROM cl_libros a where a.confplantillasId = {0}"

            Dim resultTable As DataTable = SqlHelper.ExecuteDatatable(String.Format(query, TemplateId), ConnectionString)

            Return resultTable
        End Function

        Public Function GetBookId(ByVal BookName As String) As Integer

            ' Resolves a book's Id by exact, trimmed name with no Status filter, so logically
            ' deleted books still resolve. A Nothing or empty name throws before any query runs.
            ' When Transaction is set, the lookup goes through that command and so through the
            ' caller's transaction. Otherwise it uses _ConnectionString, or the global system
            ' connection string when that field is empty.
            If Not String.IsNullOrEmpty(BookName) Then
                Dim sql As String = String.Format("SELECT L.ID FROM CL_LIBROS L WHERE L.NOMBRE='{0}'", sqlEscape(BookName.Trim))
                If Transaction Is Nothing Then
                    Return SqlHelper.ExecuteScalar(sql, CStr(IIf(String.IsNullOrEmpty(_ConnectionString), [GLOBAL].CONFIG.SystemConnectionString, _ConnectionString)))
                Else
                    Return Transaction.ExecuteScalar(sql)
                End If
            Else
                Throw New Exception("El nombre del libro es requerido")
            End If
        End Function

        Public Function GetBookId(ByVal BookName As String, pConnectionString As String) As Integer

            ' Same lookup against an explicit connection string. It ignores both Transaction and
            ' this object's ConnectionString.
            If Not String.IsNullOrEmpty(BookName) Then
                Dim sql As String = String.Format("SELECT L.ID FROM CL_LIBROS L WHERE L.NOMBRE='{0}'", sqlEscape(BookName.Trim))
                Return SqlHelper.ExecuteScalar(sql, pConnectionString)
            Else
                Throw New Exception("El nombre del libro es requerido")
            End If
        End Function

        ''' <summary>
        '''     Obtiene el siguente Id disponible en CL_LIBROS
        ''' </summary>
        ''' <returns>Entero</returns>
        Public Function GetNextAvailableBookId() As Integer
            ' The next Id is MAX(ID) + 1 at the moment of the read, so a maximum of 41 returns 42.
            ' Nothing is reserved by this call. Insert does not use this value, because its INSERT
            ' leaves Id to the database.
            Dim result As Integer = SqlHelper.ExecuteScalar("SELECT MAX(CL_LIBROS.ID) FROM CL_LIBROS", Me.ConnectionString)

            Return result + 1
        End Function

        ''' <summary>
        '''     Obtiene el número de documentos dado un filtro
        ''' </summary>
        ''' <param name="BookId">Id del libro</param>
        ''' <param name="FilterString">El filtro</param>
        ''' <returns>Entero</returns>
        Public Function GetNumDocFromFilter(BookId As Integer, FilterString As String) As Integer
            ' The book's document table name comes from Functions.GetHeaderTableName using the
            ' book Id. An empty or Nothing name stops here, before any SQL is built, with an error
            ' naming the book Id.
            Dim HeaderTable = Functions.GetHeaderTableName(BookId)

            If String.IsNullOrEmpty(HeaderTable) Then
                Throw New Exception(String.Format("No se pudo extraer la tabla de documentos del libro {0}", BookId))
            End If

            ' FilterString is inserted verbatim after WHERE, so it must be a complete, non-empty
            ' SQL condition written for that table. A filter of 'Status = 1' yields 'SELECT
            ' COUNT(*) FROM <header table> WHERE Status = 1'.
            Dim strSql = String.Format("SELECT COUNT(*) FROM {0} WHERE {1}", HeaderTable, FilterString)

            Dim result As Integer = SqlHelper.ExecuteScalar(strSql, ConnectionString)

            Return result
        End Function


    End Class
End Namespace
