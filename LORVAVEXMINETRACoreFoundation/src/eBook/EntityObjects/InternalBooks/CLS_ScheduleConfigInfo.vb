Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Véase ficha de configuración de agenda
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ScheduleConfigInfo
        ''' <summary>
        ''' These attributes apply only to Id. They show it in a property grid as "Id" under the
        ''' "Datos" category and leave it editable there. The other properties have no attributes,
        ''' so they also appear but without a category or description.
        ''' </summary>
        <Browsable(True)>
        <DisplayName("Id")>
        <Description("Indica el id de la configuracion de la agenda.")>
        <Category("Datos")>
        <DesignOnly(False)>
        <Bindable(False)>
        <[ReadOnly](False)>
        Public Property Id As Integer
        ''' <summary>
        ''' Llave del horario de atención
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Code As String = String.Empty
        ''' <summary>
        ''' Nombre del horario de atención
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name As String = String.Empty
        ''' <summary>
        ''' Descripción del horario de atención
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Description As String = String.Empty
        ''' <summary>
        ''' Identificador del libro de configuración de la agenda utilizado
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property BookId As Integer
        ''' <summary>
        ''' Identificador del libro de ayuda 1
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help1Id As Integer
        ''' <summary>
        ''' Identificador del libro de ayuda 2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help2Id As Integer
        ''' <summary>
        ''' Identificador del libro de ayuda 3
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help3Id As Integer
        ''' <summary>
        ''' Bandera que indica si la configuración es pública o privada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsPublic As Boolean
        ''' <summary>
        ''' Vista para la consulta de las actividades
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ViewName As String = String.Empty
        ''' <summary>
        ''' Indica si debe preguntar si se da seguimiento a la actividad al cerrarla
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SeguimientoAlTerminar As Boolean
        ''' <summary>
        ''' Indica si debe notificar
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Notificar As Boolean
        ''' <summary>
        ''' Nombre del campo al que aplica el valor del filtro
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CampoFiltroHelp2 As String
        ''' <summary>
        ''' Valor del filtro que se aplica
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ValorFiltroHelp2 As String
        ''' <summary>
        ''' Indica si se debe aplicar un filtro cadena o numerico al campo ValorFiltroHelp2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FiltroCadenaHelp2 As String
        ''' <summary>
        ''' Identificador del reporte que se imprime
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReportId1 As Integer
        ''' <summary>
        ''' Identificador del reporte que se imprime
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReportId2 As Integer
        ''' <summary>
        ''' Identificador del reporte que se imprime
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReportId3 As Integer
        ''' <summary>
        ''' Identificador de la plantilla de correo utilizada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MailTemplateId1 As Integer
        ''' <summary>
        ''' Identificador de la plantilla de correo utilizada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MailTemplateId2 As Integer
        ''' <summary>
        ''' Identificador de la plantilla de correo utilizada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MailTemplateId3 As Integer
        ''' <summary>
        ''' Indica si la configuración es avanzada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EsAvanzada As String

        ''' <summary>
        ''' Windows Forms and DevExpress list controls that show objects through ToString will
        ''' display the Name. A new instance shows an empty string, and a Name set to Nothing gives
        ''' Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
        ''' <summary>
        ''' In this class the mapping class is named DatabaseFieldName, while the other info classes
        ''' use FieldName or DBFieldName.
        ''' </summary>
        Public Class DatabaseFieldName
            ''' <summary>
            ''' The identifier is stored in "NUM_DOC".
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Code"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const BookId As String = "BookId"
            Public Const Help1Id As String = "Help1Id"
            Public Const Help2Id As String = "Help2Id"
            Public Const Help3Id As String = "Help3Id"
            Public Const IsPublic As String = "IsPublic"
            Public Const ViewName As String = "ViewName"
            Public Const SeguimientoAlTerminar As String = "SeguimientoAlTerminar"
            Public Const Notificar As String = "Notificar"
            ''' <summary>
            ''' CampoFiltroHelp2, ValorFiltroHelp2 and FiltroCadenaHelp2 have no initializer, so
            ''' they are Nothing until assigned, unlike Code, Name and Description.
            ''' </summary>
            Public Const CampoFiltroHelp2 As String = "CampoFiltroHelp2"
            Public Const ValorFiltroHelp2 As String = "ValorFiltroHelp2"
            ''' <summary>
            ''' FiltroCadenaHelp2 is a String. No rule in this class fixes which values mean a text
            ''' filter and which mean a numeric one.
            ''' </summary>
            Public Const FiltroCadenaHelp2 As String = "FiltroCadenaHelp2"
            ''' <summary>
            ''' The report and mail template identifiers default to 0 when they are not loaded.
            ''' </summary>
            Public Const ReportId1 As String = "ReportId1"
            Public Const ReportId2 As String = "ReportId2"
            Public Const ReportId3 As String = "ReportId3"
            Public Const MailTemplateId1 As String = "MailTemplateId1"
            Public Const MailTemplateId2 As String = "MailTemplateId2"
            Public Const MailTemplateId3 As String = "MailTemplateId3"
            ''' <summary>
            ''' EsAvanzada is held as a String and defaults to Nothing, not to a Boolean value.
            ''' </summary>
            Public Const EsAvanzada As String = "EsAvanzada"
        End Class
    End Class
End Namespace
