Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Base fields (BaseField) of the signer-group book: the group's header fields...
    ''' </summary>
    Public NotInheritable Class CLS_GruposFirmantes
        Public Enum Template_Field
            Clave = 1
            Iniciales = 2
            Descripcion = 3
            Ciclo = 4
            TipoGrupo = 5
        End Enum
    End Class

    ''' <summary>
    ''' ...and the fields of its members.
    ''' </summary>
    Public NotInheritable Class CLS_GruposFirmantes_Detalles
        Public Enum Template_Field_Detalle
            TipoGrupoDetalle = 6
            Puesto = 7
        End Enum
    End Class
End Namespace
