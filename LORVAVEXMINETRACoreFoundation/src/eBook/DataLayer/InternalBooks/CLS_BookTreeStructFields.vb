' Reads and writes the rows of the book "TreeStructFields_Sist", which holds the fields configured
' for a tree, turning each row into a CLS_BookTreeStructFieldInfo and back. Every lookup first
' resolves the book's physical table through Functions.GetHeaderTableName, then runs SQL against
' CONFIG.SystemConnectionString. GetEntityObject(Row) is the single mapper from rows to objects,
' and both the by-Id lookup and FindBy feed their results through it. Inserts and updates go
' through Functions.InsertinBook and UpdateinBook, which take a name, value and type list per
' column. ClearPreviousFields deletes every field of one tree so that its fields can be written
' again.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBOOK.DataLayer.InternalBooks
Public Class CLS_BookTreeStructFields
    
    ''' <summary>
    ''' Logical book name; the real table name is always derived from it at run time, so no SQL here
    ''' names a table directly.
    ''' </summary>
    Public Const BookName As String = "TreeStructFields_Sist"
    ''' <summary>
    ''' Get the <see cref="CLS_BookTreeStructFieldInfo"></see> by identifier.
    ''' </summary>
    ''' <param name="Id">Identifier of the object.</param>
    ''' <returns><see cref="CLS_BookTreeStructFieldInfo"></see></returns>
    Public Shared Function GetEntityObject(ByVal Id As Long) As CLS_BookTreeStructFieldInfo
        Dim ObjectShelve As CLS_BookTreeStructFieldInfo = Nothing

        Try
            ' An empty or null table name skips the query, and the method returns Nothing instead
            ' of failing.
            Dim EntityTable As String = Functions.GetHeaderTableName(CLS_BookTreeStructFields.BookName)

            If Not String.IsNullOrEmpty(EntityTable) Then
                ' Id is a Long and is formatted straight into the statement as a number, unquoted,
                ' e.g. "SELECT * FROM <table> WHERE Id = 42".
                Dim SQL As String =
                    String.Format("SELECT * FROM {0} WHERE {1} = {2}",
                                  EntityTable, CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString(), Id)

                Dim dt As DataTable = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SQL, CONFIG.SystemConnectionString)

                ' When the query returns no rows, Nothing is returned. Only the first row is
                ' mapped, even if several match.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow = dt.Rows(0)
                    ObjectShelve = GetEntityObject(Row)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format("Se presento un error consultando el registro de la tabla " & CLS_BookTreeStructFields.BookName & ". Detalles: {0}",
                                            ex.Message))
            ' Logs to the console and rethrows, so callers still receive the failure.
            Throw ex
        End Try

        Return ObjectShelve
    End Function
    ''' <summary>
    ''' Get the instance of <see cref="CLS_BookTreeStructFieldInfo"></see> based on <see cref="DataRow"></see>.
    ''' </summary>
    ''' <param name="Row">Result row of the consult.</param>
    ''' <returns><see cref="CLS_BookTreeStructFieldInfo"></see></returns>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_BookTreeStructFieldInfo
        Dim ObjectShelve As CLS_BookTreeStructFieldInfo

        Try
            ' The object is created before the null check so that the With block can fill it. A
            ' null row never returns this empty instance, because it is thrown away by the
            ' exception below.
            ObjectShelve = New CLS_BookTreeStructFieldInfo()

            If Row IsNot Nothing Then

                With ObjectShelve

                    ' The numeric columns are guarded with IsDBNull and keep the object's own
                    ' default when the column is NULL. CInt converts the value to Integer.
                    If Not IsDBNull(Row(CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString())) Then _
                        .Id = CInt(Row(CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString()))
                    If Not IsDBNull(Row(CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString())) Then _
                        .TreeCfgId = CInt(Row(CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString()))
                    ' Text columns are not guarded: DBNull.ToString yields an empty string, so a
                    ' NULL name becomes "" after Trim.
                    .FieldName = Row(CLS_BookTreeStructFieldInfo.FieldNames.FieldName.ToString()).ToString().Trim()
                    .FieldDescription = Row(CLS_BookTreeStructFieldInfo.FieldNames.FieldDescription.ToString()).ToString().Trim()
                    If Not IsDBNull(Row(CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString())) Then _
                        .Order = CInt(Row(CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString()))
                End With
            Else
                ' A null row is rejected here; the catch below logs it and passes it on.
                Throw New Exception("GetEntityObject error: Row no puede ser vacio.")
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format("Se presento un error consultando el registro de la tabla " & CLS_BookTreeStructFields.BookName & ". Detalles: {0}",
                                            ex.Message))
            Throw ex
        End Try

        Return ObjectShelve
    End Function
    ''' <summary>
    ''' Insert an instante of <see cref="CLS_BookTreeStructFieldInfo"></see>.
    ''' </summary>
    ''' <param name="FieldCfg"><see cref="CLS_BookTreeStructFieldInfo"></see></param>
    ''' <returns>Identifier of the new entity.</returns>
    Public Shared Function Insert(ByVal FieldCfg As CLS_BookTreeStructFieldInfo) As Integer
        Dim IdNew As Integer

        Try
            ' Id is not sent; the new identifier comes back from InsertinBook. Numbers are passed
            ' as strings tagged Numero and text as Texto, so the helper can format each one.
            Dim ListaFieldsValue As New List(Of CLS_FieldValues)

            With FieldCfg
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString(), CStr(.TreeCfgId), FieldType.Numero))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.FieldName.ToString(), .FieldName, FieldType.Texto))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.FieldDescription.ToString(), .FieldDescription, FieldType.Texto))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString(), CStr(.Order), FieldType.Numero))

            End With


            ' The value returned by InsertinBook is handed straight back as the new record's
            ' identifier.
            IdNew = Functions.InsertinBook(CLS_BookTreeStructFields.BookName, ListaFieldsValue, Nothing)
        Catch ex As Exception
            Console.WriteLine(String.Format("Se presento el siguiente error grabando el registro nuevo. Detalles: {0}", ex.Message))
            Throw ex
        End Try

        Return IdNew

    End Function
    ''' <summary>
    ''' Update an instance of <see cref="CLS_BookTreeStructFieldInfo"></see>.
    ''' </summary>
    ''' <param name="FieldCfgInfo"><see cref="CLS_BookTreeStructFieldInfo"></see></param>
    ''' <returns>Number of records affected.</returns>
    Public Shared Function Update(ByVal FieldCfgInfo As CLS_BookTreeStructFieldInfo) As Long
        Dim RowsAffected As Long

        Try
            Dim ListaFieldsValue As New List(Of CLS_FieldValues)
            With FieldCfgInfo
                ' Id is sent both as a column value and as the key argument of UpdateinBook below.
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString(), CStr(.Id), FieldType.Numero))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString(), CStr(.TreeCfgId), FieldType.Numero))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.FieldName.ToString(), .FieldName, FieldType.Texto))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.FieldDescription.ToString(), .FieldDescription, FieldType.Texto))
                ListaFieldsValue.Add(New CLS_FieldValues(CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString(), CStr(.Order), FieldType.Numero))

                RowsAffected = Functions.UpdateinBook(CLS_BookTreeStructFields.BookName, ListaFieldsValue, Nothing, .Id)
            End With
        Catch ex As Exception
            Console.WriteLine(String.Format("Se presento el siguiente error modificando el registro. Detalles: {0}", ex.Message))
            ' Unlike the other methods, Update swallows the error. Callers must test for -1 rather
            ' than catch an exception.
            RowsAffected = -1
        End Try

        Return RowsAffected

    End Function
    ''' <summary>
    ''' Find the <see cref="CLS_BookTreeStructFieldInfo"></see> based on a set of fields filled of the instance.
    ''' </summary>
    ''' <param name="FieldCfgInfo"><see cref="CLS_BookTreeStructFieldInfo"></see></param>
    ''' <returns>List of <see cref="CLS_BookTreeStructFieldInfo"></see></returns>
    Public Shared Function FindBy(ByVal FieldCfgInfo As CLS_BookTreeStructFieldInfo) As List(Of CLS_BookTreeStructFieldInfo)
        ' FindBy builds a WHERE clause from every property of the argument that differs from a
        ' freshly constructed instance, so properties left at their defaults do not filter.
        Dim ListaObjects As List(Of CLS_BookTreeStructFieldInfo) = Nothing
        Dim SQL As StringBuilder
        Dim firstAttribute As CLS_BookTreeStructFieldInfo

        Try
            If FieldCfgInfo IsNot Nothing Then
                Dim bookName As String = Functions.GetHeaderTableName(CLS_BookTreeStructFields.BookName)

                If Not String.IsNullOrEmpty(bookName) Then

                    ' A new instance supplies the default values that mean "not set" for each
                    ' property.
                    firstAttribute = New CLS_BookTreeStructFieldInfo()

                    SQL = New StringBuilder()

                    With FieldCfgInfo
                        ' Each filter adds " AND " only when the clause already holds text, so the
                        ' first condition never starts with AND.
                        If .TreeCfgId <> firstAttribute.TreeCfgId Then
                            If SQL.ToString().Trim() <> String.Empty Then _
                                SQL.Append(" AND ")

                            ' For example, if TreeCfgId is 7 and every other property is at its
                            ' default, the final SQL is "SELECT * FROM <table> WHERE TreeCfgId =
                            ' '7' AND Id IS NOT NULL ORDER BY Order".
                            SQL.Append(String.Format("{0} = '{1}'", CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString(), .TreeCfgId))
                        End If
                        ' Name and description are compared with the defaults after trimming,
                        ' ignoring case. In the SQL the column is wrapped in UPPER, while the
                        ' value keeps its own case and has its single quotes doubled.
                        If .FieldName.Trim().ToUpper() <> firstAttribute.FieldName.Trim().ToUpper() Then
                            If SQL.ToString().Trim() <> String.Empty Then _
                                SQL.Append(" AND ")

                            SQL.Append(String.Format("UPPER({0}) = '{1}'", CLS_BookTreeStructFieldInfo.FieldNames.FieldName.ToString(), .FieldName.Replace("'", "''")))
                        End If
                        If .FieldDescription.Trim().ToUpper() <> firstAttribute.FieldDescription.Trim().ToUpper() Then
                            If SQL.ToString().Trim() <> String.Empty Then _
                                SQL.Append(" AND ")

                            SQL.Append(String.Format("UPPER({0}) = '{1}'", CLS_BookTreeStructFieldInfo.FieldNames.FieldDescription.ToString(), .FieldDescription.Replace("'", "''")))
                        End If

                        If .Id <> firstAttribute.Id Then
                            If SQL.ToString().Trim() <> String.Empty Then _
                                SQL.Append(" AND ")

                            SQL.Append(String.Format("{0} = '{1}'", CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString(), .Id))
                        End If
                        If .Order <> firstAttribute.Order Then
                            If SQL.ToString().Trim() <> String.Empty Then _
                                SQL.Append(" AND ")

                            SQL.Append(String.Format("{0} = '{1}'", CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString(), .Order))
                        End If
                    End With

                    ' The Id IS NOT NULL condition is always added, so the WHERE clause is never
                    ' empty, even when no property differs from its default.
                    If SQL.ToString().Trim() <> String.Empty Then _
                        SQL.Append(" AND ")

                    SQL.Append(String.Format("{0} IS NOT NULL", CLS_BookTreeStructFieldInfo.FieldNames.Id.ToString()))

                    ' Rows come back sorted by the Order column, so lists reach callers in their
                    ' configured order.
                    Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE {1} ORDER BY {2}",
                                                         bookName, SQL.ToString(), CLS_BookTreeStructFieldInfo.FieldNames.Order.ToString())

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)

                    ' No matching rows leaves the result as Nothing, not an empty list, so callers
                    ' must check for Nothing.
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim ListObjects As New List(Of CLS_BookTreeStructFieldInfo)
                        For Each Row As DataRow In dt.Rows
                            ListObjects.Add(GetEntityObject(Row))

                        Next

                        ListaObjects = ListObjects

                    End If
                Else
                    ' The book's table could not be resolved, so the search fails instead of
                    ' querying an unknown table.
                    Throw New Exception(String.Format("Error, no se encontró el Libro: {0}", CLS_BookTreeStructFields.BookName))
                End If

            Else
                ' A null argument is rejected before any query is built.
                Throw New Exception("Error, CLS_BookTreeStructFieldInfo no puede estar vacio.")

            End If

        Catch ex As Exception
            Dim messageError As String = String.Format("Se presento el siguiente error buscando el dato para grabar. Detalles: {0}", ex.Message)

            Console.WriteLine(messageError)
            ' A new exception carries only the message text, so callers see the wrapped message
            ' rather than the original exception type.
            Throw New Exception(messageError)
        End Try

        Return ListaObjects
    End Function


    ''' <summary>
    ''' Borra los campos configurados en una tabla eBook arbol para que se vuelvan a escribir
    ''' </summary>
    ''' <param name="TreeCfgId">ID del arbol configurado</param>
    Public Shared Function ClearPreviousFields(ByVal TreeCfgId As Integer) As Boolean
        ' Returns True only when the delete ran; every failure path throws instead of returning
        ' False.
        Dim result As Boolean

        Try
            Dim bookName As String = Functions.GetHeaderTableName(CLS_BookTreeStructFields.BookName)

            If Not String.IsNullOrEmpty(bookName) Then

                ' This deletes every field row of the given tree. TreeCfgId is written as a quoted
                ' literal, as in FindBy.
                Dim strsql = String.Format("DELETE FROM {0} WHERE {1} = '{2}'", bookName, CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId.ToString(), TreeCfgId)

                ' ExecuteScalar is used to run the DELETE; its return value is ignored, so how
                ' many rows were removed is not reported.
                SqlHelper.ExecuteScalar(strsql, CONFIG.SystemConnectionString)
                result = True
            Else
                Throw New Exception(String.Format("Error, no se encontró el Libro: {0}", bookName))
            End If
        Catch ex As Exception
            Dim messageError As String = String.Format("Se presento el siguiente error buscando el dato para grabar. Detalles: {0}", ex.Message)

            Console.WriteLine(messageError)
            Throw New Exception(messageError)
        End Try

        Return result
    End Function

End Class
End Namespace
