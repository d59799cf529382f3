Namespace eBook.BusinessLayer
    Partial Public Class CLS_ReportBAL
        ' Valores de FileAttach.ProgramSec de los archivos de un reporte (IdSec = Id del reporte).
        Private Const strProgramSec_RPTFileAttach As String = "REPORTE_RPT"
        Private Const strProgramSec_XMLReportFileAttach As String = "REPORTE_XML"
        Private Const strProgramSec_DxReportFileAttach As String = "REPORTE_DX"
    End Class
End Namespace
