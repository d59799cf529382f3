Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>Names of the default books and descriptions of their helps.</summary>
    Public NotInheritable Class DefaultTemplates
        Public NotInheritable Class BookNames
            Public Const eCuentaContable As String = "eCuentaContable"
        End Class

        Public NotInheritable Class BookDescriptions
            Public Const eProveedor As String = "Cuentas contables cxp"
            ''' <summary>The clients book links its eFilterCC field to this help (Client.cxcCampo_CveCtaContable).</summary>
            Public Const eCliente As String = "Cuentas contables cxc"
            Public Const eCuentasNivel8 As String = "Cuentas contables nivel 8"
            Public Const eCuentasCapitalNivel8 As String = "Cuentas de capital nivel 8"
            ''' <summary>Help of the level-8 accounts of the book named {0}.</summary>
            Public Const eHelpBy As String = "Cuentas contables de {0}"
        End Class
    End Class
End Namespace
