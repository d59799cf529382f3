Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_ScheduleUserBookConfigurationBAL
        ''' <summary>
        ''' This Private nested copy is visible only inside this class. Its section 'E' and its
        ''' TEXTO and NUMERO codes are the same values CLS_SinfCatalogBook.BookFields writes.
        ''' </summary>
        Private NotInheritable Class Enumerations
            Public Enum CLS_Template_BaseField
                CLS_bf_Company_Name = 0
            End Enum
            Public NotInheritable Class CLS_Template_FieldSectionType
                Public Const CLS_ds_Details As Char = "E"c
            End Class
            Public NotInheritable Class CLS_Template_FieldType
                Public Const CLS_tf_char As String = "TEXTO"
                Public Const CLS_tf_num As String = "NUMERO"
            End Class
        End Class
    End Class
End Namespace
