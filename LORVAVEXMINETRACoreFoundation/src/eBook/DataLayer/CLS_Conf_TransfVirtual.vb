' Maps rows of CPR.CatConexionesVirtuales to and from one object that holds a virtual transfer
' connection: server, credentials, database, source table and key, file, port and provider
' details. The private load routines fill an instance from the first row a query returns. Insert
' and Update turn the current property values into SQL text, passing each text value through
' Funciones.sqlEscape, and run it against CONFIG.SystemConnectionString. findBy builds a WHERE
' clause from the properties that differ from a fresh instance, then loads one full object for
' each matching UserId. The two Oracle-named methods take their values as parameters instead of
' properties and run their statements at once.
Option Strict Off

Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Namespace eBOOK.DataLayer
    ''' <summary>
    ''' The properties are the state that load, the script builders and the finders share; UId stays
    ''' 0 until a load reads a row with a non-null UserID.
    ''' </summary>
    Public Class CLS_Conf_TransfVirtual
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Loads by the UserId column. If no row matches or the query fails, the object keeps its
        ''' defaults and no exception reaches the caller.
        ''' </summary>
        Public Sub New(ByVal id As Integer)
            load(id)
        End Sub
#Region "Properties"
        ''' <summary>
        ''' Only ProveedorBDVirtual uses this enum; the script builders persist the separate Integer
        ''' ProveedorBD instead.
        ''' </summary>
        Public Enum ProveedorBDV
            SQLSERVER = 0
            ORACLE = 1
        End Enum
        ''' <summary>
        ''' Matched against the UserID column, which load and GetUpdateScript use as the key; Delete
        ''' uses the Id column instead.
        ''' </summary>
        Public Property UId As Integer
        Public Property UseFile As Integer
        Public Property UCve_bloq As Integer
        Public Property UServidor As String = String.Empty
        Public Property UUsuario As String = String.Empty
        Public Property UPassword As String = String.Empty
        Public Property UDatabase As String = String.Empty
        Public Property UTableSchema As String = String.Empty
        Public Property UTable As String = String.Empty
        ''' <summary>
        ''' Stored in LlaveTablaOrigen; load also copies the same value into KeyColNames.
        ''' </summary>
        Public Property UKeyCol As String = String.Empty
        Public Property UTabEquiv As String = String.Empty
        Public Property UStoredProcedure As String = String.Empty
        Public Property UAvanceAct As Integer
        Public Property FileName As String
        Public Property WorkSheet As String
        ''' <summary>
        ''' Set only by load; no script builder writes it back.
        ''' </summary>
        Public Property KeyColNames As String()
        Public Property Protocolo As String
        Public Property Puerto As Integer
        Public Property Service_Name As String
        ''' <summary>
        ''' GetInsertScript writes this as an unquoted number and GetUpdateScript writes it as a
        ''' quoted literal.
        ''' </summary>
        Public Property ProveedorBD As Integer
        Public Property ProveedorBDVirtual As ProveedorBDV = ProveedorBDV.SQLSERVER
#End Region
#Region "Insert Script SQL SERVER"
        ''' <summary>
        ''' Builds the INSERT text but does not run it. Text values are escaped and wrapped in
        ''' single quotes, and numeric values are appended bare. The text has no trailing semicolon,
        ''' so Insert can append a second statement. Any exception is logged and rethrown as a plain
        ''' Exception that carries only the message.
        ''' </summary>
        Public Function GetInsertScript() As String
            Dim script As String = String.Empty
            Dim sb As New StringBuilder("INSERT INTO [CPR].[CatConexionesVirtuales]")
            Try
                ' Each value appended below must keep the position of its column in this list of
                ' 18. UId is not in the list, so UserID is left to the table.
                sb.Append("([cve_bloq],[Servidor],[Usuario],[Contra],[BaseDatos],[EsquemaTablaOrigen],[TablaOrigen],[LlaveTablaOrigen],[TablaEquivalente],[StoredProcedure],[AvanceCEDIS],[UseFile],[FileName],[WorkSheet],[Service_Name],[Protocolo],[Puerto],[ProveedorBD])VALUES(")
                sb.Append(UCve_bloq)
                sb.Append(",'")
                sb.Append(Funciones.sqlEscape(UServidor))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UUsuario))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UPassword))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UDatabase))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UTableSchema))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UTable))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UKeyCol))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UTabEquiv))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(UStoredProcedure))
                sb.Append("',")
                ' UAvanceAct fills the AvanceCEDIS column.
                sb.Append(UAvanceAct)
                sb.Append(",")
                sb.Append(UseFile)
                sb.Append(",'")
                sb.Append(Funciones.sqlEscape(FileName))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(WorkSheet))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(Service_Name))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(Protocolo))
                sb.Append("',")
                ' Puerto and ProveedorBD pass through CStr and the escape but stay unquoted, so a
                ' port of 1433 is emitted as ...',1433,2).
                sb.Append(Funciones.sqlEscape(CStr(Puerto)))
                sb.Append(",")
                sb.Append(Funciones.sqlEscape(CStr(ProveedorBD)))
                sb.Append(")"c)
                script = sb.ToString()
            Catch ex As Exception
                Dim msg As String = "Error al generar scriprt de Insert " + ex.Message
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
            Return script
        End Function

        ''' <summary>
        ''' Returns the new row's Id, read with SCOPE_IDENTITY after the INSERT, or -1 on any failure. A rethrow from
        ''' GetInsertScript is caught here too, so script errors also end as -1 and only reach the
        ''' console.
        ''' </summary>
        Public Function Insert() As Integer
            Try
                ' Both statements run in one batch, so SCOPE_IDENTITY sees the identity this
                ' INSERT just created. A script ending in ...) is sent as ...); SELECT
                ' CAST(SCOPE_IDENTITY() AS INT).
                Dim sql As String = GetInsertScript() & "; SELECT CAST(SCOPE_IDENTITY() AS INT)"
                Dim newId As Integer = SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)
                Return newId
            Catch ex As Exception
                Console.WriteLine("Error al insertar Configuracion de tabla" & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function
#End Region
#Region "UPDATE Script SQL SERVER"
        ''' <summary>
        ''' Builds the UPDATE text for the row whose UserID equals UId and rewrites every persisted
        ''' column from the current properties. An object built with New() and given only a UId
        ''' would overwrite the stored values with empty strings and zeros, so load the object
        ''' before changing it.
        ''' </summary>
        Public Function GetUpdateScript() As String
            Dim script As String = String.Empty
            Dim sb As New StringBuilder("UPDATE [CPR].[CatConexionesVirtuales] SET ")
            Try
                sb.Append("cve_bloq=")
                sb.Append(UCve_bloq)
                sb.Append(",[Servidor]='")
                sb.Append(Funciones.sqlEscape(UServidor))
                sb.Append("',[Usuario]='")
                sb.Append(Funciones.sqlEscape(UUsuario))
                sb.Append("',[Contra]='")
                sb.Append(Funciones.sqlEscape(UPassword))
                sb.Append("',[BaseDatos]='")
                sb.Append(Funciones.sqlEscape(UDatabase))
                sb.Append("',[EsquemaTablaOrigen]='")
                sb.Append(Funciones.sqlEscape(UTableSchema))
                sb.Append("',[TablaOrigen]='")
                sb.Append(Funciones.sqlEscape(UTable))
                sb.Append("',[LlaveTablaOrigen]='")
                sb.Append(Funciones.sqlEscape(UKeyCol))
                sb.Append("',[TablaEquivalente]='")
                sb.Append(Funciones.sqlEscape(UTabEquiv))
                sb.Append("',[StoredProcedure]='")
                sb.Append(Funciones.sqlEscape(UStoredProcedure))
                sb.Append("',[AvanceCEDIS]=")
                sb.Append(UAvanceAct)
                sb.Append(",[UseFile]=")
                sb.Append(UseFile)
                sb.Append(",[FileName]='")
                sb.Append(Funciones.sqlEscape(FileName))
                sb.Append("',[WorkSheet]='")
                sb.Append(Funciones.sqlEscape(WorkSheet))
                sb.Append("',[Service_Name]='")
                sb.Append(Funciones.sqlEscape(Service_Name))
                sb.Append("',[Protocolo]='")
                sb.Append(Funciones.sqlEscape(Protocolo))
                ' Unlike in GetInsertScript, Puerto and ProveedorBD are emitted quoted here, for
                ' example [Puerto]='1433'.
                sb.Append("',[Puerto]='")
                sb.Append(Funciones.sqlEscape(CStr(Puerto)))
                sb.Append("',[ProveedorBD]='")
                sb.Append(Funciones.sqlEscape(CStr(ProveedorBD)))
                ' One append closes the ProveedorBD literal and adds the key filter; the script
                ' ends with a semicolon.
                sb.Append("' WHERE [UserID]=")
                sb.Append(UId)
                sb.Append(";"c)
                script = sb.ToString()
            Catch ex As Exception
                Dim msg As String = "Error al generar scriprt de actualizacion " + ex.Message
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
            Return script
        End Function

        ''' <summary>
        ''' Runs GetUpdateScript through ExecuteScalar and returns that result unchanged. -1 means
        ''' an exception was caught, including one rethrown by the script builder.
        ''' </summary>
        Public Function Update() As Integer
            Try
                Dim sql As String = GetUpdateScript()
                Dim result As Integer = SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)
                Return result
            Catch ex As Exception
                Console.WriteLine("Error al actualizar Configuracion de tabla" & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function
#End Region

#Region "Load"
        ''' <summary>
        ''' Private; New(id) calls it. Selects the row by UserId.
        ''' </summary>
        Private Sub load(ByVal id As Integer)
            Dim queryOneIntegrante As String = "SELECT * FROM CPR.CatConexionesVirtuales a WHERE a.UserId=" & CStr(id)
            Me.load(id, queryOneIntegrante)
        End Sub
        ''' <summary>
        ''' Selects by cve_bloq. If several rows share the book key, load keeps only the first row
        ''' the server returns, because the query has no ORDER BY.
        ''' </summary>
        Private Sub loadByBook(ByVal bookId As Integer)
            Dim queryByBookId As String = "SELECT * FROM CPR.CatConexionesVirtuales a WHERE a.cve_bloq=" & CStr(bookId)
            Me.load(bookId, queryByBookId)
        End Sub
        ''' <summary>
        ''' The id argument is not read; the sql text alone chooses the rows. Only Rows(0) is
        ''' copied. When nothing matches, the properties keep their earlier values. Any failure,
        ''' such as a missing column, goes to the console and leaves the object filled up to the
        ''' failing step.
        ''' </summary>
        Private Sub load(ByVal id As Integer, ByVal sql As String)

            Try
                Dim dtConf As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
                Dim hasRows As Boolean = (Not dtConf Is Nothing AndAlso dtConf.Rows.Count > 0)
                If hasRows Then
                    ' Nullable integer columns are checked with IsDBNull before CInt, because CInt
                    ' throws on DBNull. A null leaves the property unchanged.
                    Dim hasUserID As Boolean = Not IsDBNull(dtConf.Rows(0)("UserID"))
                    If hasUserID Then
                        UId = CInt(dtConf.Rows(0)("UserID"))
                    End If
                    Dim hasBookId As Boolean = Not IsDBNull(dtConf.Rows(0)("cve_bloq"))
                    If hasBookId Then
                        UCve_bloq = CInt(dtConf.Rows(0)("cve_bloq"))
                    End If
                    ' These text columns skip the null check because DBNull.ToString() returns an
                    ' empty string, so a null becomes String.Empty after Trim.
                    UServidor = dtConf.Rows(0)("Servidor").ToString().Trim()
                    UUsuario = dtConf.Rows(0)("Usuario").ToString().Trim()
                    UPassword = dtConf.Rows(0)("Contra").ToString().Trim()
                    UDatabase = dtConf.Rows(0)("BaseDatos").ToString().Trim()
                    UTableSchema = dtConf.Rows(0)("EsquemaTablaOrigen").ToString().Trim()
                    UTable = dtConf.Rows(0)("TablaOrigen").ToString().Trim()
                    UKeyCol = dtConf.Rows(0)("LlaveTablaOrigen").ToString().Trim()
                    UTabEquiv = dtConf.Rows(0)("TablaEquivalente").ToString().Trim()
                    UStoredProcedure = dtConf.Rows(0)("StoredProcedure").ToString().Trim()

                    Dim hasAvanceCEDIS As Boolean = Not IsDBNull(dtConf.Rows(0)("AvanceCEDIS"))
                    If hasAvanceCEDIS Then
                        UAvanceAct = CInt(dtConf.Rows(0)("AvanceCEDIS"))
                    End If
                    ' With Option Strict Off, the Object cell value is converted to Integer
                    ' implicitly here and for Puerto below; non-numeric content throws into the
                    ' catch.
                    Dim useFileIsNull As Boolean = IsDBNull(dtConf.Rows(0)("UseFile"))
                    If useFileIsNull Then
                        UseFile = 0
                    Else
                        UseFile = dtConf.Rows(0)("UseFile")
                    End If
                    Dim filenameIsNull As Boolean = IsDBNull(dtConf.Rows(0)("FileName"))
                    If filenameIsNull Then
                        FileName = String.Empty
                    Else
                        FileName = dtConf.Rows(0)("FileName").ToString().Trim()
                    End If
                    Dim worksheetIsNull As Boolean = IsDBNull(dtConf.Rows(0)("WorkSheet"))
                    If worksheetIsNull Then
                        WorkSheet = String.Empty
                    Else
                        WorkSheet = dtConf.Rows(0)("WorkSheet").ToString().Trim()
                    End If
                    ' New String(n) {} has upper bound n, so 3 rows give 4 slots. The loop fills
                    ' indexes 0 to 2, each with Rows(0)'s key column, and index 3 stays Nothing.
                    KeyColNames = New String(dtConf.Rows.Count) {}
                    For i As Integer = 1 To dtConf.Rows.Count
                        KeyColNames(i - 1) = dtConf.Rows(0)("LlaveTablaOrigen").ToString().Trim()
                    Next
                    Dim protocoloIsNull As Boolean = IsDBNull(dtConf.Rows(0)("Protocolo"))
                    If protocoloIsNull Then
                        Protocolo = String.Empty
                    Else
                        ' Protocolo and Service_Name are kept untrimmed, unlike the other text
                        ' columns.
                        Protocolo = dtConf.Rows(0)("Protocolo").ToString()
                    End If
                    Dim puertoIsNull As Boolean = IsDBNull(dtConf.Rows(0)("Puerto"))
                    If puertoIsNull Then
                        Puerto = 0
                    Else
                        Puerto = dtConf.Rows(0)("Puerto")
                    End If
                    Dim service_nameIsNull As Boolean = IsDBNull(dtConf.Rows(0)("Service_Name"))
                    If service_nameIsNull Then
                        Service_Name = String.Empty
                    Else
                        Service_Name = dtConf.Rows(0)("Service_Name").ToString()
                    End If
                    Dim proveedorBDIsNull As Boolean = IsDBNull(dtConf.Rows(0)("ProveedorBD"))
                    If proveedorBDIsNull Then
                        ProveedorBD = 0
                    Else
                        ' The value goes through ToString before CInt, so a numeric column and a
                        ' numeric-text column both convert.
                        ProveedorBD = CInt(dtConf.Rows(0)("ProveedorBD").ToString())
                    End If

                End If
            Catch ex As Exception
                Console.WriteLine("Error al cargar Configuración tablas SQL Server" & ex.TargetSite.Name & " - " & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Selects by the tabla_vir column, which no property maps, and returns the raw DataTable
        ''' of every matching row, or Nothing when no row matches. There is no Try here, so query
        ''' errors reach the caller.
        ''' </summary>
        Public Function getConf_VirtualFromProcedure(ByVal Procedure As String) As DataTable
            Dim querySQLserver As String = String.Empty
            querySQLserver += "SELECT [Id],[UserID],"
            querySQLserver += "[cve_bloq],[Servidor],"
            querySQLserver += "[Usuario],[Contra],[BaseDatos],"
            querySQLserver += "[EsquemaTablaOrigen],[TablaOrigen],"
            querySQLserver += "[LlaveTablaOrigen],[TablaEquivalente],"
            querySQLserver += "[StoredProcedure],[AvanceCEDIS],"
            querySQLserver += "[UseFile],[FileName],[WorkSheet],"
            querySQLserver += "[Service_Name],[Protocolo],[Puerto],[ProveedorBD]"
            querySQLserver += " FROM [CPR].[CatConexionesVirtuales]"
            querySQLserver = querySQLserver & " WHERE [tabla_vir]='" & Funciones.sqlEscape(Procedure) & "';"
            Dim dtConf As DataTable = SqlHelper.ExecuteDatatable(querySQLserver, CONFIG.SystemConnectionString)
            Dim hasRows As Boolean = Not dtConf Is Nothing AndAlso dtConf.Rows.Count > 0
            If hasRows Then
                Return dtConf
            Else
                Return Nothing
            End If

        End Function
        ''' <summary>
        ''' Despite its name, this runs the INSERT at once and sets no return value. The values come
        ''' from the parameters, not from the object's properties. All are quoted except
        ''' m_ProveedorBD, which is appended bare, and the statement is built positionally against
        ''' the column list.
        ''' </summary>
        Public Function GetInsertScriptOracle(ByVal m_uservidor As String, ByVal m_uusuario As String,
                                              ByVal m_upassword As String, ByVal m_udatabase As String,
                                              ByVal m_ustoredprocedure As String, ByVal m_Service_Name As String,
                                              ByVal m_Protocolo As String, ByVal m_Puerto As String, ByVal m_ProveedorBD As String)
            Dim sb As New StringBuilder("INSERT INTO [CPR].[CatConexionesVirtuales]([cve_bloq],[Servidor],[Usuario],[Contra],[BaseDatos],[StoredProcedure],[Service_Name],[Protocolo],[Puerto],[ProveedorBD])VALUES(")
            Try
                sb.Append("'")
                sb.Append(Funciones.sqlEscape(m_uservidor))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_uusuario))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_upassword))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_udatabase))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_ustoredprocedure))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_Service_Name))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_Protocolo))
                sb.Append("','")
                sb.Append(Funciones.sqlEscape(m_Puerto))
                sb.Append("',")
                sb.Append(Funciones.sqlEscape(m_ProveedorBD))
                sb.Append(")"c)
                SqlHelper.ExecuteNonQuery(sb.ToString(), CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim msg As String = "Error al generar scriprt de Insert " + ex.Message
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Also runs its statement at once. The WHERE clause matches tabla_vir against the
        ''' stored-procedure argument and Id against ID, so m_ustoredprocedure both sets
        ''' StoredProcedure and helps pick the row.
        ''' </summary>
        Public Function GetUpdateScriptOracle(ByVal m_uservidor As String, ByVal m_uusuario As String,
                                              ByVal m_upassword As String, ByVal m_udatabase As String,
                                              ByVal m_ustoredprocedure As String, ByVal m_Service_Name As String,
                                              ByVal m_Protocolo As String, ByVal m_Puerto As String, ByVal m_ProveedorBD As String, ByVal ID As Integer)
            Dim sb As New StringBuilder("UPDATE [CPR].[CatConexionesVirtuales]")
            Try
                sb.Append("SET [Servidor]='")
                sb.Append(Funciones.sqlEscape(m_uservidor))
                sb.Append("',[Usuario]='")
                sb.Append(Funciones.sqlEscape(m_uusuario))
                sb.Append("',[Contra]='")
                sb.Append(Funciones.sqlEscape(m_upassword))
                sb.Append("',[BaseDatos]='")
                sb.Append(Funciones.sqlEscape(m_udatabase))
                sb.Append("',[StoredProcedure]='")
                sb.Append(Funciones.sqlEscape(m_ustoredprocedure))
                sb.Append("',[Service_Name]='")
                sb.Append(Funciones.sqlEscape(m_Service_Name))
                sb.Append("',[Protocolo]='")
                sb.Append(Funciones.sqlEscape(m_Protocolo))
                sb.Append("',[Puerto]='")
                sb.Append(Funciones.sqlEscape(m_Puerto))
                sb.Append("',[ProveedorBD]='")
                sb.Append(Funciones.sqlEscape(m_ProveedorBD))
                ' Procedure P with ID 7 appends 'Where tabla_vir = 'P' and Id= 7; the leading
                ' quote closes the ProveedorBD literal.
                sb.Append(String.Format("'Where tabla_vir = '{0}' and Id= {1} ", Funciones.sqlEscape(m_ustoredprocedure), ID))
                SqlHelper.ExecuteNonQuery(sb.ToString(), CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim msg As String = "Error al generar scriprt de Insert " + ex.Message
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Deletes by the Id column, not by UserId. Returns the rows deleted on success and -1 on
        ''' any failure.
        ''' </summary>
        Public Function Delete(ByVal ID As Integer) As Integer
            Try
                Dim sql As String = "DELETE FROM [CPR].[CatConexionesVirtuales] WHERE id=" & CStr(ID)
                Dim result As Integer = SqlHelper.ExecuteNonQuery(sql, CONFIG.SystemConnectionString)
                Return result
            Catch ex As Exception
                Console.WriteLine("Error al actualizar Configuracion de tabla" & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function
#End Region

#Region "Find, FindAll"
        ''' <summary>
        ''' Returns a new instance even when no row has cve_bloq = bookId. In that case UId stays 0,
        ''' which callers can test.
        ''' </summary>
        Public Shared Function getObjectFromBookId(ByVal bookId As Integer) As CLS_Conf_TransfVirtual
            Dim conf As New CLS_Conf_TransfVirtual
            conf.loadByBook(bookId)
            Return conf
        End Function

        ''' <summary>
        ''' Works as query-by-example: only properties that differ from a fresh instance become
        ''' conditions, so a filter on 0 or an empty string cannot be expressed. Returns Nothing
        ''' when Conf is Nothing, when nothing matches, or when the query or a per-row load throws.
        ''' </summary>
        Public Shared Function findBy(ByVal Conf As CLS_Conf_TransfVirtual) As CLS_Conf_TransfVirtual()
            Dim reval As CLS_Conf_TransfVirtual() = Nothing
            Dim sqlAND As String = String.Empty

            Try
                If Not Conf Is Nothing Then
                    ' This fresh instance supplies the defaults to compare against. Changing a
                    ' property initializer therefore changes which values count as unset.
                    Dim confEmpty As New CLS_Conf_TransfVirtual

                    ' Both branches of each check append the same text. The order of the checks
                    ' sets the order of the conditions, not the result.
                    If Conf.UAvanceAct <> confEmpty.UAvanceAct Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND UAvanceAct=" & CStr(Conf.UAvanceAct)
                        Else
                            sqlAND += " AND UAvanceAct=" & CStr(Conf.UAvanceAct)
                        End If
                    End If
                    If Conf.UCve_bloq <> confEmpty.UCve_bloq Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND cve_bloq=" & CStr(Conf.UCve_bloq)
                        Else
                            sqlAND += " AND cve_bloq=" & CStr(Conf.UCve_bloq)
                        End If
                    End If

                    If Conf.UDatabase <> confEmpty.UDatabase Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND BaseDatos='" & Funciones.sqlEscape(Conf.UDatabase) & "'"
                        Else
                            sqlAND += " AND BaseDatos='" & Funciones.sqlEscape(Conf.UDatabase) & "'"
                        End If
                    End If

                    If Conf.UId <> confEmpty.UId Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND UserId=" & CStr(Conf.UId)
                        Else
                            sqlAND += " AND UserId=" & CStr(Conf.UId)
                        End If
                    End If

                    If Conf.UKeyCol <> confEmpty.UKeyCol Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND LlaveTablaOrigen='" & Funciones.sqlEscape(Conf.UKeyCol) & "'"
                        Else
                            sqlAND += " AND LlaveTablaOrigen='" & Funciones.sqlEscape(Conf.UKeyCol) & "'"
                        End If
                    End If

                    If Conf.UPassword <> confEmpty.UPassword Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Contra='" & Funciones.sqlEscape(Conf.UPassword) & "'"
                        Else
                            sqlAND += " AND Contra='" & Funciones.sqlEscape(Conf.UPassword) & "'"
                        End If
                    End If

                    If Conf.UServidor <> confEmpty.UServidor Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Servidor='" & Funciones.sqlEscape(Conf.UServidor) & "'"
                        Else
                            sqlAND += " AND Servidor='" & Funciones.sqlEscape(Conf.UServidor) & "'"
                        End If
                    End If

                    If Conf.UStoredProcedure <> confEmpty.UStoredProcedure Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND StoredProcedure='" & Funciones.sqlEscape(Conf.UStoredProcedure) & "'"
                        Else
                            sqlAND += " AND StoredProcedure='" & Funciones.sqlEscape(Conf.UStoredProcedure) & "'"
                        End If
                    End If

                    If Conf.UTabEquiv <> confEmpty.UTabEquiv Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND TablaEquivalente='" & Funciones.sqlEscape(Conf.UTabEquiv) & "'"
                        Else
                            sqlAND += " AND TablaEquivalente='" & Funciones.sqlEscape(Conf.UTabEquiv) & "'"
                        End If
                    End If

                    If Conf.UTable <> confEmpty.UTable Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND TablaOrigen='" & Funciones.sqlEscape(Conf.UTable) & "'"
                        Else
                            sqlAND += " AND TablaOrigen='" & Funciones.sqlEscape(Conf.UTable) & "'"
                        End If
                    End If

                    If Conf.UTableSchema <> confEmpty.UTableSchema Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND EsquemaTablaOrigen='" & Funciones.sqlEscape(Conf.UTableSchema) & "'"
                        Else
                            sqlAND += " AND EsquemaTablaOrigen='" & Funciones.sqlEscape(Conf.UTableSchema) & "'"
                        End If
                    End If

                    If Conf.UUsuario <> confEmpty.UUsuario Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Usuario='" & Funciones.sqlEscape(Conf.UUsuario) & "'"
                        Else
                            sqlAND += " AND Usuario='" & Funciones.sqlEscape(Conf.UUsuario) & "'"
                        End If
                    End If
                    ' Protocolo has no initializer, so its default is Nothing. VB string
                    ' comparison treats Nothing and "" as equal, so an empty Protocolo adds no
                    ' condition either.
                    If Conf.Protocolo <> confEmpty.Protocolo Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Protocolo='" & Funciones.sqlEscape(Conf.Protocolo) & "'"
                        Else
                            sqlAND += " AND Protocolo='" & Funciones.sqlEscape(Conf.Protocolo) & "'"
                        End If
                    End If
                    ' A port of 0 equals the Integer default and is never used as a filter.
                    If Conf.Puerto <> confEmpty.Puerto Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Puerto=" & CStr(Conf.Puerto)
                        Else
                            sqlAND += " AND Puerto=" & CStr(Conf.Puerto)
                        End If
                    End If
                    If Conf.Service_Name <> confEmpty.Service_Name Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND Service_Name='" & Funciones.sqlEscape(Conf.Service_Name) & "'"
                        Else
                            sqlAND += " AND Service_Name='" & Funciones.sqlEscape(Conf.Service_Name) & "'"
                        End If
                    End If
                    If Conf.ProveedorBD <> confEmpty.ProveedorBD Then
                        If sqlAND.Trim() = String.Empty Then
                            sqlAND += " AND ProveedorBD=" & CStr(Conf.ProveedorBD)
                        Else
                            sqlAND += " AND ProveedorBD=" & CStr(Conf.ProveedorBD)
                        End If
                    End If


                    ' WHERE 1 = 1 lets every condition start with AND. UCve_bloq = 5 and UDatabase
                    ' = "Ventas" give SELECT * FROM CPR.CatConexionesVirtuales  WHERE 1 = 1 AND
                    ' cve_bloq=5 AND BaseDatos='Ventas' order by cve_bloq;. With no filters, every
                    ' row is selected.
                    If sqlAND.Trim() <> String.Empty Then
                        sqlAND = " WHERE 1 = 1" + sqlAND
                    End If

                    Dim sqlString As String = "SELECT * FROM CPR.CatConexionesVirtuales " + sqlAND + " order by cve_bloq;"

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlString, CONFIG.SystemConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ' confs(-1) starts as an empty array. ReDim Preserve grows it by one slot
                        ' per row and keeps the cve_bloq order of the query.
                        Dim confs(-1) As CLS_Conf_TransfVirtual
                        For Each row As DataRow In dt.Rows
                            ReDim Preserve confs(confs.Length)
                            ' Each match is reloaded through New(id), which costs one more query
                            ' per row. A null UserId makes CInt throw; the catch then runs before
                            ' reval is assigned, so Nothing is returned.
                            confs(confs.Length - 1) = New CLS_Conf_TransfVirtual(CInt(row("UserId")))
                        Next
                        reval = confs
                    End If
                Else
                    Console.WriteLine("No hay registros que cumplan")
                End If

            Catch ex As Exception
                Console.WriteLine("Error al buscar Configuracion de tablas" & ex.TargetSite.Name & " - " & ex.Message)
            End Try

            Return reval
        End Function
#End Region
    End Class
End Namespace
