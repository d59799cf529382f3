Imports System.Text
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks

''' <summary>
''' Reads and writes schedule configurations. Most methods resolve the physical table through
''' CLS_MAESTRA.GetHeaderTableName with the same book argument and run SQL through SqlHelper. Every
''' row they get back is turned into an entity by the DataRow overload of GetScheduleConfig. Insert
''' and Update instead hand an ordered field list to Functions.InsertinBook and
''' Functions.UpdateinBook. Every database method reads ConnectionString at call time, except
''' GetSchedulesConfig.
''' </summary>
Public Class CLS_ScheduleConfigDAL

    Public Const BookName As String = "iScheduleConfig"

    ''' <summary>
    ''' Starts empty, so the property is never Nothing even when no global connection is configured.
    ''' Callers may assign it after construction, and later calls pick up the new value.
    ''' </summary>
    Public Property ConnectionString As String = String.Empty

    Public Sub New()
        ' The system connection string is copied only when the global configuration exists and the
        ' string is non-empty. Otherwise ConnectionString stays empty and must be set before any
        ' query runs.
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Columns read behind an IsDBNull guard keep the entity's initial value when they hold NULL.
    ''' Code, Description and Name are read without a guard, but DBNull.Value.ToString returns an
    ''' empty string, so a NULL there becomes "" after Trim. A Nothing row throws here, whereas the
    ''' Id and Code overloads return Nothing when no row is found.
    ''' </summary>
    Public Function GetScheduleConfig(ByVal Row As DataRow) As CLS_ScheduleConfigInfo

        If Row IsNot Nothing Then

            Dim ScheduleConfigInfo As New CLS_ScheduleConfigInfo

            With ScheduleConfigInfo

                If Not IsDBNull(Row(Global.p.a(112629566))) Then
                    .BookId = Row(Global.p.a(112629566))
                End If
                .Code = Row(Global.p.a(112651741)).ToString.Trim
                .Description = Row(Global.p.a(112631283)).ToString.Trim
                If Not IsDBNull(Row(Global.p.a(112570671))) Then
                    .Help1Id = Row(Global.p.a(112570671))
                End If
                If Not IsDBNull(Row(Global.p.a(112570673))) Then
                    .Help2Id = Row(Global.p.a(112570673))
                End If
                If Not IsDBNull(Row(Global.p.a(112572099))) Then
                    .Help3Id = Row(Global.p.a(112572099))
                End If
                If Not IsDBNull(Row(Global.p.a(112631521))) Then
                    .Id = Row(Global.p.a(112631521))
                End If
                .Name = Row(Global.p.a(112629882)).ToString.Trim
                ' IsPublic becomes True only when the column holds exactly 1. A 0, any other
                ' number or NULL leaves the initial value. This mirrors Insert and Update, which
                ' write the flag as 1 or 0.
                If Not IsDBNull(Row(Global.p.a(112483612))) AndAlso Row(Global.p.a(112483612)) = 1 Then
                    .IsPublic = True
                End If
                If Not IsDBNull(Row(Global.p.a(112572117))) Then
                    .ViewName = Row(Global.p.a(112572117))
                End If
                If Not IsDBNull(Row(Global.p.a(112572134))) Then
                    .SeguimientoAlTerminar = Row(Global.p.a(112572134))
                End If
                If Not IsDBNull(Row(Global.p.a(112572154))) Then
                    .Notificar = Row(Global.p.a(112572154))
                End If
                If Not IsDBNull(Row(Global.p.a(112572042))) Then
                    .CampoFiltroHelp2 = Row(Global.p.a(112572042))
                End If
                If Not IsDBNull(Row(Global.p.a(112572067))) Then
                    .ValorFiltroHelp2 = Row(Global.p.a(112572067))
                End If
                If Not IsDBNull(Row(Global.p.a(112572092))) Then
                    .FiltroCadenaHelp2 = Row(Global.p.a(112572092))
                End If
                If Not IsDBNull(Row(Global.p.a(112571988))) Then
                    .ReportId1 = Row(Global.p.a(112571988))
                End If
                If Not IsDBNull(Row(Global.p.a(112572004))) Then
                    .ReportId2 = Row(Global.p.a(112572004))
                End If
                If Not IsDBNull(Row(Global.p.a(112572020))) Then
                    .ReportId3 = Row(Global.p.a(112572020))
                End If
                If Not IsDBNull(Row(Global.p.a(112571908))) Then
                    .MailTemplateId1 = Row(Global.p.a(112571908))
                End If
                If Not IsDBNull(Row(Global.p.a(112571934))) Then
                    .MailTemplateId2 = Row(Global.p.a(112571934))
                End If
                If Not IsDBNull(Row(Global.p.a(112571944))) Then
                    .MailTemplateId3 = Row(Global.p.a(112571944))
                End If
                If Not IsDBNull(Row(Global.p.a(112572354))) Then
                    .EsAvanzada = Row(Global.p.a(112572354))
                End If

            End With

            Return ScheduleConfigInfo

        Else
            Throw New Exception(Global.p.a(112483629))
        End If

    End Function

    ''' <summary>
    ''' Id is an Integer, so it is formatted straight into the SQL without quoting. Only the first
    ''' returned row is mapped. An empty result or a Nothing table gives Nothing, not an exception.
    ''' </summary>
    Public Function GetScheduleConfig(ByVal Id As Integer) As CLS_ScheduleConfigInfo

        Dim ScheduleConfigInfo As CLS_ScheduleConfigInfo = Nothing
        Dim DALSystem As New CLS_MAESTRA
        DALSystem.ConnectionString = Me.ConnectionString
        ' This is the same book argument that Update and Insert pass to UpdateinBook and
        ' InsertinBook, so reads and writes resolve to the same table.
        Dim TableName As String = DALSystem.GetHeaderTableName(Global.p.a(112522315))

        Dim SQL As String = String.Format(Global.p.a(112686826), TableName, Global.p.a(112631521), Id)

        Dim Result As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

        If Result IsNot Nothing AndAlso Result.Rows.Count > 0 Then

            ScheduleConfigInfo = GetScheduleConfig(Result.Rows(0))

        End If

        Return ScheduleConfigInfo

    End Function

    ''' <summary>
    ''' Single quotes in Code are doubled before formatting, so A'B is sent as A''B and stays inside
    ''' its quoted SQL literal. When several rows share the code, only the first one returned is
    ''' mapped. No match gives Nothing.
    ''' </summary>
    Public Function GetScheduleConfig(ByVal Code As String) As CLS_ScheduleConfigInfo

        Dim ScheduleConfigInfo As CLS_ScheduleConfigInfo = Nothing
        Dim DALSystem As New CLS_MAESTRA
        DALSystem.ConnectionString = Me.ConnectionString
        Dim TableName As String = DALSystem.GetHeaderTableName(Global.p.a(112522315))

        Dim SQL As String = String.Format(Global.p.a(112480931), TableName, Global.p.a(112651741), Replace(Code, "'", "''"))

        Dim Result As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

        If Result IsNot Nothing AndAlso Result.Rows.Count > 0 Then

            ScheduleConfigInfo = GetScheduleConfig(Result.Rows(0))

        End If

        Return ScheduleConfigInfo

    End Function

    ''' <summary>
    ''' Checks run in the order listed and stop at the first Nothing argument or empty property. The
    ''' message goes to an information message box instead of the caller. Because the Catch block
    ''' has no Return, the function then ends with the Boolean default False. True comes back only
    ''' when the argument is set and all nine property checks pass, including ViewName, which
    ''' CreateView fills in.
    ''' </summary>
    Public Function ConfigurationIsValid(ByVal ConfigurationInfo As CLS_ScheduleConfigInfo) As Boolean

        Try

            If ConfigurationInfo Is Nothing Then
                Throw New Exception(Global.p.a(112480857))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.BookId) Then
                Throw New Exception(Global.p.a(112480781))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Code) Then
                Throw New Exception(Global.p.a(112480815))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Description) Then
                Throw New Exception(Global.p.a(112572369))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Help1Id) Then
                Throw New Exception(Global.p.a(112572414))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Help2Id) Then
                Throw New Exception(Global.p.a(112572306))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Help3Id) Then
                Throw New Exception(Global.p.a(112572342))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Id) Then
                Throw New Exception(Global.p.a(112481217))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.Name) Then
                Throw New Exception(Global.p.a(112481255))

            ElseIf String.IsNullOrEmpty(ConfigurationInfo.ViewName) Then
                Throw New Exception(Global.p.a(112572234))

            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(Global.p.a(112572272) & ex.Message, Global.p.a(112626465), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

    ''' <summary>
    ''' Returns the ExecuteScalar result converted to Integer. When the table name resolves empty,
    ''' no SQL runs and the function ends without a Return, yielding 0.
    ''' </summary>
    Public Function Delete(ByVal ConfigurationID As Integer) As Integer

        Dim ClsMaestra As New CLS_MAESTRA
        ClsMaestra.ConnectionString = Me.ConnectionString
        Dim TableName As String = ClsMaestra.GetHeaderTableName(Global.p.a(112522315))
        If Not String.IsNullOrEmpty(TableName) Then
            Dim SQL As String = String.Format(Global.p.a(112505491), TableName, Global.p.a(112631521), ConfigurationID)
            Return SqlHelper.ExecuteScalar(SQL, Me.ConnectionString)
        End If

    End Function

    ''' <summary>
    ''' The row to change is chosen by ScheduleConfigInfo.Id, and Code uniqueness is not checked
    ''' again here as it is in Insert. A Nothing argument fails with a NullReferenceException at the
    ''' first member read inside the With block.
    ''' </summary>
    Public Function Update(ByVal ScheduleConfigInfo As CLS_ScheduleConfigInfo) As Integer

        Dim UpdateFields As New List(Of CLS_FieldValues)

        With ScheduleConfigInfo

            ' Column order and FieldType per column match the Insert list exactly, so both lists
            ' must change together when a column is added.
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112629566), .BookId, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112651741), .Code, FieldType.Clave))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112631283), .Description, FieldType.Texto))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112570671), .Help1Id, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112570673), .Help2Id, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572099), .Help3Id, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112629882), .Name, FieldType.Texto))
            ' The Booleans are written as 1 or 0. IsPublic is tagged Numero, while
            ' SeguimientoAlTerminar and Notificar are tagged SiNo.
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112483612), IIf(.IsPublic, 1, 0), FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572117), .ViewName, FieldType.Texto))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572134), IIf(.SeguimientoAlTerminar, 1, 0), FieldType.SiNo))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572154), IIf(.Notificar, 1, 0), FieldType.SiNo))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572042), .CampoFiltroHelp2, FieldType.Texto))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572067), .ValorFiltroHelp2, FieldType.Texto))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572092), .FiltroCadenaHelp2, FieldType.Texto))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112571988), .ReportId1, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572004), .ReportId2, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572020), .ReportId3, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112571908), .MailTemplateId1, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112571934), .MailTemplateId2, FieldType.Numero))
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112571944), .MailTemplateId3, FieldType.Numero))
            ' EsAvanzada is sent as Texto rather than as a 1/0 flag, which matches FindBy
            ' comparing it as a string.
            UpdateFields.Add(New CLS_FieldValues(Global.p.a(112572354), .EsAvanzada, FieldType.Texto))

        End With

        Return Functions.UpdateinBook(Global.p.a(112522315), UpdateFields, Nothing, ScheduleConfigInfo.Id, Me.ConnectionString)

    End Function

    ''' <summary>
    ''' Insert refuses a Code that already exists. GetId yields 0 when nothing matches, so any value
    ''' of 0 or below counts as unused. The duplicate exception, and any failure from GetId or
    ''' InsertinBook, is caught here, written to the console and thrown again to the caller. On
    ''' success it returns the InsertinBook result.
    ''' </summary>
    Public Function Insert(ByVal ScheduleConfigInfo As CLS_ScheduleConfigInfo) As Integer

        Try

            'Verifica que no exista un registro con la misma calve que se quiere insertar
            If (GetId(ScheduleConfigInfo.Code) <= 0) Then

                Dim InsertFields As New List(Of CLS_FieldValues)

                With ScheduleConfigInfo

                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112629566), .BookId, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112651741), .Code, FieldType.Clave))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112631283), .Description, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112570671), .Help1Id, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112570673), .Help2Id, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572099), .Help3Id, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112629882), .Name, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112483612), IIf(.IsPublic, 1, 0), FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572117), .ViewName, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572134), IIf(.SeguimientoAlTerminar, 1, 0), FieldType.SiNo))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572154), IIf(.Notificar, 1, 0), FieldType.SiNo))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572042), .CampoFiltroHelp2, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572067), .ValorFiltroHelp2, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572092), .FiltroCadenaHelp2, FieldType.Texto))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112571988), .ReportId1, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572004), .ReportId2, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572020), .ReportId3, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112571908), .MailTemplateId1, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112571934), .MailTemplateId2, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112571944), .MailTemplateId3, FieldType.Numero))
                    InsertFields.Add(New CLS_FieldValues(Global.p.a(112572354), .EsAvanzada, FieldType.Texto))

                End With

                Dim Result As Integer = Functions.InsertinBook(Global.p.a(112522315), InsertFields, Nothing, Me.ConnectionString)

                Return Result

            Else
                Throw New Exception(Global.p.a(112572186))
            End If

        Catch ex As System.Exception
            Dim msg As String = String.Format(Global.p.a(112481060), ex.Message)
            Console.WriteLine(msg)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Works as a query by example. Each supported property is compared with a freshly constructed
    ''' CLS_ScheduleConfigInfo, and only properties that differ from it add a clause. An argument
    ''' left at its defaults therefore returns every row.
    ''' </summary>
    Public Function FindBy(ByVal ScheduleConfigInfo As CLS_ScheduleConfigInfo) As List(Of CLS_ScheduleConfigInfo)

        Dim Results As List(Of CLS_ScheduleConfigInfo) = Nothing

        If ScheduleConfigInfo Is Nothing Then
            Throw New Exception(Global.p.a(112511081))
        End If

        ' Clauses are appended to this starting fragment in the order below. For example, BookId 5
        ' and Code "ab" with all else default append two clauses: the numeric format for BookId,
        ' then the text format for Code after sqlEscape.
        Dim Condition As String = Global.p.a(112511446)

        Dim DefaultInfo As New CLS_ScheduleConfigInfo
        With ScheduleConfigInfo

            If .BookId <> DefaultInfo.BookId Then
                Condition &= String.Format(Global.p.a(112511365), Global.p.a(112629566), .BookId)
            End If

            ' String.Compare is told to ignore case here, so a value differing from the default
            ' only in letter case is treated as unchanged and adds no clause.
            If String.Compare(.Code, DefaultInfo.Code, True) <> 0 Then
                Condition &= String.Format(Global.p.a(112511467), Global.p.a(112651741), LORVAVEX.EVRERA.Funciones.sqlEscape(.Code))
            End If

            If String.Compare(.Description, DefaultInfo.Description, True) <> 0 Then
                Condition &= String.Format(Global.p.a(112511467), Global.p.a(112631283), LORVAVEX.EVRERA.Funciones.sqlEscape(.Description))
            End If

            If .Help1Id <> DefaultInfo.Help1Id Then
                Condition &= String.Format(Global.p.a(112511365), Global.p.a(112570671), .Help1Id)
            End If

            If .Help2Id <> DefaultInfo.Help2Id Then
                Condition &= String.Format(Global.p.a(112511365), Global.p.a(112570673), .Help2Id)
            End If

            If .Help3Id <> DefaultInfo.Help3Id Then
                Condition &= String.Format(Global.p.a(112511365), Global.p.a(112572099), .Help3Id)
            End If

            If .Id <> DefaultInfo.Id Then
                Condition &= String.Format(Global.p.a(112511365), Global.p.a(112631521), .Id)
            End If

            If String.Compare(.Name, DefaultInfo.Name, True) <> 0 Then
                Condition &= String.Format(Global.p.a(112511467), Global.p.a(112629882), LORVAVEX.EVRERA.Funciones.sqlEscape(.Name))
            End If

            If String.Compare(.ViewName, DefaultInfo.ViewName, True) <> 0 Then
                Condition &= String.Format(Global.p.a(112511467), Global.p.a(112572117), LORVAVEX.EVRERA.Funciones.sqlEscape(.ViewName))
            End If
            ' EsAvanzada uses its own clause format, unlike the other text columns. The flag,
            ' filter, report and mail template properties never take part in the filter.
            If String.Compare(.EsAvanzada, DefaultInfo.EsAvanzada, True) <> 0 Then
                Condition &= String.Format(Global.p.a(112571615), Global.p.a(112572354), LORVAVEX.EVRERA.Funciones.sqlEscape(.EsAvanzada))
            End If
        End With

        Dim DALSystem As New CLS_MAESTRA
        DALSystem.ConnectionString = Me.ConnectionString
        Dim TableName As String = DALSystem.GetHeaderTableName(Global.p.a(112522315))
        ' Unlike the lookup overloads, FindBy refuses to build SQL against an empty table name and
        ' throws with the book argument in the message.
        If String.IsNullOrEmpty(TableName) Then
            Throw New Exception(String.Format(Global.p.a(112624497), Global.p.a(112522315)))
        End If
        Dim SQL As String = String.Format(Global.p.a(112511377), TableName, Condition, Global.p.a(112651741))

        Dim Result As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

        ' The list is created before the row check, so callers get an empty list, never Nothing,
        ' when nothing matches.
        Results = New List(Of CLS_ScheduleConfigInfo)

        If Result IsNot Nothing AndAlso Result.Rows.Count > 0 Then
            For Each Row As DataRow In Result.Rows

                Results.Add(GetScheduleConfig(Row))

            Next
        End If

        Return Results

    End Function

    ''' <summary>
    ''' Quotes in ScheduleCode are doubled as in the Code overload. When the scalar is Nothing the
    ''' function ends without a Return and yields 0, which Insert reads as the code being free. An
    ''' unresolved table name throws here, whereas Delete quietly returns 0 in the same case.
    ''' </summary>
    Public Function GetId(ByVal ScheduleCode As String) As Integer

        Dim DALSystem As New CLS_MAESTRA
        DALSystem.ConnectionString = Me.ConnectionString
        Dim TableName As String = DALSystem.GetHeaderTableName(Global.p.a(112522315))
        If Not String.IsNullOrEmpty(TableName) Then
            Dim SQL As String = String.Format(Global.p.a(112480460), TableName, Global.p.a(112651741), Replace(ScheduleCode, "'", "''"))
            Dim Scalar As Object = SqlHelper.ExecuteScalar(SQL, Me.ConnectionString)
            If Scalar IsNot Nothing Then
                Return Scalar
            End If
        Else
            Throw New Exception(String.Format(Global.p.a(112701973), Global.p.a(112522315)))
        End If

    End Function

    ''' <summary>
    ''' Selects the same three columns that GetScheduleConfig maps to Id, Code and Name. The table
    ''' name is not checked for emptiness, and the DataTable is passed back as SqlHelper returns it.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable

        Dim DALSystem As New CLS_MAESTRA
        DALSystem.ConnectionString = Me.ConnectionString
        Dim TableName As String = DALSystem.GetHeaderTableName(Global.p.a(112522315))
        Dim SQL As String = String.Format(Global.p.a(112571645), Global.p.a(112631521), Global.p.a(112651741), Global.p.a(112629882), TableName)


        Dim Result As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

        Return Result

    End Function

    ''' <summary>
    ''' The view is built over the header table of the configuration's own BookId, not the
    ''' schedule-config book, and is filtered by its Code with quotes doubled. The view name is
    ''' derived from Code. Any failure is raised again as a new exception that carries only the
    ''' original message, so the inner stack trace is lost.
    ''' </summary>
    Public Function CreateView(ByVal ScheduleConfigInfo As CLS_ScheduleConfigInfo) As Integer

        Try

            Dim DALSystem As New CLS_MAESTRA
            DALSystem.ConnectionString = Me.ConnectionString
            Dim TableName = DALSystem.GetHeaderTableName(ScheduleConfigInfo.BookId)

            Dim ScheduleBuilder As New StringBuilder()
            ScheduleBuilder.Append(String.Format(Global.p.a(112521687), TableName))
            ScheduleBuilder.Append(String.Format(Global.p.a(112571514), Global.p.a(112522236), Replace(ScheduleConfigInfo.Code, "'", "''")))

            Dim viewname As String = String.Format(Global.p.a(112571433), ScheduleConfigInfo.Code)

            ' Dropping first lets a configuration whose view already exists be regenerated by
            ' calling this again. These two SqlHelper calls take no connection string, unlike the
            ' queries above.
            SqlHelper.DropView(viewname)
            SqlHelper.CreateView(viewname, ScheduleBuilder.ToString())
            ' ViewName changes only on the object passed in. Nothing is saved here, so a following
            ' Insert or Update is needed to persist it, and ConfigurationIsValid rejects the
            ' object until it is set.
            ScheduleConfigInfo.ViewName = viewname
            ' Success always returns 0. Failure never returns and always throws.
            Return 0
        Catch ex As Exception
            Throw New Exception(String.Format(Global.p.a(112571452), ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other methods, the CLS_MAESTRA instance here is not given Me.ConnectionString,
    ''' and the query runs on LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString. Assigning
    ''' ConnectionString therefore has no effect on this method.
    ''' </summary>
    Public Function GetSchedulesConfig() As DataTable
        Try
            Dim DALSystem As New CLS_MAESTRA
            Dim TableName = DALSystem.GetHeaderTableName(Global.p.a(112522315))
            Dim Query As String = String.Format(Global.p.a(112571862), TableName)
            Dim Result As DataTable = SqlHelper.ExecuteDatatable(Query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Return Result
        Catch ex As Exception
            ' Errors are raised again as a new exception holding only the formatted original
            ' message.
            Throw New Exception(String.Format(Global.p.a(112571900), ex.Message))
        End Try

    End Function

End Class

End Namespace
