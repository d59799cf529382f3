' Builds SQL text for CRM activity and company reports, and creates the database view that the
' company reports read from. Each activity script first looks up physical table names through
' eBOOK.DataLayer.Functions.GetHeaderTableName for short codes such as CMP, ACT and ACTM. It stops
' when any lookup comes back empty, then assembles the statement in a StringBuilder. Only
' GetCompanyContactsViewScript touches the database: it checks the Oracle dictionary for the view
' and issues CREATE VIEW through SQLDisconectedSchema. The three company report scripts select
' from that view through the shared ViewName, so the view must exist before their SQL is run.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace CRM.DataLayer

    ''' <summary>
    ''' Every member is Shared, so the class keeps no per-instance state and is used without
    ''' creating an instance.
    ''' </summary>
    Public Class CLS_BasicReportsDAL

#Region "  Variables y Propiedades "

        ''' <summary>
        ''' Name of the view written by GetCompanyContactsViewScript and read by the all-companies,
        ''' by-executives and by-core-business scripts; changing it renames the view for all four at
        ''' once.
        ''' </summary>
        Private Shared ViewName As String = "VIEW_CMP_CNT"

#End Region

        ''' <summary>
        ''' Returns the pending activities SELECT as text without running it, so the caller executes
        ''' it; columns come from ACT plus the aliases COMP_NAME, REL_TYPE and TYPE_NAME.
        ''' </summary>
        Public Shared Function GetPendingActivitiesReportScript() As String
            Try
                Dim tblCompany As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMP")
                Dim tblActivity As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACT")
                Dim tblActType As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACTM")

                ' The three lookups are checked before any SQL is built, so a missing table
                ' definition ends the method with a message naming the code, such as "You have to
                ' define a bank book for ACTM.", which the Catch below then prefixes.
                If String.IsNullOrEmpty(tblCompany) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMP"))
                If String.IsNullOrEmpty(tblActivity) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACT"))
                If String.IsNullOrEmpty(tblActType) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACTM"))

                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine(String.Format("SELECT {0}.*", "ACT"))
                    .AppendLine(String.Format(",{0}.COMP_NAME AS COMP_NAME", tblCompany))
                    .AppendLine(String.Format(",{0}.REL_ID AS REL_TYPE", tblActivity))
                    .AppendLine(String.Format(",{0}.{1} AS TYPE_NAME", tblActType, "ACTM_NAME"))
                    .AppendLine("FROM ACT")
                End With
                ' AppendLine ends each clause with a line break, so the returned text also ends
                ' with one after FROM ACT.
                Return Sql.ToString
            Catch ex As Exception
                ' Any failure, including the checks above, is written to the console and rethrown
                ' as a plain Exception whose message carries the report name; the original
                ' exception type and stack trace are not attached.
                Dim ErrString As String = String.Format("Error Generating Pending Activities Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Returns every column of the looked-up activity table, with the newest REAL_DATEB first
        ''' because of the descending sort.
        ''' </summary>
        Public Shared Function GetCompletedActivitiesReportScript() As String
            Try
                Dim tblCompany As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMP")
                Dim tblActivity As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACT")
                Dim tblActType As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACTM")

                ' These checks run even though only tblActivity is used below, so this report
                ' still fails when the CMP or ACTM definition is missing.
                If String.IsNullOrEmpty(tblCompany) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMP"))
                If String.IsNullOrEmpty(tblActivity) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACT"))
                If String.IsNullOrEmpty(tblActType) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACTM"))

                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine("SELECT *")
                    .AppendLine(String.Format("FROM {0}", tblActivity))
                    .AppendLine("ORDER BY REAL_DATEB DESC")
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Completed Activities Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Same shape as the pending activities script, but adds ACT_SALER from the activity table
        ''' and takes REL_TYPE from REL_ID of the activity type table.
        ''' </summary>
        Public Shared Function GetPendingsByExecutivesReportScript() As String
            Try
                Dim tblCompany As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMP")
                Dim tblActivity As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACT")
                Dim tblActType As String = eBOOK.DataLayer.Functions.GetHeaderTableName("ACTM")

                If String.IsNullOrEmpty(tblCompany) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMP"))
                If String.IsNullOrEmpty(tblActivity) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACT"))
                If String.IsNullOrEmpty(tblActType) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "ACTM"))

                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine(String.Format("SELECT {0}.*", "ACT"))
                    .AppendLine(String.Format(",{0}.COMP_NAME AS COMP_NAME", tblCompany))
                    .AppendLine(String.Format(",{0}.ACT_SALER", tblActivity))
                    .AppendLine(String.Format(",{0}.{1} AS REL_TYPE", tblActType, "REL_ID"))
                    .AppendLine("FROM ACT")
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Pending Activities By Executive Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Despite its name, this method runs DDL: it creates the company-contacts view and returns
        ''' the converted result of that execution rather than SQL text.
        ''' </summary>
        Public Shared Function GetCompanyContactsViewScript() As String
            Try
                Dim tblCompanies As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMP")
                Dim tblAddresses As String = eBOOK.DataLayer.Functions.GetHeaderTableName("COM")
                Dim tblDetails As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CNT")
                Dim tblStatus As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMPENT")
                Dim tblCities As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CTI")

                ' All five table codes must resolve; the first empty one stops the method before
                ' the database is queried.
                If String.IsNullOrEmpty(tblCompanies) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMP"))
                If String.IsNullOrEmpty(tblAddresses) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "COM"))
                If String.IsNullOrEmpty(tblDetails) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CNT"))
                If String.IsNullOrEmpty(tblStatus) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMPENT"))
                If String.IsNullOrEmpty(tblCities) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CTI"))

                Dim SqlCheck As New System.Text.StringBuilder
                ' The dictionary query only counts views owned by the connected user (OWNER =
                ' USER) whose name starts with VIEW_, and ROWNUM = 1 caps the scan, so the count
                ' is 0 or 1.
                SqlCheck.AppendLine(String.Format("SELECT count(*) FROM ALL_VIEWS WHERE VIEW_NAME = '{0}'", ViewName))
                SqlCheck.AppendLine("AND OWNER = USER")
                SqlCheck.AppendLine("AND VIEW_NAME LIKE 'VIEW_%'")
                SqlCheck.AppendLine("AND ROWNUM = 1")

                ' The scalar runs on CONFIG.SystemConnectionString, the same connection the CREATE
                ' statement uses below, so both see the same schema owner.
                Dim CheckValue As Integer = CType(SQLDisconectedSchema.ExecuteScalar(SqlCheck.ToString, CONFIG.SystemConnectionString), Integer)
                Dim StrViewExist As String
                ' Worked example: with CheckValue 1 the first line becomes "CREATE OR REPLACE VIEW
                ' VIEW_CMP_CNT AS"; with 0 it becomes "CREATE  VIEW VIEW_CMP_CNT AS", and the
                ' extra space from the empty string does not change the SQL.
                If CheckValue = 1 Then
                    StrViewExist = "OR REPLACE"
                Else
                    StrViewExist = ""
                End If

                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine(String.Format("CREATE {0} VIEW {1} AS", StrViewExist, ViewName))
                    .AppendLine(String.Format("SELECT {0} AS REL_ID, '{1}' AS REL_DES, {2}", "STR_ID", "CMP", "COM_ID"))
                    ' The state column name comes from
                    ' eBOOK.DataLayer.DefaultBooks.State.NameField, so the view takes whatever
                    ' field that book defines.
                    .AppendLine(String.Format(", {0}, {1}, {2}", "ENTY_ID", "RTYPE_ID", eBOOK.DataLayer.DefaultBooks.State.NameField))
                    .AppendLine(String.Format(", COMP_NAME AS {0}, {1} AS CNT_ID, {2}", "COMPANY", "STR_ID", "FAX"))
                    .AppendLine(String.Format(", {0}, {1}", "WWW", "CEL"))
                    .AppendLine(String.Format(", {0}, {1}, {2}", "CNT_NAME", "STATUS_NAME", "CITY_NAME"))
                    .AppendLine(String.Format("FROM {0} ", tblDetails))
                    ' Companies and addresses use INNER JOIN, so a contact row appears only when a
                    ' matching company and a matching address both exist. Status and city use LEFT
                    ' JOIN, which leaves STATUS_NAME or CITY_NAME null when there is no match.
                    .AppendLine(String.Format("INNER JOIN {0} ON {0}.{1} = {2} ", tblCompanies, "ENTY_ID", "STR_ID"))
                    .AppendLine(String.Format("LEFT JOIN {0} ON {0}.{1} = {2} ", tblStatus, "STATUS_ID", "RTYPE_ID"))
                    .AppendLine(String.Format("INNER JOIN {0} ON {0}.{1} = COM_ID ", tblAddresses, "REL_ID"))
                    .AppendLine(String.Format("LEFT JOIN {0} ON {0}.{1} = {2} ", tblCities, "STR_ID", "CTI_ID"))
                    ' Rows without STR_ID are dropped; STR_ID also supplies both REL_ID and CNT_ID
                    ' in the select list.
                    .AppendLine(String.Format("WHERE {0} IS NOT NULL", "STR_ID"))
                End With
                ' The result of ExecuteNonQuery is converted to String with CType, so callers get
                ' that value, not the CREATE statement text.
                Return CType(SQLDisconectedSchema.ExecuteNonQuery(Sql.ToString, CONFIG.SystemConnectionString), String)
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Company Contact View:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Returns all columns of the company table only; the contact and company-contact lookups
        ''' are made just to require that those definitions exist.
        ''' </summary>
        Public Shared Function GetCompaniesAndContactsReportScript() As String
            Try
                Dim tblCompany As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CMP")
                Dim tblContact As String = eBOOK.DataLayer.Functions.GetHeaderTableName("CNT")
                Dim tblCompContact As String = eBOOK.DataLayer.Functions.GetHeaderTableName("COM")

                If String.IsNullOrEmpty(tblCompany) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CMP"))
                If String.IsNullOrEmpty(tblContact) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "CNT"))
                If String.IsNullOrEmpty(tblCompContact) Then Throw New Exception(String.Format("You have to define a bank book for {0}.", "COM"))

                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine("SELECT *")
                    .AppendLine(String.Format("FROM {0}", tblCompany))
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Company Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Reads from the view built by GetCompanyContactsViewScript, ordered by its COMPANY alias.
        ''' No table lookups are needed because the view name is fixed.
        ''' </summary>
        Public Shared Function GetAllCompaniesReportScript() As String
            Try
                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine("SELECT *")
                    .AppendLine(String.Format("FROM {0}", ViewName))
                    .AppendLine(String.Format("ORDER BY {0} ASC", "COMPANY"))
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Company Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Groups rows by SALER_NAME first, then sorts companies alphabetically within each group.
        ''' </summary>
        Public Shared Function GetCompaniesByExecutivesReportScript() As String
            Try
                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine("SELECT *")
                    .AppendLine(String.Format("FROM {0}", ViewName))
                    .AppendLine("ORDER BY SALER_NAME, COMPANY ASC")
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Companies by Executive Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

        ''' <summary>
        ''' Orders by CB_DESCR, then by COMPANY within each group. ASC applies to COMPANY, and
        ''' CB_DESCR uses the default ascending order.
        ''' </summary>
        Public Shared Function GetCompaniesByCoreBusinessReportScript() As String
            Try
                Dim Sql As New System.Text.StringBuilder
                With Sql
                    .AppendLine("SELECT *")
                    .AppendLine(String.Format("FROM {0}", ViewName))
                    .AppendLine("ORDER BY CB_DESCR, COMPANY ASC")
                End With
                Return Sql.ToString
            Catch ex As Exception
                Dim ErrString As String = String.Format("Error Generating Companies by Core Business Report Script:{0}", ex.Message)
                Console.WriteLine(ErrString)
                Throw New Exception(ErrString)
            End Try
        End Function

    End Class

End Namespace
