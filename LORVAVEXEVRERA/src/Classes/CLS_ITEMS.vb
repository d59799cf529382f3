' Maps rows of the CFG_MENU table, a tree of menu items linked through IDPADRE00, to an object
' whose instance methods build SQL text from its fields and write it, while shared methods read
' rows back as a DataTable or DataRow. Every statement in this class goes through SqlHelper with
' the connection string from [GLOBAL].CONFIG. Insert does not store the new identity in m_ID, so
' ID must be set before Update or the parameterless Deleted act on a row. Failures are shown in a
' MessageBox and replaced by a fallback return value instead of being rethrown.
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
Public Class CLS_ITEMS

    ''' <summary>
    ''' Row key used by Update's Where clause and by the parameterless Deleted.
    ''' </summary>
    Protected m_ID As Integer

    Protected OPCITEM00 As String
    Protected DESITEM00 As String

    Property ID As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            Me.m_ID = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the parent CFG_MENU row; rows whose IDPADRE00 equals X are the children of X, and
    ''' CFG_MENU_DOCS uses the same column to link documents to an item.
    ''' </summary>
    Protected IDPADRE00 As Integer
    Property Parent As Integer
        Get
            Return IDPADRE00
        End Get
        Set(ByVal value As Integer)
            IDPADRE00 = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in column CveItem01, the column GetItemByClave_ searches.
    ''' </summary>
    Public Property Clave As String

    Public Property Opcion As String
        Get
            Return OPCITEM00
        End Get
        Set(value As String)
            OPCITEM00 = value
        End Set
    End Property

    Public Property Descripcion As String
        Get
            Return DESITEM00
        End Get
        Set(ByVal value As String)
            DESITEM00 = value
        End Set
    End Property

    Public Property Activo As Boolean
    Public Property Acceso As Boolean
    Public Property Permiso As Integer
    Public Property Sistema As Integer

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal, e.g. it's becomes
    ''' it''s; Nothing becomes an empty string, giving ''.
    ''' </summary>
    Protected Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    Public Function Insert() As Integer
        Try

            ' No column list is given, so the values must follow the table's column order.
            ' Booleans become 1 or 0; e.g. Parent 3, Activo True, Acceso False, Permiso 2, Sistema
            ' 1 gives VALUES ( 3,'…','…','…',1,0,2,1). SCOPE_IDENTITY in the same batch returns
            ' the identity just generated, which ExecuteScalar yields as the first column of the
            ' first row.
            Dim Sql As String = "Insert Into CFG_MENU VALUES ( " & IDPADRE00.ToString() + ",'" _
                + EscapeSql(Clave) + "','" + EscapeSql(OPCITEM00) + "','" + EscapeSql(DESITEM00) _
                + "'," & IIf(Me.Activo, "1", "0") _
                & "," & IIf(Me.Acceso, "1", "0") _
                & "," & Me.Permiso.ToString _
                & "," & Me.Sistema.ToString _
                & ")" & "; SELECT SCOPE_IDENTITY()"

            Return CInt(SqlHelper.ExecuteScalar(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST))

        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every editable column of the row whose ID equals m_ID. Returns the affected row
    ''' count, which is 0 when no such row exists, and -1 when the update fails.
    ''' </summary>
    Public Function Update() As Integer
        Try
            ' Opcion goes to OPCITEM00 and Clave to CveItem01; the booleans are written as 1 or 0
            ' as in Insert.
            Dim Sql As String = "Update CFG_MENU Set IDPADRE00 = " & IDPADRE00.ToString() + ",CveItem01 = '" + EscapeSql(Clave) + "',OPCITEM00 = '" + EscapeSql(OPCITEM00) + "',DESITEM00 = '" + EscapeSql(DESITEM00) + "',Activo = " _
                    & IIf(Me.Activo, "1", "0") & "," & " Acceso = " & IIf(Me.Acceso, "1", "0") & "," & " Permiso = " & Me.Permiso.ToString & "," & " Sistema = " & Me.Sistema.ToString & " Where ID=" & m_ID & ";"
            Return SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al actualizar el registro " & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes the subtree rooted at the current m_ID.
    ''' </summary>
    Public Sub Deleted()
        Deleted(m_ID)
    End Sub
    Public Sub Deleted(ByVal Id As Integer)
        Try
            Me.EliminarRegistro(Id)
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first: each child is deleted before its parent. For item 5 with leaf children 8 and 9,
    ''' the order is the documents and row of 8, then those of 9, then row 5. Document rows are
    ''' deleted in the leaf branch only. An error in a child's call is reported inside that call, so
    ''' the loop goes on with the next child and the parent row is still deleted.
    ''' </summary>
    Private Sub EliminarRegistro(ByVal idItem As Integer)
        Try
            Dim Sql As String = "Select * From CFG_MENU Where IDPADRE00 = " & idItem.ToString & ";"
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        EliminarRegistro(dr!ID)
                    Next
                Else
                    Sql = "Delete From CFG_MENU_DOCS Where IDPADRE00 = " & idItem.ToString & ";"
                    SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
                End If
                Sql = "Delete From CFG_MENU Where ID = " & idItem.ToString & ";"
                SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al eliminar el registro " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Direct children of Id, sorted by OpcItem01; Nothing if the query throws.
    ''' </summary>
    Public Shared Function GetMenu_(ByVal Id As Integer) As DataTable
        Dim Sql As String
        Dim dtSt As DataTable
        Dim dt As DataTable = Nothing
        Try

            Sql = "Select * From CFG_MENU Where IDPADRE00 = " & Id.ToString & " Order By OpcItem01;"
            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt = dtSt

        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' First row whose CveItem01 matches, or Nothing when there is none. A Nothing argument makes
    ''' ToString throw, which is caught and also yields Nothing.
    ''' </summary>
    Public Shared Function GetItemByClave_(ByVal cClave As String) As DataRow
        Dim Sql As String
        Dim dtSt As DataTable
        Dim dr As DataRow = Nothing
        Try
            Sql = "Select * From CFG_MENU Where CveItem01 = '" & EscapeSql(cClave.ToString) & "';"
            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            If dtSt IsNot Nothing Then
                If dtSt.Rows.Count > 0 Then
                    dr = dtSt.Rows(0)
                Else
                    dr = Nothing
                End If
            Else
                dr = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return dr
    End Function

    Public Shared Function GetTiposArchivo_() As DataTable
        Dim dtSt As DataTable
        Dim dt As DataTable = Nothing
        Try

            dtSt = SqlHelper.ExecuteDatatable("Select * From UPD_TYPE_FILE Order By TipoArchDesc00;", [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt = dtSt

        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Trimmed TipoArchivo00 of the type, an empty string when no row matches, and Nothing when the
    ''' query throws.
    ''' </summary>
    Public Shared Function GetTipoArchivobyId_(ByVal idTipo As Integer) As String
        Dim sql As String
        Dim dtSt As DataTable
        Dim TipoArchivo As String = Nothing
        Try
            sql = "Select * From UPD_TYPE_FILE Where TipoArchId00 = " & CStr(idTipo) & ";"
            dtSt = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            If dtSt IsNot Nothing AndAlso dtSt.Rows.Count > 0 Then
                TipoArchivo = dtSt.Rows(0)("TipoArchivo00").ToString.Trim
            Else
                TipoArchivo = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return TipoArchivo
    End Function

    ''' <summary>
    ''' With includeFile the SQL becomes Select *,"Temp" = 0  From CFG_MENU Where ID = 4 …, adding a
    ''' constant column Temp holding 0 to each returned row.
    ''' </summary>
    Public Shared Function GetItemOptions_(ByVal Id As Integer, ByVal includeFile As Boolean) As DataTable
        Dim Sql As String
        Dim dtSt As DataTable
        Dim dt As DataTable = Nothing
        Try
            Sql = "Select *"
            If includeFile Then
                Sql += ",""Temp"" = 0 "
            End If
            Sql += " From CFG_MENU Where ID = " & Id.ToString & " Order By OpcItem01;"
            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt = dtSt
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try


        Return dt
    End Function

    ''' <summary>
    ''' Returns 0 both when the row is missing and on error. A Nothing table makes Rows throw, which
    ''' lands in the catch.
    ''' </summary>
    Public Shared Function GetPadre_(ByVal Id As Integer) As Integer
        Dim Sql As String
        Dim dtSt As DataTable
        Dim Result As Integer = 0
        Try
            Sql = "Select * From CFG_MENU Where ID = " & Id.ToString

            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            If dtSt.Rows.Count > 0 Then
                Result = dtSt.Rows(0)!IDPADRE00
            Else
                Result = 0
            End If

        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Every menu row, sorted by OpcItem01.
    ''' </summary>
    Public Shared Function GetMenu() As DataTable
        Dim dtSt As DataTable
        Dim dt As DataTable = Nothing
        Try
            dtSt = SqlHelper.ExecuteDatatable("Select * From CFG_MENU Order By OpcItem01;", [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt = dtSt
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return dt
    End Function
    Public Shared Function GetItemById_(ByVal id As String) As DataRow
        Dim Sql As String
        Dim dtSt As DataTable
        Dim dr As DataRow = Nothing

        Try
            ' NumberStyles.Integer accepts surrounding whitespace and a leading sign, so " 12 "
            ' parses to 12; text that is not a number throws FormatException, caught below, and
            ' the method returns Nothing. Only the parsed digits reach the SQL.
            Dim idValue As Integer = Integer.Parse(id, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
            Sql = "Select * From CFG_MENU Where ID =" & idValue.ToString(Globalization.CultureInfo.InvariantCulture) & ";"
            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)

            If dtSt IsNot Nothing Then
                If dtSt.Rows.Count > 0 Then
                    dr = dtSt.Rows(0)
                Else
                    dr = Nothing
                End If
            Else
                dr = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("Error al consultar la información " & ex.Message)
        End Try

        Return dr
    End Function

End Class
End Namespace
