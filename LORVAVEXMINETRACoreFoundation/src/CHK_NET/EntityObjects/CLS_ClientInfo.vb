' Holds one client record as plain properties, with a FieldName key for each. Every string starts
' empty, so none is Nothing on a new instance. CreationDate starts at the default value of Date.
Namespace CHK_NET.EntityObjects
    Public Class CLS_ClientInfo

        Public Class FieldName
            Public Const Id As String = "ID"
            Public Const Code As String = "CVE_CLIENTE"
            Public Const Name As String = "NOMBRE"
            Public Const Address As String = "DIRECCION"
            Public Const Email As String = "CORREO"
            Public Const Password As String = "PASSWORD"
            Public Const Comments As String = "COMO"
            Public Const CreationDate As String = "FHA_ALTA"
            Public Const ParentId As String = "CVE_PADRE"
            Public Const ClientType As String = "TIPO_CLIENTE"
            Public Const PhoneNumber As String = "TELEFONO"
        End Class

        ''' <summary>
        ''' Normal is 0, so a client is Normal unless ClientType is set.
        ''' </summary>
        Public Enum eClientType
            Normal = 0
            Reseller = 1
        End Enum

        Public Property Id As Integer
        Public Property Code As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Address As String = String.Empty
        Public Property Email As String = String.Empty
        ''' <summary>
        ''' Kept as an ordinary string with an empty default.
        ''' </summary>
        Public Property Password As String = String.Empty
        Public Property Comments As String = String.Empty
        Public Property CreationDate As Date
        ''' <summary>
        ''' Starts at 0 when not assigned.
        ''' </summary>
        Public Property ParentId As Integer
        Public Property ClientType As eClientType
        Public Property PhoneNumber As String = String.Empty

    End Class
End Namespace
