' Reads and writes rows of the "iMatriculaConfig" book, where each row pairs a series (Serie) with
' a description and a NextFol counter. Every method first asks CLS_MAESTRA for the book's header
' table name using this class's connection string, then builds SQL text against that table and
' runs it through SqlHelper. Lookups map the first matching row into a CLS_MatriculaInfo through
' the DataRow overload of GetMatriculas, while Insert and Update hand field lists to the shared
' book functions. The counter methods read, raise or lower NextFol for a series, and
' GetOrCreateFolioScript returns a T-SQL batch for the caller to run instead of executing it.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    Public Class CLS_MatriculaDal


#Region " Variables "
        ''' <summary>
        ''' Stays empty when the global configuration is missing or has no system connection string;
        ''' queries then run with an empty string unless the ConnectionString property is set first.
        ''' </summary>
        Private m_ConnectionString As String = String.Empty
#End Region
#Region " Variables Constantes "
        ''' <summary>
        ''' Logical book name: CLS_MAESTRA.GetHeaderTableName turns it into the physical table each
        ''' query targets, and InsertinBook and UpdateinBook receive it directly.
        ''' </summary>
        Public Const BookName As String = "iMatriculaConfig"
#End Region
#Region " Constructor "
        Public Sub New()
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.m_ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub
        Public Property ConnectionString As String
            Get
                Return Me.m_ConnectionString
            End Get
            Set(value As String)
                Me.m_ConnectionString = value
            End Set
        End Property
#End Region
#Region " Metodos Publicos "
        ''' <summary>
        ''' Id is an Integer, so it goes into the WHERE clause unquoted; for Id 7 the text ends in
        ''' "where Id = 7". Returns Nothing when no row matches; any failure is printed to the
        ''' console and rethrown as a plain Exception carrying only the message.
        ''' </summary>
        Public Function GetMatriculas(Id As Integer) As CLS_MatriculaInfo
            Try
                Dim daMaestra As New CLS_MAESTRA
                daMaestra.ConnectionString = Me.ConnectionString

                Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

                Dim Script As String = String.Format("SELECT * from {0} where {1} = {2}", tbHeader, "Id", Id)

                Dim dt = SqlHelper.ExecuteDatatable(Script, Me.ConnectionString)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return GetMatriculas(dt.Rows(0))
                End If

            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Consulta la matrícula de la serie indicada
        ''' </summary>
        ''' <param name="serie">Serie que buscamos</param>
        Public Function GetMatriculas(serie As String) As CLS_MatriculaInfo
            Dim sqlText As String
            Dim dtTable As DataTable
            Dim obInfo As CLS_MatriculaInfo = Nothing

            Dim daMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}

            Dim tbHeader As String = daMaestra.GetHeaderTableName(BookName)

            sqlText = String.Empty
            sqlText = "SELECT * from " & tbHeader
            ' Single quotes are doubled so the series stays inside the string literal, e.g. O'Neil
            ' becomes 'O''Neil'.
            sqlText &= " WHERE [Serie]='" & Replace(serie, "'", "''") & "'"
            ' When several rows share the series, ordering by IDM makes the row with the smallest
            ' IDM the one mapped below.
            sqlText &= " ORDER BY IDM"

            dtTable = SqlHelper.ExecuteDatatable(sqlText, Me.ConnectionString)

            ' Unlike the Id overload, this method catches nothing, so errors reach the caller with
            ' their original type.
            If (Not dtTable Is Nothing AndAlso dtTable.Rows.Count > 0) Then
                obInfo = GetMatriculas(dtTable.Rows(0))
            End If

            Return obInfo
        End Function

        ''' <summary>
        ''' Each of the four columns must exist in the row or indexing it throws; a DBNull column
        ''' leaves the matching property at its default. Values are assigned from Object by implicit
        ''' conversion, so a value that does not convert raises an error that is rethrown as a plain
        ''' Exception.
        ''' </summary>
        Public Function GetMatriculas(Row As DataRow) As CLS_MatriculaInfo
            Try
                Dim MatriculaInfo As New CLS_MatriculaInfo

                With MatriculaInfo
                    If Not IsDBNull(Row("Id")) Then
                        .Id = Row("Id")
                    End If
                    If Not IsDBNull(Row("Serie")) Then
                        .Serie = Row("Serie")
                    End If
                    If Not IsDBNull(Row("Descripcion")) Then
                        .Descripcion = Row("Descripcion")
                    End If
                    If Not IsDBNull(Row("NextFol")) Then
                        .NextFol = Row("NextFol")
                    End If
                End With

                Return MatriculaInfo
            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of the book, limited to the four columns the DataRow overload of
        ''' GetMatriculas reads, so any row of the result can be passed to it.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim daMaestra As New CLS_MAESTRA
            daMaestra.ConnectionString = Me.ConnectionString

            Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

            Dim Script As String = String.Format("Select {0}, {1}, {2}, {3} from {4}",
            "Id",
            "Serie",
            "Descripcion",
            "NextFol",
            tbHeader
            )
            Dim Result = SqlHelper.ExecuteDatatable(Script, Me.ConnectionString)
            Return Result
        End Function

        ''' <summary>
        ''' Id is not sent, so its value is left to the book's insert routine; Descripcion and Serie
        ''' are tagged as text and NextFol as a number.
        ''' </summary>
        Public Function Insert(MatriculaInfo As CLS_MatriculaInfo) As Integer
            Try
                Dim Valores As New List(Of CLS_FieldValues)

                With MatriculaInfo
                    Valores.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Texto))
                    Valores.Add(New CLS_FieldValues("NextFol", .NextFol, FieldType.Numero))
                    Valores.Add(New CLS_FieldValues("Serie", .Serie, FieldType.Texto))
                End With

                Return Functions.InsertinBook(BookName, Valores, Nothing, Me.m_ConnectionString)
            Catch ex As Exception
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same field list as Insert; the row to change is picked by MatriculaInfo.Id, so the
        ''' object should come from an earlier read that filled Id.
        ''' </summary>
        Public Function Update(MatriculaInfo As CLS_MatriculaInfo) As Integer
            Try
                Dim Valores As New List(Of CLS_FieldValues)

                With MatriculaInfo
                    Valores.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Texto))
                    Valores.Add(New CLS_FieldValues("NextFol", .NextFol, FieldType.Numero))
                    Valores.Add(New CLS_FieldValues("Serie", .Serie, FieldType.Texto))
                End With

                Return Functions.UpdateinBook(BookName, Valores, Nothing, MatriculaInfo.Id, Me.m_ConnectionString)
            Catch ex As Exception
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Reads NextFol for the series without changing it; only UpdateFol, DescuentaFolio or the
        ''' script from GetOrCreateFolioScript move it.
        ''' </summary>
        Public Function GetFolio(Serie As String) As Integer
            Try
                Dim daMaestra As New CLS_MAESTRA
                daMaestra.ConnectionString = Me.ConnectionString

                Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

                Dim Script As String = String.Format("Select {0} from {1} where {2} = '{3}'", "NextFol", tbHeader, "Serie", Replace(Serie, "'", "''"))
                Return SqlHelper.ExecuteScalar(Script, Me.ConnectionString)
            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try
        End Function

        Public Function UpdateFol(Serie As String) As Integer
            Try
                Dim daMaestra As New CLS_MAESTRA
                daMaestra.ConnectionString = Me.ConnectionString

                Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

                ' The increment happens inside one UPDATE, so the database computes the new value:
                ' NextFol 15 becomes 16. A series with no row matches nothing and no row is
                ' created; GetOrCreateFolioScript covers that case.
                Dim Script As String = String.Format("Update {0} Set {1} = {2} + 1 where {3} = '{4}'", tbHeader, "NextFol", "NextFol", "Serie", Replace(Serie, "'", "''"))
                Return SqlHelper.ExecuteNonQuery(Script, Me.ConnectionString)
            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try
        End Function

        Public Function DescuentaFolio(Serie As String) As Integer
            Try
                Dim daMaestra As New CLS_MAESTRA
                daMaestra.ConnectionString = Me.ConnectionString

                Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

                ' Inverse of UpdateFol: NextFol 16 becomes 15. No lower bound is checked, so
                ' repeated calls keep lowering the value.
                Dim Script As String = "UPDATE " & tbHeader & " SET NextFol=NextFol-1 WHERE [Serie]='" & Replace(Serie, "'", "''") & "'"

                Return SqlHelper.ExecuteNonQuery(Script, Me.ConnectionString)
            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try
        End Function

        Public Function GetOrCreateFolioScript(Serie As String) As String
            Try
                Dim daMaestra As New CLS_MAESTRA
                daMaestra.ConnectionString = Me.ConnectionString

                Dim tbHeader = daMaestra.GetHeaderTableName(BookName)

                Dim Script As New Text.StringBuilder

                ' Quotes are doubled here as in every other place the series is embedded in the
                ' batch.
                Script.AppendLine(String.Format("DECLARE @Fol Integer;Set @Fol = (Select [NextFol] From {0} where [Serie] = '{1}')", tbHeader, Replace(Serie, "'", "''")))
                Script.AppendLine(";")
                Script.AppendLine("IF NOT @fol IS NULL")
                ' CR and LF are replaced by spaces because a line break in the series would end
                ' the "--" comment and leave the rest of the value in the batch as SQL.
                Script.AppendLine(String.Format("BEGIN -- {0}: {1}", tbHeader, Replace(Replace(Replace(Serie, "'", "''"), vbCr, " "), vbLf, " ")))
                Script.AppendLine(String.Format("UPDATE {0} SET [NextFol] = [NextFol] + 1 WHERE [Serie] = '{1}'", tbHeader, Replace(Serie, "'", "''")))
                Script.AppendLine("-- Se incrementa el contador de la serie")
                Script.AppendLine("END")
                Script.AppendLine("ELSE BEGIN")
                Script.AppendLine(";")
                Script.AppendLine("-- EL contador no ha sido creado, se crea para esta serie, cuando no existe:")
                Script.AppendLine("SET @fol = 1 -- PORQUE ES LA PRIMERA VEZ QUE SE CREA EN LAN SERIE")
                ' This INSERT names the table by the header table name, like the other statements
                ' in the script.
                Script.AppendLine(String.Format("INSERT INTO {0} ([Serie],[Descripcion],[Status],[NextFol])", tbHeader))
                Script.AppendLine(String.Format("	-- Tabla: {0}", tbHeader))
                ' A new row stores the current user's Iniciales as Descripcion, Status 1 and
                ' NextFol 2, since this call takes number 1; [GLOBAL].gUsuario must be set or
                ' building the batch fails.
                Script.AppendLine(String.Format("	VALUES ('{0}','{1}',1,2)", Replace(Serie, "'", "''"), Replace([GLOBAL].gUsuario.Iniciales, "'", "''")))
                ' Reads back NextFol - 1, which is 1 right after the insert, matching the value
                ' set just above.
                Script.AppendLine(String.Format("	SET @fol = (Select [NextFol] - 1 From {0} where [Serie] = '{1}')", tbHeader, Replace(Serie, "'", "''")))
                Script.AppendLine("END")

                Return Script.ToString
            Catch ex As Exception
                Dim message As String = ex.Message
                Console.WriteLine(String.Format("ERROR: {0}", ex.Message))
                Throw New Exception(message)
            End Try
        End Function
#End Region
    End Class
End Namespace
