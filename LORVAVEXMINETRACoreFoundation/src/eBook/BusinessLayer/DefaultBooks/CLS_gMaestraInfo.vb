Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Clase Informativa que describe a los Documentos de la Tabla Gestion_Maestra de Facturacion
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_gMaestraInfo
        ''' <summary>
        ''' ID de Documento de Facturación
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ID As Integer

        ''' <summary>
        ''' Bandera que indica si el Documento se encuentra cancelado. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Cancelado As Boolean

        ''' <summary>
        ''' Moneda en que se genero el Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Moneda As String

        ''' <summary>
        ''' Año en el que se genero el Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Año As Integer

        ''' <summary>
        ''' Mes en que se genero el Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Mes As String

        ''' <summary>
        ''' Identificador numerico que indica a cual agrupacion asociado se encuentra el Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AgrupacionId As Integer


        Public Property TipoComprobante As String

        ''' <summary>
        ''' FechaTimbrado is a String, so this class neither parses nor checks it as a date.
        ''' </summary>
        Public Property FechaTimbrado As String
        ''' <summary>
        ''' Origen del Documento. Requerido
        ''' </summary>
        ''' <remarks>Existen 3 tipos de orgenes, definidos mediante su constante de clase</remarks>
        Public Class OrigenDatos
            ''' <summary>
            ''' Exist matches the value text, such as "Proveedores", and not the constant name
            ''' ValidaNET.
            ''' </summary>
            Public Const Facturak As String = "Clientes"
            Public Const ValidaNET As String = "Proveedores"
            Public Const ReciboNET As String = "Recibos de Nómina"
            ''' <summary>
            ''' Matching ignores case, so "proveedores" returns True and "ValidaNET" returns False.
            ''' A Nothing argument throws NullReferenceException at ToUpper.
            ''' </summary>
            Public Shared Function Exist(ByVal Origen As String) As Boolean
                Select Case Origen.ToUpper
                    Case Facturak.ToUpper : Return True
                    Case ValidaNET.ToUpper : Return True
                    Case ReciboNET.ToUpper : Return True
                    Case Else : Return False
                End Select
            End Function
        End Class
        ''' <summary>
        ''' The property accepts any string. Use OrigenDatos.Exist to check that it is one of the
        ''' three origins.
        ''' </summary>
        Public Property Origen As String

        ''' <summary>
        ''' UUID de documento fiscal
        ''' </summary>
        ''' <remarks></remarks>
        Public Property uuid As String

        ''' <summary>
        ''' Serie. Opcional.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Serie As String

        ''' <summary>
        ''' Folio. Requerido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Folio As String

        ''' <summary>
        ''' RFC Emisor. Requerido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property RFCEmisor As String

        ''' <summary>
        ''' RFC Receptor. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property RFCReceptor As String

        ''' <summary>
        ''' Nombre del Emisor. Requerido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property RazonSocialEmisor As String

        ''' <summary>
        ''' Nombre del Receptor. Requerido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property RazonSocialReceptor As String

        ''' <summary>
        ''' Subtotal del Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Subtotal As Double

        ''' <summary>
        ''' IVA trasladado del Documento. Requerido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Iva As Double

        ''' <summary>
        ''' Total del Documento. Requerido.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Total As Double

        ''' <summary>
        ''' Contenido del XML del Documento. Requerido. 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property XML As String


        Public Property IdPDF As Integer

        Public Property IdGrupoXMLs As Integer
        ''' <summary>
        ''' These are the column names for the properties above. Most equal the property name, but
        ''' ID maps to "Num_Doc", Año to "Anio", XML to "Xml" and uuid to "UUID". Build queries from
        ''' these constants, not from property names.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const IdPDF As String = "IdPDF"
            Public Const AgrupacionId As String = "AgrupacionId"
            ''' <summary>
            ''' The column name has no ñ, so the property Año is stored in Anio.
            ''' </summary>
            Public Const Año As String = "Anio"
            Public Const Mes As String = "Mes"
            Public Const Cancelado As String = "Cancelado"
            Public Const FechaTimbrado As String = "FechaTimbrado"
            Public Const Origen As String = "Origen"
            Public Const uuid As String = "UUID"
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const RFCEmisor As String = "RFCEmisor"
            Public Const RFCReceptor As String = "RFCReceptor"
            Public Const RazonSocialEmisor As String = "RazonSocialEmisor"
            Public Const RazonSocialReceptor As String = "RazonSocialReceptor"
            Public Const Subtotal As String = "Subtotal"
            Public Const Iva As String = "Iva"
            Public Const Total As String = "Total"
            Public Const XML As String = "Xml"
            Public Const TipoComprobante As String = "TipoComprobante"
            Public Const Moneda As String = "Moneda"
        End Class
    End Class
End Namespace
