' Reads, inserts and updates rows of the "eLayoutConfig" book, mapping between database rows and
' CLS_eLayoutConfig_Info objects. Reads go through GetEntityObject, which asks CLS_MAESTRA for the
' book's header table, selects by key and hands the first row to ConvertDataRowToEntityObject.
' Writes go through Insert and Update, which build a field/value list with
' ConvertEntityObjectToFieldValuesList and pass it, with the book name, to the shared book
' functions. Every method uses the ConnectionString property, and each failure is rethrown as a
' new Exception that carries only the inner message.
Imports LORVAVEX.EVRERA.DataAccess
Namespace eBook.DataLayer.InternalBooks
    Public Class CLS_eLayoutConfig_DAL
        Public Const BookName As String = "eLayoutConfig"
        Public Property ConnectionString As String
        ''' <summary>
        ''' Copies the system connection string only when the global config exists and holds a
        ''' non-empty one; otherwise ConnectionString stays Nothing until a caller sets it, and it
        ''' must be set before any data method runs.
        ''' </summary>
        Public Sub New()
            If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function GetEntityObject(Id As Integer) As EntityObjects.InternalBooks.CLS_eLayoutConfig_Info
            Try
                ' The book is addressed by its logical name; CLS_MAESTRA turns that name into the
                ' physical header table on the same connection.
                Dim BOOKDAL As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim TABLENAME As String = BOOKDAL.GetHeaderTableName("eLayoutConfig")
                ' A blank table name aborts here, inside the Try, so the caller receives the outer
                ' "obtener" message with this text embedded in it.
                If String.IsNullOrWhiteSpace(TABLENAME) Then Throw New Exception(String.Format("El libro «{0}» no existe en el sistema de traducción", "eLayoutConfig"))
                ' Id is an Integer, so only digits reach the SQL text; for Id 42 the statement
                ' ends in "where CVE_ENC = 42" (the book's key).
                Dim SQLSentence As String = String.Format("SELECT * FROM {0} where CVE_ENC = {1}", TABLENAME, Id)
                Dim DATATABLE As DataTable = SqlHelper.ExecuteDatatable(SQLSentence, ConnectionString)
                ' Only the first row is converted. No table or no rows gives Nothing rather than
                ' an error, so callers must test the result for Nothing.
                If Not DATATABLE Is Nothing AndAlso DATATABLE.Rows.Count > 0 Then
                    Return ConvertDataRowToEntityObject(DATATABLE.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Only ex.Message survives the rethrow; the original exception and its type are
                ' not attached.
                Throw New Exception(String.Format("No es posible obtener el objeto del idioma objetivo del libro de moneda. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Private Function ConvertDataRowToEntityObject(DataRow As DataRow) As EntityObjects.InternalBooks.CLS_eLayoutConfig_Info
            Try
                If DataRow Is Nothing Then Return Nothing ' Nada hay para convertir
                ' A column is copied only when it is not DBNull, so a null column leaves the
                ' property at the value a new CLS_eLayoutConfig_Info starts with. A column missing
                ' from the table makes the DataRow indexer throw, and the Catch turns that into
                ' the conversion message.
                Dim RetVal As New EntityObjects.InternalBooks.CLS_eLayoutConfig_Info
                With RetVal
                    If Not IsDBNull(DataRow("CVE_ENC")) Then .Id = DataRow("CVE_ENC")
                    If Not IsDBNull(DataRow("Name")) Then .Name = DataRow("Name")
                    If Not IsDBNull(DataRow("Description")) Then .Description = DataRow("Description")
                    If Not IsDBNull(DataRow("FileExtention")) Then .FileExtention = DataRow("FileExtention")
                    If Not IsDBNull(DataRow("SeparationType")) Then .SeparationType = DataRow("SeparationType")
                    If Not IsDBNull(DataRow("Separator")) Then .Separator = DataRow("Separator")
                    If Not IsDBNull(DataRow("EndLine")) Then .EndLine = DataRow("EndLine")
                    If Not IsDBNull(DataRow("DecimalSeparator")) Then .DecimalSeparator = DataRow("DecimalSeparator")
                End With
                Return RetVal
            Catch ex As Exception
                Throw New Exception(String.Format("Error al convertir DataRow al objeto de libro de moneda. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Public Function Insert(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutConfig_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    ' The key column is not in the list. InsertinBook gets the book name, the
                    ' seven value columns and the connection, and its Integer result is returned
                    ' unchanged.
                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eLayoutConfig", ConvertEntityObjectToFieldValuesList(EntityObject), Nothing, ConnectionString)
                Else
                    ' Thrown inside the Try, so a Nothing argument also passes through the Catch
                    ' and comes back under the insert message.
                    Throw New Exception("No es posible obtener ObjetoEntidad")
                End If
            Catch ex As Exception
                ' The same text goes to the console and into the thrown exception.
                Console.WriteLine(String.Format("No es posible Ingresar el objeto al libro de monedas. Msg:«{0}»", ex.Message))
                Throw New Exception(String.Format("No es posible Ingresar el objeto al libro de monedas. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Public Function Update(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutConfig_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    ' Uses the same field list as Insert and passes EntityObject.Id as a separate
                    ' argument, so the Id read back as CVE_ENC is what picks the row.
                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook("eLayoutConfig", ConvertEntityObjectToFieldValuesList(EntityObject), Nothing, EntityObject.Id, ConnectionString)
                Else
                    Throw New Exception("No es posible obtener ObjetoEntidad")
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("No es posible actualizar el objeto en el libro de monedas. Msg:«{0}»", ex.Message))
                Throw New Exception(String.Format("No es posible actualizar el objeto en el libro de monedas. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Private Function ConvertEntityObjectToFieldValuesList(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutConfig_Info) As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Try
                Dim RetVal As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Dim FECHAMINIMASQL As Date = New Date(1753, 1, 1)
                With EntityObject
                    ' Column names here must match those read in ConvertDataRowToEntityObject.
                    ' SeparationType is sent as Numero and the other six as Texto. CVE_ENC is left
                    ' out, because Update supplies it separately.
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Name", .Name, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Description", .Description, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FileExtention", .FileExtention, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SeparationType", .SeparationType, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Separator", .Separator, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EndLine", .EndLine, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DecimalSeparator", .DecimalSeparator, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                End With
                Return RetVal
            Catch ex As Exception
                Throw New Exception(String.Format("Error al convertir el objeto de libro de moneda al objeto de clase DataLayer. Msg:«{0}»", ex.Message))
            End Try
        End Function

    End Class
End Namespace
