' Loads and saves the scheduler's user display settings in an XML file whose path comes from the
' ScheduleConfig resource format with the application's startup folder substituted.
' GetEntityObject reads the file into a DataSet, takes the first row of the first table, and
' copies the hour range, interval, anticipation days, the expired-activities flag and a set of
' colors into a new settings object. Save goes the other way: the file must already exist, and
' Save overwrites that same first row with the object's values and rewrites the file. Colors are
' stored as Integer ARGB values from Color.ToArgb and are read back through Color.FromArgb.
Imports System.IO
Imports System.Windows.Forms

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Holds no state of its own; each call rereads or rewrites the file, so a completed Save is
    ''' what the next GetEntityObject sees.
    ''' </summary>
    Public Class CLS_ScheduleUserConfiguration

        ''' <summary>
        ''' Returns Nothing when the file is missing or its first table has no rows. Otherwise it
        ''' returns a new settings object, and a property is set only when its column is not DBNull,
        ''' so null cells leave that property at its default.
        ''' </summary>
        Public Shared Function GetEntityObject() As EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo
            Dim ScheduleConfigDataRow As DataRow
            Dim ScheduleConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo
            Dim ScheduleConfigDS As DataSet
            Dim ConfigFile As String
            Dim ScheduleUserConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo = Nothing
            Dim ExceptionMsg As String
            Dim FileExists = False
            Dim ExisteConfiguracion = False
            Dim ExisteIntervalo = False

            Try
                ' Rebuilt on each call, so the path follows the startup folder of the running
                ' executable.
                ConfigFile = String.Format(My.Resources.ScheduleConfig, Application.StartupPath)
                Dim scheduleConfigFileInfo = New FileInfo(ConfigFile)
                ScheduleConfigDS = New DataSet

                FileExists = scheduleConfigFileInfo.Exists

                If FileExists Then
                    ' ReadXml builds the tables and columns from the file's content, so which
                    ' columns exist depends on the file; only the first table and its first row
                    ' are used below.
                    ScheduleConfigDS.ReadXml(ConfigFile)

                    ' Covers a file that parses but holds no table or no rows; in that case
                    ' nothing is filled and the method returns Nothing.
                    ExisteConfiguracion = Not ScheduleConfigDS.Tables Is Nothing AndAlso
                    ScheduleConfigDS.Tables.Count > 0 AndAlso
                    Not ScheduleConfigDS.Tables(0) Is Nothing AndAlso
                    ScheduleConfigDS.Tables(0).Rows.Count > 0

                    If ExisteConfiguracion Then
                        ScheduleConfigDataRow = ScheduleConfigDS.Tables(0).Rows(0)

                        ScheduleConfigInfo = New EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo
                        ' Both locals point at the same new object; ScheduleConfigInfo is cleared
                        ' later, while ScheduleUserConfigInfo is the one returned.
                        ScheduleUserConfigInfo = ScheduleConfigInfo

                        ' Hours are kept as trimmed text exactly as stored, with no parsing or
                        ' range check. These first columns are indexed without a Columns.Contains
                        ' test, so a file lacking one of them raises an exception that reaches the
                        ' Catch below.
                        ScheduleUserConfigInfo.InitialHour = ScheduleConfigDataRow("HoraInicial").ToString.Trim
                        ScheduleUserConfigInfo.FinalHour = ScheduleConfigDataRow("HoraFinal").ToString.Trim


                        ' An empty Intervalo cell keeps the object's default; a present value is
                        ' converted implicitly to the property's type.
                        ExisteIntervalo = Not IsDBNull(ScheduleConfigDataRow("Intervalo"))

                        If ExisteIntervalo Then
                            ScheduleUserConfigInfo.Interval = ScheduleConfigDataRow("Intervalo")
                        End If

                        Dim diasAnticipacion = Not IsDBNull(ScheduleConfigDataRow("DiasAnticipacion"))
                        If diasAnticipacion Then
                            ScheduleUserConfigInfo.AnticipationDays = ScheduleConfigDataRow("DiasAnticipacion")
                        End If

                        ' This column is probed with Columns.Contains before it is indexed, so a
                        ' file without MostrarFechasVencidas still loads and ViewExpiredActivities
                        ' keeps its default.
                        Dim ExisteMostrarFechasVencidas As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("MostrarFechasVencidas")
                        If ExisteMostrarFechasVencidas AndAlso Not IsDBNull(ScheduleConfigDataRow("MostrarFechasVencidas")) Then
                            ScheduleUserConfigInfo.ViewExpiredActivities = ScheduleConfigDataRow("MostrarFechasVencidas")
                        End If


                        Dim ColorCanceladoBack = Not IsDBNull(ScheduleConfigDataRow("ColorCanceladoBack"))
                        If ColorCanceladoBack Then
                            ' Each color cell holds the text of an Integer from Color.ToArgb, and
                            ' the trimmed string is converted implicitly to Integer for FromArgb.
                            ' For example, "-65536" gives opaque red, because Color.Red.ToArgb is
                            ' -65536.
                            ScheduleUserConfigInfo.BackgroundCancelledColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorCanceladoBack").ToString.Trim)
                        End If

                        Dim ColorNormalBack = Not IsDBNull(ScheduleConfigDataRow("ColorNormalBack"))
                        If ColorNormalBack Then
                            ScheduleUserConfigInfo.BackgroundColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorNormalBack").ToString.Trim)
                        End If

                        Dim ColorFinalizadoBack = Not IsDBNull(ScheduleConfigDataRow("ColorFinalizadoBack"))
                        If ColorFinalizadoBack Then
                            ScheduleUserConfigInfo.BackgroundFinishedColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorFinalizadoBack").ToString.Trim)
                        End If

                        Dim ColorEnProcesoBack = Not IsDBNull(ScheduleConfigDataRow("ColorEnProcesoBack"))
                        If ColorEnProcesoBack Then
                            ScheduleUserConfigInfo.BackgroundInProcessColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorEnProcesoBack").ToString.Trim)
                        End If

                        Dim ColorCancelado = Not IsDBNull(ScheduleConfigDataRow("ColorCancelado"))
                        If ColorCancelado Then
                            ScheduleUserConfigInfo.DurationCancelledColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorCancelado").ToString.Trim)
                        End If

                        Dim ColorNormal = Not IsDBNull(ScheduleConfigDataRow("ColorNormal"))
                        If ColorNormal Then
                            ScheduleUserConfigInfo.DurationColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorNormal").ToString.Trim)
                        End If

                        Dim ColorFinalizado = Not IsDBNull(ScheduleConfigDataRow("ColorFinalizado"))
                        If ColorFinalizado Then
                            ScheduleUserConfigInfo.DurationFinishedColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorFinalizado").ToString.Trim)
                        End If

                        Dim ColorEnProceso = Not IsDBNull(ScheduleConfigDataRow("ColorEnProceso"))
                        If ColorEnProceso Then
                            ScheduleUserConfigInfo.DurationInProcessColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorEnProceso").ToString.Trim)
                        End If

                        Dim ColorTextoNormal = Not IsDBNull(ScheduleConfigDataRow("ColorTextoNormal"))
                        If ColorTextoNormal Then
                            ' ColorTextoNormal fills TextCancelledColor, and Save writes
                            ' TextCancelledColor back into ColorTextoNormal, so this pairing holds
                            ' in both directions.
                            ScheduleUserConfigInfo.TextCancelledColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorTextoNormal").ToString.Trim)
                        End If

                        Dim ColorTexto = Not IsDBNull(ScheduleConfigDataRow("ColorTexto"))
                        If ColorTexto Then
                            ScheduleUserConfigInfo.TextColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorTexto").ToString.Trim)
                        End If

                        Dim ColorTextoFinalizado = Not IsDBNull(ScheduleConfigDataRow("ColorTextoFinalizado"))
                        If ColorTextoFinalizado Then
                            ScheduleUserConfigInfo.TextFinishedColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorTextoFinalizado").ToString.Trim)
                        End If

                        Dim ColorTextoEnProceso = Not IsDBNull(ScheduleConfigDataRow("ColorTextoEnProceso"))
                        If ColorTextoEnProceso Then
                            ScheduleUserConfigInfo.TextInProcessColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorTextoEnProceso").ToString.Trim)
                        End If

                        ' These guarded reads fill the Finalizado properties from the same three
                        ' columns already read into the Finished properties, so after a load both
                        ' properties of each pair hold the same color.
                        Dim ExisteColorFinalizadoBack As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorFinalizadoBack")
                        Dim ColorFinalizadoBackEstado As Boolean
                        If ExisteColorFinalizadoBack Then
                            ColorFinalizadoBackEstado = Not IsDBNull(ScheduleConfigDataRow("ColorFinalizadoBack"))

                            If ColorFinalizadoBackEstado Then
                                ScheduleUserConfigInfo.BackgroundFinalizadoColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorFinalizadoBack").ToString.Trim)
                            End If
                        End If

                        Dim ExisteColorNormalCancelDurac As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorFinalizado")
                        Dim ColorNormalCancelDuracEstado As Boolean
                        If ExisteColorNormalCancelDurac Then
                            ColorNormalCancelDuracEstado = Not IsDBNull(ScheduleConfigDataRow("ColorFinalizado"))

                            If ColorNormalCancelDuracEstado Then
                                ScheduleUserConfigInfo.DurationFinalizadoColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorFinalizado").ToString.Trim)
                            End If
                        End If


                        Dim ExisteColorFinalizado As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorTextoFinalizado")
                        If ExisteColorFinalizado Then
                            Dim ColorFinalizadoEstado As Boolean = Not IsDBNull(ScheduleConfigDataRow("ColorTextoFinalizado"))
                            If ColorFinalizadoEstado Then
                                ScheduleUserConfigInfo.TextFinalizadoColor = System.Drawing.Color.FromArgb(ScheduleConfigDataRow("ColorTextoFinalizado").ToString.Trim)
                            End If
                        End If

                        ' Only the local alias is cleared; ScheduleUserConfigInfo still references
                        ' the object that is returned.
                        ScheduleConfigInfo = Nothing
                        ScheduleConfigDS.Dispose()
                    End If
                End If

            Catch ExcepRead As Exception
                ' Any failure, from a missing column to a color text that does not convert, is
                ' written to the console and rethrown as a plain Exception whose message is the
                ' ExceptionInformation resource wrapping the original message.
                ExceptionMsg = String.Format(My.Resources.ExceptionInformation, ExcepRead.Message)

                Console.WriteLine(ExceptionMsg)
                Throw New Exception(ExceptionMsg)
            End Try

            Return ScheduleUserConfigInfo
        End Function

        ''' <summary>
        ''' Throws when given Nothing. Returns False without writing when the file does not exist,
        ''' because it updates an existing row rather than creating the file, and returns True after
        ''' WriteXml. Unlike GetEntityObject, it is an instance method.
        ''' </summary>
        Public Function Save(ScheduleUserConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo) As Boolean
            Dim ScheduleDataRow As DataRow
            Dim ScheduleConfigDS As DataSet
            Dim ConfigFile As String
            Dim ScheduleConfigFileInfo As FileInfo
            Dim ScheduleConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo
            Dim Existe As Boolean
            Dim scheduleConfigSaved As Boolean = False

            If ScheduleUserConfigInfo Is Nothing Then
                Throw New Exception(My.Resources.ConfigSchedulerInfoNully)
            End If

            ' Uses the same path rule as GetEntityObject, so both methods address one file.
            ConfigFile = String.Format(My.Resources.ScheduleConfig, Application.StartupPath)
            ScheduleConfigFileInfo = New FileInfo(ConfigFile)

            ScheduleConfigDS = New DataSet
            Existe = ScheduleConfigFileInfo.Exists

            If Existe Then
                ScheduleConfigInfo = ScheduleUserConfigInfo
                ' Row 0 of table 0 must already exist and hold these columns; the assignments
                ' below overwrite that row in place rather than adding a row.
                ScheduleConfigDS.ReadXml(ConfigFile)

                ScheduleConfigDS.Tables(0).Rows(0)("HoraInicial") = ScheduleConfigInfo.InitialHour
                ScheduleConfigDS.Tables(0).Rows(0)("HoraFinal") = ScheduleConfigInfo.FinalHour
                ScheduleConfigDS.Tables(0).Rows(0)("Intervalo") = ScheduleConfigInfo.Interval
                ' Stored as text through ToString; GetEntityObject converts it back implicitly
                ' when the cell is not DBNull.
                ScheduleConfigDS.Tables(0).Rows(0)("DiasAnticipacion") = ScheduleConfigInfo.AnticipationDays.ToString
                ' GetEntityObject reads this column back into ViewExpiredActivities.
                ScheduleConfigDS.Tables(0).Rows(0)("MostrarFechasVencidas") = ScheduleConfigInfo.ViewExpiredActivities
                ' Colors are written as Integer ARGB values, the same form that GetEntityObject
                ' passes to FromArgb when it reads them back.
                ScheduleConfigDS.Tables(0).Rows(0)("ColorNormal") = ScheduleConfigInfo.DurationColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorTexto") = ScheduleConfigInfo.TextColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorNormalBack") = ScheduleConfigInfo.BackgroundColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorEnProceso") = ScheduleConfigInfo.DurationInProcessColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorTextoEnProceso") = ScheduleConfigInfo.TextInProcessColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorEnProcesoBack") = ScheduleConfigInfo.BackgroundInProcessColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorFinalizado") = ScheduleConfigInfo.DurationFinishedColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorTextoFinalizado") = ScheduleConfigInfo.TextFinishedColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorFinalizadoBack") = ScheduleConfigInfo.BackgroundFinishedColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorCancelado") = ScheduleConfigInfo.DurationCancelledColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorTextoNormal") = ScheduleConfigInfo.TextCancelledColor.ToArgb
                ScheduleConfigDS.Tables(0).Rows(0)("ColorCanceladoBack") = ScheduleConfigInfo.BackgroundCancelledColor.ToArgb

                ' These checks run after the unconditional writes above. When a column is present,
                ' the Finalizado colors replace the Finished colors just written to
                ' ColorFinalizado, ColorTextoFinalizado and ColorFinalizadoBack.
                Dim ExisteColorFinalizado As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorFinalizado")
                If ExisteColorFinalizado Then
                    ScheduleConfigDS.Tables(0).Rows(0)("ColorFinalizado") = ScheduleConfigInfo.DurationFinalizadoColor.ToArgb
                End If
                Dim ExisteColorFinalizadoText As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorTextoFinalizado")
                If ExisteColorFinalizadoText Then
                    ScheduleConfigDS.Tables(0).Rows(0)("ColorTextoFinalizado") = ScheduleConfigInfo.TextFinalizadoColor.ToArgb
                End If
                Dim ExisteColorFinalizadoBack As Boolean = ScheduleConfigDS.Tables(0).Columns.Contains("ColorFinalizadoBack")
                If ExisteColorFinalizadoBack Then
                    ScheduleConfigDS.Tables(0).Rows(0)("ColorFinalizadoBack") = ScheduleConfigInfo.BackgroundFinalizadoColor.ToArgb
                End If


                ' WriteXml rewrites the whole file from the DataSet, so any columns this method
                ' did not touch are written back as they were read.
                ScheduleConfigDS.WriteXml(ConfigFile)
                ScheduleConfigInfo = Nothing

                ScheduleConfigDS.Dispose()
                scheduleConfigSaved = True
            End If
            Return scheduleConfigSaved
        End Function

    End Class

End Namespace
