' Describes one report definition: its SQL statement and stored procedure, whether it exports to
' XLS or XML, its workspace, mail help id and type. New instances start active and non-basic, with
' ReporteX and ActualizarPorChk on and ReportType at its zero member. FieldsNames pairs the
' properties with column names that often differ from them, for example IsActive with ESTATUS and
' BookWorkSpaceId with TABLERO.
Namespace eBook.EntityObjects
Public Class CLS_ReportInfo

#Region "Properties"
    Public Property Id As Integer
    ''' <summary>
    ''' Name has no initializer, so it starts as Nothing while Description and the other strings
    ''' start empty.
    ''' </summary>
    Public Property Name As String
    Public Property Configuration As String = String.Empty
    Public Property IsBasic As Boolean = False
    Public Property SQLStatement As String = String.Empty
    Public Property ReporteX As Boolean = True
    Public Property BookWorkSpaceId As Integer
    Public Property StoredProcedure As String = String.Empty
    Public Property IsActive As Boolean = True
    Public Property IsCommonTemplate As Boolean = False
    Public Property GenerateXls As Boolean
    Public Property GenerateXml As Boolean
    Public Property IdMailHelp As Integer
    Public Property Description As String = String.Empty
    ''' <summary>
    ''' With no initializer, ReportType starts at 0, which is ReportesDeUsuario.
    ''' </summary>
    Public Property ReportType As eReportType
    Public Property ActualizarPorChk As Boolean = True
#End Region

    Public Class FieldsNames 'Indica los nombres de los campos en la base 
        Public Const Id As String = "ID"
        Public Const Name As String = "NOMBRE"
        Public Const Configuration As String = "CADENA"
        Public Const Basico As String = "BASICO"
        Public Const SQLStatement As String = "SENTENCIASQL"
        Public Const ReporteX As String = "REPORTEX"
        Public Const BookWorkspaceId As String = "TABLERO"
        Public Const StoredProcedure As String = "STOREDPROC"
        Public Const IsActive As String = "ESTATUS"
        Public Const IsCommonTemplate As String = "COMMON_TEMPLATE"
        Public Const GenerateXls As String = "GENERATEXLS"
        Public Const GenerateXml As String = "GENERATEXML"
        ''' <summary>
        ''' The constant is named MailHelpId while the property is IdMailHelp and the stored text is
        ''' IdHelpMail, so a search by the property name alone will not find this constant.
        ''' </summary>
        Public Const MailHelpId As String = "IdHelpMail"
        Public Const Description As String = "Description"
        Public Const ReportType As String = "ReportType"
        Public Const ActualizarPorChk As String = "ActualizarPorChk"
    End Class

#Region "Enumeraciones"
    ''' <summary>
    ''' The values are explicit, so reordering members keeps 0 to 2 fixed.
    ''' </summary>
    ''' <summary>Program key (ProgramSec) of the files attached to a report, such as its preview.</summary>
    Public Const EntitySecName As String = "CONF_REPORTES"

    Public Enum eReportType
        ReportesDeUsuario = 0
        ReportesDeLosModulos = 1
        ReportesInternos = 2
        WorkSpace = 3
        ''' <summary>Report run from its own SQL statement.</summary>
        SQLQuery = 4
    End Enum
#End Region
End Class
End Namespace
