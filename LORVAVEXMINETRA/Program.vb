Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' The program's start: reads the configuration into [GLOBAL].CONFIG, runs the licence check and
''' stops when it refuses; behind the check, Iniciar signs the user in and builds the main window.
''' </summary>
Public Module Program
    ' ConfigFiles/LORVAVEXMINETRA.xml beside the program.
    Public Const NOMBRE_CONFIGURACION As String = "LORVAVEXMINETRA"
    ' Key of the TB_SISTEMA row whose permissions are loaded.
    Public Const CLAVE_SISTEMA As String = "MINETRA"

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        [GLOBAL].CONFIG = New CLS_Config99(NOMBRE_CONFIGURACION)
        [GLOBAL].CONFIG_CORP = New CLS_ConfigCorp()

        Dim CodigoLicencia As String = String.Empty
        Dim LicenseObjectId As String = String.Empty
        Dim EsLicenciaMaestra As Integer
        Dim Resultado As Integer = CLS_LIC_LOCAL.LicenciaValida([GLOBAL].CONFIG, CLAVE_SISTEMA, [GLOBAL].CONFIG.LicenseSerial,
                                                                [GLOBAL].CONFIG.LicenseCode, CodigoLicencia, LicenseObjectId, EsLicenciaMaestra)
        If Resultado <> 0 Then
            Dim Mensaje As String = MensajeLicencia(Resultado)
            Console.WriteLine(Mensaje)
            MessageBox.Show(Mensaje, "Licencia", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return
        End If

        Dim Principal As Form = Iniciar()
        If Principal IsNot Nothing Then Application.Run(Principal)
    End Sub

    ''' <summary>
    ''' What runs behind the licence check: the login (which fills [GLOBAL].gUsuario), the verification
    ''' of the project's databases, the installation of the internal books, and the main window with the
    ''' tool bar and the user's menu. Returns Nothing when the user cancels.
    ''' </summary>
    Public Function Iniciar() As Form
        [GLOBAL].gUsuario = New CLS_USUARIO()
        If Not Funciones.login_([GLOBAL].gUsuario) OrElse Not [GLOBAL].gUsuario.Existe Then Return Nothing

        Dim Proyecto As New CLS_Project()
        Proyecto.VerifyEbookDatabaseSchema([GLOBAL].CONFIG)
        Proyecto.VerifyPasswordsDatabaseSchema([GLOBAL].CONFIG)
        Proyecto.VerifyWelraviaDatabaseSchema([GLOBAL].CONFIG)
        Dim Instalacion As New CLS_InternalBook_StructVerification With {.ProgressTable = New Data.GeneralTables.ProgressTableDataTable}
        Instalacion.ExecuteBookVerification()

        Return New FRM_Principal([GLOBAL].gUsuario)
    End Function

    ''' <summary>
    ''' The answer of CLS_LIC_LOCAL.LicenciaValida as the user reads it.
    ''' </summary>
    Public Function MensajeLicencia(ByVal Resultado As Integer) As String
        Select Case Resultado
            Case 1
                Return "La licencia fue suspendida o reemplazada por otra."
            Case 2
                Return "La vigencia de la licencia ha expirado."
            Case 3
                Return "La licencia no está registrada en el servidor de licencias."
            Case 4
                Return "El código de seguridad no corresponde a la licencia."
            Case 5
                Return "La licencia no está activa."
            Case Else
                Return "No fue posible validar la licencia con el servidor de licencias."
        End Select
    End Function
End Module
