' Holds a company's name, RFC, postal address and contact details as plain string properties with
' no defaults, so every string is Nothing and Id is 0 until assigned. The nested FieldName class
' gives the text name for each property, matching the property name in most cases.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_CompanyInfo

    Public Property Id As Integer

    Public Property Calle As String

    Public Property Colonia As String

    Public Property CodigoPostal As String

    Public Property Fax As String

    Public Property Localidad As String
    Public Property Municipio As String
    Public Property NoExterior As String

    Public Property NoInterior As String

    Public Property NombreComercial As String

    Public Property RazonSocial As String

    Public Property Referencia As String

    Public Property RFC As String

    Public Property Estado As String

    ''' <summary>
    ''' Telefono1 has its text name in FieldName as Telefono, not Telefono1.
    ''' </summary>
    Public Property Telefono1 As String

    Public Property Telefono2 As String

    Public Property Web As String

    Public Property Correo As String

    Public Property Pais As String

#Region "Fields (SP Names)"

    Public Class FieldName

        ''' <summary>
        ''' Id is named NUM_DOC here in upper case, whereas CLS_ClientInfo uses num_doc; a
        ''' case-sensitive comparison would treat them as different names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Calle As String = "Calle"
        Public Const Colonia As String = "Colonia"
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const Fax As String = "Fax"
        Public Const Localidad As String = "Localidad"
        Public Const Municipio As String = "Municipio"
        Public Const NoExterior As String = "NoExterior"
        Public Const NoInterior As String = "NoInterior"
        Public Const NombreComercial As String = "NombreComercial"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const Referencia As String = "Referencia"
        Public Const RFC As String = "RFC"
        Public Const Estado As String = "Estado"
        Public Const Telefono1 As String = "Telefono"
        Public Const Telefono2 As String = "Telefono2"
        Public Const Web As String = "Web"
        Public Const Correo As String = "Correo"
        Public Const Pais As String = "Pais"

    End Class

#End Region

End Class
End Namespace
