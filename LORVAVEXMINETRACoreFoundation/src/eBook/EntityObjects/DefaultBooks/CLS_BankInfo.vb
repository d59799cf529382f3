' Carries one bank record, with a nested class naming the field each property maps to.
Namespace eBook.EntityObjects.DefaultBooks
   Public Class CLS_BankInfo
      Public Property Id As Integer
      Public Property Clave As String
      Public Property NombreCorto As String
      Public Property RazonSocial As String

      Public Class FieldName
         ''' <summary>
         ''' Id maps to NUM_DOC; the other constants repeat their property names.
         ''' </summary>
         Public Const Id As String = "NUM_DOC"
         Public Const Clave As String = "Clave"
         Public Const NombreCorto As String = "NombreCorto"
         Public Const RazonSocial As String = "RazonSocial"
      End Class
   End Class
End Namespace
