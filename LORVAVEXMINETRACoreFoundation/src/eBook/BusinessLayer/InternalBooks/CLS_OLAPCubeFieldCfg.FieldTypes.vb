Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_OLAPCubeFieldCfg
        ' Field types and letters of the cube-field template, under the names the template uses.
        Private NotInheritable Class CF
            Public NotInheritable Class eBook
                Public NotInheritable Class Base
                    Public NotInheritable Class eFieldType
                        Public Const [STRING] As String = "TEXTO"
                        Public Const MEMO As String = "TEXTO"
                    End Class
                End Class
            End Class
        End Class

        Private NotInheritable Class Formato
            Public Const Texto As String = "T"
        End Class
    End Class
End Namespace
