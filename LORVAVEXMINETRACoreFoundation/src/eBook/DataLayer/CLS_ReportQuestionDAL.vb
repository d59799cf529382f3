' Maps rows of the ebOOK_REPORT_QUESTIONS table to CLS_ReportQuestionInfo objects and writes such
' objects back as SQL text. The constructor takes a connection string from the global
' configuration, and every query method then runs against ConnectionString through SqlHelper or
' SQLDisconectedSchema. The read paths, GetVariable by Id and FindBy, load a DataTable and pass
' each row to GetVariable(DataRow) for mapping. Insert, Update and Delete each build one command
' string by concatenating text from p.a with the object's values, and return the scalar result as
' an Integer.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer
Public Class CLS_ReportQuestionDAL

    ''' <summary>
    ''' Filled only by the constructor when the configuration supplies a value; otherwise it stays
    ''' Nothing unless the caller assigns it before calling any query method.
    ''' </summary>
    Property ConnectionString As String
    '---------------------------------------------------------------------------------------------------------------------------
    Sub New()
        ' A missing configuration or an empty SystemConnectionString leaves ConnectionString
        ' unassigned rather than failing here.
        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If
    End Sub

    ''' <summary>
    ''' An Id of zero or less returns Nothing without touching the database. A positive Id with no
    ''' matching row throws, and a match is mapped through the DataRow overload.
    ''' </summary>
    Function GetVariable(ByVal Id As Integer) As CLS_ReportQuestionInfo
        Dim Query As String
        Dim ret As CLS_ReportQuestionInfo = Nothing
        Dim Buffer As DataTable
        If Id > 0 Then
            ' Id is an Integer, so the concatenation can only insert digits and an optional minus
            ' sign into the query.
            Query = "SELECT * FROM ebOOK_REPORT_QUESTIONS WHERE ID = " & Id
            Buffer = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            If Not Buffer Is Nothing AndAlso Buffer.Rows.Count > 0 Then
                Dim Row As DataRow
                ' Only the first row is mapped, and any further rows in the result are ignored.
                Row = Buffer.Rows(0)
                ret = GetVariable(Row)

            Else
                Throw New Exception("La Variable solicitada no existe")
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' String columns pass through ToString.Trim, so a DBNull becomes an empty string. Columns
    ''' checked with IsDBNull keep the new object's default value when null. Values are converted
    ''' from Object to each property's type on assignment.
    ''' </summary>
    Function GetVariable(ByVal Row As DataRow) As CLS_ReportQuestionInfo
        Dim ret As New CLS_ReportQuestionInfo
        With ret
            .FieldName = Row(p.a(112670245)).ToString.Trim
            .CompareOperator = Row(p.a(112670249)).ToString.Trim
            .FilterPrompt = Row(p.a(112670663)).ToString.Trim
            .DefaultValue = Row(p.a(112670677)).ToString.Trim
            If Not IsDBNull(Row(p.a(112633921))) Then
                .Id = Row(p.a(112633921))
            End If
            If Not IsDBNull(Row(p.a(112670694))) Then
                .ReportId = Row(p.a(112670694))
            End If
            If Not IsDBNull(Row(p.a(112670696))) Then
                .HelpId = Row(p.a(112670696))
            End If
            ' FieldTable, FieldType and FilterName are assigned as they stand, with no DBNull
            ' check and no Trim, unlike the neighbouring columns.
            .FieldTable = Row(p.a(112670715))
            .FieldType = Row(p.a(112670603))
            .FilterName = Row(p.a(112670619))
            If Not IsDBNull(Row(p.a(112670636))) Then
                .SoloLectura = Row(p.a(112670636))
            End If
            If Not IsDBNull(Row(p.a(112670650))) Then
                .Obligatorio = Row(p.a(112670650))
            End If
            If Not IsDBNull(Row(p.a(112670536))) Then
                .EnvironmentVariable = Row(p.a(112670536))
            End If
            .FiltroPadre = Row(p.a(112670574)).ToString.Trim
            If Not IsDBNull(Row(p.a(112670588))) Then
                .AyudaMultiple = Row(p.a(112670588))
            End If
        End With
        Return ret
    End Function

    ''' <summary>
    ''' Text values go through sqlEscape before concatenation. ReportId, HelpId and
    ''' EnvironmentVariable are appended as they stand. The three booleans become 1 or 0 through
    ''' IIf, so Obligatorio True with SoloLectura False puts "1" and then "0" in their positions.
    ''' </summary>
    Function Insert(ByVal ReportQuestionInfo As CLS_ReportQuestionInfo) As Integer
        Dim ret As Integer

        Dim Strcmd As String = p.a(112670472) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FilterName) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FilterPrompt) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldType) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldTable) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldName) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.CompareOperator) & p.a(112641333) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.DefaultValue) & p.a(112647835) & ReportQuestionInfo.ReportId & p.a(112653947) & ReportQuestionInfo.HelpId & p.a(112653947) & ReportQuestionInfo.EnvironmentVariable & p.a(112653947) & IIf(ReportQuestionInfo.Obligatorio, 1, 0) & p.a(112653947) & IIf(ReportQuestionInfo.SoloLectura, 1, 0) & p.a(112647829) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FiltroPadre) & p.a(112647835) & IIf(ReportQuestionInfo.AyudaMultiple, 1, 0) & p.a(112669793) & p.a(112606500)

        ' The scalar returned by the command is converted to Integer when it is assigned to ret.
        ret = SqlHelper.ExecuteScalar(Strcmd, ConnectionString)
        Return ret
    End Function

    ''' <summary>
    ''' Fields are concatenated in the same order as in Insert, with Id appended last to select the
    ''' row. Here AyudaMultiple picks one of two p.a texts instead of producing 1 or 0, and the
    ''' command runs through SQLDisconectedSchema rather than SqlHelper.
    ''' </summary>
    Function Update(ByVal ReportQuestionInfo As CLS_ReportQuestionInfo) As Integer
        Dim ret As Integer

        Dim Strcmd As String = p.a(112695564) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FilterName) & p.a(112695612) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FilterPrompt) & p.a(112697043) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldType) & p.a(112697068) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldTable) & p.a(112669705) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FieldName) & p.a(112696978) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.CompareOperator) & p.a(112697001) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.DefaultValue) & p.a(112696899) & ReportQuestionInfo.ReportId & p.a(112696927) & ReportQuestionInfo.HelpId & p.a(112696941) & ReportQuestionInfo.EnvironmentVariable & p.a(112669734) & IIf(ReportQuestionInfo.Obligatorio, 1, 0) & p.a(112669759) & IIf(ReportQuestionInfo.SoloLectura, 1, 0) & p.a(112670152) & LORVAVEX.EVRERA.Funciones.sqlEscape(ReportQuestionInfo.FiltroPadre) & p.a(112670176) & IIf(ReportQuestionInfo.AyudaMultiple, p.a(112701234), p.a(112608751)) & p.a(112616364) & ReportQuestionInfo.Id & p.a(112670086)

        ret = SQLDisconectedSchema.ExecuteScalar(Strcmd, ConnectionString)
        Return ret
    End Function
    ''' <summary>
    ''' Returns the DataTable from SqlHelper directly, without mapping rows to
    ''' CLS_ReportQuestionInfo objects.
    ''' </summary>
    Function GetSimpleHelpQuestionTable() As DataTable
        Return SqlHelper.ExecuteDatatable(p.a(112670112), ConnectionString)
    End Function

    Function Delete(ByVal Id As Integer) As Integer
        Dim ret As Integer
        ' String.Format places Id wherever the p.a template holds its format item.
        Dim Strcmd As String = String.Format(p.a(112659154), Id)
        ret = SQLDisconectedSchema.ExecuteScalar(Strcmd, ConnectionString)
        Return ret
    End Function

    ''' <summary>
    ''' Searches by example. Each property of Variable that differs from a freshly constructed
    ''' CLS_ReportQuestionInfo adds one criterion, so a value equal to that default can never be
    ''' searched for.
    ''' </summary>
    Public Function FindBy(ByVal Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
        Dim Query As String
        Dim item As CLS_ReportQuestionInfo
        Dim objetoComparacion As CLS_ReportQuestionInfo
        Dim Tabla As DataTable
        Dim Resultados As List(Of CLS_ReportQuestionInfo) = Nothing
        Try
            ' The exception thrown here also passes through the Catch below before it reaches the
            ' caller.
            If Variable Is Nothing Then
                Throw New Exception("Search parameters not supplied!")
            Else
                Query = String.Empty
                ' objetoComparacion serves only as the baseline of default values that each
                ' property is compared against.
                objetoComparacion = New CLS_ReportQuestionInfo
                item = Variable
                ' String.Compare ignores case here, so a value differing from the default only in
                ' letter case adds no criterion. Single quotes are doubled before the value is
                ' embedded.
                If String.Compare(item.FieldName, objetoComparacion.FieldName, True) <> 0 Then
                    ' The first criterion uses one p.a text and each later criterion uses another,
                    ' so the joining text depends on whether Query is still empty.
                    If Query = String.Empty Then
                        Query &= p.a(112659108) & Replace(item.FieldName, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112659124) & Replace(item.FieldName, "'", "''") & p.a(112652777)
                    End If
                End If
                If String.Compare(item.CompareOperator, objetoComparacion.CompareOperator, True) <> 0 Then
                    If Query = String.Empty Then
                        Query &= p.a(112697206) & Replace(item.CompareOperator, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112697088) & Replace(item.CompareOperator, "'", "''") & p.a(112652777)
                    End If
                End If
                If String.Compare(item.DefaultValue, objetoComparacion.DefaultValue, True) <> 0 Then
                    If Query = String.Empty Then
                        Query &= p.a(112697125) & Replace(item.DefaultValue, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112697138) & Replace(item.DefaultValue, "'", "''") & p.a(112652777)
                    End If
                End If
                If String.Compare(item.FilterPrompt, objetoComparacion.FilterPrompt, True) <> 0 Then
                    If Query = String.Empty Then
                        Query &= p.a(112696522) & Replace(item.FilterPrompt, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112696548) & Replace(item.FilterPrompt, "'", "''") & p.a(112652777)
                    End If
                End If
                ' Numeric criteria such as HelpId, Id and ReportId are appended without quotes.
                If item.HelpId <> objetoComparacion.HelpId Then
                    If Query = String.Empty Then
                        Query &= p.a(112696569) & item.HelpId
                    Else
                        Query &= p.a(112696457) & item.HelpId
                    End If
                End If
                If item.Id <> objetoComparacion.Id Then
                    If Query = String.Empty Then
                        Query &= p.a(112612856) & item.Id
                    Else
                        Query &= p.a(112617184) & item.Id
                    End If
                End If
                If item.ReportId <> objetoComparacion.ReportId Then
                    If Query.Trim = String.Empty Then
                        Query &= p.a(112696484) & item.ReportId
                    Else
                        Query &= p.a(112696499) & item.ReportId
                    End If
                End If
                If String.Compare(item.FieldTable, objetoComparacion.FieldTable, True) <> 0 Then
                    If Query = String.Empty Then
                        Query &= p.a(112696397) & Replace(item.FieldTable, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112696409) & Replace(item.FieldTable, "'", "''") & p.a(112652777)
                    End If
                End If
                If String.Compare(item.FieldType, objetoComparacion.FieldType, True) <> 0 Then
                    If Query = String.Empty Then
                        Query &= p.a(112696432) & Replace(item.FieldType, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112696332) & Replace(item.FieldType, "'", "''") & p.a(112652777)
                    End If
                End If
                If String.Compare(item.FilterName, objetoComparacion.FilterName, True) <> 0 Then
                    If Query.Trim = String.Empty Then
                        Query &= p.a(112696355) & Replace(item.FilterName, "'", "''") & p.a(112652777)
                    Else
                        Query &= p.a(112696368) & Replace(item.FilterName, "'", "''") & p.a(112652777)

                    End If
                End If
                ' The two prefixes are prepended in turn, so the final text is p.a(112659023),
                ' then p.a(112653869), then the criteria.
                If Query.Trim <> String.Empty Then
                    Query = p.a(112653869) & Query
                    Query = p.a(112659023) & Query

                    Tabla = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                    ' When at least one criterion exists, the caller always gets a list back, and
                    ' it is empty when the table is Nothing or has no rows.
                    Resultados = New List(Of CLS_ReportQuestionInfo)
                    If Not Tabla Is Nothing AndAlso Tabla.Rows.Count > 0 Then
                        Dim Row As DataRow
                        For Each Row In Tabla.Rows
                            ' Rows whose p.a(112643778) column is DBNull are left out of the
                            ' results.
                            If Not IsDBNull(Row(p.a(112643778))) Then
                                Resultados.Add(GetVariable(Row))
                            End If
                        Next
                    End If
                    Return Resultados
                Else
                    ' With no criteria no query runs, and Resultados is still Nothing, so the
                    ' caller receives Nothing rather than an empty list. Clearing item affects
                    ' only the local reference, not the caller's object.
                    item = Nothing
                    Return Resultados
                End If
            End If
        Catch e As Exception
            ' Every exception, including the missing-parameter one, is written to the console with
            ' a p.a prefix and then rethrown to the caller.
            System.Console.WriteLine(p.a(112696816) & e.Message)
            Throw e
        End Try
    End Function

End Class
End Namespace
