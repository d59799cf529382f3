' Gives helpers for books whose documents live in a per-book header table, whose name comes from
' Functions.GetHeaderTableName. The helpers read the highest consecutive number, check whether a
' document exists and match a field name against Functions.ReservedNames. The name-based overload
' of GetLastAssignedDocumentNumber resolves a book Id through CLS_Conf_Bloq and delegates to the
' Id overload. Two methods return fixed text. Database errors are wrapped in HTML-formatted
' messages and rethrown, while isReservedName shows a message box instead.
Imports System.Data
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

Namespace eBOOK.DataLayer
Public Class CLS_Book


    ''' <summary>
    ''' Compares case-insensitively after trimming both sides and returns True on the first match.
    ''' For example, a reserved entry "Id" matches the input " ID ".
    ''' </summary>
    Public Shared Function isReservedName(FieldName As String) As Boolean
        Try
            For I As Integer = 0 To Functions.ReservedNames.Length - 1
                Dim TmpName As String = Functions.ReservedNames(I)
                If TmpName.Trim.ToUpper = FieldName.Trim.ToUpper Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ' On failure the error is shown in a dialog and is not rethrown to the caller.
            MessageBox.Show("Error en " & ex.TargetSite.Name & " : " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Uses MAX(ConsecNumber) on the book's header table. With stored numbers 1, 2 and 7 the result
    ''' is 7. An empty table still returns one row holding NULL, which the DBNull check turns into
    ''' 0.
    ''' </summary>
    Public Shared Function GetLastAssignedDocumentNumber(BookId As Integer) As Integer
        Try
            Dim TableName As String = Functions.GetHeaderTableName(BookId)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim SQL As String = String.Format("Select Max(ConsecNumber) as LastConsecNumber from {0}", TableName)
                Dim Dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                ' The Nothing check, the row count and the DBNull test are joined with AndAlso, so
                ' each test runs only when the previous one passed.
                If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 AndAlso Not IsDBNull(Dt.Rows(0)("LastConsecNumber")) Then
                    Return Dt.Rows(0)("LastConsecNumber")
                Else
                    Return 0
                End If
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Book.GetLastAssignedDocumentNumber(BookId):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' The CLS_Conf_Bloq lookup and the Id overload can both throw. Either exception is wrapped a
    ''' second time here, so the message nests one HTML block inside another.
    ''' </summary>
    Public Shared Function GetLastAssignedDocumentNumber(BookName As String) As Integer
        Try
            Return GetLastAssignedDocumentNumber(New CLS_Conf_Bloq().GetBookId(BookName))
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Book.GetLastAssignedDocumentNumber(BookName):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Returns a constant string. Nothing is read or built.
    ''' </summary>
    Public Shared Function MinetraVariables() As String
        Return "MinetraDbName { MinetraTableName, CS_VariableName, CS_TableName } MinetraDocNum(MinetraTableName) MinetraField(MinetraTableName, MinetraFieldName) MinetraSP(MinetraTableName, MinetraFieldName=ValueWithOutApostrophe_\'QuotedValue\', MinetraFieldName2='QuotedValueForQuotedField'} MinetraTrigger(AftrQty, AftrAmnt, AftrFree) MinetraCmbo(MinetraTableName, [FldDese1], [FldDese2], [FldDese3], [FldDese4]) MinetraAtch [MinetraField] MinetraCalcUnitPrice{Price, Qty, Amount, Value}"
    End Function

    ''' <summary>
    ''' Returns a fixed block wrapped in VARIABLES tags. Nothing is read from the database.
    ''' </summary>
    Public Shared Function MinetraWrite(AssemblyBookId As String) As String
        Dim BodyContent As String = String.Format("<VARIABLES>Description | Printable | Required | Calculate | CS_TableName | CS_VariableName | UOM | Reset | EqualgWhen | Independent	MinetraVariables	Categoria_UNCPDP	No Calcular	Es requerido	No calcularde momento	VACIO	<my_VariableName>	[DERECHO_DE_USO] Referenced From Lookup	No resetar	Condition='MinetraField(Ticket,Auto)'	MinetraVariables	Title Prompt	Default Value	Allow Filling	Allow Filling	Allow Pricing	Is Total	Show Table	Columns	UseEqualg		No preguntar		N/A	Permitir Valores Distintos	Yes	Yes	Yes	No	Yes	1	No		^	ID_NODO	[ID_NODO] CURR_Expense_Site_Temp_Enhanced	Lista Price	Forzar vector en los nodos	Nodo		No	Categoria_UNCPDP	Descripcion Corta No Convertir	[<my_VariableName>]<>ID_NODO	Null	No	INS,SEL	Yes	Yes	NULL	NULL	NULL	NULL</VARIABLES>", AssemblyBookId)
        Return BodyContent
    End Function

    ''' <summary>
    ''' The query returns the constant 1 only when a header row has the given Id, its Status is not
    ''' 4 and its RecordId also appears in TMP_Book. The result is True only when the scalar read
    ''' back equals 1.
    ''' </summary>
    Public Shared Function DocumentExistsInBook(BookId As Integer, DocumentId As Integer) As Boolean
        Try
            Dim TableName As String = Functions.GetHeaderTableName(BookId)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim SB As New Text.StringBuilder
                ' NOLOCK reads without taking shared locks, so rows from uncommitted transactions
                ' may be counted.
                SB.AppendLine(String.Format("SELECT Top 1 1 FROM {0} (NOLOCK) a Where a.Id = {1}", TableName, DocumentId))
                SB.AppendLine("AND a.Status not in (4)")
                SB.AppendLine("AND a.RecordId in ")
                SB.AppendLine("(SELECT b.RecordId FROM TMP_Book b)")
                Dim NewId As Integer = SQL.SQLDisconectedSchema.ExecuteScalar(SB.ToString, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Return NewId = 1
            Else
                ' An empty or missing header table name means the book Id did not resolve. The
                ' exception is caught below and rethrown wrapped in the HTML error text.
                Throw New Exception(String.Format("BookId {0} Is Not Valid", BookId))
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Book.DocumentExistsInBook(BookId, DocumentId):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

End Class
End Namespace
