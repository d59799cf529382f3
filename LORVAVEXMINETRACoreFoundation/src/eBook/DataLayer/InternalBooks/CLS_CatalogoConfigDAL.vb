' Reads and writes the "iCatalogoConfig" book: it lists, fetches, inserts, updates and deletes
' rows, and it checks whether a code already exists. The constructor sets the connection string
' and the physical table name from the global configuration, and every later SQL statement depends
' on both. The read methods run SQL through SqlHelper and turn the first returned row into an
' entity through the DataRow overload of GetEntityObject. Insert and Update build a list of
' CLS_FieldValues and hand it to InsertinBook or UpdateinBook. Most methods catch failures and
' rethrow a plain Exception that carries only the message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks

    Public Class CLS_CatalogoConfigDAL

        ''' <summary>
        ''' This constant equals the literal that the constructor, Insert and Update pass directly,
        ''' so changing the constant alone does not change those calls.
        ''' </summary>
        Public Const BookName As String = "iCatalogoConfig"
        'Loockers_VariablePrivate
        Private FullDataBaseName As String = String.Empty
        'Loockers_VariablePublic
        Public Property ConnectionString As String
        'Loockers_Constructors
        Public Sub New()
            'Loockers_GuardarVariables
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                ' Both values are set only when the configuration exists and has a non-empty
                ' connection string. Otherwise FullDataBaseName stays String.Empty and
                ' ConnectionString stays Nothing.
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                    Dim myDataLayer As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' The table name is resolved once per instance and used by every SELECT and
                    ' DELETE, while Insert and Update pass the book name instead.
                    Me.FullDataBaseName = myDataLayer.GetHeaderTableName("iCatalogoConfig")
                End If
            End If
        End Sub
        'Loockers_Mappers
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CatalogoConfigInfo
            Try
                Dim CatalogoConfigInfo As New CLS_CatalogoConfigInfo
                ' A Nothing row yields an entity with default property values, not Nothing.
                If Row IsNot Nothing Then
                    With CatalogoConfigInfo
                        ' Each column is copied only when it is not DBNull, so a null column
                        ' leaves the property at its default. A missing column makes Row(...)
                        ' throw, and the Catch below rethrows that.
                        If Not IsDBNull(Row("Cam_Id")) Then .Id = CType(Row("Cam_Id"), Integer)
                        If Not IsDBNull(Row("Cam_Codigo")) Then .Code = Row("Cam_Codigo")
                        If Not IsDBNull(Row("Cam_Nombre")) Then .Name = Row("Cam_Nombre")
                        If Not IsDBNull(Row("Cam_Descripcion")) Then .Description = Row("Cam_Descripcion")
                        If Not IsDBNull(Row("Cam_IdCatalogo")) Then .IdCatalog = Row("Cam_IdCatalogo")
                        If Not IsDBNull(Row("Cam_IdArvConfig")) Then .IdTreeConfig = Row("Cam_IdArvConfig")
                    End With
                End If
                Return CatalogoConfigInfo
            Catch ex As Exception
                ' Callers receive only a plain Exception with the message; the original exception
                ' type and stack trace are not kept.
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function
        'Loockers_CRUD
        Public Function GetEntityObject() As DataTable
            Try
                Dim sSQL As String
                ' Returns every row of the table ordered by code, with no mapping to entities.
                sSQL = String.Format("SELECT * FROM {0} ORDER BY Cam_Codigo;", Me.FullDataBaseName)
                Dim dt As DataTable
                dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                Return dt
            Catch ex As Exception
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function
        Public Function GetEntityObject(ByVal Code As String) As CLS_CatalogoConfigInfo
            Dim CatalogoConfigInfo As CLS_CatalogoConfigInfo = Nothing
            Try
                Dim sSQL As String
                ' A Nothing code becomes an empty string, and single quotes are doubled so the
                ' value stays inside the literal: O'Neil becomes 'O''Neil'. If several rows share
                ' the code, only the first is mapped; if none match, Nothing is returned.
                sSQL = String.Format("SELECT * FROM {0} WHERE {1} = '{2}';", Me.FullDataBaseName, "Cam_Codigo", If(Code, String.Empty).Replace("'", "''"))
                Dim dt As DataTable
                dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    CatalogoConfigInfo = GetEntityObject(dt.Rows(0))
                End If
            Catch ex As Exception
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
            Return CatalogoConfigInfo
        End Function
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CatalogoConfigInfo
            Dim CatalogoConfigInfo As CLS_CatalogoConfigInfo = Nothing
            Dim sSQL As String
            ' This overload has no Try block, so any SqlHelper exception reaches the caller
            ' unchanged.
            sSQL = String.Format("SELECT * FROM {0} WHERE Cam_Id = {1};", Me.FullDataBaseName, Id)
            Dim dt As DataTable
            dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                CatalogoConfigInfo = GetEntityObject(dt.Rows(0))
            End If
            Return CatalogoConfigInfo
        End Function
        ''' <summary>
        ''' Returns whatever InsertinBook returns. When the argument is Nothing, the function
        ''' reaches its end without a Return, so Visual Basic returns 0.
        ''' </summary>
        Public Function Insert(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Try
                If CatalogoConfigInfo IsNot Nothing Then
                    With CatalogoConfigInfo
                        Dim v_FieldValuesList As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        ' Cam_Id is not in the field list; text fields are typed Texto and the two
                        ' foreign keys Numero.
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Codigo", .Code, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Descripcion", .Description, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Nombre", .Name, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_IdCatalogo", .IdCatalog, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_IdArvConfig", .IdTreeConfig, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        Return eBOOK.DataLayer.Functions.InsertinBook("iCatalogoConfig", v_FieldValuesList, Nothing, ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function
        Public Function Update(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Try
                If CatalogoConfigInfo IsNot Nothing Then
                    With CatalogoConfigInfo
                        Dim v_FieldValuesList As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Codigo", .Code, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Descripcion", .Description, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_Nombre", .Name, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_IdCatalogo", .IdCatalog, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        v_FieldValuesList.Add(New CLS_FieldValues("Cam_IdArvConfig", .IdTreeConfig, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        ' The row is identified by .Id passed separately, so Cam_Id stays outside
                        ' the updated fields. A Nothing argument returns 0, as in Insert.
                        Return eBOOK.DataLayer.Functions.UpdateinBook("iCatalogoConfig", v_FieldValuesList, Nothing, .Id, ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim sSQL As String
                ' Returns the number of rows deleted, which is 0 when no row has that Id.
                sSQL = String.Format("DELETE FROM {0} WHERE Cam_Id = {1};", Me.FullDataBaseName, Id)
                Dim RowsAffected As Integer
                RowsAffected = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)
                Return RowsAffected
            Catch ex As Exception
                Dim Err As String
                Err = ex.Message
                Console.WriteLine(Err)
                Throw New Exception(Err)
            End Try
        End Function
        'Loockers_Validators
        Public Function VerifyCodeField(ByVal Code As String) As Boolean
            Try
                ' When the table name could not be resolved, no query runs and the function ends
                ' without a Return, yielding False.
                If Not String.IsNullOrWhiteSpace(Me.FullDataBaseName) Then
                    Dim sSQL As String
                    sSQL = String.Format("SELECT cam_codigo FROM {0} WHERE cam_codigo = '{1}'", Me.FullDataBaseName, If(Code, String.Empty).Replace("'", "''"))
                    Dim Codigo As String
                    ' ExecuteScalar gives the first column of the first row, or nothing when no
                    ' row matches, which leaves Codigo empty and the result False.
                    Codigo = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sSQL, ConnectionString)
                    If Not String.IsNullOrEmpty(Codigo) Then
                        ' The comparison ignores case through ToUpper: a stored "ab01" checked
                        ' against "AB01" returns True.
                        If String.Compare(Codigo.ToUpper(), Code.ToUpper()) = 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Unlike the other methods, nothing is written to the console before rethrowing.
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
