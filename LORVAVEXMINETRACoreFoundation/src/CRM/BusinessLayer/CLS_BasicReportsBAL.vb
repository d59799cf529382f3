' Makes sure a fixed set of CRM reports exists, plus a company-contacts view step. Each report
' method looks up its report by a constant name through CLS_ReportBAL. Only when the lookup gives
' Nothing or an Id of 0 or less does it build a CLS_ReportInfo, taking the SQL from
' CLS_BasicReportsDAL. It then adds filter questions and saves both through the same
' CLS_ReportBAL. Reports that already exist are left as they are, so running it again creates
' nothing new. VerifyBaseReports runs every step in a fixed order: first the activity reports,
' then the view, then the company reports. Any failure is rethrown as a plain Exception with a
' Spanish message.
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace CRM.BusinessLayer
    Public Class CLS_BasicReportsBAL
#Region " Common Fields "
        ''' <summary>
        ''' These names are the lookup keys. Each Verify method searches by one and saves it as the
        ''' Name, so renaming a constant means the stored report is not found and a second one is
        ''' created.
        ''' </summary>
        Public Const PendingActivitiesReportName As String = "ActividadesPendientes"
        Public Const CompletedActivitiesReportName As String = "ActividadesTerminadas"
        Public Const PendingsByExecutivesReportName As String = "PendientesxEjecutiva"
        Public Const CompaniesAndContactsReportName As String = "EmpresasyContactos"
        Public Const AllCompaniesReportName As String = "TodasEmpresas"
        Public Const CompaniesByExecutivesReportName As String = "EmpresasxEjecutiva"
        Public Const CompaniesByCoreBusinessReportName As String = "EmpresasxGiro"
#End Region

        ''' <summary>
        ''' Returns True only when all eight steps finish. Reports saved before a failing step stay
        ''' saved, because nothing here undoes them.
        ''' </summary>
        Public Shared Function VerifyBaseReports() As Boolean
            Try
                VerifyPendingActivitiesReport()
                VerifyCompletedActivitiesReport()
                VerifyPendingsByExecutivesReport()
                VerifyCompanyContactsView()
                VerifyCompaniesAndContactsReport()
                VerifyAllCompaniesReport()
                VerifyCompaniesByExecutivesReport()
                VerifyCompaniesByCoreBusinessReport()

                Return True
            Catch e As Exception
                ' The new exception keeps only the message text, so the original exception and its
                ' stack are not attached.
                Dim ExceptionText As String = String.Format("Error en el MINETRA al construir los informes iniciales del sistema:{0}", e.Message)
                Console.WriteLine(ExceptionText)
                Throw New Exception(ExceptionText)
            End Try
        End Function


#Region " Reports for activities "
        ''' <summary>
        ''' Returns the id that Report.Save gives for a newly created report, or 0 when the report
        ''' already exists. An existing report is never updated to a newer script here.
        ''' </summary>
        Public Shared Function VerifyPendingActivitiesReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(PendingActivitiesReportName)
            ' An Id of 0 or less is handled the same as a missing report, so the report is created
            ' again.
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = PendingActivitiesReportName
                    .Description = "Relación de actividades pendientes"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    ' The SQL text is fetched only when the report has to be created.
                    .SQLStatement = CLS_BasicReportsDAL.GetPendingActivitiesReportScript
                End With
                ' This report gets two free-text filters: a client "PL" filter and an hours
                ' "Between" filter.
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim ClientQuestion As New CLS_ReportQuestionInfo
                With ClientQuestion
                    .CompareOperator = "PL"
                    .FilterPrompt = "Clientes que contengan"
                    .FilterName = "BuscarCliente"
                    .FieldType = "Texto"
                End With
                Questions.Add(ClientQuestion)
                Dim HoursQuestion As New CLS_ReportQuestionInfo
                With HoursQuestion
                    .CompareOperator = "Between"
                    .FilterPrompt = "Próximas"
                    .FilterName = "HorasProximas"
                    .FieldType = "Texto"
                End With
                Questions.Add(HoursQuestion)
                ' The questions are handed to Save in the order they were added to the list.
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Builds the same report setup as the pending one, but puts an executive help filter
        ''' before the client and hours filters.
        ''' </summary>
        Public Shared Function VerifyCompletedActivitiesReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(CompletedActivitiesReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = CompletedActivitiesReportName
                    .Description = "Relación de actividades terminadas"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetCompletedActivitiesReportScript
                End With
                ' Passwords is used only to get the HelpId for the executive filter.
                Dim Passwords As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PasswordsTable()
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim UserQuestion As New CLS_ReportQuestionInfo
                With UserQuestion
                    .CompareOperator = "Equal"
                    .FilterPrompt = "Ejecutiva"
                    .FilterName = "CRM_CLIENTACTIVITYUser"
                    .FieldType = "Ayuda"
                    ' The help is fetched or created only on this creation path, so it is never
                    ' touched when the report already exists.
                    .HelpId = Passwords.GetOrCreateHelpByInitials()
                End With
                Questions.Add(UserQuestion)
                Dim ClientQuestion As New CLS_ReportQuestionInfo
                With ClientQuestion
                    .CompareOperator = "PL"
                    .FilterPrompt = "Clientes que contengan"
                    .FilterName = "BuscarCliente"
                    .FieldType = "Texto"
                End With
                Questions.Add(ClientQuestion)
                Dim HoursQuestion As New CLS_ReportQuestionInfo
                With HoursQuestion
                    .CompareOperator = "Between"
                    .FilterPrompt = "Próximas"
                    .FilterName = "HorasProximas"
                    .FieldType = "Texto"
                End With
                Questions.Add(HoursQuestion)
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Uses the same three questions, in the same order, as the completed-activities report.
        ''' Only the name, description and script are different.
        ''' </summary>
        Public Shared Function VerifyPendingsByExecutivesReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(PendingsByExecutivesReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = PendingsByExecutivesReportName
                    .Description = "Relación de actividades pendientes por ejecutivo"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetPendingsByExecutivesReportScript
                End With
                Dim Passwords As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PasswordsTable()
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim UserQuestion As New CLS_ReportQuestionInfo
                With UserQuestion
                    .CompareOperator = "Equal"
                    .FilterPrompt = "Ejecutiva"
                    .FilterName = "CRM_CLIENTACTIVITYUser"
                    .FieldType = "Ayuda"
                    .HelpId = Passwords.GetOrCreateHelpByInitials()
                End With
                Questions.Add(UserQuestion)
                Dim ClientQuestion As New CLS_ReportQuestionInfo
                With ClientQuestion
                    .CompareOperator = "PL"
                    .FilterPrompt = "Clientes que contengan"
                    .FilterName = "BuscarCliente"
                    .FieldType = "Texto"
                End With
                Questions.Add(ClientQuestion)
                Dim HoursQuestion As New CLS_ReportQuestionInfo
                With HoursQuestion
                    .CompareOperator = "Between"
                    .FilterPrompt = "Próximas"
                    .FilterName = "HorasProximas"
                    .FieldType = "Texto"
                End With
                Questions.Add(HoursQuestion)
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
#End Region

#Region " Reports for companies "
        ''' <summary>
        ''' This step has no existence check; it converts whatever GetCompanyContactsViewScript
        ''' returns with CInt. A failure here is wrapped once in this method and then wrapped again
        ''' by VerifyBaseReports, so the final message carries both Spanish prefixes.
        ''' </summary>
        Public Shared Function VerifyCompanyContactsView() As Integer
            Try
                Return CInt(CLS_BasicReportsDAL.GetCompanyContactsViewScript())
            Catch e As Exception
                Dim ExceptionText As String = String.Format("Error en el MINETRA al construir la vista de contactos:{0}", e.Message)
                Console.WriteLine(ExceptionText)
                Throw New Exception(ExceptionText)
            End Try
        End Function
        ''' <summary>
        ''' Saved with no filter questions at all.
        ''' </summary>
        Public Shared Function VerifyCompaniesAndContactsReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(CompaniesAndContactsReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = CompaniesAndContactsReportName
                    .Description = "Relación de empresas y sus contactos"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetCompaniesAndContactsReportScript
                End With
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                ' Save gets an empty list, not Nothing.
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Like the companies-and-contacts report, this one has no filter questions.
        ''' </summary>
        Public Shared Function VerifyAllCompaniesReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(AllCompaniesReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = AllCompaniesReportName
                    .Description = "Todas las empresas"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetAllCompaniesReportScript
                End With
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Uses the same executive FilterName as the activity reports. The difference is that its
        ''' help comes from GetOrCreateHelpByName instead of GetOrCreateHelpByInitials.
        ''' </summary>
        Public Shared Function VerifyCompaniesByExecutivesReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(CompaniesByExecutivesReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = CompaniesByExecutivesReportName
                    .Description = "Empresas por ejecutivo"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetCompaniesByExecutivesReportScript
                End With
                Dim Passwords As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PasswordsTable()
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim UserQuestion As New CLS_ReportQuestionInfo
                With UserQuestion
                    .CompareOperator = "Equal"
                    .FilterPrompt = "Ejecutiva"
                    .FilterName = "CRM_CLIENTACTIVITYUser"
                    .FieldType = "Ayuda"
                    ' The help is looked up by name here, not by initials, so the HelpId can point
                    ' to a different help entry than the one the activity reports use.
                    .HelpId = Passwords.GetOrCreateHelpByName()
                End With
                Questions.Add(UserQuestion)
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Its single filter is named "Grupo", and its help comes from CLS_CoreBusiness_BAL instead
        ''' of the passwords table.
        ''' </summary>
        Public Shared Function VerifyCompaniesByCoreBusinessReport() As Integer
            Dim Report As New CLS_ReportBAL
            Dim ReportInfo = Report.GetReport(CompaniesByCoreBusinessReportName)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then 'No existe el informe base
                ReportInfo = New CLS_ReportInfo()
                With ReportInfo
                    .Name = CompaniesByCoreBusinessReportName
                    .Description = "Empresas por actividad"
                    .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                    .SQLStatement = CLS_BasicReportsDAL.GetCompaniesByCoreBusinessReportScript
                End With
                Dim Passwords As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PasswordsTable()
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim GroupQuestion As New CLS_ReportQuestionInfo
                With GroupQuestion
                    .CompareOperator = "Equal"
                    .FilterPrompt = "Grupo"
                    .FilterName = "Grupo"
                    .FieldType = "Ayuda"
                    ' This is called only when the report is missing, so the help is fetched or
                    ' created only on that path.
                    .HelpId = CLS_CoreBusiness_BAL.GetOrCreateHelp()
                End With
                Questions.Add(GroupQuestion)
                Return Report.Save(ReportInfo, Questions)
            End If
            Return 0
        End Function
#End Region
    End Class
End Namespace
