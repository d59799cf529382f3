' Stores and reads project variables in the table behind the "iProjectVariables" book; each
' variable is named by program, section and variable name and holds a key, text, number, date or
' file value. Insert and Update turn a CLS_ProjectVariableInfo into a list of column, value and
' field-type entries and pass it to DataLayer.Functions. The read methods first look up the
' physical table name for the book, run a SELECT through SqlHelper, and map each row back with
' GetReaDataToProjectVariable. Every method uses the shared ConnectionString property, which the
' constructor fills from the global configuration when one is available. Failures come back as
' plain Exceptions that carry only the inner message, so the original exception type and stack
' trace are not kept.
Imports System.Data.SqlClient

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.VBTOOLS.SearchTools
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Namespace eBook.DataLayer.InternalBooks
''' <summary>
''' Instances hold no state besides ConnectionString, so one instance can serve any number of calls
''' against the same database.
''' </summary>
Public Class CLS_ProjectVariableDAL

                ''' <summary>
                ''' Property ConnectionString
                ''' </summary>
                ''' <value></value>
                ''' <returns></returns>
                ''' <remarks></remarks>
                Public Property ConnectionString() As String

                ''' <summary>
                ''' Name of the Book
                ''' </summary>
                ''' <remarks></remarks>
                Public Const BookName As String = "iProjectVariables"

                Sub New()
                               ' When the global configuration is missing or its connection string
                               ' is empty, ConnectionString stays Nothing. Every later call then
                               ' passes Nothing to the data layer unless the caller sets the
                               ' property first.
                               If ([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString.ToString()
                               End If
                End Sub

    ''' <summary>
                ''' Agrega un Item a la Tabla 
                ''' </summary>
                ''' <returns>Identificador del Item</returns>
                ''' <remarks></remarks>
                Public Function Insert(ProjectVariableInfo As CLS_ProjectVariableInfo) As Short

                ' 1. Inicializamos los la Lista de Campos a Grabar
                '1.a Objeto 
                Dim ListFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)
                ' Each entry pairs a column with its value and a FieldType that tells the data
                ' layer how to write it. ClaveValue is tagged Clave and NumeroValue is tagged
                ' Numero, while the remaining columns are tagged Texto.
                Dim Obj As CLS_ProjectVariableInfo = ProjectVariableInfo
                '-- 2 x Resumen
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ProgramName, Obj.ProgramName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.SectionName, Obj.SectionName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.VariableName, Obj.VariableName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.VariableType, Obj.VariableType, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ValueType, Obj.ValueType, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ClaveValue, Obj.ClaveValue, ModEnums.FieldType.Clave))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.TextoValue, Obj.TextoValue, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.NumeroValue, Obj.NumeroValue, ModEnums.FieldType.Numero))
                ' The date goes into the list only when it is later than 1 January 1990. An unset
                ' Date (1 January 0001), or a date such as 31 December 1989, leaves the FechaValue
                ' column out of the insert.
                If Obj.FechaValue > New Date(1990, 1, 1) Then
                    ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.FechaValue, Obj.FechaValue, ModEnums.FieldType.Fecha))
                End If
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.FileValue, Obj.FileValue, ModEnums.FieldType.Texto))



                ' Returns whatever InsertinBook returns, narrowed to Short, which the summary
                ' describes as the new item's identifier.
                Return (DataLayer.Functions.InsertinBook(BookName, ListFieldValues, Nothing, ConnectionString))

            End Function
    
        ''' <summary>
        ''' Se Actualiza un Item en la Tabla
        ''' </summary>
        ''' <returns>Si se ejecuto Correctamente</returns>
        ''' <remarks></remarks>
        Public Function Update(ProjectVariableInfo As CLS_ProjectVariableInfo) As Long

                ' 1. Inicializamos los la Lista de Campos a Grabar
                '1.a Objeto 

                Dim ListFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)
                ' Builds the same field list as Insert, so a column added to one of the two
                ' methods must also be added to the other.
                Dim Obj As CLS_ProjectVariableInfo = ProjectVariableInfo
                '-- 2 x Resumen
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ProgramName, Obj.ProgramName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.SectionName, Obj.SectionName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.VariableName, Obj.VariableName, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.VariableType, Obj.VariableType, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ValueType, Obj.ValueType, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.ClaveValue, Obj.ClaveValue, ModEnums.FieldType.Clave))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.TextoValue, Obj.TextoValue, ModEnums.FieldType.Texto))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.NumeroValue, Obj.NumeroValue, ModEnums.FieldType.Numero))
                ' Uses the same 1990 cut-off as Insert; an earlier or unset date is left out of
                ' the list passed to UpdateinBook.
                If Obj.FechaValue > New Date(1990, 1, 1) Then
                    ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.FechaValue, Obj.FechaValue, ModEnums.FieldType.Fecha))
                End If

                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues(CLS_ProjectVariableInfo.DBFieldName.FileValue, Obj.FileValue, ModEnums.FieldType.Texto))

                ' The row is chosen by the absolute value of Obj.Id, so an Id of -7 updates row 7.
                Return DataLayer.Functions.UpdateinBook(BookName, ListFieldValues, Nothing, System.Math.Abs(Obj.Id), ConnectionString)

 


            End Function


            ''' <summary>
            ''' Maps one DataRow to a new CLS_ProjectVariableInfo and is shared by all three read
            ''' methods. Text columns go through ToString and Trim, so a DBNull text column becomes
            ''' an empty string. Id, NumeroValue and FechaValue are assigned only when the column is
            ''' not DBNull; otherwise they keep the values the new object starts with.
            ''' </summary>
            Private Function GetReaDataToProjectVariable(Row As DataRow) As CLS_ProjectVariableInfo
                Try

                    If (Row IsNot Nothing) Then

                            Dim Obj As New CLS_ProjectVariableInfo
                        '-- Identificadores
                            With Obj
                                If (Not IsDBNull(Row(CLS_ProjectVariableInfo.DBFieldName.Id))) Then
                                    .Id = Row(CLS_ProjectVariableInfo.DBFieldName.Id)
                                End If

                            .ProgramName = (Row(CLS_ProjectVariableInfo.DBFieldName.ProgramName)).ToString().Trim()
                            .SectionName = Row(CLS_ProjectVariableInfo.DBFieldName.SectionName).ToString().Trim()
                            .VariableName = Row(CLS_ProjectVariableInfo.DBFieldName.VariableName).ToString().Trim()
                            .VariableType = Row(CLS_ProjectVariableInfo.DBFieldName.VariableType).ToString().Trim()
                            .ValueType = Row(CLS_ProjectVariableInfo.DBFieldName.ValueType).ToString().Trim()
                            .ClaveValue = Row(CLS_ProjectVariableInfo.DBFieldName.ClaveValue).ToString().Trim()
                            .TextoValue = Row(CLS_ProjectVariableInfo.DBFieldName.TextoValue).ToString().Trim()
                            If (Not IsDBNull(Row(CLS_ProjectVariableInfo.DBFieldName.NumeroValue))) Then
                                .NumeroValue = Row(CLS_ProjectVariableInfo.DBFieldName.NumeroValue)
                            End If
                            If (Not IsDBNull(Row(CLS_ProjectVariableInfo.DBFieldName.FechaValue))) Then
                                .FechaValue = Row(CLS_ProjectVariableInfo.DBFieldName.FechaValue)
                            End If
                            .FileValue = Row(CLS_ProjectVariableInfo.DBFieldName.FileValue).ToString().Trim()

                            End With

                        Return Obj

                    Else
                        ' This throw happens inside the Try, so the Catch below catches it and
                        ' rewraps it with the prefixed message.
                        Throw New Exception("No hay registros...")

                    End If

                Catch ex As Exception
                    ' Every failure, including a missing column or a failed cast, is written to
                    ' the console and then rethrown as a new Exception carrying only the message
                    ' text.
                    Dim ErrDescription As String = String.Format("Se produjo el siguiente error leyendo los datos del Issue en la Tabla. {0}", ex.Message)
                    System.Console.WriteLine(ErrDescription)
                    Throw New Exception(ErrDescription)
                End Try

            End Function

        ''' <summary>
        ''' Obtiene todas las Variables
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAllProjectVariables() As List(Of CLS_ProjectVariableInfo)
            ' Returns Nothing rather than an empty list when the table has no rows, so callers
            ' must check for Nothing before iterating.
            Try
                Dim TS_ProjectVariables As DataTable
                ' Reads through the ConnectionString property, the connection Insert and Update
                ' write with.
                Dim TableName As String = DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                ' SELECT * is used because the mapper reads columns by name, so the table must
                ' contain every column the mapper reads.
                Dim SQL As String = "SELECT * FROM " & TableName
                TS_ProjectVariables = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                If (TS_ProjectVariables IsNot Nothing AndAlso TS_ProjectVariables.Rows.Count > 0) Then
                    Dim ListProjectVariables As New List(Of CLS_ProjectVariableInfo)
                    For Each Row As DataRow In TS_ProjectVariables.Rows
                        ' One row that fails to map throws, which discards the whole list and
                        ' makes the method fail.
                        ListProjectVariables.Add(GetReaDataToProjectVariable(Row))
                    Next 
                    Return ListProjectVariables
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Dim ErrDescription As String = String.Format("Se produjo el siguiente error obteniendo todas las Variables:{0}", ex.Message)
                Throw New Exception(ErrDescription)
            End Try
        End Function


        ''' <summary>
        ''' Obtiene una Variable 
        ''' </summary>
        ''' <param name="Id">Id de Project Variable</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetProjectVariable(Id As Short) As CLS_ProjectVariableInfo
            Try
                Dim TS_ProjectVariables As DataTable
                Dim TableName As String = DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                ' Id is numeric, so it is written straight into the SQL text; for example, an Id
                ' of 12 produces a condition equal to 12 on the Id column.
                Dim SQL As String = String.Format("SELECT * FROM {0} Where {1} = {2}", TableName, CLS_ProjectVariableInfo.DBFieldName.Id, Id)
                TS_ProjectVariables = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                If (TS_ProjectVariables IsNot Nothing AndAlso TS_ProjectVariables.Rows.Count > 0) Then

                    ' If more than one row matches, only the first row is returned.
                    Return GetReaDataToProjectVariable(TS_ProjectVariables.Rows(0))

                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Dim ErrDescription As String = String.Format("Se produjo el siguiente error obteniendo todas los tipos de Acuerdos:{0}", ex.Message)
                Throw New Exception(ErrDescription)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene una Variable
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetProjectVariable(ProgramName As String, SectionName As String, VariableName As String) As CLS_ProjectVariableInfo
            Try
                Dim TS_ProjectVariables As DataTable
                Dim TableName As String = DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                ' Each name has Nothing replaced by an empty string and every single quote doubled
                ' before it is put inside quotes, so O'Brien becomes 'O''Brien'. All three names
                ' must match exactly for a row to be returned.
                Dim SQL As String = String.Format("SELECT * FROM {0} Where {1} = '{2}' AND {3} = '{4}' AND {5} = '{6}'", TableName,
                                                                                                            CLS_ProjectVariableInfo.DBFieldName.ProgramName, If(ProgramName, String.Empty).Replace("'", "''"),
                                                                                                            CLS_ProjectVariableInfo.DBFieldName.SectionName, If(SectionName, String.Empty).Replace("'", "''"),
                                                                                                            CLS_ProjectVariableInfo.DBFieldName.VariableName, If(VariableName, String.Empty).Replace("'", "''")
                                                  )
                TS_ProjectVariables = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                If (TS_ProjectVariables IsNot Nothing AndAlso TS_ProjectVariables.Rows.Count > 0) Then

                    ' The query has no ORDER BY, so when several rows share the same three names,
                    ' the query does not decide which row comes first.
                    Return GetReaDataToProjectVariable(TS_ProjectVariables.Rows(0))

                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Dim ErrDescription As String = String.Format("Se produjo el siguiente error obteniendo todas los tipos de Acuerdos:{0}", ex.Message)
                Throw New Exception(ErrDescription)
            End Try
        End Function


        ''' <summary>
        ''' Eliminar una Variable
        ''' </summary>
        ''' <param name="Id">Id de Project Variable</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteProjectVariable(Id As Integer) As Boolean
            Try

                Dim TableName As String = DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                ' T-SQL accepts DELETE without FROM. The Id is an Integer here, while
                ' GetProjectVariable takes a Short.
                Dim SQL As String = String.Format("DELETE {0} Where {1} = {2}", TableName, CLS_ProjectVariableInfo.DBFieldName.Id, Id)
                ' The statement runs through ExecuteDatatable and its result is ignored, so the
                ' number of deleted rows is never checked.
                SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                ' Returns True even when no row had that Id; a failed delete reaches the caller as
                ' an exception, never as False.
                Return True

            Catch ex As Exception
                Dim ErrDescription As String = String.Format("Se produjo el siguiente error borrando un ProjectVariable:{0}", ex.Message)
                Throw New Exception(ErrDescription)

            End Try
        End Function
    End Class
End Namespace
