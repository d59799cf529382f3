Namespace eBook.EntityObjects.InternalBooks

''' <summary>
''' Lists the ids of the books and reports used by one company's ledger setup. Each property is read
''' from the column named in CLS_DataBaseFields.
''' </summary>
Public Class CLS_AccountingSystemInfo

#Region "Propiedades"

    ''' <summary>
    ''' Column names for each property. Most match the property name but not all, so map through
    ''' these constants rather than by property name.
    ''' </summary>
    Public Class CLS_DataBaseFields
        ''' <summary>
        ''' The key column is Num_Doc, not Id.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const IdBalanzaComprobacion As String = "IdBalanzaComprobacion"
        Public Const IdBalanzaComprobacionAnual As String = "IdBalanzaComprobacionAnual"
        Public Const IdCatalogoCuentas As String = "IdCatalogoCuentas"
        Public Const IdCatalogoDeptos As String = "IdCatalogoDeptos"
        Public Const IdBookPolizas As String = "IdBookPolizas"
        Public Const IdBookSaldos As String = "IdBookSaldos"
        Public Const IdBookPresupuestos As String = "IdBookPresupuestos"
        Public Const IdCapturaContable As String = "IdCapturaContable"
        Public Const IdPolizasPorFecha As String = "IdPolizasPorFecha"
        Public Const IdPolizasXFechaResumen As String = "IdPolizasXFechaResumen"
        Public Const IdAuxMensual As String = "IdAuxMensual"
        Public Const IdAuxAnual As String = "IdAuxAnual"
        ''' <summary>
        ''' The constant is IdBookRelacionCuentaDepto, the property is BookRelacionCuentaDepto and
        ''' the column is BookRelCuentaDepto, so no two of the three match.
        ''' </summary>
        Public Const IdBookRelacionCuentaDepto As String = "BookRelCuentaDepto"
        Public Const IdAuxiliarMensualDepto As String = "IdAuxiliarMensualDepto"
        Public Const IdAuxiliarMensualDeptoNivel As String = "IdAuxiliarMensualDeptoNivel"
        Public Const IdAuxiliarAnualDepto As String = "IdAuxiliarAnualDepto"
        Public Const IdAuxiliarAnualDeptoNivel As String = "IdAuxiliarAnualDeptoNivel"
        ''' <summary>
        ''' The column has a lower-case x, unlike the property name. Case-sensitive lookups need
        ''' this exact text.
        ''' </summary>
        Public Const IdPolizasXFechaResumenDepto As String = "IdPolizasxFechaResumenDepto"
        Public Const IdEstadoResultados As String = "IdEstadoResultados"
        Public Const IdEstadoResultadosxDepto As String = "IdEstadoResultadosxDepto"
        Public Const IdBalanceGeneral As String = "IdBalanceGeneral"
        Public Const EsEmpresaConsolidadora As String = "EsEmpresaConsolidadora"
        ''' <summary>
        ''' Column lEditarPolizas backs the property lBloquearEditarPolizas.
        ''' </summary>
        Public Const lBloquearEditarPolizas As String = "lEditarPolizas"

    End Class

    ''' <summary>Indica el identicador único de LORVAVEX para este elemento.</summary>
    Public Property Id As Integer
    ''' <summary>Indica la clave de este catálogo contable.</summary>
    Public Property Clave As String
    ''' <summary>Indica el nombre de este catálogo contable.</summary>
    Public Property Nombre As String
    ''' <summary>Indica la descripción de este catálogo contable.</summary>
    Public Property Descripcion As String

    ''' <summary>Indica el Id del libro de balanza de comprobación.</summary>
    Public Property IdBalanzaComprobacion As Integer
    ''' <summary>Indica Id de libro de saldos inciales.</summary>
    Public Property IdBalanzaComprobacionAnual As Integer
    ''' <summary>Indica el id de libro para el catálogo de cuentas.</summary>
    Public Property IdCatalogoCuentas As Integer
    ''' <summary>Indica Id del catalogo de areas funcionales.</summary>
    Public Property IdCatalogoDeptos As Integer
    ''' <summary>Indica Id de libro de polizas contables.</summary>
    Public Property IdBookPolizas As Integer
    ''' <summary>Indica Id de libro de saldos finales.</summary>
    Public Property IdBookSaldos As Integer
    ''' <summary>Indica Id del book de presupuestos.</summary>
    Public Property IdBookPresupuestos As Integer
    ''' <summary>Indica Id del libro de captura contable.</summary>
    Public Property IdCapturaContable As Integer
    ''' <summary>Indica Id del libro de polizas por fecha.</summary>
    Public Property IdPolizasPorFecha As Integer
    Public Property IdPolizasXFechaResumen As Integer
    ''' <summary>Indica Id del libro de auxiliares mensuales.</summary>
    Public Property IdAuxMensual As Integer
    ''' <summary>Indica Id del libro de auxiliares anuales.</summary>
    Public Property IdAuxAnual As Integer
    ''' <summary>
    ''' These two flags are held as String, so the stored text is kept as read. Using them as
    ''' Boolean needs a conversion.
    ''' </summary>
    Public Property EsEmpresaConsolidadora As String
    Public Property lBloquearEditarPolizas As String

#Region "Catalogos Auxiliares"

    ''' <summary>
    ''' This is an Integer, while the other ids in this region and in Load Book Report are String.
    ''' </summary>
    Public Property BookRelacionCuentaDepto As Integer

    Public Property IdAuxiliarMensualDepto As String
    Public Property IdAuxiliarMensualDeptoNivel As String

    Public Property IdAuxiliarAnualDepto As String
    Public Property IdAuxiliarAnualDeptoNivel As String

    Public Property IdPolizasXFechaResumenDepto As String

#End Region

#Region "Load Book Report"

    Public Property IdEstadoResultados As String

    Public Property IdEstadoResultadosxDepto As String

    Public Property IdBalanceGeneral As String

#End Region

#End Region

End Class
End Namespace
