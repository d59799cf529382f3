Imports System.Data.Sql

Namespace BusinessLayer
    ''' <summary>
    ''' Thin wrapper over Components.CLS_AES that turns every failure into an empty string, so
    ''' callers cannot tell failed input from empty input.
    ''' </summary>
    Public Class CLS_Encryption

        Public Shared Function Encrypt(ByVal Datos As String) As String
            Try
                Return Components.CLS_AES.Encrypt(Datos, "<PASSPHRASE>", "<SALT>", "<SECRET>", 2, "<INIT_VECTOR>", 256)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Public Shared Function Decrypt(ByVal DatosEncriptados As String) As String
            Try
                Return Components.CLS_AES.Decrypt(DatosEncriptados, "<PASSPHRASE>", "<SALT>", "<SECRET>", 2, "<INIT_VECTOR>", 256)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
    End Class
End Namespace
