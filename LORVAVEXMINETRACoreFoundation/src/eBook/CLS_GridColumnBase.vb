Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL.modFunciones
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook
''' <summary>
''' Extends DataGridTextBoxColumn with field metadata and saves it to the BNG_CAMPO_DATOS table. The
''' column's inherited Width is part of what gets written. Insert_ creates a new row and Update_
''' rewrites the row chosen by ID_Datos. Both methods branch on TipoCampo.
''' </summary>
Public Class CLS_GridColumnBase
    Inherits DataGridTextBoxColumn
    ''' <summary>
    ''' Backing fields for the string properties below. Their getters return a trimmed copy, while
    ''' their setters store the value exactly as given. Insert_ reads many of these fields directly,
    ''' so any padding reaches its SQL text. Update_ mostly reads the properties, so it gets trimmed
    ''' values. Flag-like fields start as "N".
    ''' </summary>
    Private _Descripcion As String = String.Empty
    Private _Campo_Padre As String = String.Empty
    Private _Campo_Filtro As String = String.Empty
    Private _Nombre_Campo_BNG As String = String.Empty
    Private _Llave_BNG As String = "N"
    Private _TipoCampo As String = String.Empty
    Private _Oculto As String = "N"
    Private _Password As String = String.Empty
    Private _Validacion As String = String.Empty
    Private _NombreColumna As String = String.Empty
    Private _WebService As String = String.Empty
    Private _Duplicado As String = "N"
    Private _Multiple As String = "N"
    Private _Formula As String = String.Empty
    Private _Letra As String = String.Empty
    Private _SoloLectura As String = "N"
    Private _Relacional As String = "N"
    Private _Nombre As String = String.Empty
    Private _Documentacion As String = String.Empty
    Private _ValidacionEspecial As String = String.Empty
    Private _FuncionEspecial As String = String.Empty
    Private _FuncionAutomatica As String = "N"
    Private _DefVal As String = String.Empty
    Private _ActualizaCheca As String = "N"
    ''' <summary>
    ''' These two have no initializer, so they hold Nothing until set. Unlike the fields above,
    ''' their properties return the value without trimming.
    ''' </summary>
    Private _FunctionInParameters As String
    Private _FunctionOutParameters As String

    ''' <summary>
    ''' The default width of 110 is what Insert_ stores for TEXTO, LINK and FECHA columns unless the
    ''' caller changes Width first.
    ''' </summary>
    Public Sub New()
        Me.Width = 110
    End Sub

    ''' <summary>
    ''' Auto-implemented and not read by Insert_ or Update_. Update_ locates its row through
    ''' ID_Datos instead.
    ''' </summary>
    Property ID() As Integer 
    ''' <summary>
    ''' A getter that trims calls Trim on the stored value. If the setter has stored Nothing,
    ''' reading the property throws NullReferenceException. The same holds for every other trimmed
    ''' property in this class.
    ''' </summary>
    Property Descripcion() As String 
        Get   
            Return _Descripcion.Trim()
        End Get   
        Set(ByVal Value As String)
            _Descripcion = Value    
        End Set
    End Property
    ''' <summary>
    ''' Auto-implemented with a default of "N". Insert_ reads its implicit backing field
    ''' _Obligatorio directly, and Update_ reads the property.
    ''' </summary>
    Property Obligatorio() As String = "N"
    ''' <summary>
    ''' Insert_ reads this through the implicit _Configuracion field. All three Update_ branches
    ''' write it to CONFIGURACION_BNG_CAMPO_DATOS.
    ''' </summary>
    Property Configuracion() As Integer
    Property Campo_Padre() As String 'campo del padre
        Get   
            Return _Campo_Padre.Trim()
        End Get   
        Set(ByVal Value As String)
            _Campo_Padre = Value    
        End Set
    End Property
    Property Campo_Filtro() As String 'campo a filtrar
        Get   
            Return _Campo_Filtro.Trim()
        End Get   
        Set(ByVal Value As String)
            _Campo_Filtro = Value    
        End Set
    End Property
    ''' <summary>
    ''' Insert_ concatenates the implicit _Tabla_BNG field as a bare number. Update_ writes it to
    ''' BNG_TABLA_BNG_CAMPO_DATOS.
    ''' </summary>
    Property Tabla_BNG() As Integer
    Property Nombre_Campo_BNG() As String
        Get   
            Return _Nombre_Campo_BNG.Trim()
        End Get   
        Set(ByVal Value As String)
            _Nombre_Campo_BNG = Value    
        End Set
    End Property
    Property Es_Campo_Llave_BNG() As String
        Get   
            Return _Llave_BNG.Trim()
        End Get   
        Set(ByVal Value As String)
            _Llave_BNG = Value    
        End Set
    End Property
    ''' <summary>
    ''' Appears twice in each Insert_ statement: once through _ID_Plantilla and, in the TEXTO-family
    ''' branch, once through Me.ID_Plantilla. In the FORMULA branch it is also the second argument
    ''' of GetPathImage.
    ''' </summary>
    Property ID_Plantilla() As Integer 
    Property TipoCampo() As String
        Get   
            Return _TipoCampo.Trim()
        End Get   
        Set(ByVal Value As String)
            _TipoCampo = Value    
        End Set
    End Property
    Property Oculto() As String
        Get   
            Return _Oculto.Trim()
        End Get   
        Set(ByVal Value As String)
            _Oculto = Value    
        End Set
    End Property
    Property ActualizaCheca() As String
        Get   
            Return _ActualizaCheca.Trim()
        End Get   
        Set(ByVal Value As String)
            _ActualizaCheca = Value    
        End Set
    End Property
    ''' <summary>
    ''' Saved only by the TIPO TABLA branches of Insert_ and Update_, along with TablaPassword and
    ''' WebService.
    ''' </summary>
    Property Password() As String
        Get   
            Return _Password.Trim()
        End Get   
        Set(ByVal Value As String)
            _Password = Value    
        End Set
    End Property
    Property TablaPassword() As Integer
    ''' <summary>
    ''' Default 50. Only the TEXTO-family branches of Insert_ and Update_ write it. TIPO TABLA and
    ''' FORMULA columns never store a length.
    ''' </summary>
    Property Longitud() As Integer = 50
    Property Validacion() As String
        Get   
            Return _Validacion.Trim()
        End Get   
        Set(ByVal Value As String)
            _Validacion = Value    
        End Set
    End Property
    Property TabIndex() As Integer
    ''' <summary>
    ''' Row key for Update_. Both statements in each Update_ branch end in WHERE ID_BNG_CAMPO_DATOS
    ''' = ID_Datos, so a value matching no row makes the batch change nothing.
    ''' </summary>
    Property ID_Datos() As Integer
    Property NombreColumna() As String 'Nombre que se pondra como titulo de la columna
        Get   
            Return _NombreColumna.Trim()
        End Get   
        Set(ByVal Value As String)
            _NombreColumna = Value    
        End Set
    End Property
    Property WebService() As String
        Get   
            Return _WebService.Trim()
        End Get   
        Set(ByVal Value As String)
            _WebService = Value    
        End Set
    End Property
    Property Duplicado() As String
        Get   
            Return _Duplicado.Trim()
        End Get   
        Set(ByVal Value As String)
            _Duplicado = Value    
        End Set
    End Property
    Property Multiple() As String
        Get   
            Return _Multiple.Trim()
        End Get   
        Set(ByVal Value As String)
            _Multiple = Value    
        End Set
    End Property
    Property Formula() As String
        Get   
            Return _Formula.Trim()
        End Get   
        Set(ByVal Value As String)
            _Formula = Value    
        End Set
    End Property
    ''' <summary>
    ''' Insert_ accepts a FORMULA column only when the trimmed value is non-empty and the first
    ''' character of the untrimmed field is a letter.
    ''' </summary>
    Property Letra() As String '(calculos utilizando formulas para identificar las columnas)
        Get   
            Return _Letra.Trim()
        End Get   
        Set(ByVal Value As String)
            _Letra = Value    
        End Set
    End Property
    ''' <summary>
    ''' Default 0. Written only by the FORMULA branches, as ORDENCALCULO in Update_.
    ''' </summary>
    Property OrdenCalculo() As Integer = 0
    Property SoloLectura() As String
        Get   
            Return _SoloLectura.Trim()
        End Get   
        Set(ByVal Value As String)
            _SoloLectura = Value    
        End Set
    End Property
    Property Relacional() As String
        Get   
            Return _Relacional.Trim()
        End Get   
        Set(ByVal Value As String)
            _Relacional = Value    
        End Set
    End Property
    Property Nombre() As String
        Get   
            Return _Nombre.Trim()
        End Get   
        Set(ByVal Value As String)
            _Nombre = Value    
        End Set
    End Property
    Property Documentacion() As String 
        Get   
            Return _Documentacion.Trim()
        End Get   
        Set(ByVal Value As String)
            _Documentacion = Value    
        End Set
    End Property
    Property ValidacionEspecial() As String
        Get   
            Return _ValidacionEspecial.Trim()
        End Get   
        Set(ByVal Value As String)
            _ValidacionEspecial = Value    
        End Set
    End Property
    Property FuncionEspecial() As String
        Get   
            Return _FuncionEspecial.Trim()
        End Get   
        Set(ByVal Value As String)
            _FuncionEspecial = Value    
        End Set
    End Property
    Property FuncionAutomatica() As String
        Get   
            Return _FuncionAutomatica.Trim()
        End Get   
        Set(ByVal Value As String)
            _FuncionAutomatica = Value    
        End Set
    End Property
    ''' <summary>
    ''' Only the FORMULA branches read LinkToBook and LinkaVista. Other column types leave them out
    ''' of the SQL.
    ''' </summary>
    Property LinkToBook() As Integer
    Property LinkaVista() As Integer = 0
    Property DefValue() As String 'VALOR POR DEFECTO DEFINIDO POR EL CREADOR DEL OBJETO.
        Get   
            Return _DefVal.Trim()
        End Get   
        Set(ByVal Value As String)
            _DefVal = Value    
        End Set
    End Property
    ''' <summary>
    ''' Totalizable feeds the FORMULA branches. HourType feeds the TEXTO-family branches, where
    ''' Update_ writes it into TOTALIZABLE_BNG_CAMPO_DATOS. Each is sent as 1 or 0.
    ''' </summary>
    Property Totalizable() As Boolean = False
    Property HourType() As Boolean = False
    Property EnvironmentVariable() As CLS_EnvironmentVariables.eVariable
    ''' <summary>
    ''' Every branch of both methods passes this through sqlEscape.
    ''' </summary>
    Property DisplayFormat() As String = String.Empty
    Property FunctionInParameters() As String
        Get
            Return _FunctionInParameters
        End Get
        Set(ByVal value As String)
            _FunctionInParameters = value
        End Set
    End Property
    Property FunctionOutParameters() As String
        Get
            Return _FunctionOutParameters
        End Get
        Set(ByVal value As String)
            _FunctionOutParameters = value
        End Set
    End Property
    Property IsCheckBoxField() As Boolean
    ''' <summary>
    ''' Builds one SQL batch for the column's TipoCampo and runs it with SqlHelper.ExecuteScalar
    ''' against CONFIG.CONN_STRING_BOOK. It returns that result as an Integer. It returns 0 without
    ''' touching the database in four cases: the name is reserved, the type is not one of the
    ''' handled ones, a FORMULA column fails the Letra check, or an exception is caught.
    ''' </summary>
    Public Function Insert_() As Integer
        Dim _id As Integer = 0
        Dim sQuery As String = String.Empty
        Try
            ' isReservedName is checked against the trimmed raw _Nombre field. A rejected name
            ' skips every branch and only shows the message at the Else below.
            Dim bAllowed As Boolean = (Not isReservedName(_Nombre.Trim))
            If bAllowed Then
                ' This local hides the _TipoCampo field inside this method. Comparing the
                ' upper-cased trimmed value makes the match case-insensitive, so " combo " is
                ' handled as "COMBO".
                Dim _TipoCampo As String = Me.TipoCampo.Trim.ToUpper
                Dim Tipo As String
                Select Case _TipoCampo
                    ' All four types share one INSERT shape. They differ only in the Tipo text and
                    ' in the width written.
                    Case "TEXTO", "COMBO", "LINK", "FECHA"
                        Tipo = String.Empty
                        ' The SQL type is chosen from TipoCampo. FECHA gives "datetime", while
                        ' COMBO, LINK and TEXTO (the Else) all give "varchar". For example,
                        ' TipoCampo "Fecha" becomes "FECHA" and Tipo becomes "datetime".
                        If Me.TipoCampo.Trim.ToUpper = "COMBO" Then
                            Tipo = "varchar"
                        ElseIf Me.TipoCampo.Trim.ToUpper = "LINK" Then
                            Tipo = "varchar"
                        ElseIf Me.TipoCampo.Trim.ToUpper = "FECHA" Then
                            Tipo = "datetime"
                        Else
                            Tipo = "varchar"
                        End If
                        ' The width value depends on the type. TEXTO, LINK and FECHA write
                        ' Me.Width (110 by default), and COMBO always writes 112. IIf evaluates
                        ' both of its arguments before choosing.
                        sQuery = "INSERT INTO BNG_CAMPO_DATOS VALUES(" & _ID_Plantilla & "," & sqlEscape(_Descripcion) & "," & Tipo & "," & _Configuracion & "," & _Obligatorio & "'," & _Longitud & "," & Me.TabIndex & "," & IIf(Me.TipoCampo.Trim.ToUpper = "TEXTO" OrElse Me.TipoCampo.Trim.ToUpper = "LINK" OrElse Me.TipoCampo.Trim.ToUpper = "FECHA", Me.Width, 112) & "," & sqlEscape(_NombreColumna) & "," & sqlEscape(_Campo_Padre) & "," & "'" & sqlEscape(_Campo_Filtro) & "," & Me.ID_Plantilla & "," & sqlEscape(_Nombre_Campo_BNG) & "," & _Llave_BNG & "," & _Tabla_BNG & "," & _Oculto & "," & "'" & _ActualizaCheca & "," & "'" & _Duplicado & "," & Me.Multiple & "," & Me.SoloLectura & "', " & _Relacional & "," & sqlEscape(_Nombre) & "," & "'" & sqlEscape(_Documentacion) & "," & sqlEscape(_ValidacionEspecial) & "," & sqlEscape(_FuncionEspecial) & "," & _FuncionAutomatica & "," & sqlEscape(_DefVal) & "," & IIf(_HourType, 1, 0) & "," & _EnvironmentVariable & "," & sqlEscape(_DisplayFormat) & "," & sqlEscape(Me.FunctionInParameters) & "," & sqlEscape(Me.FunctionOutParameters) & ");"
                        ' Appended to the same batch, so it runs in the same ExecuteScalar call as
                        ' the INSERT. With no WHERE clause, it sets Validacion_BNG_PLANTILLA to 0
                        ' on every BNG_PLANTILLA row. The TIPO TABLA and FORMULA branches append
                        ' the same statement.
                        sQuery = sQuery & "UPDATE BNG_PLANTILLA SET Validacion_BNG_PLANTILLA = 0;"
                    Case "TIPO TABLA"
                        ' The TIPO TABLA layout differs from the TEXTO family. It has no SQL type
                        ' or Longitud, writes a fixed width of 112, and adds Password,
                        ' TablaPassword and WebService. EnvironmentVariable is converted
                        ' explicitly with CInt.
                        sQuery = "INSERT INTO BNG_CAMPO_DATOS VALUES(" & _ID_Plantilla & "," & sqlEscape(_Descripcion) & "," & _Configuracion & "," & Me.Obligatorio & "'," & Me.TabIndex & ",112," & sqlEscape(_NombreColumna) & "," & sqlEscape(_Campo_Padre) & "," & sqlEscape(_Campo_Filtro) & "," & _ID_Plantilla & "," & sqlEscape(_Nombre_Campo_BNG) & "," & _Llave_BNG & "," & _Tabla_BNG & ",'" & sqlEscape(_Password) & "'," & _Oculto & "," & _ActualizaCheca & "," & _TablaPassword & ",'" & sqlEscape(_WebService) & "'," & _Duplicado & "," & _SoloLectura & "', " & _Relacional & "," & sqlEscape(_Nombre) & "," & sqlEscape(_Documentacion) & "," & sqlEscape(_ValidacionEspecial) & "," & sqlEscape(_FuncionEspecial) & "," & _FuncionAutomatica & "," & sqlEscape(_DefVal) & "," & CInt(_EnvironmentVariable) & "," & sqlEscape(_DisplayFormat) & "," & sqlEscape(Me.FunctionInParameters) & "," & sqlEscape(Me.FunctionOutParameters) & ");"
                        sQuery = sQuery & "UPDATE BNG_PLANTILLA SET Validacion_BNG_PLANTILLA = 0;"
                    Case "FORMULA"
                        ' Example: Letra "B" passes and Letra "" fails. Letra " B" also fails,
                        ' because the trimmed text is non-empty but _Letra(0) is a space. A
                        ' failure leaves sQuery empty, so nothing is executed and 0 is returned.
                        If _Letra.Trim <> String.Empty AndAlso Char.IsLetter(_Letra(0)) Then
                            ' The GetPathImage SELECT goes at the start of the batch, ahead of the
                            ' INSERT and UPDATE, using the trimmed name and the template id. The
                            ' three statements travel together as one command.
                            sQuery = "SELECT GetPathImage(" & sqlEscape(_Nombre.Trim) & "," & _ID_Plantilla & ")"
                            ' This is the only Insert_ branch that writes Validacion, Formula,
                            ' Letra, OrdenCalculo, LinkToBook, LinkaVista and Totalizable.
                            sQuery = sQuery & "INSERT INTO BNG_CAMPO_DATOS VALUES(" & _ID_Plantilla & "," & sqlEscape(_Descripcion) & "," & Me.Obligatorio & "," & _Configuracion & "," & Me.TabIndex & ",112," & sqlEscape(_NombreColumna) & "," & sqlEscape(_Validacion) & "," & sqlEscape(_Campo_Padre) & "," & sqlEscape(_Campo_Filtro) & "," & _ID_Plantilla & "," & sqlEscape(_Nombre_Campo_BNG) & "," & sqlEscape(_Llave_BNG) & "," & _Tabla_BNG & "," & _Oculto & "," & _ActualizaCheca & "," & sqlEscape(_Formula) & "," & _Letra & "," & _OrdenCalculo & "," & _Duplicado & "," & _SoloLectura & "', " & _Relacional & "," & sqlEscape(_Nombre) & "," & sqlEscape(_Documentacion) & "," & sqlEscape(_ValidacionEspecial) & "," & sqlEscape(_FuncionEspecial) & "," & _FuncionAutomatica & "," & Me.LinkToBook & "," & _LinkaVista & "," & sqlEscape(_DefVal) & "," & IIf(_Totalizable, 1, 0) & "," & _EnvironmentVariable & "," & sqlEscape(_DisplayFormat) & "," & sqlEscape(Me.FunctionInParameters) & "," & sqlEscape(Me.FunctionOutParameters) & ");"
                            sQuery = sQuery & "UPDATE BNG_PLANTILLA SET Validacion_BNG_PLANTILLA = 0;"
                        Else
                            ' This message is shown only for a FORMULA column that fails the Letra
                            ' check. Execution then continues to the empty-query test below.
                            MessageBox.Show(String.Format("El campo Nombre del titulo no puede estar vacio y debe estar relacionado al Data Ref." & vbCrLf & "Nombre: {0}", _Descripcion), "Editor de Libros", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select
                ' Types not listed in the Select Case also leave sQuery empty and skip the
                ' database call.
                If sQuery.Trim <> String.Empty Then
                    ' The returned Object is assigned to the Integer _id. Whatever conversion
                    ' error that raises is caught below.
                    _id = SqlHelper.ExecuteScalar(sQuery, CONFIG.CONN_STRING_BOOK)
                End If
            Else
                MessageBox.Show(String.Format("El objeto '{0}' no puede ser agregado mientras conserve el nombre original. Asigne otro nombre diferente para continuar.", _Descripcion.Trim), "Editor de Libros", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' A rejected name or an empty query reaches this point with _id still 0.
            Return _id
        Catch ex As Exception
            ' The Catch has no Return, so the function ends with the default Integer value 0 after
            ' the message. Callers see the same 0 as for a skipped insert.
            MessageBox.Show(String.Format("No se grabó el objeto.{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the existing row chosen by ID_Datos using the column's current property values, and
    ''' returns the ExecuteScalar result. It does not call isReservedName. Only TEXTO, COMBO, LINK,
    ''' TIPO TABLA and FORMULA are handled. Any other type, including FECHA, leaves the query empty
    ''' and returns 0.
    ''' </summary>
    Public Function Update_() As Integer
        Dim result As Integer = 0
        Dim sQuery As String = String.Empty
            Try
                ' Matched case-insensitively after trimming, as in Insert_. This local also hides
                ' the _TipoCampo field.
                Dim _TipoCampo As String = TipoCampo.Trim.ToUpper
                ' Every branch builds two UPDATE statements for the same ID_Datos, separated by a
                ' semicolon and a line break, and sends them as one batch. The second statement
                ' runs after the first, so in any column both set, the second value is the one
                ' that remains.
                Select Case _TipoCampo
                    Case "TEXTO", "COMBO", "LINK"
                        ' The first statement covers the display and behaviour settings: width,
                        ' tab index, hidden, read-only and the check flag. It uses Me.Width here
                        ' for COMBO as well, while Insert_ writes 112 for COMBO.
                        sQuery = "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(Descripcion) & ", LONGITUD_BNG_CAMPO_DATOS = " & Longitud & ", WIDTH_BNG_CAMPO_DATOS = " & Me.Width & ", OBLIGATORIO_BNG_CAMPO_DATOS = '" & Obligatorio & "', CONFIGURACION_BNG_CAMPO_DATOS = " & Configuracion & ", INDEX_BNG_CAMPO_DATOS = " & Me.TabIndex & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Me.Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Me.Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & sqlEscape(Me.Es_Campo_Llave_BNG) & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Tabla_BNG & ", OCULTO_BNG_CAMPO_DATOS = '" & Oculto & "', ACTUALIZA_CHECA_BNG_CAMPO_DATOS = '" & _ActualizaCheca & "', SOLO_LECTURA_BNG_CAMPO_DATOS = '" & SoloLectura & "', DUPLICADO_BNG_CAMPO_DATOS = '" & Duplicado & "', MULTIPLE_BNG_CAMPO_DATOS = '" & Multiple & "', RELACION_FIJA_BNG_CAMPO_DATOS = " & Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & sqlEscape(FuncionAutomatica) & ", DEFVAL_BNG_CAMPO_DATOS = " & sqlEscape(Me.DefValue.Trim) & ", TOTALIZABLE_BNG_CAMPO_DATOS = " & IIf(_HourType, 1, 0) & ", Variable_BNG_CAMPO_DATOS = " & _EnvironmentVariable & ", DisplayFormat_BNG_CAMPO_DATOS = " & sqlEscape(_DisplayFormat) & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                        ' The second statement repeats most shared settings from the raw
                        ' _Descripcion field and adds NOMBRE_BNG_CAMPO_DATOS. This is the only
                        ' place in the TEXTO-family update that writes the name.
                        sQuery = sQuery & "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(_Descripcion) & ", LONGITUD_BNG_CAMPO_DATOS = " & Longitud & ", CONFIGURACION_BNG_CAMPO_DATOS = " & Configuracion & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & Es_Campo_Llave_BNG & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Tabla_BNG & ", DUPLICADO_BNG_CAMPO_DATOS = '" & Duplicado & "', MULTIPLE_BNG_CAMPO_DATOS = '" & Multiple & "', RELACION_FIJA_BNG_CAMPO_DATOS = " & Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & FuncionAutomatica & ", TOTALIZABLE_BNG_CAMPO_DATOS = " & IIf(_HourType, 1, 0) & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & ", NOMBRE_BNG_CAMPO_DATOS = " & sqlEscape(_Nombre.Trim) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                    Case "TIPO TABLA"
                        ' Like the TIPO TABLA insert, this branch omits Longitud and width and
                        ' includes Password, TablaPassword and WebService. The environment
                        ' variable is cast to Integer and then passed through sqlEscape.
                        sQuery = "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(Me.Descripcion) & ", OBLIGATORIO_BNG_CAMPO_DATOS = " & Obligatorio & ", CONFIGURACION_BNG_CAMPO_DATOS = " & Me.Configuracion & ", INDEX_BNG_CAMPO_DATOS = " & Me.TabIndex & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Me.Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Me.Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Me.Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & Me.Es_Campo_Llave_BNG & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Me.Tabla_BNG & ", OCULTO_BNG_CAMPO_DATOS = '" & Me.Oculto & "', ACTUALIZA_CHECA_BNG_CAMPO_DATOS = '" & _ActualizaCheca & "', SOLO_LECTURA_BNG_CAMPO_DATOS = '" & Me.SoloLectura & "', PASS_BNG_CAMPO_DATOS = '" & sqlEscape(Me.Password) & "', TABLA_PASS_BNG_CAMPO_DATOS = " & Me.TablaPassword & ", WEBSERVICE_BNG_CAMPOS_DATOS = '" & sqlEscape(Me.WebService.Trim) & "', DUPLICADO_BNG_CAMPO_DATOS = '" & Me.Duplicado & "', RELACION_FIJA_BNG_CAMPO_DATOS = " & Me.Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Me.Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(Me.ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(Me.FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & Me.FuncionAutomatica & ", DEFVAL_BNG_CAMPO_DATOS = " & sqlEscape(Me.DefValue.Trim) & ", Variable_BNG_CAMPO_DATOS = " & sqlEscape(CType(_EnvironmentVariable, Integer)) & ", DisplayFormat_BNG_CAMPO_DATOS = " & sqlEscape(_DisplayFormat) & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                        ' The second statement restates the shared TIPO TABLA settings and adds
                        ' NOMBRE_BNG_CAMPO_DATOS from the trimmed _Nombre field.
                        sQuery = sQuery & "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(Me.Descripcion) & ", CONFIGURACION_BNG_CAMPO_DATOS = " & Me.Configuracion & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Me.Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Me.Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Me.Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & Me.Es_Campo_Llave_BNG & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Me.Tabla_BNG & ", PASS_BNG_CAMPO_DATOS = '" & sqlEscape(Me.Password) & "', TABLA_PASS_BNG_CAMPO_DATOS = " & Me.TablaPassword & ", WEBSERVICE_BNG_CAMPOS_DATOS = '" & sqlEscape(Me.WebService.Trim) & "', DUPLICADO_BNG_CAMPO_DATOS = '" & Me.Duplicado & "', RELACION_FIJA_BNG_CAMPO_DATOS = " & Me.Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Me.Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(Me.ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(Me.FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & Me.FuncionAutomatica & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & ", NOMBRE_BNG_CAMPO_DATOS = " & sqlEscape(_Nombre.Trim) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                    Case "FORMULA"
                        ' Only the FORMULA update writes the Validacion value, sent to
                        ' VALIDACION_ESPECIAL_BNG_CAMPO_DATOS, and only it writes ORDENCALCULO,
                        ' LINKTOBOOK and LINKNEW. Letra is not part of any UPDATE, so it keeps the
                        ' value it was inserted with.
                        sQuery = "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(Descripcion) & ", OBLIGATORIO_BNG_CAMPO_DATOS = '" & Obligatorio & "', CONFIGURACION_BNG_CAMPO_DATOS = " & Configuracion & ", INDEX_BNG_CAMPO_DATOS = " & Me.TabIndex & ", VALIDACION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(Validacion) & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & Es_Campo_Llave_BNG & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Tabla_BNG & ", OCULTO_BNG_CAMPO_DATOS = '" & Oculto & "', ACTUALIZA_CHECA_BNG_CAMPO_DATOS = '" & _ActualizaCheca & "', DUPLICADO_BNG_CAMPO_DATOS = '" & Me.Duplicado & "', SOLO_LECTURA_BNG_CAMPO_DATOS = '" & SoloLectura & "', FORMULA_BNG_CAMPO_DATOS = " & sqlEscape(Formula) & ", ORDENCALCULO_BNG_CAMPO_DATOS = " & OrdenCalculo & ", RELACION_FIJA_BNG_CAMPO_DATOS = " & Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & FuncionAutomatica & ", LINKTOBOOK_BNG_CAMPO_DATOS = " & Me.LinkToBook & ", LINKNEW_BNG_CAMPO_DATOS = " & Me.LinkaVista & ", DEFVAL_BNG_CAMPO_DATOS = " & sqlEscape(DefValue.Trim) & ", TOTALIZABLE_BNG_CAMPO_DATOS =" & IIf(_Totalizable, 1, 0) & ", Variable_BNG_CAMPO_DATOS = " & _EnvironmentVariable & ", DisplayFormat_BNG_CAMPO_DATOS = " & sqlEscape(_DisplayFormat) & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                        ' In this second statement, the LINKTOBOOK column receives LinkaVista.
                        ' Because this statement runs after the first, that is the value left in
                        ' LINKTOBOOK.
                        sQuery = sQuery & "UPDATE BNG_CAMPO_DATOS SET TITULO_BNG_CAMPO_DATOS = " & sqlEscape(Descripcion) & "', CONFIGURACION_BNG_CAMPO_DATOS = " & Configuracion & ", VALIDACION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(Validacion) & ", CAMPO_PADRE_BNG_CAMPO_DATOS = " & sqlEscape(Campo_Padre) & ", CAMPO_FILTRO_BNG_CAMPO_DATOS =" & sqlEscape(Campo_Filtro) & ", BNG_PLANTILLA_BNG_CAMPO_DATOS = " & sqlEscape(Nombre_Campo_BNG) & ", BNG_CAMPO_BNG_CAMPO_DATOS = '" & Es_Campo_Llave_BNG & "', BNG_TABLA_BNG_CAMPO_DATOS = " & Tabla_BNG & ", FORMULA_BNG_CAMPO_DATOS = " & sqlEscape(Formula) & ", ORDENCALCULO_BNG_CAMPO_DATOS = " & OrdenCalculo & ", DUPLICADO_BNG_CAMPO_DATOS = '" & Duplicado & "', RELACION_FIJA_BNG_CAMPO_DATOS = " & Relacional & ", DOCUMENTACION_BNG_CAMPO_DATOS = " & sqlEscape(Documentacion) & ", VALID_ESP_BNG_CAMPO_DATOS = " & sqlEscape(ValidacionEspecial) & ", FUNCION_ESPECIAL_BNG_CAMPO_DATOS = " & sqlEscape(FuncionEspecial) & ", FUNCION_AUTO_BNG_CAMPO_DATOS = " & FuncionAutomatica & ", LINKTOBOOK_BNG_CAMPO_DATOS = " & Me.LinkaVista & ", TOTALIZABLE_BNG_CAMPO_DATOS =" & IIf(_Totalizable, 1, 0) & ", FunctionInParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionInParameters) & ", FunctionOutParameters_BNG_CAMPO_DATOS = " & sqlEscape(Me.FunctionOutParameters) & ", NOMBRE_BNG_CAMPO_DATOS = " & sqlEscape(_Nombre.Trim) & " WHERE ID_BNG_CAMPO_DATOS = " & ID_Datos & ";" & vbCrLf
                End Select
                ' An unhandled type leaves sQuery empty, so no database call is made and result
                ' stays 0.
                If sQuery.Trim <> String.Empty Then
                ' ExecuteScalar's return value is converted to Integer on assignment. A conversion
                ' failure lands in the Catch below.
                result = SqlHelper.ExecuteScalar(sQuery, CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                ' This message uses the error icon, while the messages in Insert_ use the
                ' information icon. After it, result is still 0.
                MessageBox.Show(String.Format("No se actualizó el objeto.{0}", ex.Message), "Editor de Libros", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ' Returned from outside the Try, so the caller always gets a value: the scalar result on
        ' success, or 0 when nothing ran or an exception was caught.
        Return result
    End Function
End Class
End Namespace
