' Describes a satellite product entry as a plain data record, with Fieldnames giving the column
' name for each property.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_ProductoSatelliteInfo
        Public Class Fieldnames
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "Name"
            Public Const Version As String = "Version"
            Public Const Description As String = "Description"
            Public Const URL As String = "URL"
            Public Const ExeFile As String = "ExeFile"
            Public Const Icon As String = "Icon"
            Public Const ExpirationDate As String = "ExpirationDate"
            Public Const InstallationDate As String = "InstallationDate"
            ''' <summary>
            ''' License reads from the "ProductLicense" column, the only constant besides Id whose
            ''' value differs from its member name.
            ''' </summary>
            Public Const License As String = "ProductLicense"
        End Class

        Public Property Id As Integer
        Public Property Name As String
        Public Property Version As String
        Public Property Description As String
        Public Property URL As String
        Public Property ExeFile As String
        Public Property Icon As String
        ''' <summary>
        ''' Assigning Nothing to a Date gives Date.MinValue, not a null, so an unset date reads as
        ''' Date.MinValue.
        ''' </summary>
        Public Property ExpirationDate As Date = Nothing
        Public Property License As String
        Public Property InstallationDate As Date = Nothing

    End Class


End Namespace
