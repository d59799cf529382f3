' Reads, creates and updates the general configuration record kept in the "iFrontGeneralConfig"
' book, whose fields hold the ids of other books. The parameterless GetEntityObject resolves the
' book's header table, selects every row and hands the first one to the DataRow overload for
' mapping. Insert and Update each build a list of typed field values and pass it to the eBOOK data
' layer under the same BookName. Every method catches any failure, writes it to the console and
' throws a new plain Exception that carries only the original message text, not the original
' exception as its inner exception.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace Front.DataLayer
Public Class CLS_GeneralConfigDAL
    ''' <summary>
    ''' Book id passed to GetHeaderTableName, InsertinBook and UpdateinBook, so changing it moves
    ''' reading, inserting and updating to another book at once.
    ''' </summary>
    Public Const BookName As String = "iFrontGeneralConfig"

    ''' <summary>
    ''' Returns the mapped first row when the table has rows. When it has none, it returns a newly
    ''' constructed entity with default values, and callers such as GetStatisticReport test Id &gt;
    ''' 0 to tell it apart from a stored record.
    ''' </summary>
    Public Shared Function GetEntityObject() As EntityObjects.CLS_GeneralConfigInfo
        Dim RetItem As EntityObjects.CLS_GeneralConfigInfo = Nothing
        Try
            Dim TabName As String = eBOOK.DataLayer.GetHeaderTableName(BookName)

            ' A null or empty name means the book id could not be resolved; the exception thrown
            ' below is caught by this method's own handler and rewrapped.
            If Not String.IsNullOrEmpty(TabName) Then
                Dim SqlTxt As String = String.Format("SELECT * FROM {0}", TabName)
                ' The query has no WHERE or ORDER BY, so if the table holds several rows, the one
                ' returned first by the database is the only one used.
                Dim Tab As DataTable = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SqlTxt, [GLOBAL].CONFIG.SystemConnectionString)

                If Tab IsNot Nothing AndAlso Tab.Rows.Count > 0 Then
                    RetItem = GetEntityObject(Tab.Rows(0))
                Else
                    RetItem = New EntityObjects.CLS_GeneralConfigInfo
                End If
            Else
                Throw New Exception(String.Format("Book with [{0}] ID not found", BookName))
            End If
        Catch ex As Exception
            ' The handler also receives the book-not-found exception thrown above, so that text
            ' ends up after the "Detail:" prefix.
            Dim ErrMsg As String = String.Format("ERROR Trying GetEntityObject on CLS_StatisticReportsDAL. Detail: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try

        Return RetItem
    End Function
    ''' <summary>
    ''' Copies each known column into the entity only when it is not DBNull, so a null column keeps
    ''' the entity's default value. A null Row throws, and a column missing from the row's table
    ''' makes the DataRow indexer throw; both are rewrapped by the handler.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As EntityObjects.CLS_GeneralConfigInfo
        Dim RetItm As EntityObjects.CLS_GeneralConfigInfo = Nothing
        Try
            If Row IsNot Nothing Then
                Dim Item As New EntityObjects.CLS_GeneralConfigInfo
                With Item
                    ' The table key column IdReg maps to the entity's Id property; each assignment
                    ' here relies on implicit conversion from the Object column value to the
                    ' property's type.
                    If Not IsDBNull(Row("IdReg")) Then .Id = Row("IdReg")
                    If Not IsDBNull(Row("Db_CapctBookId")) Then .Db_CapctBookId = Row("Db_CapctBookId")
                    If Not IsDBNull(Row("Db_DatosBookId")) Then .Db_DatosBookId = Row("Db_DatosBookId")
                    If Not IsDBNull(Row("Tab_EstBookId")) Then .Tab_EstBookId = Row("Tab_EstBookId")
                    If Not IsDBNull(Row("Tabcia73BookId")) Then .Tabcia73BookId = Row("Tabcia73BookId")
                    If Not IsDBNull(Row("Tab_htBookId")) Then .Tab_htBookId = Row("Tab_htBookId")
                    If Not IsDBNull(Row("Tab_tcBookId")) Then .Tab_tcBookId = Row("Tab_tcBookId")
                    If Not IsDBNull(Row("TabConfBookId")) Then .TabConfBookId = Row("TabConfBookId")
                    If Not IsDBNull(Row("FR240010BookId")) Then .FR240010BookId = Row("FR240010BookId")
                End With

                RetItm = Item
            Else
                Throw New Exception("No Row available")
            End If
        Catch ex As Exception
            Dim ErrMsg As String = String.Format("ERROR Trying GetEntityObject on CLS_StatisticReportsDAL. Detail: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try

        Return RetItm
    End Function
    ''' <summary>
    ''' Sends the eight book-id fields, without IdReg, to InsertinBook and returns its result
    ''' unchanged. A null argument throws and is rewrapped like any other failure.
    ''' </summary>
    Public Shared Function Insert(ByVal GeneralCfg As EntityObjects.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralCfg IsNot Nothing Then
                With GeneralCfg
                    Dim Lst As New List(Of Common.DataLayer.CLS_FieldValues)
                    ' Every field is declared as FieldType.Numero, matching the numeric book ids
                    ' read back in the DataRow overload.
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Db_CapctBookId", .Db_CapctBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Db_DatosBookId", .Db_DatosBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_EstBookId", .Tab_EstBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tabcia73BookId", .Tabcia73BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_htBookId", .Tab_htBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_tcBookId", .Tab_tcBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("TabConfBookId", .TabConfBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("FR240010BookId", .FR240010BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))

                    Return eBOOK.DataLayer.InsertinBook(BookName, Lst, Nothing)
                End With
            Else
                Throw New Exception("No GeneralCfg available")
            End If
        Catch ex As Exception
            Dim ErrMsg As String = String.Format("ERROR trying Insert on CLS_GeneralConfigDAL. Detail: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function
    ''' <summary>
    ''' Sends the same eight fields plus IdReg, and uses the entity's Id as the key of the record to
    ''' change. The entity should therefore carry a stored Id, as one returned by GetEntityObject
    ''' does.
    ''' </summary>
    Public Shared Function Update(ByVal GeneralCfg As EntityObjects.CLS_GeneralConfigInfo) As Integer
        Try
            If GeneralCfg IsNot Nothing Then
                With GeneralCfg
                    Dim Lst As New List(Of Common.DataLayer.CLS_FieldValues)
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("IdReg", .Id, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Db_CapctBookId", .Db_CapctBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Db_DatosBookId", .Db_DatosBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_EstBookId", .Tab_EstBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tabcia73BookId", .Tabcia73BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_htBookId", .Tab_htBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("Tab_tcBookId", .Tab_tcBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("TabConfBookId", .TabConfBookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lst.Add(New Common.DataLayer.CLS_FieldValues("FR240010BookId", .FR240010BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))

                    ' Id is converted with CLng because UpdateinBook takes the record key as a
                    ' Long.
                    Return eBOOK.DataLayer.UpdateinBook(BookName, Lst, Nothing, CLng(.Id))
                End With
            Else
                Throw New Exception("No GeneralCfg available")
            End If
        Catch ex As Exception
            Dim ErrMsg As String = String.Format("ERROR trying Update on CLS_GeneralConfigDAL. Detail: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function
End Class
End Namespace
