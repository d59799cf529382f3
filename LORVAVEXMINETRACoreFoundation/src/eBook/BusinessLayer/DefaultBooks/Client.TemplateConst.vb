Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class Client
        ''' <summary>Names of the eClient template's fields (ClientsFieldCollection).</summary>
        Private NotInheritable Class TEMPLATE_CONST
            Public NotInheritable Class BOOKFIELD_CONST
                ''' <summary>
                ''' cxcCampo_CveCtaContable searches the template by this value, so it must equal
                ''' the FieldName that ClientsFieldCollection gives the eFilterCC field.
                ''' </summary>
                Public Const eFilterCC As String = "eFilterCC"
            End Class
        End Class
    End Class
End Namespace
