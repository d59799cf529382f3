' Carries one cycle configuration row: FieldName holds the column names, eTipoDeCiclo gives the
' cycle kind, and the properties hold the values. Some constants and property names differ, so
' columns should be matched through the constants.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CicloDeFirmasInfo

#Region "Regiones"
#Region "[ Fields and Constants ]"

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"

        Public Const Clave As String = "Clave"

        Public Const Nombre As String = "Nombre"

        Public Const Descripcion As String = "Descripcion"

        Public Const BookId As String = "BookId"

        Public Const TipoDeCiclo As String = "TipoDeCiclo"

        Public Const PermitirCancelar As String = "PermitirCancelar"

        Public Const PermitirDescartar As String = "PermitirDescartar"

        Public Const ProcesoTerminalCiclo As String = "ProcesoTerminalCiclo"

        Public Const UseSchedule As String = "UseSchedule"

        Public Const ScheduleId As String = "ScheduleId"

        Public Const ActivarFirmaLote As String = "ActivarFirmaLote"

        Public Const AutoFinalizaProceso As String = "AutoFinalizaProceso"

        Public Const ReporteLote As String = "ReporteLote"

        Public Const ActivaDevolucion As String = "ActivaDevolucion"

        Public Const ReporteDevolucion As String = "ReporteDevolucion"

        Public Const CamposValidacionSustitucion As String = "CamposValidacionSustitucion"

    End Class

#End Region

#Region "[Enums]"
    ''' <summary>
    ''' Mancomunada is 0, Jerarquica 1 and FlujoDeTrabajo 2 by position, so a new instance starts as
    ''' Mancomunada.
    ''' </summary>
    Public Enum eTipoDeCiclo
        Mancomunada
        Jerarquica
        FlujoDeTrabajo

    End Enum

#End Region

#Region "[Properties]"

    Public Property Id As Integer

    Public Property Clave As String = String.Empty

    Public Property Nombre As String = String.Empty

    Public Property Descripcion As String = String.Empty

    Public Property BookId As Integer

    ''' <summary>
    ''' Spelled TipodeCiclo while the constant reads TipoDeCiclo. VB treats both as one identifier,
    ''' but a case-sensitive name match, such as default reflection lookup, will not pair them.
    ''' </summary>
    Public Property TipodeCiclo As eTipoDeCiclo

    ''' <summary>
    ''' PermitirCancelar, PermitirDescartar and ProcesoTerminalCiclo are Integers, while the other
    ''' on/off settings in this class are Boolean.
    ''' </summary>
    Public Property PermitirCancelar As Integer

    Public Property PermitirDescartar As Integer

    Public Property ProcesoTerminalCiclo As Integer

    Public Property UseSchedule As Boolean

    Public Property ScheduleId As Integer

    Public Property ActivarFirmaLote As Boolean

    Public Property AutoFinalizaProceso As Boolean

    ''' <summary>
    ''' Named ReporteLotes while its column constant is ReporteLote, so matching by property name
    ''' finds no column.
    ''' </summary>
    Public Property ReporteLotes As Integer

    Public Property ActivaDevolucion As Boolean

    Public Property ReporteDevolucion As Integer

    Public Property CamposValidacionSustitucion As String = String.Empty


#End Region


#End Region

End Class
End Namespace
