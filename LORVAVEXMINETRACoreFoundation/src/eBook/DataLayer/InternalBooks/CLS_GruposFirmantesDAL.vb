Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the signer groups of the signing cycles (iGruposFirmantes book).
    ''' </summary>
    Public Class CLS_GruposFirmantesDAL

        ''' <summary>
        ''' TableName resolves this to the header table on each call.
        ''' </summary>
        Public Const BookName As String = "iGruposFirmantes"

        ''' <summary>
        ''' This is Nothing when the global configuration lacks a system connection string; set it
        ''' before any call.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Throws when the book has no header table, so no SQL is run with an empty name.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        ''' <summary>
        ''' The text columns Clave, Iniciales, Descripcion and Puesto become "" when null and are
        ''' trimmed. Null numeric columns keep their defaults; for example, a group with a null step
        ''' keeps PasoFlujoTrabajo at 0.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_GruposFirmantesInfo
            Dim Info As New CLS_GruposFirmantesInfo
            With Info
                If Not IsDBNull(Row(CLS_GruposFirmantesInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_GruposFirmantesInfo.FieldName.Id))
                .Clave = Row(CLS_GruposFirmantesInfo.FieldName.Clave).ToString.Trim
                .Iniciales = Row(CLS_GruposFirmantesInfo.FieldName.Iniciales).ToString.Trim
                .Descripcion = Row(CLS_GruposFirmantesInfo.FieldName.Descripcion).ToString.Trim
                If Not IsDBNull(Row(CLS_GruposFirmantesInfo.FieldName.CicloId)) Then .CicloId = CInt(Row(CLS_GruposFirmantesInfo.FieldName.CicloId))
                If Not IsDBNull(Row(CLS_GruposFirmantesInfo.FieldName.TipoGrupo)) Then .TipoGrupo = CInt(Row(CLS_GruposFirmantesInfo.FieldName.TipoGrupo))
                If Not IsDBNull(Row(CLS_GruposFirmantesInfo.FieldName.PasoFlujoTrabajo)) Then .PasoFlujoTrabajo = CInt(Row(CLS_GruposFirmantesInfo.FieldName.PasoFlujoTrabajo))
                .Puesto = Row(CLS_GruposFirmantesInfo.FieldName.Puesto).ToString.Trim
            End With
            Return Info
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_GruposFirmantesInfo
            ' Returns Nothing when no row has that Id.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_GruposFirmantesInfo.FieldName.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        Public Function GetEntityObject() As DataTable
            ' Returns every group of every cycle, with no ORDER BY.
            Return Query(String.Format("SELECT * FROM {0}", TableName()))
        End Function

        Public Function GetEntityObject(ByVal Code As String) As CLS_GruposFirmantesInfo
            ' Looks up by Clave with an exact match. A Nothing code is sent as an empty string,
            ' and only the first matching row is returned.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_GruposFirmantesInfo.FieldName.Clave), If(Code, String.Empty))
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Clave is tagged FieldType.Clave rather than Texto, the only key-typed field here. Id is
        ''' left out because it is passed separately to Update.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_GruposFirmantesInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.Clave, Info.Clave, ModEnums.FieldType.Clave))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.Iniciales, Info.Iniciales, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.Descripcion, Info.Descripcion, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.CicloId, Info.CicloId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.TipoGrupo, Info.TipoGrupo, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.PasoFlujoTrabajo, Info.PasoFlujoTrabajo, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_GruposFirmantesInfo.FieldName.Puesto, Info.Puesto, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_GruposFirmantesInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_GruposFirmantesInfo) As Integer
            ' All seven fields are written, so fields not set on Info overwrite the stored values
            ' with defaults.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_GruposFirmantesInfo.FieldName.Id), ConnectionString, Id)
        End Function

        ''' <summary>The groups of one cycle.</summary>
        Public Function GetEntityOjects(ByVal CicloId As Integer) As DataTable
            ' Sorted by PasoFlujoTrabajo, so groups at steps 3, 1 and 2 come back as 1, 2, 3.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 ORDER BY {2}", TableName(), CLS_GruposFirmantesInfo.FieldName.CicloId, CLS_GruposFirmantesInfo.FieldName.PasoFlujoTrabajo), CicloId)
        End Function

        ''' <summary>The groups of one cycle that a user (by initials) belongs to.</summary>
        Public Function GetEntityObjects(ByVal CicloId As Integer, ByVal Iniciales As String) As DataTable
            ' Both the cycle and the initials must match exactly. A Nothing value is sent as an
            ' empty string, and rows are sorted by workflow step as above.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1 ORDER BY {3}", TableName(), CLS_GruposFirmantesInfo.FieldName.CicloId, CLS_GruposFirmantesInfo.FieldName.Iniciales, CLS_GruposFirmantesInfo.FieldName.PasoFlujoTrabajo),
                         CicloId, If(Iniciales, String.Empty))
        End Function

    End Class
End Namespace
