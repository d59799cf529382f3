Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes

Namespace Corp.DataLayer
    Public Class CLS_Group_DAL

#Region "Public Methods"
        Public Shared Function GetGroupByCode(Code As String) As CLS_GROUP
            Const FUNCTION_NAME As String = "Public Shared GetGroupByCode(Code As String) As CLS_GROUP"

            Dim SqlSentence As String
            Dim group As CLS_GROUP

            Try
                ' Each single quote in Code is doubled before String.Format places it in
                ' GroupSql.SelectWhereCode, so a code such as A'B becomes A''B inside the SQL
                ' literal.
                SqlSentence = String.Format(GroupSql.SelectWhereCode, Replace(Code, "'", "''"))
                group = CLS_GROUP.GetGroupDbMinetra(SqlSentence)


            Catch ex As Exception
                ' Failures are rethrown as a plain Exception that keeps only the message, prefixed
                ' with FUNCTION_NAME.
                Throw New Exception(String.Format(FUNCTION_NAME & "=>{0}", ex.Message))
            End Try

            Return group
        End Function
#End Region

    End Class

End Namespace
