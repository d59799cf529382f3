Namespace CHK_NET.DataLayer
''' <summary>
''' Upgrade scripts that CLS_Project runs on an existing project database (each one T-SQL batch,
''' kept as My.Resources text files, Scripts\*.sql), and the attachment section of the program image.
''' </summary>
Public Class Constant
    'eBook
    Public Shared ReadOnly BDCurrentVersion As String = My.Resources.BDCurrentVersion
    Public Shared ReadOnly InitialScriptSecuritySeg As String = My.Resources.InitialScriptSecuritySeg
    Public Shared ReadOnly InitialScriptUserManagement As String = My.Resources.InitialScriptUserManagement
    Public Shared ReadOnly InitialScriptSecuritysegCharge As String = My.Resources.InitialScriptSecuritysegCharge
    Public Shared ReadOnly SqlUpdateTableFileAttachment As String = My.Resources.SqlUpdateTableFileAttachment
    Public Shared ReadOnly SqlUpdateTableAppSettings As String = My.Resources.SqlUpdateTableAppSettings
    'Welravia
    Public Shared ReadOnly SqlUpdateTableWelraviaConfig As String = My.Resources.SqlUpdateTableWelraviaConfig
    'Pass
    Public Shared ReadOnly SqlCreateTablePassComment As String = My.Resources.SqlCreateTablePassComment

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
