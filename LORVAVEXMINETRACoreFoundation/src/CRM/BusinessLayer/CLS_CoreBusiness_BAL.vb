Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the core businesses (giros) of the companies.
    ''' </summary>
    Public Class CLS_CoreBusiness_BAL
        Public Const BookName As String = "CRM_CoreBusiness"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return NewBookStructure(AssemblyName, BookName, "Giros",
                                    NewField(CLS_CoreBusiness_Info.Field_CoreBusiness, "Giro", "TEXTO", 100))
        End Function

        ''' <summary>
        ''' Id of the help list of the core businesses, created on first use; 0 while the book does not exist.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer
            ' Looks the book up by the same BookName that GetBookStructure uses, so the help can
            ' only be created once that book exists.
            Dim Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CLS_Book).GetBook(BookName)
            If Book Is Nothing OrElse Book.Id <= 0 Then Return 0
            Dim Bal As New CLS_HELP
            ' The lookup matches on description alone. When several helps share it, the first one
            ' found is returned, so repeated calls reuse one help.
            Dim CriteriaInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "Ayuda Giros"}
            Dim Found As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = Bal.FindBy(CriteriaInfo)
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).Id
            ' The criteria object is filled in and saved as the new help, and it keeps the
            ' description that the lookup above finds on later calls.
            With CriteriaInfo
                ' Each column is qualified with the book name, so Field1 reads CRM_CoreBusiness, a
                ' dot, then the Id column. Code drops rows whose core business is null.
                .Field1 = String.Format("{0}.{1}", BookName, CLS_CoreBusiness_Info.Field_Id)
                .Field2 = String.Format("{0}.{1}", BookName, CLS_CoreBusiness_Info.Field_CoreBusiness)
                .Code = String.Format("{0}.{1} IS NOT NULL", BookName, CLS_CoreBusiness_Info.Field_CoreBusiness)
                .Header1 = .Field1
                .Header2 = .Field2
                .TableName = Book.HeaderTableName
            End With
            Return Bal.Save(CriteriaInfo)
        End Function
    End Class
End Namespace
