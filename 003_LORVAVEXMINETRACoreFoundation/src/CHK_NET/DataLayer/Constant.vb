Namespace CHK_NET.DataLayer
''' <summary>
''' Upgrade scripts that CLS_Project runs on an existing project database (each one T-SQL batch),
''' and the attachment section of the program image. The scripts' text belongs to the database
''' schema work; while one is empty, the verification that runs it stops with "Invalid arguments".
''' </summary>
Public Class Constant
    'eBook
    Public Const BDCurrentVersion As String = ""
    Public Const InitialScriptSecuritySeg As String = ""
    Public Const InitialScriptUserManagement As String = ""
    Public Const InitialScriptSecuritysegCharge As String = ""
    Public Const SqlUpdateTableFileAttachment As String = ""
    Public Const SqlUpdateTableAppSettings As String = ""
    'Welravia
    Public Const SqlUpdateTableWelraviaConfig As String = ""
    'Pass
    Public Const SqlCreateTablePassComment As String = ""

    ''' <summary>
    ''' ProgramSec of the program image in the file attachments (IdSec 1).
    ''' </summary>
    Public Const ProgramSecImage As String = "Img"
End Class

''' <summary>
''' Messages of the project data layer.
''' </summary>
Public Class SharedResource
    Public Const FillingProjectInfoObjectError As String = "Error al llenar la información del proyecto."
    Public Const GettingProjects As String = "Error al obtener los proyectos: {0}"
End Class
End Namespace
