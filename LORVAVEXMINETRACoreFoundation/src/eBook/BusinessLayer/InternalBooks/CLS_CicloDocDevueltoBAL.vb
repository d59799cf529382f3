' Business layer for the returned-documents internal book. Create, read, update and delete calls
' go to a per-instance CLS_CicloDocDevueltoDAL. Reads and saves turn any failure into a formatted
' message, write it to the console and throw it again. VerifyDefaultTrigger and
' CreateDefaultTrigger_A maintain the book's database trigger: SQL from embedded resources has its
' placeholder names replaced with real table names from the DAL and CLS_MAESTRA, and definitions
' are registered through CLS_TriggersSQL_BAL. GetTemplateFieldStruct builds the entry form layout
' from a list of comma-separated field descriptors.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_CicloDocDevueltoBAL
    Inherits CLS_InternalBook
    Implements IInternalBook

#Region "InternalBook"
    Public Const m_BookName As String = "iCicloDocDevuelto"
    Public Const m_BookDescription As String = "Documentos Devueltos."
    Public Const m_Version As String = "4.4.7.7"
#End Region

#Region "Private Members"

    ''' <summary>
    ''' VerifyDefaultTrigger reads this object's table names and ConnectionString, so the connection
    ''' has to be set before the trigger methods run.
    ''' </summary>
    Private m_DAL As New CLS_CicloDocDevueltoDAL

#End Region

#Region "IInternalBook"

    Public Const m_FixedTableName As Boolean = True

#End Region


#Region "Public Properties"

    Public Property ConnectionString() As String
        Get
            Return Me.m_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_DAL.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' A failed lookup is raised as a new Exception whose message is MSG_ExceptionGenericGetData
    ''' filled in with the original message.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CicloDocDevueltoInfo
        Try
            Return Me.m_DAL.GetEntityObject(Id)
        Catch ex As Exception
            Dim resultMessage As String
            resultMessage = String.Format(MSG_ExceptionGenericGetData, ex.Message)
            Console.WriteLine(resultMessage)
            Throw New Exception(resultMessage)
        End Try
    End Function

    ''' <summary>
    ''' Id 0 inserts and returns the DAL result, and any other Id updates and returns that Id. A
    ''' null argument throws MSG_CicloDocDevueltoInvalid inside the Try block. The Catch below then
    ''' wraps it again in MSG_ExceptionGenericSaveData.
    ''' </summary>
    Public Function Save(ByVal CicloDocDevueltoInfo As CLS_CicloDocDevueltoInfo) As Integer
        Dim result As Integer = 0
        Try
            If (Not CicloDocDevueltoInfo Is Nothing) Then
                If (CicloDocDevueltoInfo.Id = 0) Then
                    result = m_DAL.Insert(CicloDocDevueltoInfo)
                Else
                    m_DAL.Update(CicloDocDevueltoInfo)
                    result = CicloDocDevueltoInfo.Id
                End If
                Return result
            Else
                Throw New Exception(MSG_CicloDocDevueltoInvalid)
            End If
        Catch ex As Exception
            Dim resultMessage As String
            resultMessage = String.Format(MSG_ExceptionGenericSaveData, ex.Message)
            Console.WriteLine(resultMessage)
            Throw New Exception(resultMessage)
        End Try
    End Function

    Public Function Delete(ByVal Id As Integer) As Integer
        Return Me.m_DAL.Delete(Id)
    End Function

#End Region


    ''' <summary>
    ''' Builds one batch from the given text and runs it with ExecuteScalar. The first column of the
    ''' result is converted to Boolean, and VerifyDefaultTrigger uses that value to choose its
    ''' script form.
    ''' </summary>
    Private Function ExecuteChangesWithFeedback(ByVal selectScript As String) As Boolean
        Try
            Dim insertScript As New StringBuilder

            With insertScript
                .AppendLine(String.Format("INSERT INTO ({0})", selectScript))
                .AppendLine("VALUES(@Id,@BookId,@Pagina,@TotalPaginas,@IdDocumento,@NumeroPaginaDocumento,@Comentario,@UsuarioDevuelve,@FechaDevuelve)")
                .AppendLine("UPDATE Modify SET C1 = RHS.C1")
                .AppendLine("FROM @iCicloDocDevuelto AS Modify JOIN @iCicloDocDevuelto_FBS3N AS RHS ON RHS.Col1 = Modify.ID")
                .AppendLine("WHERE ISNULL(RHS.ROWFLAG,0)<> 4096; ")
            End With

            ' CType follows VB conversion rules: a nonzero number becomes True and zero becomes
            ' False.
            Return CType(SqlHelper.ExecuteScalar(insertScript.ToString(), ConnectionString), Boolean)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the trigger SQL resource and replaces its placeholder names with the real header and
    ''' detail table names for this book and the related books. The result is then run as one
    ''' non-query.
    ''' </summary>
    Public Sub VerifyDefaultTrigger()
        Try
            Dim selectScript As String = String.Empty
            Dim trigger As CLS_MAESTRA
            trigger = New CLS_MAESTRA

            ' CLS_MAESTRA needs the same connection to look up the other books' table names.
            trigger.ConnectionString = Me.ConnectionString

            Dim lHeaderTable As String = Me.m_DAL.HeaderTableName
            Dim lDetailTable As String = Me.m_DAL.DetailTableName
            Dim ibActualizacion As String = trigger.GetHeaderTableName(STR_BookAdmin)
            Dim ibDocumento As String = trigger.GetHeaderTableName(STR_BookIbDocumento)
            Dim iDocumento As String = trigger.GetHeaderTableName(STR_BookDoc)
            Dim iCicloDocumento As String = trigger.GetDetailTableName(STR_BookDoc)

            selectScript = My.Resources.CLS_iCicloDocDevuelto_SQL.ToString

            ' When the check returns True, the explicit column list is removed from the script, so
            ' its insert relies on the table's column order.
            If ExecuteChangesWithFeedback(m_BookName) Then
                selectScript = selectScript.Replace("(ID,BookId,Pagina,TotalPaginas,IdDocumento,NumeroPaginaDocumento,Comentario,UsuarioDevuelve,FechaDevuelve)", "")
            End If

            ' Order matters here. "@iCicloDocDevuelto" is a prefix of "@iCicloDocDevuelto_vs", so
            ' replacing the shorter name first would leave a stray "_vs" after the header table
            ' name.
            selectScript = selectScript.Replace("@iCicloDocDevuelto_vs", lDetailTable)
            selectScript = selectScript.Replace("@iCicloDocDevuelto", lHeaderTable)
            selectScript = selectScript.Replace("@ibActualizacion", ibActualizacion)
            selectScript = selectScript.Replace("@ibDocumento", ibDocumento)
            selectScript = selectScript.Replace("@iDocumento", iDocumento)
            selectScript = selectScript.Replace("@iCicloDocumento", iCicloDocumento)

            SqlHelper.ExecuteNonQuery(selectScript, ConnectionString)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub DeleteFieldsIfExists()
        Me.m_DAL.DeleteFieldIfExists()
    End Sub

    ''' <summary>
    ''' Registers the default trigger only when the DAL reports that no trigger config exists yet.
    ''' If one already exists, no Return runs and the function returns 0, which is the same value
    ''' returned when an exception is swallowed.
    ''' </summary>
    Public Function CreateDefaultTrigger_A() As Integer
        Try
            Dim lInsertBook As Boolean = Not Me.m_DAL.ExistsDefaultTrigger_Config()
            Dim triggersSQL As CLS_TriggersSQL_BAL
            Dim triggersSQL_Info As CLS_TriggersSQL_Info
            Dim lId As Integer
            If (lInsertBook) Then

                triggersSQL = New CLS_TriggersSQL_BAL
                triggersSQL_Info = New CLS_TriggersSQL_Info

                Dim lExistBookTrigger As Boolean = Me.m_DAL.ExistsBookTrigger()

                With triggersSQL_Info

                    .Name = m_BookName
                    .Description = m_BookDescription
                    .Code = String.Format(STR_TriggerCode, .Name)
                    ' A trigger already present for the book is kept as it is. Only when none
                    ' exists is the script taken from the embedded resource.
                    .TriggerScript = If(lExistBookTrigger, Me.m_DAL.getTriggerData(m_BookName), My.Resources.CLS_iCicloDocDevuelto_SQL_TRIGGER.ToString())
                    .BookNameTrigger = Me.m_DAL.DetailTableName
                    .IsTriggerInserted = 1
                    .IsTriggerUpdated = 0
                    .IsTriggerDeleted = 0

                End With

                ' A positive id means the definition was saved. The saved entity is reloaded, and
                ' UpdateSQLBDD_Trigger is called only when the book had no trigger before.
                lId = triggersSQL.Save(triggersSQL_Info)

                If lId > 0 Then
                    triggersSQL_Info = triggersSQL.GetEntityObjects(lId)
                    If Not lExistBookTrigger Then triggersSQL.UpdateSQLBDD_Trigger(triggersSQL_Info)
                End If
                Return lId

            End If
        Catch ex As Exception
            Return 0
        End Try

    End Function

    Public Sub ActualizaCampoTriggerString()
        Me.m_DAL.ActualizaCampoTriggerScript()
    End Sub

#Region "Funciones de contrato"

    Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
        Get
            Return m_BookName
        End Get
    End Property

    Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
        Get
            Return m_BookDescription
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements IInternalBook.Version
        Get
            Return m_Version
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Each descriptor string is split on commas into fields by position: 0 is the name, 1 the
    ''' description, 2 the type, 3 the length, 4 the base field, 5 the required marker and 6 the
    ''' modification mode. The fields are then laid out top to bottom in list order.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

        Dim l_Templates As New CLS_Template_Field_Collection
        Dim l_Templates_Field As CLS_Template_Fields
        Dim l_Desc() As String
        Dim l_type As String

        Dim l_FieldStruct As New List(Of String)

        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, CostoDocumentoFIELD, CostoDocumentoFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, NumeroTomosFIELD, NumeroTomosFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, CodigoBarrasFIELD, CodigoBarrasFIELD, STR_LongText, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, ComentarioEstadoFIELD, ComentarioEstadoFIELD, STR_ShortText, STR_LengthShort, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, ComentarioFIELD, ComentarioFIELD, STR_ShortText, STR_LengthMedium, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, CampoID, CampoID, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, CampoBookId, CampoBookId, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, UsuarioDevuelveFIELD, UsuarioDevuelveFIELD, STR_ShortText, STR_LengthShort, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, PaginaFIELD, PaginaFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, CampoUsuario, CampoUsuario, STR_ShortText, STR_LengthLong, NULL_STR_NULL, STR_Hide_No, STR_ModCompletable))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, TotalPaginasFIELD, TotalPaginasFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModProhibido))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, IdDocumentoFIELD, IdDocumentoFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModProhibido))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, FechaDevuelveFIELD, FechaDevuelveFIELD, STR_Date, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModProhibido))
        l_FieldStruct.Add(String.Format(STR_DefaultTemplateStructure, NumeroPaginaDocumentoFIELD, NumeroPaginaDocumentoFIELD, STR_Integer, NULL_STR_NULL, NULL_STR_NULL, STR_Hide_No, STR_ModProhibido))


        ' The counters are increased before use, so the first of the 14 fields lands at Y 25 with
        ' tab index 5. The last lands at Y 5 + 14 × 20 = 285 with tab index 70.
        Dim lTopMax As Double = 5
        Dim lTopIncrement As Double = 20
        Dim lTabIndexMax As Double = 0
        Dim lTabIndexIncrementStep As Double = 5

        For Each lValue In l_FieldStruct
            l_Templates_Field = New CLS_Template_Fields
            l_Desc = lValue.Split(","c)
            lTopMax += lTopIncrement
            lTabIndexMax += lTabIndexIncrementStep

            l_Templates_Field.Coord_X = 5
            l_Templates_Field.Coord_Y = CInt(lTopMax)
            l_Templates_Field.TabIndex = CInt(lTabIndexMax)
            l_Templates_Field.Hide = False

            l_Templates_Field.isMandatory = (l_Desc(5) = CampoRequerido)
            l_Templates_Field.FieldName = l_Desc(0)
            l_Templates_Field.Description = l_Desc(1)

            l_type = l_Desc(2)

            ' Types not listed here leave FieldType unset. Integer fields also clear Letter.
            Select Case l_type

                Case STR_ShortText
                    l_Templates_Field.FieldType = STR_Varchar50

                Case STR_Char
                    l_Templates_Field.FieldType = STR_Char_1

                Case STR_Integer
                    l_Templates_Field.FieldType = STR_Int64
                    l_Templates_Field.Letter = String.Empty

                Case STR_LongText
                    l_Templates_Field.FieldType = STR_VarcharMax

                Case STR_Boolean
                    l_Templates_Field.FieldType = STR_Bit

                Case STR_Date
                    l_Templates_Field.FieldType = STR_Date

            End Select

            If l_Desc(3) <> NULL_STR_NULL Then
                l_Templates_Field.Length = CInt(l_Desc(3))
            End If
            If l_Desc(4) <> NULL_STR_NULL Then
                l_Templates_Field.BaseField = CInt(l_Desc(4))
            End If

            ' The width is never less than 112. A length of 200 gives a width of 200, and a length
            ' of 50 gives 112.
            If CInt(l_Desc(3)) > 112 Then
                l_Templates_Field.Width = CInt(l_Desc(3))
            Else
                l_Templates_Field.Width = 112
            End If

            l_Templates_Field.Read_Only = False

            l_Templates_Field.DefaultValue = String.Empty

            ' Completable fields go to the entry section ("E") and prohibited ones to section "D".
            ' Both modes set ActualizaChecka. Any other mode leaves SectionType unset.
            If l_Desc(6) = STR_ModCompletable Then
                l_Templates_Field.SectionType = "E"c
                l_Templates_Field.ActualizaChecka = True
            ElseIf l_Desc(6) = STR_ModProhibido Then
                l_Templates_Field.SectionType = "D"c
                l_Templates_Field.ActualizaChecka = True
            End If

            l_Templates.Add(l_Templates_Field)
        Next

        Return l_Templates
    End Function
#End Region

End Class
End Namespace
