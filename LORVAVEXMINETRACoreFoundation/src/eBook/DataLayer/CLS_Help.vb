Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.EVRERA

Namespace eBook.DataLayer
Partial Public Class CLS_HELP
    Inherits CLS_TAB_EST


#Region "Captions"
    ''' <summary>
    ''' obtiene una estructura de ayuda a partir del Id
    ''' </summary>
    Public Function GetHelp(ByVal Id As Integer) As CLS_TabEstInfo
        ' Returns whatever GetTab_Est gives for this Id, with no extra handling.
        Dim Help As CLS_TabEstInfo
        Help = Me.GetTab_Est(Id)

        Return Help

    End Function

    ''' <summary>
    ''' Delegates the name lookup to GetTab_Est_ and returns its integer unchanged.
    ''' </summary>
    Public Function GetHelpId(ByVal HelpName As String) As Integer
        Dim HelpId As Integer
        HelpId = Me.GetTab_Est_(HelpName)
        Return HelpId
    End Function

    ''' <summary>
    ''' Counts rows in Help.TableName whose Field1 equals sOption, optionally narrowed by a template
    ''' filter, and returns True when the count is 1 or more. It throws when Help is Nothing.
    ''' </summary>
    Public Function ChkifExistsinHelp(ByVal Help As CLS_TabEstInfo, ByVal sOption As String) As Boolean
        If Help IsNot Nothing Then
            With Help
                'construir un filtro para el id
                Dim Filter As String = String.Empty
                ' A FilterId of 0 or less applies no template filter. Otherwise the
                ' FilterSelection text of that CLS_TemplateFilters is appended as an extra AND
                ' clause.
                If Help IsNot Nothing AndAlso Help.FilterId > 0 Then
                    Dim Fil As New CLS_TemplateFilters(Help.FilterId)
                    If Fil IsNot Nothing Then Filter = Fil.FilterSelection
                End If

                'construir el string de consulta
                Dim SQL As String = "SELECT count(" & .Field1 & ") FROM " & .TableName & " WHERE (" & .Field1 & " = N'" & Funciones.sqlEscape(sOption) & "') " & IIf(Filter.Trim <> String.Empty, " AND " & Filter, String.Empty)
                ' The N prefix makes the literal Unicode. sOption passes through
                ' Funciones.sqlEscape, while Field1, TableName and Filter are inserted as stored.
                ' For example, Field1 Code, TableName T, sOption A1 and no filter give SELECT
                ' count(Code) FROM T WHERE (Code = N'A1') ;
                SQL &= ";"


                'ejecutar la consulta
                Dim i As Integer = DataAccess.SqlHelper.ExecuteScalar(SQL, [GLOBAL].CONFIG.SystemConnectionString)
                If i >= 1 Then Return True
                Return False

            End With
        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

    End Function



    ''' <summary>
    ''' Selects the non-empty Field1 to Field6 columns from TableName where Field1 is not null,
    ''' ordered by Field1. It returns Nothing when all six fields are empty. Any error, including a
    ''' Nothing HelpInfo, is written to the console and rethrown as a new exception that keeps only
    ''' the message text.
    ''' </summary>
    Public Function GetHelpTable(ByVal HelpInfo As CLS_TabEstInfo, ByVal sFilter As String) As DataTable
        Dim Tabla As DataTable = Nothing
        Dim Columnas As String
        Try
            If HelpInfo IsNot Nothing Then
                With HelpInfo
                    Columnas = String.Empty
                    If Not String.IsNullOrEmpty(.Field1) Then
                        ' The IIf adds a comma only once the list is non-empty, so blank fields
                        ' leave no gaps. For example, Field1 Code, Field2 empty and Field3 Name
                        ' give Code,Name.
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field1, "," & .Field1)
                    End If
                    If Not String.IsNullOrEmpty(.Field2) Then
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field2, "," & .Field2)
                    End If
                    If Not String.IsNullOrEmpty(.Field3) Then
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field3, "," & .Field3)
                    End If
                    If Not String.IsNullOrEmpty(.Field4) Then
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field4, "," & .Field4)
                    End If
                    If Not String.IsNullOrEmpty(.Field5) Then
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field5, "," & .Field5)
                    End If
                    If Not String.IsNullOrEmpty(.Field6) Then
                        Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field6, "," & .Field6)
                    End If
                    If InStr(Columnas.Trim.ToUpper, CONSTANTES.ID) <= 0 Then
                        Columnas = String.Format("{0}", Columnas)
                    End If

                    If Columnas.Trim <> String.Empty Then

                        Dim sql As String
                        ' A caller filter gets " AND " appended. A Nothing or blank filter becomes
                        ' the always-true "1 = 1 AND ", so the WHERE clause stays valid either
                        ' way.
                        If sFilter IsNot Nothing AndAlso sFilter.Trim <> String.Empty Then
                            sFilter &= " AND "
                        Else
                            sFilter = "1 = 1 AND "
                        End If

                        ' Only the column list is upper-cased; Field1 in WHERE and ORDER BY keeps
                        ' its case. For example, columns Code,Name, table T, filter Status=1 and
                        ' Field1 Code give SELECT CODE,NAME FROM T WHERE Status=1 AND  Code IS NOT
                        ' NULL ORDER BY Code.
                        sql = String.Format("SELECT {0} FROM {1} WHERE {2} {3} IS NOT NULL ORDER BY {3}", Columnas.Trim.ToUpper, .TableName, sFilter, .Field1)
                        Dim data As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)

                        Tabla = data
                    End If
                End With
            Else
                Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
            End If
        Catch ex As Exception
            Dim mensaje As String = String.Format("ventana:CLS_HELP Function:GetHelpTable error {0}", ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try

        Return Tabla

    End Function

    ''' <summary>
    ''' Counts rows of TableName whose Field1 is not null, narrowed by sFilter with the same AND / 1
    ''' = 1 rule as GetHelpTable. When Field1 is empty no query runs and 0 is returned.
    ''' </summary>
    Public Function GetHelpTableLength(ByVal HelpInfo As CLS_TabEstInfo, ByVal sFilter As String) As Integer
        Dim Records As Integer
        If HelpInfo IsNot Nothing Then
            With HelpInfo
                'Construir el string de las columnas
                If Not String.IsNullOrEmpty(.Field1) Then
                    Dim Columnas As String = String.Empty
                    ' Both IIf branches yield the same text, so Columnas becomes a count over
                    ' Field1 with a leading space, such as " count(Code)".
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, " count(" & .Field1 & ")", " count(" & .Field1 & ")")

                    'sql complete
                    If Columnas.Trim <> String.Empty Then
                        Dim sql As String

                        If sFilter IsNot Nothing AndAlso sFilter.Trim <> String.Empty Then
                            sFilter &= " AND "
                        Else
                            sFilter = "1 = 1 AND "
                        End If

                        ' For example, table T, Field1 Code and no filter give SELECT  count(Code)
                        ' FROM T WHERE 1 = 1 AND Code IS NOT NULL.
                        sql = "SELECT " & Columnas & " FROM " & .TableName & " WHERE " & sFilter & .Field1 & " IS NOT NULL"
                        Records = DataAccess.SqlHelper.ExecuteScalar(sql, ConnectionString)
                    End If
                End If  'verificar que la primera columna no sea nothing; si es nothing no se hace la consulta

            End With
        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

        'retornar el numeros de registros
        Return Records

    End Function

    ''' <summary>
    ''' Uses the same Field1 to Field6 column list as GetHelpTable with the always-false 1 = 0
    ''' condition. The returned DataTable therefore carries the column structure but no rows. It
    ''' returns Nothing when every field is empty.
    ''' </summary>
    Public Function GetHelpTableSchema(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
        Dim Tabla As DataTable = Nothing
        If HelpInfo IsNot Nothing Then
            With HelpInfo
                'Construir el string de las columnas
                Dim Columnas As String = String.Empty
                If Not String.IsNullOrEmpty(.Field1) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field1, "," & .Field1)
                End If
                If Not String.IsNullOrEmpty(.Field2) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field2, "," & .Field2)
                End If
                If Not String.IsNullOrEmpty(.Field3) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field3, "," & .Field3)
                End If
                If Not String.IsNullOrEmpty(.Field4) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field4, "," & .Field4)
                End If
                If Not String.IsNullOrEmpty(.Field5) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field5, "," & .Field5)
                End If
                If Not String.IsNullOrEmpty(.Field6) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field6, "," & .Field6)
                End If

                'sql complete
                If Columnas.Trim <> String.Empty Then
                    Dim Filter As String = "1 = 0"
                    Dim sql As String = "SELECT " & Columnas & " FROM " & .TableName & " WHERE " & Filter
                    Tabla = DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                End If
            End With
        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

        Return Tabla
    End Function

    ''' <summary>
    ''' Returns at most 10 rows of TableName ordered by Field1, skipping rows with Deleted set or a
    ''' DeletedAt value. It runs on the global system connection.
    ''' </summary>
    Public Function GetTop10HelpTable(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
        Dim Tabla As DataTable = Nothing
        If HelpInfo IsNot Nothing Then
            With HelpInfo
                'Construir el string de las columnas
                Dim Columnas As String = String.Empty
                If Not String.IsNullOrEmpty(.Field1) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field1, "," & .Field1)
                End If
                If Not String.IsNullOrEmpty(.Field2) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field2, "," & .Field2)
                End If
                If Not String.IsNullOrEmpty(.Field3) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field3, "," & .Field3)
                End If
                If Not String.IsNullOrEmpty(.Field4) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field4, "," & .Field4)
                End If
                If Not String.IsNullOrEmpty(.Field5) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field5, "," & .Field5)
                End If
                If Not String.IsNullOrEmpty(.Field6) Then
                    Columnas = Columnas & IIf(Columnas.Trim = String.Empty, .Field6, "," & .Field6)
                End If

                'sql complete
                If Columnas.Trim <> String.Empty Then
                    Dim Filter As String = "Deleted=0 AND DeletedAt is null"
                    Dim sql As String = "SELECT TOP 10 " & Columnas & " FROM " & .TableName & " WHERE " & Filter & " ORDER BY " & .Field1
                    Tabla = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                End If
            End With
        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

        Return Tabla

    End Function

    ''' <summary>
    ''' Returns every cfg_book_relations row not marked deleted. The blank lines the StringBuilder
    ''' adds are only whitespace in the SQL.
    ''' </summary>
    Public Function GetBookRelations() As DataTable
        Dim Tabla As DataTable
        Dim sb As New Text.StringBuilder("SELECT * FROM cfg_book_relations ")
        sb.AppendLine()
        sb.AppendLine("")
        sb.AppendLine("WHERE ")
        sb.AppendLine("")
        sb.AppendLine("Deleted = 0 AND DeletedAt is null")

        Tabla = DataAccess.SqlHelper.ExecuteDatatable(sb.ToString(), [GLOBAL].CONFIG.SystemConnectionString)
        Return Tabla
    End Function

    ''' <summary>
    ''' Returns the rows where this Id is the master, followed by those where it is the detail.
    ''' UNION ALL keeps duplicates, so a row whose master and detail are both this Id appears twice.
    ''' </summary>
    Public Function GetBookRelations(ByVal MasterBookId As Integer) As DataTable
        Dim Tabla As DataTable
        Dim sb As New Text.StringBuilder()
        sb.AppendLine(String.Format("SELECT * FROM cfg_book_relations where MasterBookId = {0} and Deleted = 0 AND DeletedAt is null", MasterBookId))
        sb.AppendLine("")
        sb.AppendLine(String.Format("UNION ALL", MasterBookId))
        sb.AppendLine("")
        sb.AppendLine(String.Format("SELECT * FROM cfg_book_relations where DetailBookId = {0} and Deleted = 0 AND DeletedAt is null ", MasterBookId))

        Tabla = DataAccess.SqlHelper.ExecuteDatatable(sb.ToString(), [GLOBAL].CONFIG.SystemConnectionString)
        Return Tabla

    End Function

    ''' <summary>
    ''' Query by example over cfg_tab_est. Each property that differs from a new CLS_TabEstInfo adds
    ''' an equality condition, so properties left at their defaults are not filtered on. Text
    ''' comparisons against the default ignore case, and text values have single quotes doubled. It
    ''' returns an empty list, not Nothing, when nothing matches. For example, with only
    ''' MultipleBookId 3 and Code AB set, the clause is WHERE Deleted=0  AND MultipleBookId=3 AND
    ''' Code='AB' ORDER BY Field1.
    ''' </summary>
    Public Shadows Function FindBy(ByVal Help As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
        Dim Lista As List(Of CLS_TabEstInfo) = Nothing
        If Help IsNot Nothing Then
            Dim nHelp As New CLS_TabEstInfo
            'Revisar cuales son las propiedades diferentes para construir el respectivo filtro
            Dim Condition As String = "Deleted=0 "

            With Help
                If .MultipleBookId <> nHelp.MultipleBookId Then Condition = Condition & " AND MultipleBookId=" & .MultipleBookId
                If String.Compare(.Field1, nHelp.Field1, True) <> 0 Then Condition = Condition & " AND Field1='" & Replace(.Field1, "'", "''") & "'"
                If String.Compare(.Code, nHelp.Code, True) <> 0 Then Condition = Condition & " AND Code='" & Replace(.Code, "'", "''") & "'"
                If String.Compare(.Description, nHelp.Description, True) <> 0 Then Condition = Condition & " AND Description='" & Replace(.Description, "'", "''") & "'"
                If String.Compare(.Header1, nHelp.Header1, True) <> 0 Then Condition = Condition & " AND Header1='" & Replace(.Header1, "'", "''") & "'"
                ' Status is written as '1' for Active and '0' for any other value.
                If .Status <> nHelp.Status Then Condition = Condition & (" AND Status='" & IIf(.Status = CLS_TabEstInfo.eStatus.Active, "1", "0") & "'")
                If .Id <> nHelp.Id Then Condition = Condition & " AND Id=" & .Id
                If String.Compare(.TableName, nHelp.TableName, True) <> 0 Then Condition = Condition & " AND TableName='" & Replace(.TableName, "'", "''") & "'"

            End With

            'construir el sql
            Condition = " WHERE " & Condition & " ORDER BY Field1"
            Dim sSql As String
            sSql = "SELECT * FROM cfg_tab_est" & Condition

            'traer el datatable de salida
            Dim Data As DataTable
            Data = DataAccess.SqlHelper.ExecuteDatatable(sSql, ConnectionString)

            Dim Resultado As New List(Of CLS_TabEstInfo)
            If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                For Each r As DataRow In Data.Rows
                    ' Each row is mapped through the GetTab_Est overload that takes a DataRow.
                    Resultado.Add(GetTab_Est(r))
                Next
            End If
            Lista = Resultado

        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

        Return Lista


    End Function

    ''' <summary>
    ''' Lists cfg_tab_est rows with status 1 that are not deleted, ordered by Description, on the
    ''' system connection.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim Tabla As DataTable = DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM cfg_tab_est WHERE status=1 and Deleted=0 AND DeletedAt is null ORDER BY Description", [GLOBAL].CONFIG.SystemConnectionString)

        Return Tabla
    End Function

    ''' <summary>
    ''' Returns all columns of every undeleted row in TableName, ordered by Field1. Unlike
    ''' GetHelpTable, it neither checks Field1 nor restricts the columns.
    ''' </summary>
    Public Function GetAllHelpTable(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
        Dim Tabla As DataTable = Nothing
        If HelpInfo IsNot Nothing Then
            With HelpInfo
                Dim Filter As String = "Deleted=0 AND DeletedAt is null" 'quiero obtener todos los registros
                Dim sql As String = "SELECT * FROM " & .TableName & " WHERE " & Filter & " ORDER BY " & .Field1

                Tabla = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)

            End With
        Else
            Throw New Exception("Debe ingresar un objeto Help para hacer la consulta")
        End If

        Return Tabla
    End Function
#End Region

End Class
End Namespace
