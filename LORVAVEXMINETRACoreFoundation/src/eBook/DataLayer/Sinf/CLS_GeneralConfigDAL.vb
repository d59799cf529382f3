Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer.Sinf
    ''' <summary>
    ''' Reads the general configuration of the financial information system (eConfigGral book).
    ''' </summary>
    Public Class CLS_GeneralConfigDAL
        ''' <summary>
        ''' GetEntityObject passes this name to Functions.GetHeaderTableName to find the physical
        ''' table.
        ''' </summary>
        Public Const BookName As String = "eConfigGral"

        Public Property ConnectionString As String

        Public Sub New()
            ' The global connection string is copied once here. If CONFIG is Nothing,
            ' ConnectionString stays Nothing until a caller sets it.
            If [GLOBAL].CONFIG IsNot Nothing Then ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End Sub

        ''' <summary>The configuration (the book's first row); Nothing when the book has none.</summary>
        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            Dim Table As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Table) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            ' The table name is formatted into the SQL text, not passed as a parameter. TOP 1 with
            ' ORDER BY Id picks the lowest Id, so for Ids 3 and 7 the row with Id 3 is read.
            Dim dt As DataTable = InternalBooks.ModBookQuery.QueryTable(String.Format("SELECT TOP 1 * FROM {0} ORDER BY {1}", Table, CLS_GeneralConfigInfo.FieldNames.Id), ConnectionString)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim Info As New CLS_GeneralConfigInfo
            Info.Id = CInt(dt.Rows(0)(CLS_GeneralConfigInfo.FieldNames.Id))
            ' DBNull.ToString gives an empty string, so a NULL account reads as "". Trim removes
            ' padding.
            Info.CtaBajaCoparmex = dt.Rows(0)(CLS_GeneralConfigInfo.FieldNames.CtaBajaCoparmex).ToString.Trim
            Return Info
        End Function

        Public Function GetCtaBajaCoparmex() As String
            Dim Info As CLS_GeneralConfigInfo = GetEntityObject()
            ' An empty book and a blank account both yield an empty string. A missing table still
            ' throws.
            If Info Is Nothing Then Return String.Empty
            Return Info.CtaBajaCoparmex
        End Function
    End Class
End Namespace
