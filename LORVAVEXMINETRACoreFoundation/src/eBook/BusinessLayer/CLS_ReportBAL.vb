Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Windows.Forms

Namespace eBook.BusinessLayer
Public Class CLS_ReportBAL

    ''' <summary>
    ''' Data access for report definitions; it shares the connection string set through the
    ''' ConnectionString property below.
    ''' </summary>
    Private _reportDAL As New CLS_Conf_ReportesDAL
    ''' <summary>
    ''' Data access for the report's variables (questions); the ConnectionString setter keeps it on
    ''' the same connection string as _reportDAL.
    ''' </summary>
    Private _reportQuestionDAL As New CLS_ReportQuestionDAL

    ''' <summary>
    ''' Public prefix constant exposed to callers; nothing in this class reads it.
    ''' </summary>
    Public Const SPBaseName As String = "usp_RPT_"
    ''' <summary>
    ''' Used both as the DataSet name and as the folder under the application startup path where
    ''' CreateXMLFileData writes its XML files.
    ''' </summary>
    Public Const XMLPublishModuleName As String = "XLSReport"
    Public Const DxReportModuleName As String = "DxReport"
    ''' <summary>
    ''' Sub-folder appended to the caller's base path by both GetRPTFilePath overloads before the
    ''' Crystal file is downloaded there.
    ''' </summary>
    Public Const RPTPath As String = "\RPT\"

    ''' <summary>
    ''' The getter reads only from the report DAL, while the setter pushes the value to both DALs so
    ''' report and question operations run against the same database.
    ''' </summary>
    Property ConnectionString As String
        Get
            Return Me._reportDAL.ConnectionString
        End Get
        Set(value As String)
            If Not Me._reportDAL Is Nothing Then
                Me._reportDAL.ConnectionString = value
            End If
            If Not Me._reportQuestionDAL Is Nothing Then
                Me._reportQuestionDAL.ConnectionString = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' When True, Save stores the report and its variables but skips regenerating the base stored
    ''' procedure.
    ''' </summary>
    Public BasicReport As Boolean = False

    Public Function GetReport(ByVal ReportId As Integer) As CLS_ReportInfo
        Return Me._reportDAL.GetReport(ReportId)
    End Function

    Public Function GetReport(ByVal ReportName As String) As CLS_ReportInfo
        Return Me._reportDAL.GetReport(ReportName)
    End Function

    ''' <summary>
    ''' Filters variables by any fields set on the sample object; the ReportId overload below builds
    ''' such a sample with only ReportId filled.
    ''' </summary>
    Public Function GetReportVariables(ByVal Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
        Return Me.FindBy(Variable)
    End Function

    Public Function GetReportVariables(ByVal ReportId As Integer) As List(Of CLS_ReportQuestionInfo)
        Return Me.FindBy(New CLS_ReportQuestionInfo With {.ReportId = ReportId})
    End Function

    ''' <summary>
    ''' True only when an attachment exists under the Crystal report section for this report and it
    ''' has a file name; otherwise the function ends and yields the Boolean default False.
    ''' </summary>
    Public Function IsCrystalReport(ByVal ReportId As Integer) As Boolean
        Dim FileAttachDAL As New DataLayer.CLS_FileAttach
        Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_RPTFileAttach, ReportId, False)

        If Not FileInfo Is Nothing AndAlso Not String.IsNullOrEmpty(FileInfo.FileName) Then
            Return True
        End If


    End Function
    ''' <summary>
    ''' Same test as IsCrystalReport but against the DevExpress report attachment section, so one
    ''' report id can be checked for each format independently.
    ''' </summary>
    Public Function IsDxReport(ByVal ReportId As Integer) As Boolean
        Dim FileAttachDAL As New DataLayer.CLS_FileAttach
        Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_DxReportFileAttach, ReportId, False)
        If Not FileInfo Is Nothing AndAlso Not String.IsNullOrEmpty(FileInfo.FileName) Then
            Return True
        End If


    End Function


    ''' <summary>
    ''' Looks up the DevExpress attachment with the class's connection string, creates FilePath when
    ''' it does not exist and downloads the file there. Returns the local name from
    ''' DownloadFileData, or an empty string when the attachment has no file name.
    ''' </summary>
    Public Function GetPublishedDxReportFilePath(ByVal ReportId As Integer, ByVal FilePath As String) As String
        Dim LocalFileName As String = String.Empty
        Dim FileAttachDAL As New CLS_FileAttach With {.ConnectionString = ConnectionString}
        Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_DxReportFileAttach, ReportId, True)
        If Not String.IsNullOrEmpty(FileInfo.FileName) Then
            If Not System.IO.Directory.Exists(FilePath) Then
                System.IO.Directory.CreateDirectory(FilePath)
            End If

            LocalFileName = FileAttachDAL.DownloadFileData(FileInfo, FilePath)
        End If
        Return LocalFileName
    End Function

    ''' <summary>
    ''' Resolves the Crystal attachment by section and report id. The overload below takes the
    ''' attachment id instead, and the two are told apart only by the order of the Integer and
    ''' String parameters.
    ''' </summary>
    Public Function GetRPTFilePath(ByVal Path As String, ByVal ReportId As Integer) As String
        Dim RPTFilePath As String = String.Empty
        Dim LocalFileName As String = String.Empty

        ' A Nothing, empty or all-blank path is rejected before any database work, so callers get
        ' an exception and not an empty result.
        If Not Path Is Nothing AndAlso Path.Trim <> String.Empty Then
            Dim FileAttachDAL As New CLS_FileAttach With {.ConnectionString = ConnectionString}
            Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_RPTFileAttach, ReportId, True)
            If Not String.IsNullOrEmpty(FileInfo.FileName) Then

                ' The download folder is the normalized base path plus RPTPath, normalized again.
                RPTFilePath = mod_path_(mod_path_(Path) & RPTPath)
                LocalFileName = FileAttachDAL.DownloadFileData(FileInfo, RPTFilePath)
            End If
        Else
            Throw New Exception("Es necesario indicar la ruta que se utilizara para generar el reporte")
        End If

        Return LocalFileName
    End Function

    ''' <summary>
    ''' Same flow as the overload above, but it fetches one attachment directly by its own id, so it
    ''' also works for files that are not tied to a report section.
    ''' </summary>
    Public Function GetRPTFilePath(ByVal FileAttachId As Integer, ByVal Path As String) As String
        Dim RPTFilePath As String = String.Empty
        Dim LocalFileName As String = String.Empty

        If Not Path Is Nothing AndAlso Path.Trim <> String.Empty Then
            Dim FileAttachDAL As New CLS_FileAttach With {.ConnectionString = ConnectionString}
            Dim FileInfo = FileAttachDAL.GetFileAttach(FileAttachId, True)
            If Not String.IsNullOrEmpty(FileInfo.FileName) Then

                RPTFilePath = mod_path_(mod_path_(Path) & RPTPath)
                LocalFileName = FileAttachDAL.DownloadFileData(FileInfo, RPTFilePath)
            End If
        Else
            Throw New Exception("Es necesario indicar la ruta que se utilizara para generar el reporte")
        End If

        Return LocalFileName
    End Function

    ''' <summary>
    ''' Returns the report id: new for an insert, unchanged for an update, and the Integer default 0
    ''' when ReportInfo is Nothing. An Id of zero or less selects the insert path.
    ''' </summary>
    Public Function Save(ByVal ReportInfo As CLS_ReportInfo, ByVal ReportQuestionInfo As List(Of CLS_ReportQuestionInfo)) As Integer
        If Not ReportInfo Is Nothing Then
            Dim iReportId As Integer

            If ReportInfo.Id <= 0 Then

                ' The new id is written back into ReportInfo so UpdateBaseStoredProcedure below
                ' gets the stored report and not the unsaved one.
                iReportId = _reportDAL.Insert(ReportInfo)
                ReportInfo.Id = iReportId
                If Not ReportQuestionInfo Is Nothing Then
                    ' On insert, variables go straight to the question DAL without
                    ' ValidateVariable. Each one gets the new report id first.
                    For Each Variable In ReportQuestionInfo
                        Variable.ReportId = iReportId
                        _reportQuestionDAL.Insert(Variable)
                    Next
                End If
            Else
                _reportDAL.Update(ReportInfo)
                iReportId = ReportInfo.Id
                ' On update, all existing variables are cleared and the supplied list is inserted
                ' again. A variable left out of the list is therefore removed, and SaveQuestion
                ' gives every re-saved variable a new id.
                _reportDAL.ClearQuestions(ReportInfo)
                If Not ReportQuestionInfo Is Nothing Then
                    For Each Variable In ReportQuestionInfo
                        Variable.ReportId = ReportInfo.Id
                        Me.SaveQuestion(Variable)
                    Next
                End If

            End If
            If Not BasicReport Then
                Me._reportDAL.UpdateBaseStoredProcedure(ReportInfo)
            End If

            Return iReportId
        End If


    End Function


    ''' <summary>
    ''' Copies every property value into a new report object, then resets Name, Id and
    ''' StoredProcedure so Save takes the insert path. The passed question objects are changed in
    ''' place: their Id and ReportId become 0 before Save assigns the new report id.
    ''' </summary>
    Public Function CopyReport(ByVal ReportInfo As CLS_ReportInfo, ByVal ReportQuestions As List(Of CLS_ReportQuestionInfo), ByVal NewReportName As String) As Integer
        Dim NewReportInfo As CLS_ReportInfo
        NewReportInfo = CType(PROCNASA.BusinessLayer.CLS_Reflection.CopyPropertyValues(ReportInfo), CLS_ReportInfo)
        NewReportInfo.Name = NewReportName
        NewReportInfo.Id = 0
        NewReportInfo.StoredProcedure = String.Empty
        For Each Variable In ReportQuestions
            Variable.ReportId = 0
            Variable.Id = 0
        Next

        Return Me.Save(NewReportInfo, ReportQuestions)
    End Function

    ''' <summary>
    ''' Loads the source report and its variables by id. A missing report or an id of zero or less
    ''' raises an exception instead of creating an empty copy.
    ''' </summary>
    Public Function CopyReport(ByVal ReportId As Integer, ByVal NewReportName As String) As Integer
        Dim ReportInfo = Me.GetReport(ReportId)

        If Not ReportInfo Is Nothing AndAlso ReportInfo.Id > 0 Then
            Dim ReportQuestions = Me.GetReportVariables(ReportId)
            Return Me.CopyReport(ReportInfo, ReportQuestions, NewReportName)
        Else
            Throw New Exception("El reporte no existe")
        End If

    End Function

    ''' <summary>
    ''' Returns whatever integer the DAL's Delete reports.
    ''' </summary>
    Public Function Delete(ByVal ReportId As Integer) As Integer
        Return Me._reportDAL.Delete(ReportId)
    End Function

    ''' <summary>
    ''' Returns whatever integer the DAL's DeleteLogic reports; it calls a different DAL routine
    ''' from Delete.
    ''' </summary>
    Public Function DeleteLogic(ByVal ReportId As Integer) As Integer
        Return Me._reportDAL.DeleteLogic(ReportId)
    End Function


    ''' <summary>
    ''' Returns the DAL's answer, or False when the report DAL is Nothing.
    ''' </summary>
    Public Function HasQuestions(ByVal Id As Integer) As Boolean
        If Not _reportDAL Is Nothing Then
            Return Me._reportDAL.HasQuestion(Id)
        End If
    End Function

    ''' <summary>
    ''' Runs the report's stored procedure by name, passing the hashtable as its parameters, on the
    ''' class connection string. It hands 600 to SqlHelper as the final argument.
    ''' </summary>
    Public Function GetReportTableFromStoredProcedure(ByVal ReportInfo As CLS_ReportInfo, ByVal ParameterAnswers As Hashtable) As DataTable
        Return SqlHelper.GetTableFromStoredProcedure(ReportInfo.StoredProcedure, ParameterAnswers, ConnectionString, 600)

    End Function
    ''' <summary>
    ''' Adds two SQL comment lines, one with the current user's initials and one with a fixed tag,
    ''' each ended by a carriage return, ahead of the caller's statement. The query then carries who
    ''' ran it. The Catch rethrows the original exception unchanged.
    ''' </summary>
    Public Function GetReportTableFromSQLStatement(ByVal SQLStatement As String) As DataTable
        Try
            Dim InitStatement As String = String.Format("--USUARIO [{0}]" & vbCr & "--PROGRAMADOR [{1}]" & vbCr, gUsuario.Iniciales, "SISTEMAS")

            InitStatement += SQLStatement
            Return SqlHelper.ExecuteDatatable(InitStatement, ConnectionString)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Executes a parameterized statement, with the hashtable supplying the parameter values, and
    ''' uses the same 600 argument as the stored-procedure path.
    ''' </summary>
    Public Function GetReportTable(ByVal SelectStatement As String, ByVal ParameterAnswers As Hashtable) As DataTable
        Return SqlHelper.ExecuteDatatable(SelectStatement, ParameterAnswers, ConnectionString, 600)
    End Function

    ''' <summary>
    ''' Builds literal SQL by text substitution. Each key is trimmed and upper-cased, and every
    ''' occurrence of that exact text in the statement is replaced by the value in single quotes.
    ''' The match is case-sensitive, so placeholders in the statement must be written in upper case.
    ''' A Nothing value becomes ''.
    ''' </summary>
    Public Function GetReportSQLStatement(ByVal SelectStatement As String, ByVal ParameterAnswers As Hashtable) As String
        If Not ParameterAnswers Is Nothing AndAlso ParameterAnswers.Keys.Count > 0 Then
            For Each Parameter As String In ParameterAnswers.Keys
                Dim Value As String = String.Empty
                If Not ParameterAnswers(Parameter) Is Nothing Then
                    Value = ParameterAnswers(Parameter)
                    ' Values that IsDate accepts are reformatted as month/day/year, so the literal
                    ' does not depend on the current culture's date order.
                    If IsDate(ParameterAnswers(Parameter)) Then
                        Value = Format(ParameterAnswers(Parameter), "MM/dd/yyyy")
                    End If
                End If
                ' Embedded single quotes are doubled, so a value A'B becomes the literal 'A''B'.
                SelectStatement = SelectStatement.Replace(Parameter.Trim.ToUpper, String.Format("'{0}'", Value.Replace("'", "''")))
            Next
        End If

        Return SelectStatement
    End Function

    Public Function GetSimpleHelpTable() As DataTable
        Return _reportDAL.GetSimpleHelpTable()
    End Function

    Public Function CreateStoredProcedure(ByVal ReportName As String, ByVal ReportQuery As String) As String
        Return _reportDAL.CreateStoredProcedure(ReportName, ReportQuery)
    End Function

    Public Function FindBy(ByVal ReportInfo As CLS_ReportInfo) As List(Of CLS_ReportInfo)
        Return _reportDAL.FindBy(ReportInfo)
    End Function

    Public Function SimpleHelp_findBy(ByVal ReportInfo As CLS_ReportInfo) As CLS_ReportInfo()
        Return _reportDAL.SimpleHelp_findBy(ReportInfo)
    End Function


    ''' <summary>
    ''' Runs the report's own SQLStatement against CONFIG.SystemConnectionString, not the
    ''' ConnectionString property. The record and page counts it returns are discarded, and the
    ''' table is then written to XML by the overload below.
    ''' </summary>
    Public Function CreateXMLFileData(ByVal ReportInfo As CLS_ReportInfo, ByVal Filename As String) As DataSet
        Dim dt As DataTable
        Dim iRecordCount As Integer
        Dim iPageCount As Integer

        If Not String.IsNullOrEmpty(ReportInfo.SQLStatement) AndAlso Not String.IsNullOrEmpty(Filename) Then
            dt = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(ReportInfo.SQLStatement, CONFIG.SystemConnectionString, iRecordCount, iPageCount)
            Return CreateXMLFileData(dt, Filename)
        Else
            Throw New ArgumentException("Verifique los parametros para generar datos Xml")
        End If

    End Function

    ''' <summary>
    ''' Wraps the table in a DataSet named after XMLPublishModuleName and writes it to
    ''' StartupPath\XLSReport\&lt;Filename&gt;.xml, creating the folder when it is missing. Adding
    ''' the table makes it belong to this DataSet, so a table already in another DataSet makes
    ''' Tables.Add throw.
    ''' </summary>
    Public Function CreateXMLFileData(ByVal dt As DataTable, ByVal Filename As String) As DataSet
        If Not dt Is Nothing AndAlso Not String.IsNullOrEmpty(Filename) Then
            Dim ds As New DataSet(XMLPublishModuleName)
            ds.Tables.Add(dt)
            Dim filepath As String = Application.StartupPath & "\"c & XMLPublishModuleName & "\"c & Filename & ".xml"
            If Not System.IO.Directory.Exists(Application.StartupPath & "\"c & XMLPublishModuleName & "\"c) Then
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\"c & XMLPublishModuleName & "\"c)
            End If

            ds.WriteXml(filepath)

            Return ds
        Else
            Throw New ArgumentException("Verifique los parametros para generar datos Xml")
        End If

    End Function

    ''' <summary>
    ''' Returns only the stored file name of the published spreadsheet attachment and downloads
    ''' nothing. Returns an empty string when no attachment record exists.
    ''' </summary>
    Public Function GetPublishedXLSFile(ByVal ReportId As Integer) As String
        Dim LocalFileName As String = String.Empty

        Dim FileAttachDAL As New DataLayer.CLS_FileAttach
        Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_XMLReportFileAttach, ReportId, False)
        If Not FileInfo Is Nothing Then

            LocalFileName = FileInfo.FileName

        End If
        Return LocalFileName

    End Function


    ''' <summary>
    ''' Replaces the content of the existing spreadsheet attachment for the report, or builds a new
    ''' attachment record keyed by section and report id when none exists, then uploads the file. A
    ''' report id of zero or less, or an empty file name, throws instead of returning False.
    ''' </summary>
    Public Function PublishXLS(ByVal ReportId As Integer, ByVal FullFileName As String) As Boolean
        If ReportId > 0 AndAlso Not String.IsNullOrEmpty(FullFileName) Then
            ' Unlike the download methods, this DAL is created without copying the class
            ' ConnectionString.
            Dim FileAttachDAL As New CLS_FileAttach
            Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_XMLReportFileAttach, ReportId, False)
            If FileInfo Is Nothing Then
                FileInfo = New CLS_FileAttachInfo With {.ProgramSec = strProgramSec_XMLReportFileAttach, .IdSec = ReportId}
            End If
            FileAttachDAL.UploadFileData(FileInfo, FullFileName)
            Return True

        Else
            Throw New Exception("No existe archivo para publicar")
        End If
    End Function

    ''' <summary>
    ''' Same upsert-then-upload flow as PublishXLS, but under the DevExpress attachment section.
    ''' </summary>
    Public Function PublishDxReportFile(ByVal ReportId As Integer, ByVal FullFileName As String) As Boolean
        If ReportId > 0 AndAlso Not String.IsNullOrEmpty(FullFileName) Then
            Dim FileAttachDAL As New CLS_FileAttach
            Dim FileInfo = FileAttachDAL.GetFileAttach(strProgramSec_DxReportFileAttach, ReportId, False)
            If FileInfo Is Nothing Then
                FileInfo = New CLS_FileAttachInfo With {.ProgramSec = strProgramSec_DxReportFileAttach, .IdSec = ReportId}
            End If
            FileAttachDAL.UploadFileData(FileInfo, FullFileName)
            Return True

        Else
            Throw New Exception("No existe archivo para publicar")
        End If
    End Function

    Public Function GetId(ByVal ReportName As String) As Integer
        Return Me._reportDAL.GetId(ReportName)
    End Function

    ''' <summary>
    ''' Returns an empty string instead of Nothing when no report matches the id.
    ''' </summary>
    Public Function GetReportName(ByVal ReportId As Integer) As String
        Dim ReportInfo = Me._reportDAL.GetReport(ReportId)

        If Not ReportInfo Is Nothing Then
            Return ReportInfo.Name
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Passes the given DataSet and the three tables through to the DAL and returns the DataSet it
    ''' produces.
    ''' </summary>
    Public Function LoadRelationships(ByVal dsTabEst As System.Data.DataSet, ByVal dtTabEstNum As System.Data.DataTable, ByVal dtTabEstDat As System.Data.DataTable, ByVal dtTabEstCve As System.Data.DataTable) As System.Data.DataSet
        Return _reportDAL.LoadRelationships(dsTabEst, dtTabEstNum, dtTabEstDat, dtTabEstCve)
    End Function


#Region "DxReports"

    ''' <summary>
    ''' Loads a Crystal file from a temporary copy and points every table of the main report and of
    ''' each subreport at the configured server and database. It then applies the hashtable entries
    ''' as report parameters. The returned document is not closed here, so the caller owns it. On
    ''' any error it shows a message box, closes and disposes the partial document and returns
    ''' Nothing. A blank path shows a message and also yields Nothing.
    ''' </summary>
    Shared Function LoadRPT(ByVal FilePath As String, ByVal ReportParameters As Hashtable) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Try
            If Not FilePath Is Nothing AndAlso FilePath.Trim <> String.Empty Then
                report = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                report.Load(FilePath, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)

                Dim CRConnect As New CrystalDecisions.Shared.ConnectionInfo

                With CRConnect
                    .ServerName = CONFIG.Server
                    .DatabaseName = CONFIG.DbSystem
                    .UserID = CONFIG.Username
                    .Password = CONFIG.Password
                    ' Windows integrated security is used exactly when no configured user name
                    ' exists.
                    .IntegratedSecurity = String.IsNullOrEmpty(CONFIG.Username)
                End With

                '//Asignar la conexion de la base de datos al reporte
                Dim db As CrystalDecisions.CrystalReports.Engine.Database = report.Database

                Dim tables As CrystalDecisions.CrystalReports.Engine.Tables = db.Tables

                For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In tables
                    Dim tli As CrystalDecisions.Shared.TableLogOnInfo = tbl.LogOnInfo
                    tli.ConnectionInfo = CRConnect
                    tbl.ApplyLogOnInfo(tli)
                    ' Keeps only the text after the last dot of the current location and puts the
                    ' database name in front with no separator. For database X and location
                    ' a.b.Sales, that gives XSales. A location with no dot is kept whole, because
                    ' LastIndexOf returns -1 and the substring starts at 0.
                    tbl.Location = String.Format("{0}{1}", CRConnect.DatabaseName, tbl.Location.Substring(tbl.Location.LastIndexOf(".") + 1))
                    ' Sets the server name again on the table's log-on info after ApplyLogOnInfo
                    ' and the location change.
                    tbl.LogOnInfo.ConnectionInfo.ServerName = CRConnect.ServerName
                Next tbl
                'END for-next of tables.

                Dim nSubreports As Integer = report.Subreports.Count
                Dim i As Integer = 0
                If nSubreports > 0 Then
                    ' Subreports keep their own table collections, so each one needs the same
                    ' connection and location rewrite as the main report.
                    For i = 0 To nSubreports - 1

                        For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In report.Subreports(i).Database.Tables
                            Dim tli As CrystalDecisions.Shared.TableLogOnInfo = tbl.LogOnInfo
                            tli.ConnectionInfo = CRConnect
                            tbl.ApplyLogOnInfo(tli)
                            tbl.Location = String.Format("{0}{1}", CRConnect.DatabaseName, tbl.Location.Substring(tbl.Location.LastIndexOf(".") + 1))
                            tbl.LogOnInfo.ConnectionInfo.ServerName = CRConnect.ServerName
                        Next tbl

                    Next


                End If
                If Not ReportParameters Is Nothing AndAlso ReportParameters.Count > 0 Then

                    For Each Parameter In ReportParameters.Keys
                        ' Each hashtable key is used as the parameter name. A key that does not
                        ' match a report parameter raises an error inside the Try, which ends in
                        ' the message box and a Nothing result.
                        report.SetParameterValue(Parameter, ReportParameters(Parameter))

                    Next
                End If

                Return report
            Else
                MessageBox.Show("No se especifico el nombre del archivo")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo cargar el reporte. Error:{0}" & vbCrLf & " " & vbCrLf & "{1}:{2}", ex.Message, "SISTEMAS", ex.StackTrace))
            If Not report Is Nothing Then
                report.Close()
                report.Dispose()
            End If
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Same loading and rebinding as the overload above. An empty or all-blank connection string
    ''' falls back to CONFIG. Any other value is split on semicolons and read by position, not by
    ''' key name.
    ''' </summary>
    Shared Function LoadRPT(ByVal FilePath As String, ByVal ReportParameters As Hashtable, p_connectionString As String) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Try

            If Not FilePath Is Nothing AndAlso FilePath.Trim <> String.Empty Then

                report = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                report.Load(FilePath, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)

                Dim CRConnect As New CrystalDecisions.Shared.ConnectionInfo
                Dim Server As String = String.Empty
                Dim DBName As String = String.Empty
                Dim user As String = String.Empty
                Dim password As String = String.Empty
                Dim integratedSecurity As Boolean

                If (p_connectionString.ToString().Trim() = String.Empty) Then
                    'Obtener valores por defecto
                    Server = CONFIG.Server
                    DBName = CONFIG.DbSystem
                    user = CONFIG.Username
                    password = CONFIG.Password
                    integratedSecurity = String.IsNullOrEmpty(CONFIG.Username)
                Else
                    Dim actualParameter As String
                    ' Only segments 0 to 3 are used; further segments are ignored. With fewer than
                    ' four segments, the missing values stay empty strings.
                    Dim connectionParameters As Array = p_connectionString.Split(";")

                    For param As Integer = 0 To connectionParameters.Length - 1
                        actualParameter = connectionParameters(param).ToString().Trim()
                        Select Case param
                            Case 0
                                'Servidor
                                actualParameter = Mid(actualParameter, 8)
                                Server = actualParameter.ToString().Trim()

                            Case 1
                                'Usuario
                                actualParameter = Mid(actualParameter, 5)
                                user = actualParameter.ToString().Trim()

                            Case 2
                                'password
                                actualParameter = Mid(actualParameter, 5)
                                password = actualParameter.ToString().Trim()

                            Case 3
                                'El nombre de la base de datos
                                actualParameter = Mid(actualParameter, 10)
                                DBName = actualParameter.ToString().Trim()

                        End Select
                    Next

                End If

                ' On the parsed-string path integratedSecurity is never set, so it stays False and
                ' the parsed user and password are always used.
                With CRConnect
                    .ServerName = Server
                    .DatabaseName = DBName
                    .UserID = user
                    .Password = password
                    .IntegratedSecurity = integratedSecurity
                End With

                '//Asignar la conexion de la base de datos al reporte
                Dim db As CrystalDecisions.CrystalReports.Engine.Database = report.Database

                Dim tables As CrystalDecisions.CrystalReports.Engine.Tables = db.Tables

                For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In tables
                    Dim tli As CrystalDecisions.Shared.TableLogOnInfo = tbl.LogOnInfo
                    tli.ConnectionInfo = CRConnect
                    tbl.ApplyLogOnInfo(tli)
                    tbl.Location = String.Format("{0}{1}", CRConnect.DatabaseName, tbl.Location.Substring(tbl.Location.LastIndexOf(".") + 1))
                    tbl.LogOnInfo.ConnectionInfo.ServerName = CRConnect.ServerName
                Next tbl
                'END for-next of tables.

                Dim nSubreports As Integer = report.Subreports.Count
                Dim i As Integer = 0
                If nSubreports > 0 Then
                    For i = 0 To nSubreports - 1

                        For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In report.Subreports(i).Database.Tables
                            Dim tli As CrystalDecisions.Shared.TableLogOnInfo = tbl.LogOnInfo
                            tli.ConnectionInfo = CRConnect
                            tbl.ApplyLogOnInfo(tli)
                            tbl.Location = String.Format("{0}{1}", CRConnect.DatabaseName, tbl.Location.Substring(tbl.Location.LastIndexOf(".") + 1))
                            tbl.LogOnInfo.ConnectionInfo.ServerName = CRConnect.ServerName
                        Next tbl

                    Next


                End If
                If Not ReportParameters Is Nothing AndAlso ReportParameters.Count > 0 Then

                    For Each Parameter In ReportParameters.Keys


                        ' Name and value are read into Object variables and passed through, the
                        ' same as the first overload.
                        Dim paramName As Object = Parameter
                        Dim paramValue As Object = ReportParameters(Parameter)

                        report.SetParameterValue(paramName, paramValue)

                    Next
                End If

                Return report
            Else
                MessageBox.Show("No se especifico el nombre del archivo")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo cargar el reporte. Error:{0}" & vbCrLf & " " & vbCrLf & "{1}:{2}", ex.Message, "SISTEMAS", ex.StackTrace))
            If Not report Is Nothing Then
                report.Close()
                report.Dispose()
            End If
            Return Nothing
        End Try

    End Function


#End Region

#Region "Variables"

    ''' <summary>
    ''' Fetches a single variable by its own id through the question DAL.
    ''' </summary>
    Public Function GetVariable(ByVal Id As Integer) As CLS_ReportQuestionInfo
        Return _reportQuestionDAL.GetVariable(Id)

    End Function

    ''' <summary>
    ''' Always inserts: Id is forced to 0 and the new id from the DAL is returned. Validation
    ''' failures throw instead of returning, and a Nothing argument gives the Integer default 0.
    ''' </summary>
    Public Function SaveQuestion(ByVal ReportQuestionInfo As CLS_ReportQuestionInfo) As Integer
        If Not ReportQuestionInfo Is Nothing Then
            If ValidateVariable(ReportQuestionInfo) Then
                With ReportQuestionInfo
                    .Id = 0
                    Dim iValue As Integer = _reportQuestionDAL.Insert(ReportQuestionInfo)

                    Return iValue
                End With

            End If
        End If
    End Function
    ''' <summary>
    ''' Deletes one variable by its id and returns the DAL's integer result.
    ''' </summary>
    Public Function DeleteQuestions(ByVal QuesrionId As Integer) As Integer

        Return _reportQuestionDAL.Delete(QuesrionId)
    End Function

    ''' <summary>
    ''' Requires a non-zero ReportId and a non-empty FilterName, and throws on either failure.
    ''' Because of that it never returns False, and SaveQuestion's If only sees True.
    ''' </summary>
    Private Function ValidateVariable(ByVal Variable As CLS_ReportQuestionInfo) As Boolean
        If Variable.ReportId = 0 Then
            Throw New Exception("Es necesario indicar el reporte al cual se le asociara la variable")
        End If
        If String.IsNullOrEmpty(Variable.FilterName) Then
            Throw New Exception("Es necesario proporcionar el nombre de la variable")
        End If


        Return True

    End Function

    ''' <summary>
    ''' Delegates filtering to the question DAL. GetReportVariables reaches this overload, not the
    ''' report FindBy above, because of the argument type.
    ''' </summary>
    Public Function FindBy(ByVal Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
        Return _reportQuestionDAL.FindBy(Variable)
    End Function

    Public Function GetSimpleHelpQuestionTable() As DataTable
        Return _reportQuestionDAL.GetSimpleHelpQuestionTable()

    End Function

#End Region

    ''' <summary>
    ''' Passes the report id to the DAL's attachment cleanup and returns its integer result.
    ''' </summary>
    Public Function CleanReportFileAttach(ByVal IdReport As Int32) As Int32
        Return _reportDAL.CleanReportFileAttach(IdReport)
    End Function


End Class
End Namespace
