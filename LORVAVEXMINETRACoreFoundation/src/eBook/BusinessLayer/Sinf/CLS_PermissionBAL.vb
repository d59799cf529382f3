' Makes sure the "Sinf" system record and its two basic permissions exist, and loads the logged-in
' user's permissions for that system. Both methods look the system up by the code "Sinf" through
' CLS_System. The first method creates the record when it is missing, then adds permissions 0 and
' 1 only when they are absent, so calling it first lets the second find a record. Failures in
' either method are written to the console and rethrown with a method-specific prefix.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

Namespace eBook.BusinessLayer.Sinf
    Public Class CLS_PermissionBAL

        Public Function VerifySinfPermissions() As Boolean

            Try
                Dim sistema As New CLS_System()
                Dim sistemaSinf As CLS_SystemInfo = sistema.GetEntityObject("Sinf")
                Dim sistemaId As Integer = 0

                ' A Nothing result or an Id of zero or less counts as missing. Save's return value
                ' is taken as the new Id, and any result of 0 or less skips the permission step
                ' and makes the method return False.
                If sistemaSinf Is Nothing OrElse sistemaSinf.Id <= 0 Then
                    '*Sinf no existe el modulo entonces creamos(Insertamos) el modulo sinf en audutoria_sistema
                    sistemaSinf = New CLS_SystemInfo()
                    With sistemaSinf
                        .Code = "Sinf"
                        .Description = "Sinf"
                    End With
                    sistemaId = sistema.Save(sistemaSinf)

                Else
                    sistemaId = sistemaSinf.Id

                End If

                If sistemaId > 0 Then
                    '*Siempre  buscamos y creamos si no existen los permisos basicos DEL MODULO SINF, para que tengan acceso a la setup pantalla de permisos y proveerles de permisos
                    Dim permisos As New CLS_Permission()
                    ' Each permission number is created only when looking it up for this system
                    ' returns Nothing.
                    If permisos.GetEntityObject(sistemaSinf.Id, 0) Is Nothing Then
                        permisos.CreateSystemPermission(sistemaId, 0, "SetupPermiso", True)
                    End If

                    If permisos.GetEntityObject(sistemaSinf.Id, 1) Is Nothing Then
                        permisos.CreateSystemPermission(sistemaId, 1, "PermisosSistemas", True)
                    End If
                End If

                Return sistemaId > 0

            Catch ex As Exception
                Dim msg As String = String.Format("ErrorLanzadoEnVerifySinfPermissionsConMensaje: {0}",
                                                    ex.Message)
                Console.WriteLine(msg)
                ' The original exception is kept as the inner exception, so its stack trace
                ' survives the wrapping.
                Throw New Exception(msg, ex)
            End Try

        End Function

        ''' <summary>
        ''' * Con esta funcion realizamos la carga de los permisos dados al usuario logeado para el Sistema Sinf.
        ''' </summary>
        Public Function GetUserPermissionsOverSinf() As PROCNASA.Classes.CLS_PERMISOS

            ' Stays Nothing when no valid Sinf record exists, so callers must handle Nothing
            ' rather than an empty permission set.
            Dim _ret As PROCNASA.Classes.CLS_PERMISOS = Nothing

            Try
                Dim system As New CLS_System()
                Dim sistemaSinf As CLS_SystemInfo = system.GetEntityObject("Sinf")

                If sistemaSinf IsNot Nothing AndAlso sistemaSinf.Id > 0 Then
                    ' Permissions are resolved from the global current user's ID, position and
                    ' group, so that user must be set before this call.
                    _ret = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(sistemaSinf.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
                End If

            Catch ex As Exception

                Dim msg As String = String.Format("ErrorLanzadoEnGetUserPermissionsOverSinfConMensaje: {0}",
                                                    ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg, ex)
            End Try

            Return _ret

        End Function


    End Class
End Namespace
