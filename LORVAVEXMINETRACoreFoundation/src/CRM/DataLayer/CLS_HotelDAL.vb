' Maps hotel records kept in the eBOOK book "CRM_Hotels" to and from CLS_HotelInfo objects. Insert
' and Update turn an entity into a list of typed field values and pass it to the eBOOK insert and
' update helpers. FindBy builds a filter from the fields of its argument that differ from a
' freshly constructed CLS_HotelInfo, runs it against the book's header table, and converts each
' returned row with GetEntityObject. Every method catches any exception, writes a formatted
' message to the console and throws a new Exception that carries only that message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.GLOBAL

Namespace CRM.DataLayer

    ''' <summary>
    ''' Only shared members, so it is used without an instance; the constants below are the column
    ''' names shared by reading, writing and querying.
    ''' </summary>
    Public Class CLS_HotelDAL

#Region "Constantes"
        Public Const BookName As String = "CRM_Hotels"
        Public Const CodeField As String = "Code"
        Public Const NameField As String = "Name"
        Public Const DescriptionField As String = "Description"
        Public Const ServerField As String = "Server"
        Public Const PortField As String = "Port"
        ''' <summary>
        ''' The statistics type is stored in a column named "TypTab", not in a column matching the
        ''' property name.
        ''' </summary>
        Public Const StatsTypeField As String = "TypTab"
        Public Const EmailHotelAdminField As String = "EmailHotelAdmin"
#End Region

#Region "Get Entity"
        ''' <summary>
        ''' Returns Nothing for a Nothing row instead of throwing. Text columns are trimmed. Id,
        ''' Port and StatType are assigned only when the column holds a value, so a DBNull Id or
        ''' Port, or a blank StatType, leaves the entity's own default in place.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As EntityObjects.CLS_HotelInfo
            Dim _Result As EntityObjects.CLS_HotelInfo = Nothing
            Try
                If Row IsNot Nothing Then
                    Dim _model As New EntityObjects.CLS_HotelInfo

                    With _model
                        .Code = Row(CodeField).ToString.Trim
                        .Description = Row(DescriptionField).ToString.Trim
                        If Not IsDBNull(Row(eBOOK.DataLayer.FieldId)) Then
                            .Id = Row(eBOOK.DataLayer.FieldId)
                        End If
                        .Name = Row(NameField).ToString.Trim

                        If Not IsDBNull(Row(PortField)) Then
                            .Port = Row(PortField)
                        End If
                        ' The check converts and trims the value first, so a column holding only
                        ' spaces also counts as empty and is skipped.
                        If Not String.IsNullOrEmpty(Row(StatsTypeField).ToString.Trim) Then .StatType = Row(StatsTypeField)
                        .Server = Row(ServerField).ToString.Trim
                        .EmailHotelAdministrator = Row(EmailHotelAdminField).ToString.Trim
                    End With
                    _Result = _model
                End If
            Catch ex As Exception
                ' Any failure, including a missing column or a failed conversion of Id or Port, is
                ' rethrown as a plain Exception whose text is this formatted message.
                Dim _errorMsg As String = String.Format(p.a(112651687), ex.Message)
                Console.WriteLine(_errorMsg)
                Throw New Exception(_errorMsg)
            End Try
            Return _Result
        End Function
#End Region

#Region "Insert"
        ''' <summary>
        ''' Returns whatever InsertinBook returns. Code is sent with the Clave field type, Port with
        ''' Numero and the rest with Texto, and all eight columns are always written, even when
        ''' empty.
        ''' </summary>
        Public Shared Function Insert(ByVal HotelConfig As EntityObjects.CLS_HotelInfo) As Integer
            Dim _Result As Integer
            Try
                If HotelConfig IsNot Nothing Then
                    Dim _parameters As New List(Of CLS_FieldValues)

                    With HotelConfig
                        _parameters.Add(New CLS_FieldValues(CodeField, .Code, ModEnums.FieldType.Clave))
                        _parameters.Add(New CLS_FieldValues(NameField, .Name, ModEnums.FieldType.Texto))
                        _parameters.Add(New CLS_FieldValues(DescriptionField, .Description, ModEnums.FieldType.Texto))

                        _parameters.Add(New CLS_FieldValues(ServerField, .Server, ModEnums.FieldType.Texto))
                        _parameters.Add(New CLS_FieldValues(PortField, .Port, ModEnums.FieldType.Numero))

                        _parameters.Add(New CLS_FieldValues(StatsTypeField, .StatType, ModEnums.FieldType.Texto))

                        _parameters.Add(New CLS_FieldValues(EmailHotelAdminField, .EmailHotelAdministrator, ModEnums.FieldType.Texto))
                    End With

                    _Result = eBOOK.DataLayer.Functions.InsertinBook(BookName, _parameters, Nothing)
                Else
                    ' A Nothing entity throws here, and the Catch below wraps that message as
                    ' well.
                    Throw New Exception(p.a(112651602))
                End If

            Catch ex As Exception
                Dim _errorMsg As String = String.Format(p.a(112651520), ex.Message)
                Console.WriteLine(_errorMsg)
                Throw New Exception(_errorMsg)
            End Try
            Return _Result
        End Function

#End Region

#Region "Update"
        ''' <summary>
        ''' Sends the same fields as Insert plus the Id, and passes the Id again as the row to
        ''' update.
        ''' </summary>
        Public Shared Function Update(ByVal HotelConfig As EntityObjects.CLS_HotelInfo) As Integer
            Dim _Result As Integer
            Try
                ' The Id is tested as a Boolean, so an Id of 0 takes the Else branch and throws,
                ' while any nonzero Id proceeds. For example, an entity loaded by FindBy with Id 7
                ' is updated, but a new, unsaved entity is rejected.
                If HotelConfig IsNot Nothing AndAlso HotelConfig.Id Then
                    Dim _parameters As New List(Of CLS_FieldValues)

                    With HotelConfig
                        _parameters.Add(New CLS_FieldValues(eBOOK.DataLayer.FieldId, .Id, ModEnums.FieldType.Numero))
                        _parameters.Add(New CLS_FieldValues(CodeField, .Code, ModEnums.FieldType.Clave))
                        _parameters.Add(New CLS_FieldValues(NameField, .Name, ModEnums.FieldType.Texto))
                        _parameters.Add(New CLS_FieldValues(DescriptionField, .Description, ModEnums.FieldType.Texto))

                        _parameters.Add(New CLS_FieldValues(ServerField, .Server, ModEnums.FieldType.Texto))
                        _parameters.Add(New CLS_FieldValues(PortField, .Port, ModEnums.FieldType.Numero))

                        _parameters.Add(New CLS_FieldValues(StatsTypeField, .StatType, ModEnums.FieldType.Texto))

                        _parameters.Add(New CLS_FieldValues(EmailHotelAdminField, .EmailHotelAdministrator, ModEnums.FieldType.Texto))
                    End With

                    _Result = eBOOK.DataLayer.Functions.UpdateinBook(BookName, _parameters, Nothing, HotelConfig.Id)
                Else
                    Throw New Exception(p.a(112651602))
                End If

            Catch ex As Exception
                Dim _errorMsg As String = String.Format(p.a(112651557), ex.Message)
                Console.WriteLine(_errorMsg)
                Throw New Exception(_errorMsg)
            End Try
            Return _Result
        End Function

#End Region

#Region "Query"
        ''' <summary>
        ''' Returns Nothing, not an empty list, when no rows match.
        ''' </summary>
        Public Shared Function FindBy(HotelConfig As EntityObjects.CLS_HotelInfo) As List(Of EntityObjects.CLS_HotelInfo)
            Dim _Result As List(Of EntityObjects.CLS_HotelInfo) = Nothing
            Try
                If HotelConfig IsNot Nothing Then
                    ' A default CLS_HotelInfo acts as the "unset" template: a field of the
                    ' argument becomes a filter only when it differs from this template's value.
                    Dim _Param As New EntityObjects.CLS_HotelInfo
                    Dim _Table As Data.DataTable
                    Dim _Arguments As New StringBuilder

                    With _Param
                        With HotelConfig
                            If .Code <> _Param.Code Then
                                ' A separator is placed before each criterion except the first, by
                                ' checking whether the builder already holds text.
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), CodeField, sqlEscape(.Code)))
                            End If
                            If .Description <> _Param.Description Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), DescriptionField, sqlEscape(.Description)))
                            End If
                            If .Id <> _Param.Id Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                ' Id uses its own format string with the raw value, not the
                                ' column-name pattern or sqlEscape used for the other fields.
                                _Arguments.Append(String.Format(p.a(112651375), .Id))
                            End If
                            If .Name <> _Param.Name Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), NameField, sqlEscape(.Name)))
                            End If
                            If .Port <> _Param.Port Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), PortField, sqlEscape(.Port)))
                            End If
                            If .StatType <> _Param.StatType Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), StatsTypeField, sqlEscape(.StatType)))
                            End If
                            ' Server and the admin e-mail are compared after trimming and
                            ' upper-casing. A value that differs from the default only in case or
                            ' surrounding spaces adds no criterion, but when a criterion is added
                            ' it uses the untrimmed value.
                            If .Server.Trim.ToUpper <> _Param.Server.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), ServerField, sqlEscape(.Server)))
                            End If
                            If .EmailHotelAdministrator.Trim.ToUpper <> _Param.EmailHotelAdministrator.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(_Arguments.ToString.Trim) Then _Arguments.Append(p.a(112639626))
                                _Arguments.Append(String.Format(p.a(112636537), EmailHotelAdminField, sqlEscape(.EmailHotelAdministrator)))
                            End If
                        End With
                    End With

                    ' After the field criteria a separator is added if any were written, and then
                    ' a fixed fragment is always appended. The clause is therefore never empty,
                    ' even when the argument matches the template in every field.
                    If Not String.IsNullOrEmpty(_Arguments.ToString) Then _Arguments.Append(p.a(112639626))
                    _Arguments.Append(p.a(112631086))
                    ' The table is resolved by name from the book each time, so the query follows
                    ' whatever header table eBOOK reports for "CRM_Hotels".
                    Dim _query As String = String.Format(p.a(112651578), eBOOK.DataLayer.Functions.GetHeaderTableName(BookName), _Arguments.ToString)

                    _Table = SQLDisconectedSchema.ExecuteDatatable(_query, CONFIG.SystemConnectionString)

                    If _Table IsNot Nothing AndAlso _Table.Rows.Count > 0 Then
                        Dim _modelList As New List(Of EntityObjects.CLS_HotelInfo)

                        ' Each row goes through GetEntityObject, so an error on one row aborts the
                        ' whole search through the wrapping Catch below.
                        For Each _Row As DataRow In _Table.Rows
                            _modelList.Add(GetEntityObject(_Row))
                        Next
                        _Result = _modelList
                    End If
                Else
                    Throw New Exception(p.a(112648937))
                End If
            Catch ex As Exception
                Dim _errorMsg As String = String.Format(p.a(112648869), ex.Message)
                Console.WriteLine(_errorMsg)
                Throw New Exception(_errorMsg)
            End Try
            Return _Result
        End Function

        ''' <summary>
        ''' Returns a table built from a query over the book's Name column, taken straight from the
        ''' SQL helper without conversion to entities.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim _Result As DataTable
            Try
                Dim _query As String
                Dim _tableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                Dim _exists As Boolean
                ' The book counts as present only when GetHeaderTableName returns a non-empty
                ' name. Otherwise the method throws, with the book name included in the message.
                If Not String.IsNullOrEmpty(_tableName) Then _exists = True
                If _exists Then
                    _query = String.Format(p.a(112648890), NameField, _tableName)

                    _Result = SQLDisconectedSchema.ExecuteDatatable(_query, CONFIG.SystemConnectionString)

                Else
                    Throw New Exception(String.Format(p.a(112648710), BookName))
                End If

            Catch ex As Exception
                ' The "not found" exception raised above is also caught here and wrapped again, so
                ' callers see it inside this outer message.
                Dim _errorMsg As String = String.Format(p.a(112648762), ex.Message)
                Console.WriteLine(_errorMsg)
                Throw New Exception(_errorMsg)
            End Try
            Return _Result
        End Function
#End Region

    End Class

End Namespace
