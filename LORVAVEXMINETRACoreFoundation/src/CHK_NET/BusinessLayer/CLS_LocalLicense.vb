' Business-layer wrapper that passes local license reads and saves through to one data-layer
' instance held for this object's lifetime, adding only a null check on Save.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Chk_Net.BusinessLayer
    Public Class CLS_LocalLicense
        Private _ClsLocalLicense As New DataLayer.CLS_LocalLicense

        Public Function GetEntityObject() As CLS_LocalLicenseInfo
            Return _ClsLocalLicense.GetEntityObject()
        End Function


        Public Function Save(LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            ' Nothing converts to 0 for an Integer result, so a null argument returns 0 without
            ' reaching the data layer.
            If LocalLicenseInfo Is Nothing Then Return Nothing
            Return _ClsLocalLicense.Save(LocalLicenseInfo)
        End Function
        Public Function SaveDbMinetraLocal(LicenseInfo As CLS_LicenseInfo) As Integer
            Return _ClsLocalLicense.SaveDbMinetraLocal(LicenseInfo)
        End Function


    End Class
End Namespace
