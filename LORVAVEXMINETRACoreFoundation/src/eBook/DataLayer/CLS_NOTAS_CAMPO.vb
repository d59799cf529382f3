Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Namespace eBook.DataLayer

    ''' <summary>
    ''' Maps one row of proc_mun300.et_notas_campo. The Id constructor fills the fields from the
    ''' database. Insert, Update and Delete each send one SQL batch and return a row id, or -1 when
    ''' an exception is caught. findBy turns the non-default properties of a sample object into a
    ''' filter, then loads each match with its own query.
    ''' </summary>
    Public Class CLS_NOTAS_CAMPO

#Region "Variables"

        Private _Id As Integer

        Private _Cve_Bloq As Integer

        Private _Num_Doc As Integer

        Private _Campo As String = String.Empty

        ''' <summary>
        ''' For a Char, Nothing is Chr(0). findBy treats this default value as "no filter" for
        ''' tipo_sec.
        ''' </summary>
        Private _Tipo_Sec As Char = Nothing

        Private _Renglon As Integer

        Private _Nota As String = String.Empty

#End Region

#Region "Constructor Methods"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' LoadInfo rethrows any error, so construction fails with it. If no row has this id, no
        ''' field is set and Id stays 0 rather than the requested value.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            MyBase.New()
            Me.LoadInfo(Id)
        End Sub

#End Region

#Region "Properties"

        Public Property Id() As Integer
            Get
                Return _Id
            End Get

            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property Cve_Bloq() As Integer
            Get
                Return _Cve_Bloq
            End Get

            Set(ByVal Value As Integer)
                _Cve_Bloq = Value
            End Set
        End Property

        Public Property Num_Doc() As Integer
            Get
                Return _Num_Doc
            End Get

            Set(ByVal Value As Integer)
                _Num_Doc = Value
            End Set
        End Property

        Public Property Campo() As String
            Get
                Return _Campo
            End Get

            Set(ByVal Value As String)
                _Campo = Value
            End Set
        End Property

        Public Property Tipo_Sec() As Char
            Get
                Return _Tipo_Sec
            End Get

            Set(ByVal Value As Char)
                _Tipo_Sec = Value
            End Set
        End Property

        Public Property Renglon() As Integer
            Get
                Return _Renglon
            End Get

            Set(ByVal Value As Integer)
                _Renglon = Value
            End Set
        End Property

        Public Property Nota() As String
            Get
                Return _Nota
            End Get

            Set(ByVal Value As String)
                _Nota = Value
            End Set
        End Property

#End Region

#Region "Instance Methods"

        ''' <summary>
        ''' Id is not sent; the table assigns it. The trailing select scope_identity() runs in the
        ''' same batch, so the scalar returned is the id of the row just inserted. That value is
        ''' returned, not stored in _Id, so the caller must assign it before calling Update or
        ''' Delete on this object. Any exception gives -1.
        ''' </summary>
        Public Function Insert() As Integer
            Try

                Dim sql As String = "insert into proc_mun300.et_notas_campo(cve_bloq,num_doc,campo,tipo_sec,renglon,nota) values(" & _Cve_Bloq & "," & Num_Doc & ",'" & Funciones.sqlEscape(_Campo) & "','" & _Tipo_Sec & "'," & _Renglon & ",'" & Funciones.sqlEscape(_Nota) & "'); select scope_identity()"
                Return CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
            Catch ex As Exception
                Console.WriteLine("Insert : " & ex.TargetSite.Name & " : " & ex.Message)
                Return -1
            End Try
        End Function

        Public Function Update() As Integer
            Try

                Dim sql As String = "update proc_mun300.et_notas_campo set renglon=" & _Renglon & ",nota='" & Funciones.sqlEscape(_Nota) & "' where id = " & _Id & "; if @@rowcount > 0 select " & _Id
                Return CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
            Catch ex As Exception
                Console.WriteLine("Update : " & ex.TargetSite.Name & " : " & ex.Message)
                Return -1
            End Try
        End Function

        Public Function Delete() As Integer
            Try

                Dim sql As String = "delete from proc_mun300.et_notas_campo where id = " & _Id & "; if @@rowcount > 0 select " & _Id
                Return CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
            Catch ex As Exception
                Console.WriteLine("Delete : " & ex.TargetSite.Name & " : " & ex.Message)
                Return -1
            End Try
        End Function

#End Region

#Region "Class Methods"

        ''' <summary>
        ''' Reads only the first row returned for the id. Integer columns are guarded with IsDBNull,
        ''' so a null leaves the field at its current value. Text columns go through ToString, which
        ''' turns DBNull into an empty string, and are trimmed. Unlike the instance methods, errors
        ''' are logged and then rethrown to the caller.
        ''' </summary>
        Private Sub LoadInfo(ByVal Id As Integer)
            Try

                Dim sql As String = "select * from proc_mun300.et_notas_campo where id = " & Id
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    If Not IsDBNull(dt.Rows(0)("id")) Then Me._Id = CInt(dt.Rows(0)("id"))
                    If Not IsDBNull(dt.Rows(0)("cve_bloq")) Then Me._Cve_Bloq = CInt(dt.Rows(0)("cve_bloq"))
                    If Not IsDBNull(dt.Rows(0)("num_doc")) Then Me._Num_Doc = CInt(dt.Rows(0)("num_doc"))
                    Me._Campo = dt.Rows(0)("campo").ToString.Trim
                    ' CChar keeps the first character of the trimmed text. For example, "AB"
                    ' becomes "A".
                    Me._Tipo_Sec = CChar(dt.Rows(0)("tipo_sec").ToString.Trim)
                    If Not IsDBNull(dt.Rows(0)("renglon")) Then Me._Renglon = CInt(dt.Rows(0)("renglon"))
                    Me._Nota = dt.Rows(0)("nota").ToString.Trim
                End If

            Catch ex As Exception
                Console.WriteLine("LoadInfo : " & ex.TargetSite.Name & " : " & ex.Message)
                Throw
            End Try
        End Sub

#End Region

#Region "Shared Methods"

        ''' <summary>
        ''' Each property is compared with a new default instance, and every one that differs adds a
        ''' condition. Conditions are joined with " and " in a fixed order: campo, cve_bloq, id,
        ''' nota, num_doc, renglon, tipo_sec. So a value equal to its default, such as Cve_Bloq = 0
        ''' or an empty Nota, cannot be searched for. Example: Cve_Bloq = 5 and Nota = "x'y" produce
        ''' " where cve_bloq = 5 and nota like '%x''y%'". An all-default sample adds no where clause
        ''' and so matches every row. The result is Nothing for a Nothing argument, for no matches,
        ''' or for a caught error.
        ''' </summary>
        Public Shared Function findBy(ByVal NotaCampo As CLS_NOTAS_CAMPO) As CLS_NOTAS_CAMPO()

            Dim FindByResult() As CLS_NOTAS_CAMPO = Nothing

            Try
                Dim sql As String

                Dim Conditions As String = String.Empty
                If NotaCampo IsNot Nothing Then

                    ' Objeto con los valores por defecto
                    Dim Default_Sql As New CLS_NOTAS_CAMPO

                    ' Solo si la columna campo tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Campo.Trim.ToUpper <> Default_Sql.Campo.Trim.ToUpper Then
                        ' Campo is trimmed and upper-cased before the comparison, so a value of
                        ' only spaces counts as no filter. Nota is compared as is, so " " still
                        ' adds nota like '% %'.
                        If Conditions.Trim = String.Empty Then
                            ' Single quotes are doubled so they stay inside the SQL literal. The
                            ' surrounding % signs make this a substring match.
                            Conditions = Conditions & "et_notas_campo.campo like '%" & NotaCampo.Campo.Replace("'", "''") & "%'"
                        Else
                            Conditions = Conditions & " and et_notas_campo.campo like '%" & NotaCampo.Campo.Replace("'", "''") & "%'"
                        End If
                    End If

                    ' Solo si la columna cve_bloq tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Cve_Bloq <> Default_Sql.Cve_Bloq Then
                        If Conditions.Trim = String.Empty Then
                            Conditions = Conditions & "cve_bloq = " & NotaCampo.Cve_Bloq
                        Else
                            Conditions = Conditions & " and cve_bloq = " & NotaCampo.Cve_Bloq
                        End If
                    End If

                    ' Solo si la columna id tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Id <> Default_Sql.Id Then
                        If Conditions.Trim = String.Empty Then
                            Conditions = Conditions & "id = " & NotaCampo.Id
                        Else
                            Conditions = Conditions & " and id = " & NotaCampo.Id
                        End If
                    End If

                    ' Solo si la columna nota tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Nota <> Default_Sql.Nota Then
                        If Conditions.Trim = String.Empty Then
                            Conditions = Conditions & "nota like '%" & NotaCampo.Nota.Replace("'", "''") & "%'"
                        Else
                            Conditions = Conditions & " and nota like '%" & NotaCampo.Nota.Replace("'", "''") & "%'"
                        End If
                    End If

                    ' Solo si la columna num_doc tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Num_Doc <> Default_Sql.Num_Doc Then
                        If Conditions.Trim = String.Empty Then
                            Conditions = Conditions & "num_doc = " & NotaCampo.Num_Doc
                        Else
                            Conditions = Conditions & " and num_doc = " & NotaCampo.Num_Doc
                        End If
                    End If

                    ' Solo si la columna renglon tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Renglon <> Default_Sql.Renglon Then
                        If Conditions.Trim = String.Empty Then
                            Conditions = Conditions & "renglon = " & NotaCampo.Renglon
                        Else
                            Conditions = Conditions & " and renglon = " & NotaCampo.Renglon
                        End If
                    End If

                    ' Solo si la columna tipo_sec tiene un valor, lo utilizamos en la busqueda
                    If NotaCampo.Tipo_Sec <> Default_Sql.Tipo_Sec Then
                        If Conditions.Trim = String.Empty Then
                            ' tipo_sec is matched as a prefix, with % only after the character.
                            Conditions = Conditions & "tipo_sec like '" & NotaCampo.Tipo_Sec & "%'"
                        Else
                            Conditions = Conditions & " and tipo_sec like '" & NotaCampo.Tipo_Sec & "%'"
                        End If
                    End If


                    ' Asignamos la clausula de busqueda
                    If Conditions.Trim <> String.Empty Then
                        ' The where keyword is added only when at least one condition was built.
                        Conditions = " where " & Conditions
                    End If

                    ' Only ids are selected here; the full row for each id is loaded later by the
                    ' Id constructor.
                    sql = "select id from proc_mun300.et_notas_campo" & Conditions
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                        ' Dimension -1 creates an empty array. Each ReDim Preserve grows it by
                        ' one, so three rows take it from length 0 to 1 to 2 to 3.
                        Dim Results(-1) As CLS_NOTAS_CAMPO

                        For Each dataRow As DataRow In dt.Rows
                            ReDim Preserve Results(Results.Length)
                            ' Each element runs its own select through LoadInfo. If any load
                            ' throws, the catch below runs before FindByResult is assigned, and
                            ' Nothing is returned.
                            Results(Results.Length - 1) = New CLS_NOTAS_CAMPO(CInt(dataRow("id")))
                        Next

                        FindByResult = Results

                    End If
                Else
                    ' No query is run in this case, and Nothing is returned.
                    Console.WriteLine("findBy: Debe enviar un objeto tipo CLS_NOTAS_CAMPO")
                End If

            Catch ex As Exception
                ' The error is only logged here, so the caller sees Nothing, the same result as no
                ' matches.
                Console.WriteLine("findBy : " & ex.TargetSite.Name & " : " & ex.Message)
            End Try

            Return FindByResult
        End Function

#End Region

    End Class

End Namespace
