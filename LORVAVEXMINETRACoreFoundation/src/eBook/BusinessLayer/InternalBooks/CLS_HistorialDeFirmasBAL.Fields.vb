Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ' Book data, field names, descriptions and types of the signature history template.
    Partial Public Class CLS_HistorialDeFirmasBAL
        ''' <summary>
        ''' These three alias the book constants declared in another part of the class under the
        ''' names this part uses.
        ''' </summary>
        Private Const iHistorialDeFirmas As String = m_BookName
        Private Const HistorialDeFirmasDesc As String = m_BookDescription
        Private Const iHistorialDeFirmasVerison As String = m_Version

        ''' <summary>
        ''' These are the field-type strings of the template. cString, cCharacter and cBinary are
        ''' all "TEXTO", so the template gives those three the same type.
        ''' </summary>
        Private Const cNumber As String = "NUMERO"
        Private Const cString As String = "TEXTO"
        Private Const cCharacter As String = "TEXTO"
        Private Const cBinary As String = "TEXTO"
        Private Const cDateTime As String = "FECHA"
        ''' <summary>
        ''' This date pattern uses the 24-hour clock and orders year, month, day, so a value reads
        ''' 2000-01-31 13:05:00.
        ''' </summary>
        Private Const sDateTimeFormatSQL As String = "yyyy-MM-dd HH:mm:ss"

        ''' <summary>
        ''' Several column names come from CLS_HistorialDeFirmasInfo.FieldName, so the template and
        ''' the entity share one spelling. The others are literal names kept only here.
        ''' </summary>
        Private Const gfc_NumDoc As String = CLS_HistorialDeFirmasInfo.FieldName.docId
        Private Const gfc_Iniciales As String = CLS_HistorialDeFirmasInfo.FieldName.Iniciales
        Private Const gfc_FechaVisto As String = CLS_HistorialDeFirmasInfo.FieldName.FechaVisto
        Private Const gHistorialDeFirmasNombre As String = "Nombre"
        Private Const gHistorialDeFirmasCargo As String = "Cargo"
        Private Const gHistorialDeFirmasNombreInst As String = "NombreInstitucion"
        Private Const gHistorialDeFirmasFirmaEncriptada As String = CLS_HistorialDeFirmasInfo.FieldName.FirmaEncriptada
        Private Const gHistorialDeFirmasCancelada1 As String = CLS_HistorialDeFirmasInfo.FieldName.Cancelada
        Private Const gHistorialDeFirmasFechaCancela As String = CLS_HistorialDeFirmasInfo.FieldName.FechaCancelacion
        Private Const gHistorialDeFirmasNoPagado As String = "NoPagado"
        Private Const gHistorialDeFirmasOrden As String = CLS_HistorialDeFirmasInfo.FieldName.GrupoOrden
        Private Const gHistorialDeFirmasFakeSign As String = "FirmaSimulada"

        ''' <summary>
        ''' These are the captions of the fields. Documento belongs to the document-number field,
        ''' and Firma to the encrypted-signature field.
        ''' </summary>
        Private Const gHistorialDeFirmasNumDoc As String = "Documento"
        Private Const gHistorialDeFirmasIniciales As String = "Iniciales"
        Private Const gHistorialDeFirmasPuesto As String = "Puesto"
        Private Const gHistorialDeFirmasInstitucion As String = "Institución"
        Private Const gHistorialDeFirmasEncriptada As String = "Firma"
        Private Const gHistorialDeFirmasCancelada As String = "Cancelada"
        Private Const gHistorialDeFirmasFechaCan As String = "Fecha de cancelación"
    End Class
End Namespace
