' Holds one catalog configuration row. DataBaseFieldName lists the column names and the properties
' carry the values, with nothing tying the two together.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CatalogoConfigInfo

#Region "[Fields & Constants]"

    Public Class DataBaseFieldName
        ''' <summary>
        ''' The casing Num_Doc differs from num_doc and NUM_DOC in the other classes, which matters
        ''' for any case-sensitive column lookup.
        ''' </summary>
        Public Const Id As String = "Num_Doc"

        Public Const Name As String = "Name"

        Public Const Code As String = "Code"

        Public Const Description As String = "Description"

        Public Const IdTreeConfig As String = "IdTreeConfig"

        Public Const IdCatalog As String = "IdCatalog"

        Public Const DigitosCta As String = "DigitosCta"

        Public Const IsCuentaContable As String = "IsCuentaContable"

    End Class

#End Region

#Region "[Enums]"

#End Region

#Region "[Properties]"

    Public Property Id As Integer

    ''' <summary>
    ''' String properties here start as Nothing, not an empty string.
    ''' </summary>
    Public Property Name As String

    Public Property Code As String

    Public Property Description As String

    Public Property IdTreeConfig As Integer

    Public Property IdCatalog As Integer

    Public Property DigitosCta As Integer

    ''' <summary>
    ''' Typed Double rather than Boolean, so callers test it as a number.
    ''' </summary>
    Public Property IsCuentaContable As Double

#End Region

End Class
End Namespace
