' Returns, as a raw DataTable, the company records linked to one catalog hotel. The query joins
' three tables whose names are resolved at run time from eBOOK book ids held in the Front general
' configuration, and each call rereads that configuration before building it.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

Namespace CRM.DataLayer
Public Class CLS_HotelCompanyDAL

    Public Shared Function GetLocalHotelCompanies(ByVal HotelId As Integer) As DataTable
        Try
            ' Zero or negative ids are rejected before any configuration or database access.
            If HotelId > 0 Then
                Dim Config As Front.EntityObjects.CLS_GeneralConfigInfo = Front.DataLayer.CLS_GeneralConfigDAL.GetEntityObject
                Dim EstToNasTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(Config.Tab_EstBookId)
                Dim Tabcia73Table As String = eBOOK.DataLayer.Functions.GetHeaderTableName(Config.Tabcia73BookId)
                ' Both the mapping table and the company table must resolve; if either name is
                ' empty, the exception below is thrown.
                Dim TabCiaTableExists As Boolean = Not String.IsNullOrEmpty(EstToNasTable) AndAlso Not String.IsNullOrEmpty(Tabcia73Table)
                If TabCiaTableExists Then
                    Dim strBuild As New StringBuilder
                    ' HOT is the catalog header filtered to FilterDefault, and R maps HOT's Id
                    ' through IdNasHotel to IdHotel, which matches TC's Id. With HotelId 7, one
                    ' row comes back for each R entry whose IdNasHotel is 7 and whose TC record
                    ' passes the filter, carrying all TC and HOT columns.
                    strBuild.Append($"SELECT TC.*,HOT.* FROM (SELECT E.* FROM {eBOOK.DataLayer.Tablas.TablaEncabezadoCatalogos} E")
                    strBuild.Append($" WHERE E.{eBOOK.DataLayer.Tablas.FiltroMenosUno}={eBOOK.DataLayer.FilterDefault}) HOT")
                    strBuild.Append($" INNER JOIN {EstToNasTable} R ON HOT.{eBOOK.DataLayer.FieldId}=R.IdNasHotel")
                    strBuild.Append($" INNER JOIN {Tabcia73Table} TC ON TC.{eBOOK.DataLayer.FieldId}=R.IdHotel")
                    strBuild.Append($" WHERE HOT.{eBOOK.DataLayer.Tablas.FiltroMenosUno}={eBOOK.DataLayer.FilterDefault}")
                    strBuild.Append($" and HOT.{eBOOK.DataLayer.FieldId}={HotelId}")
                    strBuild.Append($" and TC.{eBOOK.DataLayer.Tablas.FiltroMenosUno}={eBOOK.DataLayer.FilterDefault}")
                    Return SQLDisconectedSchema.ExecuteDatatable(strBuild.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Else
                    Throw New Exception($"The eBOOK {NameOf(Config.Tabcia73BookId)} is not configured, please check your configuration")
                End If
            Else
                Throw New Exception($"Hotel Id paramater invalid")
            End If
        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = $"ERROR OBTENIENDO LAS EMPRESAS DEL HOTEL: {ex.Message}"
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

End Class
End Namespace
