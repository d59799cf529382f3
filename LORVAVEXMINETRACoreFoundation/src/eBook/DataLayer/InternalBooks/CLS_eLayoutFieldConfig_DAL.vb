' Reads, inserts and updates rows of the "eLayoutFieldConfig" book as CLS_eLayoutFieldConfig_Info
' objects. GetEntityObject resolves the book's header table through CLS_MAESTRA, selects one row
' by CVE_ENC and converts it. Insert and Update turn the object into typed field/value pairs and
' hand them to the shared InsertinBook and UpdateinBook functions. All calls use the
' ConnectionString property, which the constructor fills from the global config when it is
' available.
Imports LORVAVEX.EVRERA.DataAccess
Namespace eBook.DataLayer.InternalBooks
    Public Class CLS_eLayoutFieldConfig_DAL
        Public Const BookName As String = "eLayoutFieldConfig"
        Public Property ConnectionString As String
        ''' <summary>
        ''' When the global config or its SystemConnectionString is missing or empty,
        ''' ConnectionString is left Nothing and the caller has to assign it before reading or
        ''' writing.
        ''' </summary>
        Public Sub New()
            If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function GetEntityObject(Id As Integer) As EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info
            Try
                ' The physical table is looked up per call from the logical name
                ' "eLayoutFieldConfig", using this instance's connection.
                Dim BOOKDAL As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim TABLENAME As String = BOOKDAL.GetHeaderTableName("eLayoutFieldConfig")
                ' Raised inside the Try, so it reaches the caller wrapped in the "obtener" message
                ' rather than on its own.
                If String.IsNullOrWhiteSpace(TABLENAME) Then Throw New Exception(String.Format("El libro «{0}» no existe en el sistema de traducción", "eLayoutFieldConfig"))
                ' Because Id is an Integer, the text holds only digits; for Id 7 it ends in "where
                ' CVE_ENC = 7" (the book's key).
                Dim SQLSentence As String = String.Format("SELECT * FROM {0} where CVE_ENC = {1}", TABLENAME, Id)
                Dim DATATABLE As DataTable = SqlHelper.ExecuteDatatable(SQLSentence, ConnectionString)
                ' Extra rows are ignored and an empty result returns Nothing; a missing record is
                ' not treated as an error.
                If Not DATATABLE Is Nothing AndAlso DATATABLE.Rows.Count > 0 Then
                    Return ConvertDataRowToEntityObject(DATATABLE.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' The new exception holds only the message text of whatever failed above, with no
                ' inner exception.
                Throw New Exception(String.Format("No es posible obtener el objeto del idioma objetivo del libro de moneda. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Private Function ConvertDataRowToEntityObject(DataRow As DataRow) As EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info
            Try
                If DataRow Is Nothing Then Return Nothing ' Nada hay para convertir
                ' Properties are set only for non-DBNull columns, so nulls keep the defaults of a
                ' fresh CLS_eLayoutFieldConfig_Info. Any absent column name throws from the
                ' DataRow indexer, and the Catch rewraps it.
                Dim RetVal As New EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info
                With RetVal
                    If Not IsDBNull(DataRow("CVE_ENC")) Then .Id = DataRow("CVE_ENC")
                    If Not IsDBNull(DataRow("eLayoutBookConfigId")) Then .eLayoutBookConfigId = DataRow("eLayoutBookConfigId")
                    If Not IsDBNull(DataRow("FieldName")) Then .FieldName = DataRow("FieldName")
                    If Not IsDBNull(DataRow("ValueIndex")) Then .ValueIndex = DataRow("ValueIndex")
                    If Not IsDBNull(DataRow("ValueLenght")) Then .ValueLenght = DataRow("ValueLenght")
                    If Not IsDBNull(DataRow("IsMandatory")) Then .IsMandatory = DataRow("IsMandatory")
                End With
                Return RetVal
            Catch ex As Exception
                Throw New Exception(String.Format("Error al convertir DataRow al objeto de libro de moneda. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Public Function Insert(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    ' Sends the book name, the five value columns and the connection; the Integer
                    ' from InsertinBook is passed straight back.
                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eLayoutFieldConfig", ConvertEntityObjectToFieldValuesList(EntityObject), Nothing, ConnectionString)
                Else
                    ' Because this is inside the Try, a Nothing argument is logged and rethrown
                    ' with the insert message.
                    Throw New Exception("No es posible obtener ObjetoEntidad")
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("No es posible Ingresar el objeto al libro de monedas. Msg:«{0}»", ex.Message))
                Throw New Exception(String.Format("No es posible Ingresar el objeto al libro de monedas. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Public Function Update(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    ' Id is not among the fields; it is passed on its own to identify which
                    ' CVE_ENC row UpdateinBook changes.
                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook("eLayoutFieldConfig", ConvertEntityObjectToFieldValuesList(EntityObject), Nothing, EntityObject.Id, ConnectionString)
                Else
                    Throw New Exception("No es posible obtener ObjetoEntidad")
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("No es posible actualizar el objeto en el libro de monedas. Msg:«{0}»", ex.Message))
                Throw New Exception(String.Format("No es posible actualizar el objeto en el libro de monedas. Msg:«{0}»", ex.Message))
            End Try
        End Function

        Private Function ConvertEntityObjectToFieldValuesList(EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldConfig_Info) As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Try
                Dim RetVal As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                Dim FECHAMINIMASQL As Date = New Date(1753, 1, 1)
                With EntityObject
                    ' The order and names must stay in step with ConvertDataRowToEntityObject.
                    ' eLayoutBookConfigId, ValueIndex and ValueLenght go as Numero, FieldName goes
                    ' as Texto, and IsMandatory goes as SiNo.
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("eLayoutBookConfigId", .eLayoutBookConfigId, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FieldName", .FieldName, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ValueIndex", .ValueIndex, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ValueLenght", .ValueLenght, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    RetVal.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsMandatory", .IsMandatory, MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo))
                End With
                Return RetVal
            Catch ex As Exception
                Throw New Exception(String.Format("Error al convertir el objeto de libro de moneda al objeto de clase DataLayer. Msg:«{0}»", ex.Message))
            End Try
        End Function

    End Class
End Namespace
