' Reads and writes complementary template controls and the relation rows attached to each control,
' using SQL text built by string concatenation. Reads resolve the header and detail table names at
' run time from BookName through CLS_MAESTRA, while Insert and Update write to fixed table names.
' GetEntityObject(Id) loads one header row, maps it with GetEntityObject(Row) and then fills
' Relations through GetControlRelations. FindBy reuses the same row mapper for each joined row it
' gets back. Insert and Update first run KEY_SQL_ADMIN to obtain the LOGIN and USUARIO values they
' write, then send the whole batch in one ExecuteScalar call.
#Region "Imports"

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

#End Region

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data class for one kind of record. Every member reads ConnectionString, so it must be set,
    ''' either by the constructor or by the caller, before any method is used.
    ''' </summary>
    Public Class CLS_ComplementaryTemplateControls

#Region "Constants y Enumeraciones"

        ''' <summary>
        ''' Key passed to GetHeaderTableName and GetDetailTableName to find the control table and
        ''' the relation table. Changing it changes which tables every read method queries.
        ''' </summary>
        Public Const BookName As String = "CompControls_Sist"

#End Region

        ''' <summary>
        ''' Constructor de la clase de datos de controles complementarios
        ''' </summary>
        Public Sub New()
            ' When the global configuration is missing or its system connection string is empty,
            ' ConnectionString stays Nothing. In that case Insert and Update throw "Error al
            ' Insertar el Registro" until a caller assigns a value.
            If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

#Region "Propiedades"

        ''' <summary>
        ''' Backing field for ConnectionString, with no validation. GetEntityObject,
        ''' GetControlRelations and FindBy pass it on to SqlHelper unchecked.
        ''' </summary>
        Private _ConnectionString As String
        'Cadena de conexión a la base de datos
        Public Property ConnectionString() As String
            Get
                Return Me._ConnectionString
            End Get
            Set(ByVal value As String)
                Me._ConnectionString = value
            End Set
        End Property

#End Region

#Region "Metodos"

        ''' <summary>
        ''' Obtenemos una clase entidad a partir de unos datos de entrada
        ''' </summary>
        ''' <param name="Id">Identificador del elemento</param>
        ''' <returns>Objeto poblado a partir de los datos obtenidos</returns>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ComplementaryTemplateControlInfo

            ' Stays Nothing when the table name cannot be resolved or no row matches the Id, so
            ' callers must test the result for Nothing.
            Dim Result As CLS_ComplementaryTemplateControlInfo = Nothing
            Dim dt As DataTable
            Try

                ' The header table name is looked up on every call rather than cached. A change in
                ' how CLS_MAESTRA resolves BookName therefore takes effect at once.
                Dim db As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim tableName As String = db.GetHeaderTableName(BookName)
                Dim Query As String

                If Not String.IsNullOrEmpty(tableName) Then

                    ' Id is an Integer concatenated as a number, so it needs no quoting. For
                    ' example, Id 42 produces "... WHERE <Column_Id> = 42".
                    Query = "SELECT * FROM " & tableName.Trim & " WHERE " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & Id

                    dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

                    ' Only the first row is used. If more than one row shares the Id, the others
                    ' are ignored.
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                        Result = New CLS_ComplementaryTemplateControlInfo

                        ' The row mapper does not fill Relations, so this call is followed by a
                        ' separate relation query keyed on the same Id.
                        Result = GetEntityObject(dt.Rows(0))
                        ' GetControlRelations returns Nothing when there are no relation rows, so
                        ' Relations can be Nothing rather than an empty list.
                        Result.Relations = GetControlRelations(Id)
                        Return Result

                    End If

                End If

            Catch ex As Exception
                ' The error is written to the console and then rethrown, so callers still see the
                ' failure.
                Console.WriteLine("Error al obtener la Entidad: " & ex.Message)
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Obtenemos una clase entidad a partir de unosa datos de entrada
        ''' </summary>
        ''' <param name="Row">Row con los datos a cargar</param>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ComplementaryTemplateControlInfo

            ' A Nothing row is rejected with an exception instead of returning Nothing. This
            ' differs from the Id overload, which returns Nothing when there is no match.
            If Row IsNot Nothing Then

                Dim result As New CLS_ComplementaryTemplateControlInfo

                With result

                    ' Each nullable column is copied only when it is not DBNull. Otherwise the
                    ' property keeps the value it received from the entity's constructor.
                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_Id)) Then
                        .Id = CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_Id))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_ControlType)) Then
                        ' The stored integer is cast straight to the enum, with no check that it
                        ' matches a defined member.
                        .ControlType = CType(CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_ControlType)), CLS_ComplementaryTemplateControlInfo.eTemplateComplementaryControlTypes)
                    End If

                    ' Name and Caption skip the DBNull test because DBNull.ToString gives an empty
                    ' string, so a null column becomes "". Values are trimmed.
                    .Name = Row(CLS_ComplementaryTemplateControlInfo.Column_Name).ToString.Trim

                    .Caption = Row(CLS_ComplementaryTemplateControlInfo.Column_Caption).ToString.Trim

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_CoordX)) Then
                        ' CShort is used for the coordinates, PageIndex, Height and Width, so a
                        ' stored value outside the Int16 range (for example 40000) raises an
                        ' overflow exception that stops the mapping.
                        .CoordX = CShort(Row(CLS_ComplementaryTemplateControlInfo.Column_CoordX))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_CoordY)) Then
                        .CoordY = CShort(Row(CLS_ComplementaryTemplateControlInfo.Column_CoordY))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_TemplateId)) Then
                        .TemplateId = CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_TemplateId))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_PageIndex)) Then
                        .PageIndex = CShort(Row(CLS_ComplementaryTemplateControlInfo.Column_PageIndex))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_Height)) Then
                        .Height = CShort(Row(CLS_ComplementaryTemplateControlInfo.Column_Height))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_Width)) Then
                        .Width = CShort(Row(CLS_ComplementaryTemplateControlInfo.Column_Width))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_SourceType)) Then
                        ' SourceType gets the same unchecked integer-to-enum cast as ControlType.
                        .SourceType = CType(CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_SourceType)), CLS_ComplementaryTemplateControlInfo.eControlSourceTypes)
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_SourceId)) Then
                        .SourceId = CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_SourceId))
                    End If

                    If Not IsDBNull(Row(CLS_ComplementaryTemplateControlInfo.Column_TabIndex)) Then
                        .TabIndex = CInt(Row(CLS_ComplementaryTemplateControlInfo.Column_TabIndex))
                    End If

                End With

                ' Relations is never set here. Callers that need it, such as GetEntityObject(Id),
                ' must load it separately.
                Return result

            Else
                ' This exception is not caught inside this overload, so it goes straight to the
                ' caller. In FindBy it reaches that method's catch block first.
                Throw New Exception("Error al obtener los datos del objeto entidad. Invalid Row")
            End If

        End Function

        ''' <summary>
        ''' Realizamos la búsqueda de los objetos relacionados
        ''' </summary>
        ''' <param name="Id">Identificador del control</param>
        Public Function GetControlRelations(ByVal Id As Integer) As List(Of CLS_ComplementaryTemplateControlRelationInfo)

            ' Stays Nothing when the detail table name is empty or the query returns no rows. If
            ' rows exist but every one is filtered out, the result is an empty list.
            Dim Result As List(Of CLS_ComplementaryTemplateControlRelationInfo) = Nothing

            Dim Query As String
            Dim db As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The relation table comes from the detail name of the same BookName. The filter
            ' column is the control's Column_Id, so both tables must share that column name.
            Dim tableName As String = db.GetDetailTableName(BookName)

            If Not String.IsNullOrEmpty(tableName) Then

                ' Unlike the header query, the table name is not trimmed here. The method has no
                ' Try block, so SqlHelper errors propagate unchanged.
                Query = "SELECT * FROM " & tableName & " WHERE " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & Id

                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                    Result = New List(Of CLS_ComplementaryTemplateControlRelationInfo)

                    For Each dr As DataRow In dt.Rows

                        ' A relation row is kept only when both the source field and the target
                        ' prompt are non-blank after trimming. A row with either value empty or
                        ' null is dropped silently.
                        If dr(CLS_ComplementaryTemplateControlRelationInfo.Column_BookSourceField).ToString.Trim <> String.Empty AndAlso dr(CLS_ComplementaryTemplateControlRelationInfo.Column_TargetPrompt).ToString.Trim <> String.Empty Then
                            Result.Add(New CLS_ComplementaryTemplateControlRelationInfo(dr(CLS_ComplementaryTemplateControlRelationInfo.Column_BookSourceField).ToString.Trim, dr(CLS_ComplementaryTemplateControlRelationInfo.Column_TargetPrompt).ToString.Trim))
                        End If
                    Next

                    ' Relations are returned in the order the query delivers them, since no ORDER
                    ' BY is applied.
                    Return Result

                End If

            End If

        End Function

        ''' <summary>
        ''' Realizamos la inserción del registro
        ''' </summary>
        ''' <param name="ComplementaryControlInfo">Clase Entidad</param>
        Public Function Insert(ByVal ComplementaryControlInfo As CLS_ComplementaryTemplateControlInfo) As Integer

            Try

                ' Without a connection string, the method throws before any query runs. The outer
                ' catch then logs the error and rethrows it.
                If Not String.IsNullOrEmpty(ConnectionString) Then

                    ' KEY_SQL_ADMIN is run first. Its first row must contain LOGIN and USUARIO
                    ' columns, which are written into the baja column of the control row and the
                    ' relation rows.
                    Dim query As String = KEY_SQL_ADMIN
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, Me.ConnectionString)
                    Dim sUsuario As String
                    Dim sLogin As String
                    Dim sUsuarioIni As String
                    If (Not dt Is Nothing) AndAlso dt.Rows.Count > 0 Then

                        sLogin = dt.Rows(0)("LOGIN").ToString().Trim()
                        sUsuarioIni = dt.Rows(0)("USUARIO").ToString().Trim()

                        sUsuario = String.Empty

                        ' sUsuario holds the current global user's initials only when that user
                        ' exists and has a non-blank login. Otherwise autor_alta is written as an
                        ' empty quoted string.
                        If (Not PROCNASA.GLOBAL.gUsuario Is Nothing) AndAlso PROCNASA.GLOBAL.gUsuario.Login.Trim() <> String.Empty Then
                            sUsuario = PROCNASA.GLOBAL.gUsuario.Iniciales
                        End If

                        ' Both LOGIN and USUARIO must be non-empty, or the insert is refused with
                        ' a "No hay Usuario" exception.
                        If sLogin.Trim() <> String.Empty AndAlso sUsuarioIni.Trim <> String.Empty Then

                            With ComplementaryControlInfo

                                ' The control is written to the fixed table coen_compcontrols_bd,
                                ' not to the name resolved from BookName. Funciones.sqlEscape
                                ' output is placed with no surrounding quotes, so that function
                                ' supplies the complete literal. Numeric values are concatenated
                                ' as text.
                                query = "INSERT INTO coen_compcontrols_bd (" &
                                "baja" &
                                ", fch_alta" &
                                ", autor_alta" &
                                ", name" &
                                ", caption" &
                                ", control_type" &
                                ", coord_x" &
                                ", coord_y" &
                                ", template_id" &
                                ", page_index" &
                                ", height" &
                                ", width" &
                                ", source_type" &
                                ", source_id" &
                                ", tabindex" &
                                ") VALUES (" &
                                         "'" & sLogin & "'" &
                                        ", SYSDATE" &
                                        ", '" & sUsuario & "'" &
                                        ", " & Funciones.sqlEscape(.Name) & "" &
                                        ", " & Funciones.sqlEscape(.Caption) & "" &
                                        ", " & CInt(.ControlType) & "" &
                                        ", " & .CoordX & "" &
                                        ", " & .CoordY & "" &
                                        ", " & .TemplateId & "" &
                                        ", " & .PageIndex & "" &
                                        ", " & .Height & "" &
                                        ", " & .Width & "" &
                                        ", " & .SourceType & "" &
                                        ", " & .SourceId & "" &
                                        ", " & .TabIndex & "" &
                                        ") "

                                ' Relation inserts are added to the same batch only when Relations
                                ' has at least one entry. Nothing entries inside the list are
                                ' skipped.
                                If Not .Relations Is Nothing AndAlso .Relations.Count > 0 Then
                                    ' The new control's identity is saved in @ControlId right
                                    ' after the control insert, so every relation row in the batch
                                    ' points at that control.
                                    query += "; DECLARE @ControlId INT; SET @ControlId = @@IDENTITY; "
                                    For Each Relation As CLS_ComplementaryTemplateControlRelationInfo In .Relations
                                        If Not Relation Is Nothing Then
                                            With Relation

                                                ' Each relation row gets USUARIO (not LOGIN) in baja
                                                ' and links to the control through @ControlId.
                                                query += "INSERT INTO coen_compcontrolrelations (" &
                                                "baja" &
                                                ", fch_alta" &
                                                ", control_id" &
                                                ", autor_alta" &
                                                ", book_sourcefield" &
                                                ", target_prompt" &
                                                ") VALUES (" &
                                                "'" & sUsuarioIni & "'" &
                                                ", SYSDATE" &
                                                ", @ControlId" &
                                                ", '" & sUsuario & "'" &
                                                ", " & Funciones.sqlEscape(.BookSourceField) & "" &
                                                ", " & Funciones.sqlEscape(.TargetPrompt) & "" &
                                                ") "

                                            End With

                                        End If
                                    Next
                                End If

                                query += ";"
                                ' The batch ends with SELECT @@IDENTITY, and that value is what
                                ' Insert returns through ExecuteScalar.
                                query += " SELECT @@IDENTITY;"

                                ' When SqlHelper.CHKConnections is Nothing, the whole batch is
                                ' wrapped in sp_executesql as one Unicode literal. Every single
                                ' quote is doubled so it survives inside N'...'; for example,
                                ' 'abc' becomes ''abc''.
                                If SqlHelper.CHKConnections Is Nothing Then
                                    query = "exec sp_executesql N'" & query.Replace("'", "''") & "'"
                                End If

                                ' CInt converts the scalar returned by the batch into the method's
                                ' result.
                                Return CInt(SqlHelper.ExecuteScalar(query, Me.ConnectionString))

                            End With

                        Else
                            ' This branch and the one below share the same message. They cover
                            ' blank LOGIN/USUARIO values and an empty or missing KEY_SQL_ADMIN
                            ' result.
                            Console.WriteLine("No hay Usuario")
                            Throw New Exception("No hay Usuario. No se realizará la Inserción de datos.")
                        End If

                    Else
                        Console.WriteLine("No hay Usuario")
                        Throw New Exception("No hay Usuario. No se realizará la Inserción de datos.")
                    End If

                Else
                    Console.WriteLine("Error al Insertar el Registro")
                    Throw New Exception("Error al Insertar el Registro")
                End If

            Catch ex As Exception
                ' Any failure in the block, including the method's own thrown exceptions, is
                ' logged with the "Error al Insertar." prefix and then rethrown.
                Console.WriteLine("Error al Insertar. " & ex.Message)
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Actualizamos el Registro en Base de Datos
        ''' </summary>
        ''' <param name="ComplementaryControlInfo">Objeto Entidad</param>
        Public Function Update(ByVal ComplementaryControlInfo As CLS_ComplementaryTemplateControlInfo) As Integer

            Try

                ' Update has the same preconditions as Insert: a connection string, a
                ' KEY_SQL_ADMIN row and non-blank LOGIN and USUARIO values.
                If Not String.IsNullOrEmpty(ConnectionString) Then

                    Dim query As String = KEY_SQL_ADMIN
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, Me.ConnectionString)
                    Dim sLogin As String
                    Dim sUsuarioIni As String
                    Dim sUsuario As String
                    If (Not dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                        sLogin = dt.Rows(0)("LOGIN").ToString().Trim()
                        sUsuarioIni = dt.Rows(0)("USUARIO").ToString().Trim()

                        sUsuario = String.Empty

                        If (Not PROCNASA.GLOBAL.gUsuario Is Nothing) AndAlso PROCNASA.GLOBAL.gUsuario.Login.Trim() <> String.Empty Then
                            sUsuario = PROCNASA.GLOBAL.gUsuario.Iniciales
                        End If

                        If sLogin.Trim() <> String.Empty AndAlso sUsuarioIni.Trim <> String.Empty Then

                            With ComplementaryControlInfo

                                ' The first statement targets the row whose id equals
                                ' Math.Abs(.Id), so a negative Id such as -15 updates row 15. It
                                ' sets only baja, before the full update that follows.
                                query = "UPDATE coen_compcontrols_bd SET bajA='" & sLogin & "' " &
                                        "WHERE " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & Math.Abs(.Id) & ";"

                                ' The second statement rewrites every column, including the id
                                ' itself set to .Id as given, and matches the row again through
                                ' Math.Abs(.Id).
                                query += "UPDATE coen_compcontrols_bd SET baja='" & sLogin & "'" &
                                ", fch_alta = SYSDATE" &
                                ", autor_alta = '" & sUsuario & "'" &
                                ", " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & .Id & "" &
                                ", name = " & Funciones.sqlEscape(.Name) & "" &
                                ", caption = " & Funciones.sqlEscape(.Caption) & "" &
                                ", control_type = " & CInt(.ControlType) & "" &
                                ", coord_x = " & .CoordX & "" &
                                ", coord_y = " & .CoordY & "" &
                                ", template_id = " & .TemplateId & "" &
                                ", page_index = " & .PageIndex & "" &
                                ", height = " & .Height & "" &
                                ", width = " & .Width & "" &
                                ", source_type = " & .SourceType & "" &
                                ", tabindex = " & .TabIndex & "" &
                                ", source_id = " & .SourceId & "" &
                                " WHERE " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & Math.Abs(.Id) & ";"

                                ' All existing relation rows of the control have baja set to
                                ' USUARIO. The relations sent in the entity are then inserted as
                                ' new rows instead of being matched to old ones.
                                query += "UPDATE coen_compcontrolrelations SET baja='" & sUsuarioIni & "' WHERE " & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & Math.Abs(.Id) & ";"

                                If Not .Relations Is Nothing AndAlso .Relations.Count > 0 Then

                                    For Each Relation As CLS_ComplementaryTemplateControlRelationInfo In .Relations
                                        If Not Relation Is Nothing Then
                                            With Relation

                                                ' New relation rows use the entity's Id as given,
                                                ' not Math.Abs(Id), as control_id. Relation baja and
                                                ' autor_alta are filled the same way as in Insert.
                                                query += "INSERT INTO coen_compcontrolrelations (" &
                                                "baja" &
                                                ", fch_alta" &
                                                ", control_id" &
                                                ", autor_alta" &
                                                ", book_sourcefield" &
                                                ", target_prompt" &
                                                ") VALUES (" &
                                                "'" & sUsuarioIni & "'" &
                                                ", SYSDATE" &
                                                ", " & CType(ComplementaryControlInfo, CLS_ComplementaryTemplateControlInfo).Id & "" &
                                                ", '" & sUsuario & "'" &
                                                ", " & Funciones.sqlEscape(.BookSourceField) & "" &
                                                ", " & Funciones.sqlEscape(.TargetPrompt) & "" &
                                                ") "
                                            End With
                                        End If
                                    Next

                                End If

                                ' ISNULL maps a null @@IDENTITY to 0. That happens when no
                                ' relation was inserted, so the method then returns 0.
                                query += "; SELECT ISNULL(@@IDENTITY, 0);"

                                ' The same sp_executesql wrapping as in Insert, with all single
                                ' quotes doubled, applies when CHKConnections is Nothing.
                                If SqlHelper.CHKConnections Is Nothing Then
                                    query = "exec sp_executesql N'" & query.Replace("'", "''") & "'"
                                End If

                                Return CInt(SqlHelper.ExecuteScalar(query, Me.ConnectionString))


                            End With

                        Else
                            Console.WriteLine("No hay Usuario")
                            Throw New Exception("No hay Usuario. No se realizará la Inserción de datos.")
                        End If

                    Else
                        Console.WriteLine("No hay Usuario")
                        Throw New Exception("No hay Usuario. No se realizará la Inserción de datos.")
                    End If

                Else
                    Console.WriteLine("Error al Insertar el Registro")
                    Throw New Exception("Error al Insertar el Registro")
                End If

            Catch ex As Exception
                ' The log includes the name of the method that raised the exception before it is
                ' rethrown.
                Console.WriteLine("Error al Actualizar. " & ex.TargetSite.Name & ". " & ex.Message)
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Enlista los objetos entidad a partir del filtro de información
        ''' </summary>
        ''' <param name="Control">Objeto con los datos de búsqueda</param>
        Public Function FindBy(ByVal Control As CLS_ComplementaryTemplateControlInfo) As List(Of CLS_ComplementaryTemplateControlInfo)

            ' Criteria collects " AND "-joined conditions. Each property checks whether Criteria
            ' is still blank to decide whether it needs a leading AND.
            Dim Criteria As String = String.Empty
            Dim dt As DataTable
            ' Stays Nothing when the header table name is empty or no rows match.
            Dim Result As List(Of CLS_ComplementaryTemplateControlInfo) = Nothing

            Try

                Dim db As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim tableName As String = db.GetHeaderTableName(BookName)
                Dim Query As String

                If Not String.IsNullOrEmpty(tableName) Then

                    If Not Control Is Nothing Then

                        ' A freshly built entity gives the default value of each property. Only
                        ' properties of Control that differ from these defaults become filter
                        ' conditions, so no search can ask for a column equal to its default.
                        Dim SearchObj As New CLS_ComplementaryTemplateControlInfo()

                        With CType(Control, CLS_ComplementaryTemplateControlInfo)

                            If (.ControlType <> SearchObj.ControlType) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.CONTROL_TYPE = " & CType(Control, CLS_ComplementaryTemplateControlInfo).ControlType
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.CONTROL_TYPE = " & CType(Control, CLS_ComplementaryTemplateControlInfo).ControlType
                                End If
                            End If

                            If (.CoordX <> SearchObj.CoordX) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.COORD_X = " & CType(Control, CLS_ComplementaryTemplateControlInfo).CoordX
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.COORD_X = " & CType(Control, CLS_ComplementaryTemplateControlInfo).CoordX
                                End If
                            End If

                            If (.CoordY <> SearchObj.CoordY) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.coord_y = " & CType(Control, CLS_ComplementaryTemplateControlInfo).CoordY
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.coord_y = " & CType(Control, CLS_ComplementaryTemplateControlInfo).CoordY
                                End If
                            End If

                            ' On the first condition the id column is named through Column_Id.
                            ' Later conditions use the literal "id".
                            If (.Id <> SearchObj.Id) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD." & CLS_ComplementaryTemplateControlInfo.Column_Id & " = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Id
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.id = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Id
                                End If
                            End If

                            ' Name differs from the default only when a case-insensitive
                            ' comparison fails. The value is then trimmed and has its single
                            ' quotes doubled before it is quoted.
                            If String.Compare(.Name, SearchObj.Name, True) <> 0 Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.name = '" & Replace(CType(Control, CLS_ComplementaryTemplateControlInfo).Name.Trim, "'", "''") & "'"
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.name = '" & Replace(CType(Control, CLS_ComplementaryTemplateControlInfo).Name.Trim, "'", "''") & "'"
                                End If
                            End If

                            ' Caption is compared case-insensitively but is not trimmed before
                            ' quoting, unlike Name.
                            If String.Compare(.Caption, SearchObj.Caption, True) <> 0 Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.caption = '" & Replace(CType(Control, CLS_ComplementaryTemplateControlInfo).Caption, "'", "''") & "'"
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.caption = '" & Replace(CType(Control, CLS_ComplementaryTemplateControlInfo).Caption, "'", "''") & "'"
                                End If
                            End If

                            ' PageIndex is checked before TemplateId. A filter with PageIndex 2
                            ' and TemplateId 7 yields " coen_compcontrols_bd.page_index = 2 AND
                            ' coen_compcontrols_bd.template_id = 7".
                            If (.PageIndex <> SearchObj.PageIndex) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.page_index = " & CType(Control, CLS_ComplementaryTemplateControlInfo).PageIndex
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.page_index = " & CType(Control, CLS_ComplementaryTemplateControlInfo).PageIndex
                                End If
                            End If

                            If (.TemplateId <> SearchObj.TemplateId) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " coen_compcontrols_bd.template_id = " & CType(Control, CLS_ComplementaryTemplateControlInfo).TemplateId
                                Else
                                    Criteria += " AND coen_compcontrols_bd.template_id = " & CType(Control, CLS_ComplementaryTemplateControlInfo).TemplateId
                                End If
                            End If

                            If (.Height <> SearchObj.Height) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.height = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Height
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.height = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Height
                                End If
                            End If

                            If (.Width <> SearchObj.Width) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.width = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Width
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.width = " & CType(Control, CLS_ComplementaryTemplateControlInfo).Width
                                End If
                            End If

                            If (.SourceType <> SearchObj.SourceType) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.source_type = " & CType(Control, CLS_ComplementaryTemplateControlInfo).SourceType
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.source_type = " & CType(Control, CLS_ComplementaryTemplateControlInfo).SourceType
                                End If
                            End If

                            If (.SourceId <> SearchObj.SourceId) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.source_id = " & CType(Control, CLS_ComplementaryTemplateControlInfo).SourceId
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.source_id = " & CType(Control, CLS_ComplementaryTemplateControlInfo).SourceId
                                End If
                            End If

                            If (.TabIndex <> SearchObj.TabIndex) Then
                                If Criteria.Trim = String.Empty Then
                                    Criteria += " COEN_COMPCONTROLS_BD.tabindex = " & CType(Control, CLS_ComplementaryTemplateControlInfo).TabIndex
                                Else
                                    Criteria += " AND COEN_COMPCONTROLS_BD.tabindex = " & CType(Control, CLS_ComplementaryTemplateControlInfo).TabIndex
                                End If
                            End If

                        End With

                        ' The baja = 0 condition is always appended. With no other conditions, the
                        ' WHERE clause holds only baja = 0.
                        If Criteria.Trim <> String.Empty Then
                            Criteria = " WHERE " & Criteria & " AND coen_compcontrols_bd.baja = 0"
                        Else
                            Criteria = " WHERE coen_compcontrols_bd.baja = 0"
                        End If

                        ' {0} is the resolved header table and {1} the WHERE clause. The LEFT
                        ' OUTER JOIN on the shared Column_Id brings in book_sourcefield and
                        ' target_prompt, one joined row per relation, and controls without
                        ' relations still appear.
                        Query = String.Format("SELECT {0}.*, coen_compcontrolrelations.book_sourcefield, coen_compcontrolrelations.target_prompt" &
                                              " FROM {0} LEFT OUTER JOIN coen_compcontrolrelations" &
                                              " ON {0}." & CLS_ComplementaryTemplateControlInfo.Column_Id & " = coen_compcontrolrelations." & CLS_ComplementaryTemplateControlInfo.Column_Id & " {1}", tableName, Criteria)

                        dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                            Result = New List(Of CLS_ComplementaryTemplateControlInfo)

                            ' Each joined row is mapped on its own by GetEntityObject(Row). The
                            ' relation columns are not read into the entity, so Relations stays
                            ' unset on every result.
                            For Each dr As DataRow In dt.Rows
                                ' Rows with a null id are skipped before mapping.
                                If Not IsDBNull(dr(CLS_ComplementaryTemplateControlInfo.Column_Id)) Then
                                    Result.Add(Me.GetEntityObject(dr))
                                End If
                            Next

                            Return Result

                        End If

                    Else
                        ' A Nothing filter object raises this exception. An empty table name, by
                        ' contrast, makes the method return Nothing without error.
                        Throw New Exception("Se requiere indicar el objeto a evaluar")
                    End If

                End If

            Catch ex As Exception
                ' The log names the method that raised the exception before it is rethrown to the
                ' caller.
                Console.WriteLine("Error al Obtener el Control: " & ex.TargetSite.Name & ". " & ex.Message)
                Throw ex
            End Try

        End Function

#End Region

    End Class

End Namespace
