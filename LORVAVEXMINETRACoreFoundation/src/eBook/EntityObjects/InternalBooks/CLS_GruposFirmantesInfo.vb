Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A group of signers of one step (PasoFlujoTrabajo) of a signing cycle.
''' </summary>
Public Class CLS_GruposFirmantesInfo
    ''' <summary>
    ''' Column names of the signer-group book. Each constant fills the property of the same name
    ''' below, except that Id is read from CVE_ENC and PasoFlujoTrabajo from OrdenDelPaso, so a
    ''' lookup by property name alone would miss those two.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "CVE_ENC"
        Public Const Clave As String = "Clave"
        Public Const Iniciales As String = "Iniciales"
        Public Const Descripcion As String = "Descripcion"
        Public Const CicloId As String = "IdCiclo"
        Public Const TipoGrupo As String = "TipoGrupo"
        Public Const PasoFlujoTrabajo As String = "OrdenDelPaso"
        Public Const Puesto As String = "Puesto"
    End Class

    Public Property Id As Integer
    Public Property Clave As String = String.Empty
    Public Property Iniciales As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property CicloId As Integer
    Public Property TipoGrupo As Integer
    ''' <summary>
    ''' Order of the signing-cycle step this group signs, taken from the OrdenDelPaso column.
    ''' </summary>
    Public Property PasoFlujoTrabajo As Integer
    Public Property Puesto As String = String.Empty
End Class
End Namespace
