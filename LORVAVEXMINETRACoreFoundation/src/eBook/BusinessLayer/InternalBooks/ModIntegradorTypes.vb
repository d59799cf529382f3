Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Field types, tabs, states and letters of the integrator books' templates, and their
    ''' messages.
    ''' </summary>
    Public Module ModIntegradorTypes
        Public NotInheritable Class OGUIType
            Public Const Text As String = "TEXTO"
            Public Const List As String = "CLAVE"
            Public Const Autoincrement As String = "NUMERO"
        End Class

        Public NotInheritable Class OGUITabType
            ''' <summary>The general tab: the template's header section.</summary>
            Public Const General As Char = "E"c
        End Class

        ''' <summary>State of an integrator configuration (stored as its number).</summary>
        Public Enum OGUITypeState
            NotSet = 0
            Active = 1
            Inactive = 2
        End Enum

        ''' <summary>Letters of the automatic numbers.</summary>
        Public NotInheritable Class OGUIAutoNumeric
            Public Const Integer_4 As String = "AN4"
        End Class

        Public Const ERR_DEBE_PASAR_UN_OBJETO_NO_NULO As String = "Debe pasar un objeto no nulo."
    End Module
End Namespace
