' Defines four dynamic accounting-report definitions for the account book and stores them through
' the report layer. Each GetOrCreate method first builds its SQL. It calls a matching script
' method, which loads a template from resources and puts the caller's four table names in place of
' fixed placeholder tokens. It then loads the report by name, or starts a new one, and fills in
' its metadata and an ordered list of filter questions. Only when ActualizarPorChk is set does it
' save the report and attach a preview image. The attachment must follow the save because it is
' keyed by the Id that Save returns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class CLS_CuentaContableBAL
        Inherits CLS_BaseDefaultBook

        Private objCuentaContableDAL As CLS_CuentaContableDAL

#Region " Reports Fucntions "

        ''' <summary>
        ''' Builds the monthly account-auxiliary report that is filtered by department level. Its
        ''' filter questions are month, year, account, department and summarising level. The same
        ''' method serves both a first install and a refresh: an existing definition with the same
        ''' name is loaded and overwritten, so calling it again updates rather than duplicates the
        ''' report, as long as ActualizarPorChk is set.
        ''' </summary>
        Public Function GetOrCreateAuxiliarMensualDeptoNivelReport(ReportName As String, CuentasTableName As String, _
                                                                   DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As CLS_ReportInfo
            ' The SQL is produced before the lookup, so the stored statement is always replaced
            ' with the current template and table names, even for a report that already exists.
            Dim ReportScript As String = GetAuxiliarMensualDeptoNivelScript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)
            Dim objReportBAL As New CLS_ReportBAL
            Dim ReportObject As CLS_ReportInfo = objReportBAL.GetReport(ReportName)
            ' A missing report and a record with a non-positive Id are both treated as new. The
            ' fresh object then carries whatever Id and ActualizarPorChk defaults CLS_ReportInfo
            ' gives it.
            If ReportObject Is Nothing OrElse ReportObject.Id <= 0 Then
                ReportObject = New CLS_ReportInfo
            End If
            With ReportObject
                .Name = ReportName
                .Description = "Reporte Auxiliar de Cuentas Mensual seleccionando Depto Nivel"
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = ReportScript

                ' Questions go to Save in the order they are added to this list, so changing the
                ' order of these blocks changes the order passed to the report layer.
                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestionObject As New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Mes"
                    .FilterPrompt = "Mes"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    ' The month question takes its list of choices from the month help and is
                    ' mandatory, so the report cannot run without a month.
                    .HelpId = CLS_MesesBAL.GetHelp_Meses()
                    .Obligatorio = True
                    ' Now.Month is read when this method runs, not when the report is run. A
                    ' definition saved in March therefore carries 3 as its default month until it
                    ' is rebuilt.
                    .DefaultValue = Now.Month
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Ano"
                    .FilterPrompt = "Cve_Ano para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                    ' Like the month, the default year is taken from the clock at the time the
                    ' definition is built.
                    .DefaultValue = Now.Year
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Cuenta"
                    .FilterPrompt = "Cve_Cuenta Para Consulta"
                    ' The account is a lookup-text field rather than a list. It is optional in
                    ' this report, so leaving it empty does not block execution.
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eLookupText
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = GetHelp_Cuenta()
                    ' The account question is optional here and in the multi-year report, but
                    ' mandatory in both annual department reports.
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestionObject)
                Dim objDepartamentoBal As New CLS_DepartamentoBAL
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Depto"
                    .FilterPrompt = "Cve_Depto para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    ' The department choices come from the level-8 department help. The question
                    ' is optional.
                    .HelpId = objDepartamentoBal.GetHelp_DepartamentoNivel8()
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    ' The summarising-level question sets no HelpId and no Obligatorio, so those
                    ' keep the defaults of CLS_ReportQuestionInfo. Only the default level of 8 is
                    ' given.
                    .FilterName = "Nivel_Para_Resumir"
                    .FilterPrompt = "Nivel_Para_Resumir"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .DefaultValue = 8
                End With
                ReportQuestions.Add(ReportQuestionObject)

                ' Nothing is written when ActualizarPorChk is false. The question list built above
                ' is then discarded, and the returned object keeps the Id it was loaded with.
                If .ActualizarPorChk Then
                    ' Save's return value is written back to Id. The attachment step below reads
                    ' ReportObject.Id, so for a newly created report this assignment is what links
                    ' the image to the stored record.
                    .Id = objReportBAL.Save(ReportObject, ReportQuestions)
                End If
            End With
            ' The same flag is checked again outside the With block. The image is refreshed only
            ' for reports that were just saved, never for ones that were merely loaded.
            If ReportObject.ActualizarPorChk Then
                ' The preview image is stored in the application resources as raw bytes.
                Dim reportImage As Byte() = My.Resources.reporte_auxiliar_mensual_depto_nivel
                Dim objFileAttachBAL As New CLS_FileAttach
                ' The attachment is looked up by the report entity name plus the report Id. Each
                ' report therefore has at most the one attachment this code manages.
                Dim objFileAttachInfo As CLS_FileAttachInfo = objFileAttachBAL.GetFileAttach(CLS_ReportInfo.EntitySecName, ReportObject.Id, False)
                ' An existing attachment is reused so its data is overwritten in place. Otherwise
                ' a new one is linked to the report through ProgramSec and IdSec.
                If objFileAttachInfo Is Nothing OrElse objFileAttachInfo.Id <= 0 Then
                    objFileAttachInfo = New CLS_FileAttachInfo With {.ProgramSec = CLS_ReportInfo.EntitySecName, .IdSec = ReportObject.Id}
                End If
                ' The attach date is reset on every refresh, so it records the last rebuild rather
                ' than the first install.
                objFileAttachInfo.AttachDate = Now
                ' The three department-based reports all store their preview under this same
                ' generic file name. Only the multi-year report uses a distinct one.
                objFileAttachInfo.FileName = "reporte_dinamico_preview.png"
                objFileAttachInfo.FileData = reportImage
                objFileAttachBAL.Save(objFileAttachInfo)
            End If
            ' The object is returned whether or not it was saved, so callers get the definition as
            ' built even when nothing was persisted.
            Return ReportObject
        End Function
        ''' <summary>
        ''' AuxiliarMensualDeptoNivel
        ''' </summary>
        Public Function GetAuxiliarMensualDeptoNivelScript(CuentasTableName As String, _
                                                DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As String
            ' Each placeholder is replaced with ordinal, case-sensitive String.Replace, which
            ' swaps every occurrence. For example, "#Saldos" becomes "SaldosEmpresa" everywhere in
            ' the template. A Nothing table name removes the token entirely, leaving the SQL
            ' without that table. The four tokens do not overlap, so the order of the replacements
            ' does not change the result.
            Dim Script As String = My.Resources.rpt_DefaultBooks_AuxMensual_DeptoNivel
            Script = Script.Replace("#CatalogoCuentas", CuentasTableName)
            Script = Script.Replace("#CatalogoDeptos", DeptosTableName)
            Script = Script.Replace("#Saldos", SaldosTableName)
            Script = Script.Replace("#Polizas", PolizasTableName)
            Return Script
        End Function

        ''' <summary>
        ''' Builds the annual auxiliary report by department. Compared with the monthly report it
        ''' has no month and no summarising-level question, the account is mandatory, and the year
        ''' question is tied to an environment variable instead of a default year.
        ''' </summary>
        Public Function GetOrCreateAuxiliarAnualDeptoReport(ReportName As String, CuentasTableName As String, _
                                                            DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As CLS_ReportInfo
            ' The SQL comes from the annual department template, which is filled in the same way
            ' as the other templates.
            Dim ReportScript As String = GetAuxiliarAnualDeptoScript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)
            Dim objReportBAL As New CLS_ReportBAL
            Dim ReportObject As CLS_ReportInfo = objReportBAL.GetReport(ReportName)
            If ReportObject Is Nothing OrElse ReportObject.Id <= 0 Then
                ReportObject = New CLS_ReportInfo
            End If
            With ReportObject
                .Name = ReportName
                .Description = "Reporte anual de Auxiliar de Cuentas"
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = ReportScript

                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestionObject As New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Ano"
                    .FilterPrompt = "Cve_Ano para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                    .EnvironmentVariable = 9    '' Only need to generate a record with the EnvironmentVariable for aplication Anio Selected
                End With
                ' Unlike the other year questions, this one sets no DefaultValue and relies on the
                ' EnvironmentVariable setting.
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Cuenta"
                    .FilterPrompt = "Cve_Cuenta Para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eLookupText
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = GetHelp_Cuenta()
                    ' The account is required for this report, so it cannot run across all
                    ' accounts at once.
                    .Obligatorio = True
                End With
                ReportQuestions.Add(ReportQuestionObject)
                Dim objDepartamentoBal As New CLS_DepartamentoBAL
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Depto"
                    .FilterPrompt = "Cve_Depto para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = objDepartamentoBal.GetHelp_DepartamentoNivel8()
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestionObject)

                ' The save is gated by ActualizarPorChk exactly as in the monthly report.
                If .ActualizarPorChk Then
                    .Id = objReportBAL.Save(ReportObject, ReportQuestions)
                End If
            End With
            If ReportObject.ActualizarPorChk Then
                ' The preview image differs per report, but the attachment steps that follow are
                ' the same as in the other report builders.
                Dim reportImage As Byte() = My.Resources.reporte_auxiliar_anual_depto
                Dim objFileAttachBAL As New CLS_FileAttach
                Dim objFileAttachInfo As CLS_FileAttachInfo = objFileAttachBAL.GetFileAttach(CLS_ReportInfo.EntitySecName, ReportObject.Id, False)
                If objFileAttachInfo Is Nothing OrElse objFileAttachInfo.Id <= 0 Then
                    objFileAttachInfo = New CLS_FileAttachInfo With {.ProgramSec = CLS_ReportInfo.EntitySecName, .IdSec = ReportObject.Id}
                End If
                objFileAttachInfo.AttachDate = Now
                objFileAttachInfo.FileName = "reporte_dinamico_preview.png"
                objFileAttachInfo.FileData = reportImage
                objFileAttachBAL.Save(objFileAttachInfo)
            End If
            Return ReportObject
        End Function
        ''' <summary>
        ''' Uses the same four placeholder tokens as the other script builders. Any template used
        ''' here has to spell them exactly this way for the substitution to happen.
        ''' </summary>
        Public Function GetAuxiliarAnualDeptoScript(CuentasTableName As String, _
                                                DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As String
            Dim Script As String = My.Resources.rpt_DefaultBooks_AuxAnual_Depto
            Script = Script.Replace("#CatalogoCuentas", CuentasTableName)
            Script = Script.Replace("#CatalogoDeptos", DeptosTableName)
            Script = Script.Replace("#Saldos", SaldosTableName)
            Script = Script.Replace("#Polizas", PolizasTableName)
            Return Script
        End Function

        ''' <summary>
        ''' Builds the annual auxiliary report with department and summarising level. Its questions
        ''' are the annual department set plus the level question, and the year defaults to the
        ''' current calendar year.
        ''' </summary>
        Public Function GetOrCreateAuxiliarAnualDeptoNivelReport(ReportName As String, CuentasTableName As String, _
                                                                 DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As CLS_ReportInfo
            Dim ReportScript As String = GetAuxiliarAnualDeptoNivelScript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)
            Dim objReportBAL As New CLS_ReportBAL
            Dim ReportObject As CLS_ReportInfo = objReportBAL.GetReport(ReportName)
            If ReportObject Is Nothing OrElse ReportObject.Id <= 0 Then
                ReportObject = New CLS_ReportInfo
            End If
            With ReportObject
                .Name = ReportName
                .Description = "Reporte Anual de Auxiliar de Cuentas seleccionando Depto Nivel"
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = ReportScript

                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestionObject As New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Ano"
                    .FilterPrompt = "Cve_Ano para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                    ' The default year is fixed when the definition is built, in the same way as
                    ' in the monthly report.
                    .DefaultValue = Now.Year
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Cuenta"
                    .FilterPrompt = "Cve_Cuenta Para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eLookupText
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = GetHelp_Cuenta()
                    ' As in the other annual department report, the account is mandatory.
                    .Obligatorio = True
                End With
                ReportQuestions.Add(ReportQuestionObject)
                Dim objDepartamentoBal As New CLS_DepartamentoBAL
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Depto"
                    .FilterPrompt = "Cve_Depto para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = objDepartamentoBal.GetHelp_DepartamentoNivel8()
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Nivel_Para_Resumir"
                    .FilterPrompt = "Nivel_Para_Resumir"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    ' The level defaults to 8, the same default as in the other reports that ask
                    ' for a summarising level.
                    .DefaultValue = 8
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ' The questions are saved only when ActualizarPorChk is set.
                If .ActualizarPorChk Then
                    .Id = objReportBAL.Save(ReportObject, ReportQuestions)
                End If
            End With
            If ReportObject.ActualizarPorChk Then
                ' This report uses its own preview resource but stores it under the shared generic
                ' file name below.
                Dim reportImage As Byte() = My.Resources.reporte_auxiliar_anual_depto_nivel
                Dim objFileAttachBAL As New CLS_FileAttach
                Dim objFileAttachInfo As CLS_FileAttachInfo = objFileAttachBAL.GetFileAttach(CLS_ReportInfo.EntitySecName, ReportObject.Id, False)
                If objFileAttachInfo Is Nothing OrElse objFileAttachInfo.Id <= 0 Then
                    objFileAttachInfo = New CLS_FileAttachInfo With {.ProgramSec = CLS_ReportInfo.EntitySecName, .IdSec = ReportObject.Id}
                End If
                objFileAttachInfo.AttachDate = Now
                objFileAttachInfo.FileName = "reporte_dinamico_preview.png"
                objFileAttachInfo.FileData = reportImage
                objFileAttachBAL.Save(objFileAttachInfo)
            End If
            Return ReportObject
        End Function
        ''' <summary>
        ''' Fills the annual department-level template with the same four table names.
        ''' </summary>
        Public Function GetAuxiliarAnualDeptoNivelScript(CuentasTableName As String, _
                                                     DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As String
            Dim Script As String = My.Resources.rpt_DefaultBooks_AuxAnual_DeptoNivel
            Script = Script.Replace("#CatalogoCuentas", CuentasTableName)
            Script = Script.Replace("#CatalogoDeptos", DeptosTableName)
            Script = Script.Replace("#Saldos", SaldosTableName)
            Script = Script.Replace("#Polizas", PolizasTableName)
            Return Script
        End Function
        ''' <summary>
        ''' Fills the multi-year account-auxiliary template. The department catalog name is
        ''' substituted even though the report built from it asks no department question, so the
        ''' template may still refer to that table.
        ''' </summary>
        Public Function GetAuxiliarDeCuentasAniosSccript(CuentasTableName As String, _
                                                     DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As String
            Dim Script As String = My.Resources.rpt_DefaultBooks_AuxiliarDeCuentasAnios
            Script = Script.Replace("#CatalogoCuentas", CuentasTableName)
            Script = Script.Replace("#CatalogoDeptos", DeptosTableName)
            Script = Script.Replace("#Saldos", SaldosTableName)
            Script = Script.Replace("#Polizas", PolizasTableName)
            Return Script
        End Function

        ''' <summary>
        ''' Builds the multi-year account-auxiliary report. Its questions are year, optional account
        ''' and summarising level, with no department filter and no month. Save and attachment
        ''' follow the same flag-gated order as the other builders.
        ''' </summary>
        Public Function GetOrCreateAuxiliarAnualReport(ReportName As String, CuentasTableName As String, _
                                                            DeptosTableName As String, SaldosTableName As String, PolizasTableName As String) As CLS_ReportInfo
            Dim ReportScript As String = GetAuxiliarDeCuentasAniosSccript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)
            Dim objReportBAL As New CLS_ReportBAL
            Dim ReportObject As CLS_ReportInfo = objReportBAL.GetReport(ReportName)
            If ReportObject Is Nothing OrElse ReportObject.Id <= 0 Then
                ReportObject = New CLS_ReportInfo
            End If
            With ReportObject
                .Name = ReportName
                .Description = "Reporte de Auxiliar de Cuentas entre 2 Anios"
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = ReportScript

                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestionObject As New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Ano"
                    .FilterPrompt = "Cve_Ano para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = CLS_AniosBAL.GetHelp_Anios()
                    .Obligatorio = True
                    ' The year question works like the one in the annual department report: it has
                    ' no default and uses the environment variable.
                    .EnvironmentVariable = 9    '' Only need to generate a record with the EnvironmentVariable for aplication Anio Selected
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Cve_Cuenta"
                    .FilterPrompt = "Cve_Cuenta Para Consulta"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eLookupText
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    .HelpId = GetHelp_Cuenta()
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestionObject)
                ReportQuestionObject = New CLS_ReportQuestionInfo
                With ReportQuestionObject
                    .FilterName = "Nivel_Para_Resumir"
                    .FilterPrompt = "Nivel_Para_Resumir"
                    .FieldType = CLS_ReportQuestionInfo.eFieldType.eList
                    .CompareOperator = CLS_ReportQuestionInfo.eCompareOperator.cEqual
                    ' The summarising level defaults to 8, matching the other level-based reports.
                    .DefaultValue = 8
                End With
                ReportQuestions.Add(ReportQuestionObject)

                ' The save is gated by ActualizarPorChk, as in every other builder.
                If .ActualizarPorChk Then
                    .Id = objReportBAL.Save(ReportObject, ReportQuestions)
                End If
            End With
            If ReportObject.ActualizarPorChk Then
                Dim reportImage As Byte() = My.Resources.reporte_auxiliar_rango_anios
                Dim objFileAttachBAL As New CLS_FileAttach
                Dim objFileAttachInfo As CLS_FileAttachInfo = objFileAttachBAL.GetFileAttach(CLS_ReportInfo.EntitySecName, ReportObject.Id, False)
                If objFileAttachInfo Is Nothing OrElse objFileAttachInfo.Id <= 0 Then
                    objFileAttachInfo = New CLS_FileAttachInfo With {.ProgramSec = CLS_ReportInfo.EntitySecName, .IdSec = ReportObject.Id}
                End If
                objFileAttachInfo.AttachDate = Now
                ' This is the only builder that names the attachment after its own image rather
                ' than the shared preview name.
                objFileAttachInfo.FileName = "reporte_auxiliar_rango_anios.png"
                objFileAttachInfo.FileData = reportImage
                objFileAttachBAL.Save(objFileAttachInfo)
            End If
            Return ReportObject
        End Function

#End Region

#Region " Funciones privadas "

        ''' <summary>
        ''' Resolves a header table name in three lookups: the catalog configuration by IdCatalogo,
        ''' then its tree-structure configuration by IdTreeConfig, then the book by BookId, whose
        ''' HeaderTableName is returned. The objects created with New at declaration are replaced by
        ''' the lookup results. If a lookup returns Nothing, the next property access throws a
        ''' NullReferenceException.
        ''' </summary>
        Private Function GetHeaderTableName(ByVal IdCatalogo As Integer) As String
            Dim objBookBAL As New CLS_Book
            Dim objBookInfo As New CLS_BookInfo
            Dim objCatalogoConfigBAL As New BusinessLayer.InternalBooks.CLS_CatalogoConfigBAL
            Dim objCatalogoConfigInfo As New EntityObjects.InternalBooks.CLS_CatalogoConfigInfo
            Dim objCatalogoTreeStuctCfgBAL As New BusinessLayer.InternalBooks.CLS_BookTreeStructCfg
            Dim objCatalogoTreeStuctCfgInfo As New EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
            objCatalogoConfigInfo = objCatalogoConfigBAL.GetEntityObject(IdCatalogo)
            objCatalogoTreeStuctCfgInfo = objCatalogoTreeStuctCfgBAL.GetEntityObject(objCatalogoConfigInfo.IdTreeConfig)
            objBookInfo = objBookBAL.GetBook(objCatalogoTreeStuctCfgInfo.BookId)
            Dim Result As String = objBookInfo.HeaderTableName
            Return Result
        End Function
#End Region

#Region " Propiedades "

        ''' <summary>
        ''' A fixed identifier this book supplies to CLS_BaseDefaultBook in place of the abstract
        ''' member.
        ''' </summary>
        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return "CuentaContable"
            End Get
        End Property

#End Region

#Region " Funciones publicas heredadas "

        ''' <summary>
        ''' Overrides the base help-field check, wrapping its body so that any exception is reported
        ''' in a uniform way.
        ''' </summary>
        Public Overrides Sub VerifyHelpinFields()

            Try

            Catch ex As Exception
                ' The failure is written to the console with a Spanish prefix. It is then raised
                ' again as a plain Exception that carries only the message text, without the
                ' original exception as its inner exception.
                Dim msg As String = String.Format("Error al cargar Ayudas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

#End Region

    End Class

End Namespace
