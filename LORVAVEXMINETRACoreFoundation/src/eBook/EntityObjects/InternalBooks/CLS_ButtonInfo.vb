' Holds one button's settings as a plain data object with no behavior: a nested class of
' column-name constants, three enums and auto-implemented properties. The System.ComponentModel
' attributes only steer designers such as a property grid and data binding. Every attributed
' property is marked ReadOnly(True), and those with Browsable(False) are hidden from the grid.
' ProgramName and ProgramSectionName are Strings, not the eProgramName or eSectionProgramName
' enums, so converting between text and enum is left to callers.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_OptionTypeInfo

Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' One toolbar button definition. ProcessType picks whether ExeFullPath, StoredProcedure or a
''' Minetra element is used.
''' </summary>
Public Class CLS_ButtonInfo

#Region "Regiones"
#Region "[ Fields and Constants ]"
    ''' <summary>
    ''' Database column names for the properties. Id maps to "num_doc". MinetraOptionType and
    ''' OptionTypeId have no constant of the same name, so match columns by these constants rather
    ''' than by property names.
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "num_doc"

        Public Const ProgramName As String = "eProgramName"

        Public Const ProgramSectionName As String = "eProgramSectionName"

        Public Const ProcessType As String = "eProcessType"

        Public Const Order As String = "eOrder"

        ''' <summary>
        ''' ExeFullPath, StoredProcedure, ExeParameters, OptionType, IdOptionType, IdConfiguracion,
        ''' MinetraParameters, UpdateAfterExecution and Enabled carry no "e" prefix, unlike the
        ''' other columns, so column names can't be built by adding a prefix to property names.
        ''' </summary>
        Public Const ExeFullPath As String = "ExeFullPath"

        Public Const StoredProcedure As String = "StoredProcedure"

        Public Const Prompt As String = "ePrompt"

        Public Const Description As String = "eDescription"

        Public Const IconPath As String = "eIconPath"

        Public Const ExeParameters As String = "ExeParameters"

        Public Const OptionType As String = "OptionType"

        Public Const IdOptionType As String = "IdOptionType"

        Public Const IdConfiguracion As String = "IdConfiguracion"

        Public Const MinetraParameters As String = "MinetraParameters"

        Public Const UpdateAfterExecution As String = "UpdateAfterExecution"

        Public Const Enabled As String = "Enabled"

    End Class

#End Region

#Region "[Enums]"
    ''' <summary>
    ''' Members take 0 to 6 by position, and Minetra is pinned to 13, so 7 to 12 belong to no
    ''' member. Inserting or reordering a member before CicloDeFirmas changes the numeric values
    ''' after it.
    ''' </summary>
    Public Enum eProgramName
        Facturak
        CRM
        Publecom
        Integrador
        Semaforo
        Guardata
        CicloDeFirmas
        ''' <summary>
        ''' Converting an Integer from 7 to 12 to this enum still succeeds, but the result has no
        ''' name, and ToString returns the digits rather than a member name.
        ''' </summary>
        Minetra = 13


    End Enum

    ''' <summary>
    ''' Values run by position from ClientManagement = 0 to SubconjuntoGridDetalle = 9, so inserting
    ''' a member in the middle shifts the numbers of every member after it.
    ''' </summary>
    Public Enum eSectionProgramName
        ClientManagement
        ClientEdit
        IntegradorPrincipal
        IntegradorDetalle
        ConfiguracionArbolJerarquico
        AgendaCalendario
        SemaforoPrincipal
        Subconjunto
        Reportes
        SubconjuntoGridDetalle

    End Enum

    ''' <summary>
    ''' None is 0, so a new instance has ProcessType None until it is assigned; Exe is 1,
    ''' StoredProcedure 2 and ElementoDeMinetra 3.
    ''' </summary>
    Public Enum eType
        None
        Exe
        StoredProcedure
        ElementoDeMinetra

    End Enum

#End Region

#Region "[ Properties ]"

    ''' <summary>
    ''' ReadOnly(True) only makes designers show the value as read-only; code can still assign it
    ''' through the public setter.
    ''' </summary>
    <[ReadOnly](True),
     Browsable(True),
     DesignOnly(False),
     Bindable(True),
     Category("Datos"),
     Description("Indica el...")>
    Public Property Id As Integer

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, like the other initialized String properties,
    ''' so reads need no Nothing check unless a caller assigns Nothing.
    ''' </summary>
    <[ReadOnly](True), Bindable(True),
     Category("Datos"),
     Description("Indica el..."),
     DisplayName("Nombre Programa"),
     DesignOnly(False),
     Browsable(True)>
    Public Property ProgramName As String = String.Empty

    <Bindable(True),
     [ReadOnly](True),
     Category("Datos"),
     Description("Indica el..."),
     DesignOnly(False),
     Browsable(True)>
    Public Property IdConfiguracion As Integer
    <Bindable(True),
     [ReadOnly](True),
     Category("Datos"),
     Description("Indica el..."),
     DisplayName("Seccion Programa"),
     DesignOnly(False),
     Browsable(True)>
    Public Property ProgramSectionName As String = String.Empty

    ''' <summary>
    ''' Held as Short, so only values from -32768 to 32767 fit.
    ''' </summary>
    <[ReadOnly](True), Bindable(False),
     Category("Datos"),
     Description(""),
     DesignOnly(False),
     Browsable(False)>
    Public Property Order As Short

    <[ReadOnly](True), Bindable(False),
     Category("Datos"),
     Description(""),
     DesignOnly(False),
     Browsable(False)>
    Public Property ExeFullPath As String = String.Empty

    <[ReadOnly](True), Bindable(False),
     Category("Datos"),
     Description(""),
     DesignOnly(False),
     Browsable(False)>
    Public Property StoredProcedure As String = String.Empty

    <[ReadOnly](True),
     Category("Datos"),
     Description("Indica el..."),
     Bindable(True),
     DisplayName("Nombre del Botón"),
     DesignOnly(False),
     Browsable(True)>
    Public Property Prompt As String = String.Empty

    <Category("Datos"),
    Description("Indica el..."),
    Bindable(True),
    DisplayName("Uso del Botón"),
    DesignOnly(False),
    [ReadOnly](True),
    Browsable(True)>
    Public Property Description As String = String.Empty

    <Category("Datos"),
     Description("Indica el..."),
     Bindable(True),
     DisplayName("Tipo de Proceso"),
     DesignOnly(False),
     [ReadOnly](True),
     Browsable(True)>
    Public Property ProcessType As eType

    <[ReadOnly](True), Bindable(False),
     Category("Datos"),
     Description(""),
     DesignOnly(False),
     Browsable(False)>
    Public Property IconPath As String = String.Empty

    <[ReadOnly](True), Bindable(False),
     Category("Datos"),
     Description(""),
     DesignOnly(False),
     Browsable(False)>
    Public Property ExeParameters As String = String.Empty

    ''' <summary>
    ''' Defaults to the zero value of eMinetraElement, which comes from the imported
    ''' CLS_OptionTypeInfo.
    ''' </summary>
    <[ReadOnly](True), Bindable(False),
    Category("Datos"),
    Description(""),
    DesignOnly(False),
    Browsable(False)>
    Public Property MinetraOptionType As eMinetraElement

    <[ReadOnly](True), Bindable(False),
    Category("Datos"),
    Description(""),
    DesignOnly(False),
    Browsable(False)>
    Public Property OptionTypeId As String = String.Empty

    ''' <summary>
    ''' With no attributes, a property grid shows this one as browsable and editable. It also starts
    ''' as Nothing, unlike the initialized String properties here.
    ''' </summary>
    Public Property MinetraParameters As String

    <Bindable(True),
    [ReadOnly](True),
    Category("Datos"),
    Description("Indica si se actualizara el gridview"),
    DisplayName("Actualizar despues de Ejecutar"),
    DesignOnly(False),
    Browsable(True)>
    Public Property UpdateAfterExecution As Boolean

    ''' <summary>
    ''' Starts as False, as UpdateAfterExecution does, so a new instance is not enabled until set.
    ''' </summary>
    <Bindable(True),
    [ReadOnly](True),
    Category("Datos"),
    Description("Indica si el control estara visible"),
    DisplayName("Visible"),
    DesignOnly(False),
    Browsable(True)>
    Public Property Enabled As Boolean
#End Region


#End Region


End Class
End Namespace
