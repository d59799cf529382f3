Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook

    ''' <summary>
    ''' Loads one row of the BLOQUE table into private fields and a cached one-row DataTable,
    ''' exposes those values as properties, and runs SQL Server queries against
    ''' CONFIG.CONN_STRING_BOOK for related templates, template fields, views and a work-area table.
    ''' GetDatosBloque, which the key constructor calls, must run before TAB_ENC, TAB_DET,
    ''' es_AreaTrabajo, es_Virtual, GetDescVistas, GetTemplateAndFixedFields or refreshWorkSpace are
    ''' used. Each of these reads _dtBloque, and when it is Nothing or empty they show a message box
    ''' and return an empty or default value. Errors are reported through MessageBox and absorbed,
    ''' so callers receive Nothing, -1, 0, False or an empty string instead of exceptions.
    ''' refreshWorkSpace builds a query from the stored row and lets the user supply filter values
    ''' in a dialog. It then rebuilds the table named by TAB_ENC and copies matching rows into
    ''' TMPBLOQ. insert, delete and deleteLogico write the field values back to BLOQUE or remove the
    ''' row by key.
    ''' </summary>
    <Obsolete("You MUST not use this routine any more. Use minetra_logic.eBook.cls_book instead.", False)>
    Public Class CLS_BLOQUE
        ''' <summary>
        ''' Public list of header column names. It includes file_name, file_date, image_html and
        ''' HLP, which the detail list below lacks, and it starts with the ID_CAMPOPLANTBLOQ key.
        ''' </summary>
        Public EncFixedFields() As String = {"ID_CAMPOPLANTBLOQ", "CVE_BLOQ", "asunto", "componente", "cve_proc", "work_flow", "image_html", "title_proc", "file_name", "file_date", "HLP"}
        ''' <summary>
        ''' Public list of detail column names. It starts with ID_DETALLE_CAMPOPLANT and keeps
        ''' ID_CAMPOPLANTBLOQ as a second entry, so each detail row carries the id of its header
        ''' entry as well as its own NUM_CAMPO_DET.
        ''' </summary>
        Public DetFixedFields() As String = {"ID_DETALLE_CAMPOPLANT", "CVE_BLOQ", "ID_CAMPOPLANTBLOQ", "asunto", "componente", "cve_proc", "work_flow", "title_proc", "NUM_CAMPO_DET"}
        Private _CVE_BLOQ As Integer = 0
        Private _DES_BLOQ As String = String.Empty
        Private _CVE_DOC As Integer = 0
        ''' <summary>
        ''' Defaults to the moment the object is built. GetDatosBloque replaces it only when the
        ''' column is not null, and insert never sends this value to the database.
        ''' </summary>
        Private _FHA_CREA As Date = Now
        Private _FHA_CIERR As Date = Now
        Private _FOL_INIT As Integer = 1
        Private _FOL_ACT As Integer = 1
        ''' <summary>
        ''' Holds a single character. "A" is the value GetAllDescBloques filters on, and
        ''' deleteLogico writes "I" in the database.
        ''' </summary>
        Private _ESTATUS As Char = "A"
        ''' <summary>
        ''' Evaluated when the instance is constructed, so gUsuario must already hold a login at
        ''' that point or construction fails.
        ''' </summary>
        Private _ULT_PASW As String = gUsuario.Login
        Private _ULT_ACC As Date = Now
        Private _REPORTE As String = String.Empty
        Private _PUESTO As Integer = 0
        ''' <summary>
        ''' getBookType treats any value other than exactly "NO" as a report book. An empty string,
        ''' which GetDatosBloque produces from a null column, therefore also counts as a report.
        ''' </summary>
        Private _BLQXMES As String = "NO"
        Private _REPBLQ As String = String.Empty
        Private _PROOPC As String = String.Empty
        Private _PAROPC As String = String.Empty
        Private _PROOBG As String = String.Empty
        Private _PAROBG As String = String.Empty
        ''' <summary>
        ''' Stored as an integer. Only the value 1 marks a virtual book, both in getBookType and in
        ''' es_Virtual.
        ''' </summary>
        Private _BOOKVIRTUAL As Integer = 0
        Private _AREATRABAJO As Boolean = False
        Private _INTERNO As Boolean = False
        Private _EXCEL As Boolean = False
        Private _relatedFile As String = String.Empty
        ''' <summary>
        ''' Copy of the single BLOQUE row from the last load. The presence of rows in it is the test
        ''' that most members use to decide whether book info is available.
        ''' </summary>
        Private _dtBloque As DataTable
        Private _partialName1 As String = String.Empty
        Private _partialName2 As String = String.Empty
        Private _partialName3 As String = String.Empty
        Private _partialName4 As String = String.Empty
        Private _partialName5 As String = String.Empty
        Private _list_id1 As Integer
        Private _list_id2 As Integer
        Private _dirFolder As String = String.Empty

        ''' <summary>
        ''' Leaves _dtBloque as Nothing. Every member that checks book info reports it missing until
        ''' GetDatosBloque is called with a positive key.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Loads the row immediately. A key that is not found shows a message and leaves the
        ''' instance with an empty _dtBloque.
        ''' </summary>
        Public Sub New(ByVal CVE_BLOQ As Integer)
            _CVE_BLOQ = CVE_BLOQ
            GetDatosBloque(CVE_BLOQ)
        End Sub

        Public Property RELATED_FILE As String
            Get
                Return _relatedFile
            End Get
            Set(value As String)
                _relatedFile = value
            End Set
        End Property

        ''' <summary>
        ''' Computed from the private fields on every read, not from _dtBloque, so values assigned
        ''' through the setters change the result without a reload.
        ''' </summary>
        Public ReadOnly Property BookType() As String
            Get
                Return getBookType()
            End Get

        End Property

#Region "PROPIEDADES DE LA CLASE PARA ACCESO A LOS VALORES"
        Public Property CVE_BLOQ() As Integer
            Get
                Return _CVE_BLOQ
            End Get
            Set(ByVal Value As Integer)
                _CVE_BLOQ = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the cached table itself, so changes a caller makes to it are seen by every
        ''' member that reads _dtBloque.
        ''' </summary>
        Public ReadOnly Property getdtBloque() As DataTable
            Get
                Return _dtBloque
            End Get
        End Property

        ''' <summary>
        ''' Reads the table name from the cached row on every access. refreshWorkSpace reads it
        ''' several times per run, so the value reflects the last load rather than any later change
        ''' to the database.
        ''' </summary>
        Public ReadOnly Property TAB_ENC() As String
            Get
                Dim result As String
                If Not _dtBloque Is Nothing AndAlso _dtBloque.Rows.Count > 0 Then
                    result = _dtBloque.Rows(0).Item("TAB_ENC").ToString.Trim
                Else
                    MessageBox.Show("Book Info is required ... Aborting Operation.", "Error Data Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = String.Empty
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Same lookup as TAB_ENC, for the TAB_DET column. On a missing row it returns an empty
        ''' string after showing the message.
        ''' </summary>
        Public ReadOnly Property TAB_DET() As String
            Get
                Dim result As String
                If Not _dtBloque Is Nothing AndAlso _dtBloque.Rows.Count > 0 Then
                    result = _dtBloque.Rows(0).Item("TAB_DET").ToString.Trim
                Else
                    MessageBox.Show("Book Info is required ... Aborting Operation.", "Error Data Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = String.Empty
                End If
                Return result
            End Get
        End Property

        Public Property DES_BLOQ() As String
            Get
                Return _DES_BLOQ
            End Get
            Set(ByVal Value As String)
                ' Keeps at most the first 50 characters; for example, a 60-character name is
                ' stored as its first 50. GetDatosBloque assigns the private field directly and
                ' skips this limit.
                _DES_BLOQ = Mid(Value, 1, 50)
            End Set
        End Property

        Public Property CVE_DOC() As Integer
            Get
                Return _CVE_DOC
            End Get
            Set(ByVal Value As Integer)
                _CVE_DOC = Value
            End Set
        End Property

        Public Property FHA_CREA() As Date
            Get
                Return _FHA_CREA
            End Get
            Set(ByVal Value As Date)
                _FHA_CREA = Value
            End Set
        End Property

        Public Property FHA_CIERR() As Date
            Get
                Return _FHA_CIERR
            End Get
            Set(ByVal Value As Date)
                _FHA_CIERR = Value
            End Set
        End Property

        Public Property FOL_INIT() As Integer
            Get
                Return _FOL_INIT
            End Get
            Set(ByVal Value As Integer)
                _FOL_INIT = Value
            End Set
        End Property

        Public Property FOL_ACT() As Integer
            Get
                Return _FOL_ACT
            End Get
            Set(ByVal Value As Integer)
                _FOL_ACT = Value
            End Set
        End Property

        Public Property ESTATUS() As String
            Get
                Return CStr(_ESTATUS)
            End Get
            Set(ByVal Value As String)
                ' CChar keeps only the first character, so assigning "Inactive" stores "I".
                _ESTATUS = CChar(Value)
            End Set
        End Property

        Public Property ULT_PASW() As String
            Get
                Return _ULT_PASW
            End Get
            Set(ByVal Value As String)
                _ULT_PASW = Value
            End Set
        End Property

        Public Property ULT_ACC() As Date
            Get
                Return _ULT_ACC
            End Get
            Set(ByVal Value As Date)
                _ULT_ACC = Value
            End Set
        End Property

        Public Property REPORTE() As String
            Get
                Return _REPORTE
            End Get
            Set(ByVal Value As String)
                _REPORTE = Value
            End Set
        End Property

        Public Property PUESTO() As Integer
            Get
                Return _PUESTO
            End Get
            Set(ByVal Value As Integer)
                _PUESTO = Value
            End Set
        End Property

        Public Property BLQXMES() As String
            Get
                Return _BLQXMES
            End Get
            Set(ByVal Value As String)
                _BLQXMES = Value
            End Set
        End Property

        Public Property REPBLQ() As String
            Get
                Return _REPBLQ
            End Get
            Set(ByVal Value As String)
                _REPBLQ = Value
            End Set
        End Property

        Public Property PROOPC() As String
            Get
                Return _PROOPC
            End Get
            Set(ByVal Value As String)
                _PROOPC = Value
            End Set
        End Property

        Public Property PAROPC() As String
            Get
                Return _PAROPC
            End Get
            Set(ByVal Value As String)
                _PAROPC = Value
            End Set
        End Property

        Public Property PROOBG() As String
            Get
                Return _PROOBG
            End Get
            Set(ByVal Value As String)
                _PROOBG = Value
            End Set
        End Property

        Public Property PAROBG() As String
            Get
                Return _PAROBG
            End Get
            Set(ByVal Value As String)
                _PAROBG = Value
            End Set
        End Property

        Public Property BOOKVIRTUAL() As Integer
            Get
                Return _BOOKVIRTUAL
            End Get
            Set(ByVal Value As Integer)
                _BOOKVIRTUAL = Value
            End Set
        End Property

        Public Property AREATRABAJO() As Boolean
            Get
                Return _AREATRABAJO
            End Get
            Set(ByVal Value As Boolean)
                _AREATRABAJO = Value
            End Set
        End Property

        Public Property INTERNO() As Boolean
            Get
                Return _INTERNO
            End Get
            Set(ByVal Value As Boolean)
                _INTERNO = Value
            End Set
        End Property

        Public Property EXCEL() As Boolean
            Get
                Return _EXCEL
            End Get
            Set(ByVal Value As Boolean)
                _EXCEL = Value
            End Set
        End Property

        Public Property partialName1() As String
            Get
                Return _partialName1
            End Get
            Set(ByVal Value As String)
                _partialName1 = Value
            End Set
        End Property

        Public Property partialName2() As String
            Get
                Return _partialName2
            End Get
            Set(ByVal Value As String)
                _partialName2 = Value
            End Set
        End Property

        Public Property partialName3() As String
            Get
                Return _partialName3
            End Get
            Set(ByVal Value As String)
                _partialName3 = Value
            End Set
        End Property

        Public Property partialName4() As String
            Get
                Return _partialName4
            End Get
            Set(ByVal Value As String)
                _partialName4 = Value
            End Set
        End Property

        Public Property partialName5() As String
            Get
                Return _partialName5
            End Get
            Set(ByVal Value As String)
                _partialName5 = Value
            End Set
        End Property

        Public Property List_id1() As Integer
            Get
                Return _list_id1
            End Get
            Set(ByVal Value As Integer)
                _list_id1 = Value
            End Set
        End Property

        Public Property List_id2() As Integer
            Get
                Return _list_id2
            End Get
            Set(ByVal Value As Integer)
                _list_id2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads AREATRABAJO from the cached row, not the _AREATRABAJO field. Setting AREATRABAJO
        ''' through its property does not change this result until the row is reloaded, and a null
        ''' column yields False.
        ''' </summary>
        Public ReadOnly Property es_AreaTrabajo() As Boolean
            Get
                Dim result As Boolean
                If Not _dtBloque Is Nothing AndAlso _dtBloque.Rows.Count > 0 Then
                    If Not IsDBNull(_dtBloque.Rows(0).Item("AREATRABAJO")) AndAlso _dtBloque.Rows(0).Item("AREATRABAJO") = True Then
                        result = True
                    Else
                        result = False
                    End If
                Else
                    MessageBox.Show("Book Info is required for Book: " & _CVE_BLOQ, "Error Book", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = False
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Like es_AreaTrabajo, this reads the cached row. Only a stored BOOKVIRTUAL of 1 yields
        ''' True; null or any other number yields False.
        ''' </summary>
        Public ReadOnly Property es_Virtual() As Boolean
            Get
                Dim result As Boolean
                If Not _dtBloque Is Nothing AndAlso _dtBloque.Rows.Count > 0 Then
                    If Not IsDBNull(_dtBloque.Rows(0).Item("BOOKVIRTUAL")) AndAlso _dtBloque.Rows(0).Item("BOOKVIRTUAL") = 1 Then
                        result = True
                    Else
                        result = False
                    End If
                Else
                    MessageBox.Show("Book Info is required for Book: " & _CVE_BLOQ, "Error Book", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = False
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Produces a scalar subquery used by refreshWorkSpace. With key 42 it reads "SELECT TOP 1
        ''' CVE_BLOQ FROM BLOQUE WHERE CVE_BLOQ=42 ORDER BY CVE_BLOQ". With a key of 0 or below the
        ''' WHERE is dropped, and the query yields the smallest CVE_BLOQ in the table.
        ''' </summary>
        Public ReadOnly Property sqlCamposENC() As String
            Get
                Return "SELECT TOP 1 CVE_BLOQ FROM BLOQUE" & IIf(_CVE_BLOQ > 0, " WHERE CVE_BLOQ=" & _CVE_BLOQ, String.Empty) & " ORDER BY CVE_BLOQ"
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as sqlCamposENC but selects CVE_DOC. With no positive key it returns the
        ''' smallest CVE_DOC across all books.
        ''' </summary>
        Public ReadOnly Property sqlCamposDET() As String
            Get
                Return "SELECT TOP 1 CVE_DOC FROM BLOQUE" & IIf(_CVE_BLOQ > 0, " WHERE CVE_BLOQ=" & _CVE_BLOQ, String.Empty) & " ORDER BY CVE_DOC"
            End Get
        End Property

        Public ReadOnly Property folder() As String
            Get
                Return _dirFolder
            End Get
        End Property

        ''' <summary>
        ''' Delegates unchanged, so it shares the -1 result for a name that is not found or a failed
        ''' query.
        ''' </summary>
        Public Shared Function getBookIdFromName(ByVal bookName As String) As Integer
            Dim result As Integer = getInternalBookId(bookName)
            Return result
        End Function
        ''' <summary>
        ''' Looks up a book by exact DES_BLOQ through a parameter. A Nothing name is sent as an
        ''' empty string. Returns the CVE_BLOQ of the first row, or -1 when there is no match or on
        ''' error, unlike GetBloquebyNombre, which trims the name and returns 0.
        ''' </summary>
        Public Shared Function getInternalBookId(ByVal bookName As String) As Integer
            Dim result As Integer
            Dim sqlConect As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim sqlQuery As String
            sqlQuery = "SELECT * FROM BLOQUE WHERE DES_BLOQ=@bookName"
            Dim _dtDatos As New DataTable
            Try
                sqlConect = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                sqlConect.Open()
                sqlCmd = New SqlCommand
                With sqlCmd
                    .Connection = sqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sqlQuery
                    .Parameters.AddWithValue("@bookName", If(bookName, String.Empty))
                    Dim sqlDA As New SqlDataAdapter(sqlCmd)
                    Dim row As DataRow
                    sqlDA.Fill(_dtDatos)
                    If _dtDatos.Rows.Count > 0 Then
                        row = _dtDatos.Rows(0)
                        ' When several books share a name, the first row the server returns wins,
                        ' because the query has no ORDER BY.
                        result = row("CVE_BLOQ")
                    Else
                        result = -1
                    End If
                End With
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Reads BLOQUEDOC for the given book key and returns CVE_DOC from the first row. The
        ''' result is -1 when no row exists or the query fails.
        ''' </summary>
        Public Shared Function getTemplateFromBook(ByVal bookCode As Integer) As Integer
            Dim result As Integer
            Dim sqlConect As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim sqlQuery As String
            sqlQuery = "SELECT * FROM BLOQUEDOC where CVE_BLOQ=" & CStr(bookCode) & ""
            Dim _dtDatos As New DataTable
            Try
                sqlConect = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                sqlConect.Open()
                sqlCmd = New SqlCommand
                With sqlCmd
                    .Connection = sqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sqlQuery
                    Dim sqlDA As New SqlDataAdapter(sqlCmd)
                    Dim row As DataRow
                    sqlDA.Fill(_dtDatos)
                    If _dtDatos.Rows.Count > 0 Then
                        row = _dtDatos.Rows(0)
                        result = row("CVE_DOC")
                    Else
                        result = -1
                    End If
                End With
            Catch ex As Exception
                MessageBox.Show("Error al obtener DesBloque:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Joins DOCUMENTO to BLOQUE on CVE_DOC, giving one row per book that uses the template,
        ''' each with its DES_BLOQ. The result is an empty table when no book matches and Nothing
        ''' when the query fails.
        ''' </summary>
        Public Shared Function getBooksInfo_from_CveDoc(ByVal CVE_DOC As Integer) As DataTable
            Dim _dtDatos As New DataTable
            Dim result As DataTable = Nothing

            Try

                Dim sqlQuery As String = "SELECT d.*,b.DES_BLOQ FROM DOCUMENTO d, BLOQUE b WHERE d.CVE_DOC = b.CVE_DOC AND (d.CVE_DOC=" & CStr(CVE_DOC) & ")"

                Dim sqlConect As New SqlConnection(CONFIG.CONN_STRING_BOOK)
                sqlConect.Open()
                Dim sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sqlQuery
                    Dim sqlDA As New SqlDataAdapter(sqlCmd)

                    sqlDA.Fill(_dtDatos)
                    result = _dtDatos
                End With

            Catch ex As Exception
                MessageBox.Show("Error al obtener DesBloque:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Later checks overwrite earlier ones, so precedence runs REPORTE over VIRTUAL over
        ''' AREATRABAJO over INTERNO over EXCEL over NORMAL. For example, EXCEL True with
        ''' BOOKVIRTUAL 1 and BLQXMES "NO" gives "VIRTUAL"; changing BLQXMES to "SI" gives
        ''' "REPORTE".
        ''' </summary>
        Private Function getBookType() As String
            Dim result As String
            result = "NORMAL"

            If _EXCEL = True Then
                result = "EXCEL"
            End If
            If _INTERNO = True Then
                result = "INTERNO"
            End If
            If _AREATRABAJO = True Then
                result = "AREATRABAJO"
            End If
            If _BOOKVIRTUAL = 1 Then
                result = "VIRTUAL"
            End If
            If _BLQXMES <> "NO" Then
                result = "REPORTE"
            End If

            Return result

        End Function
        'Main Function of the class: Used to get Book Information.
        Public Sub GetDatosBloque(ByVal CVE_BLOQ As Integer)
            ' The key is stored before the range check. A key of 0 or below changes CVE_BLOQ but
            ' loads nothing, leaving _dtBloque and every other field as they were.
            _CVE_BLOQ = CVE_BLOQ
            If _CVE_BLOQ > 0 Then
                Try
                    Dim _dtDatos As DataTable = New DataTable

                    Dim sqlCmd As SqlCommand
                    Dim strSQL As String
                    Dim sqlDA As SqlDataAdapter
                    Dim rowBlock As DataRow

                    ' Replaced with a fresh empty table before querying. If the query fails or
                    ' finds nothing, later checks see zero rows and report missing book info
                    ' instead of using an earlier book's row.
                    _dtBloque = New DataTable("BLOQUE")
                    If Not Me.getdtBloque Is Nothing Then
                        Me.getdtBloque.Clear()
                    End If
                    strSQL = "SELECT * FROM BLOQUE WHERE CVE_BLOQ=" & Me.CVE_BLOQ
                    Dim sqlConect As New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    sqlConect.Open()
                    sqlCmd = New SqlCommand
                    With sqlCmd
                        .Connection = sqlConect
                        .CommandType = CommandType.Text
                        .CommandText = strSQL
                        sqlDA = New SqlDataAdapter(sqlCmd)

                        sqlDA.Fill(_dtDatos)

                    End With

                    ' A missing key jumps out of the Try to the label after Exit Sub, which shows
                    ' the not-found message. _dtBloque stays empty.
                    If _dtDatos.Rows.Count > 0 Then
                        rowBlock = _dtDatos.Rows(0)
                    Else
                        GoTo ErrBloque
                    End If

                    With rowBlock
                        ' Copy holds exactly the row just read and is independent of the local
                        ' table.
                        _dtBloque = _dtDatos.Copy
                        ' ToString.Trim turns a null column into an empty string. Columns guarded
                        ' by IsDBNull instead keep whatever the field held before, either its
                        ' default or a value from an earlier load on the same instance.
                        _DES_BLOQ = .Item("DES_BLOQ").ToString.Trim
                        If Not IsDBNull(.Item("CVE_DOC")) Then _CVE_DOC = .Item("CVE_DOC")
                        If Not IsDBNull(.Item("FHA_CREA")) Then _FHA_CREA = .Item("FHA_CREA")

                        If Not IsDBNull(.Item("FOL_INIT")) Then _FOL_INIT = .Item("FOL_INIT")
                        If Not IsDBNull(.Item("FOL_ACT")) Then _FOL_ACT = .Item("FOL_ACT")
                        ' Only the first character of the trimmed status is kept.
                        _ESTATUS = CChar(.Item("ESTATUS").ToString.Trim)
                        _ULT_PASW = .Item("ULT_PASW").ToString.Trim
                        If Not IsDBNull(.Item("ULT_ACC")) Then _ULT_ACC = .Item("ULT_ACC")
                        _REPORTE = .Item("REPORTE").ToString.Trim

                        _BLQXMES = .Item("BLQXMES").ToString.Trim

                        _REPBLQ = .Item("REPBLQ").ToString.Trim
                        _PROOPC = .Item("PROOPC").ToString.Trim
                        _PAROPC = .Item("PAROPC").ToString.Trim

                        _PROOBG = .Item("PROOBG").ToString.Trim
                        _PAROBG = .Item("PAROBG").ToString.Trim
                        If Not IsDBNull(.Item("BOOKVIRTUAL")) Then _BOOKVIRTUAL = .Item("BOOKVIRTUAL")
                        If Not IsDBNull(.Item("AREATRABAJO")) Then _AREATRABAJO = .Item("AREATRABAJO")
                        If Not IsDBNull(.Item("INTERNO")) Then _INTERNO = .Item("INTERNO")
                        If Not IsDBNull(.Item("EXCEL")) Then _EXCEL = .Item("EXCEL")

                        ' A null RELATED_FILE is reset to empty, so a value from an earlier load
                        ' does not carry over, unlike the IsDBNull-guarded fields.
                        If Not IsDBNull(.Item("RELATED_FILE")) Then
                            _relatedFile = .Item("RELATED_FILE")
                        Else
                            _relatedFile = String.Empty
                        End If


                        _partialName1 = .Item("partialName1").ToString.Trim
                        _partialName2 = .Item("partialName2").ToString.Trim
                        _partialName3 = .Item("partialName3").ToString.Trim
                        _partialName4 = .Item("partialName4").ToString.Trim
                        _partialName5 = .Item("partialName5").ToString.Trim

                        If Not IsDBNull(.Item("List_id1")) Then _list_id1 = .Item("List_id1")
                        If Not IsDBNull(.Item("List_id2")) Then _list_id2 = .Item("List_id2")
                        _dirFolder = .Item("dirFolder").ToString.Trim
                    End With
                Catch ex As Exception
                    MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If
            ' Keeps both the successful path and the non-positive-key path away from the not-found
            ' message below.
            Exit Sub
ErrBloque:
            MessageBox.Show("Error al obtener Info Book: " & CVE_BLOQ & ". No existe en la base de datos", "Error Book", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        ''' <summary>
        ''' Requires a loaded row and reads TAB_VISTAS for the book's CVE_DOC. When CVE_DOC is 0 or
        ''' below it returns Nothing without any message; with no loaded row it shows a message and
        ''' also returns Nothing.
        ''' </summary>
        Public Function GetDescVistas() As DataTable
            Dim sqlCmd As SqlCommand
            Dim _dtDatos As New DataTable
            Dim Result As DataTable = Nothing
            Try
                If Not Me.getdtBloque Is Nothing AndAlso Me.getdtBloque.Rows.Count > 0 Then
                    Dim cveDoc As Integer = CVE_DOC
                    Dim strSql As String
                    If cveDoc > 0 Then
                        strSql = "Select CVE_DOC,DESCRIPTION from TAB_VISTAS where CVE_DOC=" & CStr(cveDoc)
                        Dim sqlConect As New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                        sqlConect.Open()
                        sqlCmd = New SqlClient.SqlCommand
                        With sqlCmd
                            .Connection = sqlConect
                            .CommandType = CommandType.Text
                            .CommandText = strSql
                            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCmd)
                            sqlDA.Fill(_dtDatos)
                            Result = _dtDatos
                        End With
                    End If
                Else
                    MessageBox.Show("Book Info is required. No Elements Found ... Aborting Operation.", "Error DataInfo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Catch ex As Exception
                MessageBox.Show("Error al obtener el DTS: " & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Same field table as GetCamposPlantilla, with the eight fixed rows placed first.
        ''' </summary>
        Public Function GetAllTemplateFields() As DataTable
            Dim _dtDatos As DataTable = GetTemplateAndFixedFields(True)
            Return _dtDatos
        End Function


        ''' <summary>
        ''' Template, detail and structure fields only, without the fixed rows.
        ''' </summary>
        Public Function GetCamposPlantilla() As DataTable
            Dim _dtDatos As DataTable = GetTemplateAndFixedFields(False)

            Return _dtDatos
        End Function
        ''' <summary>
        ''' Clone copies the schema of the field table, and matching rows are imported into it. The
        ''' filter compares the TIPOSECCION column with the given text. A Nothing or empty source
        ''' table gives Nothing rather than an empty table.
        ''' </summary>
        Public Function getSectionFields(ByVal tipo_Sec As String) As DataTable
            Dim result As DataTable = Nothing
            Dim datatable_tmp As DataTable = Nothing
            Dim rowsSel As DataRow()
            Dim dt As DataTable
            Dim row As DataRow
            Try
                dt = GetCamposPlantilla()
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    datatable_tmp = dt.Clone
                    rowsSel = dt.Select("TIPOSECCION = '" & tipo_Sec & "'", String.Empty, DataViewRowState.CurrentRows)
                    For Each row In rowsSel
                        datatable_tmp.ImportRow(row)
                    Next
                End If
                result = datatable_tmp
            Catch ex As Exception
                MessageBox.Show("Error al obtener el DTS: " & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Builds an in-memory TABCAMPOS table in a fixed order. It starts with the optional fixed
        ''' rows, then CAMPOSPLANTBLOQ rows tagged "CHAR" in COL1, then DETCAMPOPLANTBLOQ rows
        ''' tagged TEXTO or FECHA, then TAB_ESTRUCTURA rows tagged "ESTRUCTURA". All three queries
        ''' filter on the CVE_DOC of the cached row, so the book must be loaded first.
        ''' </summary>
        Public Function GetTemplateAndFixedFields(ByVal includeFixedFields As Boolean) As DataTable
            Dim result As DataTable = Nothing
            Dim dtcamposplant As DataTable

            Dim SqlCmd As SqlCommand
            Dim sqlSB As String
            Dim mydtset As DataSet
            Dim Rowcamposfijos As DataRow
            Dim RowCamposplant As DataRow
            Try
                If Not _dtBloque Is Nothing AndAlso _dtBloque.Rows.Count > 0 Then
                    dtcamposplant = New DataTable("TABCAMPOS")

                    ' COL1 holds a kind tag, COL2 a 0/1 flag, COL3 the CVE_HLP value, and HLP
                    ' holds "NO" or "Key".
                    dtcamposplant.Columns.Add("ID_CAMPOPLANTBLOQ", GetType(Integer))
                    dtcamposplant.Columns.Add("NOM_CAMPO_BLOQ", GetType(String))
                    dtcamposplant.Columns.Add("TITULO_CAMPO", GetType(String))
                    dtcamposplant.Columns.Add("ETIQUETA", GetType(String))
                    dtcamposplant.Columns.Add("COL1", GetType(String))
                    dtcamposplant.Columns.Add("COL2", GetType(Integer))
                    dtcamposplant.Columns.Add("COL3", GetType(Integer))
                    dtcamposplant.Columns.Add("HLP", GetType(String))

                    mydtset = New DataSet("TABCAMPOS")


                    ' Eight fixed rows, each with id 0. COL1 is FIJO, FIJO_NUM or FIJO_SIS.
                    ' TITULO_CAMPO holds the lower-case column name used in EncFixedFields.
                    If includeFixedFields Then
                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "ASUNTO_BAJA"
                        Rowcamposfijos("TITULO_CAMPO") = "asunto"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "COMPONENT"
                        Rowcamposfijos("TITULO_CAMPO") = "componente"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO_NUM"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "Cve_Proc"
                        Rowcamposfijos("TITULO_CAMPO") = "cve_proc"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO_NUM"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "WORK_FLOW"
                        Rowcamposfijos("TITULO_CAMPO") = "work_flow"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO_SIS"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "IMAGE_HTML"
                        Rowcamposfijos("TITULO_CAMPO") = "image_html"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO_SIS"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "Cve_bloq"
                        Rowcamposfijos("TITULO_CAMPO") = "CVE_BLOQ"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "FILE_DATE"
                        Rowcamposfijos("TITULO_CAMPO") = "file_date"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)

                        Rowcamposfijos = dtcamposplant.NewRow
                        Rowcamposfijos("ID_CAMPOPLANTBLOQ") = 0
                        Rowcamposfijos("NOM_CAMPO_BLOQ") = "FILE_NAME"
                        Rowcamposfijos("TITULO_CAMPO") = "file_name"
                        Rowcamposfijos("ETIQUETA") = ""
                        Rowcamposfijos("COL1") = "FIJO"
                        Rowcamposfijos("COL2") = 0
                        Rowcamposfijos("COL3") = 0
                        Rowcamposfijos("HLP") = "NO"
                        dtcamposplant.Rows.Add(Rowcamposfijos)
                    End If
                    Dim sqlConect As New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    sqlConect.Open()
                    SqlCmd = New SqlCommand

                    With SqlCmd
                        .Connection = sqlConect
                        .CommandType = CommandType.Text

                        'Consulta de los Detalles
                        sqlSB =
                       "SELECT *" &
                       " FROM CAMPOSPLANTBLOQ CPB, TAB_CPGRAL TCG" &
                       " WHERE CPB.CVE_CAMPO_GRAL = TCG.CVE_CAMPO_GRAL AND CPB.CVE_DOC=" & _dtBloque.Rows(0).Item("CVE_DOC")
                        .CommandText = sqlSB
                        Dim myDtSB As New SqlClient.SqlDataAdapter(SqlCmd)
                        myDtSB.Fill(mydtset, "CAMPOSPLANTBLOQ")

                        For Each row As DataRow In mydtset.Tables("CAMPOSPLANTBLOQ").Rows
                            RowCamposplant = dtcamposplant.NewRow
                            RowCamposplant("ID_CAMPOPLANTBLOQ") = row("ID_CAMPOPLANTBLOQ")
                            ' The source TITULO_CAMPO goes into the output NOM_CAMPO_BLOQ, and the
                            ' source NOM_CAMPO_BLOQ goes into the output TITULO_CAMPO. The same
                            ' crossing is applied to the detail rows below.
                            RowCamposplant("NOM_CAMPO_BLOQ") = row("TITULO_CAMPO").ToString.Trim
                            RowCamposplant("TITULO_CAMPO") = row("NOM_CAMPO_BLOQ").ToString.Trim
                            RowCamposplant("ETIQUETA") = row("ETIQUETA").ToString.Trim
                            RowCamposplant("COL1") = "CHAR"
                            RowCamposplant("COL2") = 0
                            RowCamposplant("HLP") = "NO"
                            RowCamposplant("COL3") = row("CVE_HLP")
                            dtcamposplant.Rows.Add(RowCamposplant)
                        Next

                        'Consulta de las columnas
                        sqlSB =
                       "SELECT *" &
                       " FROM DETCAMPOPLANTBLOQ d INNER JOIN TAB_CPGRAL tcg ON" &
                       " d.CVE_CAMPO_GRAL = tcg.CVE_CAMPO_GRAL WHERE d.CVE_DOC=" & _dtBloque.Rows(0).Item("CVE_DOC")

                        .CommandText = sqlSB
                        myDtSB = New SqlClient.SqlDataAdapter(SqlCmd)
                        myDtSB.Fill(mydtset, "DETCAMPOSPLANTBLOQ")

                        For Each row As DataRow In mydtset.Tables("DETCAMPOSPLANTBLOQ").Rows
                            RowCamposplant = dtcamposplant.NewRow

                            RowCamposplant("ID_CAMPOPLANTBLOQ") = row("ID_CAMPOPLANTBLOQ")
                            RowCamposplant("NOM_CAMPO_BLOQ") = row("TITULO_CAMPO").ToString.Trim
                            RowCamposplant("TITULO_CAMPO") = row("NOM_CAMPO_BLOQ").ToString.Trim
                            RowCamposplant("ETIQUETA") = row("ETIQUETA").ToString.Trim
                            ' A stored COL1 of 0 becomes TEXTO; any other value, such as 2,
                            ' becomes FECHA.
                            RowCamposplant("COL1") = IIf(row("COL1") = 0, "TEXTO", "FECHA")
                            ' The empty test runs first, so a null COL2, which ToString turns into
                            ' an empty string, never reaches the "Seleccionar" comparison. A value
                            ' such as "Cliente" sets the flag to 1.
                            If row("COL2").ToString.Trim = String.Empty OrElse row("COL2") = "Seleccionar" Then
                                RowCamposplant("COL2") = 0
                            Else
                                RowCamposplant("COL2") = 1
                            End If
                            ' HLP is set only for index keys. Other detail rows leave HLP null
                            ' instead of "NO".
                            If CBool(row("IndexKey")) Then
                                RowCamposplant("HLP") = "Key"
                            End If
                            RowCamposplant("COL3") = row("CVE_HLP")
                            dtcamposplant.Rows.Add(RowCamposplant)
                        Next

                        'Consulta de la estructura
                        sqlSB = "SELECT * FROM TAB_ESTRUCTURA WHERE CVE_DOC=" & _dtBloque.Rows(0).Item("CVE_DOC")

                        .CommandText = sqlSB
                        myDtSB = New SqlClient.SqlDataAdapter(SqlCmd)
                        myDtSB.Fill(mydtset, "TAB_ESTRUCTURA")

                        For Each row As DataRow In mydtset.Tables("TAB_ESTRUCTURA").Rows
                            RowCamposplant = dtcamposplant.NewRow

                            ' Structure rows take their id from ID_DET_CAMPOPLANT and their name
                            ' from NOM_CAMPO.
                            RowCamposplant("ID_CAMPOPLANTBLOQ") = row("ID_DET_CAMPOPLANT")
                            RowCamposplant("NOM_CAMPO_BLOQ") = row("NOM_CAMPO").ToString.Trim
                            RowCamposplant("TITULO_CAMPO") = row("NOM_CAMPO_BLOQ").ToString.Trim
                            RowCamposplant("ETIQUETA") = row("ETIQUETA").ToString.Trim
                            RowCamposplant("COL1") = "ESTRUCTURA"
                            RowCamposplant("COL2") = 0
                            RowCamposplant("HLP") = "NO"
                            RowCamposplant("COL3") = row("CVE_HLP")
                            dtcamposplant.Rows.Add(RowCamposplant)
                        Next

                        ' Assigned only after all three queries succeed, so a failure in any of
                        ' them returns Nothing.
                        result = dtcamposplant

                    End With

                Else
                    MessageBox.Show("Book Info is required ... Aborting Operation.", "Error Data Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return result
        End Function


        Public Function insert() As Integer
            'Funcion para agregar un nuevo bloque
            Dim Result As Integer
            Dim sqlSB As String
            Try
                ' Requires a non-blank name and a positive CVE_DOC; otherwise the method returns 0
                ' and nothing is sent.
                If Me._DES_BLOQ.Trim <> String.Empty AndAlso _CVE_DOC > 0 Then
                    ' One batch first looks for an existing book with the same name and inserts
                    ' only when none is found. It then returns the existing or the new key, so a
                    ' duplicate name returns the old key unchanged. Text values have single quotes
                    ' doubled, and booleans are written as 1 or 0. FHA_CREA, FHA_CIERR, ULT_ACC
                    ' and RELATED_FILE are not in the column list, so they take whatever the table
                    ' supplies.
                    sqlSB =
                           "DECLARE @CVE_BLOQ int SELECT @CVE_BLOQ = CVE_BLOQ FROM BLOQUE WHERE DES_BLOQ='" & Replace(Me._DES_BLOQ, "'", "''") & "'" &
                           " IF @@ROWCOUNT=0 BEGIN" &
                           " INSERT INTO BLOQUE (DES_BLOQ, CVE_DOC, FOL_INIT, FOL_ACT, ESTATUS, ULT_PASW, REPORTE, BLQXMES, REPBLQ, PROOPC, PAROPC, PROOBG, PAROBG, BOOKVIRTUAL," &
                           " AREATRABAJO, INTERNO, EXCEL, partialName1, partialName2, partialName3, partialName4, partialName5, List_id1, List_id2, dirFolder)" &
                           " values('" & Replace(Me._DES_BLOQ, "'", "''") & "'," & Me._CVE_DOC & "," & Me._FOL_INIT & "," &
                           Me._FOL_ACT & ",'" & Me._ESTATUS & "','" & Replace(Me._ULT_PASW, "'", "''") & "','" &
                           Replace(Me._REPORTE, "'", "''") & "','" & Replace(Me._BLQXMES, "'", "''") & "','" &
                           Replace(Me.REPBLQ, "'", "''") & "','" & Replace(Me._PROOPC, "'", "''") & "','" & Replace(Me._PAROPC, "'", "''") & "','" &
                           Replace(Me._PROOBG, "'", "''") & "','" & Replace(Me._PAROBG, "'", "''") & "'," & Me._BOOKVIRTUAL & "," &
                           IIf(Me._AREATRABAJO, 1, 0) & "," &
                           IIf(Me._INTERNO, 1, 0) & "," &
                           IIf(Me._EXCEL, 1, 0) & ",'" &
                           Replace(Me._partialName1, "'", "''") & "','" &
                           Replace(Me._partialName2, "'", "''") & "','" &
                           Replace(Me._partialName3, "'", "''") & "','" &
                           Replace(Me._partialName4, "'", "''") & "','" &
                           Replace(Me._partialName5, "'", "''") & "'," &
                           Me._list_id1 & "," &
                           Me._list_id2 & ",'" &
                           Replace(Me._dirFolder, "'", "''") & "')" & " SET @CVE_BLOQ = SCOPE_IDENTITY() END SELECT @CVE_BLOQ"

                    Result = SqlHelper.ExecuteScalar(sqlSB, CONFIG.CONN_STRING_BOOK)
                End If
                Return Result
            Catch ex As Exception
                MessageBox.Show("Error al agregar plantillaU#:" & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Function
        ''' <summary>
        ''' Removes only the BLOQUE row with this key. It does nothing when the key is 0 or below.
        ''' </summary>
        Public Sub delete()
            'Funcion para eliminar un bloque
            Try
                Dim sqlSB As String
                If _CVE_BLOQ > 0 Then
                    sqlSB = "DELETE FROM Bloque WHERE CVE_BLOQ=" & Me._CVE_BLOQ
                    SqlHelper.ExecuteScalar(sqlSB, CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show("Error al eliminar plantilla:" & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End Sub

        Public Sub deleteLogico()
            'Funcion para eliminar un bloque
            'No elimina el bloque, sólo lo hace lógicamente, marcándolo como inactivo con status I
            'Y los detalles de los bloques si los deja en la base de datos
            Try
                Dim sqlSB As String
                If _CVE_BLOQ > 0 Then
                    ' Three UPDATEs sent as one batch set the status, the closing date and the
                    ' last-access date, with both dates taken from the server clock.
                    sqlSB = "UPDATE BLOQUE SET ESTATUS='I' where CVE_BLOQ=" & CVE_BLOQ & " UPDATE BLOQUE SET FHA_CIERR=GETDATE() where CVE_BLOQ=" & Me._CVE_BLOQ & " UPDATE BLOQUE SET ULT_ACC=GETDATE() where CVE_BLOQ=" & Me._CVE_BLOQ
                    SqlHelper.ExecuteScalar(sqlSB, CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show("Error al eliminar plantilla:" & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit Sub
            End Try
        End Sub

        Function GetBloquebyNombre(ByVal NomBloque As String) As Integer
            'Función para obtener el código de un bloque.
            'si encuentra el bloque regresa el ID, si no regresa cero.
            Dim Result As Integer
            Dim sqlSB As String
            Dim SqlCmd As SqlClient.SqlCommand
            Dim sqlConect As SqlClient.SqlConnection
            Dim sqlDA As SqlClient.SqlDataAdapter
            Dim dtBus As New DataTable

            Try
                ' A blank or whitespace name returns 0 without a query. A Nothing name raises
                ' inside the Try, is reported, and also returns 0.
                If NomBloque.Trim <> String.Empty Then

                    sqlSB = "SELECT * from BLOQUE where DES_BLOQ=@NomBloque"

                    sqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                    sqlConect.Open()
                    SqlCmd = New SqlClient.SqlCommand
                    With SqlCmd
                        .Connection = sqlConect
                        .CommandType = CommandType.Text
                        .CommandText = sqlSB
                        .Parameters.AddWithValue("@NomBloque", NomBloque.Trim)

                        sqlDA = New SqlClient.SqlDataAdapter(SqlCmd)
                        sqlDA.Fill(dtBus)

                    End With
                    If dtBus.Rows.Count > 0 AndAlso Not IsDBNull(dtBus.Rows.Item(0)("CVE_BLOQ")) Then
                        Result = CInt(dtBus.Rows.Item(0)("CVE_BLOQ"))
                    Else
                        Result = 0
                    End If
                Else
                    Result = 0
                End If
            Catch ex As Exception
                MessageBox.Show("Error al obtener DesBloque:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result
        End Function
        ''' <summary>
        ''' Looks up PLANTILLA by the trimmed DES_PLANT and returns its CVE_DOC. The result is 0
        ''' when there is no match or the query fails. There is no guard for a blank name, so an
        ''' empty name is still queried.
        ''' </summary>
        Function GetPlantillabyNombre(ByVal NomPlantilla As String) As Integer
            Dim Result As Integer
            Dim sqlSB As String
            Dim SqlCmd As SqlClient.SqlCommand
            Dim sqlConect As SqlClient.SqlConnection
            Dim sqlDA As SqlClient.SqlDataAdapter
            Dim dtBus As New DataTable

            Try
                sqlSB = "SELECT * from PLANTILLA where DES_PLANT=@NomPlantilla"

                sqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                sqlConect.Open()
                SqlCmd = New SqlClient.SqlCommand

                With SqlCmd
                    .Connection = sqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sqlSB
                    .Parameters.AddWithValue("@NomPlantilla", NomPlantilla.Trim)

                    sqlDA = New SqlClient.SqlDataAdapter(SqlCmd)
                    sqlDA.Fill(dtBus)

                End With

                If dtBus.Rows.Count > 0 AndAlso Not IsDBNull(dtBus.Rows.Item(0)("CVE_DOC")) Then
                    Result = CInt(dtBus.Rows.Item(0)("CVE_DOC"))
                Else
                    Result = 0
                End If

            Catch ex As Exception
                MessageBox.Show("Error al obtener DesBloque:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Runs the refresh without the query modification step.
        ''' </summary>
        Public Sub refreshWorkSpace()
            refreshWorkSpace(False)
        End Sub
        Public Sub refreshWorkSpace(ByVal BookReplacement As Boolean)
            Dim dataConfig As New CLS_SQL_DATA(CONFIG.CONN_STRING_BOOK)
            Try
                ' Stops silently for books that are not work areas. es_AreaTrabajo itself shows a
                ' message when no row is loaded.
                If Not Me.es_AreaTrabajo Then Exit Sub
                ' Re-reads the row from the database rather than the cached copy, so the current
                ' SelectDataSql, List_datafield, ConditionalData and MAINTABLE_NAME values are
                ' used.
                Dim strSelect = "SELECT * FROM BLOQUE WHERE CVE_BLOQ=" & CVE_BLOQ
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(strSelect, CONFIG.CONN_STRING_BOOK)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub

                Application.DoEvents()

                Dim strTitle As String = dt.Rows(0).Item("SelectDataSql").ToString.Trim &
                                         IIf(dt.Rows(0).Item("List_datafield").ToString.Trim <> String.Empty, dt.Rows(0).Item("List_datafield").ToString.Trim, String.Empty) &
                                         IIf(dt.Rows(0).Item("ConditionalData").ToString.Trim <> String.Empty, dt.Rows(0).Item("ConditionalData").ToString.Trim, String.Empty)
                ' Every occurrence of the literal token FROM_CLAUSE becomes a single quote
                ' character. The match is case-sensitive, so only that exact spelling is replaced.
                Dim sql As String = Replace(strTitle, "FROM_CLAUSE", "'", 1, -1)


                ' When the modified query equals the original, the refresh stops with nothing
                ' changed. An empty result keeps the original query and continues.
                If BookReplacement Then

                    Dim mSqlModified = ModifyQuery(sql, dt.Rows(0).Item("MAINTABLE_NAME").ToString.Trim, dt)
                    If mSqlModified.Trim = sql.Trim Then Exit Sub
                    If mSqlModified.Trim <> String.Empty Then
                        sql = mSqlModified.Trim
                    End If
                End If

                ' Loads the TMPBLOQ rows whose CVE_BLOQ equals the ID_CAMPOPLANTBLOQ column of the
                ' book row. The filter dialog appears only when such rows exist.
                CType(dataConfig, CLS_SQL_DATA).SetDataAdapter_(" SELECT * FROM TMPBLOQ WHERE CVE_BLOQ=" & dt.Rows(0).Item("ID_CAMPOPLANTBLOQ"))
                Dim disET As New DataTable("TMPBLOQ")
                CType(dataConfig, CLS_SQL_DATA).DataAdapter.Fill(disET)

                Dim mFilter As frmFiltros
                If disET.Rows.Count > 0 Then
                    mFilter = New frmFiltros(disET)
                    mFilter.ShowDialog()
                    ' Cancelling the dialog ends the refresh before any table is dropped.
                    If mFilter.SeleccionOK = False Then Exit Sub
                    Dim objSelectFilter As CTRL_SELFILTRO
                    ' Each filter control's name, trimmed and upper-cased, is replaced in the
                    ' query text, which is not upper-cased yet, so tokens must be stored in upper
                    ' case. Dates are inserted as converted text without quotes. CHAR and TEXTO
                    ' values are quoted with inner quotes doubled. For example, @CLIENTE becomes
                    ' 'North'. Other types go through ToSqlLiteral.
                    For Each objSelectFilter In mFilter.pnlAreaTrabajo.Controls
                        If objSelectFilter.tipoCampo = "FECHA" OrElse objSelectFilter.tipoCampo = "MES AÑO" Then
                            sql = Replace(sql, objSelectFilter.nomFiltro.Trim.ToUpper, objSelectFilter.dtpFiltro.Value, 1, -1)
                        ElseIf objSelectFilter.tipoCampo = "CHAR" OrElse objSelectFilter.tipoCampo = "TEXTO" Then
                            sql = Replace(sql, objSelectFilter.nomFiltro.Trim.ToUpper, "'" & Replace(objSelectFilter.txtFiltro.Text.Trim, "'", "''") & "'", 1, -1)
                        Else
                            sql = Replace(sql, objSelectFilter.nomFiltro.Trim.ToUpper, ToSqlLiteral(objSelectFilter.txtFiltro.Text.Trim), 1, -1)
                        End If
                    Next
                    ' Collapses the text "WHERE', '" into a single quote.
                    sql = Replace(sql, "WHERE', '", "'", 1, -1)
                    Try
                        ' Writes changes in the filter rows back. Any error here is ignored, and
                        ' the refresh continues.
                        CType(dataConfig, CLS_SQL_DATA).DataAdapter.Update(disET)
                    Catch
                    End Try
                End If

                Dim dsToUpdate As New DataTable("TABENC")
                Dim strSql As String

                Try
                    ' Drops the existing TAB_ENC table when it exists. Errors are ignored, so the
                    ' SELECT INTO below runs either way.
                    strSql = "IF OBJECT_ID('" & TAB_ENC.Trim & "') IS NOT NULL DROP TABLE " & TAB_ENC.Trim
                    Call SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                Catch
                End Try

                ' The query is upper-cased and split at its first WHERE, with " INTO <TAB_ENC> "
                ' placed before that WHERE. "select a from t where b=1" becomes "SELECT A FROM T
                ' INTO TABX WHERE B=1 ". Quoted filter values are upper-cased too. A query with no
                ' WHERE makes Mid raise, and the outer handler reports it.
                strSql = Mid(sql.Trim.ToUpper, 1, InStr(sql.Trim.ToUpper, "WHERE") - 1) & " INTO " & TAB_ENC.Trim & " " & Mid(sql.Trim.ToUpper, InStr(sql.Trim.ToUpper, "WHERE")) & " "

                dsToUpdate.Clear()
                Dim sqlConect As SqlClient.SqlConnection
                Dim sqlCmd As SqlClient.SqlCommand
                Dim sda As SqlClient.SqlDataAdapter
                Try
                    sqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                    sqlConect.Open()

                    sqlCmd = New SqlClient.SqlCommand
                    sqlCmd.Connection = sqlConect
                    ' Allows the statement up to 999 seconds before the command times out.
                    sqlCmd.CommandTimeout = 999
                    sqlCmd.CommandText = strSql
                    sda = New SqlClient.SqlDataAdapter(sqlCmd)
                    sda.Fill(dsToUpdate)
                Catch ex As Exception
                    MessageBox.Show("Error al relacionar la TAB_ENC del Template:" & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try

                ' Picks the highest CVE_DOC among rows with ACTIVE_HIST_VERS=1. The statements
                ' that follow use it in order: mark FILES, copy to TMPBLOQ only if absent, rename
                ' every FILE_NAME, then build FILE_PATH. The path step must follow the rename
                ' because it reads the new FILE_NAME.
                strSql = "SELECT MAX(CVE_DOC) AS CVE_DOC FROM " & TAB_ENC.Trim & " WHERE ACTIVE_HIST_VERS=1"
                Dim dt_books = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
                If Not dt_books Is Nothing AndAlso dt_books.Rows.Count > 0 Then
                    strSql = "update " & TAB_ENC.Trim & " set FILES = 1 where CVE_DOC = " & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & " "
                    SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                    strSql = "insert into TMPBLOQ select * from " & TAB_ENC.Trim & " where CVE_DOC = " & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & " and not exists (select 1 from TMPBLOQ where CVE_DOC = " & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & ")"
                    SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                    ' With a chosen id of 57, that row gets "57.doc" and its path below becomes
                    ' "57//57.doc". Every other row, for example id 12, gets "12NOCONSIDERAR.doc".
                    strSql = "update " & TAB_ENC.Trim & " set FILE_NAME = CASE WHEN cve_doc = " & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & " then cast( CVE_DOC as VARCHAR(250))+ '.doc' ELSE  cast( CVE_DOC as VARCHAR(250)) +'NOCONSIDERAR.doc' END"
                    SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                    strSql = "UPDATE " & TAB_ENC.Trim & " set FILE_PATH = CASE WHEN CVE_DOC = " & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & " THEN '" & dt_books.Rows(0).Item("CVE_DOC").ToString.Trim & "//' + FILE_NAME ELSE FILE_PATH END"
                    SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                End If
                Application.DoEvents()

                ' Stamps every row of TAB_ENC with this book's key through the sqlCamposENC
                ' subquery. It reuses the command and open connection from the SELECT INTO step.
                strSql = "update " & TAB_ENC.Trim & " set CVE_BLOQ = (" & sqlCamposENC & ")"
                sqlCmd.CommandText = strSql
                sda = New SqlClient.SqlDataAdapter(sqlCmd)
                dsToUpdate.Clear()
                sda.Fill(dsToUpdate)

                ' Copies the rows for this book that were modified today by the current user.
                ' FHA_mod is compared with today's short date as text in the current culture, and
                ' usuario with gUsuario.Iniciales.
                strSql = "insert into TMPBLOQ select * from " & TAB_ENC.Trim & " where cve_bloq =  " & CStr(CVE_BLOQ) & " and FHA_mod = '" & Now.ToShortDateString() &
                         "' and [usuario] = '" & gUsuario.Iniciales & "'"
                SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)
                Application.DoEvents()
            Catch ex As Exception
                ' The message also includes the stack trace, unlike the other handlers in this
                ' class.
                MessageBox.Show("Error al refrescar vista de TabEnc: No se encontró vista asociada:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Application.DoEvents()
            End Try
        End Sub

        ''' <summary>
        ''' Numbers are parsed with invariant culture and NumberStyles.Number, which allows a sign,
        ''' thousands separators and a decimal point but no exponent. "1,234.5" becomes 1234.5 and
        ''' "-3" becomes -3. "1e5" and "12abc" become quoted text, and "O'Neil" becomes 'O''Neil'.
        ''' </summary>
        Private Shared Function ToSqlLiteral(ByVal value As String) As String
            Dim number As Decimal
            If Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, number) Then
                Return number.ToString(CultureInfo.InvariantCulture)
            End If
            Return "'" & Replace(value, "'", "''") & "'"
        End Function

        Public Function getWorkSpaceReportTable() As DataTable
            Dim Result As DataTable = Nothing
            Try
                ' Requires CONFIG to exist with a non-empty connection string. The TMPBLOQ rows
                ' for this key are returned only when the loaded row marks the book as a work
                ' area; otherwise the result is Nothing after a message.
                If Not CONFIG Is Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                    If es_AreaTrabajo Then
                        Dim strSql = "SELECT * FROM TMPBLOQ WHERE CVE_BLOQ=" & _CVE_BLOQ
                        Result = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
                    Else
                        MessageBox.Show("El bloque especificado NO es un Area de Trabajo", "Error Libro", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    MessageBox.Show("Database Connection is required ... Aborting Operation.", "Error Data Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return Result
        End Function

        Private Function chkBook(ByVal bookType As String) As Boolean
            Dim result As Boolean
            Try
                If bookType.Trim <> String.Empty Then
                    ' The book type is placed in the query as a column name. "EXCEL", for example,
                    ' checks whether any book has EXCEL=1. The result is True when at least one
                    ' row matches and False otherwise or on error.
                    Dim strSql As String = String.Format("SELECT * FROM BLOQUE WHERE {0}=1", bookType)
                    Dim _dtDatos As New DataTable()
                    Dim sqlCmd As SqlCommand
                    Dim sqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                    sqlConect.Open()
                    sqlCmd = New SqlClient.SqlCommand
                    With sqlCmd
                        .Connection = sqlConect
                        .CommandType = CommandType.Text
                        .CommandText = strSql
                        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCmd)
                        sqlDA.Fill(_dtDatos)
                        If _dtDatos.Rows.Count > 0 Then
                            result = True
                        Else
                            result = False
                        End If
                    End With
                Else
                    MessageBox.Show("Book Type is required ... Aborting Operation.", "Error Data Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = False
                End If
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return result
        End Function
        Public Function getDetailDescription() As String
            Dim Result As String = String.Empty
            Dim itemSection As String = String.Empty
            Dim strsqlSection As String = String.Empty
            Dim TAB_Descrip As String = Nothing
            Try
                ' When all five partial names are blank, the result is DES_BLOQ without any query.
                Dim TABCVE_Desc = _partialName1 & _partialName2 & _partialName3 & _partialName4 & _partialName5
                If TABCVE_Desc.Trim <> String.Empty Then
                    Dim dt_Config As DataTable = CLS_CONFIGIMPORTEXCEL.getConfigTable2(_CVE_DOC)
                    Dim cveEst As CLS_TAB_EST
                    If Not dt_Config Is Nothing AndAlso dt_Config.Rows.Count > 0 Then
                        ' Partial name n reads row n-1 of the configuration table for its CVE_EST.
                        ' The table must hold a row for every non-blank partial name. Otherwise
                        ' the indexing raises, and the method returns Nothing after the message.
                        For iRow = 0 To 4
                            Select Case iRow
                                Case = 0
                                    itemSection = _partialName1
                                Case = 1
                                    itemSection = _partialName2
                                Case = 2
                                    itemSection = _partialName3
                                Case = 3
                                    itemSection = _partialName4
                                Case = 4
                                    itemSection = _partialName5
                            End Select
                            If itemSection.Trim <> String.Empty Then
                                cveEst = New CLS_TAB_EST(CInt(dt_Config.Rows(iRow).Item("CVE_EST")))
                                If cveEst.CAMPO1.Trim <> String.Empty AndAlso cveEst.TABNOM.Trim <> String.Empty Then
                                    ' Builds a SELECT of CAMPO1 plus any non-blank CAMPO2 to
                                    ' CAMPO4 from TABNOM, with the columns separated by commas.
                                    Dim strsql As String = "SELECT " & cveEst.CAMPO1 & " " & IIf(cveEst.CAMPO2.Trim <> String.Empty, ", " & cveEst.CAMPO2 & " ", String.Empty) & IIf(cveEst.CAMPO3.Trim <> String.Empty, ", " & cveEst.CAMPO3 & " ", String.Empty) & IIf(cveEst.CAMPO4.Trim <> String.Empty, ", " & cveEst.CAMPO4 & " ", String.Empty) & " FROM " & cveEst.TABNOM & " "
                                    Dim dtTabEst As DataTable
                                    Dim sqlFULL As String
                                    Dim dtSection As DataTable
                                    ' This probe query reads the table only to learn the data type
                                    ' of CAMPO1 and choose how to write the comparison value.
                                    dtTabEst = SqlHelper.ExecuteDatatable(strsql & " WHERE 1 = 1 ", CONFIG.CONN_STRING_BOOK)
                                    ' When the probe returns nothing, strsqlSection keeps the
                                    ' clause from the previous partial name, or stays empty the
                                    ' first time. In that case the whole table is queried and its
                                    ' first row is used.
                                    If Not dtTabEst Is Nothing AndAlso dtTabEst.Columns.Count > 0 Then
                                        ' String and DateTime columns get a quoted value with
                                        ' inner quotes doubled. Other types get the raw text; for
                                        ' example, "15" gives "WHERE CAMPO1 = 15".
                                        Dim tipoCve1 As Boolean = GetType(System.String).Equals(dtTabEst.Columns(cveEst.CAMPO1).DataType) OrElse GetType(System.DateTime).Equals(dtTabEst.Columns(cveEst.CAMPO1).DataType)
                                        If tipoCve1 Then
                                            strsqlSection = "WHERE " & cveEst.CAMPO1 & " = '" & Replace(itemSection, "'", "''") & "' "
                                        Else
                                            strsqlSection = "WHERE " & cveEst.CAMPO1 & " = " & itemSection & ""
                                        End If
                                    End If

                                    sqlFULL = strsql & strsqlSection
                                    dtSection = SqlHelper.ExecuteDatatable(sqlFULL, CONFIG.CONN_STRING_BOOK)
                                    If Not dtSection Is Nothing AndAlso dtSection.Rows.Count > 0 Then
                                        ' Sections are joined with " , " and fields within a
                                        ' section with ", ". Sections "A, B" and "C" therefore
                                        ' give "A, B , C". Each section uses only the first
                                        ' matching row.
                                        Result = Result & IIf(Result <> String.Empty, " , ", String.Empty)
                                        Result = Result & dtSection.Rows(0).Item(cveEst.CAMPO1)
                                        If cveEst.CAMPO2 <> String.Empty AndAlso dtSection.Columns.Contains(cveEst.CAMPO2) Then Result = Result & ", " & dtSection.Rows(0).Item(cveEst.CAMPO2)
                                        If cveEst.CAMPO3 <> String.Empty AndAlso dtSection.Columns.Contains(cveEst.CAMPO3) Then Result = Result & ", " & dtSection.Rows(0).Item(cveEst.CAMPO3)
                                        If cveEst.CAMPO4 <> String.Empty AndAlso dtSection.Columns.Contains(cveEst.CAMPO4) Then Result = Result & ", " & dtSection.Rows(0).Item(cveEst.CAMPO4)
                                    End If
                                End If
                            End If
                        Next
                        ' Falls back to DES_BLOQ when no section produced any text.
                        If Result <> String.Empty Then
                            TAB_Descrip = Result
                        Else
                            TAB_Descrip = Me.DES_BLOQ
                        End If
                    Else
                        TAB_Descrip = Me.DES_BLOQ
                    End If
                Else
                    TAB_Descrip = Me.DES_BLOQ
                End If
            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return TAB_Descrip
        End Function
        Public Shared Function GetAllDescBloques() As DataTable
            Dim _dtDatos As New DataTable
            Dim Result As DataTable = Nothing
            Try

                ' Only books with status 'A' are returned, so books marked 'I' by deleteLogico
                ' drop out.
                Dim sql As String = "SELECT * FROM BLOQUE WHERE ESTATUS ='A'"

                Dim SqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                SqlConect.Open()
                Dim sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = SqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sql
                    Dim sqlDa As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlDa.Fill(_dtDatos)
                    Result = _dtDatos

                End With

            Catch ex As Exception
                MessageBox.Show("Ha ocurrido un error en el método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return Result
        End Function
        Public Shared Function getCveBloqfromTableName(ByVal TableName As String) As Integer
            Dim Result As Integer
            Dim sqlSB As String
            Dim SqlCmd As SqlClient.SqlCommand
            Dim sqlConect As SqlClient.SqlConnection
            Dim sqlDA As SqlClient.SqlDataAdapter
            Dim dtBus As New DataTable
            Try
                ' Matches either the book whose TAB_ENC equals the name, or the book of the first
                ' CAMPOSPLANTBLOQ row whose id appears in a TAB_ESTRUCTURA row with nom_campo and
                ' titulo both 'CVE_EST' and tabnom equal to the name.
                sqlSB = "SELECT * from BLOQUE where CVE_BLOQ in (select top 1 CVE_BLOQ from CAMPOSPLANTBLOQ" &
                        " where id_campoplantbloq in (select id_det_campoplant from TAB_ESTRUCTURA" &
                        " where nom_campo='CVE_EST' and titulo='CVE_EST' and tabnom=@TableName)) or TAB_ENC=@TableName"

                sqlConect = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                sqlConect.Open()
                SqlCmd = New SqlClient.SqlCommand

                With SqlCmd
                    .Connection = sqlConect
                    .CommandType = CommandType.Text
                    .CommandText = sqlSB
                    .Parameters.AddWithValue("@TableName", TableName.Trim)

                    sqlDA = New SqlClient.SqlDataAdapter(SqlCmd)
                    sqlDA.Fill(dtBus)

                End With

                ' Returns the first matching key, or 0 when nothing matches. A Nothing name raises
                ' at Trim, is reported, and also yields 0.
                If dtBus.Rows.Count > 0 AndAlso Not IsDBNull(dtBus.Rows.Item(0)("CVE_BLOQ")) Then
                    Result = CInt(dtBus.Rows.Item(0)("CVE_BLOQ"))
                Else
                    Result = 0
                End If

            Catch ex As Exception
                MessageBox.Show("Error al obtener DesBloque:" & vbCrLf & ex.TargetSite.Name & vbCrLf & ex.Message, "Error integral", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return Result
        End Function

#End Region

    End Class
End Namespace
