' Builds a statistics report table for one hotel and close date. It loads the general
' configuration, turns three of its book ids into header table names, and looks up in the config
' table the "Venta" value mapped to each stat code for that hotel. Those values are then used as
' column names of the statistics table, each cast to numeric(30,2), before the report text is
' executed. Any failure is logged to the console and rethrown with a GetStatisticReport prefix.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace Front.DataLayer
Public Class CLS_StatisticReportsDAL
    ''' <summary>
    ''' StatCode1 is required and StatCode2 is optional. HotelId is written into the SQL as a
    ''' number, and CloseDate is formatted as dd-MMM-yyyy, which uses the current culture's month
    ''' abbreviations.
    ''' </summary>
    Public Shared Function GetStatisticReport(ByVal CloseDate As DateTime, ByVal HotelId As Integer, ByVal StatCode1 As String, ByVal StatCode2 As String) As DataTable
        Dim RetItem As DataTable = Nothing

        Try
            If Not String.IsNullOrEmpty(StatCode1) Then
                ' This call throws if the config book is not registered, and returns a default
                ' entity if it has no row; the Id > 0 test below rejects that default entity.
                Dim CfgData As EntityObjects.CLS_GeneralConfigInfo = CLS_GeneralConfigDAL.GetEntityObject

                If CfgData.Id > 0 Then
                    Dim ConfigTabName As String = eBOOK.DataLayer.GetHeaderTableName(CfgData.TabConfBookId)
                    Dim StatTabName As String = eBOOK.DataLayer.GetHeaderTableName(CfgData.FR240010BookId)
                    ' Only the config and statistics table names are checked for emptiness below;
                    ' EstTabName is used as returned.
                    Dim EstTabName As String = eBOOK.DataLayer.GetHeaderTableName(CfgData.Tab_EstBookId)

                    If Not String.IsNullOrEmpty(ConfigTabName) AndAlso Not String.IsNullOrEmpty(StatTabName) Then
                        ' Starts at 0 so that when StatCode2 is empty, the test further down fails
                        ' and no second column is added.
                        Dim TotalRooms As Object = 0
                        ' Single quotes in the stat code are doubled to keep it inside the SQL
                        ' literal. TOP 1 with ORDER BY IdReg picks the earliest-registered mapping
                        ' when a code appears more than once for the hotel.
                        Dim SqlHotel As String = String.Format("SELECT TOP 1 Venta FROM {0} WHERE StatCode = '{1}' AND Estab = {2} ORDER BY IdReg ASC", ConfigTabName, StatCode1.Replace("'", "''"), HotelId)
                        Dim GuestShows As Object = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(SqlHotel, [GLOBAL].CONFIG.SystemConnectionString)

                        If Not String.IsNullOrEmpty(StatCode2) Then
                            SqlHotel = String.Format("SELECT TOP 1 Venta FROM {0} WHERE StatCode = '{1}' AND Estab = {2} ORDER BY IdReg ASC", ConfigTabName, StatCode2.Replace("'", "''"), HotelId)
                            TotalRooms = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(SqlHotel, [GLOBAL].CONFIG.SystemConnectionString)
                        End If

                        ' ExecuteScalar yields Nothing when no row matches, and a DBNull value
                        ' fails IsNumeric. Either case, or a value of zero or less, raises the
                        ' exception below.
                        If GuestShows IsNot Nothing AndAlso IsNumeric(GuestShows) AndAlso CInt(GuestShows) > 0 Then
                            ' For example, a Venta value of 12 gives "[12]". Brackets are needed
                            ' because a name made only of digits is not a valid bare column
                            ' identifier.
                            Dim CurTot As String = String.Format("[{0}]", GuestShows)
                            Dim YearTot As String = String.Empty

                            ' When TotalRooms is Nothing, non-numeric or not greater than zero,
                            ' YearTot stays empty and the report selects only the first column.
                            If TotalRooms IsNot Nothing AndAlso IsNumeric(TotalRooms) AndAlso CInt(TotalRooms) > 0 Then
                                YearTot = String.Format("[{0}]", TotalRooms)
                            End If

                            ' For a statistics table T and Venta 12, this gives "CAST(T.[12] AS
                            ' numeric(30,2)) AS [12]", so the output column keeps the mapped name.
                            Dim CurTotFld As String = String.Format("CAST({0}.{1} AS numeric(30,2)) AS {1}", StatTabName, CurTot)
                            Dim CurYearTot As String = String.Empty
                            Dim Sql As New Text.StringBuilder(String.Format("SELECT {0}", CurTotFld))
                            ' SqlYear starts with the same cast field as CurTotFld.
                            Dim SqlYear As New Text.StringBuilder(String.Format("CAST({0}.{1} AS numeric(30,2)) AS {1}", StatTabName, CurTot))

                            If Not String.IsNullOrEmpty(YearTot) Then
                                CurYearTot = String.Format("CAST({0}.{1} AS numeric(30,2)) AS {1}", StatTabName, YearTot)
                                Sql.Append(String.Format(", {0}", CurYearTot))
                                SqlYear.Append(String.Format("", StatTabName, YearTot))
                            End If

                            Dim SqlReport As New Text.StringBuilder

                            SqlReport.AppendLine(String.Format("", EstTabName))
                            SqlReport.AppendLine(String.Format("", CurTotFld, EstTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", StatTabName))
                            SqlReport.AppendLine(String.Format("", EstTabName))
                            SqlReport.AppendLine(String.Format("", EstTabName, CurTotFld, HotelId))
                            SqlReport.AppendLine(String.Format("", StatTabName, Format(CloseDate, "dd-MMM-yyyy")))
                            SqlReport.AppendLine(String.Format("", StatTabName, HotelId))
                            SqlReport.AppendLine(String.Format("", EstTabName, SqlYear.ToString, StatTabName))

                            ' The assembled SqlReport text is run on the system connection, and
                            ' its table becomes the method's return value.
                            RetItem = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SqlReport.ToString, [GLOBAL].CONFIG.SystemConnectionString)
                        Else
                            Throw New Exception("GuestShows cannont be empty or equals Zero")
                        End If
                    Else
                        Throw New Exception("Book with Ids [{0}, {1}] not found")
                    End If

                Else
                    Throw New Exception("General Configuration not found")
                End If
            Else
                Throw New Exception("Account Start cannont be empty")
            End If
        Catch ex As Exception
            ' Every exception thrown above, including the validation ones, reaches this handler
            ' and is rethrown with this prefix and without the original as its inner exception.
            Dim ErrMsg As String = String.Format("ERROR on GetStatisticReport. Detail: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try

        Return RetItem
    End Function
End Class
End Namespace
