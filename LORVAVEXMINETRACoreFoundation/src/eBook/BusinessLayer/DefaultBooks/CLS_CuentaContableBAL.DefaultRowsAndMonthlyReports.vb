' Seeds two books with fixed starting rows, and registers two monthly SQL reports with their
' filter questions and a stored file. InsertaRegistrosDefault and InsertaRegistrosDefaultFlujo
' each open a book dataset, add hard-coded rows only when its header table is empty, and send them
' with a single Update call; the first then also saves an account catalog. AyudaCampo_TipoDeCuenta
' attaches a help list to the field whose key the first seeder fills with the values 1 to 6. The
' two GetOrCreate methods fill a script template with four table names through the matching script
' method, load or create a report by name, and build its questions. They save the report, and
' after it a file attachment keyed by the saved report Id, only while ActualizarPorChk is set.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class CLS_CuentaContableBAL
        Inherits CLS_BaseDefaultBook

        Private a As CLS_CuentaContableDAL

        ''' <summary>
        ''' Adds 25 fixed header rows to the book and then saves the account catalog, but only on a
        ''' book whose header table has no rows yet, so repeated calls do not duplicate data. Any
        ''' exception is rethrown to the caller.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()

            Try

                ' The first key names the same book that AyudaCampo_TipoDeCuenta looks up, and the
                ' second argument is shared with InsertaRegistrosDefaultFlujo.
                Dim ds As New CLS_BookDataset(p.a(1344448684), p.a(1344443982))
                ' If the dataset exposes no header table, the method returns without doing
                ' anything, including the catalog step.
                If ds.HeaderTable IsNot Nothing Then
                    ' Seeding is all-or-nothing: a second call finds 25 rows, Count is not 0, and
                    ' neither the rows nor the catalog are written again.
                    If ds.HeaderTable.Rows.Count = 0 Then
                        ' Each row sets the same four columns: two text values looked up by key
                        ' and two small integers.
                        Dim row As DataRow = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452811)
                        row(p.a(1344428044)) = p.a(1344452824)
                        ' This column key is the FieldName that AyudaCampo_TipoDeCuenta binds its
                        ' help to. Across the 25 rows its value runs 1 for rows 1–10, 2 for rows
                        ' 11–16, 3 for row 17, 4 for rows 18–23, 5 for row 24 and 6 for row 25.
                        row(p.a(1344448990)) = 1
                        ' This second number takes only the values 1, 2, 3, 4 and 8 across all
                        ' rows, and it does not follow the row order.
                        row(p.a(1344448943)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452821)
                        row(p.a(1344428044)) = p.a(1344454271)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 2

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452794)
                        row(p.a(1344428044)) = p.a(1344452747)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 3

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452760)
                        row(p.a(1344428044)) = p.a(1344454229)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 8
                        ' This fourth row is the only one in this method that fills this extra
                        ' column; every other row leaves it at the column default.
                        row(p.a(1344448927)) = p.a(1344422762)

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452713)
                        row(p.a(1344428044)) = p.a(1344452734)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 3

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452681)
                        row(p.a(1344428044)) = p.a(1344452702)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452645)
                        row(p.a(1344428044)) = p.a(1344452618)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452625)
                        row(p.a(1344428044)) = p.a(1344453094)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453070)
                        row(p.a(1344428044)) = p.a(1344453087)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 3

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453028)
                        row(p.a(1344428044)) = p.a(1344453045)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        ' From here the first integer changes to 2, which starts the second group
                        ' of six rows.
                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453015)
                        row(p.a(1344428044)) = p.a(1344452964)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452977)
                        row(p.a(1344428044)) = p.a(1344452934)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 2

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452910)
                        row(p.a(1344428044)) = p.a(1344452927)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344452868)
                        row(p.a(1344428044)) = p.a(1344452885)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453348)
                        row(p.a(1344428044)) = p.a(1344454566)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453365)
                        row(p.a(1344428044)) = p.a(1344453338)
                        row(p.a(1344448990)) = 2
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        ' The single row with first integer 3.
                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453332)
                        row(p.a(1344428044)) = p.a(1344453285)
                        row(p.a(1344448990)) = 3
                        row(p.a(1344448943)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        ' Rows 18–23 carry first integer 4. This row's description key is also
                        ' used by the second row of InsertaRegistrosDefaultFlujo.
                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453303)
                        row(p.a(1344428044)) = p.a(1344453252)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453271)
                        row(p.a(1344428044)) = p.a(1344453220)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453211)
                        row(p.a(1344428044)) = p.a(1344453160)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453172)
                        row(p.a(1344428044)) = p.a(1344453125)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453610)
                        row(p.a(1344428044)) = p.a(1344453627)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453599)
                        row(p.a(1344428044)) = p.a(1344453548)
                        row(p.a(1344448990)) = 4
                        row(p.a(1344448943)) = 8

                        ds.HeaderTable.Rows.Add(row)

                        ' Rows 24 and 25 are the only rows with values 5 and 6 in the first
                        ' integer column.
                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453517)
                        row(p.a(1344428044)) = p.a(1344453522)
                        row(p.a(1344448990)) = 5
                        row(p.a(1344448943)) = 1


                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453487)
                        ' The same description key is reused by the fourth row of
                        ' InsertaRegistrosDefaultFlujo.
                        row(p.a(1344428044)) = p.a(1344453945)
                        row(p.a(1344448990)) = 6
                        row(p.a(1344448943)) = 1


                        ds.HeaderTable.Rows.Add(row)

                        ' Update runs once, after all 25 rows are in the table, so the catalog
                        ' step below only starts after the header rows have been passed to Update.
                        ds.Update()

                        ' The catalog work runs on a separate new instance rather than on Me.
                        Dim cuentasBAL As New CLS_CuentaContableBAL

                        Dim dsCta As CLS_BookDataset = cuentasBAL.EstructuraCatalago()
                        ' The structure returned by EstructuraCatalago is passed unchanged to
                        ' SaveCatalogo. This runs only on the same first-time path as the header
                        ' seeding.
                        cuentasBAL.SaveCatalogo(dsCta)
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Links the help list from CLS_TiposDeCuentaBAL to one template field of the book seeded
        ''' by InsertaRegistrosDefault.
        ''' </summary>
        Public Sub AyudaCampo_TipoDeCuenta()
            Dim bal As New CLS_TiposDeCuentaBAL
            ' The help Id and the book info are fetched before the Try block, so errors from them
            ' reach the caller directly rather than through the rethrow.
            Dim helpId As Integer = bal.GetHelp_TipoDeCuenta()

            Dim lBook As New CLS_Book
            ' Only the book's TemplateId is used, to narrow the field search below.
            Dim lBookInfo As CLS_BookInfo = lBook.GetBook(p.a(1344448684))
            Dim fld As New CLS_Template_Fields
            Dim lcol As CLS_Template_Field_Collection

            Try
                ' The search object is a filter by example: field name, section type "E" and
                ' template Id together select the field.
                fld.FieldName = p.a(1344448990)
                fld.SectionType = "E"c
                fld.TemplateId = lBookInfo.TemplateId

                ' FindBy can return Nothing or an empty collection, and both cases are handled by
                ' the check below.
                lcol = CLS_Template_Fields.FindBy(fld)

                ' When no field matches, the method ends quietly without saving anything.
                If lcol IsNot Nothing AndAlso lcol.Count > 0 Then
                    ' Only the first match is updated; any further matches in the collection keep
                    ' their current HelpId.
                    fld = lcol.Item(0)
                    fld.HelpId = helpId
                    fld.Save()
                End If

            Catch ex As Exception
                Throw ex

            End Try
        End Sub

        ''' <summary>
        ''' Adds five fixed header rows to a second book under the same empty-table rule as
        ''' InsertaRegistrosDefault, without any catalog step afterward.
        ''' </summary>
        Public Sub InsertaRegistrosDefaultFlujo()

            Try

                ' Different book key from InsertaRegistrosDefault, same second constructor
                ' argument.
                Dim ds As New CLS_BookDataset(p.a(1344447925), p.a(1344443982))
                If ds.HeaderTable IsNot Nothing Then
                    If ds.HeaderTable.Rows.Count = 0 Then
                        ' The first integer column is 1 on all five rows; the second one takes 1,
                        ' 2, 8, 2, 8 in order.
                        Dim row As DataRow = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453500)
                        row(p.a(1344428044)) = p.a(1344453448)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453456)
                        ' This description key is also used by row 18 of InsertaRegistrosDefault.
                        row(p.a(1344428044)) = p.a(1344453252)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 2
                        ' This extra column is set on rows 2–5 (values 1, 2, 1, 4); the first row
                        ' leaves it at the column default.
                        row(p.a(1344449275)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453423)
                        row(p.a(1344428044)) = p.a(1344453434)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 8
                        row(p.a(1344449275)) = 2

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453387)
                        row(p.a(1344428044)) = p.a(1344453945)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 2
                        row(p.a(1344449275)) = 1

                        ds.HeaderTable.Rows.Add(row)

                        row = ds.HeaderTable.NewRow()
                        row(p.a(1344448603)) = p.a(1344453382)
                        row(p.a(1344428044)) = p.a(1344453405)
                        row(p.a(1344448990)) = 1
                        row(p.a(1344448943)) = 8
                        row(p.a(1344449275)) = 4

                        ds.HeaderTable.Rows.Add(row)

                        ' All five rows are passed to a single Update call.
                        ds.Update()


                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Builds the SQL text for the monthly report by taking the template from m.ea and
        ''' replacing four tokens, in turn, with the caller's table names.
        ''' </summary>
        Public Function GetAuxiliarDecuentasMensualScript(ByVal CuentasTableName As String, ByVal DeptosTableName As String, ByVal SaldosTableName As String, ByVal PolizasTableName As String) As String
            Dim lScript As String
            lScript = m.ea()
            ' String.Replace swaps every occurrence of the token, and the match is case-sensitive.
            ' The four replacements run in sequence, so a table name that itself contains a later
            ' token would be altered by the following Replace.
            lScript = lScript.Replace(p.a(1344451820), CuentasTableName)

            lScript = lScript.Replace(p.a(1344451831), DeptosTableName)

            lScript = lScript.Replace(p.a(1344451792), SaldosTableName)

            lScript = lScript.Replace(p.a(1344451746), PolizasTableName)


            Return lScript
        End Function

        ''' <summary>
        ''' Returns the named report, creating or updating it with the monthly script, four filter
        ''' questions and a file attachment. Nothing is persisted unless ActualizarPorChk is true on
        ''' the report info.
        ''' </summary>
        Public Function GetOrCreateAuxiliarMensualReport(ByVal ReportName As String, ByVal CuentasTableName As String, ByVal DeptosTableName As String, ByVal SaldosTableName As String, ByVal PolizasTableName As String) As CLS_ReportInfo
            Dim lScript As String
            ' The script is rebuilt on every call, so an existing report gets its SQL text
            ' replaced with one built from the current table names.
            lScript = GetAuxiliarDecuentasMensualScript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)

            Dim bal As New CLS_ReportBAL
            Dim nfo As CLS_ReportInfo = bal.GetReport(ReportName)
            ' A missing report or one with Id 0 or below is treated as new; otherwise the loaded
            ' object is modified in place.
            If nfo Is Nothing OrElse nfo.Id <= 0 Then
                nfo = New CLS_ReportInfo
            End If

            ' Name, description, type and SQL are overwritten whether the report is new or
            ' existing.
            With nfo
                .Name = ReportName
                .Description = p.a(1344451773)
                .ReportType = CLS_ReportInfo.eReportType.SQLQuery
                .SQLStatement = lScript
            End With

            Dim questions As New List(Of CLS_ReportQuestionInfo)

            ' The question list is rebuilt from scratch each call. Month and year are mandatory
            ' and tied to environment variables; the account filter is optional.
            Dim nq As New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451728)
                .FilterPrompt = p.a(1344451695)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                .HelpId = CLS_MesesBAL.GetHelp_Meses()
                .Obligatorio = True
                .EnvironmentVariable = LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable.MesProcesoSinf
            End With
            questions.Add(nq)


            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451685)
                .FilterPrompt = p.a(1344466978)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                .HelpId = CLS_AniosBAL.GetHelp_Anios()
                .Obligatorio = True
                .EnvironmentVariable = LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable.AnioProcesoSinf
            End With
            questions.Add(nq)

            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451697)
                .FilterPrompt = p.a(1344451651)
                ' The account question uses a different field type key from the month, year and
                ' fourth questions.
                .FieldType = p.a(1344424361)
                .CompareOperator = p.a(1344424432)
                .HelpId = GetHelp_Cuenta()
                .Obligatorio = False
            End With
            questions.Add(nq)

            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451676)
                .FilterPrompt = p.a(1344451625)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                ' The fourth question has no help list or Obligatorio flag set here; it starts
                ' from the TotalesGenerales option, stored as its integer value.
                .DefaultValue = CInt(CLS_AuxiliarMensualConDeptoBAL.eFiltroOpcion.TotalesGenerales)
            End With
            questions.Add(nq)

            With nfo
                ' The returned Id replaces nfo.Id, so a new report gets its Id here. When the flag
                ' is false, the questions built above are discarded and the changes stay in memory
                ' only.
                If .ActualizarPorChk Then
                    .Id = bal.Save(nfo, questions)
                End If
            End With


            ' The attachment is handled after Save because it is keyed by nfo.Id, which is only
            ' final once Save has returned.
            If nfo.ActualizarPorChk Then
                Dim logoB() As Byte = m.n()
                Dim aFileBAL As New CLS_FileAttach
                ' Attachments are looked up by a fixed program key plus the report Id, so each
                ' report has at most the one attachment this code finds and updates.
                Dim nAtt As CLS_FileAttachInfo = aFileBAL.GetFileAttach(p.a(1344451639), nfo.Id, False)
                ' Same new-or-existing rule as for the report: a missing attachment or one with Id
                ' 0 or below gets a new object bound to the program key and report Id.
                If nAtt Is Nothing OrElse nAtt.Id <= 0 Then
                    nAtt = New CLS_FileAttachInfo
                    nAtt.ProgramSec = p.a(1344451639)
                    nAtt.IdSec = nfo.Id
                End If

                ' On an existing attachment, the date, file name and bytes are all overwritten on
                ' each refresh.
                nAtt.AttachDate = Now()
                nAtt.FileName = p.a(1344413800)
                nAtt.FileData = logoB

                aFileBAL.Save(nAtt)

            End If

            ' Returned even when nothing was saved, so callers see the in-memory values, including
            ' an Id of 0 or below for a new report.
            Return nfo

        End Function


        ''' <summary>
        ''' The department variant of the monthly report. Its description, script, attached bytes
        ''' and file name all differ, and its fourth question filters by department instead of the
        ''' totals option.
        ''' </summary>
        Public Function GetOrCreateAuxiliarMensualDeptoReport(ByVal ReportName As String, ByVal CuentasTableName As String, ByVal DeptosTableName As String, ByVal SaldosTableName As String, ByVal PolizasTableName As String) As CLS_ReportInfo
            Dim lScript As String
            ' The script comes from GetAuxiliarMensualDeptoScript, which fills the same four
            ' tokens into a different template.
            lScript = GetAuxiliarMensualDeptoScript(CuentasTableName, DeptosTableName, SaldosTableName, PolizasTableName)

            Dim bal As New CLS_ReportBAL
            Dim nfo As CLS_ReportInfo = bal.GetReport(ReportName)
            If nfo Is Nothing OrElse nfo.Id <= 0 Then
                nfo = New CLS_ReportInfo
            End If

            With nfo
                .Name = ReportName
                .Description = p.a(1344451609)
                .ReportType = CLS_ReportInfo.eReportType.SQLQuery
                .SQLStatement = lScript
            End With

            Dim questions As New List(Of CLS_ReportQuestionInfo)

            Dim nq As New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451728)
                .FilterPrompt = p.a(1344451695)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                .HelpId = CLS_MesesBAL.GetHelp_Meses()
                .Obligatorio = True
                ' Instead of an environment variable, month and year default to the system clock
                ' at the time this method runs; for example, a run in month 7 stores 7 as the
                ' default month.
                .DefaultValue = Now.Month()
            End With
            questions.Add(nq)


            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451685)
                .FilterPrompt = p.a(1344466978)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                .HelpId = CLS_AniosBAL.GetHelp_Anios()
                .Obligatorio = True
                .DefaultValue = Now.Year()
            End With
            questions.Add(nq)

            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344451697)
                .FilterPrompt = p.a(1344451651)
                .FieldType = p.a(1344424361)
                .CompareOperator = p.a(1344424432)
                .HelpId = GetHelp_Cuenta()
                .Obligatorio = False
            End With
            questions.Add(nq)

            ' The department question is optional and takes its help list from
            ' GetHelp_DepartamentoNivel8.
            Dim deptoBal As New CLS_DepartamentoBAL
            nq = New CLS_ReportQuestionInfo
            With nq
                .FilterName = p.a(1344452042)
                .FilterPrompt = p.a(1344452039)
                .FieldType = p.a(1344421894)
                .CompareOperator = p.a(1344424432)
                .HelpId = deptoBal.GetHelp_DepartamentoNivel8()
                .Obligatorio = False
            End With
            questions.Add(nq)


            With nfo
                ' Same rule as the monthly report: the report and its questions are saved only
                ' when ActualizarPorChk is true.
                If .ActualizarPorChk Then
                    .Id = bal.Save(nfo, questions)
                End If
            End With


            If nfo.ActualizarPorChk Then
                ' The bytes come from m.p here rather than m.n.
                Dim logoB() As Byte = m.p()
                Dim aFileBAL As New CLS_FileAttach
                ' The same program key as the monthly report is used, so the two reports'
                ' attachments are told apart only by report Id.
                Dim nAtt As CLS_FileAttachInfo = aFileBAL.GetFileAttach(p.a(1344451639), nfo.Id, False)
                If nAtt Is Nothing OrElse nAtt.Id <= 0 Then
                    nAtt = New CLS_FileAttachInfo
                    nAtt.ProgramSec = p.a(1344451639)
                    nAtt.IdSec = nfo.Id
                End If

                nAtt.AttachDate = Now()
                nAtt.FileName = p.a(1344452010)
                nAtt.FileData = logoB

                aFileBAL.Save(nAtt)

            End If

            Return nfo

        End Function

        ''' <summary>
        ''' Same token replacement as GetAuxiliarDecuentasMensualScript, applied to the template
        ''' from m.ca; the same four tokens are replaced in the same order.
        ''' </summary>
        Public Function GetAuxiliarMensualDeptoScript(ByVal CuentasTableName As String, ByVal DeptosTableName As String, ByVal SaldosTableName As String, ByVal PolizasTableName As String) As String
            Dim lScript As String
            lScript = m.ca()
            lScript = lScript.Replace(p.a(1344451820), CuentasTableName)

            lScript = lScript.Replace(p.a(1344451831), DeptosTableName)

            lScript = lScript.Replace(p.a(1344451792), SaldosTableName)

            lScript = lScript.Replace(p.a(1344451746), PolizasTableName)


            Return lScript
        End Function


    End Class


End Namespace
