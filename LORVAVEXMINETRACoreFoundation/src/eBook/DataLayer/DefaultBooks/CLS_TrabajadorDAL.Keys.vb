Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' Columns and messages of the workers book's data access (a client book: the columns of
    ''' CLS_ClientInfo.FieldName, plus those of its hotel and campaign queries).
    ''' </summary>
    Friend NotInheritable Class SKT
        ''' <summary>
        ''' Each e-constant aliases a CLS_ClientInfo.FieldName column, so the workers book uses
        ''' client column names; note eTelefonos maps to Telefono, eCountryId to IdPais and
        ''' eEmpresaPadre to ParentId.
        ''' </summary>
        Public Const eId As String = CLS_ClientInfo.FieldName.Id
        Public Const eClave As String = CLS_ClientInfo.FieldName.Clave
        Public Const eRFC As String = CLS_ClientInfo.FieldName.RFC
        Public Const eNombreComercial As String = CLS_ClientInfo.FieldName.NombreComercial
        Public Const eRazonSocial As String = CLS_ClientInfo.FieldName.RazonSocial
        Public Const eCalle As String = CLS_ClientInfo.FieldName.Calle
        Public Const eNoExterior As String = CLS_ClientInfo.FieldName.NoExterior
        Public Const eNoInterior As String = CLS_ClientInfo.FieldName.NoInterior
        Public Const eReferencia As String = CLS_ClientInfo.FieldName.Referencia
        Public Const eColonia As String = CLS_ClientInfo.FieldName.Colonia
        Public Const eLocalidad As String = CLS_ClientInfo.FieldName.Localidad
        Public Const eMunicipio As String = CLS_ClientInfo.FieldName.Municipio
        Public Const eEstado As String = CLS_ClientInfo.FieldName.Estado
        Public Const ePais As String = CLS_ClientInfo.FieldName.Pais
        Public Const eCodigoPostal As String = CLS_ClientInfo.FieldName.CodigoPostal
        Public Const eTelefonos As String = CLS_ClientInfo.FieldName.Telefono
        Public Const eWeb As String = CLS_ClientInfo.FieldName.Web
        Public Const eEmail As String = CLS_ClientInfo.FieldName.Email
        Public Const eObservaciones As String = CLS_ClientInfo.FieldName.Observaciones
        Public Const eIdEstado As String = CLS_ClientInfo.FieldName.IdEstado
        Public Const eCountryId As String = CLS_ClientInfo.FieldName.IdPais
        Public Const eEmpresaPadre As String = CLS_ClientInfo.FieldName.ParentId
        Public Const eIsActive As String = CLS_ClientInfo.FieldName.IsActive
        Public Const eRFCTipo As String = CLS_ClientInfo.FieldName.RFCType
        Public Const eCoreBusinessId As String = CLS_ClientInfo.FieldName.CoreBusinessId
        Public Const eExecutiveID As String = CLS_ClientInfo.FieldName.ExecutiveId
        Public Const eMarketSegmentId As String = CLS_ClientInfo.FieldName.MarketSegmentId
        Public Const eStatusId As String = CLS_ClientInfo.FieldName.StatusId
        Public Const eDiasCredito As String = CLS_ClientInfo.FieldName.DiasCredito
        ''' <summary>
        ''' These are literal column names not taken from CLS_ClientInfo.FieldName, so renaming a
        ''' client field does not affect them.
        ''' </summary>
        Public Const eNombreSecundario As String = "NombreSecundario"
        Public Const eHotelId As String = "HotelId"
        Public Const eFecha As String = "Fecha"
        Public Const eValor As String = "Valor"
        Public Const eEmpresaID As String = "EmpresaId"
        Public Const eCampainId As String = "CampainId"
        ''' <summary>Columns of the rows UpdateTrabajadorTree receives.</summary>
        Public Const eTrabajadorId As String = "TrabajadorId"
        ''' <summary>
        ''' Read together with eTrabajadorId from the same rows.
        ''' </summary>
        Public Const eTrabajadorKey As String = "TrabajadorKey"

        ''' <summary>
        ''' The two MsgCode texts are used as they stand; messages ending in {0} are String.Format
        ''' patterns that take an error message, or the book name for MsgCustomCode2.
        ''' </summary>
        Public Const MsgCode As String = "La Información proporcionada es inválida."
        Public Const MsgCode1 As String = "No existe el registro"
        Public Const MsgCustomCode1 As String = "Ocurrio un problema al tratar de Obtener la Información del Trabajador. Error: {0}"
        Public Const MsgCustomCode2 As String = "El Libro '{0}', No se encuentra Instalado."
        Public Const MsgCustomCode5 As String = "La fila de Datos no puede estar vacío."
        Public Const MsgCustomCode7 As String = "Ocurrio un problema al tratar de leer la fila del Trabajador. Error: {0}"
        Public Const MsgCustomCode9 As String = "Ocurrio un problema al tratar de Insertar el Trabajador. Error: {0}"
        ''' <summary>
        ''' MsgCustomCode10 and MsgCustomCode17 hold the same text, so a log line alone does not
        ''' tell which of them was raised.
        ''' </summary>
        Public Const MsgCustomCode10 As String = "Ocurrio un problema al tratar de Buscar Trabajadores. Error: {0}"
        Public Const MsgCustomCode11 As String = "Ocurrio un problema al tratar de Actualizar el Trabajador. Error: {0}"
        Public Const MsgCustomCode12 As String = "Debe indicar el Trabajador a buscar."
        Public Const MsgCustomCode15 As String = "Ocurrio un problema al tratar de Obtener la ayuda de Trabajadores. Error: {0}"
        Public Const MsgCustomCode17 As String = "Ocurrio un problema al tratar de Buscar Trabajadores. Error: {0}"
        ''' <summary>
        ''' No placeholder: the text does not say which of the workers books was missing.
        ''' </summary>
        Public Const MsgCustomCode19 As String = "No se encontraron las tablas de los libros de Trabajadores."
        Public Const MsgCustomCode20 As String = "Ocurrio un problema al tratar de Obtener la producción del árbol de Trabajadores. Error: {0}"
        Public Const MsgCustomCode21 As String = "Ocurrio un problema al tratar de Obtener el árbol de Trabajadores. Error: {0}"
    End Class

    ''' <summary>Books the workers book's queries join.</summary>
    Friend NotInheritable Class ModBooks
        ''' <summary>
        ''' Book names; eState is taken from State.BookName so it follows that class, while the
        ''' others are literals.
        ''' </summary>
        Public Const eTrabajador As String = "eTrabajador"
        Public Const eTrabajadorTree As String = "eTrabajadorTree"
        Public Const eTrabajador_Contacto As String = "eTrabajador_Contacto"
        Public Const eTrabajadorCampain As String = "eTrabajadorCampain"
        Public Const eEmpresa As String = "eEmpresa"
        Public Const eState As String = State.BookName
        Public Const eVentasTransaccion As String = "eVentasTransaccion"
        Public Const eApunte As String = "eApunte"
        Public Const eHistorial As String = "eHistorial"
        Public Const eRSV_CentroConsumo As String = "eRSV_CentroConsumo"
        Public Const ePuntoVenta As String = "ePuntoVenta"
    End Class
End Namespace
