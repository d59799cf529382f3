' FieldType is kept upper-cased and compared with the names of eFieldTypes (Texto, Clave, ...).
Option Compare Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions


Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Holds one field of a document template in a single shape and moves it to and from three
    ''' record kinds. Text, date, decimal and boolean fields go through CLS_DOC_GRL01, key fields
    ''' through CLS_TemplateFieldInfo and CLS_DOC_CVE02, and numeric fields through CLS_Doc_Num03.
    ''' FieldType decides which kind each load, save, delete and search uses. Because the file sets
    ''' Option Compare Text, string equality and Select Case here ignore case. So the upper-cased
    ''' "NUMERO" held in FieldType matches eFieldTypes.Numero.ToString, which is "Numero". The class
    ''' also validates typed data and builds fields from table structures.
    ''' </summary>
    Public Class CLS_Template_Fields
        ''' <summary>
        ''' Tipos de campos de la plantilla
        ''' </summary>
        Public Enum eFieldTypes
            ''' <summary>
            ''' Only the member names matter: every use in this file goes through ToString, and the
            ''' numeric values are never read here. Decimal and boolean fields have no member and
            ''' are carried as the literal strings "DECIMAL" and "BOOLEAN".
            ''' </summary>
            Texto = 0
            Fecha = 1
            Clave = 2
            Numero = 3
        End Enum


#Region "Constants"

#End Region

#Region "Variables"
        ''' <summary>
        ''' Cache for Help(). It is filled by the first lookup that finds a catalogue with a
        ''' positive Id, and dataIsValid also assigns it for numeric fields. Nothing means no lookup
        ''' has succeeded yet.
        ''' </summary>
        Private Fld_Help As CLS_TabEstInfo
#End Region

#Region "Properties"
        ''' <summary>
        ''' Identificador del campo.
        ''' </summary>
        Public Property Id() As Integer

        ''' <summary>
        ''' Descripciòn del campo.
        ''' </summary>
        Public Property Description() As String = String.Empty

        ''' <summary>
        ''' Tipo de sección: Encabezado (E), Firmas (F), Detalle (D)
        ''' </summary>
        Public Property SectionType As Char

        ''' <summary>
        ''' Determina si el campo es mandatorio
        ''' </summary>
        Public Property isMandatory() As Boolean = False
        ''' <summary>
        ''' Identificador del Catálogo de ayuda asociado al campo.
        ''' </summary>
        Public Property HelpId() As Integer

        ''' <summary>
        ''' Nombre del campo Padre.
        ''' </summary>
        Public Property ParentField() As String = String.Empty

        ''' <summary>
        ''' Nombre del campo que funciona como filtro de información.
        ''' </summary>
        Public Property FilterField() As String = String.Empty

        ''' <summary>
        ''' Identificador de la tabla de encabezado que se emplea para desplegar el contenido previamente capturado.
        ''' </summary>
        Public Property BindingTable() As Integer

        ''' <summary>
        ''' Campo de la tabla referida por BindingTable que se usa para desplegar la información.
        ''' </summary>
        Public Property BindingField() As String = String.Empty

        ''' <summary>
        ''' Determina si el campo es clave
        ''' </summary>
        Public Property isKeyField() As Boolean = False

        ''' <summary>
        ''' Identificador del Documento.
        ''' </summary>
        Public Property TemplateId() As Integer

        ''' <summary>
        ''' Backing store for FieldType. Apart from its empty default, only the setter writes it, so
        ''' it holds either an engine type name or an unrecognized input in upper case.
        ''' </summary>
        Private m_FieldType As String = String.Empty

        ''' <summary>
        ''' Tipo del campo
        ''' </summary>
        Public Property FieldType() As String
            Get
                ' Trims and upper-cases again on read, so the empty default comes back as an empty
                ' string and callers can compare the result directly.
                Return m_FieldType.Trim.ToUpper
            End Get
            Set(ByVal value As String)
                ' The value must not be Nothing, because Trim runs on it. Anything the cases below
                ' don't list stays as its upper-cased self: "Clave" becomes "CLAVE" and "Numero"
                ' becomes "NUMERO". Other methods still recognize both through Option Compare
                ' Text.
                m_FieldType = value.Trim.ToUpper
                ' The books name their types in their own words (.NET names, Spanish names, control names, letters
                ' as in FoxPro where B is a double and A alphanumeric, and the codes of the old designer): each is
                ' kept as the engine's type.
                Select Case m_FieldType
                    Case "STRING", "SYSTEM.STRING", "CHAR", "A", "C", "M", "TEXTOLARGO", "TEXTAREA", "CADENA DE CARACTERES", "CADENA DE TEXTO",
                         "CTEXTO", "CLISTAVALORES", "COMBO", "TEXBOX", "RADIOBUTTONLIST", "EBOOK_SEARCHER", "TABLA", "AYUDA", "1", "2", "4", "9", "261"
                        ' Example: "System.String" or "combo" is upper-cased to SYSTEM.STRING or
                        ' COMBO, matches here, and is stored as "TEXTO".
                        m_FieldType = eFieldTypes.Texto.ToString.ToUpper
                    Case "DATETIME", "SYSTEM.DATETIME", "D", "H", "6"
                        ' These names and codes are stored as "FECHA", the form that LoadData,
                        ' Save and dataIsValid test for dates.
                        m_FieldType = eFieldTypes.Fecha.ToString.ToUpper
                    Case "INTEGER", "SYSTEM.INT32", "ENTERO", "N", "AUTOINCREMENTABLE", "10"
                        ' Example: "System.Int32" ends as "NUMERO". Among the .NET integer names
                        ' only System.Int32 is listed here, so "System.Int64" assigned directly
                        ' stays "SYSTEM.INT64" and matches no type branch in the other methods.
                        ' GetFieldType maps the wider list before assignment.
                        m_FieldType = eFieldTypes.Numero.ToString.ToUpper
                    Case "SYSTEM.DECIMAL", "NUMÉRICO DECIMAL", "B"
                        ' Decimals get their own literal rather than NUMERO, so they are stored
                        ' with text and dates in CLS_DOC_GRL01 and not as numeric records.
                        m_FieldType = "DECIMAL"
                    Case "SYSTEM.BOOLEAN"
                        ' Only the .NET name is mapped here; a plain "Boolean" also ends as
                        ' BOOLEAN because it is kept upper-cased as given.
                        m_FieldType = "BOOLEAN"
                End Select
            End Set
        End Property


        ''' <summary>
        ''' ¿El campo se mostrará al usuario?
        ''' </summary>
        Public Property Hide() As Boolean

        ''' <summary>
        ''' Defaults to True. It is read back only when loading from a CLS_DOC_GRL01 record, yet
        ''' GetEntityObject writes it into all three record kinds.
        ''' </summary>
        Public Property ActualizaChecka() As Boolean = True

        ''' <summary>
        ''' Determina si el campo es password
        ''' </summary>
        Public Property isPassword() As Boolean

        ''' <summary>
        ''' Identificador del Catálogo de ayuda asociado al password
        ''' </summary>
        Public Property PasswordTable() As Integer

        ''' <summary>
        ''' Backing store for Length, held as a Short with a default of 50.
        ''' </summary>
        Private m_Length As Short = 50

        ''' <summary>
        ''' Longitud del campo
        ''' </summary>
        Public Property Length() As Integer
            Get
                Return m_Length
            End Get
            Set(ByVal value As Integer)
                ' CShort throws OverflowException for values outside -32768 to 32767. So the
                ' Integer property accepts less than its type suggests, and values inside that
                ' range round-trip unchanged.
                m_Length = CShort(value)
            End Set
        End Property

        ''' <summary>
        ''' Validaciones del campo.
        ''' </summary>
        Public Property Validation() As String = String.Empty

        ''' <summary>
        ''' Índice de tabulador.
        ''' </summary>
        Public Property TabIndex() As Integer

        ''' <summary>
        ''' Identificador del Dato Base (numérico).
        ''' </summary>
        Public Property BaseField() As Integer

        ''' <summary>
        ''' Llamada a Servicio Web.
        ''' </summary>
        Public Property WebService() As String = String.Empty

        ''' <summary>
        ''' ¿El valor debe ser único?
        ''' </summary>
        Public Property Unique() As Boolean = False

        ''' <summary>
        ''' ¿Percepción múltiple?
        ''' </summary>
        Public Property Multiple() As Boolean = False

        ''' <summary>
        ''' Fórmula de percepción o deducción.
        ''' </summary>
        Public Property Formula() As String = String.Empty

        ''' <summary>
        ''' Letra que se emplea como variable algebraica en la Fórmula.
        ''' </summary>
        Public Property Letter() As String = String.Empty

        ''' <summary>
        ''' Orden del Cálculo.
        ''' </summary>
        Public Property CalculationOrder() As Integer

        ''' <summary>
        ''' ¿Solo lectura?
        ''' </summary>
        Public Property Read_Only() As Boolean = False

        ''' <summary>
        ''' Dato obligatorio en Documentación.
        ''' </summary>
        Public Property Definitive() As Boolean = False

        ''' <summary>
        ''' Nombre del campo en la Invocación del Motor de Plantillas.
        ''' </summary>
        Public Property FieldName() As String = String.Empty

        ''' <summary>
        ''' Descripciòn para Documentación.
        ''' </summary>
        Public Property Documentation() As String = String.Empty

        ''' <summary>
        ''' Métodos especiales de validación.
        ''' </summary>
        Public Property SpecialValidation() As String = String.Empty

        ''' <summary>
        ''' Metodos especiales Post-Captura
        ''' </summary>
        Public Property SpecialFunction() As String = String.Empty


        ''' <summary>
        ''' ¿Llamada al evento Automático?
        ''' </summary>
        Public Property AutomaticSpecialFunction() As Boolean = False


        ''' <summary>
        ''' Elemento que liga a una tabla de encabezados.
        ''' </summary>
        Public Property LinkToBook() As Integer

        ''' <summary>
        '''  Elemento de ayuda que sirve como WebService en Vistas
        ''' </summary>
        Public Property View() As Integer

        ''' <summary>
        ''' Valor por Defecto
        ''' </summary>
        Public Property DefaultValue() As String = String.Empty


        ''' <summary>
        ''' Formato de Horas
        ''' </summary>
        Public Property HourType() As Boolean = False

        ''' <summary>
        ''' Página del Diseño de Formato 
        ''' </summary>
        Public Property PageIndex() As Integer

        ''' <summary>
        ''' Coordenada X en el Diseño de Reportes
        ''' </summary>
        Public Property Coord_X() As Integer

        ''' <summary>
        ''' Coordenada Y en el Diseño de Reportes
        ''' </summary>
        Public Property Coord_Y() As Integer

        ''' <summary>
        ''' Backing store for Width, a Short defaulting to 112; GetEntityObject narrows the value to
        ''' Short again for the record objects.
        ''' </summary>
        Private m_Width As Short = 112

        ''' <summary>
        ''' Ancho en el Diseño de Reportes
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                ' Same narrowing as Length: CShort throws OverflowException outside -32768 to
                ' 32767.
                m_Width = CShort(value)
            End Set
        End Property

        ''' <summary>
        ''' ¿El campo es sumable verticalmente? (Reportes)
        ''' </summary>
        Public Property isTotalizable() As Boolean

        ''' <summary>
        ''' ¿El Campo es Multilìneas? (Texto)
        ''' </summary>
        Public Property MultiLine() As Boolean


        ''' <summary>
        ''' Indica si el campo es un EMAIL
        ''' </summary>
        Public Property IsEmail() As Boolean

        ''' <summary>
        ''' ¿El campo traduce las variables de Ambiente?
        ''' </summary>
        Public Property EnvironmentVariable() As CLS_EnvironmentVariables.eVariable
        ''' <summary>
        ''' Determina el formato en el que se mostrara el SUBREPORTE
        ''' </summary>
        Public Property DisplayFormat As String = String.Empty

        ''' <summary>
        ''' Almacena los parametros de entrada que utilizara la FUNCION para generar el SUBREPORTE
        ''' </summary>
        Public Property FunctionInParameters As String
        ''' <summary>
        ''' Almacena la variables que contienen la informacion que regresara la FUNCION
        ''' </summary>
        Public Property FunctionOutParameters As String
#End Region

#Region "Methods"
        ''' <summary>
        ''' Leaves every property at its declared default: FieldType empty, Length 50, Width 112,
        ''' ActualizaChecka True. FindBy uses exactly these defaults as the baseline that decides
        ''' which properties a search sets.
        ''' </summary>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Loads an existing field by type name and record id. If the id isn't found, or the type
        ''' isn't one LoadData knows, the object keeps the defaults of the parameterless constructor
        ''' instead of failing.
        ''' </summary>
        Public Sub New(ByVal FieldType As String, ByVal FieldId As Integer)
            LoadData(FieldType, FieldId)
        End Sub

        ''' <summary>
        ''' Copies a text, date, decimal or boolean record; FindBy uses this to wrap each
        ''' CLS_DOC_GRL01 result.
        ''' </summary>
        Public Sub New(ByVal TextoFecha As CLS_DOC_GRL01)
            LoadData(TextoFecha)
        End Sub

        ''' <summary>
        ''' Copies a key-field record; its FieldType passes through the setter's alias mapping.
        ''' </summary>
        Public Sub New(ByVal Clave As CLS_TemplateFieldInfo)
            LoadData(Clave)
        End Sub


        ''' <summary>
        ''' Copies a numeric record; FieldType is set to Numero whatever the record holds.
        ''' </summary>
        Public Sub New(ByVal Numero As CLS_Doc_Num03)
            LoadData(Numero)
        End Sub

        ''' <summary>
        ''' Dispatches on the type name to the matching data-layer lookup, then to the overload that
        ''' copies the record. The name is compared as given (trimmed and upper-cased), not through
        ''' the FieldType alias mapping, so "System.Int32" matches nothing here and nothing loads. A
        ''' type that is Nothing or empty, or an id of zero or less, only writes a console message.
        ''' </summary>
        Private Sub LoadData(ByVal FieldType As String, ByVal FieldId As Integer)
            Try
                If FieldType IsNot Nothing AndAlso FieldType.Trim <> String.Empty AndAlso FieldId > 0 Then
                    Select Case FieldType.Trim.ToUpper
                        ' Option Compare Text makes "CLAVE" match "Clave". The key-field result is
                        ' copied only when its Id is positive; otherwise nothing is copied and,
                        ' unlike the other branches, no message is written.
                        Case eFieldTypes.Clave.ToString
                            Dim tcv = New CLS_DOC_CVE02
                            Dim tfi = tcv.GetEntityObject(FieldId)
                            If tfi.Id > 0 Then
                                LoadData(tfi)
                            End If
                        ' DECIMAL and BOOLEAN share the text and date table, so they take the same
                        ' CLS_DOC_GRL01 path. A record id of zero or less means the id wasn't
                        ' found.
                        Case eFieldTypes.Texto.ToString, eFieldTypes.Fecha.ToString, "DECIMAL", "BOOLEAN"
                            Dim tdc As New CLS_DOC_GRL01(FieldId)
                            If tdc.Id_Dato01 > 0 Then
                                LoadData(tdc)
                            Else
                                Console.WriteLine("Id inlocalizable")
                            End If
                        ' Numeric records are found by Id_Num; zero or less means not found.
                        Case eFieldTypes.Numero.ToString
                            Dim tdn As New CLS_Doc_Num03(FieldId)
                            If tdn.Id_Num > 0 Then
                                LoadData(tdn)
                            Else
                                Console.WriteLine("Id inlocalizable")
                            End If
                    End Select
                Else
                    Console.WriteLine("Se ha invocado a LoadData con parámetros incorrectos.")
                End If
            Catch ex As Exception
                ' Every failure is logged and rethrown as a plain Exception that carries only the
                ' original message, so callers see neither the original exception type nor its
                ' stack trace.
                Dim msg = String.Format("Error en BusinessLayer.CLS_Template_Fields.LoadData. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Inicializaciòn de Variables para Caso Textos y Fechas.
        ''' </summary>
        Private Sub LoadData(ByVal Info As CLS_DOC_GRL01)
            Try
                If Info IsNot Nothing Then
                    With Info
                        'Propios del Diseñador.
                        Me.AutomaticSpecialFunction = CType(IIf(.FuncionAutomatica.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        ' CmpBase is text in the record, and only a positive numeric value is
                        ' copied. An empty, non-numeric or zero entry leaves BaseField at 0, and
                        ' AndAlso stops before CInt whenever IsNumeric fails.
                        If .CmpBase <> String.Empty AndAlso IsNumeric(.CmpBase) AndAlso CInt(.CmpBase.ToString()) > 0 Then
                            Me.BaseField = CInt(.CmpBase.ToString())
                        End If
                        'Relación con Documentación
                        Me.BindingField = .Cmp_Binding
                        Me.BindingTable = .Tab_Bng
                        Me.DefaultValue = CType(.DefValue, String)
                        ' Rel_Def, O_Dato, Multiple and Unico are true only for S (or s, since
                        ' Option Compare Text ignores case); N or anything else gives False.
                        ' GetEntityObject writes S or N back.
                        Me.Definitive = CType(IIf(.Rel_Def = "S", True, False), Boolean)
                        Me.Description = .Dato_Gen
                        Me.Documentation = .Documentacion
                        Me.FieldName = .Nombre
                        ' F_Obs picks the type: '1' date, '2' DECIMAL, '3' BOOLEAN, anything else
                        ' text. GetEntityObject writes the same codes back, with '0' for text, so
                        ' a load followed by a save keeps the type.
                        Select Case .F_Obs
                            Case "1"c
                                Me.FieldType = eFieldTypes.Fecha.ToString
                            Case "2"c
                                Me.FieldType = "DECIMAL"
                            Case "3"c
                                Me.FieldType = "BOOLEAN"
                            Case Else
                                Me.FieldType = eFieldTypes.Texto.ToString
                        End Select
                        Me.FilterField = .Cmp_Filtro
                        ' C_Dato becomes the help catalogue id; Help() looks it up only when it is
                        ' positive.
                        Me.HelpId = .C_Dato
                        Me.Hide = CType(IIf(.Oculto.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.ActualizaChecka = CType(IIf(.ActualizaChecka.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        ' Save treats a zero Id as a new field, so a field loaded here with its
                        ' positive Id is updated on save, not inserted again.
                        Me.Id = .Id_Dato01
                        Me.isKeyField = CType(IIf(.Llave.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.isMandatory = CType(IIf(.O_Dato = "S", True, False), Boolean)
                        Me.HourType = .HourType
                        ' Length is taken from the record as stored, unlike key and numeric
                        ' fields, which are forced to 50.
                        Me.Length = .Longitud
                        Me.PageIndex = .Page_Index
                        Me.ParentField = .Cmp_Padre

                        Me.Multiple = CType(IIf(.Multiple = "S", True, False), Boolean)
                        Me.Read_Only = CType(IIf(.SoloLectura.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.SectionType = .Tipo_Sec
                        Me.SpecialFunction = .FuncionEsp
                        Me.SpecialValidation = .ValidacionEsp
                        Me.TabIndex = .Idx_Tab

                        Me.TemplateId = .Cve_Doc
                        Me.Unique = CType(IIf(.Unico = "S", True, False), Boolean)
                        'Reporteo
                        Me.Coord_X = .Coord_X
                        Me.Coord_Y = .Coord_Y
                        Me.Width = .Width
                        Me.MultiLine = .Multilinea
                        ' Field_is_Email is numeric and only 1 counts as an email field;
                        ' GetEntityObject writes 1 or 0 back.
                        Me.IsEmail = CType(IIf(.Field_is_Email = 1, True, False), Boolean)
                        Me.EnvironmentVariable = .EnvironmentVariable
                        Me.DisplayFormat = .DisplayFormat
                        Me.FunctionInParameters = .FunctionInParameters
                        Me.FunctionOutParameters = .FunctionOutParameters
                    End With
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en BusinessLayer.CLS_Template_Fields.LoadData(Info As CLS_DOC_GRL01). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Inicializaciòn de Variables para el caso de Claves Auxiliares.
        ''' </summary>
        Private Sub LoadData(ByVal Info As CLS_TemplateFieldInfo)
            Try
                If Info IsNot Nothing Then
                    ' The key-field record already uses the same property names and types, so most
                    ' values copy straight across with no flag or code translation.
                    With Info
                        'Propios del Diseñador.
                        Me.AutomaticSpecialFunction = .AutomaticSpecialFunction
                        Me.BaseField = .BaseField
                        'Relación con Documentación
                        Me.BindingField = .BindingField
                        Me.BindingTable = .BindingTable
                        Me.DefaultValue = .DefaultValue
                        Me.Definitive = .Definitive
                        Me.Description = .Description
                        Me.Documentation = .Documentation
                        Me.FieldName = .FieldName
                        ' Goes through the FieldType setter, so whatever the record holds is
                        ' normalized. GetEntityObject stamps these records as Clave when writing
                        ' them.
                        Me.FieldType = .FieldType
                        Me.FilterField = .FilterField
                        Me.HelpId = .HelpId
                        Me.Hide = .Hide
                        Me.Id = .Id
                        Me.isKeyField = .IsKeyField
                        Me.isMandatory = .IsMandatory
                        Me.isPassword = .IsPassword
                        ' Length is fixed at 50 whatever the record holds; GetEntityObject never
                        ' writes Length into a key-field record.
                        Me.Length = 50
                        Me.PageIndex = .PageIndex
                        Me.ParentField = .ParentField
                        Me.PasswordTable = .PasswordTable
                        Me.Read_Only = .ReadOnly
                        Me.SectionType = .SectionType
                        Me.SpecialFunction = .SpecialFunction
                        Me.SpecialValidation = .SpecialValidation
                        Me.TabIndex = .TabIndex
                        Me.TemplateId = .TemplateId
                        Me.Unique = .Unique
                        Me.WebService = .WebService

                        'Reporteo
                        Me.Coord_X = .Coord_X
                        Me.Coord_Y = .Coord_Y
                        Me.Width = .Width
                        Me.EnvironmentVariable = .EnvironmentVariable
                        Me.DisplayFormat = .DisplayFormat
                        Me.FunctionInParameters = .FunctionInParameters
                        Me.FunctionOutParameters = .FunctionOutParameters
                    End With
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en BusinessLayer.CLS_Template_Fields.LoadData. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Private Sub LoadData(ByVal Info As CLS_Doc_Num03)
            Try
                If Info IsNot Nothing Then
                    With Info
                        'Propios del Diseñador.
                        Me.AutomaticSpecialFunction = CType(IIf(.FuncionAutomatica.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)

                        If .CmpBase <> String.Empty AndAlso IsNumeric(.CmpBase) AndAlso CInt(.CmpBase.ToString()) > 0 Then
                            Me.BaseField = CInt(.CmpBase.ToString())
                        End If
                        'Relación con Documentación
                        Me.BindingField = .Cmp_Binding
                        Me.BindingTable = .Tab_Bng

                        Me.DefaultValue = CType(.DefValue, String)
                        Me.Definitive = CType(IIf(.Rel_Def = "S", True, False), Boolean)
                        Me.Description = .Dato_Num
                        Me.Documentation = .Documentacion
                        Me.FieldName = .Nombre
                        ' FieldType is fixed rather than read from the record, so a field loaded
                        ' here saves back through the numeric branch.
                        Me.FieldType = eFieldTypes.Numero.ToString
                        Me.FilterField = .Cmp_Filtro
                        Me.HelpId = .C_Num
                        Me.Hide = CType(IIf(.Oculto.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.Id = .Id_Num
                        Me.isKeyField = CType(IIf(.Llave.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.isMandatory = CType(IIf(.O_Num = "S", True, False), Boolean)


                        ' CalculationOrder, Formula and Letter are loaded only from numeric
                        ' records; the other overloads leave them at their defaults.
                        Me.CalculationOrder = .OrdenCalculo
                        Me.Formula = .Formula
                        'El Diseñador de Formatos no admite Longitudes > 50
                        Me.Length = 50
                        Me.PageIndex = .Page_Index
                        Me.ParentField = .Cmp_Padre

                        Me.Letter = .Letra
                        Me.LinkToBook = .LinkBook
                        Me.Read_Only = CType(IIf(.SoloLectura.Trim.ToUpper = eTrueFalse.[TRUE].ToString(), True, False), Boolean)
                        Me.SectionType = .Tipo_Sec

                        Me.SpecialFunction = .FuncionEsp
                        Me.SpecialValidation = .ValidacionEsp
                        Me.TabIndex = .Idx_Tab

                        Me.TemplateId = .Cve_Doc
                        ' Same S test as the IIf form in the other overload, written as a direct
                        ' comparison.
                        Me.Unique = .Unico = "S"
                        ' Validation holds the rule text that isValidNumber parses. It is loaded
                        ' here and written back only to the numeric record's Valida.
                        Me.Validation = .Valida

                        ' LinkVista feeds View and LinkBook feeds LinkToBook; both are read and
                        ' written only on the numeric record.
                        Me.View = .LinkVista
                        'Reporteo
                        Me.Coord_X = .Coord_X
                        Me.Coord_Y = .Coord_Y
                        Me.Width = .Width
                        ' Totalizable is likewise read only from numeric records.
                        Me.isTotalizable = .Totalizable
                        Me.EnvironmentVariable = .EnvironmentVariable
                        Me.DisplayFormat = .DisplayFormat
                        Me.FunctionInParameters = .FunctionInParameters
                        Me.FunctionOutParameters = .FunctionOutParameters
                    End With
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en BusinessLayer.CLS_Template_Fields.LoadData. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Encontrar la tabla de ayuda asociada a un campo.
        ''' </summary>
        ''' <returns>Tabla de Ayuda. En caso de Fallo, regresa nulo, por ejemplo cuando el campo no requiere tabla de ayuda.</returns>
        Public Function Help() As CLS_TabEstInfo

            ' Returns the field's help catalogue, looking it up once and caching it in Fld_Help.
            ' With HelpId zero or less it returns Nothing and looks nothing up. A result whose Id
            ' is zero or less is treated as not found and the cache is cleared, so the next call
            ' tries again. Once cached, the same object is returned even if HelpId changes later.
            Dim r_Help As CLS_TabEstInfo = Nothing

            If Me.Fld_Help Is Nothing Then
                If HelpId > 0 Then
                    Dim h As New CLS_HELP
                    ' The new CLS_HELP is used only for this lookup, and its result replaces the
                    ' cache before being checked.
                    Fld_Help = h.GetHelp(HelpId)
                    If Fld_Help.Id > 0 Then
                        r_Help = Fld_Help
                    Else
                        Fld_Help = Nothing
                        r_Help = Nothing
                    End If
                Else
                    r_Help = Nothing
                End If
            Else
                r_Help = Fld_Help
            End If

            Return r_Help

        End Function

        ''' <summary>
        ''' Evalua si un dato tecleado satisface las reglas de negocio.
        ''' </summary>
        ''' <param name="Data">Dato a validar.</param>
        Public Function dataIsValid(ByVal Data As String) As String
            ' Returns an empty string when the data passes and a Spanish message otherwise, so
            ' callers test for emptiness rather than a Boolean. Data must not be Nothing, since
            ' Trim is called on it first. Blank input is checked only against isMandatory, and
            ' hidden or read-only fields accept any non-blank value.
            Dim Resultado As String = String.Empty

            If Data.Trim <> String.Empty Then
                If Read_Only Or Hide Then
                    Resultado = String.Empty
                Else
                    ' Decimal and boolean fields, and any unrecognized type, match no case here
                    ' and pass unchecked.
                    Select Case FieldType.Trim.ToUpper()
                        Case eFieldTypes.Clave.ToString, eFieldTypes.Texto.ToString
                            ' Called for its side effect of filling Fld_Help; the returned value
                            ' itself is not used.
                            Help()
                            'Confirma si el dato existe en la Tabla
                            If Not Unique Then
                                Dim hp As New CLS_HELP
                                ' ChkifExistsinHelp receives the trimmed data, while the message
                                ' shows it untrimmed.
                                If Not Fld_Help Is Nothing AndAlso Not Me.Multiple AndAlso Not hp.ChkifExistsinHelp(Fld_Help, Data.Trim) Then
                                    Resultado = String.Format("El dato {0} no se localizó en el catálogo: {1}.", Data, Fld_Help.Description)
                                End If
                            End If
                        Case eFieldTypes.Fecha.ToString
                            ' IsDate follows the current culture's date parsing, so the same text
                            ' can pass or fail depending on culture settings.
                            If Not IsDate(Data) Then
                                Resultado = "El dato no es una fecha válida."
                            End If
                        Case eFieldTypes.Numero.ToString
                            ' A numeric field with a catalogue is checked against that catalogue
                            ' instead of its Validation rule. Without one, isValidNumber applies
                            ' the rule.
                            If Me.HelpId > 0 Then
                                ' Assigning Help()'s result back to Fld_Help keeps a cached
                                ' catalogue as it is and leaves Nothing when none is found.
                                Fld_Help = Help()
                                'Confirma si el dato existe en la Tabla
                                If Not Unique Then
                                    Dim hp As New CLS_HELP
                                    If Not Fld_Help Is Nothing AndAlso Not Me.Multiple AndAlso Not hp.ChkifExistsinHelp(Fld_Help, Data.Trim) Then
                                        Resultado = String.Format("El dato {0} no se localizó en el catálogo: {1}.", Data, Fld_Help.Description)
                                    End If
                                End If
                            Else
                                Resultado = isValidNumber(Data)
                            End If
                    End Select
                End If
            Else
                If isMandatory Then
                    Resultado = String.Format("El campo {0} es obligatorio.", Me.Description)
                End If
            End If

            Return Resultado
        End Function

        ''' <summary>
        ''' Valida que un dato numérico satisfaga las reglas establecidas.
        ''' </summary>
        '''<param name="Data">Dato a validar.</param>
        Private Function isValidNumber(ByVal Data As String) As String
            ' Returns an empty string when the number passes, otherwise the message of the first
            ' failing rule. r_isValid is used only by the list-of-values branch.
            Dim r_isValid As Boolean = False
            Try

                If Data.Trim <> String.Empty Then
                    ' Non-numeric input stops here, before any Double.Parse below could throw on
                    ' it.
                    If Not IsNumeric(Data.Trim) Then
                        Return String.Format("El dato ingresado en {0} es de tipo Texto. No se puede procesar.", Description)
                    End If

                    Dim l_Valor() As Char

                    ' The rule type is chosen by which marker from app GLOBAL appears in
                    ' Validation, checked in this order: SIMBOL_LESS_THAN,
                    ' SIMBOL_EQUAL_OR_GREATER_THAN, SIMBOL_MIN, SIMBOL_IF. Only the first marker
                    ' found decides the rule, and an empty Validation accepts any number.
                    If Validation.Trim <> String.Empty Then
                        If Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_LESS_THAN) > -1 Then
                            'Valor Mínimo
                            If Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_EQUAL_OR_LESS_THAN) > -1 Then
                                ' The bound is the text after the first character; when
                                ' SIMBOL_EQUAL_OR_LESS_THAN also appears, the last character is
                                ' dropped too. Example: for a five-character Validation,
                                ' ToCharArray(1, 3) takes characters 1 to 3 and ToCharArray(1, 4)
                                ' takes characters 1 to 4.
                                l_Valor = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 2)
                            Else
                                l_Valor = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 1)
                            End If
                            ' A value equal to the bound fails as well as one below it, and the
                            ' message joins MIN_DESCRIPTION with the bound text.
                            If Double.Parse(Data.Trim) <= Double.Parse(New String(l_Valor)) Then
                                Return app.[GLOBAL].MIN_DESCRIPTION & New String(l_Valor)
                            End If
                        ElseIf Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_EQUAL_OR_GREATER_THAN) > -1 Then
                            'Valor Máximo
                            If Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_EQUAL_OR_LESS_THAN) > -1 Then
                                ' The bound is extracted as in the minimum case: the first
                                ' character is skipped, and the last one is too if
                                ' SIMBOL_EQUAL_OR_LESS_THAN is present.
                                l_Valor = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 2)
                            Else
                                l_Valor = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 1)
                            End If
                            ' A value equal to or above the bound fails, with MAX_DESCRIPTION
                            ' joined to the bound text.
                            If Double.Parse(Data.Trim) >= Double.Parse(New String(l_Valor)) Then
                                Return app.[GLOBAL].MAX_DESCRIPTION & New String(l_Valor)
                            End If
                        ElseIf Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN) > -1 Then
                            'Verificando si hay rango numérico
                            l_Valor = Me.Validation.Trim.ToCharArray(0, Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN))
                            ' The minimum is all text before the last SIMBOL_MIN. The maximum is
                            ' the text after that marker, which the code treats as one character,
                            ' less a final character when SIMBOL_EQUAL_OR_LESS_THAN appears.
                            ' Example: in a five-character rule with the marker at index 2, min
                            ' comes from characters 0 and 1, and max from ToCharArray(3, 5 - 2 -
                            ' 1), characters 3 and 4.
                            Dim min As Double = Double.Parse(New String(l_Valor))

                            If Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_EQUAL_OR_LESS_THAN) > -1 Then
                                l_Valor = Me.Validation.Trim.ToCharArray(Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN) + 1, Me.Validation.Trim.Length - Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN) - 2)
                            Else
                                l_Valor = Me.Validation.Trim.ToCharArray(Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN) + 1, Me.Validation.Trim.Length - Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_MIN) - 1)
                            End If

                            Dim max As Double = Double.Parse(New String(l_Valor))


                            ' Both ends are inclusive: with min 10 and max 20, the values 10 and
                            ' 20 pass while 9.5 and 20.5 fail.
                            If min > Double.Parse(Data.Trim) Or Double.Parse(Data.Trim) > max Then
                                Return String.Format("El valor debe estar entre {0} y {1}.", min, max)
                            End If
                        ElseIf Me.Validation.Trim.LastIndexOf(app.[GLOBAL].SIMBOL_IF) > -1 Then
                            'Verificando si el dato está en la lista de valores permitidos
                            Dim l_Validations() As String = Me.Validation.Trim.Split(","c)
                            Dim l_Actual As String
                            ' Each comma-separated entry is compared with the trimmed data as
                            ' text, not as a number, so "5" and "5.0" differ. Entries are not
                            ' trimmed, so an entry such as " 5" never equals trimmed data.
                            For i As Integer = 0 To l_Validations.Length - 1
                                l_Actual = l_Validations(i)
                                If l_Actual.LastIndexOf(app.[GLOBAL].SIMBOL_EQUAL_OR_LESS_THAN) > -1 Then
                                    ' An entry containing SIMBOL_EQUAL_OR_LESS_THAN matches when
                                    ' the data followed by that symbol equals the whole entry.
                                    If Data.Trim & app.[GLOBAL].SIMBOL_EQUAL_OR_LESS_THAN = l_Actual Then
                                        r_isValid = True
                                        Exit For
                                    End If
                                Else
                                    If Data.Trim = l_Actual Then
                                        r_isValid = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not r_isValid Then
                                Return String.Format("El dato debe ser uno de los valores: {0}.", Me.Validation.Trim)
                            End If
                        End If

                    End If

                End If
            Catch ex As Exception
                ' A malformed rule makes Double.Parse throw; the failure lands here and is
                ' rethrown carrying only its message.
                Dim Msg As String = String.Format("Error al validar el dato. {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

            Return String.Empty
        End Function

        ''' <summary>
        ''' Determina si un dato es ya capturado para un documento.
        ''' </summary>
        ''' <param name="ActualNumDoc">Número de Documento Actual</param>
        Public Function LookforDuplicateData(ByVal ActualNumDoc As String, ByVal TableName As String, ByVal ActualData As String) As Integer
            ' Returns the COD_DOC of another document that already holds ActualData in this
            ' field's column of TableName. It returns 0 when there is none, the field isn't
            ' Unique, the data is blank, or the table name is missing. ActualNumDoc identifies the
            ' document being edited so its own row isn't reported; blank or non-numeric text
            ' counts as 0.
            Dim l_Fields As String()
            Dim doc As Integer = 0
            Dim DT As DataTable
            Dim doc2 As Integer
            Dim Msg As String
            Try
                ' Only COD_DOC is selected, since the query exists just to find which document
                ' owns the value.
                l_Fields = {"COD_DOC"}
                If Not String.IsNullOrEmpty(TableName) Then

                    If ActualNumDoc IsNot Nothing AndAlso ActualNumDoc.Trim <> String.Empty AndAlso IsNumeric(ActualNumDoc) Then
                        doc = CInt(ActualNumDoc)
                    End If

                    ' Single quotes in the data are doubled before it goes into the filter, so a
                    ' value such as it's becomes it''s and stays one SQL string literal. FieldName
                    ' is inserted as the column name unchanged.
                    If Me.Unique AndAlso ActualData IsNot Nothing AndAlso ActualData.Trim <> String.Empty Then
                        'Buscando algun dato igual al validado tecleado en algun campo de la misma plantilla
                        DT = GetSimpleQueryTable(l_Fields, TableName, String.Format("{0} = '{1}'", Me.FieldName, ActualData.Trim.Replace("'", "''")))

                        ' Only the first row returned is examined, and a DBNull COD_DOC counts as
                        ' no duplicate.
                        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("COD_DOC")) Then
                            ' A first row that belongs to the current document gives 0.
                            If doc <> DT.Rows(0).Item("COD_DOC") Then
                                doc2 = CInt(DT.Rows(0).Item("COD_DOC"))

                                Return doc2
                            End If
                        End If
                    End If
                Else
                    ' Without a table name nothing is queried, and 0 is returned after this
                    ' console note.
                    Console.WriteLine("No se ha proporcionado el nombre de una Tabla válida.")
                End If
            Catch ex As Exception
                Msg = String.Format("Error al buscar dato duplicado en la tabla. {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Inserta o Actualiza el Campo
        ''' </summary>
        ''' <returns>Id del Registro.</returns>
        Public Function Save() As Integer
            ' Uses the system connection string from the global configuration.
            Return Save(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
        End Function

        ''' <summary>
        ''' Inserta o actualiza el campo
        ''' </summary>
        ''' <returns>Id del Registro.</returns>
        Public Function Save(ByVal ConnString As String) As Integer
            Dim FT As String
            Dim Msg As String
            Try
                ' CheckField either returns True or throws, so an incomplete field never reaches
                ' the data layer. Its exception goes to the Catch below and is rewrapped.
                If CheckField() Then
                    ' FieldType picks the record kind here just as in GetEntityObject, so each
                    ' CType cast receives the object type it expects.
                    FT = FieldType
                    Dim res As Integer
                    Select Case FT
                        Case eFieldTypes.Texto.ToString, eFieldTypes.Fecha.ToString, "DECIMAL", "BOOLEAN"
                            Dim tdc As CLS_DOC_GRL01 = CType(Me.GetEntityObject, CLS_DOC_GRL01)
                            ' Id zero means a new field and inserts; any other Id updates. The
                            ' data layer's result is passed straight back.
                            If Id = 0 Then
                                res = tdc.Insert(ConnString)
                            Else
                                res = tdc.Update(ConnString)
                            End If
                        Case eFieldTypes.Clave.ToString
                            ' Key fields are saved through a CLS_DOC_CVE02 that holds the
                            ' connection string, while the other two kinds are saved by methods on
                            ' the record itself.
                            Dim tdc As New CLS_DOC_CVE02 With {.ConnectionString = ConnString}
                            Dim Txt As CLS_TemplateFieldInfo = CType(Me.GetEntityObject, CLS_TemplateFieldInfo)

                            If Id = 0 Then
                                res = tdc.Insert(Txt)
                            Else
                                res = tdc.Update(Txt)
                            End If

                        Case eFieldTypes.Numero.ToString
                            Dim tdn As CLS_Doc_Num03 = CType(Me.GetEntityObject, CLS_Doc_Num03)
                            If Id = 0 Then
                                res = tdn.Insert(ConnString)
                            Else
                                res = tdn.Update(ConnString)
                            End If
                    End Select
                    ' The template's columns of the book tables.
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteStoredProcedure("MINETRA_CORE_CFG_DOCS_DIC_DATOS", New Hashtable From {{"@Cve_Doc", TemplateId}}, ConnString)

                    ' The procedure runs after each save that passes CheckField, even when
                    ' FieldType matched no case and res stayed 0.
                    Return res
                End If

            Catch ex As Exception
                Msg = String.Format("Error al salvar el campo. {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Regresa el objeto Campo de Plantilla, dependiendo de su tipo.
        ''' </summary>
        ''' <returns>Objeto Agregado a la Colección de Campos de Plantilla.</returns>
        Friend Function GetEntityObject() As Object
            ' Builds a fresh record object of the kind FieldType selects and copies this field
            ' into it, turning Booleans into the record's TRUE-name or S/N text. An unrecognized
            ' type returns Nothing, and Save casts the result to the kind it expects.
            Dim l_Return As Object = Nothing
            Dim FT As String
            Dim Msg As String
            Try
                FT = FieldType
                Dim l_TDC As CLS_DOC_GRL01
                Dim l_Txt As CLS_TemplateFieldInfo
                Select Case FT
                    Case eFieldTypes.Texto.ToString, eFieldTypes.Fecha.ToString, "DECIMAL", "BOOLEAN"
                        l_TDC = New CLS_DOC_GRL01
                        With l_TDC
                            .C_Dato = HelpId
                            .Cmp_Binding = BindingField
                            .Cmp_Filtro = FilterField
                            .Cmp_Padre = ParentField
                            ' BaseField is stored as text. LoadData reads it back only when
                            ' positive, so 0 round-trips as 0.
                            .CmpBase = BaseField.ToString
                            .Coord_X = Coord_X
                            .Coord_Y = Coord_Y
                            .Cve_Doc = TemplateId
                            .Dato_Gen = Description
                            .DefValue = DefaultValue
                            .Documentacion = Documentation

                            ' The inverse of the F_Obs mapping in LoadData, so the stored code
                            ' restores the same type.
                            Select Case FieldType.Trim.ToUpper
                                Case eFieldTypes.Texto.ToString
                                    .F_Obs = "0"c
                                Case eFieldTypes.Fecha.ToString
                                    .F_Obs = "1"c
                                Case "DECIMAL"
                                    .F_Obs = "2"c
                                Case "BOOLEAN"
                                    .F_Obs = "3"c
                            End Select
                            .Field_is_Email = CType(IIf(Me.IsEmail, 1, 0), Short)
                            .FuncionAutomatica = CType(IIf(AutomaticSpecialFunction, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .FuncionEsp = SpecialFunction
                            .HourType = Me.HourType
                            .Id_Dato01 = Id
                            ' TabIndex, Length and Width are narrowed to Short; values outside
                            ' -32768 to 32767 throw, and the Catch rewraps the error.
                            .Idx_Tab = CType(TabIndex, Short)
                            .Llave = CType(IIf(isKeyField, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .Longitud = CType(Length, Short)
                            .Multilinea = MultiLine
                            .Multiple = CType(IIf(Multiple, "S", "N"), Char)
                            ' Both the column name and the field name receive FieldName.
                            .Nom_Col = FieldName
                            .Nombre = FieldName
                            .O_Dato = CType(IIf(isMandatory, "S", "N"), Char)
                            .Oculto = CType(IIf(Hide, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .Page_Index = PageIndex
                            ' Plantilla and Cve_Doc both receive TemplateId.
                            .Plantilla = TemplateId
                            .Rel_Def = CType(IIf(Definitive, "S", "N"), Char)
                            .SoloLectura = CType(IIf(Read_Only, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .Tab_Bng = BindingTable
                            .Tipo_Sec = SectionType
                            .Unico = CType(IIf(Unique, "S", "N"), Char)
                            .ValidacionEsp = SpecialValidation
                            .Width = CType(Width, Short)
                            .EnvironmentVariable = EnvironmentVariable
                            .DisplayFormat = DisplayFormat
                            .FunctionInParameters = FunctionInParameters
                            .FunctionOutParameters = FunctionOutParameters
                            .ActualizaChecka = CType(IIf(ActualizaChecka, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                        End With

                        l_Return = l_TDC
                    Case eFieldTypes.Clave.ToString
                        l_Txt = New CLS_TemplateFieldInfo

                        With l_Txt
                            ' Stamped as Clave explicitly; this branch runs only when FieldType
                            ' already reads CLAVE.
                            .FieldType = eFieldTypes.Clave.ToString
                            .HelpId = HelpId
                            .Description = Description
                            .BindingField = BindingField
                            .FilterField = FilterField
                            .ParentField = ParentField
                            .BaseField = BaseField
                            .Coord_X = Coord_X
                            .Coord_Y = Coord_Y
                            .TemplateId = TemplateId
                            .DefaultValue = DefaultValue
                            .Documentation = Documentation
                            .AutomaticSpecialFunction = AutomaticSpecialFunction
                            .SpecialFunction = SpecialFunction
                            .Id = Id
                            .TabIndex = TabIndex
                            .IsKeyField = isKeyField
                            .FieldName = FieldName
                            .IsMandatory = isMandatory
                            .Hide = Hide
                            .PageIndex = PageIndex
                            .IsPassword = isPassword
                            .Definitive = Definitive
                            .ReadOnly = Read_Only
                            .BindingTable = BindingTable
                            .PasswordTable = PasswordTable
                            .SectionType = SectionType
                            .Unique = Unique
                            .SpecialValidation = SpecialValidation
                            .WebService = WebService
                            .Width = Width
                            .EnvironmentVariable = EnvironmentVariable
                            .FunctionInParameters = FunctionInParameters
                            .FunctionOutParameters = FunctionOutParameters
                            .ActualizaChecka = ActualizaChecka
                        End With
                        l_Return = l_Txt

                    Case eFieldTypes.Numero.ToString
                        ' Numeric records also carry Formula, Letter, CalculationOrder,
                        ' Validation, LinkToBook, View and isTotalizable. Length isn't written,
                        ' which matches the fixed 50 that LoadData uses.
                        Dim l_tdn As CLS_Doc_Num03 = New CLS_Doc_Num03

                        With l_tdn
                            .C_Num = HelpId
                            .Cmp_Binding = BindingField
                            .Cmp_Filtro = FilterField
                            .Cmp_Padre = ParentField
                            .CmpBase = BaseField.ToString
                            .Coord_X = Coord_X
                            .Coord_Y = Coord_Y
                            .Cve_Doc = TemplateId
                            .Dato_Num = Description
                            .DefValue = DefaultValue
                            .Documentacion = Documentation
                            .Formula = Formula
                            .FuncionAutomatica = CType(IIf(AutomaticSpecialFunction, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .FuncionEsp = SpecialFunction
                            .Id_Num = Id
                            .Idx_Tab = CType(TabIndex, Short)
                            .Letra = Letter
                            .LinkBook = LinkToBook
                            .LinkVista = View
                            .Llave = CType(IIf(isKeyField, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .Nom_Col = FieldName
                            .Nombre = FieldName
                            .O_Num = CType(IIf(isMandatory, "S", "N"), Char)
                            .Oculto = CType(IIf(Hide, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .OrdenCalculo = CalculationOrder
                            .Page_Index = PageIndex
                            .Plantilla = TemplateId
                            .Rel_Def = CType(IIf(Definitive, "S", "N"), Char)
                            .SoloLectura = CType(IIf(Read_Only, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                            .Tab_Bng = BindingTable
                            .Tipo_Sec = SectionType
                            .Totalizable = isTotalizable
                            .Valida = Validation
                            .ValidacionEsp = SpecialValidation
                            .Width = CType(Width, Short)
                            .EnvironmentVariable = EnvironmentVariable
                            .FunctionInParameters = FunctionInParameters
                            .FunctionOutParameters = FunctionOutParameters
                            .DisplayFormat = DisplayFormat
                            .ActualizaChecka = ActualizaChecka
                        End With
                        l_Return = l_tdn

                End Select
            Catch ex As Exception
                Msg = String.Format("Error al generar el objeto. {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

            Return l_Return
        End Function

        ''' <summary>
        ''' Gatekeeper for Save: returns True when the field is complete and otherwise throws with a
        ''' Spanish message, so it never returns False.
        ''' </summary>
        Private Function CheckField() As Boolean
            Try
                If FieldName.Trim = String.Empty Then
                    Throw New Exception("El nombre del campo no puede ser vacío.")
                End If

                If FieldType.Trim = String.Empty Then
                    Throw New Exception("Debe especificar el tipo de campo a utilizar.")
                End If

                ' A Char property that was never set holds Chr(0), which equals Nothing here, so a
                ' field without a section fails.
                If SectionType = Nothing Then
                    Throw New Exception("Debe especificar el tipo de sección a utilizar.")
                End If

                ' A TemplateId of zero or less fails, so Save never writes a field without a
                ' template or runs the column procedure for template 0.
                If TemplateId <= 0 Then
                    Throw New Exception("No se ha localizado la plantilla.")
                End If

                ' Numeric fields need a Letter; GetFieldCollection assigns one through GetLetter,
                ' and GetFieldConfiguration does so from its LetterIndex.
                If FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString AndAlso Letter.Trim = String.Empty Then
                    Throw New Exception("Debe especificar la letra con la que se desplegará el campo.")
                End If

                Return True

            Catch ex As Exception
                Console.WriteLine(String.Format("Excepción al generar el objeto. {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Elimina un Campo por Identificador.
        ''' </summary>
        ''' <param name="FieldType">Tipo de campo a borrar.</param>
        ''' <param name="Id">Id del campo a borrar.</param>
        ''' <returns>Verdadero o Falso</returns>
        Public Function Delete(ByVal FieldType As String, ByVal Id As Integer) As Boolean

            ' Deletes by type and id through the matching data-layer class. True is returned for
            ' any non-empty type, including unrecognized ones where nothing is deleted. A type
            ' that is Nothing or empty reaches End Function and yields False, the Boolean default.
            If Not String.IsNullOrEmpty(FieldType) Then
                Select Case FieldType.Trim.ToUpper
                    Case eFieldTypes.Clave.ToString
                        Dim c As New CLS_DOC_CVE02
                        ' Key records are deleted by id on CLS_DOC_CVE02; the other two kinds are
                        ' loaded by id and then delete themselves.
                        c.Delete(Id)
                    Case eFieldTypes.Texto.ToString, eFieldTypes.Fecha.ToString, "DECIMAL", "BOOLEAN"
                        Dim c As New CLS_DOC_GRL01(Id)
                        c.Delete()
                    Case eFieldTypes.Numero.ToString
                        Dim c As New CLS_Doc_Num03(Id)
                        c.Delete()
                End Select
                Return True
            End If

        End Function

        ''' <summary>
        ''' Busca un Campo de una Plantilla en todas las tablas cada vez que se cambia el objeto
        ''' </summary>
        Public Shared Function FindBy(ByVal Field As CLS_Template_Fields) As CLS_Template_Field_Collection
            ' Searches all three record kinds with probes built from Field. Only the properties of
            ' Field that differ from a freshly constructed field's defaults are copied into the
            ' probes, so a value equal to its default (False, 0, empty) is never passed on. Each
            ' kind's FindBy then runs, and each record found is wrapped through the matching
            ' constructor. Results come in order: text and date, then key fields, then numeric. A
            ' Field of Nothing returns Nothing.
            Dim l_Return As CLS_Template_Field_Collection = Nothing
            Try

                If Field IsNot Nothing Then
                    ' A default instance, never loaded, used only as the comparison baseline.
                    Dim l_beforeFld As New CLS_Template_Fields 'Campo antes de actualizar.

                    Dim l_TDC As New CLS_DOC_GRL01 'Objeto de Tablas para Textos y Fechas
                    Dim l_Txt As New CLS_TemplateFieldInfo 'Objeto de Tablas para Claves
                    Dim l_Num As New CLS_Doc_Num03 'Objeto de Tablas para Números

                    'Caracteristicas especiales del Diseñador

                    'Función Automática
                    If Field.AutomaticSpecialFunction <> l_beforeFld.AutomaticSpecialFunction Then
                        l_TDC.FuncionAutomatica = CType(IIf(Field.AutomaticSpecialFunction, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                        l_Txt.AutomaticSpecialFunction = Field.AutomaticSpecialFunction
                        l_Num.FuncionAutomatica = CType(IIf(Field.AutomaticSpecialFunction, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                    End If

                    'Campo base
                    If Field.BaseField <> l_beforeFld.BaseField Then
                        l_TDC.CmpBase = Field.BaseField.ToString
                        l_Txt.BaseField = Field.BaseField
                        l_Num.CmpBase = Field.BaseField.ToString
                    End If

                    'Campos de Relación con Documentación

                    'Columna de Documentación relacionada
                    If Field.BindingField.Trim.ToUpper <> l_beforeFld.BindingField.Trim.ToUpper Then
                        ' Text properties are compared trimmed and upper-cased, so a value of only
                        ' spaces counts as unchanged and isn't copied. A copied value keeps its
                        ' original spacing and case.
                        l_TDC.Cmp_Binding = Field.BindingField
                        l_Txt.BindingField = Field.BindingField
                        l_Num.Cmp_Binding = Field.BindingField
                    End If

                    'Tabla de relación
                    If Field.BindingTable <> l_beforeFld.BindingTable Then
                        l_TDC.Tab_Bng = Field.BindingTable
                        l_Txt.BindingTable = Field.BindingTable
                        l_Num.Tab_Bng = Field.BindingTable
                    End If

                    'Enlace de Definición
                    If Field.Definitive <> l_beforeFld.Definitive Then
                        l_TDC.Rel_Def = CType(IIf(Field.Definitive, "S", "N"), Char)
                        l_Txt.Definitive = Field.Definitive
                        l_Num.Rel_Def = CType(IIf(Field.Definitive, "S", "N"), Char)
                    End If

                    'Descripciòn del Campo
                    If Field.Description.Trim.ToUpper <> l_beforeFld.Description.Trim.ToUpper Then
                        l_TDC.Dato_Gen = Field.Description
                        l_Txt.Description = Field.Description
                        l_Num.Dato_Num = Field.Description
                    End If

                    'Nombre del Campo(Query Builder)
                    If Field.FieldName.Trim.ToUpper <> l_beforeFld.FieldName.Trim.ToUpper Then
                        l_TDC.Nombre = Field.FieldName
                        l_Txt.FieldName = Field.FieldName
                        l_Num.Nombre = Field.FieldName
                    End If

                    'Obtener Help
                    If Field.HelpId <> l_beforeFld.HelpId Then
                        l_TDC.C_Dato = Field.HelpId
                        l_Txt.HelpId = Field.HelpId
                        l_Num.C_Num = Field.HelpId
                    End If

                    'Confirma Configuración de Campo Oculto
                    If Field.Hide <> l_beforeFld.Hide Then
                        l_TDC.Oculto = CType(IIf(Field.Hide, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                        l_Txt.Hide = Field.Hide
                        l_Num.Oculto = CType(IIf(Field.Hide, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                    End If

                    'Id del Campo
                    If Field.Id <> l_beforeFld.Id Then
                        l_TDC.Id_Dato01 = Field.Id
                        l_Txt.Id = Field.Id
                        l_Num.Id_Num = Field.Id
                    End If

                    If Field.IsEmail <> l_beforeFld.IsEmail Then
                        ' IsEmail and MultiLine go only into the text probe, and isTotalizable and
                        ' Letter only into the numeric probe, because the other record kinds don't
                        ' carry them here.
                        l_TDC.Field_is_Email = CType(IIf(Field.IsEmail, 1, 0), Short)
                    End If


                    'Determina si el Campo es Llave(Con base al Catálogo de Ayuda)
                    If Field.isKeyField <> l_beforeFld.isKeyField Then
                        l_TDC.Llave = CType(IIf(Field.isKeyField, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                        l_Txt.IsKeyField = Field.isKeyField
                        l_Num.Llave = CType(IIf(Field.isKeyField, eTrueFalse.[TRUE].ToString, eTrueFalse.[FALSE].ToString), String)
                    End If

                    'Confirma si se requiere dato
                    If Field.isMandatory <> l_beforeFld.isMandatory Then
                        l_TDC.O_Dato = CType(IIf(Field.isMandatory, "S", "N"), Char)
                        l_Txt.IsMandatory = Field.isMandatory
                        l_Num.O_Num = CType(IIf(Field.isMandatory, "S", "N"), Char)
                    End If

                    'Confirma si es totalizable el campo
                    If Field.isTotalizable <> l_beforeFld.isTotalizable Then
                        l_Num.Totalizable = Field.isTotalizable
                    End If

                    'Letra del campo numérico
                    If Field.Letter <> l_beforeFld.Letter Then
                        l_Num.Letra = Field.Letter
                    End If

                    'Confirma si es multilinea
                    If Field.MultiLine <> l_beforeFld.MultiLine Then
                        l_TDC.Multilinea = Field.MultiLine
                    End If

                    'Actualiza el Page Index del Campo
                    If Field.PageIndex <> l_beforeFld.PageIndex Then
                        l_TDC.Page_Index = Field.PageIndex
                        l_Txt.PageIndex = Field.PageIndex
                        l_Num.Page_Index = Field.PageIndex
                    End If

                    'Plantilla del campo
                    If Field.TemplateId <> l_beforeFld.TemplateId Then
                        l_TDC.Cve_Doc = Field.TemplateId
                        l_Txt.TemplateId = Field.TemplateId
                        l_Num.Cve_Doc = Field.TemplateId
                    End If

                    'Enviando llamada para cada tipo de campo
                    Dim l_DOC_GRL01 As CLS_DOC_GRL01() 'Textos, Fechas y Otros
                    Dim l_DOC_CVE02 As CLS_DOC_CVE02
                    Dim l_DOC_TEX02 As List(Of CLS_TemplateFieldInfo)
                    Dim l_Num_03 As CLS_Doc_Num03()

                    ' The collection is created only once Field is known to be non-null; until
                    ' then l_Return stays Nothing.
                    l_Return = New CLS_Template_Field_Collection

                    'Caso Texto y Fecha
                    l_DOC_GRL01 = CLS_DOC_GRL01.FindBy(l_TDC)
                    ' Key fields are searched through an instance of CLS_DOC_CVE02, while the
                    ' other two kinds use shared FindBy methods.
                    l_DOC_CVE02 = New CLS_DOC_CVE02
                    l_DOC_TEX02 = l_DOC_CVE02.FindBy(l_Txt)
                    l_Num_03 = CLS_Doc_Num03.FindBy(l_Num)

                    ' A result of Nothing or an empty result from any kind is skipped, so a search
                    ' that matches nothing returns an empty collection, not Nothing.
                    If l_DOC_GRL01 IsNot Nothing AndAlso l_DOC_GRL01.Length > 0 Then

                        For Each l_Field As CLS_DOC_GRL01 In l_DOC_GRL01
                            ' Each result goes through the full-copy constructor, so the returned
                            ' fields carry every loaded column, not just the probe's criteria.
                            l_Return.Add(New CLS_Template_Fields(l_Field))
                        Next
                    End If


                    'Caso Clave
                    If l_DOC_TEX02 IsNot Nothing AndAlso l_DOC_TEX02.Count > 0 Then

                        For Each l_Field As CLS_TemplateFieldInfo In l_DOC_TEX02
                            l_Return.Add(New CLS_Template_Fields(l_Field))
                        Next
                    End If


                    'Caso Numérico
                    If l_Num_03 IsNot Nothing AndAlso l_Num_03.Length > 0 Then

                        For Each l_Field As CLS_Doc_Num03 In l_Num_03
                            l_Return.Add(New CLS_Template_Fields(l_Field))
                        Next
                    End If

                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Error al encontrar el campo: {0}", ex.Message))
                Throw ex
            End Try
            Return l_Return
        End Function

        ''' <summary>
        ''' Convertidor de caracteres sueltos a uno o dos caracteres para utilizar como llaves sustitutas 
        ''' </summary>
        ''' <param name="Counter">Posicion que debe traducirse a letra</param>
        ''' <returns>String con el valor de la conversión a letra</returns>
        Public Shared Function GetLetter(ByVal Counter As Short) As String
            ' Turns a zero-based counter into a column-style letter code, where 0 to 25 give A to
            ' Z. From 26 on, the first letter comes from Counter \ 26 and the second from Counter
            ' Mod 26: 26 gives AA, 27 gives AB, 51 gives AZ, 52 gives BA. Letters stay within A to
            ' Z up to 701 (ZZ); 702 gives [A, and higher counters give other characters.
            Try
                If Counter >= 0 AndAlso Counter < 26 Then
                    Return Chr(65 + Counter)
                Else
                    ' A negative counter produces a negative quotient or remainder, which
                    ' assigning to UShort rejects with an OverflowException that the Catch
                    ' rewraps.
                    Dim Tops As UShort
                    Dim Res As UShort
                    Tops = Counter \ 26
                    Res = Counter Mod 26
                    Return Chr(64 + Tops) & Chr(65 + Res)
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en GetLetter(ByVal Counter As Short) As String. {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Rellenado inicial de última página de la plantilla
        ''' </summary>
        ''' <param name="TableStruct">Objeto con las columnas del View o la Tabla temporal SQL</param>
        ''' <returns>Colección de Plantilla filtrada y ordenada</returns>
        Public Shared Function GetFieldCollection(ByVal TableStruct As DataTable) _
        As CLS_Template_Field_Collection
            ' Builds one header field per row of a structure table with columns Desc, Type and
            ' Len, stacked down the page. A TableStruct of Nothing returns Nothing. A missing
            ' column, or a Len that can't convert to Integer, throws and is rewrapped.
            Try
                If TableStruct IsNot Nothing Then
                    Dim l_Return As New CLS_Template_Field_Collection
                    Dim l_Field As CLS_Template_Fields
                    ' Every field starts at X 5, while Y begins at 5 and grows by 20 per row
                    ' whatever the type. Example: three rows get Y 5, 25 and 45.
                    Dim l_x As Integer = 5
                    Dim l_y As Integer = 5
                    ' Counts only numeric fields, so their letters run on without gaps: rows typed
                    ' String, Int32, String, Int32 give letters A and B to the second and fourth
                    ' fields.
                    Dim l_Letter As Integer = 0
                    For Each cl As DataRow In TableStruct.Rows
                        l_Field = New CLS_Template_Fields
                        With l_Field
                            .Coord_X = l_x
                            .Coord_Y = l_y
                            .Description = cl("Desc").ToString.Trim
                            .FieldName = cl("Desc").ToString.Trim
                            ' The Type column must hold full .NET type names such as System.Int32
                            ' for GetFieldType to map them; anything else becomes text.
                            .FieldType = GetFieldType(cl("Type").ToString.Trim)
                            If .FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString Then
                                .Letter = GetLetter(l_Letter)
                                l_Letter += 1
                            End If
                            If .FieldType.Trim.ToUpper = eFieldTypes.Texto.ToString Then
                                ' Only text fields take Len; every other type uses 50.
                                .Length = CType(cl("Len"), Integer)
                            Else
                                .Length = 50
                            End If

                            ' Every field built here goes to the header section.
                            .SectionType = "E"c

                        End With
                        l_Return.Add(l_Field)
                        l_y += 20
                    Next
                    Return l_Return
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en CLS_Template_Fields.GetFieldCollection(ByVal TableStruct As DataTable). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Obtener un Campo específico (Tabla/View) y su posición en la Plantilla
        ''' </summary>
        ''' <param name="Column">Columna que se debe convertir</param>
        ''' <param name="Section">Sección donde se sitúa el campo inicialmente</param>
        ''' <returns>Campo convertido</returns>
        Public Shared Function GetFieldConfiguration(ByVal Column As DataColumn, ByVal Section As eSectionType, ByVal LetterIndex As Integer) As CLS_Template_Fields
            ' Converts one DataColumn into an unsaved field, placed in the header (E) for
            ' eSectionType.Header and in the detail section (D) for any other value. LetterIndex
            ' is passed by value, so the increment below is lost on return. A caller placing
            ' several numeric columns must advance its own counter.
            Try
                Dim l_Return As New CLS_Template_Fields
                With l_Return
                    .Description = Column.ColumnName.ToString.Trim
                    .FieldName = Column.ColumnName.ToString.Trim
                    .FieldType = GetFieldType(Column.DataType.ToString.Trim)
                    If .FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString Then
                        .Letter = GetLetter(LetterIndex)
                        LetterIndex += 1
                    End If
                    If .FieldType.Trim.ToUpper = eFieldTypes.Texto.ToString Then
                        ' MaxLength is -1 for a DataColumn without a length limit, and that value
                        ' is stored as the Length unchanged.
                        .Length = Column.MaxLength
                    Else
                        .Length = 50
                    End If

                    If Section = eSectionType.Header Then
                        .SectionType = "E"c
                    Else
                        .SectionType = "D"c
                    End If

                End With
                Return l_Return
            Catch ex As Exception
                Dim msg = String.Format("Error en CLS_Template_Fields.GetFieldConfiguration(ByVal Column As DataColumn, ByVal Section As eSectionType). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Colección de campos para una plantilla
        ''' </summary>
        ''' <param name="TemplateId">Identificador de la plantilla</param>
        ''' <returns>Colección de Plantillas Ordenada</returns>
        Public Shared Function GetFields(ByVal TemplateId As Integer) As List(Of CLS_Template_Fields)
            Try
                ' Copies the collection from getTemplateFields into a List in the collection's
                ' order. A result of Nothing or an empty collection gives an empty list, never
                ' Nothing.
                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields(TemplateId)
                Dim FieldList As New List(Of CLS_Template_Fields)

                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    For Each fld As CLS_Template_Fields In Fields
                        FieldList.Add(fld)
                    Next
                End If
                Return FieldList
            Catch ex As Exception
                Dim msg = String.Format("Error en CLS_Template_Fields.GetFields(ByVal TemplateId As Integer). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Colección de campos por SECCION para una plantilla
        ''' </summary>
        ''' <param name="TemplateId">Identificador de la plantilla</param>
        ''' <param name="SectionType">Seccion que se requiere (E|D|F)</param>
        ''' <returns>Colección de Plantillas Ordenada Filtrada</returns>
        Public Shared Function GetFields(ByVal TemplateId As Integer, ByVal SectionType As String) As List(Of CLS_Template_Fields)
            Try
                ' Same copy, with the section passed to getTemplateFields as a filter; a result of
                ' Nothing or an empty collection again gives an empty list.
                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields(TemplateId, SectionType)
                Dim FieldList As New List(Of CLS_Template_Fields)

                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    For Each fld As CLS_Template_Fields In Fields
                        FieldList.Add(fld)
                    Next
                End If
                Return FieldList
            Catch ex As Exception
                Dim msg = String.Format("Error en CLS_Template_Fields.GetFields(ByVal TemplateId As Integer). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Homólogo del campo de tipo de bases de datos a Constantes de Tipos de campos de la plantilla
        ''' </summary>
        ''' <param name="DataType">Tipo de Dato</param>
        ''' <returns>Tipo Equivalente en propios</returns>
        Private Shared Function GetFieldType(ByVal DataType As String) As String
            ' Maps a .NET type name, as produced by DataColumn.DataType.ToString, to the
            ' template's type name. DateTime gives Fecha, Boolean gives BOOLEAN, the listed
            ' numeric types give Numero, and everything else, System.String included, gives Texto.
            ' A DataType of Nothing makes Trim throw, and the error is rewrapped.
            Dim l_Value As String = eFieldTypes.Texto.ToString
            Try
                Select Case DataType.Trim.ToUpper
                    ' Each case compares against the full upper-cased type name, such as
                    ' SYSTEM.DATETIME, so a short name like "DateTime" falls through to Texto.
                    Case GetType(DateTime).ToString.Trim.ToUpper
                        l_Value = eFieldTypes.Fecha.ToString
                    Case GetType(Boolean).ToString.Trim.ToUpper
                        l_Value = "BOOLEAN"
                    ' Boolean is listed again here, but Select Case takes the first matching case,
                    ' so it still maps to BOOLEAN; Integer and UInteger repeat Int32 and UInt32.
                    ' Decimal maps to Numero here, whereas assigning "System.Decimal" straight to
                    ' FieldType gives DECIMAL.
                    Case GetType(Decimal).ToString.Trim.ToUpper,
                        GetType(Double).ToString.Trim.ToUpper,
                        GetType(Int16).ToString.Trim.ToUpper,
                        GetType(Int32).ToString.Trim.ToUpper,
                        GetType(Int64).ToString.Trim.ToUpper,
                        GetType(Integer).ToString.Trim.ToUpper,
                        GetType(Single).ToString.Trim.ToUpper,
                        GetType(UInt16).ToString.Trim.ToUpper,
                        GetType(UInt32).ToString.Trim.ToUpper,
                        GetType(UInt64).ToString.Trim.ToUpper,
                        GetType(UInteger).ToString.Trim.ToUpper,
                        GetType(Boolean).ToString.Trim.ToUpper
                        l_Value = eFieldTypes.Numero.ToString
                    Case Else
                        l_Value = eFieldTypes.Texto.ToString
                End Select
                Return l_Value
            Catch ex As Exception
                Dim msg = String.Format("Error en CLS_Template_Fields.GetFieldType(ByVal Type As String). {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

    End Class

End Namespace
