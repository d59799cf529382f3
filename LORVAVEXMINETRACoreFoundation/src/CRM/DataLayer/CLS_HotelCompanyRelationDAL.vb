' Maps rows of the "CRM_RelHotel" eBOOK, which stores a company code, a company id and a hotel id,
' to CLS_HotelCompanyRelationInfo objects. GetEntityObject converts one DataRow and is reused by
' FindBy for each result row. Insert and Update pack the three columns into CLS_FieldValues for
' the eBOOK helpers. FindBy builds its WHERE clause from whichever properties of a sample object
' differ from a fresh instance. Every method logs failures to the console with a prefix and
' rethrows them as a new Exception.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace CRM.DataLayer
Public Class CLS_HotelCompanyRelationDAL
    Public Const BookName As String = "CRM_RelHotel"
    ''' <summary>
    ''' These column names are shared by the reader, both writers and FindBy's WHERE clause.
    ''' </summary>
    Public Const CompanyIdField As String = "IdEmpresa"
    Public Const HotelIdField As String = "IdHotel"
    Public Const CompanyCodeField As String = "ClaveHotel"

    Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_HotelCompanyRelationInfo
        Try
            ' A Nothing row falls into the empty Else, so the function returns Nothing without
            ' throwing.
            If Row IsNot Nothing Then
                Dim EntObj As New CLS_HotelCompanyRelationInfo
                With EntObj
                    ' A null code becomes an empty string through DBNull.ToString; the ids below
                    ' are copied only when not null and otherwise keep their defaults.
                    .CompanyCode = Row(CompanyCodeField).ToString.Trim
                    If Not IsDBNull(Row(CompanyIdField)) Then
                        .CompanyId = Row(CompanyIdField)
                    End If

                    If Not IsDBNull(Row(HotelIdField)) Then
                        .HotelId = Row(HotelIdField)
                    End If

                    If Not IsDBNull(Row(eBOOK.DataLayer.FieldId)) Then
                        .Id = Row(eBOOK.DataLayer.FieldId)
                    End If
                End With
                Return EntObj
            Else

            End If
        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR OBTENIENDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function Insert(ByVal Relation As CLS_HotelCompanyRelationInfo) As Integer
        Try
            If Relation IsNot Nothing Then
                Dim Fields As New List(Of CLS_FieldValues)
                With Relation
                    ' The code is written as FieldType.Clave and the ids as Numero; no Id is sent.
                    Fields.Add(New CLS_FieldValues(CompanyCodeField, .CompanyCode, FieldType.Clave))
                    Fields.Add(New CLS_FieldValues(CompanyIdField, .CompanyId, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues(HotelIdField, .HotelId, FieldType.Numero))
                End With
                Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing)
            Else
                Throw New Exception("Relation parameter cannot empty.")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR INSERTANDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function Update(ByVal Relation As CLS_HotelCompanyRelationInfo) As Integer
        Try
            ' Id is the key passed to UpdateinBook, so an object with Id 0 is rejected with the
            ' same "cannot empty" message as a Nothing argument.
            If Relation IsNot Nothing AndAlso Relation.Id <> 0 Then
                Dim Fields As New List(Of CLS_FieldValues)
                With Relation
                    Fields.Add(New CLS_FieldValues(eBOOK.DataLayer.FieldId, .Id, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues(CompanyCodeField, .CompanyCode, FieldType.Clave))
                    Fields.Add(New CLS_FieldValues(CompanyIdField, .CompanyId, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues(HotelIdField, .HotelId, FieldType.Numero))
                End With
                Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, Relation.Id)
            Else
                Throw New Exception("Relation parameter cannot empty.")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR UPDATEANDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Shared Function FindBy(ByVal Relation As CLS_HotelCompanyRelationInfo) As List(Of CLS_HotelCompanyRelationInfo)
        Try
            If Relation IsNot Nothing Then
                ' SearchObj is an untouched baseline: a property becomes a filter only when it
                ' differs from the default, so a property set to its default, such as HotelId 0,
                ' cannot be searched for.
                Dim SearchObj As New CLS_HotelCompanyRelationInfo
                Dim SBQuery As New StringBuilder
                Dim stResults As DataTable

                With Relation
                    If .CompanyCode <> SearchObj.CompanyCode Then
                        ' The AND separator is added only when a condition already exists, so the
                        ' first condition has no prefix.
                        If Not String.IsNullOrEmpty(SBQuery.ToString.Trim) Then
                            SBQuery.Append($" AND ")
                        End If
                        ' The code is the only text filter and is passed through sqlEscape before
                        ' quoting; numeric filters are inserted as numbers.
                        SBQuery.Append($"{CompanyCodeField}='{PROCNASA.Funciones.sqlEscape(.CompanyCode)}'")
                    End If

                    If .CompanyId <> SearchObj.CompanyId Then
                        If Not String.IsNullOrEmpty(SBQuery.ToString.Trim) Then
                            SBQuery.Append($" AND ")
                        End If
                        SBQuery.Append($"{CompanyIdField}={.CompanyId}")
                    End If

                    If .HotelId <> SearchObj.HotelId Then
                        If Not String.IsNullOrEmpty(SBQuery.ToString.Trim) Then
                            SBQuery.Append($" AND ")
                        End If
                        SBQuery.Append($"{HotelIdField}={.HotelId}")
                    End If

                    If .Id <> SearchObj.Id Then
                        If Not String.IsNullOrEmpty(SBQuery.ToString.Trim) Then
                            SBQuery.Append($" AND ")
                        End If
                        SBQuery.Append($"{eBOOK.DataLayer.FieldId}={.Id}")
                    End If
                End With

                ' Activo<>'No' is always appended, so the WHERE clause is never empty. A sample
                ' with only HotelId 5 gives "IdHotel=5 AND Activo<>'No'", and an untouched sample
                ' returns every active relation.
                If Not String.IsNullOrEmpty(SBQuery.ToString) Then
                    SBQuery.Append($" AND ")
                End If
                SBQuery.Append($"Activo<>'No'")

                Dim Query As String = $"SELECT * FROM {eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)}  WHERE {SBQuery.ToString} "
                stResults = SQLDisconectedSchema.ExecuteDatatable(Query, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' When nothing matches, the empty Else lets the function return Nothing rather
                ' than an empty list.
                If stResults IsNot Nothing AndAlso stResults.Rows.Count > 0 Then
                    Dim RList As New List(Of CLS_HotelCompanyRelationInfo)
                    For Each Row As DataRow In stResults.Rows
                        RList.Add(GetEntityObject(Row))
                    Next
                    Return RList
                Else

                End If
            Else
                Throw New Exception($"{NameOf(Relation)} parameter cannot empty.")
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR BUSCANDO INFORMACION: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

End Class
End Namespace
