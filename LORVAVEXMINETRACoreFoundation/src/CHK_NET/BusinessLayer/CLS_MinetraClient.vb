' Looks up the owner of a license through the license service proxy and copies that service-side
' client record, field by field, into the application's own CLS_ClientInfo entity. Callers
' therefore receive the local entity type rather than the service's type. When the service returns
' no owner, the method returns Nothing. Any failure is printed to the console and rethrown as a
' new Exception that wraps the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
Namespace Chk_Net.BusinessLayer
Public Class CLS_MinetraClient

#Region "Methods"

    ''' <summary>
    ''' Recupera el objeto CLS_ClientInfo de la licencia
    ''' </summary>
    ''' <returns>Objeto con la informacion del cliente</returns>
    Public Function GetEntityObjectForLicense(ByVal LicenseId As Integer) As EntityObjects.CLS_ClientInfo


        Try

            Dim wsClient As New CLS_LicenseServiceProxy
            Dim clientLicense As MinetraLicenseService.CLS_ClientInfo = Nothing
            Dim NewClientLicense As EntityObjects.CLS_ClientInfo = Nothing

            'Asignacion de los datos
            clientLicense = CType(wsClient.GetLicenseOwner(LicenseId), MinetraLicenseService.CLS_ClientInfo)
            ' A license with no owner is not treated as an error: NewClientLicense stays Nothing,
            ' and that is what gets returned.
            If Not (clientLicense Is Nothing) Then

                NewClientLicense = New EntityObjects.CLS_ClientInfo

                ' Properties are copied one at a time, so a field added to the service type
                ' reaches the entity only if a matching line is added here.
                NewClientLicense.Address = clientLicense.Address
                NewClientLicense.ClientType = clientLicense.ClientType
                NewClientLicense.Code = clientLicense.Code
                NewClientLicense.Comments = clientLicense.Comments
                NewClientLicense.CreationDate = clientLicense.CreationDate
                NewClientLicense.Email = clientLicense.Email
                NewClientLicense.Id = clientLicense.Id
                NewClientLicense.Name = clientLicense.Name
                NewClientLicense.ParentId = clientLicense.ParentId
                NewClientLicense.Password = clientLicense.Password
                NewClientLicense.PhoneNumber = clientLicense.PhoneNumber
            End If


            Return NewClientLicense

        Catch ex As Exception

            Dim Message As String = String.Format("Error al obtener la informacion del Cliente ({0})", ex.Message)
            Console.WriteLine(Message)
            ' Only the message text goes into the new exception; the caught exception is not
            ' attached as its inner exception.
            Throw New Exception(Message)

        End Try

    End Function

#End Region

End Class
End Namespace
