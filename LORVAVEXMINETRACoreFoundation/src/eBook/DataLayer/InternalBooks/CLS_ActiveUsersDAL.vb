' Provides read, insert, update and delete access to the ActiveUsers book. Every public method
' builds a CLS_MAESTRA with this instance's connection string and resolves the book's header table
' name, and it does its work only when a name comes back. Otherwise it returns Nothing or 0. Reads
' turn each DataRow into a CLS_ActiveUsersEntity through the row overload. Writes build a
' CLS_FieldValues list and pass it to Functions.InsertinBook or UpdateinBook, and delete runs SQL
' directly. Errors are rethrown as a plain Exception that carries only the message, except in the
' Id lookup.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Namespace eBook.DataLayer.InternalBooks
Public Class CLS_ActiveUsersDAL
    Public Const m_BookName As String = "ActiveUsers"
    ''' <summary>
    ''' This field is shared by all methods and overwritten at the start of each call, so its value
    ''' always reflects the most recent resolution.
    ''' </summary>
    Private m_HeaderTableName As String = String.Empty
    Public Sub New()
        ' This requires [GLOBAL].CONFIG to be set. An empty or whitespace-only connection string
        ' leaves ConnectionString as Nothing.
        If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String

#Region " Methods "

#Region " GetEntityObjects(Row As Datarow) "
    ''' <summary>
    ''' Returns Nothing if the header table name cannot be resolved. Each call repeats that lookup,
    ''' so filling a list costs one lookup per row.
    ''' </summary>
    Public Function GetEntityObjects(Row As DataRow) As CLS_ActiveUsersEntity
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsHeaderTAbleNameDefined As Boolean = Not String.IsNullOrEmpty(m_HeaderTableName)
            'SET enTITY VALUES
            If IsHeaderTAbleNameDefined Then
                Dim l_Item As New CLS_ActiveUsersEntity
                'Get ID VAlue from Control
                If Not IsDBNull(Row(CLS_ActiveUsersEntity.DataBaseFieldNames.Id)) Then l_Item.Id = Row(CLS_ActiveUsersEntity.DataBaseFieldNames.Id)
                If Not IsDBNull(Row(CLS_ActiveUsersEntity.DataBaseFieldNames.UsuarioActivo)) Then l_Item.UsuarioActivo = Row(CLS_ActiveUsersEntity.DataBaseFieldNames.UsuarioActivo)
                If Not IsDBNull(Row(CLS_ActiveUsersEntity.DataBaseFieldNames.FechaDeInicio)) Then l_Item.FechaDeInicio = Row(CLS_ActiveUsersEntity.DataBaseFieldNames.FechaDeInicio)
                If Not IsDBNull(Row(CLS_ActiveUsersEntity.DataBaseFieldNames.Seccion)) Then l_Item.Seccion = Row(CLS_ActiveUsersEntity.DataBaseFieldNames.Seccion)
                ' IdCaptura is read by a literal column name rather than through
                ' DataBaseFieldNames, so renaming the column means editing this line as well as
                ' Insert and Update.
                If Not IsDBNull(Row("IdCaptura")) Then l_Item.IdCaptura = Row("IdCaptura")

                Return l_Item
            End If

        Catch ex As Exception
            ' Wrapping the error keeps only the message, so callers lose the original exception
            ' type and stack trace.
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
#End Region

#Region " GetEntityObjects() As List(Of CLS_ActiveUsersEntity) "
    Public Function GetEntityObjects() As List(Of CLS_ActiveUsersEntity)
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsHeaderTAbleNameDefined As Boolean = Not String.IsNullOrEmpty(m_HeaderTableName)
            If IsHeaderTAbleNameDefined Then
                ' The resolved table name only decides whether the query runs, because the SQL
                ' text names ActiveUsers directly.
                Dim l_sql As String = String.Format("select * from ActiveUsers", m_HeaderTableName)
                Dim l_Ds As DataTable = SqlHelper.ExecuteDatatable(l_sql, ConnectionString)
                ' An empty result returns Nothing rather than an empty list, so callers must check
                ' for Nothing before iterating.
                If l_Ds IsNot Nothing AndAlso l_Ds.Rows.Count > 0 Then
                    Dim l_Result = New List(Of CLS_ActiveUsersEntity)
                    For Each l_row As DataRow In l_Ds.Rows
                        l_Result.Add(GetEntityObjects(l_row))
                    Next
                    Return l_Result
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
#End Region

#Region " GetEntityObjects(Id As Integer) "
    Public Function GetEntityObjects(Id As Integer) As CLS_ActiveUsersEntity
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsHeaderTAbleNameDefined As Boolean = Not String.IsNullOrEmpty(m_HeaderTableName)

            If IsHeaderTAbleNameDefined Then
                ' The Id is formatted into placeholder {1}, and only the first matching row is
                ' mapped.
                Dim l_sql As String = String.Format("select * from ActiveUsers where id={1}", m_HeaderTableName, Id)
                Dim l_Ds As DataTable = SqlHelper.ExecuteDatatable(l_sql, ConnectionString)
                If l_Ds IsNot Nothing AndAlso l_Ds.Rows.Count > 0 Then
                    Return GetEntityObjects(l_Ds.Rows(0))
                End If
            End If
        Catch ex As Exception
            ' Unlike the other methods, this rethrows the original exception object, so its type
            ' is preserved for callers.
            Throw ex
        End Try
        Return Nothing
    End Function
#End Region

#Region " Insert(ActiveUsersEntity As CLS_ActiveUsersEntity) As Integer "
    ''' <summary>
    ''' Returns 0 when the entity is Nothing or no header table name is found. Otherwise it returns
    ''' whatever Functions.InsertinBook returns.
    ''' </summary>
    Public Function Insert(ActiveUsersEntity As CLS_ActiveUsersEntity) As Integer
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsEntityDefined As Boolean = ActiveUsersEntity IsNot Nothing
            If IsEntityDefined Then
                Dim l_Item As CLS_ActiveUsersEntity = ActiveUsersEntity
                ' Id is left out of the list, and the date and IdCaptura are converted with CStr
                ' before being tagged as Fecha and Numero values.
                Dim FieldValues = New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.UsuarioActivo, l_Item.UsuarioActivo, ModEnums.FieldType.Texto))
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.FechaDeInicio, CStr(l_Item.FechaDeInicio), ModEnums.FieldType.Fecha))
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.Seccion, l_Item.Seccion, ModEnums.FieldType.Texto))
                FieldValues.Add(New CLS_FieldValues("IdCaptura", CStr(l_Item.IdCaptura), ModEnums.FieldType.Numero))
                ' This checks for whitespace, while the read methods check only for empty, so a
                ' whitespace-only name is treated differently here.
                If Not String.IsNullOrWhiteSpace(m_HeaderTableName) Then
                    'Insert
                    Return Functions.InsertinBook(m_BookName, FieldValues, Nothing, Me.ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
#End Region

#Region " Update(ActiveUsersEntity As CLS_ActiveUsersEntity) As Integer "
    ''' <summary>
    ''' The field list must match the one in Insert so that both operations write the same columns.
    ''' </summary>
    Public Function Update(ActiveUsersEntity As CLS_ActiveUsersEntity) As Integer
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsEntityDefined As Boolean = ActiveUsersEntity IsNot Nothing

            If IsEntityDefined Then
                Dim l_Item As CLS_ActiveUsersEntity = ActiveUsersEntity
                Dim FieldValues = New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.UsuarioActivo, l_Item.UsuarioActivo, ModEnums.FieldType.Texto))
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.FechaDeInicio, CStr(l_Item.FechaDeInicio), ModEnums.FieldType.Fecha))
                FieldValues.Add(New CLS_FieldValues(CLS_ActiveUsersEntity.DataBaseFieldNames.Seccion, l_Item.Seccion, ModEnums.FieldType.Texto))
                FieldValues.Add(New CLS_FieldValues("IdCaptura", CStr(l_Item.IdCaptura), ModEnums.FieldType.Numero))
                If Not String.IsNullOrWhiteSpace(m_HeaderTableName) Then
                    'Update
                    Return Functions.UpdateinBook(m_BookName, FieldValues, Nothing, CLng(l_Item.Id), Me.ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
#End Region

#Region " Delete(UserName As String) As Integer "
    ''' <summary>
    ''' Deletes by the UsuarioActivo value, not by Id, so every row for that user is removed.
    ''' </summary>
    Public Function Delete(UserName As String) As Integer
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsHeaderTAbleNameDefined As Boolean = Not String.IsNullOrEmpty(m_HeaderTableName)

            If IsHeaderTAbleNameDefined Then
                ' Doubling each single quote keeps the name inside the quoted literal. For
                ' example, O'Neil becomes O''Neil.
                Dim l_Sql As String = String.Format("delete from {0} where UsuarioActivo='{1}'", m_HeaderTableName, Replace(UserName, "'", "''"))
                Return SqlHelper.ExecuteNonQuery(l_Sql, Me.ConnectionString, 0)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
#End Region

#Region " GetSimpleHelpTable() "
    ''' <summary>
    ''' Returns the raw query result for display, or Nothing when the table name is missing or no
    ''' rows come back.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Try
            Dim l_EntityObjects As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            m_HeaderTableName = l_EntityObjects.GetHeaderTableName(m_BookName)
            Dim IsHeaderTAbleNameDefined As Boolean = Not String.IsNullOrEmpty(m_HeaderTableName)
            If IsHeaderTAbleNameDefined Then
                Dim l_sql As String = String.Format("select * from ActiveUsers", m_HeaderTableName)
                Dim l_Ds As DataTable = SqlHelper.ExecuteDatatable(l_sql, ConnectionString)
                If l_Ds IsNot Nothing AndAlso l_Ds.Rows.Count > 0 Then
                    Return l_Ds
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
#End Region

#End Region

End Class
End Namespace
