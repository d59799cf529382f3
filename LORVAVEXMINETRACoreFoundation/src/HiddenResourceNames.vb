Namespace Global.LORVAVEX.Recursos
    ''' <summary>
    ''' The obfuscator's holder of resource names that the report classes read (R.RPT_*). The names
    ''' it hid are not in the repository and are not recovered: each member returns an opaque value
    ''' made from its own name, like the string decoders.
    ''' </summary>
    Friend NotInheritable Class R
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property RPT_542 As String
            Get
                Return NameOf(RPT_542)
            End Get
        End Property

        Friend Shared ReadOnly Property RPT_548 As String
            Get
                Return NameOf(RPT_548)
            End Get
        End Property

        Friend Shared ReadOnly Property RPT_Sinf_AuxiliarDeCuentasAnioDeptoNivel As String
            Get
                Return NameOf(RPT_Sinf_AuxiliarDeCuentasAnioDeptoNivel)
            End Get
        End Property

        Friend Shared ReadOnly Property RPT_Sinf_AuxiliarDeCuentasAnioDeptoNivel624 As String
            Get
                Return NameOf(RPT_Sinf_AuxiliarDeCuentasAnioDeptoNivel624)
            End Get
        End Property
    End Class
End Namespace
