' Holds the business-layer view of one filter on a document template, mirroring the data-layer
' record of the same name field for field. An instance is built empty or from a data-layer record
' through the second constructor, which delegates to CopyFrom; the shared ToDataType converts an
' array of these objects back into data-layer records. Both copy routines move the same fourteen
' values in opposite directions, so a property added to one side must be added to both lists or it
' is silently dropped on the round trip. Both routines log any failure to the console and rethrow
' it as a plain Exception built from a resource message.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Data

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Objeto que representa la lógica de Negocios del Filtro de una Plantilla de Documento
    ''' </summary>
    Public Class CLS_TemplateFilters_Detail
        ''' <summary>
        ''' Leaves every value at its initializer: strings empty, flags False, Id and FieldHelpId
        ''' zero, and EnvironmentVariable at the enumeration's zero value.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Passing Nothing is allowed: CopyFrom skips a null source, so the result equals an
        ''' instance from the parameterless constructor.
        ''' </summary>
        Public Sub New(Filter As DataLayer.CLS_TemplateFilters_Detail)
            CopyFrom(Filter)
        End Sub

        ''' <summary>
        ''' Unlike the properties below, SoloLectura and Obligatorio carry no component-model
        ''' attributes, so designers and property grids apply their default settings to them.
        ''' </summary>
        Private mSoloLectura As Boolean = False
        ''' <summary>
        ''' Establece o obtiene el valor que indica si el campo es de solo lectura
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns>Boolean</returns>
        Public Property SoloLectura As Boolean
            Get
                Return mSoloLectura
            End Get
            Set(value As Boolean)
                mSoloLectura = value
            End Set
        End Property

        Private mObligatorio As Boolean = False
        ''' <summary>
        ''' Establece o obtiene el valor que indica si el campo es obligatorio
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns>Boolean</returns>
        Public Property Obligatorio As Boolean
            Get
                Return mObligatorio
            End Get
            Set(value As Boolean)
                mObligatorio = value
            End Set
        End Property

        ''' <summary>
        ''' Obtiene o establece el identificador único del filtro
        ''' </summary>
        ''' <value>Integer</value>
        ''' <returns>Integer</returns>
        Public Property Id As Integer
        ''' <summary>
        ''' Id above is auto-implemented and has no attributes. On VariableName and the properties
        ''' that follow, the ReadOnly(True) attribute only tells property grids and designers not to
        ''' allow edits; the setters stay public and are used by CopyFrom.
        ''' </summary>
        Private mVariableName As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el nombre de la variable de base de datos que se asocia al campo - filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Nombre de la variable que se utilizará para identificar este filtro.")> _
            <Category("Data")> _
            <DisplayName("NombreVariable")> _
            <DesignOnly(False)> _
            Public Property VariableName As String
            Get
                Return mVariableName
            End Get
            Set(value As String)
                mVariableName = value
            End Set
        End Property
        ''' <summary>
        ''' Per its description, holds the and/or word that joins this filter to the next one. It is
        ''' stored as free text, and nothing in this class checks its value.
        ''' </summary>
        Private mConcatena As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el operador booleano que se utiliza para concatenar el campo filtro con su siguiente filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
        <[ReadOnly](True)> _
        <Bindable(True)> _
        <Description("Operador booleano tipo and/or que se utilizará para concatenar este filtro con los demás.")> _
        <Category("Data")> _
        <DisplayName("Concatenador")> _
        <DesignOnly(False)> _
        Public Property Concatena As String
            Get
                Return mConcatena
            End Get
            Set(value As String)
                mConcatena = value
            End Set
        End Property
        ''' <summary>
        ''' FieldName holds the database column, while VariableName above holds the variable name;
        ''' the two are stored and copied independently.
        ''' </summary>
        Private mFieldName As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el nombre de la columna de Base de Datos asociada al filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Nombre del campo de la base de datos que se utilizará para filtrar la información.")> _
            <Category("Data")> _
            <DisplayName("NombreCampo")> _
            <DesignOnly(False)> _
            Public Property FieldName As String
            Get
                Return mFieldName
            End Get
            Set(value As String)
                mFieldName = value
            End Set
        End Property
        Private mFieldDescription As String = String.Empty

        ''' <summary>
        ''' Obtiene o establece la descripción del filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Obtiene o establece la descripción del filtro")> _
            <Category("Data")> _
            <DisplayName("Descripcion")> _
            <DesignOnly(False)> _
            Public Property FieldDescription As String
            Get
                Return mFieldDescription
            End Get
            Set(value As String)
                mFieldDescription = value
            End Set
        End Property
        ''' <summary>
        ''' The type is kept as a string. DefValue is also a string whatever type this names, and no
        ''' conversion happens in this class.
        ''' </summary>
        Private mFieldBookType As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el tipo de dato asociado a este filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Tipo de campo de minetra que corresponde al campo con el cual se hace el filtrado de la información.")> _
            <Category("Data")> _
            <DisplayName("Tipo")> _
            <DesignOnly(False)> _
            Public Property FieldBookType As String
            Get
                Return mFieldBookType
            End Get
            Set(value As String)
                mFieldBookType = value
            End Set
        End Property

        Private mSectionType As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece la sección a la cual pertenece el filtro
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Sección a la cual pertenece el campo con el cual se realiza el filtrado de la información.")> _
            <Category("Data")> _
            <DisplayName("Seccion")> _
            <DesignOnly(False)> _
            Public Property SectionType As String
            Get
                Return mSectionType
            End Get
            Set(value As String)
                mSectionType = value
            End Set
        End Property

        ''' <summary>
        ''' The property below is bracketed because Operator is a reserved word in Visual Basic;
        ''' member access such as Me.Operator or .Operator needs no brackets, as the copy routines
        ''' show.
        ''' </summary>
        Private mOperator As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el operador con el cual se comparará el campo con su valor correspondiente
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Operador que se utiliza para comparar el campo con su valor.")> _
            <Category("Data")> _
            <DisplayName("Operador")> _
            <DesignOnly(False)> _
            Public Property [Operator] As String
            Get
                Return mOperator
            End Get
            Set(value As String)
                mOperator = value
            End Set
        End Property

        Private mDefValue As String = String.Empty
        ''' <summary>
        ''' Obtiene o establece el valor por defecto sobre el cual se establece la comparación
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        <Browsable(True)> _
            <[ReadOnly](True)> _
            <Bindable(True)> _
            <Description("Valor default con el caul se comparará.")> _
            <Category("Data")> _
            <DisplayName("ValorDefault")> _
            <DesignOnly(False)> _
            Public Property DefValue As String
            Get
                Return mDefValue
            End Get
            Set(value As String)
                mDefValue = value
            End Set
        End Property

        ''' <summary>
        ''' Per its description, True means the comparison value is requested from the user instead
        ''' of being taken from DefValue or EnvironmentVariable; this class only stores the flag.
        ''' </summary>
        Private mAsk As Boolean = False
        ''' <summary>
        ''' Obtiene o establece el valor que indica si se debe preguntar al usuario por el valor de comparación
        ''' </summary>
        <Browsable(True)> _
          <[ReadOnly](True)> _
          <Bindable(True)> _
          <Description("Valor booleano que indica si el valor con el cual se comparará debe preguntarse al usuario.")> _
          <Category("Data")> _
          <DisplayName("Preguntar")> _
          <DesignOnly(False)> _
          Public Property Ask As Boolean
            Get
                Return mAsk
            End Get
            Set(value As Boolean)
                mAsk = value
            End Set
        End Property

        ''' <summary>
        ''' Has no initializer, so until it is set it holds the enumeration's zero value, which may
        ''' or may not be a named member of eVariable.
        ''' </summary>
        Private mEnvironmentVariable As CLS_EnvironmentVariables.eVariable
        ''' <summary>
        ''' Obtiene o establece la variable de entorno del servidor que se utilizará como la comparación del valor del filtro
        ''' </summary>
        <Browsable(True)> _
          <[ReadOnly](True)> _
          <Bindable(True)> _
          <Description("Obtiene o establece la variable de entorno que se utilizará como el valor para comparar el filtro.")> _
          <Category("Data")> _
          <DisplayName("VariableEntorno")> _
          <DesignOnly(False)> _
          Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
            Get
                Return mEnvironmentVariable
            End Get
            Set(value As CLS_EnvironmentVariables.eVariable)
                mEnvironmentVariable = value
            End Set
        End Property



        ''' <summary>
        ''' Copies the fourteen values one by one from the data-layer record. Strings are immutable,
        ''' so sharing them with the source is harmless; later changes to either object do not
        ''' affect the other.
        ''' </summary>
        Private Sub CopyFrom(Filter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail)
            Try
                If Filter IsNot Nothing Then
                    With Filter
                        Me.Ask = .Ask
                        Me.Concatena = .Concatena
                        Me.DefValue = .DefValue
                        Me.FieldBookType = .FieldBookType
                        Me.FieldDescription = .FieldDescription
                        Me.FieldName = .FieldName
                        Me.Id = .Id
                        Me.Operator = .Operator
                        Me.SectionType = .SectionType
                        Me.VariableName = .VariableName
                        Me.EnvironmentVariable = .EnvironmentVariable
                        Me.Obligatorio = .Obligatorio
                        Me.SoloLectura = .SoloLectura
                        Me.FieldHelpId = .FieldHelpId
                    End With
                End If

            Catch ex As Exception
                ' The new exception carries only the formatted text. The original exception is not
                ' attached as InnerException, so callers get its message but not its type or stack
                ' trace.
                Dim msg As String
                ' Fills the placeholder in the ExceptionRegistry resource string with the original
                ' message; the same text goes to the console and into the rethrown exception.
                msg = String.Format(My.Resources.ExceptionRegistry, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing when Template is Nothing, and a zero-length array when Template is empty
        ''' or holds only Nothing entries. Null entries are skipped, so output positions can shift.
        ''' For example, an input of three filters whose middle entry is Nothing yields two records,
        ''' and output index 1 comes from input index 2.
        ''' </summary>
        Friend Shared Function ToDataType(ByVal Template As CLS_TemplateFilters_Detail()) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail()
            Dim ReturnValue As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail() = Nothing
            Dim DFilter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail = Nothing
            Dim AFilter As CLS_TemplateFilters_Detail = Nothing
            Dim FiltersArray As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail() = Nothing

            Try
                If Template IsNot Nothing Then
                    ' An upper bound of -1 creates an empty array of length 0 instead of leaving
                    ' it Nothing, so the Length reads below are valid before the first element is
                    ' added.
                    ReDim FiltersArray(-1)
                    For Each AFilter In Template
                        If AFilter IsNot Nothing Then
                            ' Raising the upper bound to the current Length adds exactly one slot.
                            ' For example, length 2 (bounds 0..1) becomes bounds 0..2, length 3.
                            ' Preserve copies the existing references into the new array each
                            ' time.
                            ReDim Preserve FiltersArray(FiltersArray.Length)
                            FiltersArray(FiltersArray.Length - 1) = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail
                            ' DFilter is just an alias for the new last element, so the With block
                            ' below fills the array entry in place.
                            DFilter = FiltersArray(FiltersArray.Length - 1)
                            With DFilter
                                .Ask = AFilter.Ask
                                .Concatena = AFilter.Concatena
                                .DefValue = AFilter.DefValue
                                .FieldBookType = AFilter.FieldBookType
                                .FieldDescription = AFilter.FieldDescription
                                .FieldName = AFilter.FieldName
                                .Id = AFilter.Id
                                .Operator = AFilter.Operator
                                .SectionType = AFilter.SectionType
                                .VariableName = AFilter.VariableName
                                .EnvironmentVariable = AFilter.EnvironmentVariable
                                .Obligatorio = AFilter.Obligatorio
                                .SoloLectura = AFilter.SoloLectura
                                .FieldHelpId = AFilter.FieldHelpId

                            End With

                            ' Clearing the local alias only drops this reference; the record
                            ' remains in FiltersArray.
                            DFilter = Nothing

                        End If
                    Next

                End If
                ' When Template was Nothing, FiltersArray was never created, so the Nothing result
                ' comes from here.
                ReturnValue = FiltersArray
            Catch ex As Exception
                Dim msg As String
                msg = String.Format(My.Resources.ExceptionRegistry, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            ' The return sits after the Try block. Any failure has already been rethrown, so a
            ' value is returned only after the whole input has been processed.
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Defaults to zero. It is declared after ToDataType, but both copy routines already
        ''' include it, which keeps the round trip complete.
        ''' </summary>
        Private mFieldHelpId As Integer
        <DesignOnly(False)> _
            <DisplayName("Id Ayuda")> _
            <Browsable(True)> _
            <Bindable(True)> _
            <[ReadOnly](True)> _
            <Description("Obtiene o establece el id de la ayuda que se utilizará en este filtro.")> _
            <Category("Data")> _
            Public Property FieldHelpId As Integer
            Get
                Return mFieldHelpId
            End Get
            Set(ByVal value As Integer)
                mFieldHelpId = value
            End Set
        End Property

    End Class


End Namespace
