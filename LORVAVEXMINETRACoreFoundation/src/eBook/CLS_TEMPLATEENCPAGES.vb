' Holds one header page of a template in memory and moves it to and from a database reached
' through the global system connection string. Loading by id goes through getPageEnc, which gets a
' table name from getEncTableName and copies the first row into the fields. save sends a page with
' id 0 to insert and any other id to update. Both check the page with FOREIGNDATACHECK and read
' the system and template names from a resource query before they build their SQL text. Each data
' method catches its own exceptions and shows them, along with validation failures, in message
' boxes instead of throwing, so on failure a caller gets a default value such as 0, Nothing or an
' empty string.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
Public Class CLS_TEMPLATEENCPAGES
    ''' <summary>
    ''' Passed as the form name to CLS_INTERNALBOOKSTRUCT.checkBookStruct by the instance method
    ''' checkBookStruct.
    ''' </summary>
    Public Const bookName_ = "TemplatePages_Sist"

    ''' <summary>
    ''' Leaves the page id at 0, so a later save inserts. getPageCollection uses this constructor
    ''' and fills the properties afterwards, which avoids a database read for each row.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads at once. If no row comes back, a message is shown and the fields keep their defaults,
    ''' but m_pageId keeps the given id, so a later save goes to update, not insert.
    ''' </summary>
    Public Sub New(ByVal pageid As Integer)
        m_pageId = pageid
        loadData()
    End Sub
    ''' <summary>
    ''' ReadOnly(True) only affects property grids; the setter still writes, and getPageCollection
    ''' relies on it. A value of 0 marks a page that has not been stored yet.
    ''' </summary>
    <Category("Datos"), Browsable(False), Bindable(False), Description("Indicates the control's id assigned in database."), DesignOnly(False), [ReadOnly](True)>
    Public Property PAGEID() As Integer
        Get
            Return m_pageId
        End Get
        Set(ByVal value As Integer)
            m_pageId = value
        End Set
    End Property
    ''' <summary>
    ''' Must be greater than 0 before save, because FOREIGNDATACHECK rejects 0 and negative ids.
    ''' </summary>
    <Category("Datos"), Browsable(False), Bindable(False), Description("Indicates the number id of the template assigned."), DesignOnly(False), [ReadOnly](True)>
    Public Property TEMPLATEID() As Integer
        Get
            Return m_templateId
        End Get
        Set(ByVal value As Integer)
            m_templateId = value
        End Set
    End Property
    Private m_pageId, m_templateId As Integer
    ''' <summary>
    ''' Must be non-blank to save. Only the first 50 characters are written by insert and update, so
    ''' a 60-character name is stored as its first 50.
    ''' </summary>
    <Category("Datos"), Browsable(True), Bindable(False), Description("Indica el nombre de la pestaña de encabezado."), DesignOnly(False), [ReadOnly](False), DefaultValue("Nombre")>
    Public Property PAGENAME() As String
        Get
            Return m_pageName
        End Get
        Set(ByVal value As String)
            m_pageName = value
        End Set
    End Property
    ''' <summary>
    ''' Only the first 500 characters reach the database in insert and update.
    ''' </summary>
    <Category("Datos"), Browsable(True), Bindable(False), Description("Indica la descripción larga de la página de encabezado."), DesignOnly(False), [ReadOnly](False), DefaultValue("Descripción")>
    Public Property PAGEDESCRIPTION() As String
        Get
            Return m_pageDescription
        End Get
        Set(ByVal value As String)
            m_pageDescription = value
        End Set
    End Property
    ''' <summary>
    ''' Written as a plain number in the SQL text, with no range check.
    ''' </summary>
    <Category("Datos"), Browsable(True), Bindable(False), Description("Indica el orden asignado a la página."), DesignOnly(False), [ReadOnly](True), DefaultValue(0)>
    Public Property PAGEORDER() As Integer
        Get
            Return m_pageOrder
        End Get
        Set(ByVal value As Integer)
            m_pageOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The text fields start as empty strings so that Trim and Mid in FOREIGNDATACHECK, insert and
    ''' update work on a new instance.
    ''' </summary>
    Private m_pageName As String = String.Empty
    Private m_pageDescription As String = String.Empty
    Private m_pageOrder As Integer = 0
    ''' <summary>
    ''' Returns the new identity from insert or the affected row count from update. When an error is
    ''' caught, the function falls through and returns 0. Example: PAGEID 0 runs insert, while
    ''' PAGEID 12 runs update.
    ''' </summary>
    Public Function [save]() As Integer
        Try
            ' Only exactly 0 counts as new; any other value, negative ones included, is sent to
            ' update.
            Dim isnew As Boolean = m_pageId = CInt(0)
            If isnew Then
                Return insert()
            Else
                Return update()
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.METHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Returns the identity of the new row, or 0 when the configuration, the page data or the
    ''' system names are missing, or when an exception is caught.
    ''' </summary>
    Public Function insert() As Integer
        Try
            Dim insertsql, tempname As String
            Dim dt As DataTable
            Dim userName, systemName As String
            systemName = String.Empty
            tempname = String.Empty
            userName = String.Empty

            ' With no configuration or a blank connection string, nothing is sent to the database.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                If FOREIGNDATACHECK() Then
                    insertsql = My.Resources.templateSystemSQLSTR
                    ' Only the first row of this resource query is used; it must supply the
                    ' SystemName and Template_Name columns.
                    dt = SqlHelper.ExecuteDatatable(insertsql, [GLOBAL].CONFIG.SystemConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        systemName = CStr(dt.Rows(0)("SystemName").ToString().Trim())
                        tempname = CStr(dt.Rows(0)("Template_Name").ToString.Trim())
                        ' Apostrophes in the login are doubled because the login is concatenated
                        ' into a quoted SQL literal; the "'," appended after it closes that
                        ' literal. With no logged-in user, an empty name is written.
                        If [GLOBAL].gUsuario IsNot Nothing AndAlso [GLOBAL].gUsuario.Login.Trim() <> String.Empty Then userName = [GLOBAL].gUsuario.Login.Replace("'", "''")
                        ' Both names are required, although only systemName appears in the insert
                        ' text; tempname only gates the insert.
                        If systemName.Trim() <> String.Empty AndAlso tempname.Trim() <> String.Empty Then
                            insertsql = My.Resources.insertPageSQLSTR
                            ' Values follow in this order: user, template id, name cut to 50
                            ' characters, description cut to 500, then order. Funciones.sqlEscape
                            ' formats the two text values.
                            insertsql = insertsql + "Insert into " + systemName + My.Resources.insertPageTableSQLSTR + userName + "'," + m_templateId.ToString + "," + Funciones.sqlEscape(Mid(Me.m_pageName, 1, 50)) + "," + Funciones.sqlEscape(Mid(Me.m_pageDescription, 1, 500)) + "," + Me.m_pageOrder.ToString() + ")"
                            insertsql = insertsql + " "
                            ' SCOPE_IDENTITY returns the identity created by this insert in the
                            ' same scope, and the scalar read returns it as the method's result.
                            insertsql = insertsql + " select SCOPE_IDENTITY() "
                            ' Wrapping the batch in set nocount on/off stops row-count messages
                            ' for the insert, so the select is what comes back as the scalar.
                            insertsql = "set nocount on " + insertsql + " set nocount off"
                            Return DataAccess.SqlHelper.ExecuteScalar(insertsql, [GLOBAL].CONFIG.SystemConnectionString)
                        Else
                            ' Shown when the lookup returned a row but one of the two names was
                            ' blank.
                            MessageBox.Show(My.Resources.REQINSERTSTR)
                        End If
                    Else
                        MessageBox.Show(My.Resources.REQINSERTSTR)
                    End If
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.insertsqlMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Public Function update() As Integer
        Try
            Dim query, databasename, tempname As String
            Dim dt As DataTable
            Dim isValid As Boolean
            tempname = String.Empty
            databasename = String.Empty
            Dim userName As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                If FOREIGNDATACHECK() Then
                    query = My.Resources.templateSystemSQLSTR
                    dt = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)
                    ' An empty or missing result means the system and template names cannot be
                    ' resolved, so the update is not attempted.
                    isValid = dt IsNot Nothing AndAlso dt.Rows.Count > 0
                    If isValid Then
                        databasename = CStr(dt.Rows(0)("SystemName").ToString().Trim())
                        tempname = CStr(dt.Rows(0)("Template_Name").ToString().Trim())
                        If [GLOBAL].gUsuario IsNot Nothing AndAlso [GLOBAL].gUsuario.Login.Trim() <> String.Empty Then userName = [GLOBAL].gUsuario.Login.Replace("'", "''")
                        If databasename.Trim() <> String.Empty AndAlso tempname.Trim() <> String.Empty Then
                            ' Resource text that takes the database name and page id comes before
                            ' the update statement in the same batch; that text, not this method,
                            ' decides what it does.
                            query = My.Resources.updatePageSQLSTR1 & databasename & My.Resources.getEncSQLSTR1 & m_pageId.ToString() & My.Resources.updatePageSQLSTR2
                            ' Stamps the current user and getdate() as UpdateDate, and rewrites
                            ' template, name, description and order. The DeleteUser is null filter
                            ' leaves logically deleted pages untouched.
                            query = query & "update " & databasename & My.Resources.updatePageTableSQLSTR & userName & "', UpdateDate=getdate(),Template_ID=" & m_templateId.ToString() & ", Page_Name=" & Funciones.sqlEscape(Mid(Me.m_pageName, 1, 50)) & ", Page_Description=" & Funciones.sqlEscape(Mid(Me.m_pageDescription, 1, 500)) & ", Page_Order=" & Me.m_pageOrder.ToString() & My.Resources.getEncSQLSTR1 & Math.Abs(m_pageId).ToString() & " and DeleteUser is null "
                            ' @@rowcount is read right after the update, so it reports that
                            ' statement's count for the scalar result.
                            query = query & " select @@rowcount "
                            query = "set nocount on " & query & " set nocount off"
                            Return DataAccess.SqlHelper.ExecuteScalar(query, [GLOBAL].CONFIG.SystemConnectionString)
                        Else
                            MessageBox.Show(My.Resources.REQINSERTSTR)
                        End If
                    Else
                        MessageBox.Show(My.Resources.REQINSERTSTR)
                    End If
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.updateMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Copies the first returned row into the fields. When getPageEnc returns Nothing after an
    ''' error, this is treated the same as a missing record.
    ''' </summary>
    Private Sub loadData()
        Try
            Dim dt As DataTable = getPageEnc(m_pageId)
            Dim isValid As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0
            If isValid Then
                ' Template_ID and Page_Order are copied only when not DBNull, so a null keeps the
                ' default 0. Name and description turn null into empty text through ToString.
                Dim idvalid As Boolean = Not IsDBNull(dt.Rows(0)("Template_ID"))
                If idvalid Then
                    m_templateId = dt.Rows(0)("Template_ID")
                End If
                Me.m_pageName = dt.Rows(0)("Page_Name").ToString().Trim()
                Me.m_pageDescription = dt.Rows(0)("Page_Description").ToString().Trim()
                Dim orderValid As Boolean = Not IsDBNull(dt.Rows(0)("Page_Order"))
                If orderValid Then
                    Me.m_pageOrder = dt.Rows(0)("Page_Order")
                End If
            Else
                ' No matching row leaves every field except m_pageId at its default.
                MessageBox.Show(My.Resources.currentTable0 + My.Resources.currentRecordErrorSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.currentTable0 + My.Resources.METHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the template id first and the name second, so a page with template 0 and a blank name
    ''' shows only the template message. When an exception is caught, the function falls through and
    ''' returns False.
    ''' </summary>
    Private Function FOREIGNDATACHECK() As Boolean
        Try
            If m_templateId <= 0 Then
                MessageBox.Show(My.Resources.foreignDataErrorSTR)
                Return False
            ElseIf Me.m_pageName.Trim() = String.Empty Then
                MessageBox.Show(My.Resources.checkDataIndicationsSTR)
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(My.Resources.foreignDataMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Needs a configuration and a non-empty connection string, then passes bookName_ to the shared
    ''' CLS_INTERNALBOOKSTRUCT.checkBookStruct.
    ''' </summary>
    Public Sub checkBookStruct()
        Dim intbook As New CLS_INTERNALBOOKSTRUCT
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString <> String.Empty Then
                Dim classform As String
                classform = LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TEMPLATEENCPAGES.bookName_
                CLS_INTERNALBOOKSTRUCT.checkBookStruct(classform)
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR, My.Resources.WarningSTR, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.checkBookSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs a resource query and converts its scalar to Integer. result starts at 0, which is
    ''' returned when the configuration is missing or an error is caught.
    ''' </summary>
    Public Shared Function getInternalBookId() As Integer
        Dim result As Integer = 0
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                result = DataAccess.SqlHelper.ExecuteScalar(My.Resources.getInternalBookIdSTR, [GLOBAL].CONFIG.SystemConnectionString)
                Return result
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR, My.Resources.WarningSTR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.getInternalBookSTR & ex.TargetSite.Name & My.Resources.ERRORSTR & ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Reads SystemName from the first row of a resource query. getAllPages, getPageCollection and
    ''' getPageEnc put this value between SELECTSTR and their filter text as the table name. Returns
    ''' an empty string for no rows, a missing configuration or an error.
    ''' </summary>
    Public Shared Function getEncTableName() As String
        Dim dt As DataTable
        Dim temname As String = String.Empty
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                dt = DataAccess.SqlHelper.ExecuteDatatable(My.Resources.getEncTableNameSTR, [GLOBAL].CONFIG.SystemConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    temname = dt.Rows(0)("SystemName").ToString().Trim()
                Else
                    temname = String.Empty
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR, My.Resources.WarningSTR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.getEncTableNameMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return temname
    End Function
    ''' <summary>
    ''' Reads Template_Name from the first row. Unlike getEncTableName, it returns Nothing when the
    ''' configuration is missing or an error is caught, and an empty string only when there are no
    ''' rows, so callers must test for both.
    ''' </summary>
    Public Shared Function getDetTableName() As String
        Dim dt As DataTable
        Dim temdetname As String = Nothing
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                dt = DataAccess.SqlHelper.ExecuteDatatable(My.Resources.getDetTableNameSTR, [GLOBAL].CONFIG.SystemConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    temdetname = dt.Rows(0)("Template_Name").ToString().Trim()
                Else
                    temdetname = String.Empty
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR, My.Resources.WarningSTR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.getEncTableNameMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return temdetname
    End Function
    ''' <summary>
    ''' Returns Nothing when the configuration or the table name is missing, or when an exception is
    ''' caught, so callers must check for Nothing before binding.
    ''' </summary>
    Public Shared Function getAllPages() As DataTable
        Dim dt As DataTable = Nothing
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                Dim tablename, mastertablename As String
                mastertablename = getEncTableName()
                If mastertablename IsNot Nothing AndAlso mastertablename.Trim() <> String.Empty Then
                    tablename = My.Resources.SELECTSTR & mastertablename & My.Resources.getAllPagesSQLSTR

                    dt = DataAccess.SqlHelper.ExecuteDatatable(tablename, [GLOBAL].CONFIG.SystemConnectionString)
                    Return dt
                Else
                    MessageBox.Show(My.Resources.mastertableNOTFOUNDSTR)
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.getAllPagesMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Same as the unfiltered overload, except that the template id is placed between two resource
    ''' fragments to limit the rows to that template.
    ''' </summary>
    Public Shared Function getAllPages(ByVal template_id As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim() <> String.Empty Then
                Dim tablename, mastertablename As String
                mastertablename = getEncTableName()
                If mastertablename IsNot Nothing AndAlso mastertablename.Trim() <> String.Empty Then
                    tablename = My.Resources.SELECTSTR & mastertablename & My.Resources.getAllPagesSQLSTR2 & template_id & My.Resources.getAllPagesSQLSTR3

                    dt = DataAccess.SqlHelper.ExecuteDatatable(tablename, [GLOBAL].CONFIG.SystemConnectionString)
                    Return dt
                Else
                    MessageBox.Show(My.Resources.mastertableNOTFOUNDSTR)
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.getAllPagesMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty array when the configuration or the table name is missing or no rows match,
    ''' and Nothing when an exception is caught. Each element gets TEMPLATEID from the argument, not
    ''' from the row.
    ''' </summary>
    Public Shared Function getPageCollection(ByVal template_id As Integer) As CLS_TEMPLATEENCPAGES()
        ' A bound of -1 gives a zero-length array that the loop grows from.
        Dim cols(-1) As LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TEMPLATEENCPAGES
        Dim col As LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TEMPLATEENCPAGES
        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty Then
                Dim tablename As String = getEncTableName()
                Dim query As String
                Dim dt As DataTable
                If tablename IsNot Nothing AndAlso tablename.Trim <> String.Empty Then

                    query = My.Resources.SELECTSTR & tablename & My.Resources.getAllPagesSQLSTR2 & template_id & My.Resources.getAllPagesSQLSTR3
                    dt = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim row As DataRow
                        For Each row In dt.Rows
                            ' Grows the array by one slot for each row, keeping earlier elements;
                            ' three rows give lengths 1, 2 and 3, and each new instance goes in
                            ' the last slot.
                            ReDim Preserve cols(cols.Length)
                            cols(cols.Length - 1) = New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TEMPLATEENCPAGES
                            col = cols(cols.Length - 1)
                            col.PAGEDESCRIPTION = row("Page_Description").ToString.Trim()
                            ' Page_ID and Page_Order go through CInt, so a DBNull in either
                            ' throws. The catch then makes the whole call return Nothing.
                            col.PAGEID = CInt(row("Page_ID"))
                            ' Assigned as it comes from the row, without the Trim applied to the
                            ' description.
                            col.PAGENAME = row("Page_Name")
                            col.PAGEORDER = CInt(row("Page_Order"))
                            col.TEMPLATEID = template_id
                            ' Clears only the local variable; the instance stays referenced by the
                            ' array.
                            col = Nothing
                        Next
                    End If
                Else
                    MessageBox.Show(My.Resources.mastertableNOTFOUNDSTR)
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
            Return cols
        Catch ex As Exception
            MessageBox.Show(My.Resources.getAllPagesMETHODSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Marks a page deleted by updating its row instead of removing it, and stamps the current
    ''' user. It is shared and skips FOREIGNDATACHECK, so it needs no loaded instance.
    ''' </summary>
    Public Shared Function deletelogic(ByVal num_doc As Integer) As Integer
        Try
            Dim query, databasename, tempname As String
            Dim dt As DataTable
            Dim isValid As Boolean
            tempname = String.Empty
            databasename = String.Empty
            Dim userName As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty Then
                query = My.Resources.templateSystemSQLSTR
                dt = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)
                isValid = dt IsNot Nothing AndAlso dt.Rows.Count > 0
                If isValid Then
                    databasename = CStr(dt.Rows(0)("SystemName").ToString().Trim())
                    tempname = CStr(dt.Rows(0)("Template_Name").ToString().Trim())
                    If [GLOBAL].gUsuario IsNot Nothing AndAlso [GLOBAL].gUsuario.Login.Trim() <> String.Empty Then userName = [GLOBAL].gUsuario.Login.Replace("'", "''")
                    If databasename.Trim() <> String.Empty AndAlso tempname.Trim <> String.Empty Then
                        ' num_doc appears twice in the statement and tempname once. The DeleteUser
                        ' is null filter stops a page that is already deleted from being stamped
                        ' again.
                        query = "update " & databasename & My.Resources.updatePageTableSQLSTR & userName & My.Resources.deletePageSQLSTR1 & num_doc & My.Resources.deletePageSQLSTR2 & tempname & My.Resources.deletePageSQLSTR3 & num_doc & " and DeleteUser is null"
                        query = "set nocount on " & query & " set nocount off"

                        ' Returns whatever SqlHelper.ExecuteNonQuery returns. When validation
                        ' fails or an exception is caught, the function falls through and returns
                        ' 0.
                        Return DataAccess.SqlHelper.ExecuteNonQuery(query, [GLOBAL].CONFIG.SystemConnectionString)
                    Else
                        MessageBox.Show(My.Resources.REQINSERTSTR)
                    End If
                Else
                    MessageBox.Show(My.Resources.REQINSERTSTR)
                End If
            Else
                MessageBox.Show(My.Resources.currentCONFIGERRSTR)
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.deleteLogicSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    '######################### FOREIGN DATA ###########################
    Public Shared Function getPageEnc(ByVal page_id As Integer) As DataTable
        ' Does not check the configuration itself. If getEncTableName returns an empty name, the
        ' query is still built and run, and any exception is caught and reported, leaving dt as
        ' Nothing.
        Dim query, tablename As String
        Dim dt As DataTable = Nothing
        Try
            tablename = getEncTableName()
            ' Builds the query from SELECTSTR, the table name and the page id placed between two
            ' resource fragments. loadData uses only the first row.
            query = My.Resources.SELECTSTR & tablename & My.Resources.getEncSQLSTR1 & page_id & My.Resources.getEncSQLSTR2

            dt = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)

        Catch ex As Exception
            MessageBox.Show(My.Resources.checkBookSTR + ex.TargetSite.Name + My.Resources.ERRORSTR + ex.Message, My.Resources.ERRORCAPTIONSTR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dt
    End Function

End Class
End Namespace
