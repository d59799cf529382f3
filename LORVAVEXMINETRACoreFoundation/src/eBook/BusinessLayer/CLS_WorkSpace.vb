' Manages workspaces and a built-in postal-code help book. CLS_WorkSpace loads a workspace book by
' id, chooses between the shared header table and a per-user copy named with the current user's
' initials, and reads the first report linked to the book. Save builds or updates the backing book
' and its template from the columns of a SQL statement, then saves the report. ReBuildTable and
' Delete work on the names and ids that loading or saving put in place. cceCodigosPostales defines
' a fixed four-field template for the help book, fills it from a delimited string, and registers a
' help-table entry that points at the book's header table.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.BusinessLayer

    Public Class CLS_WorkSpace

#Region " Miembros "

        ''' <summary>
        ''' Report found for the loaded book. LoadWorkSpace first sets it to a search-criteria
        ''' object whose Tablero is the book id, then replaces it with the first match.
        ''' </summary>
        Private m_Report As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_CONF_REPORTES
        Private m_ConfBloq As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
        Private m_Id As Integer
        Private m_ReportId As Integer
        ''' <summary>
        ''' Table the workspace reads. LoadWorkSpace may give it the suffix "_" plus the user's
        ''' initials, while m_OriginalWSTableName keeps the unsuffixed name that creation and
        ''' rebuilds use.
        ''' </summary>
        Private m_TableName As String = String.Empty
        Private m_OriginalWSTableName As String = String.Empty
        Private m_SqlStatement As String = String.Empty
        ''' <summary>
        ''' Cache filled on first read of SessionWorkSpaceInfo. Setting it to Nothing makes the next
        ''' read query again.
        ''' </summary>
        Private m_SessionWorkSpaceInfo As CLS_SessionWorkSpace

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Loads the book with this id. Any failure reaches the caller as a plain Exception that
        ''' carries only the original message.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            LoadWorkSpace(Id)
        End Sub

#End Region

#Region " Propiedades "

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property ReportId() As Integer
            Get
                Return m_ReportId
            End Get
            Set(ByVal value As Integer)
                m_ReportId = value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal value As String)
                m_TableName = value
            End Set
        End Property

        Public Property OriginalWSTableName() As String
            Get
                Return m_OriginalWSTableName
            End Get
            Set(ByVal value As String)
                m_OriginalWSTableName = value
            End Set
        End Property

        Public Property SqlStatement() As String
            Get
                Return m_SqlStatement
            End Get
            Set(ByVal value As String)
                m_SqlStatement = value
            End Set
        End Property

        Public Property SessionWorkSpaceInfo() As CLS_SessionWorkSpace
            Get
                ' The lookup uses the current ReportId. A read before ReportId is set queries with
                ' 0 and caches that result.
                If m_SessionWorkSpaceInfo Is Nothing Then
                    m_SessionWorkSpaceInfo = GetSessionWorkSpaceInfo()
                End If
                Return m_SessionWorkSpaceInfo
            End Get
            Set(ByVal value As CLS_SessionWorkSpace)
                m_SessionWorkSpaceInfo = value
            End Set
        End Property

#End Region

#Region " Metodos "

        ''' <summary>
        ''' If GetBook returns Nothing, no member is assigned, so Id and ReportId stay 0 and the
        ''' names stay empty.
        ''' </summary>
        Private Sub LoadWorkSpace(ByVal BookId As Integer)
            Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim Reports As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_CONF_REPORTES)
            Dim Mensaje As String

            Try
                Dim ConfBloq As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                BookInfo = ConfBloq.GetBook(BookId)

                With BookInfo
                    If BookInfo IsNot Nothing Then
                        Id = .Id
                        TableName = .HeaderTableName
                        OriginalWSTableName = .HeaderTableName

                        ' Prefers a per-user copy when one exists. For example, with header table
                        ' "WS_12" and initials "ABC", it checks for "WS_12_ABC"; if that table
                        ' exists, TableName becomes "WS_12_ABC" and OriginalWSTableName stays
                        ' "WS_12".
                        If LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.TableExists(m_TableName & "_" & LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                            m_TableName = m_TableName & "_" & LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales
                        End If

                        ' Criteria object whose only set value is the book id (Tablero), used by
                        ' FindBy to find the book's reports.
                        m_Report = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Report()
                        m_Report.Tablero = Id

                        Reports = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_CONF_REPORTES.FindBy(m_Report)

                        ' Only the first matching report is used. With no match, ReportId stays 0
                        ' and SqlStatement stays empty.
                        If Reports IsNot Nothing AndAlso Reports.Count > 0 Then
                            m_Report = Reports(0)
                            With m_Report
                                ReportId = .Id
                                SqlStatement = .SentenciaSql
                            End With
                        End If
                    End If
                End With

            Catch ex As Exception
                ' Rethrows as a plain Exception, so callers get the message but not the original
                ' exception type or inner exception.
                Mensaje = "" & ex.Message
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Sub

        ''' <summary>
        ''' WorkspaceId is a report id. The report leads to its workspace book, and both are deleted
        ''' logically, book first. The method returns True or throws; it never returns False.
        ''' </summary>
        Public Function Delete(ByVal WorkspaceId As Integer) As Boolean
            Dim ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim ReportBAL As New CLS_ReportBAL
            ReportInfo = ReportBAL.GetReport(WorkspaceId)
            Dim BookBAL As CLS_Book
            Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim Result As Boolean

            If ReportInfo IsNot Nothing AndAlso ReportInfo.BookWorkSpaceId > 0 Then
                BookBAL = New CLS_Book
                BookInfo = BookBAL.GetBook(ReportInfo.BookWorkSpaceId)

                ' Checks IsWorkSpace so that a report pointing at an ordinary book never deletes
                ' that book.
                If BookInfo IsNot Nothing AndAlso BookInfo.IsWorkSpace Then
                    BookBAL.DeleteLogic(ReportInfo.BookWorkSpaceId)
                    ReportBAL.DeleteLogic(WorkspaceId)
                    Result = True
                Else
                    Throw New Exception(String.Format("El libro {0} del área de trabajo {1} no es un área de trabajo.", ReportInfo.BookWorkSpaceId, WorkspaceId))
                End If
            Else
                Throw New Exception(String.Format("No existe el área de trabajo {0}.", WorkspaceId))
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Rebuilds the per-user copy and then the shared table from the same statement. With
        ''' OriginalWSTableName "WS_12" and initials "ABC", the first call targets "WS_12_ABC".
        ''' OriginalWSTableName must already be set by loading or Save; if it is empty, the user
        ''' table name becomes just "_ABC".
        ''' </summary>
        Public Sub ReBuildTable(ByVal SqlStatement As String)
            Dim UserTableName As String

            Try
                UserTableName = OriginalWSTableName & "_" & LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.ReBuildTable(SqlStatement, UserTableName)
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.ReBuildTable(SqlStatement, OriginalWSTableName)

            Catch ex As Exception
                Dim Mensaje As String = "Error al reconstruir la tabla del área de trabajo: " & ex.Message
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Sub

        ''' <summary>
        ''' The path depends on ReportInfo.BookWorkSpaceId. A value of 0 or less creates a new
        ''' workspace book; a positive value updates the existing book's table and template. In both
        ''' paths the report and its questions are saved last, and their saved id is returned.
        ''' </summary>
        Public Function Save(ByVal ReportInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo, ByVal ReportQuestions As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo), ByVal SQLStatement As String) As Integer
            Dim Result As Integer

            If ReportInfo IsNot Nothing Then

                With ReportInfo
                    If .BookWorkSpaceId <= 0 Then
                        Dim BookBAL As New CLS_Book

                        ' Names a new table only when none is loaded yet. For example, if
                        ' GetNextAvailableBookId returns 37, both names become "WS_37".
                        If String.IsNullOrEmpty(OriginalWSTableName) Then
                            Dim ConfBloq As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                            OriginalWSTableName = String.Format("WS_{0}", ConfBloq.GetNextAvailableBookId())
                            TableName = OriginalWSTableName
                        End If

                        ' An empty statement argument falls back to the statement stored on the
                        ' report.
                        If String.IsNullOrEmpty(SQLStatement) Then
                            SQLStatement = ReportInfo.SQLStatement
                        End If

                        ' The table is built from the statement and then dropped again before
                        ' VerifyBookStruct runs. VerifyBookStruct therefore receives a
                        ' HeaderTableName for which no table exists. ReBuildTable then runs the
                        ' statement against that name after the book is registered.
                        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.BuildTable(SQLStatement, OriginalWSTableName)

                        ' Template fields come from the result columns of the statement itself,
                        ' not from the table just built.
                        Dim SchemaTable As DataTable = SqlHelper.GetSchemaTable(SQLStatement, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                        Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.GetFieldCollection(SchemaTable)

                        SqlHelper.DropTable(OriginalWSTableName, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

                        Dim Exists As Boolean = False

                        ' For a report named "Ventas", the book name is "WS_Ventas". IsWorkSpace =
                        ' True is the flag that Delete requires before it will remove the book.
                        Dim BookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {
                            .Name = String.Format("WS_{0}", ReportInfo.Name),
                            .Description = ReportInfo.Description,
                            .IsWorkSpace = True,
                            .HeaderTableName = OriginalWSTableName}

                        Dim Template As New CLS_Template With {
                            .Description = BookInfo.Name,
                            .TemplateType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.WorkSpace,
                            .Fields = Fields}

                        ' The book id returned here is stored on the report. This link is what
                        ' Delete and later saves follow back to the book.
                        .BookWorkSpaceId = BookBAL.VerifyBookStruct(BookInfo, Template, Exists)
                        .ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.WorkSpace

                        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.ReBuildTable(SQLStatement, OriginalWSTableName)
                    Else
                        Dim BookBAL As New CLS_Book
                        Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook(.BookWorkSpaceId)

                        If String.IsNullOrEmpty(SQLStatement) Then
                            SQLStatement = ReportInfo.SQLStatement
                        End If

                        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.ReBuildTable(SQLStatement, BookInfo.HeaderTableName)

                        Dim SchemaTable As DataTable = SqlHelper.GetSchemaTable(SQLStatement, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                        Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.GetFieldCollection(SchemaTable)

                        ' Iterates over a copy so that removing reserved-name fields does not
                        ' modify the collection being enumerated. Reserved names are dropped so
                        ' the template does not redefine them.
                        For Each Field As CLS_Template_Fields In New ArrayList(Fields)
                            If LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Book.isReservedName(Field.FieldName) Then
                                Fields.Remove(Field)
                            End If
                        Next

                        ' Loads the book's existing template and replaces only its field list. The
                        ' book id returned by VerifyBookStruct is not used, because the report
                        ' already points at this book.
                        Dim Template As New CLS_Template(BookInfo.TemplateId)
                        Template.Fields = Fields

                        Dim Exists As Boolean = False
                        BookBAL.VerifyBookStruct(BookInfo, Template, Exists)
                    End If
                End With

                ' Saves the report after the book step, so in the new-book path it carries the
                ' fresh BookWorkSpaceId and the WorkSpace report type.
                Dim ReportBAL As New CLS_ReportBAL
                Result = ReportBAL.Save(ReportInfo, ReportQuestions)
            Else
                ' A missing ReportInfo is rejected before any table or book work is done.
                Throw New Exception("No se recibió la información del reporte del área de trabajo.")
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Searches by the current ReportId and the current user's initials and takes the first
        ''' match. When there is no match it returns a new empty session, so the result is never
        ''' Nothing.
        ''' </summary>
        Public Function GetSessionWorkSpaceInfo() As CLS_SessionWorkSpace
            Dim Result As CLS_SessionWorkSpace

            Try
                Dim SessionInfo As New CLS_SessionWorkSpace

                SessionInfo.ReportId = ReportId
                SessionInfo.UserInitials = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales

                Dim Sessions As List(Of CLS_SessionWorkSpace) = CLS_SessionWorkSpace.FindBy(SessionInfo)
                Dim s_exists As Boolean = (Sessions IsNot Nothing AndAlso Sessions.Count > 0)

                If s_exists Then
                    Result = Sessions(0)
                Else
                    Result = New CLS_SessionWorkSpace
                End If

            Catch ex As Exception
                Dim Mensaje As String
                Mensaje = "" & ex.Message
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try

            Return Result
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.GetSimpleHelpTable()
        End Function

        ''' <summary>
        ''' Shared, so it depends on no loaded workspace.
        ''' </summary>
        Public Shared Function GetWorkSpacesAvailable() As DataTable
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WorkSpace.GetWorkSpacesAvailable()
        End Function

#End Region

    End Class

End Namespace

Namespace eBook.BusinessLayer.DefaultBooks.BookDeAyudas

    Public Class cceCodigosPostales

#Region " Miembros "

        ''' <summary>
        ''' Passed to the template as its version in GetBookStructure.
        ''' </summary>
        Dim m_Version As String = "1.0.0.0"
        ''' <summary>
        ''' Book name used as the lookup key in GetorCreateHelp and BookIsCreated and as the dataset
        ''' name in FillHelpBook.
        ''' </summary>
        Public m_BookName As String

        Public Sub New()

            m_BookName = "Codigos Postales"

        End Sub

#End Region

#Region " Registro Detalle "

        ''' <summary>
        ''' Builds four text fields of type "A" with tab order 1 to 4, stacked 20 units apart (Y =
        ''' 25, 45, 65, 85). Only Localidad is optional. The field names must match the column names
        ''' written by FillHelpBook and the Field1 to Field4 values in GetorCreateHelp.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim FieldCollection As New CLS_Template_Field_Collection
                Dim FieldInfo As New CLS_Template_Fields

#Region " Campo CP1"

                FieldInfo = New CLS_Template_Fields

                FieldInfo.Coord_X = 5
                FieldInfo.Coord_Y = 25
                FieldInfo.Description = "CP1"
                FieldInfo.Documentation = "Código Postal 1"
                FieldInfo.FieldName = "CP1"
                FieldInfo.FieldType = "A"
                FieldInfo.Hide = False
                FieldInfo.Length = 6
                FieldInfo.isMandatory = True
                FieldInfo.Letter = String.Empty
                FieldInfo.Read_Only = False
                FieldInfo.SectionType = "E"c
                FieldInfo.TabIndex = 1
                FieldInfo.Width = 112

                FieldCollection.Add(FieldInfo)

#End Region

#Region " Campo Delegacion "

                FieldInfo = New CLS_Template_Fields

                FieldInfo.Coord_X = 5
                FieldInfo.Coord_Y = 45
                FieldInfo.Description = "Delegacion"
                FieldInfo.Documentation = "Id de la Delegación"
                FieldInfo.FieldName = "Delegacion"
                FieldInfo.FieldType = "A"
                FieldInfo.Hide = False
                FieldInfo.Length = 3
                FieldInfo.isMandatory = True
                FieldInfo.Letter = String.Empty
                FieldInfo.Read_Only = False
                FieldInfo.SectionType = "E"c
                FieldInfo.TabIndex = 2
                FieldInfo.Width = 112

                FieldCollection.Add(FieldInfo)

#End Region

#Region " Campo Municipio "

                FieldInfo = New CLS_Template_Fields

                FieldInfo.Coord_X = 5
                FieldInfo.Coord_Y = 65
                FieldInfo.Description = "Municipio"
                FieldInfo.Documentation = "Id del Municipio"
                FieldInfo.FieldName = "Municipio"
                FieldInfo.FieldType = "A"
                FieldInfo.Hide = False
                FieldInfo.Length = 3
                FieldInfo.isMandatory = True
                FieldInfo.Letter = String.Empty
                FieldInfo.Read_Only = False
                FieldInfo.SectionType = "E"c
                FieldInfo.TabIndex = 3
                FieldInfo.Width = 112

                FieldCollection.Add(FieldInfo)

#End Region

#Region " Columna Localidad "

                FieldInfo = New CLS_Template_Fields

                FieldInfo.Coord_X = 5
                FieldInfo.Coord_Y = 85
                FieldInfo.Description = "Localidad"
                FieldInfo.Documentation = "Id de la Localidad"
                FieldInfo.FieldName = "Localidad"
                FieldInfo.FieldType = "A"
                FieldInfo.Hide = False
                FieldInfo.Length = 3
                FieldInfo.isMandatory = False
                FieldInfo.Letter = String.Empty
                FieldInfo.Read_Only = False
                FieldInfo.SectionType = "E"c
                FieldInfo.TabIndex = 4
                FieldInfo.Width = 112

                FieldCollection.Add(FieldInfo)

#End Region

                ' Rethrows with only the message, so the original exception type is not kept.
                Return FieldCollection

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

#Region " Book Structure "

        ''' <summary>
        ''' Marks the book IsForModule and pairs it with the field template. Unlike the other
        ''' methods here, this one keeps the original exception as the inner exception.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim [Structure] As CLS_BookStructure = Nothing

            Try
                Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Dim TemplateInfo As New CLS_Template

                With BookInfo
                    .Description = m_BookName
                    .IsForModule = True
                    .Name = m_BookName
                End With

                With TemplateInfo
                    .Description = m_BookName
                    .Fields = Me.GetTemplateFieldCollection
                    .Version = m_Version
                End With

                [Structure] = New CLS_BookStructure(AssemblyName, BookInfo, m_BookName, TemplateInfo)

            Catch ex As Exception
                Dim Mensaje As String = String.Format("ERROR: {0}", ex.Message)
                Throw New Exception(Mensaje, ex)
            End Try

            Return [Structure]
        End Function

        ''' <summary>
        ''' Loads rows only when the header table is empty, so a second call adds nothing and
        ''' returns False. Records are separated by "|" and columns by ";". For example,
        ''' "a;b;c;d|e;f;g;h" gives two rows. A record with fewer than four parts throws an index
        ''' error before Update is reached.
        ''' </summary>
        Public Function FillHelpBook() As Boolean

            Dim m_Instance As New CLS_BookDataset(m_BookName)


            If (m_Instance IsNot Nothing AndAlso
            m_Instance.HeaderTable IsNot Nothing AndAlso
            m_Instance.HeaderTable.Rows.Count = 0) Then

                Dim _codigos As String = CLS_CODIGOS_POSTALES.GetCodigos

                Dim plines As String() = _codigos.Split(New Char() {"|"c})

                For Each lnCp As String In plines

                    Dim dr As DataRow = m_Instance.HeaderTable.NewRow
                    Dim cpArr As String() = lnCp.Split(New Char() {";"c})

                    dr("CP1") = cpArr(0)
                    dr("Delegacion") = cpArr(1)
                    dr("Municipio") = cpArr(2)
                    dr("Localidad") = cpArr(3)

                    m_Instance.HeaderTable.Rows.Add(dr)
                Next

                ' Writes the added rows back. Until this call the rows exist only in the in-memory
                ' table.
                m_Instance.Update()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Finds an existing help entry by description, or creates one. If the help book does not
        ''' exist, no Return runs and the function yields 0.
        ''' </summary>
        Public Function GetorCreateHelp() As Integer
            Try

                Dim CodigosPB As New CLS_Book
                Dim CodigosPInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = CodigosPB.GetBook(m_BookName)
                Dim CodigosPB_Exists As Boolean = (CodigosPInfo IsNot Nothing AndAlso
                                                  CodigosPInfo.Id > 0)

                If CodigosPB_Exists Then

                    Dim CodigosBAL As New CLS_HELP

                    Dim TabEst As CLS_TabEstInfo = New CLS_TabEstInfo
                    TabEst.Description = m_BookName & "_TELDAVIK"

                    Dim CPs As List(Of CLS_TabEstInfo) = CodigosBAL.FindBy(TabEst)
                    Dim ID As Integer
                    Dim s_exists As Boolean = (CPs IsNot Nothing AndAlso CPs.Count > 0)

                    If s_exists Then
                        ID = CPs(0).Id
                    Else
                        TabEst.Field1 = "CP1"
                        TabEst.Field2 = "Delegacion"
                        TabEst.Field3 = "Municipio"
                        TabEst.Field4 = "Localidad"
                        ' Ties the entry to the book by id. For book id 8 the code is "BookId_8".
                        TabEst.Code = "BookId_" & CodigosPInfo.Id.ToString
                        TabEst.Header1 = "CP1"
                        TabEst.Header2 = "Delegación"
                        TabEst.Header3 = "Municipio"
                        TabEst.Header4 = "Localidad"

                        ' The help entry reads from the book's own header table.
                        TabEst.TableName = CodigosPInfo.HeaderTableName

                        ' Returns the id of the newly saved entry, so callers get an id in both
                        ' the found and the created case.
                        ID = CodigosBAL.Save(TabEst)

                    End If
                    Return ID
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' True only when a book with this name is found and has a positive id.
        ''' </summary>
        Public Function BookIsCreated() As Boolean
            Dim BookBAL As New CLS_Book
            Dim CodigosP_Info As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook(m_BookName)
            Dim CodigosP_Exists As Boolean = (CodigosP_Info IsNot Nothing AndAlso
                                          CodigosP_Info.Id > 0)

            If CodigosP_Exists Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

    End Class

End Namespace
