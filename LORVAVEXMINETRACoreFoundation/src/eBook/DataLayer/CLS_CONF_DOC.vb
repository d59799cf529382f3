Option Explicit On

Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace eBOOK.DataLayer

    ''' <summary>
    ''' Maps one row of TB_CONF_DOC to properties and back. The constructors that take an argument
    ''' load a row at once through Buscar. Insert, Update, Delete and DeleteLogic write through
    ''' SqlHelper, and the last three address the row by m_cve_doc. The shared FindBy methods build
    ''' a WHERE clause by comparing a template object with a freshly constructed one.
    ''' </summary>
    Public Class CLS_CONF_DOC

#Region "Properties"

        ''' <summary>
        ''' Key of the row. It is set only by the Cve_Doc property and by Buscar(DataRow). Insert
        ''' does not store the new key here, so after Insert the caller must assign Cve_Doc from the
        ''' returned value before Update, Delete or DeleteLogic can target that row.
        ''' </summary>
        Protected m_cve_doc As Integer

        ''' <summary>
        ''' Leaves every property at its initializer value: Alto_Pnlenc 256, Estatus "A", Ult_Acc
        ''' today, strings empty and other numbers 0. FindBy and SimpleHelp_FindBy treat exactly
        ''' these values as "not set".
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Loads the row whose key equals Cve_Doc. When no row matches, nothing is thrown and the
        ''' object keeps its defaults, including m_cve_doc = 0 rather than the requested key.
        ''' </summary>
        Public Sub New(ByVal Cve_Doc As Integer)
            Buscar(Cve_Doc)
        End Sub

        ''' <summary>
        ''' Loads the first row whose Desc_Doc equals the argument exactly. With no match the object
        ''' keeps its defaults. With several matches, the row that comes first is up to the server,
        ''' since the query has no ORDER BY.
        ''' </summary>
        Public Sub New(ByVal Desc_Doc As String)
            Buscar(Desc_Doc)
        End Sub


        Public Property Cve_Doc() As Integer
            Get
                Return m_cve_doc
            End Get
            Set(ByVal Value As Integer)
                m_cve_doc = Value
            End Set

        End Property


        ''' <summary>
        ''' Stored as its integer value. Insert, Update and the FindBy filters write CInt(Tipo_Doc),
        ''' and Buscar assigns the column's integer back.
        ''' </summary>
        Public Property Tipo_Doc As eBook.EntityObjects.CLS_TemplateInfo.eType

        Public Property Desc_Doc As String = String.Empty

        Public Property Ult_Pasw As String = String.Empty


        ''' <summary>
        ''' Starts as today's date at midnight. Insert and Update never write it, so only Buscar
        ''' changes it from the database. FindBy filters on it only when it differs from the date a
        ''' fresh instance gets.
        ''' </summary>
        Public Property Ult_Acc As DateTime = Today

        ''' <summary>
        ''' The initial 256 doubles as the "no filter" value in FindBy, so a search for rows with
        ''' Alto_Pnlenc = 256 cannot be expressed through a template.
        ''' </summary>
        Public Property Alto_Pnlenc As Integer = 256

        Public Property Reporte As String = String.Empty

        Public Property PlantillaPadre As Integer

        Public Property Cve_Bloq As Integer

        ''' <summary>
        ''' Unlike the other properties, Estatus always produces a condition in FindBy and
        ''' SimpleHelp_FindBy. A template left at "A" therefore returns only rows whose Estatus is
        ''' 'A'.
        ''' </summary>
        Public Property Estatus As Char = "A"c

        Public Property Common_Template As Integer

        Public Property Version As String = String.Empty

#End Region

#Region "Methods"
        'Consulta
        ''' <summary>
        ''' Devuelve el script para insertar
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Friend Overridable Function GetInsertScript() As String
            ' Lists ten columns: Cve_Doc is left for the database to assign and Ult_Acc is not
            ' written. Text values are wrapped in quotes; Reporte's apostrophes are doubled here
            ' and the other strings pass through ModFunciones.sqlEscape. Estatus goes in as one
            ' quoted character and the numbers as plain integers.
            GetInsertScript = _
              "INSERT INTO [TB_CONF_DOC] " & _
              "(Tipo_Doc," & _
              "Desc_Doc," & _
              "Ult_Pasw," & _
              "Alto_Pnlenc," & _
              "Reporte," & _
              "PlantillaPadre," & _
              "Cve_Bloq," & _
              "Estatus," & _
              "Common_Template," & _
              "Version)" & _
              " VALUES " & _
              "(" & CInt(Me.Tipo_Doc) & ",'" & _
              ModFunciones.sqlEscape(Me.Desc_Doc) & "','" & _
              ModFunciones.sqlEscape(Me.Ult_Pasw) & "'," & _
              Me.Alto_Pnlenc & "," & _
              "'" & Replace(Me.Reporte, "'", "''") & "'," & _
              Me.PlantillaPadre & "," & _
              Me.Cve_Bloq & "," & _
              "'" & Me.Estatus & "'," & _
              Me.Common_Template & ",'" & _
              ModFunciones.sqlEscape(Me.Version) & "')"
        End Function

        Public Overridable Function Insert() As Integer
            ' Uses the system connection string from PROCNASA.GLOBAL.CONFIG; the overload below
            ' accepts any other connection string.
            Return Insert(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function

        Public Overridable Function Insert(ConnString As String) As Integer
            Dim strSQL As String
            ' SCOPE_IDENTITY runs in the same batch as the INSERT, so it returns the identity
            ' generated by this statement in this scope. The cast makes the scalar an INT that
            ' CInt converts directly into the return value.
            strSQL = GetInsertScript() & "; SELECT CAST(SCOPE_IDENTITY() AS INT)"

            Insert = CInt(SqlHelper.ExecuteScalar(strSQL, ConnString))
        End Function

        Public Overridable Function Update() As Integer
            ' Same default connection as the parameterless Insert.
            Return Update(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function

        ''' <summary>
        ''' Rewrites the same ten columns that Insert writes, for the row whose key is m_cve_doc,
        ''' and leaves Ult_Acc as stored. If m_cve_doc is still 0, the WHERE matches only a row with
        ''' key 0. The result is whatever count SqlHelper.ExecuteNonQuery reports.
        ''' </summary>
        Public Overridable Function Update(ConnString As String) As Integer
            Dim strSQL As String
            strSQL = "UPDATE [TB_CONF_DOC] " &
              "SET Tipo_Doc = " & CInt(Me.Tipo_Doc) & "," &
              "Desc_Doc = '" & ModFunciones.sqlEscape(Me.Desc_Doc) & "'," &
              "Ult_Pasw = '" & ModFunciones.sqlEscape(Me.Ult_Pasw) & "'," &
              "Alto_Pnlenc = " & Me.Alto_Pnlenc & "," &
              "Reporte = '" & ModFunciones.sqlEscape(Me.Reporte) & "'," &
              "PlantillaPadre = " & Me.PlantillaPadre & "," &
              "Cve_Bloq = " & Me.Cve_Bloq & "," &
              "Estatus = '" & Me.Estatus & "'," &
              "Common_Template = " & Me.Common_Template & "," &
              "Version = '" & Replace(Me.Version, "'", "''") & "' " &
              " WHERE Cve_Doc = " & m_cve_doc


            Update = SqlHelper.ExecuteNonQuery(strSQL, ConnString)
        End Function

        Public Function Delete() As Integer
            Dim strSQL As String
            ' Removal is delegated to the stored procedure, which receives the key as its only
            ' argument. The scalar it returns is discarded and the method always returns -1, so
            ' success can only be inferred from the absence of an exception.
            strSQL = String.Format("EXEC [SP_TB_CONF_REL_DS_doc_delete_record] {0}", m_cve_doc)

            SqlHelper.ExecuteScalar(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return -1
        End Function

        Public Function DeleteLogic() As Boolean
            Dim strSQL As String
            ' Follows the same pattern as Delete, but with the logic-delete procedure. True is
            ' returned whenever SqlHelper returns without throwing.
            strSQL = String.Format("EXEC [SP_TB_CONF_REL_DS_doc_delete_record_logic] {0}", m_cve_doc)

            SqlHelper.ExecuteScalar(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Queries by key and copies the first row into this instance. A Nothing table or an empty
        ''' result leaves every property unchanged.
        ''' </summary>
        Private Sub Buscar(ByVal cveDoc As Integer)
            Dim SQL As String
            Dim dt As DataTable
            SQL = String.Format("SELECT * FROM [TB_CONF_DOC] WHERE Cve_Doc = {0}", cveDoc)

            dt = SqlHelper.ExecuteDatatable(SQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Buscar(dt.Rows(0))
            End If
        End Sub

        Private Sub Buscar(ByVal descDoc As String)
            Dim SQL As String
            Dim dt As DataTable
            ' Apostrophes in the description are doubled, so an input such as it's ends up inside
            ' the literal as 'it''s'.
            SQL = String.Format("SELECT * FROM [TB_CONF_DOC] WHERE Desc_Doc = '{0}'", Replace(descDoc, "'", "''"))

            dt = SqlHelper.ExecuteDatatable(SQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Buscar(dt.Rows(0))
            End If
        End Sub

        ''' <summary>
        ''' Copies columns into properties. Integer and date columns are assigned only when not
        ''' DBNull, so a NULL keeps the value the property already had. Text columns go through
        ''' ToString, which turns DBNull into an empty string, and are then trimmed. Estatus keeps
        ''' only the first character of its trimmed text. A Nothing row raises an exception.
        ''' </summary>
        Private Sub Buscar(ByVal o As DataRow)
            If Not o Is Nothing Then
                If Not IsDBNull(o("Cve_Doc")) Then _
                    m_cve_doc = CInt(o("Cve_Doc"))
                If Not IsDBNull(o("Tipo_Doc")) Then _
                    Tipo_Doc = CInt(o("Tipo_Doc"))
                Desc_Doc = o("Desc_Doc").ToString.Trim
                Ult_Pasw = o("Ult_Pasw").ToString.Trim
                If Not IsDBNull(o("Ult_Acc")) Then _
                    Ult_Acc = CDate(o("Ult_Acc"))
                If Not IsDBNull(o("Alto_Pnlenc")) Then _
                    Alto_Pnlenc = CInt(o("Alto_Pnlenc"))
                Reporte = o("Reporte").ToString.Trim
                If Not IsDBNull(o("PlantillaPadre")) Then _
                    PlantillaPadre = CInt(o("PlantillaPadre"))
                If Not IsDBNull(o("Cve_Bloq")) Then _
                    Cve_Bloq = CInt(o("Cve_Bloq"))
                Estatus = CChar(o("Estatus").ToString.Trim)
                If Not IsDBNull(o("Common_Template")) Then _
                    Common_Template = CInt(o("Common_Template"))
                Version = o("Version").ToString.Trim

            Else
                Throw New Exception("Objeto no existe")
            End If
        End Sub

        ''' <summary>
        ''' Devuelve una lista de objetos como el objeto usado para la búsqueda
        ''' La comparación de las propiedades siempre es usando el signo de =
        ''' </summary>
        ''' <param name="Template">Objeto a usar para comparar y cargar</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FindBy(ByVal Template As CLS_CONF_DOC) As CLS_CONF_DOC()
            Dim strSQL As String = String.Empty
            Dim lista() As CLS_CONF_DOC
            Dim dt As DataTable
            Dim row As DataRow
            Dim result() As CLS_CONF_DOC = Nothing
            Try


                If Not Template Is Nothing Then
                    Dim final As New CLS_CONF_DOC
                    ' Every check follows the same rule: the first condition is appended bare and
                    ' later ones with a leading AND, which is why strSQL is tested for emptiness
                    ' each time. A property set back to its default value, such as Cve_Doc = 0,
                    ' cannot be told apart from "not set" and adds no condition.
                    If Template.Alto_Pnlenc <> final.Alto_Pnlenc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Alto_Pnlenc = " & Template.Alto_Pnlenc
                        Else
                            strSQL = strSQL & " AND Alto_Pnlenc = " & Template.Alto_Pnlenc
                        End If
                    End If
                    If Template.Common_Template <> final.Common_Template Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Common_Template = " & Template.Common_Template
                        Else
                            strSQL = strSQL & " AND Common_Template = " & Template.Common_Template
                        End If
                    End If
                    If Template.Cve_Bloq <> final.Cve_Bloq Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Cve_Bloq = " & Template.Cve_Bloq
                        Else
                            strSQL = strSQL & " AND Cve_Bloq = " & Template.Cve_Bloq
                        End If
                    End If
                    If Template.Cve_Doc <> final.Cve_Doc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Cve_Doc = " & Template.Cve_Doc
                        Else
                            strSQL = strSQL & " AND Cve_Doc = " & Template.Cve_Doc
                        End If
                    End If
                    ' Text properties are trimmed and upper-cased only to decide whether to
                    ' filter. The condition itself uses the untrimmed value with apostrophes
                    ' doubled.
                    If Template.Desc_Doc.Trim.ToUpper <> final.Desc_Doc.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Desc_Doc = '" & Replace(Template.Desc_Doc, "'", "''") & "'"
                        Else
                            strSQL = strSQL & " AND Desc_Doc = '" & Replace(Template.Desc_Doc, "'", "''") & "'"
                        End If
                    End If
                    ' There is no comparison with the default here; the Estatus condition is
                    ' appended unconditionally. This also means the WHERE clause below is never
                    ' empty once a template is given.
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & " Estatus = '" & Template.Estatus & "'"
                    Else
                        strSQL = strSQL & " AND Estatus = '" & Template.Estatus & "'"
                    End If
                    If Template.PlantillaPadre <> final.PlantillaPadre Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " PlantillaPadre = " & Template.PlantillaPadre
                        Else
                            strSQL = strSQL & " AND PlantillaPadre = " & Template.PlantillaPadre
                        End If
                    End If
                    If Template.Reporte.Trim.ToUpper <> final.Reporte.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Reporte = '" & Replace(Template.Reporte, "'", "''") & "'"
                        Else
                            strSQL = strSQL & " AND Reporte = '" & Replace(Template.Reporte, "'", "''") & "'"
                        End If
                    End If
                    If Template.Tipo_Doc <> final.Tipo_Doc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Tipo_Doc = " & CInt(Template.Tipo_Doc)
                        Else
                            strSQL = strSQL & " AND Tipo_Doc = " & CInt(Template.Tipo_Doc)
                        End If
                    End If
                    ' The date is concatenated as text using VB's default conversion of a DateTime
                    ' and enclosed in quotes.
                    If Template.Ult_Acc <> final.Ult_Acc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Ult_Acc = '" & Template.Ult_Acc & "'"
                        Else
                            strSQL = strSQL & " AND Ult_Acc = '" & Template.Ult_Acc & "'"
                        End If
                    End If
                    If Template.Ult_Pasw.Trim.ToUpper <> final.Ult_Pasw.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Ult_Pasw = '" & Replace(Template.Ult_Pasw, "'", "''") & "'"
                        Else
                            strSQL = strSQL & " AND Ult_Pasw = '" & Replace(Template.Ult_Pasw, "'", "''") & "'"
                        End If
                    End If

                    ' Version is compared ignoring case (the True argument). A differing value
                    ' goes through ModFunciones.sqlEscape, as it does in Insert.
                    If String.Compare(Template.Version, final.Version, True) <> 0 Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & String.Format(" Version = '{0}'", ModFunciones.sqlEscape(Template.Version))
                        Else
                            strSQL = strSQL & String.Format(" AND Version = '{0}'", ModFunciones.sqlEscape(Template.Version))
                        End If
                    End If


                    If strSQL.Trim <> String.Empty Then
                        strSQL = " WHERE " & strSQL
                    End If
                    strSQL = "SELECT *  FROM [TB_CONF_DOC] " & strSQL
                    dt = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ' The array starts with zero elements and grows by one per row. Each
                        ' element is built with the key constructor, which runs its own SELECT, so
                        ' n matching rows cost n + 1 queries and reflect each row as it is at that
                        ' moment.
                        ReDim lista(-1)
                        For Each row In dt.Rows
                            ReDim Preserve lista(lista.Length)
                            lista(lista.Length - 1) = New CLS_CONF_DOC(CInt(row("Cve_Doc")))

                        Next
                        result = lista
                    End If
                Else
                    Console.WriteLine("No se identificó ningún criterio de búsqueda")
                End If
            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception whose message is prefixed with the
                ' name of the method that threw. The original exception is not attached as
                ' InnerException, so its type and stack trace do not reach the caller.
                Throw New Exception(String.Format("{0} - {1}", ex.TargetSite.Name, ex.Message))
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Applies the same template-to-WHERE rules as FindBy, including the unconditional Estatus
        ''' condition, but selects only Cve_Doc and Desc_Doc in a single query. The returned objects
        ''' carry just those two values, and every other property keeps its constructor default, so
        ''' calling Update on one would write those defaults back. Nothing is returned when Template
        ''' is Nothing or no row matches.
        ''' </summary>
        Public Shared Function SimpleHelp_FindBy(ByVal Template As CLS_CONF_DOC) As CLS_CONF_DOC()
            Dim strSQL As String = String.Empty
            Dim lista() As CLS_CONF_DOC
            Dim dt As DataTable
            Dim row As DataRow
            Dim result() As CLS_CONF_DOC = Nothing
            Try


                If Not Template Is Nothing Then
                    Dim final As New CLS_CONF_DOC
                    If Template.Alto_Pnlenc <> final.Alto_Pnlenc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Alto_Pnlenc = " & Template.Alto_Pnlenc
                        Else
                            strSQL = strSQL & " AND Alto_Pnlenc = " & Template.Alto_Pnlenc
                        End If
                    End If
                    If Template.Common_Template <> final.Common_Template Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Common_Template = " & Template.Common_Template
                        Else
                            strSQL = strSQL & " AND Common_Template = " & Template.Common_Template
                        End If
                    End If
                    If Template.Cve_Bloq <> final.Cve_Bloq Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Cve_Bloq = " & Template.Cve_Bloq
                        Else
                            strSQL = strSQL & " AND Cve_Bloq = " & Template.Cve_Bloq
                        End If
                    End If
                    If Template.Cve_Doc <> final.Cve_Doc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Cve_Doc = " & Template.Cve_Doc
                        Else
                            strSQL = strSQL & " AND Cve_Doc = " & Template.Cve_Doc
                        End If
                    End If
                    If Template.Desc_Doc.Trim.ToUpper <> final.Desc_Doc.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Desc_Doc = '" & Replace(Template.Desc_Doc, "'", "''") & "'"
                        Else
                            strSQL = strSQL & " AND Desc_Doc = '" & Replace(Template.Desc_Doc, "'", "''") & "'"
                        End If
                    End If
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & " Estatus = '" & Template.Estatus & "'"
                    Else
                        strSQL = strSQL & " AND Estatus = '" & Template.Estatus & "'"
                    End If
                    If Template.PlantillaPadre <> final.PlantillaPadre Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " PlantillaPadre = " & Template.PlantillaPadre
                        Else
                            strSQL = strSQL & " AND PlantillaPadre = " & Template.PlantillaPadre
                        End If
                    End If
                    If Template.Reporte.Trim.ToUpper <> final.Reporte.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Reporte = '" & Replace(Template.Reporte, "'", "''") & "'"
                        Else
                            strSQL = strSQL & " AND Reporte = '" & Replace(Template.Reporte, "'", "''") & "'"
                        End If
                    End If
                    If Template.Tipo_Doc <> final.Tipo_Doc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Tipo_Doc = " & CInt(Template.Tipo_Doc)
                        Else
                            strSQL = strSQL & " AND Tipo_Doc = " & CInt(Template.Tipo_Doc)
                        End If
                    End If
                    If Template.Ult_Acc <> final.Ult_Acc Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & " Ult_Acc = '" & Template.Ult_Acc & "'"
                        Else
                            strSQL = strSQL & String.Format(" AND Ult_Acc = '{0}'", Template.Ult_Acc)
                        End If
                    End If
                    If Template.Ult_Pasw.Trim.ToUpper <> final.Ult_Pasw.Trim.ToUpper Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & String.Format(" Ult_Pasw = '{0}'", Replace(Template.Ult_Pasw, "'", "''"))
                        Else
                            strSQL = strSQL & String.Format(" AND Ult_Pasw = '{0}'", Replace(Template.Ult_Pasw, "'", "''"))
                        End If
                    End If
                    If String.Compare(Template.Version, final.Version, True) <> 0 Then
                        If strSQL.Trim = String.Empty Then
                            strSQL = strSQL & String.Format(" Version = '{0}'", ModFunciones.sqlEscape(Template.Version))
                        Else
                            strSQL = strSQL & String.Format(" AND Version = '{0}'", ModFunciones.sqlEscape(Template.Version))
                        End If
                    End If
                    If strSQL.Trim <> String.Empty Then
                        strSQL = " WHERE " & strSQL
                    End If
                    strSQL = "SELECT Cve_Doc, Desc_Doc  FROM [TB_CONF_DOC] " & strSQL
                    dt = SqlHelper.ExecuteDatatable(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ReDim lista(-1)
                        For Each row In dt.Rows
                            ReDim Preserve lista(lista.Length)
                            ' Built with the parameterless constructor, so unlike FindBy no
                            ' further query runs per row.
                            lista(lista.Length - 1) = New CLS_CONF_DOC
                            lista(lista.Length - 1).Cve_Doc = CInt(row("Cve_Doc"))
                            lista(lista.Length - 1).Desc_Doc = row("Desc_Doc").ToString.Trim


                        Next
                        result = lista
                    End If
                Else
                    Console.WriteLine("No se identificó ningún criterio de búsqueda")
                End If
            Catch ex As Exception
                ' Rewraps the error as FindBy does, so only the method name and the message
                ' survive.
                Throw New Exception(String.Format("{0} - {1}", ex.TargetSite.Name, ex.Message))
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Returns key and description for every row of the table, with no Estatus or other filter,
        ''' as the DataTable SqlHelper produces.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim result As DataTable = Nothing

            Try
                Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT Cve_Doc, Desc_Doc  FROM [TB_CONF_DOC]", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                result = dt
            Catch ex As Exception
                ' The error text is written to the console and the same exception object is then
                ' rethrown. Throw ex restarts its stack trace at this method.
                Console.WriteLine("Error obteniendo la referencia simple" & ex.Message)
                Throw ex
            End Try
            Return result
        End Function
#End Region



    End Class
End Namespace
