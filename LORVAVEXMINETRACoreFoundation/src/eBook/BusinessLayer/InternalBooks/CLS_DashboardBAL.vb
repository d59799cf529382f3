' Acts as the business layer for analytic dashboards: it checks and saves a dashboard
' configuration, writes its stored XML template to disk, and checks that the reports the template
' names have matching parameters. Calls go through two data objects. DashboardDAL handles the
' dashboard rows and VariablesDAL handles the question (filter) rows tied to a dashboard through
' ReportId. Save must run before any questions can point at a new dashboard, because the dashboard
' Id comes from the insert. The class also exposes the IInternalBook metadata and a template field
' layout for the dashboard table.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.EVRERA
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Combines dashboard persistence with the IInternalBook contract, so one instance serves as
    ''' both a data service and a book descriptor.
    ''' </summary>
    Public Class CLS_DashboardBAL
        Inherits CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' Handles the dashboard rows; the ConnectionString property reads and writes only this
        ''' object.
        ''' </summary>
        Dim DashboardDAL As CLS_DashboardDAL
        ''' <summary>
        ''' Handles the question rows that belong to a dashboard.
        ''' </summary>
        Dim VariablesDAL As CLS_DashboardQuestionDAL
        ''' <summary>
        ''' Returned through FixedHeaderTable; being a constant, it is the same for every instance.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        Shared fx As String = "{5EE219B8-C817-4c1e-9F2A-2BB7F00628D2}"

#Region "Constructors"
        Public Sub New()
            MyBase.New()
            DashboardDAL = New CLS_DashboardDAL
            VariablesDAL = New CLS_DashboardQuestionDAL
        End Sub
        ''' <summary>
        ''' Only DashboardDAL receives the given connection string; VariablesDAL is built with its
        ''' parameterless constructor in both constructors.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            MyBase.New()
            DashboardDAL = New CLS_DashboardDAL(ConnectionString)
            VariablesDAL = New CLS_DashboardQuestionDAL
        End Sub

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Nuevo tablero analítico"
            End Get
        End Property
        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "Tablero Analítico"
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Returns String.Empty when DashboardDAL is Nothing, and the setter then does nothing; the
        ''' question DAL's connection is never changed here.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                If Not DashboardDAL Is Nothing Then
                    Return DashboardDAL.ConnectionString
                End If
                Return String.Empty
            End Get
            Set(ByVal value As String)
                If Not DashboardDAL Is Nothing Then
                    DashboardDAL.ConnectionString = value
                End If
            End Set
        End Property
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_DashboardInfo
            Dim EntityObject As CLS_DashboardInfo = DashboardDAL.GetEntityObject(Id)
            Return EntityObject
        End Function
        ''' <summary>
        ''' Saves the dashboard and replaces its question set, returning the dashboard Id. If
        ''' DashboardCfg is Nothing, no branch returns, so the Integer result is 0.
        ''' </summary>
        Public Function Save(ByVal DashboardCfg As CLS_DashboardInfo, ByVal DashboardQuestionList As List(Of CLS_DashboardQuestionInfo)) As Integer
            Try
                If Not DashboardCfg Is Nothing Then
                    Dim IsValidReportCfg As Boolean = IsValid(DashboardCfg)
                    If IsValidReportCfg Then
                        ' An Id of 0 marks a new dashboard; Insert's return value becomes its Id
                        ' before any question is stamped with it, so the questions always point at
                        ' the new row.
                        If DashboardCfg.Id = 0 Then
                            DashboardCfg.Id = DashboardDAL.Insert(DashboardCfg)
                            If Not DashboardQuestionList Is Nothing Then
                                For Each Variable As CLS_DashboardQuestionInfo In DashboardQuestionList
                                    Variable.ReportId = DashboardCfg.Id
                                    VariablesDAL.Insert(Variable)
                                Next
                            End If
                        Else
                            DashboardDAL.Update(DashboardCfg)

                            ' On update, all existing questions are cleared first and then the
                            ' given list is inserted again, so the list fully replaces the old
                            ' set. Passing Nothing leaves the dashboard with no questions, and
                            ' clearing first keeps re-inserted questions from being duplicated.
                            VariablesDAL.ClearQuestions(DashboardCfg)
                            If Not DashboardQuestionList Is Nothing Then
                                For Each Variable As CLS_DashboardQuestionInfo In DashboardQuestionList
                                    Variable.ReportId = DashboardCfg.Id
                                    VariablesDAL.Insert(Variable)
                                Next
                            End If
                        End If
                        Return DashboardCfg.Id
                    Else
                        ' Nothing converts to 0 for an Integer return, the same value an unsaved
                        ' dashboard Id would have.
                        Return Nothing
                    End If
                End If
            Catch ex As Exception
                ' Any failure, including a validation exception from IsValid, is logged to the
                ' console and rethrown with its message wrapped. A validation message therefore
                ' arrives wrapped twice.
                Dim msg As String = String.Format("Se ha producido un error al guardar la configuración de tablero analítico (ver detalle:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Reports a missing Name, XMLName or XMLContent by throwing, checked in that order so only
        ''' the first missing value is reported. A Nothing argument passes straight through to True.
        ''' </summary>
        Private Function IsValid(ByVal DashboardCfg As CLS_DashboardInfo) As Boolean
            Try
                If Not DashboardCfg Is Nothing Then
                    With DashboardCfg
                        If String.IsNullOrEmpty(.Name) Then
                            Throw New Exception("Es obligatorio insertar el nombre del Tablero analítico")
                        ElseIf String.IsNullOrEmpty(.XMLName) Then
                            Throw New Exception("Es obligatorio seleccionar una planitlla XML con el formato del tablero analítico ")
                        ElseIf String.IsNullOrEmpty(.XMLContent) Then
                            Throw New Exception("Es obligatorio seleccionar una planitlla XML con el formato del tablero analítico ")
                        End If
                    End With
                End If
                ' Only reached when every required value is present or the argument was Nothing.
                Return True
            Catch ex As Exception
                Dim msg As String = String.Format("Error validando la configuración del reporte (Ver detalles:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        Public Function Delete(ByVal Id As Integer) As Boolean
            Dim RetVal As Boolean
            RetVal = DashboardDAL.Delete(Id)
            Return RetVal
        End Function
        Public Function FindBy(ByVal DashboardCfgInfo As CLS_DashboardInfo) As List(Of CLS_DashboardInfo)
            Dim RetVal As List(Of CLS_DashboardInfo) = DashboardDAL.FindBy(DashboardCfgInfo)
            Return RetVal
        End Function
        ''' <summary>
        ''' Reloads the dashboard by Id instead of trusting the passed object's content, then writes
        ''' its XML template into the given directory and returns the full file path.
        ''' </summary>
        Public Function DownloadContentAsXMLFile(ByVal Dashboard As CLS_DashboardInfo, ByVal TempDirectory As String) As String
            Try
                Dim DashRet As CLS_DashboardInfo = DashboardDAL.GetEntityObject(Dashboard.Id)
                ' A missing row is reported as an exception that the Catch below wraps again.
                If DashRet Is Nothing Then Throw New Exception(String.Format("No se ha podido recuperar un tablero analítico (Id={0})", Dashboard.Id))

                Dim xmlTemplatePath As String = String.Format("{0}", Funciones.mod_path_(TempDirectory))

                If Not Directory.Exists(xmlTemplatePath) Then
                    Directory.CreateDirectory(xmlTemplatePath)
                End If

                ' The file keeps the stored XMLName. StreamWriter creates the file or overwrites
                ' an existing one with the same name.
                Dim xmlFileName As String = String.Format("{0}\{1}", xmlTemplatePath, DashRet.XMLName)

                Dim XmlDoc As New XmlDocument
                Dim xmlContent As String = DashRet.XMLContent.Trim()
                ' Removes any run of whitespace that comes right before a tag. For example,
                ' "<a>\r\n  <b/>\r\n</a>" becomes "<a><b/></a>", and trailing spaces in text just
                ' before a closing tag are removed too.
                xmlContent = Regex.Replace(xmlContent, "\s+<", "<")
                Dim sW As StreamWriter = New StreamWriter(xmlFileName)
                sW.Write(xmlContent)

                sW.Close()
                Return xmlFileName
            Catch ex As Exception
                Dim msg As String = String.Format("Error recuperando la plantilla XML del tablero analítico (Ver detalles:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        Public Function GetSimpleHelpTable() As DataTable
            Dim RetVal As DataTable = DashboardDAL.GetSimpleHelpTable
            Return RetVal
        End Function
        Public Function GetId(ByVal DashboardName As String) As Integer
            Dim Retval As Integer = DashboardDAL.GetId(DashboardName)
            Return Retval
        End Function
        Public Function DeleteQuestion(ByVal QuestionId As Integer) As Integer
            Dim RetVal As Integer = VariablesDAL.Delete(QuestionId)
            Return RetVal
        End Function
        Public Function GetDashboardsVariables(ByVal DashboardId As Integer) As List(Of CLS_DashboardQuestionInfo)
            ' Builds a probe question that carries only ReportId and passes it to FindBy.
            Dim RetVal As List(Of CLS_DashboardQuestionInfo) = VariablesDAL.FindBy(New CLS_DashboardQuestionInfo With {.ReportId = DashboardId})
            Return RetVal
        End Function
        ''' <summary>
        ''' Copies fifteen properties one by one, including Id and ReportId, so the result refers to
        ''' the same stored rows. GetAsDashboardQuestion mirrors it, so a property added to one must
        ''' be added to both.
        ''' </summary>
        Shared Function GetAsReportQuestion(ByVal DashQuestion As CLS_DashboardQuestionInfo) As CLS_ReportQuestionInfo
            Dim RetVal As New CLS_ReportQuestionInfo
            With DashQuestion
                RetVal.AyudaMultiple = .AyudaMultiple
                RetVal.CompareOperator = .CompareOperator
                RetVal.DefaultValue = .DefaultValue
                RetVal.EnvironmentVariable = .EnvironmentVariable
                RetVal.FieldName = .FieldName
                RetVal.FieldTable = .FieldTable
                RetVal.FieldType = DashQuestion.FieldType
                RetVal.FilterName = DashQuestion.FilterName
                RetVal.FilterPrompt = DashQuestion.FilterPrompt
                RetVal.FiltroPadre = DashQuestion.FiltroPadre
                RetVal.HelpId = DashQuestion.HelpId
                RetVal.Id = DashQuestion.Id
                RetVal.Obligatorio = DashQuestion.Obligatorio
                RetVal.ReportId = DashQuestion.ReportId
                RetVal.SoloLectura = DashQuestion.SoloLectura
            End With
            Return RetVal
        End Function
        ''' <summary>
        ''' Inverse of GetAsReportQuestion, copying the same fifteen properties in the other
        ''' direction.
        ''' </summary>
        Shared Function GetAsDashboardQuestion(ByVal RepQuestion As CLS_ReportQuestionInfo) As CLS_DashboardQuestionInfo
            Dim RetVal As New CLS_DashboardQuestionInfo
            With RepQuestion
                RetVal.AyudaMultiple = .AyudaMultiple
                RetVal.CompareOperator = .CompareOperator
                RetVal.DefaultValue = .DefaultValue
                RetVal.EnvironmentVariable = .EnvironmentVariable
                RetVal.FieldName = .FieldName
                RetVal.FieldTable = .FieldTable
                RetVal.FieldType = RepQuestion.FieldType
                RetVal.FilterName = RepQuestion.FilterName
                RetVal.FilterPrompt = RepQuestion.FilterPrompt
                RetVal.FiltroPadre = RepQuestion.FiltroPadre
                RetVal.HelpId = RepQuestion.HelpId
                RetVal.Id = RepQuestion.Id
                RetVal.Obligatorio = RepQuestion.Obligatorio
                RetVal.ReportId = RepQuestion.ReportId
                RetVal.SoloLectura = RepQuestion.SoloLectura
            End With
            Return RetVal
        End Function
        ''' <summary>
        ''' Returns True only when every query in the dashboard template that declares variables
        ''' names a report whose variable count equals that number. It returns False when the
        ''' dashboard cannot be loaded or has an Id of 0 or less, when its question list is Nothing,
        ''' or when a count differs.
        ''' </summary>
        Public Function CheckParametersStatus(ByVal dashboardId As Integer) As Boolean
            Try
                Dim CurrentDashboard As CLS_DashboardInfo = GetEntityObject(dashboardId)
                ' Parsing happens before the Id check, so malformed or empty XMLContent throws
                ' here and surfaces through the Catch.
                Dim xmlContent As XDocument = If(CurrentDashboard Is Nothing, Nothing, XDocument.Parse(CurrentDashboard.XMLContent))

                ' The dashboard's own question list only decides whether the check runs; its
                ' contents are never compared with the template.
                Dim DefinedParams As Boolean = Not CurrentDashboard Is Nothing AndAlso CurrentDashboard.Id > 0
                Dim DashboardQuestions As List(Of CLS_DashboardQuestionInfo) = Nothing

                If DefinedParams Then
                    DashboardQuestions = GetDashboardsVariables(CurrentDashboard.Id)
                    If Not DashboardQuestions Is Nothing Then
                        'BEGIN CHECK PARAMS STATUS
                        Dim ReportingBAL As New CLS_ReportBAL
                        ' Expects the root Graficos, then Consultas, then Consulta elements, each
                        ' with Variables and Nombre children. A missing element raises a
                        ' NullReferenceException, which the Catch wraps.
                        For Each consulta In xmlContent.Element("Graficos").Element("Consultas").Elements("Consulta")
                            Dim CountGrafParams As Integer = consulta.Element("Variables").Descendants("Variable").Count
                            If CountGrafParams > 0 Then
                                ' The query's Nombre is looked up as a report name to get the
                                ' report Id.
                                Dim id = ReportingBAL.GetId(consulta.Element("Nombre").Value)
                                Dim reportHasVars = ReportingBAL.GetReportVariables(id)
                                ' A report with no variable list is skipped rather than treated as
                                ' a mismatch.
                                If Not reportHasVars Is Nothing Then
                                    ' For example, three Variable elements against a report with
                                    ' two variables shows the warning dialog and stops at the
                                    ' first mismatch with False. This shows UI from the business
                                    ' layer, so callers need an interactive desktop context.
                                    If reportHasVars.Count <> CountGrafParams Then
                                        MessageBox.Show(String.Format("El reporte {0} no tiene definido los parámetros necesarios para el tablero analítico.", consulta.Element("Nombre").Value), "Advertencia del sistema", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
                ' Reached when no query with variables found a mismatch.
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("No se ha podido verificar los parámetros configurados: {0}", ex.Message))
            End Try
        End Function

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "24042024"
            End Get
        End Property
        ''' <summary>
        ''' Builds six header fields stacked at X 5, with Y rising by 20 from 5 to 105 and TabIndex
        ''' rising by 4 from 0 to 20. It then hands the collection and two name lists to
        ''' CLS_SinfCatalogBook.AddFields, whose result is returned.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim RetVal As CLS_Template_Field_Collection = Nothing
            Try
                Dim _Template_Field_Collection As New CLS_Template_Field_Collection
                Dim _Template_Field As CLS_Template_Fields
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    ' Only this first field is editable; every field after it is set Read_Only.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Identificador del tablero"
                    .FieldName = "report_name"
                    .FieldType = "Cadena de texto"
                    .isMandatory = True
                    .Letter = String.Empty
                    .Length = 50
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                _Template_Field_Collection.Add(_Template_Field)
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Ruta donde se almacenará la planitlla del sistema"
                    .FieldName = "report_contentid"
                    .FieldType = "Cadena de texto"
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                _Template_Field_Collection.Add(_Template_Field)
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "XPATH de la planitlla configurada en el sistema"
                    .FieldName = "report_xpath"
                    .FieldType = "Cadena de texto"
                    .isMandatory = True
                    .Length = 5000
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                _Template_Field_Collection.Add(_Template_Field)
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Listado de columnas que serán imporatdas"
                    .FieldName = "report_columns"
                    .FieldType = "Cadena de texto"
                    .isMandatory = True
                    .Length = 4000
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                _Template_Field_Collection.Add(_Template_Field)
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Llaves de la estructura"
                    .FieldName = "report_pk"
                    ' No Length is set for this field, unlike the text fields above it.
                    .FieldType = "entero"
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                _Template_Field_Collection.Add(_Template_Field)
                _Template_Field = New CLS_Template_Fields
                With _Template_Field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Duplica registros"
                    .FieldName = "duplicado"
                    .FieldType = "Entero"
                    .isMandatory = True
                    .Letter = "N"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                ' The six fields are added in tab order, so the collection's order matches their
                ' TabIndex values.
                _Template_Field_Collection.Add(_Template_Field)
                ' The other columns CLS_DashboardDAL writes and reads (CLS_DashboardInfo.FieldName).
                RetVal = CLS_SinfCatalogBook.AddFields(_Template_Field_Collection,
                    New String() {CLS_DashboardInfo.FieldName.Name, CLS_DashboardInfo.FieldName.Description, CLS_DashboardInfo.FieldName.XMLContent, CLS_DashboardInfo.FieldName.XMLName},
                    New String() {CLS_DashboardInfo.FieldName.UpdateByChk, CLS_DashboardInfo.FieldName.DashboardType})
            Catch ex As Exception
                ' The error is logged and then rethrown, so callers never receive the Nothing that
                ' RetVal starts with.
                Console.WriteLine(String.Format("Error en GetTemplateFieldStruct:{0}", ex.Message))
                Throw ex
            End Try
            Return RetVal
        End Function
    End Class
End Namespace
