Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the market segments.
    ''' </summary>
    Public Class CLS_MarketSegmentBAL
        ''' <summary>
        ''' The market-segment book is registered under this name. The name is declared here, not
        ''' taken from a data layer class.
        ''' </summary>
        Public Const BookName As String = "CRM_MarketSegment"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Argument order sets the tab order: Code gets 0, Name 1 and Description 2. The text
            ' lengths are 20, 100 and 255.
            Return NewBookStructure(AssemblyName, BookName, "Segmentos de mercado",
                                    NewField(CLS_MarketSegmentInfo.FieldName.Code, "Código", "TEXTO", 20),
                                    NewField(CLS_MarketSegmentInfo.FieldName.Name, "Nombre", "TEXTO", 100),
                                    NewField(CLS_MarketSegmentInfo.FieldName.Description, "Descripción", "TEXTO", 255))
        End Function
    End Class
End Namespace
