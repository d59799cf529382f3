Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' E-mail templates (sender, subject and body kept by name, e.g. the welcome mail of the contacts)
    ''' and their sending through the SMTP settings of the configuration.
    ''' </summary>
    Public Class CLS_EmailTemplate
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Key of the book: GetHeaderTableName resolves it to a table when reading, and
        ''' InsertinBook and UpdateinBook take it when writing. BookName returns it.
        ''' </summary>
        Public Const m_BookName As String = "iEmailTemplate"
        Public Const m_BookDescription As String = "Plantillas de correo"
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>Columns of the book, one per property of CLS_EmailTemplateInfo.</summary>
        Private Shared ReadOnly Columns As String() = {"Name", "EmailSender", "DisplayName", "Subject", "Body", "ProgramSec", "IdSec"}

        ''' <summary>
        ''' Every data call in this class passes this value. If the global CONFIG is Nothing at
        ''' construction, it stays Nothing until the caller sets it, so set it before calling
        ''' GetEmailTemplate or Save.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' The connection string is read once here; later calls use the property, not the
            ' global configuration.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        Public Function GetEmailTemplate(ByVal Name As String) As CLS_EmailTemplateInfo
            ' The table name is looked up on each call. An empty or Nothing result means the book
            ' has no header table, and the method returns Nothing without querying.
            Dim Table As String = eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookName, ConnectionString)
            If String.IsNullOrEmpty(Table) Then Return Nothing
            ' The table name goes into the SQL text, while the template name goes in as @p0, with
            ' Nothing sent as an empty string. ISNULL makes a NULL ELIMINADO count as 0, so those
            ' rows are found and any non-zero ELIMINADO is skipped.
            Dim dt As DataTable = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE Name = @p0 AND ISNULL(ELIMINADO, 0) = 0", Table), ConnectionString, If(Name, String.Empty))
            ' Nothing is returned when no row matches. When several match, the first row is used.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim Row As DataRow = dt.Rows(0)
            ' Text columns are trimmed except Body, which keeps its surrounding whitespace. A NULL
            ' text column becomes an empty string through DBNull.ToString, and a NULL IdSec
            ' becomes 0.
            Return New CLS_EmailTemplateInfo With {
                .Id = CInt(Row(eBOOK.DataLayer.Functions.DetailHeaderField)),
                .Name = Row("Name").ToString.Trim,
                .EmailSender = Row("EmailSender").ToString.Trim,
                .DisplayName = Row("DisplayName").ToString.Trim,
                .Subject = Row("Subject").ToString.Trim,
                .Body = Row("Body").ToString,
                .ProgramSec = Row("ProgramSec").ToString.Trim,
                .IdSec = If(IsDBNull(Row("IdSec")), 0, CInt(Row("IdSec")))}
        End Function

        ''' <summary>Inserts a template whose Id is 0, otherwise updates it; returns its Id.</summary>
        Public Function Save(ByVal Template As CLS_EmailTemplateInfo) As Integer
            ' A missing template throws before any values are built or written.
            If Template Is Nothing Then Throw New Exception("No se indicó la plantilla de correo.")
            ' The seven column names below must match the Columns array and the book's columns.
            ' IdSec is the only Numero, in line with GetTemplateFieldStruct.
            Dim Values As New List(Of CLS_FieldValues)
            With Template
                Values.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("EmailSender", .EmailSender, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("DisplayName", .DisplayName, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("Subject", .Subject, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("Body", .Body, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("ProgramSec", .ProgramSec, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues("IdSec", .IdSec, ModEnums.FieldType.Numero))
            End With
            ' An Id of 0 inserts, and the new Id is stored back on Template. For example, if the
            ' insert returns 15, Template.Id becomes 15 and a second Save of the same object goes
            ' to UpdateinBook.
            If Template.Id = 0 Then
                Template.Id = eBOOK.DataLayer.Functions.InsertinBook(m_BookName, Values, Nothing, ConnectionString)
            Else
                ' Any non-zero Id, negative included, updates the row with that Id.
                eBOOK.DataLayer.Functions.UpdateinBook(m_BookName, Values, Nothing, Template.Id, ConnectionString)
            End If
            Return Template.Id
        End Function

        ''' <summary>Sends the template through the SMTP settings of the configuration (CLS_CONFIG99).</summary>
        Public Function SendEmail(ByVal Template As CLS_EmailTemplateInfo, ByVal Addresses As List(Of String)) As Integer
            ' This overload reads the configuration again on every call and then uses the overload
            ' below.
            Return SendEmail(Template, Addresses, New Welravia.DataLayer.CLS_CONFIG99().GetConfig())
        End Function

        Public Function SendEmail(ByVal Template As CLS_EmailTemplateInfo, ByVal Addresses As List(Of String), ByVal GeneralConfig As Welravia.EntityObjects.CLS_WelraviaConfigurationInfo) As Integer
            ' A missing configuration throws before anything is sent.
            If GeneralConfig Is Nothing Then Throw New Exception("No se encontró la configuración del servidor de correo.")
            With GeneralConfig
                ' Server, port, login and password come from the configuration, while sender,
                ' display name, subject and body come from the template. Addresses is passed on as
                ' given, and the result is SendEmailMessage's return value.
                Return LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, Template.EmailSender, Template.DisplayName, Addresses, Template.Subject, Template.Body)
            End With
        End Function

#Region "IInternalBook"
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Every column starts as a text field from TextFields, and the loop adjusts only what
            ' differs.
            Dim Fields As CLS_Template_Field_Collection = CLS_SinfCatalogBook.TextFields(Columns)
            For Each Field As CLS_Template_Fields In Fields
                Select Case Field.FieldName
                    ' Body gets length 4000 and IdSec becomes NUMERO. The other fields keep what
                    ' TextFields gave them.
                    Case "Body" : Field.Length = 4000
                    Case "IdSec" : Field.FieldType = "NUMERO"
                End Select
                ' This runs for every field, so Name ends up mandatory and each other field is set
                ' not mandatory.
                Field.isMandatory = (Field.FieldName = "Name")
            Next
            Return Fields
        End Function
#End Region
    End Class
End Namespace
