' Holds one signature-history record as plain settable properties, with a nested class of string
' constants that pairs each property with a separate key name, for example Id with NUM_DOC and
' DocId with IdDocumento.
Namespace eBook.EntityObjects.InternalBooks
     Public Class CLS_HistorialDeFirmasInfo

        ''' <summary>
        ''' None of the properties read these constants, and some keys differ from their property
        ''' names, such as Ciclo under IdCiclo.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const FechaVisto As String = "FechaVisto"
            Public Const Iniciales As String = "Iniciales"
            Public Const GrupoFirmante As String = "GrupoFirmante"
            Public Const docId As String = "IdDocumento"
            Public Const Ciclo As String = "IdCiclo"
            Public Const FirmaEncriptada As String = "FirmaEncriptada"
            Public Const Cancelada As String = "Cancelada"
            Public Const FechaCancelacion As String = "FechaCancelacion"
            Public Const GrupoOrden As String = "GrupoOrden"
            Public Const DocumentoBookId As String = "DocumentoBookId"
            Public Const OrdenPaso As String = "OrdenPaso"
            Public Const Devuelto As String = "Devuelto"

        End Class
        ''' <summary>
        ''' There is no constructor, so until they are assigned the Int32 values read 0, the
        ''' DateTime values read DateTime.MinValue, the strings read Nothing and Devuelto reads
        ''' False.
        ''' </summary>
        Public Property Id As Int32
        Public Property FechaVisto As DateTime
        Public Property Iniciales As String
        Public Property GrupoFirmante As Int32
        Public Property DocId As Int32
        Public Property Ciclo As Int32
        Public Property FirmaEncriptada As String
        Public Property Cancelada As Int32
        Public Property FechaCancelacion As DateTime
        Public Property GrupoOrden As Int32
        Public Property DocumentoBookId As Int32
        Public Property OrdenPaso As Int32
        Public Property Devuelto As Boolean
    End Class
End Namespace
