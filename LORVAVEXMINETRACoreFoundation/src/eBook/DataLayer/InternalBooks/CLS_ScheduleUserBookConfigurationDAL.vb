' Loads and saves a single schedule display configuration kept in the "iScheduleUserConfig" book.
' GetEntityObject asks CLS_MAESTRA for the book's header table, selects the rows whose NOMBRE
' matches the book name, and maps the first row onto a CLS_ScheduleUserConfigurationInfo. Colors
' are stored as signed ARGB integers and rebuilt with Color.FromArgb. Insert and Update build the
' same list of CLS_FieldValues column/value pairs from the entity and pass it to
' Functions.InsertinBook or Functions.UpdateinBook. The column names form one contract across all
' three methods, so renaming a column in one method means renaming it in the other two.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Extensions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Enumerations
Imports Oracle.ManagedDataAccess.Types
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Objetos
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Holds no instance state beyond the constant. Each call runs its own query or write against
    ''' CONFIG.CONN_STRING_BOOK, so instances can be created freely.
    ''' </summary>
    Public Class CLS_ScheduleUserBookConfigurationDAL

#Region "Constants Elements"
        ''' <summary>
        ''' Serves as the key for looking up the header table, as the NOMBRE filter value, and as
        ''' the book identifier for inserts and updates. Changing it switches which stored
        ''' configuration every method reads and writes.
        ''' </summary>
        Public Const BookName As String = "iScheduleUserConfig"
#End Region

        ''' <summary>
        ''' Returns Nothing in three cases: the query yields no table, the table has no rows, or any
        ''' exception occurs. Callers must handle Nothing and cannot tell "not configured" from
        ''' "failed" by the return value alone.
        ''' </summary>
        Public Function GetEntityObject() As CLS_ScheduleUserConfigurationInfo
            Try
                Dim BR As DataRow
                Dim ScheduleEventConfigEntity As CLS_ScheduleUserConfigurationInfo
                Dim dt As DataTable
                Dim sqlSelect As String = String.Empty
                Dim ifExists As Boolean
                Dim HeaderTabla As String

                Dim sd As CLS_MAESTRA
                sd = New CLS_MAESTRA
                ' The physical table name is resolved at run time from the book name, so the
                ' SELECT below has no fixed table in the code.
                HeaderTabla = sd.GetHeaderTableName(BookName)
                sqlSelect = "SELECT * FROM " + HeaderTabla + " WHERE NOMBRE = '" & BookName & "'"
                dt = SqlHelper.ExecuteDatatable(sqlSelect, CONFIG.CONN_STRING_BOOK)

                ' The If operator short-circuits, so a Nothing table gives False without touching
                ' Rows.
                ifExists = If(dt IsNot Nothing, dt.Rows.Count > 0, False)
                If (ifExists) Then
                    ' Only the first matching row is used. Any further rows with the same NOMBRE
                    ' are ignored.
                    BR = dt.Rows.Item(0)

                    ScheduleEventConfigEntity = New CLS_ScheduleUserConfigurationInfo
                    With ScheduleEventConfigEntity
                        'textboxes
                        .InitialHour = BR("APT_CURCFG_HRL").ToString.Trim()
                        .FinalHour = BR("APT_CURCFG_HRF").ToString.Trim()
                        'numeric values
                        If (Not IsDBNull(BR("APT_CURCFG_TIMESPAN"))) Then
                            .Interval = CInt(BR("APT_CURCFG_TIMESPAN"))
                        End If
                        If (Not IsDBNull(BR("APT_CURCFG_ANTDAY"))) Then
                            .AnticipationDays = CInt(BR("APT_CURCFG_ANTDAY"))
                        End If

                        'Boolean Values
                        If (Not IsDBNull(BR("APT_CURCFG_VISEXP"))) Then
                            ' Insert writes CStr(True), which is "True", and CBool("True") gives
                            ' True. A numeric column value would also convert, with any non-zero
                            ' value meaning True.
                            .ViewExpiredActivities = CBool(BR("APT_CURCFG_VISEXP"))
                        End If
                        'Colors
                        If (Not IsDBNull(BR("APT_CURCFG_COLORBACKGROUNDCA"))) Then
                            ' Each color column holds the text of Color.ToArgb. For example,
                            ' opaque red is stored as "-65536", then trimmed, converted by CInt
                            ' and passed to FromArgb to get A=255, R=255, G=0, B=0. The rebuilt
                            ' Color matches on ARGB but is not a named color, so Color.Equals
                            ' against a named constant such as Color.Red returns False; compare
                            ' ToArgb values instead.
                            .BackgroundCancelledColor = Color.FromArgb(CInt(BR("APT_CURCFG_COLORBACKGROUNDCA").ToString.Trim()))
                        End If
                        ' B_GR feeds BackgroundColor, while the cancelled background comes from
                        ' APT_CURCFG_COLORBACKGROUNDCA above. Insert and Update use the same
                        ' column-to-property pairs, so the values round-trip.
                        If (Not IsDBNull(BR("B_GR"))) Then
                            .BackgroundColor = Color.FromArgb(CInt(BR("B_GR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("B_PR"))) Then
                            .BackgroundFinishedColor = Color.FromArgb(CInt(BR("B_PR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("B_CO"))) Then
                            .BackgroundInProcessColor = Color.FromArgb(CInt(BR("B_CO").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("D_GR"))) Then
                            .DurationCancelledColor = Color.FromArgb(CInt(BR("D_GR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("D_DU"))) Then
                            .DurationColor = Color.FromArgb(CInt(BR("D_DU").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("D_PR"))) Then
                            .DurationFinishedColor = Color.FromArgb(CInt(BR("D_PR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("D_CO"))) Then
                            .DurationInProcessColor = Color.FromArgb(CInt(BR("D_CO").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("T_GR"))) Then
                            .TextCancelledColor = Color.FromArgb(CInt(BR("T_GR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("T_DU"))) Then
                            .TextColor = Color.FromArgb(CInt(BR("T_DU").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("T_PR"))) Then
                            .TextFinishedColor = Color.FromArgb(CInt(BR("T_PR").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("T_CO"))) Then
                            .TextInProcessColor = Color.FromArgb(CInt(BR("T_CO").ToString.Trim()))
                        End If
                        ' The Finalizado trio (B_FI, D_FI, T_FI) is stored separately from the
                        ' Finished trio (B_PR, D_PR, T_PR), and each is read into its own
                        ' properties.
                        If (Not IsDBNull(BR("B_FI"))) Then
                            .BackgroundFinalizadoColor = Color.FromArgb(CInt(BR("B_FI").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("D_FI"))) Then
                            .DurationFinalizadoColor = Color.FromArgb(CInt(BR("D_FI").ToString.Trim()))
                        End If
                        If (Not IsDBNull(BR("T_FI"))) Then
                            .TextFinalizadoColor = Color.FromArgb(CInt(BR("T_FI").ToString.Trim()))
                        End If

                        ' GroupType and ActiveViewType are the only fields written with
                        ' FieldType.Numero. They are read back here through CInt like the other
                        ' integers.
                        If (Not IsDBNull(BR("PCG_TYPE"))) Then
                            .GroupType = CInt(BR("PCG_TYPE"))
                        End If

                        If (Not IsDBNull(BR("ACTIVE_VIEW_TYPE"))) Then
                            .ActiveViewType = CInt(BR("ACTIVE_VIEW_TYPE"))
                        End If

                    End With
                    Return ScheduleEventConfigEntity

                End If
            Catch ex As Exception
                ' The exception is swallowed after a modal message box, which blocks until the
                ' user dismisses it. Execution then falls through to Return Nothing.
                MessageBox.Show("Ocurrió un error recuperando la configuración del calendario,favor verifique nuevamente. Detalle del error: " + ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns whatever id Functions.InsertinBook produces for the new record. On failure it
        ''' writes the message to the console and rethrows, unlike GetEntityObject, so the caller
        ''' must catch.
        ''' </summary>
        Public Function Insert(ScheduleConfigInfo As CLS_ScheduleUserConfigurationInfo) As Integer
            Try
                Dim fields_valuesConfig As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                Dim valueEntity As CLS_ScheduleUserConfigurationInfo = ScheduleConfigInfo
                Dim colorValue As Color


                'Atributos
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_HRL", valueEntity.InitialHour, FieldType.Texto))
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_HRF", valueEntity.FinalHour, FieldType.Texto))
                ' Interval, AnticipationDays and ViewExpiredActivities are converted with CStr and
                ' tagged Texto. GetEntityObject relies on CInt and CBool accepting those strings
                ' when it reads them back.
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_TIMESPAN", CStr(valueEntity.Interval), FieldType.Texto))
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_ANTDAY", CStr(valueEntity.AnticipationDays), FieldType.Texto))
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_VISEXP", CStr(valueEntity.ViewExpiredActivities), FieldType.Texto))

                ' colorValue is reused as scratch for each color. A Color.Empty property gives
                ' ToArgb 0 and is stored as "0", which reads back as transparent black rather than
                ' Empty.
                colorValue = valueEntity.DurationColor
                fields_valuesConfig.Add(New CLS_FieldValues("D_DU", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.TextColor
                fields_valuesConfig.Add(New CLS_FieldValues("T_DU", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.BackgroundColor
                fields_valuesConfig.Add(New CLS_FieldValues("B_GR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.DurationInProcessColor
                fields_valuesConfig.Add(New CLS_FieldValues("D_CO", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.TextInProcessColor
                fields_valuesConfig.Add(New CLS_FieldValues("T_CO", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.BackgroundInProcessColor
                fields_valuesConfig.Add(New CLS_FieldValues("B_CO", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.DurationFinishedColor
                fields_valuesConfig.Add(New CLS_FieldValues("D_PR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.TextFinishedColor
                fields_valuesConfig.Add(New CLS_FieldValues("T_PR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.BackgroundFinishedColor
                fields_valuesConfig.Add(New CLS_FieldValues("B_PR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.DurationCancelledColor
                fields_valuesConfig.Add(New CLS_FieldValues("D_GR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.TextCancelledColor
                fields_valuesConfig.Add(New CLS_FieldValues("T_GR", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.BackgroundCancelledColor
                fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_COLORBACKGROUNDCA", CStr(colorValue.ToArgb), FieldType.Texto))

                colorValue = valueEntity.DurationFinalizadoColor
                fields_valuesConfig.Add(New CLS_FieldValues("D_FI", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.TextFinalizadoColor
                fields_valuesConfig.Add(New CLS_FieldValues("T_FI", CStr(colorValue.ToArgb), FieldType.Texto))
                colorValue = valueEntity.BackgroundFinalizadoColor
                fields_valuesConfig.Add(New CLS_FieldValues("B_FI", CStr(colorValue.ToArgb), FieldType.Texto))

                'Numeric values
                fields_valuesConfig.Add(New CLS_FieldValues("PCG_TYPE", CStr(valueEntity.GroupType), FieldType.Numero))
                fields_valuesConfig.Add(New CLS_FieldValues("ACTIVE_VIEW_TYPE", CStr(valueEntity.ActiveViewType), FieldType.Numero))


                ' The id is returned unchanged, and no check is made on its value here.
                Dim id As Integer = Functions.InsertinBook(BookName, fields_valuesConfig, Nothing, CONFIG.CONN_STRING_BOOK)
                Return id

            Catch ex As Exception
                ' The message is only written to the console. The exception then propagates to the
                ' caller.
                Console.WriteLine($"Error al insertar información hojas de vida visado. Detalle del error {ex.Message}")
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Builds exactly the same column list as Insert; a field added to one must be added to the
        ''' other, or it will be written only on insert or only on update. It has no Try block, so
        ''' any exception reaches the caller directly.
        ''' </summary>
        Public Function Update(ScheduleConfigInfo As CLS_ScheduleUserConfigurationInfo) As Integer
            Dim fields_valuesConfig As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            Dim valueEntity As CLS_ScheduleUserConfigurationInfo = ScheduleConfigInfo
            Dim colorValue As Color

            'Atributos
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_HRL", valueEntity.InitialHour, FieldType.Texto))
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_HRF", valueEntity.FinalHour, FieldType.Texto))
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_TIMESPAN", CStr(valueEntity.Interval), FieldType.Texto))
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_ANTDAY", CStr(valueEntity.AnticipationDays), FieldType.Texto))
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_VISEXP", CStr(valueEntity.ViewExpiredActivities), FieldType.Texto))
            colorValue = valueEntity.DurationColor
            fields_valuesConfig.Add(New CLS_FieldValues("D_DU", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.TextColor
            fields_valuesConfig.Add(New CLS_FieldValues("T_DU", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.BackgroundColor
            fields_valuesConfig.Add(New CLS_FieldValues("B_GR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.DurationInProcessColor
            fields_valuesConfig.Add(New CLS_FieldValues("D_CO", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.TextInProcessColor
            fields_valuesConfig.Add(New CLS_FieldValues("T_CO", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.BackgroundInProcessColor
            fields_valuesConfig.Add(New CLS_FieldValues("B_CO", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.DurationFinishedColor
            fields_valuesConfig.Add(New CLS_FieldValues("D_PR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.TextFinishedColor
            fields_valuesConfig.Add(New CLS_FieldValues("T_PR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.BackgroundFinishedColor
            fields_valuesConfig.Add(New CLS_FieldValues("B_PR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.DurationCancelledColor
            fields_valuesConfig.Add(New CLS_FieldValues("D_GR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.TextCancelledColor
            fields_valuesConfig.Add(New CLS_FieldValues("T_GR", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.BackgroundCancelledColor
            fields_valuesConfig.Add(New CLS_FieldValues("APT_CURCFG_COLORBACKGROUNDCA", CStr(colorValue.ToArgb), FieldType.Texto))

            colorValue = valueEntity.DurationFinalizadoColor
            fields_valuesConfig.Add(New CLS_FieldValues("D_FI", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.TextFinalizadoColor
            fields_valuesConfig.Add(New CLS_FieldValues("T_FI", CStr(colorValue.ToArgb), FieldType.Texto))
            colorValue = valueEntity.BackgroundFinalizadoColor
            fields_valuesConfig.Add(New CLS_FieldValues("B_FI", CStr(colorValue.ToArgb), FieldType.Texto))

            'Numeric values
            fields_valuesConfig.Add(New CLS_FieldValues("PCG_TYPE", CStr(valueEntity.GroupType), FieldType.Numero))
            fields_valuesConfig.Add(New CLS_FieldValues("ACTIVE_VIEW_TYPE", CStr(valueEntity.ActiveViewType), FieldType.Numero))

            ' The fixed value 1L is passed on every call, whatever the entity contains, so every
            ' update goes to the same stored configuration. The integer from UpdateinBook is
            ' returned as is.
            Dim result As Integer = Functions.UpdateinBook(BookName, fields_valuesConfig, Nothing, 1L, CONFIG.CONN_STRING_BOOK)
            Return result
        End Function
    End Class
End Namespace
