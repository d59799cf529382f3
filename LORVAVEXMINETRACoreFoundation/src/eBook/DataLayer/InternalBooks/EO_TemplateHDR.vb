' Maps template page records to CLS_TemplateHeaderPageInfo objects and back, always resolving the
' physical table or book through BookName. Reads build SQL against the table returned by
' GetHeaderTableName, while writes pass CLS_FieldValues lists to InsertinBook and UpdateinBook.
' Every row-to-object conversion goes through GetEntityObject(DataRow), which both the by-id
' lookup and FindBy call. Each public method writes its error to the console and rethrows a new
' exception whose message carries the original one. CLS_TaskList sits alongside, holding only a
' book name and a connection string.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks

    ''' <summary>
    ''' Holds only a book name constant and a connection string, and nothing in this file reads
    ''' either of them.
    ''' </summary>
    Public Class CLS_TaskList
        Public Const BookName As String = "iTaskList"

        Public Property ConnectionString As String

    End Class

    Public Class CLS_Template_HDR_Page

        ''' <summary>
        ''' Key passed to GetHeaderTableName, InsertinBook and UpdateinBook, so changing it
        ''' redirects every read and write in this class at once.
        ''' </summary>
        Public Const BookName As String = "TemplatePages_Sist"


        ''' <summary>
        ''' Returns Nothing when no row has the given id, and throws when the book has no table
        ''' name.
        ''' </summary>
        Public Shared Function GetEntityObject(PageId As Integer) As CLS_TemplateHeaderPageInfo
            Dim EntityObject As CLS_TemplateHeaderPageInfo = Nothing
            Dim ErrMsg As String
            Try
                Dim TableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(TableName) Then

                    ' PageId is an Integer, so it is written as a bare numeric literal. For
                    ' example, id 7 gives "SELECT * FROM <table> where pageid=7".
                    Dim sql As String = String.Format("SELECT * FROM {0} where {1}={2}", TableName, "pageid", PageId)

                    Dim dt = CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only the first returned row is converted, and any further rows are
                        ' ignored.
                        EntityObject = GetEntityObject(dt.Rows(0))
                    End If

                Else
                    Throw New Exception(String.Format("No existe tabla en la BD asociada con el libro [{0}]", TableName))
                End If
            Catch ex As Exception
                ' The "no table" exception thrown above is also caught here, so it reaches the
                ' caller with this prefix added.
                ErrMsg = String.Format("Error recuperando Datos. {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return EntityObject
        End Function

        ''' <summary>
        ''' pageid, pagename and PageDescription must be present, and a DBNull pageid makes CInt
        ''' throw. templateid and pgOrder keep the entity's own defaults when they are DBNull.
        ''' </summary>
        Public Shared Function GetEntityObject(Row As DataRow) As CLS_TemplateHeaderPageInfo
            Dim EntityObject As CLS_TemplateHeaderPageInfo = Nothing
            Dim ErrMsg As String

            Try
                If Row IsNot Nothing Then
                    EntityObject = New CLS_TemplateHeaderPageInfo
                    With EntityObject
                        .Id = CInt(Row("pageid"))

                        If Not IsDBNull(Row("templateid")) Then
                            .TemplateId = CInt(Row("templateid"))
                        End If
                        ' DBNull.ToString gives an empty string, so a null name or description
                        ' becomes "" rather than Nothing.
                        .Name = Row("pagename").ToString().Trim()
                        .Description = Row("PageDescription").ToString().Trim()

                        If Not IsDBNull(Row("pgOrder")) Then
                            .Order = CInt(Row("pgOrder"))
                        End If
                    End With
                Else
                    Throw New Exception("No Row")
                End If
            Catch ex As Exception
                ErrMsg = String.Format("Error recuperando Datos. {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return EntityObject
        End Function


        ''' <summary>
        ''' pageid is left out of the field list, so the book layer's insert sets the key. The
        ''' returned Integer is passed through unchanged from InsertinBook.
        ''' </summary>
        Public Shared Function Insert(Page As CLS_TemplateHeaderPageInfo) As Integer
            Dim ErrMsg As String
            Dim Result As Integer
            Try
                If Page IsNot Nothing Then
                    Dim fv As New List(Of CLS_FieldValues)

                    With Page
                        ' Each value is sent as a string and tagged Texto or Numero, so the book
                        ' layer can tell text fields from numeric ones.
                        fv.Add(New CLS_FieldValues("PageDescription", .Description, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        fv.Add(New CLS_FieldValues("pagename", .Name, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        ' Order and TemplateId are always sent. A value that was DBNull when read
                        ' by GetEntityObject comes back here as the entity default rather than
                        ' NULL.
                        fv.Add(New CLS_FieldValues("pgOrder", CStr(.Order), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        fv.Add(New CLS_FieldValues("templateid", CStr(.TemplateId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    End With

                    'Se inserta el registro en el Libro
                    Result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, fv, Nothing)

                Else
                    Throw New Exception("No Row")
                End If
            Catch ex As Exception
                ErrMsg = String.Format("Error tratando de Insertar el registro en la BD. {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Sends pageid as a field and also passes Math.Abs(Page.Id) as the record key. For
        ''' example, Id -12 targets record 12 while the pageid field carries "-12".
        ''' </summary>
        Public Shared Function Update(Page As CLS_TemplateHeaderPageInfo) As Integer
            Dim ErrMsg As String
            Dim Result As Integer
            Try
                If Page IsNot Nothing Then
                    Dim fv As New List(Of CLS_FieldValues)

                    With Page
                        fv.Add(New CLS_FieldValues("pageid", CStr(.Id), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))

                        fv.Add(New CLS_FieldValues("PageDescription", .Description, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        fv.Add(New CLS_FieldValues("pagename", .Name, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        fv.Add(New CLS_FieldValues("pgOrder", CStr(.Order), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        fv.Add(New CLS_FieldValues("templateid", CStr(.TemplateId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    End With

                    'Se Actualiza el registro en el Libro
                    Result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, fv, Nothing, Math.Abs(Page.Id))

                Else
                    Throw New Exception("No Row")
                End If

            Catch ex As Exception
                ErrMsg = String.Format("Error tratando de Insertar el registro en la BD. {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Works as a query by example. Each property of Page is compared with a freshly
        ''' constructed CLS_TemplateHeaderPageInfo, and an equality filter is added only where they
        ''' differ. A property left at, or deliberately set to, its default value is therefore never
        ''' filtered on.
        ''' </summary>
        Public Shared Function FindBy(Page As CLS_TemplateHeaderPageInfo) As List(Of CLS_TemplateHeaderPageInfo)
            Dim list As List(Of CLS_TemplateHeaderPageInfo) = Nothing
            Dim PageToUpdate As CLS_TemplateHeaderPageInfo
            Dim SqlWhere As StringBuilder
            Dim PageCurrentValues As CLS_TemplateHeaderPageInfo
            Dim ErrMsg As String
            Try
                If Page IsNot Nothing Then
                    Dim TableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(TableName) Then
                        PageToUpdate = New CLS_TemplateHeaderPageInfo
                        ' The builder starts with "AND ", and every clause ends with "AND ". The
                        ' trailing "1=1" in the final SQL closes the chain, so with no filters the
                        ' result is "WHERE 1=1 AND 1=1". With one filter it is "WHERE 1=1 AND
                        ' pagename='X' AND 1=1".
                        SqlWhere = New StringBuilder("AND ")
                        PageCurrentValues = Page

                        ' The text comparison ignores case and surrounding spaces, but the filter
                        ' uses the escaped, untrimmed original value. A Description of Nothing on
                        ' either object makes Trim throw, and that exception is wrapped below.
                        If PageCurrentValues.Description.Trim().ToUpper() <> PageToUpdate.Description.Trim().ToUpper() Then
                            SqlWhere.Append(String.Format("{0}='{1}' AND ", "PageDescription", ModFunciones.sqlEscape(PageCurrentValues.Description)))
                        End If

                        If PageCurrentValues.Id <> PageToUpdate.Id Then
                            ' Numeric values are still routed through sqlEscape after CStr, and
                            ' they are written without quotes.
                            SqlWhere.Append(String.Format("{0}={1} AND ", "pageid", ModFunciones.sqlEscape(CStr(PageCurrentValues.Id))))
                        End If

                        If PageCurrentValues.Name.Trim().ToUpper() <> PageToUpdate.Name.Trim().ToUpper() Then
                            SqlWhere.Append(String.Format("{0}='{1}' AND ", "pagename", ModFunciones.sqlEscape(PageCurrentValues.Name)))
                        End If

                        If PageCurrentValues.Order <> PageToUpdate.Order Then
                            SqlWhere.Append(String.Format("{0}={1} AND ", "pgOrder", ModFunciones.sqlEscape(CStr(PageCurrentValues.Order))))
                        End If

                        If PageCurrentValues.TemplateId <> PageToUpdate.TemplateId Then
                            SqlWhere.Append(String.Format("{0}={1} AND ", "templateid", ModFunciones.sqlEscape(CStr(PageCurrentValues.TemplateId))))
                        End If

                        ' Results are always ordered by pgOrder, whichever filters were applied.
                        Dim sql As String = String.Format("SELECT * FROM {0} WHERE 1=1 {1} 1=1 ORDER BY {2}", TableName, SqlWhere.ToString(), "pgOrder")

                        Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        ' Returns Nothing, not an empty list, when no row matches, so callers must
                        ' check for Nothing.
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            list = New List(Of CLS_TemplateHeaderPageInfo)
                            For Each Row As DataRow In dt.Rows
                                list.Add(GetEntityObject(Row))
                            Next
                        Else
                            PageCurrentValues = Nothing
                        End If
                    End If
                Else
                    ' Reached only when Page is Nothing. An unresolved table name instead skips
                    ' the query, and the method returns Nothing without throwing.
                    Throw New Exception("No existe tabla asociada con el libro")
                End If
            Catch ex As Exception
                ErrMsg = String.Format("Error al Buscar {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return list
        End Function

    End Class

End Namespace
