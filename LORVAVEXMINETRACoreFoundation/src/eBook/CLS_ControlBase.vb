' Holds the settings of one template element and saves them to the book database through stored
' procedures. Each setting lives in a private field. Many string setters cut the value to a fixed
' length, and most string getters trim it. Insert and Update_ pick procedures from the element
' type in TipoCampo and build an EXEC batch whose values all go through Arg. RunScalar then binds
' the collected values as numbered parameters and runs the batch on its own connection. Position,
' tab order and width are read from the control itself when a save method runs, so they must be
' set before saving.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook
    ''' <summary>
    ''' Most flags, such as Obligatorio, Duplicado and Relacional, are kept as short text codes that
    ''' default to "0". Only Multilinea and HourType are Booleans, and the save methods send them as
    ''' "1"/"0" text and as the integers 1/0 respectively.
    ''' </summary>
    Public Class CLS_ControlBase

        Private _ID As Integer
        Private _Descripcion As String = String.Empty
        Private _Obligatorio As String = "0"
        Private _Configuracion As Integer = 0
        Private _Campo_Padre As String = String.Empty
        Private _Campo_Filtro As String = String.Empty
        Private _Tabla_BNG As Integer
        Private _Nombre_Campo_BNG As String = String.Empty
        Private _Es_Campo_Llave_BNG As String = ""
        Private _ID_Plantilla As Integer
        Private _TipoCampo As String = String.Empty
        Private _Oculto As String = ""
        Private _Multilinea As Boolean = False
        Private _Password As String = String.Empty
        Private _TablaPassword As Integer
        ''' <summary>
        ''' Sent by Insert only for TXT, CHK, IDT and IMG elements, and by both Update_ statements
        ''' for those types. It is 50 unless changed.
        ''' </summary>
        Private _Longitud As Integer = 50
        Private _Validacion As String = String.Empty
        Private _Reservado As Integer
        Private _esCampoBase As String = "0"
        Private _ID_Datos As Integer
        Private _NombreColumna As String = String.Empty
        Private _WebService As String = String.Empty
        Private _Duplicado As String = "0"
        Private _Multiple As String = "0"
        Private _Formula As String = String.Empty
        Private _Letra As String = String.Empty
        Private _OrdenCalculo As Integer = 0
        Private _SoloLectura As String = ""
        Private _Relacional As String = "0"
        Private _Nombre As String = String.Empty
        Private _Documentacion As String = String.Empty
        Private _ValidacionEspecial As String = String.Empty
        Private _FuncionEspecial As String = String.Empty
        Private _FuncionAutomatica As String = ""
        Private _LinkaVista As Integer = 0
        Private _DefValue As String = String.Empty
        Private _HourType As Boolean = False
        Private _PageIndex As Integer = 0
        Private _FieldIsEmail As Integer = 0
        Private _ActualizaChecka As String = String.Empty
        Private _LinkToBook As Integer
        ''' <summary>
        ''' Every save call that includes this enum sends it as its integer value through CInt.
        ''' Update_ does so only in its first statement.
        ''' </summary>
        Private _EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        Private _DisplayFormat As String = String.Empty
        ''' <summary>
        ''' These two fields have no initializer, so they start as Nothing. Arg replaces Nothing
        ''' with an empty string before the value is bound.
        ''' </summary>
        Private _FunctionInParameters As String
        Private _FunctionOutParameters As String

        ''' <summary>
        ''' Starting width of 110. Insert still sends a fixed 112 for CHK elements instead of this
        ''' width, while Update_ sends the actual width for every type.
        ''' </summary>
        Sub New()
            Me.Width = 110
        End Sub

#Region "Entity Properties"

        ''' <summary>
        ''' Neither Insert nor Update_ sends ID. Update_ identifies the stored record through
        ''' ID_Datos instead.
        ''' </summary>
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return _Descripcion.Trim()
            End Get
            Set(ByVal value As String)
                ' Keeps at most the first 50 characters, so a 60-character text is stored as
                ' characters 1 to 50. The getter trims, but Insert passes the raw field, so
                ' trailing spaces still reach the database there.
                _Descripcion = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Obligatorio() As String
            Get
                Return _Obligatorio
            End Get
            Set(ByVal value As String)
                ' Only the first character is kept, so "10" is stored as "1". Unlike most string
                ' getters here, the getter returns the value untrimmed.
                _Obligatorio = Mid(value, 1, 1)
            End Set
        End Property

        Public Property Configuracion() As Integer
            Get
                Return _Configuracion
            End Get
            Set(ByVal value As Integer)
                _Configuracion = value
            End Set
        End Property

        Public Property esCampoBase() As String
            Get
                Return _esCampoBase.Trim()
            End Get
            Set(ByVal value As String)
                ' Keeps only the first character, like Obligatorio, but the getter trims.
                _esCampoBase = Mid(value, 1, 1)
            End Set
        End Property

        Public Property Campo_Padre() As String
            Get
                Return _Campo_Padre.Trim()
            End Get
            Set(ByVal value As String)
                _Campo_Padre = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Campo_Filtro() As String
            Get
                Return _Campo_Filtro.Trim()
            End Get
            Set(ByVal value As String)
                _Campo_Filtro = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Tabla_BNG() As Integer
            Get
                Return _Tabla_BNG
            End Get
            Set(ByVal value As Integer)
                _Tabla_BNG = value
            End Set
        End Property

        Public Property Nombre_Campo_BNG() As String
            Get
                Return _Nombre_Campo_BNG.Trim()
            End Get
            Set(ByVal value As String)
                _Nombre_Campo_BNG = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Es_Campo_Llave_BNG() As String
            Get
                Return _Es_Campo_Llave_BNG.Trim()
            End Get
            Set(ByVal value As String)
                ' Keeps at most two characters. Oculto, ActualizaChecka and Password are cut the
                ' same way, so "abc" is stored as "ab".
                _Es_Campo_Llave_BNG = Mid(value, 1, 2)
            End Set
        End Property

        Public Property ID_Plantilla() As Integer
            Get
                Return _ID_Plantilla
            End Get
            Set(ByVal value As Integer)
                _ID_Plantilla = value
            End Set
        End Property

        Public Property TipoCampo() As String
            Get
                Return _TipoCampo.Trim()
            End Get
            Set(ByVal value As String)
                ' Not truncated. Both save methods compare the trimmed, upper-cased value, so "txt
                ' " selects the same branch as "TXT", and an unknown type saves nothing.
                _TipoCampo = value
            End Set
        End Property

        Public Property Oculto() As String
            Get
                Return _Oculto.Trim()
            End Get
            Set(ByVal value As String)
                _Oculto = Mid(value, 1, 2)
            End Set
        End Property

        Public Property ActualizaChecka() As String
            Get
                Return _ActualizaChecka.Trim()
            End Get
            Set(ByVal value As String)
                _ActualizaChecka = Mid(value, 1, 2)
            End Set
        End Property

        ''' <summary>
        ''' Only SEC elements send Password, TablaPassword and WebService, both in Insert and in
        ''' both Update_ statements.
        ''' </summary>
        Public Property Password() As String
            Get
                Return _Password.Trim()
            End Get
            Set(ByVal value As String)
                _Password = Mid(value, 1, 2)
            End Set
        End Property

        Public Property TablaPassword() As Integer
            Get
                Return _TablaPassword
            End Get
            Set(ByVal value As Integer)
                _TablaPassword = value
            End Set
        End Property

        Public Property Longitud() As Integer
            Get
                Return _Longitud
            End Get
            Set(ByVal value As Integer)
                _Longitud = value
            End Set
        End Property

        Public Property Validacion() As String
            Get
                Return _Validacion.Trim()
            End Get
            Set(ByVal value As String)
                ' Sent only for LBL elements, by Insert and by both Update_ statements.
                _Validacion = value
            End Set
        End Property

        Public Property ID_Datos() As Integer
            Get
                Return _ID_Datos
            End Get
            Set(ByVal value As Integer)
                _ID_Datos = value
            End Set
        End Property

        Public Property NombreColumna() As String
            Get
                Return _NombreColumna.Trim()
            End Get
            Set(ByVal value As String)
                _NombreColumna = Mid(value, 1, 50)
            End Set
        End Property

        Public Property WebService() As String
            Get
                Return _WebService.Trim()
            End Get
            Set(ByVal value As String)
                _WebService = value
            End Set
        End Property

        Public Property Duplicado() As String
            Get
                Return _Duplicado.Trim()
            End Get
            Set(ByVal value As String)
                _Duplicado = value
            End Set
        End Property

        Public Property Multiple() As String
            Get
                Return _Multiple.Trim()
            End Get
            Set(ByVal value As String)
                _Multiple = value
            End Set
        End Property

        Public Property Formula() As String
            Get
                Return _Formula.Trim()
            End Get
            Set(ByVal value As String)
                ' Formula and OrdenCalculo are sent only for LBL elements. Update_'s second LBL
                ' statement names them @Calculo and @OrdenCalculo.
                _Formula = value
            End Set
        End Property

        Public Property Letra() As String
            Get
                Return _Letra.Trim()
            End Get
            Set(ByVal value As String)
                ' Insert for LBL requires this to be non-empty and to start with a letter. Update_
                ' never sends it.
                _Letra = value
            End Set
        End Property

        Public Property OrdenCalculo() As Integer
            Get
                Return _OrdenCalculo
            End Get
            Set(ByVal value As Integer)
                _OrdenCalculo = value
            End Set
        End Property

        Public Property SoloLectura() As String
            Get
                Return _SoloLectura.Trim()
            End Get
            Set(ByVal value As String)
                _SoloLectura = value
            End Set
        End Property

        ''' <summary>
        ''' Sent as the text "1" or "0", and only for TXT, CHK, IDT and IMG elements.
        ''' </summary>
        Public Property Multilinea() As Boolean
            Get
                Return _Multilinea
            End Get
            Set(ByVal value As Boolean)
                _Multilinea = value
            End Set
        End Property

        Public Property Relacional() As String
            Get
                Return _Relacional.Trim()
            End Get
            Set(ByVal value As String)
                _Relacional = value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return _Nombre.Trim()
            End Get
            Set(ByVal value As String)
                ' Cut to 50 characters. Insert checks the trimmed name against reserved names
                ' before anything runs, and the update statements use the trimmed name to locate
                ' the field.
                _Nombre = Mid(value, 1, 50)
            End Set
        End Property

        Public Property Documentacion() As String
            Get
                Return _Documentacion.Trim()
            End Get
            Set(ByVal value As String)
                ' Keeps at most 200 characters, the longest limit in this class.
                _Documentacion = Mid(value, 1, 200)
            End Set
        End Property

        Public Property ValidacionEspecial() As String
            Get
                Return _ValidacionEspecial.Trim()
            End Get
            Set(ByVal value As String)
                _ValidacionEspecial = value
            End Set
        End Property

        Public Property FuncionEspecial() As String
            Get
                Return _FuncionEspecial.Trim()
            End Get
            Set(ByVal value As String)
                _FuncionEspecial = value
            End Set
        End Property

        Public Property FuncionAutomatica() As String
            Get
                Return _FuncionAutomatica.Trim()
            End Get
            Set(ByVal value As String)
                _FuncionAutomatica = value
            End Set
        End Property

        Public Property LinkToBook() As Integer
            Get
                Return _LinkToBook
            End Get
            Set(ByVal value As Integer)
                ' LinkToBook and LinkaVista are sent only for LBL elements.
                _LinkToBook = value
            End Set
        End Property

        Public Property LinkaVista() As Integer
            Get
                Return _LinkaVista
            End Get
            Set(ByVal value As Integer)
                _LinkaVista = value
            End Set
        End Property

        Public Property DefValue() As String
            Get
                Return _DefValue.Trim()
            End Get
            Set(ByVal value As String)
                _DefValue = value
            End Set
        End Property

        Public Property HourType() As Boolean
            Get
                Return _HourType
            End Get
            Set(ByVal value As Boolean)
                ' Sent as the integer 1 or 0, and only for TXT, CHK, IDT and IMG elements.
                _HourType = value
            End Set
        End Property

        ''' <summary>
        ''' Category and Description are read by design-time property grids through
        ''' System.ComponentModel. They do not change run-time behavior.
        ''' </summary>
        <Category("Design"), Description("Indicates the page number that contains the control.")>
        Public Property PAGEINDEX() As Integer
            Get
                Return _PageIndex
            End Get
            Set(ByVal value As Integer)
                _PageIndex = value
            End Set
        End Property

        Public Property FieldIsEmail() As Integer
            Get
                Return _FieldIsEmail
            End Get
            Set(ByVal value As Integer)
                ' An integer rather than a text flag, sent only for TXT, CHK, IDT and IMG
                ' elements.
                _FieldIsEmail = value
            End Set
        End Property

        Public Property EnvironmentVariable() As CLS_EnvironmentVariables.eVariable
            Get
                Return _EnvironmentVariable
            End Get
            Set(ByVal value As CLS_EnvironmentVariables.eVariable)
                _EnvironmentVariable = value
            End Set
        End Property

        Public Property DisplayFormat() As String
            Get
                ' Unlike most string getters here, this and the two function-parameter getters
                ' return the value untrimmed.
                Return _DisplayFormat
            End Get
            Set(ByVal value As String)
                _DisplayFormat = value
            End Set
        End Property

        Public Property FunctionInParameters() As String
            Get
                Return _FunctionInParameters
            End Get
            Set(ByVal value As String)
                _FunctionInParameters = value
            End Set
        End Property

        Public Property FunctionOutParameters() As String
            Get
                Return _FunctionOutParameters
            End Get
            Set(ByVal value As String)
                _FunctionOutParameters = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Creates the element's record with one creation procedure chosen from TipoCampo. It
        ''' returns the first column of the first row that procedure yields, as an integer. It
        ''' returns 0 when the name is reserved, the type is unhandled, an LBL lacks a valid Letra,
        ''' no value or NULL comes back, or an error occurs. Errors are shown in a message box,
        ''' never thrown.
        ''' </summary>
        Public Function Insert() As Integer
            Dim strSQL As String = String.Empty
            Dim args As New List(Of Object)
            Dim ret As Integer = 0
            Try
                ' Nothing is built or run for a reserved name. Only the message in the Else branch
                ' results.
                If Not isReservedName(_Nombre.Trim()) Then
                    ' There is no Case Else, so any other type leaves strSQL empty, nothing is
                    ' executed, and 0 is returned.
                    Select Case _TipoCampo.Trim().ToUpper()
                        Case "TXT", "CHK", "IDT", "IMG"
                            ' All four types fill the same argument position. CHK sends "1", TXT
                            ' sends "0", and IDT and IMG send a table name.
                            Dim TblName As String = String.Empty
                            If _TipoCampo.Trim().ToUpper() = "CHK" Then
                                TblName = "1"
                            ElseIf _TipoCampo.Trim().ToUpper() = "IDT" Then
                                TblName = "eBookDetalleIDT"
                            ElseIf _TipoCampo.Trim().ToUpper() = "IMG" Then
                                TblName = "eBookDetalleIMG"
                            Else
                                TblName = "0"
                            End If

                            ' This procedure takes positional arguments, so the order of the Arg
                            ' calls must match its parameter list exactly. Inserting or moving one
                            ' call shifts every later value. The third argument is a literal NULL,
                            ' and ID_Plantilla is sent three times.
                            strSQL = "EXEC spCR_eBookDetalleTXT " & Arg(args, _Nombre.Trim()) & ", " & Arg(args, _ID_Plantilla) & ", NULL"
                            ' Negative coordinates are clamped to zero, so a Location of (-5, 30)
                            ' is sent as 0 and 30. Width is the control's Width for TXT, IDT and
                            ' IMG but a fixed 112 for CHK.
                            strSQL &= ", " & Arg(args, _ID_Plantilla) & "," & Arg(args, _Descripcion) & "," & Arg(args, TblName) & "," & Arg(args, _Configuracion) & ", " & Arg(args, _Obligatorio) & ", " &
                                Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & "," & Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & "," & " " & Arg(args, _Longitud) & "," & Arg(args, Me.TabIndex) & "," &
                                Arg(args, IIf(_TipoCampo.Trim().ToUpper() = "TXT" OrElse _TipoCampo.Trim().ToUpper() = "IDT" OrElse _TipoCampo.Trim().ToUpper() = "IMG", Me.Width, 112)) & ", " &
                                Arg(args, _NombreColumna) & ", " & Arg(args, _Campo_Padre) & ", " & Arg(args, _Campo_Filtro) & ", " & Arg(args, ID_Plantilla) & ", " & Arg(args, _Nombre_Campo_BNG) & ", " & Arg(args, _Es_Campo_Llave_BNG) & ", " & Arg(args, _Tabla_BNG) & ", " &
                                Arg(args, _Oculto) & "," & Arg(args, _ActualizaChecka) & ", " & Arg(args, _Duplicado) & ", " & Arg(args, Multiple) & ", " & Arg(args, SoloLectura) & "," & Arg(args, _esCampoBase) & "," & Arg(args, _Relacional) & ", " & Arg(args, _Nombre) & ", " &
                                Arg(args, _Documentacion) & ", " & Arg(args, _ValidacionEspecial) & ", " & Arg(args, _FuncionEspecial) & ", " & Arg(args, _FuncionAutomatica) & ", " & Arg(args, _DefValue) & "," &
                                Arg(args, IIf(_HourType, 1, 0)) & "," & Arg(args, _PageIndex) & "," & Arg(args, IIf(_Multilinea, "1", "0")) & "," & Arg(args, _FieldIsEmail) & "," & Arg(args, CInt(_EnvironmentVariable)) & "," &
                                Arg(args, _DisplayFormat) & "," & Arg(args, FunctionInParameters) & "," & Arg(args, FunctionOutParameters)
                            ' The trailing line break only ends the command text. It adds no
                            ' parameter.
                            strSQL &= vbCrLf
                        Case "SEC"
                            ' Compared with the TXT branch, this sends '1' and NULL as literals in
                            ' the text and binds no Longitud or Width. It adds Password,
                            ' TablaPassword and WebService instead.
                            strSQL = "EXEC spCR_eBookDetalleSEC " & Arg(args, _Nombre.Trim()) & ", " & Arg(args, _ID_Plantilla) & ", NULL"
                            strSQL &= ", " & Arg(args, _ID_Plantilla) & "," & Arg(args, _Descripcion) & "," & Arg(args, _Configuracion) & "," & Arg(args, Obligatorio) & ", " &
                                Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & "," & Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & "," & "'1', " & Arg(args, Me.TabIndex) & ", NULL, " &
                                Arg(args, _NombreColumna) & ", " & Arg(args, _Campo_Padre) & ", " & Arg(args, _Campo_Filtro) & ", " & Arg(args, _ID_Plantilla) & "," & Arg(args, _Nombre_Campo_BNG) & "," & Arg(args, _Es_Campo_Llave_BNG) & "," & Arg(args, _Tabla_BNG) & "," &
                                Arg(args, _Password) & "," & Arg(args, _Oculto) & ", " & Arg(args, _ActualizaChecka) & ", " & Arg(args, _TablaPassword) & "," & Arg(args, _WebService) & ", " & Arg(args, _Duplicado) & ", " & Arg(args, _SoloLectura) & ", " & Arg(args, _esCampoBase) & ", " & Arg(args, _Relacional) & ", " &
                                Arg(args, _Nombre) & ", " & Arg(args, _Documentacion) & ", " & Arg(args, _ValidacionEspecial) & ", " & Arg(args, _FuncionEspecial) & ", " & Arg(args, _FuncionAutomatica) & ", " & Arg(args, _DefValue) & "," &
                                Arg(args, _PageIndex) & "," & Arg(args, CInt(_EnvironmentVariable)) & "," & Arg(args, _DisplayFormat) & "," & Arg(args, FunctionInParameters) & "," & Arg(args, FunctionOutParameters)
                            strSQL &= vbCrLf
                        Case "LBL"
                            ' AndAlso stops the index read when the trimmed value is empty.
                            ' Char.IsLetter tests the untrimmed first character, so "A1" passes
                            ' and " A" fails. On failure only a message is shown; strSQL stays
                            ' empty and nothing is saved.
                            If _Letra.Trim() <> String.Empty AndAlso Char.IsLetter(_Letra(0)) Then
                                strSQL = "EXEC spCR_eBookDetalleLBL " & Arg(args, _Nombre.Trim()) & ", " & Arg(args, _ID_Plantilla) & ", NULL"
                                ' In this procedure Obligatorio comes before Configuracion, the
                                ' reverse of the TXT and SEC calls. Keep that order when editing.
                                strSQL &= ", " & Arg(args, _ID_Plantilla) & "," & Arg(args, _Descripcion) & "," & Arg(args, Obligatorio) & "," & Arg(args, _Configuracion) & "," &
                                    Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & "," & Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & "," & Arg(args, Me.TabIndex) & "," & Arg(args, Me.Width) & "," &
                                    Arg(args, _NombreColumna) & "," & Arg(args, _Validacion) & "," & Arg(args, _Campo_Padre) & ", " & Arg(args, _Campo_Filtro) & ", " & Arg(args, _ID_Plantilla) & ", " & Arg(args, _Nombre_Campo_BNG) & ", " & Arg(args, _Es_Campo_Llave_BNG) & ", " & Arg(args, _Tabla_BNG) & ", " &
                                    Arg(args, _Oculto) & "," & Arg(args, _ActualizaChecka) & "," & Arg(args, _Formula) & ", " & Arg(args, _Letra) & ", " & Arg(args, _OrdenCalculo) & ", " & Arg(args, _Duplicado) & ", " & Arg(args, _SoloLectura) & ", " & Arg(args, _esCampoBase) & ", " & Arg(args, _Relacional) & ", " & Arg(args, _Nombre) & ", " &
                                    Arg(args, _Documentacion) & ", " & Arg(args, _ValidacionEspecial) & ", " & Arg(args, _FuncionEspecial) & ", " & Arg(args, _FuncionAutomatica) & ", " & Arg(args, LinkToBook) & "," & Arg(args, _LinkaVista) & ", " & Arg(args, _DefValue) & "," &
                                    Arg(args, _PageIndex) & "," & Arg(args, CInt(_EnvironmentVariable)) & "," & Arg(args, _DisplayFormat) & "," & Arg(args, FunctionInParameters) & "," & Arg(args, FunctionOutParameters)
                                strSQL &= vbCrLf
                            Else
                                MessageBox.Show("Label property Text cannot be empty." & vbCrLf & _Descripcion & ".", "Add element", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                    End Select
                    ' An empty strSQL means no branch produced a statement, so the database is not
                    ' contacted.
                    If strSQL.Trim() <> String.Empty Then
                        Dim result As Object = RunScalar(strSQL, args)
                        ' ExecuteScalar gives Nothing when no row comes back and DBNull for a NULL
                        ' value. Either case leaves ret at 0.
                        If result IsNot Nothing AndAlso Not IsDBNull(result) Then ret = CInt(result)
                    End If
                Else
                    MessageBox.Show(String.Format("The name of the control '{0}' is not available due that is a reserved word. Please change the name and try it again.",
                                                  _Descripcion),
                                    "Add element", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' ex.TargetSite names the method where the exception was raised, which can be
                ' inside RunScalar or the data provider rather than Insert itself.
                MessageBox.Show(String.Format("Se produjo un error al tratar de ejecutar el metodo {0}. {1}",
                                              ex.TargetSite.Name, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Saves the element's current settings for the record in ID_Datos. Each handled type sends
        ''' two procedure calls in one batch, and the scalar from that batch is returned as an
        ''' integer. It returns 0 for an unhandled type or after an error. Arguments are named here,
        ''' so their order inside a statement does not matter. There is no reserved-name or Letra
        ''' check.
        ''' </summary>
        Public Function Update_() As Integer
            Dim strSQL As String = String.Empty
            Dim args As New List(Of Object)
            Dim ret As Integer = 0
            Try
                ' There is no Case Else, so an unhandled type sends nothing and returns 0.
                Select Case _TipoCampo.Trim().ToUpper()
                    Case "TXT", "CHK", "IDT", "IMG"
                        ' Both statements share one args list, so numbering continues across them.
                        ' This statement binds 34 values, @p0 to @p33, and the second statement's
                        ' @Descripcion becomes @p34. @Opcion = 0 is written into the text rather
                        ' than bound.
                        strSQL = "EXEC spAX_eBookDetalleTXT @Descripcion = " & Arg(args, _Descripcion) & ", @PosX = " & Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & ", @PosY = " &
                            Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & ", @Longitud = " & Arg(args, Longitud) & ", @Obligatorio = " & Arg(args, Obligatorio) & ", @Configuracion = " & Arg(args, Configuracion) & ", @TabIndex = " & Arg(args, Me.TabIndex) & ", @Ancho = " & Arg(args, Me.Width) &
                            ", @CampoPadre = " & Arg(args, Campo_Padre) & ", @CampoFiltro = " & Arg(args, Campo_Filtro) & ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) &
                            ", @Oculto = " & Arg(args, Oculto) & ", " & "@ActualizaChecka = " & Arg(args, _ActualizaChecka) & ", " & "@SoloLectura = " & Arg(args, SoloLectura) & ", @Duplicado = " & Arg(args, Duplicado) & ", @Multiple = " & Arg(args, Multiple) & ", @EsCampoBase = " & Arg(args, esCampoBase) & ", @Relacional = " & Arg(args, Relacional) &
                            ", @Documentacion = " & Arg(args, Documentacion) & ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) & ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) &
                            ", @DefValue = " & Arg(args, DefValue.Trim()) & ", @HourType = " & Arg(args, IIf(_HourType, 1, 0)) & ", @PageIndex = " & Arg(args, _PageIndex) & ", @Multilinea = " & Arg(args, IIf(_Multilinea, "1", "0")) & ", @FieldIsEmail = " & Arg(args, _FieldIsEmail) &
                            ", @EnvironmentVariable = " & Arg(args, CInt(_EnvironmentVariable)) & ", @DisplayFormat = " & Arg(args, _DisplayFormat) & ", @FunctionInParameters = " & Arg(args, FunctionInParameters) & ", @FunctionOutParameters = " & Arg(args, FunctionOutParameters) &
                            ", @ID_Datos = " & Arg(args, ID_Datos) & ", @Opcion = " & "0;"
                        ' Repeats the shared settings under this procedure's own names (@Long,
                        ' @Cnfg, @Dup), keyed by the trimmed name and ID_Datos. Position, tab
                        ' order and width are not part of it.
                        strSQL &= " EXEC spAX_eBookDetalleCampo @Descripcion = " & Arg(args, _Descripcion) & ", @Long = " & Arg(args, Longitud) & ", @Cnfg = " & Arg(args, Configuracion) &
                            ", @CampoPadre = " & Arg(args, Campo_Padre) & ", @CampoFiltro = " & Arg(args, Campo_Filtro) & ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) &
                            ", @Dup = " & Arg(args, Duplicado) & ", @Multiple = " & Arg(args, Multiple) & ", @Relacional = " & Arg(args, Relacional) & ", @Documentacion = " & Arg(args, Documentacion) & ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) &
                            ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) & ", @HourType = " & Arg(args, IIf(_HourType, 1, 0)) & ", @Multilinea = " & Arg(args, IIf(_Multilinea, "1", "0")) &
                            ", @FieldIsEmail = " & Arg(args, _FieldIsEmail) & ", @FunctionIn = " & Arg(args, FunctionInParameters) & ", @FunctionOut = " & Arg(args, FunctionOutParameters) &
                            ", @NombreCampo = " & Arg(args, _Nombre.Trim()) & ", @eBook = " & Arg(args, ID_Datos) & ", @Tipo = " & "0;"
                    Case "SEC"
                        ' Sends the trimmed Descripcion through the property, where Insert sends
                        ' the raw field. It also sends the SEC-only Password, TablaPassword and
                        ' WebService values, and no width.
                        strSQL = "EXEC spAX_eBookDetalleSEC @Descripcion = " & Arg(args, Descripcion) & ", @PosX = " & Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & ", @PosY = " &
                            Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & ", @Oblig = " & Arg(args, Obligatorio) & ", @Conf = " & Arg(args, Configuracion) & ", @TabIndex = " & Arg(args, Me.TabIndex) &
                            ", @CampoPadre = " & Arg(args, Campo_Padre) & ", @CampoFiltro = " & Arg(args, Campo_Filtro) & ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) &
                            ", @Oculto = " & Arg(args, Oculto) & ", " & "@ActualizaChecka = " & Arg(args, _ActualizaChecka) & ", " & "@SoloLectura = " & Arg(args, SoloLectura) & ", @Password = " & Arg(args, Password) & ", @TablaPassword = " & Arg(args, TablaPassword) &
                            ", @WebService = " & Arg(args, WebService.Trim()) & ", @Duplicado = " & Arg(args, Duplicado) & ", @EsCampoBase = " & Arg(args, esCampoBase) & ", @Relacional = " & Arg(args, Relacional) & ", @Documentacion = " & Arg(args, Documentacion) &
                            ", @DefaultValue = " & Arg(args, DefValue) & ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) & ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) &
                            ", @Page = " & Arg(args, _PageIndex) & ", @EnvironmentVariable = " & Arg(args, CInt(_EnvironmentVariable)) & ", @DisplayFormat = " & Arg(args, _DisplayFormat) & ", @FunctionInParameters = " & Arg(args, FunctionInParameters) &
                            ", @FunctionOutParameters = " & Arg(args, FunctionOutParameters) & ", @eBook_ID = " & Arg(args, ID_Datos) & ", @Opcion = " & "0;"
                        ' Carries the SEC settings again without layout values, located by the
                        ' trimmed name and ID_Datos. It is closed with a semicolon like the first
                        ' statement.
                        strSQL &= " EXEC spAX_eBookDetalleEMP @Descripcion = " & Arg(args, Descripcion) & ", @Conf = " & Arg(args, Configuracion) & ", @CampoPadre = " & Arg(args, Campo_Padre) & ", @CampoFiltro = " & Arg(args, Campo_Filtro) &
                            ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) & ", @Pass = " & Arg(args, Password) & ", @TablaPassword = " & Arg(args, TablaPassword) &
                            ", @WebService = " & Arg(args, WebService.Trim()) & ", @Duplicado = " & Arg(args, Duplicado) & ", @Relacional = " & Arg(args, Relacional) & ", @Documentacion = " & Arg(args, Documentacion) & ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) &
                            ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) & ", @FunctionInParameters = " & Arg(args, FunctionInParameters) &
                            ", @FunctionOutParameters = " & Arg(args, FunctionOutParameters) & ", @Nombre = " & Arg(args, _Nombre.Trim()) & ", @ID = " & Arg(args, ID_Datos) & ";"
                    Case "LBL"
                        ' LBL is the only type whose update sends Validacion, Formula,
                        ' OrdenCalculo, LinkToBook and LinkaVista. Here the control's Width goes
                        ' in @Width.
                        strSQL = "EXEC spAX_eBookDetalleLBL @Descripcion = " & Arg(args, Descripcion) & ", @PosX = " & Arg(args, IIf(Me.Location.X < 0, 0, Me.Location.X)) & ", @PosY = " &
                            Arg(args, IIf(Me.Location.Y < 0, 0, Me.Location.Y)) & ", @Requerido = " & Arg(args, Obligatorio) & ", @Config = " & Arg(args, Configuracion) & ", @TabIndex = " & Arg(args, Me.TabIndex) & ", @Validacion = " & Arg(args, Validacion) &
                            ", @Padre = " & Arg(args, Campo_Padre) & ", @CampoFiltro = " & Arg(args, Campo_Filtro) & ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) &
                            ", @Oculto = " & Arg(args, Oculto) & ", " & "@ActualizaChecka = " & Arg(args, _ActualizaChecka) & ", " & "@DupVal = " & Arg(args, Duplicado) & ", @ReadOnly = " & Arg(args, SoloLectura) & ", @Formula = " & Arg(args, Formula) & ", @OrdenCalculo = " & Arg(args, OrdenCalculo) &
                            ", @CampoBase = " & Arg(args, esCampoBase) & ", @Relacional = " & Arg(args, Relacional) & ", @Documentacion = " & Arg(args, Documentacion) & ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) &
                            ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) & ", @LinkToBook = " & Arg(args, LinkToBook) & ", @LinkaVista = " & Arg(args, LinkaVista) &
                            ", @Default = " & Arg(args, DefValue.Trim()) & ", @Page = " & Arg(args, _PageIndex) & ", @EnvironmentVariable = " & Arg(args, CInt(_EnvironmentVariable)) & ", @DisplayFormat = " & Arg(args, _DisplayFormat) &
                            ", @FunctionInParameters = " & Arg(args, FunctionInParameters) & ", @FunctionOutParameters = " & Arg(args, FunctionOutParameters) & ", @Width = " & Arg(args, Me.Width) & ", @IdDatos = " & Arg(args, ID_Datos) & ", @Opcion = " & "0;"
                        ' The second LBL statement also sends Width and is keyed by the trimmed
                        ' name and ID_Datos. Its parameter names (@Calculo, @EsRelacional, @Doc,
                        ' @InParameters) differ from the first statement's.
                        strSQL &= " EXEC spAX_eBookDetalleLBLEMP @Descripcion = " & Arg(args, Descripcion) & ", @Config = " & Arg(args, Configuracion) & ", @Validacion = " & Arg(args, Validacion) & ", @Padre = " & Arg(args, Campo_Padre) &
                            ", @CampoFiltro = " & Arg(args, Campo_Filtro) & ", @NombreCampoBNG = " & Arg(args, Nombre_Campo_BNG) & ", @EsCampoLlaveBNG = " & Arg(args, Es_Campo_Llave_BNG) & ", @TablaBNG = " & Arg(args, Tabla_BNG) &
                            ", @Calculo = " & Arg(args, Formula) & ", @OrdenCalculo = " & Arg(args, OrdenCalculo) & ", @EsRelacional = " & Arg(args, Relacional) & ", @Dup = " & Arg(args, Duplicado) & ", @Doc = " & Arg(args, Documentacion) &
                            ", @ValidacionEspecial = " & Arg(args, ValidacionEspecial) & ", @FuncionEspecial = " & Arg(args, FuncionEspecial) & ", @FuncionAutomatica = " & Arg(args, FuncionAutomatica) &
                            ", @LinkToBook = " & Arg(args, LinkToBook) & ", @LinkaVista = " & Arg(args, LinkaVista) & ", @InParameters = " & Arg(args, FunctionInParameters) & ", @FunctionOutParameters = " & Arg(args, FunctionOutParameters) &
                            ", @Width = " & Arg(args, Me.Width) & ", @NombreCampo = " & Arg(args, _Nombre.Trim()) & ", @eBookID = " & Arg(args, ID_Datos) & ";"
                End Select
                If strSQL.Trim() <> String.Empty Then
                    ' CInt turns Nothing into 0. A DBNull result cannot be converted and raises an
                    ' exception, which the Catch below reports while ret stays 0.
                    ret = CInt(RunScalar(strSQL, args))
                End If
            Catch ex As Exception
                ' Unlike Insert, this message does not name the failing method.
                MessageBox.Show(String.Format("Se produjo un error al tratar de ejecutar el metodo. {0}", ex.Message))
            End Try
            Return ret
        End Function

        Private Shared Function Arg(ByVal args As List(Of Object), ByVal value As Object) As String
            args.Add(If(value, CObj(String.Empty)))
            Return "@p" & (args.Count - 1).ToString()
        End Function

        Private Shared Function RunScalar(ByVal commandText As String, ByVal args As List(Of Object)) As Object
            ' Each call opens its own connection from the configured book connection string. The
            ' Using blocks close and dispose the connection and command even when execution
            ' throws.
            Using cn As New SqlConnection(LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                Using cmd As New SqlCommand(commandText, cn)
                    For i As Integer = 0 To args.Count - 1
                        ' The name built here matches the one Arg returned for the same index, so
                        ' @p3 in the text receives args(3). AddWithValue infers each database type
                        ' from the value's runtime type, so integers bind as integers and the
                        ' "1"/"0" flags bind as text.
                        cmd.Parameters.AddWithValue("@p" & i.ToString(), args(i))
                    Next
                    cn.Open()
                    ' Runs the whole batch and returns the first column of the first row of the
                    ' first result set, or Nothing when that set has no rows.
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        End Function

#End Region

    End Class
End Namespace
