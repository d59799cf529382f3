' Returns the current value of a named environment variable, taken mostly from the global gUsuario
' user object or from the clock. Callers pass an eVariable member and get back an Object they must
' cast. None, the Sinf month and year, both block counters and Subset have no case, so they fall
' to Case Else and return Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataAccessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.LogicObjects
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports PROCNASA.Common.Localization


Namespace Common.EntityObjects
    Public Class CLS_EnvironmentVariables
        Public Enum eVariable
            None
            Usuario
            Contraseña
            FechaActual
            NombreDelUsuario
            InicialesDelUsuario
            InicialesYSusSubordinados
            LoginYSusSubordinados
            MesProcesoSinf
            AnioProcesoSinf
            ContadorBloqueRemision
            ContadorBloqueTransmittal
            Subset
        End Enum

        Public Shared Function GetEnvironmentVariableValue(Variable As eVariable) As Object
            Try
                Select Case Variable
                    Case eVariable.Usuario : Return gUsuario.Login
                    Case eVariable.Contraseña : Return gUsuario.Password
                    Case eVariable.NombreDelUsuario : Return gUsuario.Nombre
                    ' Gives the local time at the moment of the call, so two calls can return
                    ' different values.
                    Case eVariable.FechaActual : Return Date.Now
                    Case eVariable.InicialesDelUsuario : Return gUsuario.Iniciales
                    Case eVariable.InicialesYSusSubordinados : Return gUsuario.GetInicialesYSusSubordinados(gUsuario)
                    Case eVariable.LoginYSusSubordinados : Return gUsuario.GetLoginYSusSubordinados(gUsuario)
                    Case Else : Return Nothing
                End Select
            Catch ex As Exception
                ' Any failure, such as gUsuario not being set, is formatted into localized text
                ' 5434 with the original message inserted, written to the console, and rethrown as
                ' a plain Exception that loses the original type and stack trace.
                Dim Mensaje As String = String.Format(Cl_GestorMultidioma.TraducirTexto(5434), ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function
    End Class

End Namespace
