Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Names of the book tables and columns that the CRM data layers read: the record id of a book
    ''' table (the engine's own id column) and the parent filter of the catalogue records (top-level
    ''' records have no parent document, -1).
    ''' </summary>
    Public Module ModCRMBookFields
        Public Const FieldId As String = ModEnums.Fields.Id
        Public Const FilterDefault As Integer = -1

        Public Class Tablas
            Public Const TablaEncabezadoCatalogos As String = "ENC_CATALOGOS"
            Public Const FiltroMenosUno As String = "NUMDOCPADRE"
        End Class

        Public Class FieldsNames
            Public Const ID As String = ModEnums.Fields.Id
            Public Const ID_Customer As String = "ID_Customer"
        End Class
    End Module
End Namespace
