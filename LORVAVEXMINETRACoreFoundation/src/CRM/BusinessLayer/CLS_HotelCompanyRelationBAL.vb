' Stores and looks up hotel–company relation records by passing them to the data layer. Save
' decides between insert and update from the record's Id.
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.DataLayer

Namespace CRM.BusinessLayer

    Public Class CLS_HotelCompanyRelationBAL

        Public Shared Function Save(Relation As CLS_HotelCompanyRelationInfo) As Integer
            Dim ModifiedRecords As Integer
            Dim HasRelation, IsForInsert As Boolean
            Try
                HasRelation = Relation IsNot Nothing
                If Not HasRelation Then Throw New Exception("No se han configurado los siguientes parametros: Relation")
                ' An Id of 0 marks a new record to insert; any other value, including a negative
                ' one, is sent to Update.
                IsForInsert = Relation.Id = 0
                If IsForInsert Then
                    ModifiedRecords = CLS_HotelCompanyRelationDAL.Insert(Relation)
                Else
                    ModifiedRecords = CLS_HotelCompanyRelationDAL.Update(Relation)
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("Guardar_Relacion: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            ' Returns the count that the data-layer call reported. A null relation throws,
            ' prefixed "Guardar_Relacion:".
            Return ModifiedRecords
        End Function

        Public Shared Function FindBy(Relation As CLS_HotelCompanyRelationInfo) As List(Of CLS_HotelCompanyRelationInfo)
            ' A pass-through lookup with no null check or error wrapping.
            Return CLS_HotelCompanyRelationDAL.FindBy(Relation)
        End Function

    End Class
End Namespace
