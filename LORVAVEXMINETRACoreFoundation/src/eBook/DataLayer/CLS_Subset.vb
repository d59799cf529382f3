' Reads, writes and searches subset configurations: one header row per subset, plus detail rows
' listing the processes attached to it. Every method first asks CLS_MAESTRA for the physical
' header or detail table name registered under BookName, and throws or returns early when that
' name is empty. Reads use SqlHelper with hand-built SQL, and each header row goes through the
' DataRow overload of GetSubSetConfiguration. Inserts and updates flatten a CLS_SubsetInfo into
' field lists and hand them to Functions, which writes both tables. All calls rely on
' ConnectionString being set first, either by the constructor or by the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Modules
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Namespace eBook.DataLayer

    Public Class CLS_Subset
        ''' <summary>
        ''' Key passed to CLS_MAESTRA to resolve the header and detail table names, and to
        ''' Functions.InsertinBook and UpdateinBook; changing it points every method at a different
        ''' pair of tables.
        ''' </summary>
        Public Const BookName As String = "SubSet_Sist"

        ' Returns or sets the connection string to be used
        Public Property ConnectionString As String

        ''' <summary>
        ''' ConnectionString is copied only when the global config exists and holds a non-empty
        ''' system connection string; otherwise it stays Nothing and the caller must assign it
        ''' before calling any other method.
        ''' </summary>
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

#Region "Get"
        ''' <summary>
        ''' Looks up one header row by its Id column, maps it, then loads its process list from the
        ''' detail table. Returns Nothing when no row matches, and throws when the header table name
        ''' cannot be resolved.
        ''' </summary>
        Public Function GetSubSetConfiguration(ByVal Id As Integer) As CLS_SubsetInfo
            Dim retVal As CLS_SubsetInfo = Nothing
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strTable As String = objMaestra.GetHeaderTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                Dim StrSQL As String = String.Format("select * from {0} where Id = {1}", strTable, Id)
                Dim tblSubSet As DataTable = SqlHelper.ExecuteDatatable(StrSQL, Me.ConnectionString)
                If tblSubSet IsNot Nothing AndAlso tblSubSet.Rows.Count > 0 Then
                    ' Only the first row is mapped, even if several rows share the Id.
                    Dim SubSetInfo As CLS_SubsetInfo = GetSubSetConfiguration(tblSubSet.Rows(0))
                    If SubSetInfo IsNot Nothing Then
                        ' A second query runs against the detail table here, so a missing detail
                        ' table name makes this lookup throw even when the header row was found.
                        SubSetInfo.Processes = GetSubsetProcessList(SubSetInfo.Id)
                    End If
                    Return SubSetInfo
                End If
            Else
                Throw New Exception("No existe la tabla de las configuraciones.")
            End If
            Return retVal
        End Function

        ' Returns the configuration of a Subset by default header and detail table names are considered
        Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
            Dim retVal As CLS_SubsetInfo = Nothing
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strTable As String = objMaestra.GetHeaderTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                Dim StrSQL As String = String.Format("select * from {0} where Clave = '{1}'", strTable, If(Code, String.Empty).Replace("'", "''"))
                Dim tblSubSet As DataTable = SqlHelper.ExecuteDatatable(StrSQL, Me.ConnectionString)
                If tblSubSet IsNot Nothing AndAlso tblSubSet.Rows.Count > 0 Then
                    Dim SubSetInfo As CLS_SubsetInfo = GetSubSetConfiguration(tblSubSet.Rows(0))
                    If SubSetInfo IsNot Nothing Then
                        SubSetInfo.Processes = GetSubsetProcessList(SubSetInfo.Id)
                    End If
                    Return SubSetInfo
                End If
            Else
                Throw New Exception("No existe la tabla de las configuraciones.")
            End If
            Return retVal
        End Function


        ''' <summary>
        ''' Returns every detail row whose SubSetId matches, mapped one by one. With no matching
        ''' rows it returns an empty list rather than Nothing. With no detail table name it throws.
        ''' No ORDER BY is applied, so list order is whatever the database returns.
        ''' </summary>
        Public Function GetSubsetProcessList(ByVal SubsetId As Integer) As List(Of CLS_SubsetProcessInfo)
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strTable As String = objMaestra.GetDetailTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                Dim StrSQL As String = String.Format("select * from {0} where SubSetId = {1} ", strTable, SubsetId)
                Dim tblProcessList As DataTable = SqlHelper.ExecuteDatatable(StrSQL, Me.ConnectionString)
                Dim ProcessList As New List(Of CLS_SubsetProcessInfo)
                If tblProcessList IsNot Nothing AndAlso tblProcessList.Rows.Count > 0 Then
                    For Each Row As DataRow In tblProcessList.Rows
                        ProcessList.Add(GetSubsetProcessConfiguration(Row))
                    Next
                End If
                Return ProcessList
            Else
                Throw New Exception("No existe la tabla detalle de los procesos.")
            End If
        End Function

        ''' <summary>
        ''' Builds one process entry from a detail row. Path and name are trimmed, while parameters
        ''' are upper-cased but not trimmed. Each flag becomes True only when its column is non-null
        ''' and equals 1; a null, 0 or any other number leaves the default.
        ''' </summary>
        Public Function GetSubsetProcessConfiguration(ByVal Row As DataRow) As CLS_SubsetProcessInfo
            If Row Is Nothing Then Throw New Exception("El renglón esta vacío")
            Dim ProcessConfiguration As New CLS_SubsetProcessInfo
            With ProcessConfiguration
                .FullPath = Row(PROCESS_PATH).ToString.Trim
                .ProcessName = Row(PROCESS_NAME).ToString.Trim
                .Parameters = Row(PROCESS_PARAMETERS).ToString.ToUpper
                ' AndAlso ensures the comparison with 1 only runs on a non-null value.
                If Not IsDBNull(Row(PROCESS_UPDATE)) AndAlso Row(PROCESS_UPDATE) = 1 Then
                    .UpdateAfterExecution = True
                End If
                If Not IsDBNull(Row(PROCESS_VISIBLE)) AndAlso Row(PROCESS_VISIBLE) = 1 Then
                    .Visible = True
                End If
            End With
            Return ProcessConfiguration
        End Function

        ''' <summary>
        ''' Maps one header row onto a new CLS_SubsetInfo. Numeric columns are copied only when
        ''' non-null, so a null leaves the property at its default. Text columns go through
        ''' ToString.Trim, so a null becomes an empty string. Flags are set only for an exact 1,
        ''' mirroring the 0/1 values that Insert and Update write.
        ''' </summary>
        Public Function GetSubSetConfiguration(ByVal Row As DataRow) As CLS_SubsetInfo
            If Row Is Nothing Then Throw New Exception("El renglón esta vacío")
            Dim SubSetConfiguration As New CLS_SubsetInfo
            With SubSetConfiguration
                ' A null Id leaves the default in place; FindBy skips such rows before calling
                ' here.
                If Not IsDBNull(Row(SUBSET_ID)) Then .Id = Row(SUBSET_ID)
                .Code = Row(SUBSET_CODE).ToString.Trim
                .Title = Row(SUBSET_TITLE).ToString.Trim
                If Not IsDBNull(Row(SUBSET_SOURCE_TYPE)) Then .SourceType = Row(SUBSET_SOURCE_TYPE)
                If Not IsDBNull(Row(SUBSET_SOURCE_ID)) Then .SourceId = Row(SUBSET_SOURCE_ID)
                If Not IsDBNull(Row(SUBSET_FILTER_ID)) Then .FilterId = Row(SUBSET_FILTER_ID)
                If Not IsDBNull(Row(SUBSET_ALLOW_NEW)) AndAlso Row(SUBSET_ALLOW_NEW) = 1 Then .AllowNew = True
                If Not IsDBNull(Row(SUBSET_ALLOW_EDIT)) AndAlso Row(SUBSET_ALLOW_EDIT) = 1 Then .AllowEdit = True
                If Not IsDBNull(Row(SUBSET_DISPLAY_EXCEL)) AndAlso Row(SUBSET_DISPLAY_EXCEL) = 1 Then .DisplayExcelButton = True
                If Not IsDBNull(Row(SUBSET_MULTISELECT)) AndAlso Row(SUBSET_MULTISELECT) = 1 Then .MultiSelect = True

                ' Copied without conversion, so the property type must accept the column's stored
                ' value.
                If Not IsDBNull(Row(SUBSET_EMAIL_TEMPLATE)) Then .EmailTemplate = Row(SUBSET_EMAIL_TEMPLATE)
                If Not IsDBNull(Row(SUBSET_DISPLAY_EMAIL)) AndAlso Row(SUBSET_DISPLAY_EMAIL) = 1 Then .DisplayEmailButton = True
                If Not IsDBNull(Row(SUBSET_DISPLAY_PREVIEW)) AndAlso Row(SUBSET_DISPLAY_PREVIEW) = 1 Then .DisplayPreviewButton = True
                If Not IsDBNull(Row(SUBSET_READONLY)) AndAlso Row(SUBSET_READONLY) = 1 Then .ReadOnly = True
                If Not IsDBNull(Row(SUBSET_ALLOW_DELETE)) AndAlso Row(SUBSET_ALLOW_DELETE) = 1 Then .AllowDelete = True

                If Not IsDBNull(Row(SUBSET_ALLOW_EDIT_ON_GRID)) AndAlso Row(SUBSET_ALLOW_EDIT_ON_GRID) = 1 Then .AllowEditOnGrid = True

                ' This and the following numeric columns keep the same null-skip rule as the ones
                ' above.
                If Not IsDBNull(Row(SUBSET_ID_CICLO_DE_FIRMAS)) Then .IdCicloDeFirmas = Row(SUBSET_ID_CICLO_DE_FIRMAS)
                If Not IsDBNull(Row(SUBSET_PERMISOABC)) Then .PermisoABC = Row(SUBSET_PERMISOABC)
                If Not IsDBNull(Row(SUBSET_GENERATE_FILE)) Then .GenerateFile = Row(SUBSET_GENERATE_FILE)
                If Not IsDBNull(Row(SUBSET_SOURCE_TYPE_DETAIL)) Then .SourceTypeDetail = Row(SUBSET_SOURCE_TYPE_DETAIL)
                If Not IsDBNull(Row(SUBSET_SOURCE_ID_DETAIL)) Then .SourceIdDetail = Row(SUBSET_SOURCE_ID_DETAIL)
                If Not IsDBNull(Row(SUBSET_SOURCE_DETAIL)) AndAlso Row(SUBSET_SOURCE_DETAIL) = 1 Then .SourceDetail = True
                ' Both relationship fields end up as empty strings rather than Nothing when the
                ' column is null, because DBNull.ToString returns an empty string.
                .RelationShipFieldDet = Row(SUBSET_RELATIONSHIP_FIELD_DET).ToString.Trim
                .RelationShipFieldEnc = Row(SUBSET_RELATIONSHIP_FIELD_ENC).ToString.Trim
            End With

            Return SubSetConfiguration
        End Function
#End Region

#Region "Insert"
        ''' <summary>
        ''' Flattens the header fields into FieldList in a fixed order, and each process into one
        ''' inner list of GridList. Both go to Functions.InsertinBook together with BookName, and
        ''' its integer result is returned unchanged. A Nothing argument throws before anything is
        ''' written.
        ''' </summary>
        Public Function Insert(ByVal SubsetInfo As CLS_SubsetInfo) As Integer
            If SubsetInfo Is Nothing Then Throw New Exception("No hay configuracion para agregar")
            Dim FieldList As New List(Of CLS_FieldValues)
            With SubsetInfo
                ' Only the code is tagged FieldType.Clave; title and relationship fields use the
                ' constructor's default type, and the rest are tagged Numero.
                FieldList.Add(New CLS_FieldValues(SUBSET_CODE, .Code, eBOOK.DataLayer.ModEnums.FieldType.Clave))
                FieldList.Add(New CLS_FieldValues(SUBSET_TITLE, .Title))
                ' Enum values are sent as their integer value through CInt.
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_TYPE, CInt(.SourceType), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_ID, .SourceId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_FILTER_ID, .FilterId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                ' IIf returns Object, so CInt turns True into 1 and False into 0. This is exactly
                ' the value the DataRow overload tests for, so a flag survives a write and read
                ' round trip.
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_NEW, CInt(IIf(.AllowNew, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_EDIT, CInt(IIf(.AllowEdit, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_EXCEL, CInt(IIf(.DisplayExcelButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_MULTISELECT, CInt(IIf(.MultiSelect, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))

                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_EMAIL, CInt(IIf(.DisplayEmailButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_EMAIL_TEMPLATE, .EmailTemplate, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_PREVIEW, CInt(IIf(.DisplayPreviewButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_READONLY, CInt(IIf(.ReadOnly, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_DELETE, CInt(IIf(.AllowDelete, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_EDIT_ON_GRID, CInt(IIf(.AllowEditOnGrid, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))

                FieldList.Add(New CLS_FieldValues(SUBSET_ID_CICLO_DE_FIRMAS, .IdCicloDeFirmas, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_PERMISOABC, .PermisoABC, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                ' Sent as is here, whereas Update sends the same property through IIf as 0 or 1.
                FieldList.Add(New CLS_FieldValues(SUBSET_GENERATE_FILE, .GenerateFile, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_TYPE_DETAIL, CInt(.SourceTypeDetail), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_ID_DETAIL, .SourceIdDetail, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_DETAIL, CInt(IIf(.SourceDetail, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_RELATIONSHIP_FIELD_DET, .RelationShipFieldDet))
                FieldList.Add(New CLS_FieldValues(SUBSET_RELATIONSHIP_FIELD_ENC, .RelationShipFieldEnc))
            End With

            'Grid
            Dim GridList As New List(Of List(Of CLS_FieldValues))
            ' A Nothing or empty Processes list leaves GridList empty, but it is still passed on.
            ' Process rows carry no Id, only name, path, parameters and the two flags.
            If SubsetInfo.Processes IsNot Nothing AndAlso SubsetInfo.Processes.Count > 0 Then
                For Each Process As CLS_SubsetProcessInfo In SubsetInfo.Processes
                    Dim SubsetProcessInfo As New List(Of CLS_FieldValues)
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_NAME, Process.ProcessName))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_PATH, Process.FullPath))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_PARAMETERS, Process.Parameters))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_UPDATE, CInt(IIf(Process.UpdateAfterExecution, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_VISIBLE, CInt(IIf(Process.Visible, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    GridList.Add(SubsetProcessInfo)
                Next
            End If

            Dim intResult As Integer = Functions.InsertinBook(Me.BookName, FieldList, GridList, Me.ConnectionString)
            Return intResult
        End Function

#End Region
#Region "Update"
        ''' <summary>
        ''' Builds the same header and grid lists as Insert and passes them to
        ''' Functions.UpdateinBook with the subset's Id as the record key. The result of that call
        ''' is returned unchanged.
        ''' </summary>
        Public Function Update(ByVal SubsetInfo As CLS_SubsetInfo) As Integer
            If SubsetInfo Is Nothing Then Throw New Exception("No hay configuracion para agregar")
            Dim FieldList As New List(Of CLS_FieldValues)
            With SubsetInfo
                FieldList.Add(New CLS_FieldValues(SUBSET_CODE, .Code, eBOOK.DataLayer.ModEnums.FieldType.Clave))
                FieldList.Add(New CLS_FieldValues(SUBSET_TITLE, .Title))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_TYPE, CInt(.SourceType), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_ID, .SourceId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_FILTER_ID, .FilterId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_NEW, CInt(IIf(.AllowNew, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_EDIT, CInt(IIf(.AllowEdit, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_EXCEL, CInt(IIf(.DisplayExcelButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_MULTISELECT, CInt(IIf(.MultiSelect, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))

                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_EMAIL, CInt(IIf(.DisplayEmailButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_EMAIL_TEMPLATE, .EmailTemplate, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_DISPLAY_PREVIEW, CInt(IIf(.DisplayPreviewButton, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_READONLY, CInt(IIf(.ReadOnly, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_DELETE, CInt(IIf(.AllowDelete, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_ALLOW_EDIT_ON_GRID, CInt(IIf(.AllowEditOnGrid, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))

                FieldList.Add(New CLS_FieldValues(SUBSET_ID_CICLO_DE_FIRMAS, .IdCicloDeFirmas, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_PERMISOABC, .PermisoABC, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_GENERATE_FILE, CInt(IIf(.GenerateFile, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_TYPE_DETAIL, CInt(.SourceTypeDetail), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_ID_DETAIL, .SourceIdDetail, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_SOURCE_DETAIL, CInt(IIf(.SourceDetail, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                FieldList.Add(New CLS_FieldValues(SUBSET_RELATIONSHIP_FIELD_DET, .RelationShipFieldDet))
                FieldList.Add(New CLS_FieldValues(SUBSET_RELATIONSHIP_FIELD_ENC, .RelationShipFieldEnc))
            End With

            'Grid
            Dim GridList As New List(Of List(Of CLS_FieldValues))
            If SubsetInfo.Processes IsNot Nothing AndAlso SubsetInfo.Processes.Count > 0 Then
                For Each Process As CLS_SubsetProcessInfo In SubsetInfo.Processes
                    Dim SubsetProcessInfo As New List(Of CLS_FieldValues)
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_NAME, Process.ProcessName))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_PATH, Process.FullPath))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_PARAMETERS, Process.Parameters))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_UPDATE, CInt(IIf(Process.UpdateAfterExecution, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    SubsetProcessInfo.Add(New CLS_FieldValues(PROCESS_VISIBLE, CInt(IIf(Process.Visible, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    GridList.Add(SubsetProcessInfo)
                Next
            End If
            ' Math.Abs means an Id of -5 updates record 5, and an Id of 0 passes 0 through.
            Dim intResult As Integer = Functions.UpdateinBook(Me.BookName, FieldList, GridList, Math.Abs(SubsetInfo.Id), Me.ConnectionString)
            Return intResult
        End Function
#End Region


#Region "Delete"
        ''' <summary>
        ''' Soft delete: sets the ModEnums.DELETED_FIELD column to 1 on the header row with this Id
        ''' and returns SqlHelper.ExecuteNonQuery's result. Process rows in the detail table are
        ''' left as they are. When the header table name is empty, nothing runs and the function
        ''' returns the Integer default, 0.
        ''' </summary>
        Public Function Delete(ByVal ConfigurationID As Integer) As Integer
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strMaestraTable As String = objMaestra.GetHeaderTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strMaestraTable) Then
                Dim StrSQL As String = String.Format("update {0} set {1} = 1 where Id = {2}", strMaestraTable, ModEnums.DELETED_FIELD, ConfigurationID)
                Return SqlHelper.ExecuteNonQuery(StrSQL, Me.ConnectionString)
            End If
        End Function
#End Region
#Region "Find"
        ''' <summary>
        ''' Query by example: each criterion property is compared with the same property of a
        ''' freshly constructed CLS_SubsetInfo, and only the ones that differ become AND conditions.
        ''' Matching rows are mapped through the DataRow overload, so Processes is not loaded.
        ''' Returns Nothing, not an empty list, when no row matches.
        ''' </summary>
        Public Function FindBy(ByVal SubSet As CLS_SubsetInfo) As List(Of CLS_SubsetInfo)
            Dim SubSet_Sist As List(Of CLS_SubsetInfo) = Nothing
            Try
                Dim objMaestra As New CLS_MAESTRA()
                objMaestra.ConnectionString = Me.ConnectionString

                Dim strTable As String = objMaestra.GetHeaderTableName(Me.BookName)
                If SubSet IsNot Nothing Then
                    If Not String.IsNullOrEmpty(strTable) Then
                        Dim strWhere As String = ""
                        Dim s, sSG As CLS_SubsetInfo
                        ' The new instance gives the default baseline, so a value equal to a new
                        ' object's default cannot be searched for. For example, if FilterId
                        ' defaults to 0, a criterion of FilterId 0 adds no condition.
                        s = New CLS_SubsetInfo

                        'for each..., if any field is diferent to cero, adds it to where clausule
                        sSG = SubSet

                        If sSG.EmailTemplate <> s.EmailTemplate Then
                            strWhere += " " + " " + "and EmailTemplate =" + " " + CStr(sSG.EmailTemplate)

                        End If

                        If sSG.FilterId <> s.FilterId Then
                            strWhere += " " + " " + "and FilterId =" + " " + CStr(sSG.FilterId)
                        End If


                        If sSG.Id <> s.Id Then
                            strWhere += " " + " " + "and Id =" + " " + CStr(sSG.Id)
                        End If

                        If sSG.SourceId <> s.SourceId Then
                            strWhere += " " + " " + "and SourceId = " + CStr(sSG.SourceId)
                        End If

                        If sSG.SourceType <> s.SourceType Then
                            strWhere += " " + " " + "and SourceType = " + CStr(sSG.SourceType)
                        End If

                        ' The comparison ignores case, so a title that differs from the default
                        ' only in letter case adds no condition. Title and Clave use LIKE, so a
                        ' caller can pass SQL wildcards such as % in the value.
                        If String.Compare(sSG.Title, s.Title, True) <> 0 Then
                            strWhere += String.Format(" AND Title like '{0}'", If(sSG.Title, String.Empty).Replace("'", "''"))
                        End If

                        If String.Compare(sSG.Code, s.Code, True) <> 0 Then
                            strWhere += String.Format(" AND Clave like '{0}'", If(sSG.Code, String.Empty).Replace("'", "''"))
                        End If

                        If sSG.IdCicloDeFirmas <> s.IdCicloDeFirmas Then
                            ' These three conditions take their column names from constants, while
                            ' the ones above use literal column names.
                            strWhere += String.Format(" AND {0} = {1}", SUBSET_ID_CICLO_DE_FIRMAS, sSG.IdCicloDeFirmas)
                        End If

                        If sSG.PermisoABC <> s.PermisoABC Then
                            strWhere += String.Format(" AND {0} = {1}", SUBSET_PERMISOABC, sSG.PermisoABC)
                        End If

                        If sSG.GenerateFile <> s.GenerateFile Then
                            strWhere += String.Format(" AND {0} = {1}", SUBSET_GENERATE_FILE, sSG.GenerateFile)
                        End If

                        ' The "1 = 1" prefix lets every appended clause begin with AND. When no
                        ' criterion differs from the default, the query returns every row,
                        ' including soft-deleted ones.
                        strWhere = String.Format("Where 1 = 1 {0}", strWhere)

                        Dim Query As String = String.Format("Select * from {0} {1}", strTable, strWhere)
                        Dim CONSULTA As DataTable
                        CONSULTA = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

                        SubSet_Sist = New List(Of CLS_SubsetInfo)

                        If CONSULTA IsNot Nothing AndAlso CONSULTA.Rows.Count > 0 Then
                            For Each Row As DataRow In CONSULTA.Rows
                                ' Rows whose ID column is null are skipped rather than mapped.
                                If Not IsDBNull(Row(ListOfBiteFields.ID)) Then
                                    SubSet_Sist.Add(GetSubSetConfiguration(Row))
                                End If
                            Next
                            Return SubSet_Sist
                        End If
                    Else
                        Throw New Exception("El nombre del Libro está vacio.")
                    End If
                Else
                    Throw New Exception("No hay criterio de búsqueda")
                End If
            Catch ex As Exception
                ' The message is written to the console first, then the exception is rethrown, so
                ' callers still receive the failure for a missing table name or Nothing criteria.
                Console.WriteLine("eBOOK.DataLayer.CLS_LibraryTitles.FindByCoreFoundation - " & ex.Message)
                Throw ex
            End Try
            ' Reached only when the query returned no rows.
            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' Returns every header row whose deleted column is 0, sorted by clave, as a raw DataTable.
        ''' Returns Nothing when the header table name is empty.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim Subset_Sist As DataTable = Nothing
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strTable As String = objMaestra.GetHeaderTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strTable) Then

                Dim StrSQL As String = String.Format("select * from {0} where deleted = 0 order by clave", strTable)
                Subset_Sist = SqlHelper.ExecuteDatatable(StrSQL, Me.ConnectionString)
            End If
            Return Subset_Sist
        End Function


        ''' <summary>
        ''' Hard delete of a single detail row by its own Id, not by SubSetId. Returns
        ''' SqlHelper.ExecuteNonQuery's result, or 0 when the detail table name is empty.
        ''' </summary>
        Public Function DeleteProcess(ByVal ProcessId As Integer) As Integer
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strDetailTable As String = objMaestra.GetDetailTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strDetailTable) Then
                Dim StrSQL As String = String.Format("delete from {0} where Id = {1}", strDetailTable, ProcessId)
                Return SqlHelper.ExecuteNonQuery(StrSQL, Me.ConnectionString)
            End If
        End Function
        ''' <summary>
        ''' Runs the same query as GetSimpleHelpTable and returns the same rows, with the same
        ''' Nothing result when the table name is empty.
        ''' </summary>
        Public Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Dim Subset_Sist As DataTable = Nothing
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strTable As String = objMaestra.GetHeaderTableName(Me.BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                Dim StrSQL As String = String.Format("select * from {0} where deleted = 0 order by clave", strTable)
                Subset_Sist = SqlHelper.ExecuteDatatable(StrSQL, Me.ConnectionString)
            End If
            Return Subset_Sist
        End Function

    End Class

End Namespace
