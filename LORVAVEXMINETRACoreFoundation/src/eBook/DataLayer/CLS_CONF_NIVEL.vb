' Maps one row of the confignivel table onto an object and looks such rows up by example. The Id
' constructor loads a single row through ReadData. The shared FindBy turns the non-default fields
' of a sample instance into an AND-joined WHERE clause and runs it ordered by Orden. It then
' builds each result by calling the Id constructor again, so every match costs one more query.
' Both paths use the same system connection string and write errors to the console before
' rethrowing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

Namespace eBOOK.DataLayer
    Public Class CLS_CONF_NIVEL

#Region "ATRIBUTOS Y PROPIEDADES"

        ''' <summary>
        ''' Filled from the table's Id column by ReadData, while FindBy compares it against a column
        ''' named IdTablero.
        ''' </summary>
        Public Property IdTablero As Int32

        Public Property Columna As String = String.Empty

        Public Property Col_Descri As String = String.Empty

        Public Property Tipo As String = String.Empty

        Public Property Orden As Int32

        Public Property Tablero As Integer

        Public Property Estatus As String = String.Empty

        Public Property Ocultar As Boolean

        Public Property ShowPercentage As Boolean

#End Region

#Region "CONSTRUCTORES"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Runs one query. If the Id has no row, the object keeps the defaults of the parameterless
        ''' constructor and no error is raised.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            Call ReadData(Id)
        End Sub

#End Region

#Region "PROCEDIMIENTOS COMPARTIDOS"

        ''' <summary>
        ''' Lee la configuracion
        ''' </summary>
        ''' <param name="Id">Id del registro</param>
        Private Sub ReadData(ByVal Id As Integer)

            Try

                ' Id is an Integer, so the concatenation adds only its digits to the statement.
                Dim sql As String = "SELECT * FROM confignivel WHERE Id = " & Id

                Dim table As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)


                ' When there is no row, nothing below runs and every property stays at its initial
                ' value.
                Dim hasRows As Boolean = (table IsNot Nothing) AndAlso table.Rows.Count > 0

                If hasRows Then
                    Dim row As DataRow = table.Rows(0)

                    ' Numeric and Boolean columns are checked for DBNull before assignment,
                    ' because assigning DBNull to Int32 or Boolean would throw. String columns
                    ' need no check, since DBNull.ToString returns an empty string.
                    Dim existId As Boolean = Not IsDBNull(row("Id"))
                    If existId Then
                        Me.IdTablero = row("Id")
                    End If
                    Me.Columna = row("Columna").ToString.Trim()
                    Me.Col_Descri = row("Col_Descri").ToString.Trim()
                    ' Tipo is upper-cased but, unlike the other string columns, not trimmed.
                    Me.Tipo = UCase(row("Tipo").ToString)
                    Me.Estatus = row("Estatus").ToString.Trim()

                    Dim Exist01 As Boolean = Not IsDBNull(row("Orden"))
                    If Exist01 Then
                        Me.Orden = row("Orden")
                    End If


                    Dim Exist03 As Boolean = Not IsDBNull(row("Tablero"))
                    If Exist03 Then
                        Me.Tablero = row("Tablero")
                    End If


                    Dim Exist06 As Boolean = Not IsDBNull(row("Ocultar"))
                    If Exist06 Then
                        Me.Ocultar = row("Ocultar")
                    End If

                    Dim mInclude01 As Boolean = Not IsDBNull(row("ShowPercentage"))
                    If mInclude01 Then
                        Me.ShowPercentage = row("ShowPercentage")
                    End If

                End If

            Catch ex As Exception
                ' The new exception carries only the prefixed message text, not the original
                ' exception object.
                Dim msg As String = "CLS_CONF_METADATA(ReadData): " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' find by cols
        ''' </summary>
        Public Shared Function FindBy(ByVal ColumnCfg As CLS_CONF_NIVEL) As List(Of CLS_CONF_NIVEL)

            ' Accumulates the conditions. Each branch adds AND only when the filter already holds
            ' a condition.
            Dim filter As String = String.Empty

            Try

                If ColumnCfg IsNot Nothing Then

                    ' A fresh instance supplies the default values (empty strings and zeros), so a
                    ' field becomes a condition only when the caller set it to something else.
                    Dim defaults As New CLS_CONF_NIVEL
                    Dim config As CLS_CONF_NIVEL = ColumnCfg

                    ' Strings are compared trimmed and upper-cased, so a value of only spaces
                    ' counts as unset. Example: Columna = "X" and Orden = 2 build " Columna =
                    ' <escaped X>  AND Orden = 2".
                    If config.Col_Descri.Trim.ToUpper() <> defaults.Col_Descri.Trim.ToUpper() Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Col_Descri = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Col_Descri.Trim()) & " "
                        Else
                            filter = filter + " AND Col_Descri = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Col_Descri.Trim()) & " "
                        End If

                    End If

                    If config.Columna.Trim.ToUpper() <> defaults.Columna.Trim.ToUpper() Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Columna = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Columna.Trim()) & " "
                        Else
                            filter = filter + " AND Columna = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Columna.Trim()) & " "
                        End If
                    End If

                    If config.Estatus.Trim.ToUpper() <> defaults.Estatus.Trim.ToUpper() Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Estatus = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Estatus.Trim()) & " "
                        Else
                            filter = filter + " AND Estatus = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Estatus.Trim()) & " "
                        End If
                    End If

                    ' Numeric fields left at zero are skipped, so zero can never be searched for.
                    ' Ocultar and ShowPercentage never become conditions.
                    If config.IdTablero <> defaults.IdTablero Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " IdTablero = " & config.IdTablero
                        Else
                            filter = filter + " AND IdTablero = " & config.IdTablero
                        End If
                    End If

                    If config.Orden <> defaults.Orden Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Orden = " & config.Orden
                        Else
                            filter = filter + " AND Orden = " & config.Orden
                        End If
                    End If

                    If config.Tablero <> defaults.Tablero Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Tablero = " & config.Tablero
                        Else
                            filter = filter + " AND Tablero = " & config.Tablero
                        End If
                    End If

                    If config.Tipo.Trim.ToUpper() <> defaults.Tipo.Trim.ToUpper() Then
                        If filter.Trim() = String.Empty Then
                            filter = filter + " Tipo = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Tipo.Trim()) & " "
                        Else
                            filter = filter + " AND Tipo = " & LORVAVEX.EVRERA.Funciones.sqlEscape(config.Tipo.Trim()) & " "
                        End If
                    End If

                    ' With no condition set, no WHERE is added and every row of the table is
                    ' returned.
                    If filter.Trim() <> String.Empty Then
                        filter = " WHERE " & filter
                    End If

                    Dim sqlcfn As String = "SELECT * FROM confignivel " & filter & " ORDER BY Orden ASC;"


                    Dim dtb As DataTable = SQLDisconectedSchema.ExecuteDatatable(sqlcfn, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

                    If dtb IsNot Nothing AndAlso dtb.Rows.Count > 0 Then

                        Dim lista As New List(Of CLS_CONF_NIVEL)

                        ' Rows with a null Id are skipped. Each kept row is reloaded through the
                        ' Id constructor, which runs its own query.
                        For Each rw As DataRow In dtb.Rows
                            Dim existId As Boolean = Not IsDBNull(rw("Id"))
                            If existId Then
                                lista.Add(New CLS_CONF_NIVEL(rw("Id")))
                            End If
                        Next

                        Return lista

                    Else
                        ' Only clears the local reference. Execution then reaches the final Return
                        ' Nothing, so a search with no match yields Nothing rather than an empty
                        ' list.
                        config = Nothing
                    End If

                Else
                    ' A Nothing argument raises this exception, which the Catch below logs and
                    ' rethrows.
                    Throw New Exception("Debe Seleccionar el Nivel de Busqueda")
                End If

            Catch ex As Exception
                Console.WriteLine("CLS_CONF_NIVEL(ByMetadata): " & ex.Message)
                Throw ex
            End Try

            Return Nothing

        End Function

#End Region

    End Class
End Namespace
