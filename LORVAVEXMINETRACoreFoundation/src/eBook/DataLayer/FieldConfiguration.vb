Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient

Namespace eBOOK.DataLayer

    ''' <summary>
    ''' Plain data holder with three string properties and no behaviour of its own; all three
    ''' backing fields start as Nothing because none has an initializer.
    ''' </summary>
    Public Class CLS_HeaderDetailImportFieldConfiguration

        Public Property ConfigType() As [String]
            Get
                Return m_ConfigType
            End Get
            Set(value As [String])
                m_ConfigType = value
            End Set
        End Property
        Private m_ConfigType As [String]

        Public Property SourceField() As [String]
            Get
                Return m_SourceField
            End Get
            Set(value As [String])
                m_SourceField = value
            End Set
        End Property
        Private m_SourceField As [String]

        Public Property TargetField() As [String]
            Get
                Return m_TargetField
            End Get
            Set(value As [String])
                m_TargetField = value
            End Set
        End Property
        Private m_TargetField As [String]
    End Class

    ''' <summary>
    ''' Holds one row of the relation table, loaded by id in the constructor, and also acts as a
    ''' query-by-example filter for FindBy. Because FindBy treats any property equal to a fresh
    ''' instance's value as "not set", the default values here (0, String.Empty, Nothing, the enum's
    ''' zero value) are also what "no filter" means.
    ''' </summary>
    Public Class CLS_IDRELACIONAL

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property
        Private m_Id As Integer

        Public Property Tab_Ayuda() As [String]
            Get
                Return m_Tab_Ayuda
            End Get
            Set(value As [String])
                m_Tab_Ayuda = value
            End Set
        End Property
        ''' <summary>
        ''' Initialized to String.Empty rather than Nothing, so FindBy can call Trim on it even when
        ''' the caller never set it; the same holds for Campo_Ayuda, Tab_Bloq and Campo.
        ''' </summary>
        Private m_Tab_Ayuda As [String] = [String].Empty

        Public Property Campo_Ayuda() As [String]
            Get
                Return m_Campo_Ayuda
            End Get
            Set(value As [String])
                m_Campo_Ayuda = value
            End Set
        End Property
        Private m_Campo_Ayuda As [String] = [String].Empty

        Public Property Enc_DetAyuda() As Integer
            Get
                Return m_Enc_DetAyuda
            End Get
            Set(value As Integer)
                m_Enc_DetAyuda = value
            End Set
        End Property
        Private m_Enc_DetAyuda As Integer

        Public Property Tipo_Ayuda() As ModEnums.HelpType
            Get
                Return m_Tipo_Ayuda
            End Get
            Set(value As ModEnums.HelpType)
                m_Tipo_Ayuda = value
            End Set
        End Property
        Private m_Tipo_Ayuda As ModEnums.HelpType

        Public Property Cve_Bloq() As Integer
            Get
                Return m_Cve_Bloq
            End Get
            Set(value As Integer)
                m_Cve_Bloq = value
            End Set
        End Property
        Private m_Cve_Bloq As Integer

        Public Property Tab_Bloq() As [String]
            Get
                Return m_Tab_Bloq
            End Get
            Set(value As [String])
                m_Tab_Bloq = value
            End Set
        End Property
        Private m_Tab_Bloq As [String] = [String].Empty

        Public Property Num_Doc() As Integer
            Get
                Return m_Num_Doc
            End Get
            Set(value As Integer)
                m_Num_Doc = value
            End Set
        End Property
        Private m_Num_Doc As Integer

        Public Property TipoSec() As [String]
            Get
                Return m_TipoSec
            End Get
            Set(value As [String])
                m_TipoSec = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the other string fields this one starts as Nothing; FindBy still works because VB
        ''' string equality treats Nothing and "" as equal, so an unset TipoSec never reaches the
        ''' Replace call.
        ''' </summary>
        Private m_TipoSec As [String]

        Public Property Enc_Det() As Integer
            Get
                Return m_Enc_Det
            End Get
            Set(value As Integer)
                m_Enc_Det = value
            End Set
        End Property
        Private m_Enc_Det As Integer

        Public Property Campo() As [String]
            Get
                Return m_Campo
            End Get
            Set(value As [String])
                m_Campo = value
            End Set
        End Property
        Private m_Campo As [String] = [String].Empty

        Public Property Dato() As Integer
            Get
                Return m_Dato
            End Get
            Set(value As Integer)
                m_Dato = value
            End Set
        End Property
        Private m_Dato As Integer

        ''' <summary>
        ''' Leaves every field at its default, which is exactly the baseline FindBy compares
        ''' against.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Runs a database query immediately; if no row matches the id, the object keeps all
        ''' default values and no error is raised.
        ''' </summary>
        Public Sub New(Id As Integer)
            Me.Load(Id)
        End Sub

        ''' <summary>
        ''' Fills the backing fields from the first row returned for id. Only the first row is used
        ''' even if more match.
        ''' </summary>
        Private Sub Load(id As Integer)

            Try
                Dim dr As System.Data.DataRow
                Dim dt As System.Data.DataTable
                ' String.Format substitutes id as the format argument; id is an Integer, so only
                ' digits and a possible minus sign enter the query text.
                Dim strsql As String = [String].Format(p.a(112666797), id)

                dt = SqlHelper.ExecuteDatatable(strsql, [GLOBAL].CONFIG.SystemConnectionString)

                ' Guards against both a Nothing table and an empty one, so a missing record leaves
                ' the object untouched instead of failing on Rows(0).
                Dim Rdata As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0

                If Rdata Then

                    dr = dt.Rows(0)

                    ' Integer columns are checked with IsDBNull before CInt, because CInt on
                    ' DBNull throws; a null column leaves the field at 0.
                    If Not IsDBNull(dr(p.a(112643778))) Then
                        Me.m_Id = CInt(dr(p.a(112643778)))
                    End If

                    ' String columns skip the null check: DBNull.ToString returns an empty string,
                    ' so a null column becomes "" after Trim.
                    Me.m_Tab_Ayuda = dr(p.a(112666714)).ToString().Trim()
                    Me.m_Campo_Ayuda = dr(p.a(112666730)).ToString().Trim()

                    If Not IsDBNull(dr(p.a(112666744))) Then
                        Me.m_Enc_DetAyuda = CInt(dr(p.a(112666744)))
                    End If

                    ' The help type becomes Multiple only when the column is non-null and its
                    ' trimmed, upper-cased text equals one specific constant; a null column or any
                    ' other text yields Unique. FindBy writes the same constant back when
                    ' filtering on Multiple.
                    If Not IsDBNull(dr(p.a(112666645))) AndAlso dr(p.a(112666645)).ToString().Trim().ToUpper() = p.a(112632002) Then
                        Me.Tipo_Ayuda = ModEnums.HelpType.Multiple
                    Else
                        Me.Tipo_Ayuda = ModEnums.HelpType.Unique
                    End If

                    If Not IsDBNull(dr(p.a(112614993))) Then
                        Me.m_Cve_Bloq = CInt(dr(p.a(112614993)))
                    End If

                    Me.m_Tab_Bloq = dr(p.a(112666660)).ToString().Trim()

                    If Not IsDBNull(dr(p.a(112623990))) Then
                        Me.m_Num_Doc = CInt(dr(p.a(112623990)))
                    End If

                    Me.m_TipoSec = dr(p.a(112666677)).ToString().Trim()

                    If Not IsDBNull(dr(p.a(112667079))) Then
                        Me.m_Enc_Det = CInt(dr(p.a(112667079)))
                    End If

                    Me.m_Campo = dr(p.a(112695533)).ToString().Trim()

                    If Not IsDBNull(dr(p.a(112667081))) Then
                        Me.m_Dato = CInt(dr(p.a(112667081)))
                    End If
                End If
            Catch ex As Exception
                ' Logs to the console and rethrows, so callers still receive the exception; the
                ' same log-and-rethrow pattern is used in every method below.
                Console.WriteLine(p.a(112667102) & ex.Message)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' GUARDAR DATOS EN LA TABLA DE RELACION PARA EL DOCUMENTO
        ''' </summary>
        Public Shared Sub GUARDAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer)
            ' Declared outside the Try so the Finally block can close and dispose them even when
            ' opening the connection fails partway.
            Dim Cnx As SqlConnection = Nothing
            Dim Cmd As SqlCommand = Nothing

            Try
                Cnx = New SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
                Cnx.Open()
                Cmd = New SqlCommand()
                Cmd.Connection = Cnx
                Dim TimeOut As Integer = Cmd.Connection.ConnectionTimeout
                ' The command timeout is fixed at 99 seconds, independent of the connection
                ' timeout read on the line before.
                Cmd.CommandTimeout = 99
                Cmd.CommandText = p.a(112595869)
                ' CommandType.StoredProcedure makes CommandText be treated as a procedure name,
                ' with the two values bound as named parameters rather than concatenated into SQL.
                Cmd.CommandType = CommandType.StoredProcedure

                Cmd.Parameters.AddWithValue(p.a(112608900), CVE_BLOQ)
                ' ACTUALIZAR_ binds NUM_DOC under this same parameter name, so both procedures
                ' must declare it identically.
                Cmd.Parameters.AddWithValue(p.a(112667133), NUM_DOC)

                Cmd.ExecuteNonQuery()
            Catch ex As Exception
                Console.WriteLine(p.a(112667022) & ex.Message)
                Throw ex

            Finally
                ' Closing before disposing the command is harmless; Dispose on the connection
                ' afterwards is also safe to call on an already closed connection.
                If Cnx IsNot Nothing Then Cnx.Close()
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If Cnx IsNot Nothing Then Cnx.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Same connection, timeout and cleanup pattern as GUARDAR_, but calls a different stored
        ''' procedure and passes a third value, CVE_ENC.
        ''' </summary>
        Public Shared Sub ACTUALIZAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer, ByVal CVE_ENC As Integer)
            Dim Cnx As SqlConnection = Nothing
            Dim Cmd As SqlCommand = Nothing

            Try
                Cnx = New SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
                Cnx.Open()
                Cmd = New SqlCommand()
                Cmd.Connection = Cnx
                Dim TimeOut As Integer = Cmd.Connection.ConnectionTimeout
                Cmd.CommandTimeout = 99
                Cmd.CommandText = p.a(112595955)
                Cmd.CommandType = CommandType.StoredProcedure

                Cmd.Parameters.AddWithValue(p.a(112667052), CVE_BLOQ)
                Cmd.Parameters.AddWithValue(p.a(112667133), NUM_DOC)
                Cmd.Parameters.AddWithValue(p.a(112667068), CVE_ENC)

                Cmd.ExecuteNonQuery()
            Catch ex As Exception
                Console.WriteLine(p.a(112666955) & ex.Message)
                Throw ex

            Finally
                If Cnx IsNot Nothing Then Cnx.Close()
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If Cnx IsNot Nothing Then Cnx.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a WHERE clause from every property of IdRelacional that differs from a new
        ''' instance's default, runs it, and returns fully loaded objects for the matching ids. A
        ''' value equal to the default cannot be searched for: Cve_Bloq = 0 or an empty Campo simply
        ''' adds no condition.
        ''' </summary>
        Public Shared Function FindBy(IdRelacional As CLS_IDRELACIONAL) As List(Of CLS_IDRELACIONAL)
            ' Stays Nothing unless rows are found, so the method returns Nothing, not an empty
            ' list, when nothing matches.
            Dim Lista_IDs As List(Of CLS_IDRELACIONAL) = Nothing
            Dim IDREC As CLS_IDRELACIONAL
            Dim ID As CLS_IDRELACIONAL
            Dim Str_Where As [String] = [String].Empty

            Try
                If IdRelacional IsNot Nothing Then
                    ID = New CLS_IDRELACIONAL()
                    IDREC = IdRelacional

                    ' String properties are compared trimmed and upper-cased, so whitespace-only
                    ' input counts as unset. Setting one of these to Nothing makes Trim throw, so
                    ' callers must keep them non-null.
                    If IDREC.Campo.Trim().ToUpper() <> ID.Campo.Trim().ToUpper() Then
                        ' Each condition uses one prefix when it is the first and another when
                        ' earlier conditions exist. With Cve_Bloq = 5 and Num_Doc = 12 and
                        ' everything else default, Cve_Bloq takes the first-form prefix and
                        ' Num_Doc the following-form prefix, giving two conditions.
                        If Str_Where.Trim() = [String].Empty Then
                            ' Single quotes are doubled before the text is appended, the SQL
                            ' convention for a quote inside a string literal; numeric properties
                            ' below are appended as-is.
                            Str_Where += p.a(112697163) & IDREC.Campo.Replace("'", "''") & p.a(112652777)
                        Else
                            Str_Where += p.a(112697179) & IDREC.Campo.Replace("'", "''") & p.a(112652777)
                        End If
                    End If

                    If IDREC.Campo_Ayuda.Trim().ToUpper() <> ID.Campo_Ayuda.Trim().ToUpper() Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112666998) & IDREC.Campo_Ayuda.Replace("'", "''") & p.a(112652777)
                        Else
                            Str_Where += p.a(112666880) & IDREC.Campo_Ayuda.Replace("'", "''") & p.a(112652777)
                        End If
                    End If

                    If Not IDREC.Cve_Bloq = ID.Cve_Bloq Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112615347) & IDREC.Cve_Bloq
                        Else
                            Str_Where += p.a(112615233) & IDREC.Cve_Bloq
                        End If
                    End If

                    If Not IDREC.Dato = ID.Dato Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112666917) & IDREC.Dato
                        Else
                            Str_Where += p.a(112666935) & IDREC.Dato
                        End If
                    End If

                    If Not IDREC.Enc_Det = ID.Enc_Det Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668356) & IDREC.Enc_Det
                        Else
                            Str_Where += p.a(112668371) & IDREC.Enc_Det
                        End If
                    End If

                    If Not IDREC.Enc_DetAyuda = ID.Enc_DetAyuda Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668397) & IDREC.Enc_DetAyuda
                        Else
                            Str_Where += p.a(112668295) & IDREC.Enc_DetAyuda
                        End If
                    End If

                    If Not IDREC.Id = ID.Id Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112612856) & IDREC.Id
                        Else
                            Str_Where += p.a(112617184) & IDREC.Id
                        End If
                    End If

                    If Not IDREC.Num_Doc = ID.Num_Doc Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112596741) & IDREC.Num_Doc
                        Else
                            Str_Where += p.a(112596756) & IDREC.Num_Doc
                        End If
                    End If

                    If Not IDREC.Tab_Ayuda.Trim().ToUpper() = ID.Tab_Ayuda.Trim().ToUpper() Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668316) & IDREC.Tab_Ayuda.Replace("'", "''") & p.a(112652777)
                        Else
                            Str_Where += p.a(112668328) & IDREC.Tab_Ayuda.Replace("'", "''") & p.a(112652777)
                        End If
                    End If

                    If Not IDREC.Tab_Bloq.Trim().ToUpper() = ID.Tab_Bloq.Trim().ToUpper() Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668239) & IDREC.Tab_Bloq.Replace("'", "''") & p.a(112652777)
                        Else
                            Str_Where += p.a(112668252) & IDREC.Tab_Bloq.Replace("'", "''") & p.a(112652777)
                        End If
                    End If

                    ' A filter on Multiple writes the same constant that Load recognises, and any
                    ' other non-default value writes a second constant. Tipo_Ayuda only differs
                    ' from the default when set to a value other than the enum's zero value.
                    If Not IDREC.Tipo_Ayuda = ID.Tipo_Ayuda Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668276) & If(IDREC.Tipo_Ayuda = ModEnums.HelpType.Multiple, p.a(112632002), p.a(112668175)) & p.a(112652777)
                        Else
                            Str_Where += p.a(112668183) & If(IDREC.Tipo_Ayuda = ModEnums.HelpType.Multiple, p.a(112632002), p.a(112668175)) & p.a(112652777)
                        End If
                    End If

                    If Not IDREC.TipoSec = ID.TipoSec Then
                        If Str_Where.Trim() = [String].Empty Then
                            Str_Where += p.a(112668205) & IDREC.TipoSec.Replace("'", "''") & p.a(112652777)
                        Else
                            Str_Where += p.a(112668219) & IDREC.TipoSec.Replace("'", "''") & p.a(112652777)
                        End If
                    End If

                    ' With no conditions at all, a fixed fallback replaces the clause; otherwise
                    ' the accumulated conditions are wrapped between a fixed prefix and suffix.
                    Str_Where = If(Str_Where.Trim() = [String].Empty, p.a(112596170), p.a(112711030) & Str_Where & p.a(112710919))

                    Dim Str_SELECT As [String] = p.a(112668628) & Str_Where

                    Dim dt As System.Data.DataTable = SqlHelper.ExecuteDatatable(Str_SELECT, [GLOBAL].CONFIG.SystemConnectionString)

                    Dim Rdata As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0

                    If Rdata Then
                        Dim dr As System.Data.DataRow
                        Lista_IDs = New List(Of CLS_IDRELACIONAL)()

                        ' Each row with a non-null id becomes a new object through the Integer
                        ' constructor, which runs Load and so issues one more query per row. Rows
                        ' with a null id are skipped silently.
                        For Each dr In dt.Rows

                            If Not IsDBNull(dr(p.a(112643778))) Then
                                Lista_IDs.Add(New CLS_IDRELACIONAL(CInt(dr(p.a(112643778)))))
                            End If
                        Next

                        ' Returns from inside the Try; the later Return only runs when no rows
                        ' came back.
                        Return Lista_IDs
                    End If

                    IDREC = Nothing
                Else
                    ' A Nothing argument is rejected here, but the thrown exception is caught by
                    ' this method's own Catch, logged, and rethrown to the caller.
                    Throw New Exception(p.a(112668666))
                End If

            Catch ex As Exception
                Console.WriteLine(p.a(112668517) & ex.Message)
                Throw ex
            End Try

            Return Lista_IDs
        End Function

        ''' <summary>
        ''' Returns True only when the scalar query returns exactly 1; any other count returns
        ''' False. Invalid input throws instead of returning False.
        ''' </summary>
        Public Shared Function DocumentisUsedinHelp(HeaderTablename As String, Enc_Det As Integer) As Boolean
            Try
                ' Requires a non-blank table name and a positive Enc_Det; Enc_Det = 0 or a blank
                ' name goes to the Else branch and throws.
                If HeaderTablename IsNot Nothing AndAlso Not HeaderTablename.Trim() = [String].Empty AndAlso Enc_Det > 0 Then
                    ' The table name and Enc_Det are concatenated directly into the SQL text, so
                    ' the name must be a valid identifier for the query to run.
                    Dim Strsql As [String] = p.a(112668421) & HeaderTablename & p.a(112667843) & Enc_Det & p.a(112615733)
                    ' CInt converts the scalar result; if the query returns no row, ExecuteScalar
                    ' yields Nothing, CInt turns that into 0, and the method returns False.
                    Dim i As Integer = CInt(SqlHelper.ExecuteScalar(Strsql, [GLOBAL].CONFIG.SystemConnectionString))

                    If i = 1 Then
                        Return True
                    End If
                Else
                    Throw New Exception(p.a(112667879))
                End If

            Catch ex As Exception
                Console.WriteLine(p.a(112667830) & ex.Message)
                Throw ex
            End Try

            ' Reached whenever the count is anything other than 1, for example 0 or 2.
            Return False
        End Function
    End Class
End Namespace
