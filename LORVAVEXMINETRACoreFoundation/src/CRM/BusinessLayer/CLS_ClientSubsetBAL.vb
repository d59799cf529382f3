Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the client groups (internal book); each group holds the query that selects its clients.
    ''' </summary>
    Public Class CLS_ClientSubsetBAL
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return NewBookStructure(AssemblyName, DataLayer.CLS_ClientSubsetDAL.BookName, "Grupos de clientes",
                                    NewField(CLS_ClientSubsetInfo.FieldName.Nombre, "Nombre", "TEXTO", 100),
                                    NewField(CLS_ClientSubsetInfo.FieldName.Descripcion, "Descripción", "TEXTO", 255),
                                    NewField(CLS_ClientSubsetInfo.FieldName.Sentencia, "Sentencia", "TEXTO", 4000))
        End Function

        ''' <summary>
        ''' Name of the client group that holds the default view query (every group with its clients).
        ''' </summary>
        Public Const DefaultViewName As String = "Vista por omisión"

        ''' <summary>
        ''' Saves the default view as a client group the first time; returns its Id (0 while the books
        ''' the query joins are missing).
        ''' </summary>
        Public Shared Function CreateDefaultView() As Integer
            Dim Found As List(Of CLS_ClientSubsetInfo) = DataLayer.CLS_ClientSubsetDAL.FindBy(New CLS_ClientSubsetInfo With {.Nombre = DefaultViewName})
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).Id
            Dim Query As String = New DataLayer.CLS_ClientSubsetDAL().GetDefaultViewQuery()
            If String.IsNullOrEmpty(Query) Then Return 0
            Return DataLayer.CLS_ClientSubsetDAL.Insert(New CLS_ClientSubsetInfo With {.Nombre = DefaultViewName, .Descripcion = "Grupos de clientes con sus clientes", .Sentencia = Query})
        End Function
    End Class
End Namespace
