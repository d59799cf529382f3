' Creates, completes and looks up book templates as a partial CLS_Template built on CLS_CONF_DOC.
' CheckRelatedBookStruct adds a document's missing document, block and general-section rows in one
' batch that can be rerun. VerifyTemplateFields reads the stored fields through GetSavedFields and
' keys them with FieldKey. It then builds one SQL script in which only unseen fields get an insert
' but every recognised field gets an update, and it calls a stored procedure for the document when
' that run added fields. FindBy and SimpleHelp_FindBy turn the properties of an example template
' that differ from a new template's defaults into a WHERE clause over dtic_sch_doc.
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess
Imports LORVAVEX.MINETRA.CoreFoundation.ebook.Entityobjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBook.DataLayer
Partial Public Class CLS_Template
    Inherits CLS_CONF_DOC

#Region "Update Procesos"

    ''' <summary>
    ''' Runs the overload below against CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function CheckRelatedBookStruct() As Integer
        Return CheckRelatedBookStruct(CONFIG.SystemConnectionString)
    End Function
    ''' <summary>
    ''' Function that check if the related Documents, Sections, fields were create
    ''' </summary>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CheckRelatedBookStruct(ByVal ConnString As String) As Integer
        ' Each of the three IF NOT EXISTS guards makes its insert happen once, so a second run for
        ' the same m_cve_doc inserts nothing. The new block key is one below the lowest existing
        ' cve_bloq: a minimum of -3 gives -4. The last insert copies the GRL rows of dtic_sec_tpl
        ' whose Tipo_Plant equals the document's Tipo_Doc. It depends on the dtic_sch_doc row that
        ' the first guard ensures, and it adds nothing when no section template matches.
        Try
            Dim strsql As String = "IF NOT EXISTS (SELECT 1 FROM dtic_sch_doc WHERE cve_doc =" & m_cve_doc & ")" & vbCrLf & _
                vbTab & "INSERT into dtic_sch_doc values (" & m_cve_doc & ",NULL, NULL)" & vbCrLf & _
                "IF NOT EXISTS (SELECT 1 FROM dtic_sch_bloq WHERE cve_doc =" & m_cve_doc & ")" & vbCrLf & _
                vbTab & "INSERT into dtic_sch_bloq values ((SELECT MIN(cve_bloq)-1 FROM dtic_sch_bloq),'GENERAL_TPL','GELAB','Datos Basicos', " & m_cve_doc & " ,NULL,NULL)" & vbCrLf & _
                "IF NOT EXISTS (SELECT 1 FROM dtic_grl_tpl a where cve_doc =" & m_cve_doc & ")" & vbCrLf & _
                vbTab & "INSERT into dtic_grl_tpl (cve_doc,Nombre,Tipo_Sec,long_fld,valid,requerido,OBLI,Tipo_Busq) select " & m_cve_doc & ",b.Nombre,a.Tipo_Sec,b.Long_reg,'L',0,'N','1' from dtic_sch_doc a inner join dtic_sec_tpl b on a.Tipo_Doc=b.Tipo_Plant and tipo_sec='GRL' and a.cve_doc=" & m_cve_doc & vbCrLf
            ' Returns what ExecuteNonQuery reports for the whole batch; the three statements are
            ' not reported separately.
            Return ExecuteNonQuery(strsql, ConnString)
        Catch ex As Exception
            ' The original exception is not attached as an inner exception. Callers get a plain
            ' Exception whose text is the method name followed by the first message.
            Dim ExMessage As String = String.Format("Error in method CheckRelatedBookStruct Message :{0}", ex.Message)
            Console.WriteLine(ExMessage)
            Throw New Exception(ExMessage)
        End Try
    End Function
    ''' <summary>
    ''' Runs the two-argument overload below against CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function VerifyTemplateFields(ByVal Fields As ArrayList) As Integer
        Return VerifyTemplateFields(CONFIG.SystemConnectionString, Fields)
    End Function

    ''' <summary>
    ''' Create the fields on the respective document and place where that's necessary, in case that exist,  
    ''' update the table where the fields are present
    ''' </summary>
    ''' <param name="Fields">Arraylist the content Block whit object Entitys</param>
    ''' <returns>integer</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function VerifyTemplateFields(ByVal ConnString As String, ByVal Fields As ArrayList) As Integer
        Dim strSQL As String = String.Empty
        Try
            Dim classGRL As CLS_BaseTemplateField

            ' With a Nothing or empty list no SQL runs, the stored procedure is not called, and
            ' the function returns 0, the Integer default.
            If Not (Fields Is Nothing) AndAlso Fields.Count > 0 Then
                Dim sqlScript As New System.Text.StringBuilder
                ' Saved starts with the keys already in the database and grows as the loop adds
                ' keys. It therefore blocks inserts both for stored fields and for repeats within
                ' this list: two entries with the same section and name yield one insert and two
                ' updates.
                Dim Saved As HashSet(Of String) = GetSavedFields(ConnString)
                ' Known is the count before the loop. For example, with 3 stored fields and two
                ' new keys added, Saved.Count becomes 5 and the stored procedure at the end runs
                ' once.
                Dim Known As Integer = Saved.Count
                For Each objField As Object In Fields
                    ' The type test is exact, so a subclass of CLS_TemplateFieldInfo does not take
                    ' this branch. A Nothing element throws at GetType and ends in the catch.
                    If GetType(CLS_TemplateFieldInfo).Equals(objField.GetType) Then
                        With CType(objField, CLS_TemplateFieldInfo)
                            ' Only the key field type (eFieldTypes.Clave, case and padding ignored)
                            ' produces SQL; other types are skipped. A null FieldType throws at Trim.
                            Select Case .FieldType.Trim.ToUpper
                                Case "CLAVE"
                                    ' A fresh CLS_DOC_CVE02 with the same connection string builds
                                    ' the insert and update text for each key field.
                                    Dim newCVE As New CLS_DOC_CVE02
                                    newCVE.ConnectionString = ConnString
                                    ' The header lines are SQL comments. They travel in the batch
                                    ' and mark which field each statement belongs to in the saved
                                    ' script.
                                    sqlScript.AppendLine(String.Format("-- Campos de la Plantilla Num[{0}], Tipo de Secciones[{1}], Nombre de Campo[{2}] --", .TemplateId, .SectionType, .FieldName))
                                    If Saved.Add(FieldKey(.SectionType, .FieldName)) Then sqlScript.AppendLine(newCVE.GetInsertScript(CType(objField, CLS_TemplateFieldInfo)))
                                    ' A new field contributes its insert, every field its update, in one
                                    ' batch: GO is no T-SQL, SQL Server rejects it from SqlClient.
                                    sqlScript.AppendLine(newCVE.GetUpdateScript(CType(objField, CLS_TemplateFieldInfo)))
                                Case Else
                            End Select
                        End With

                    ElseIf GetType(CLS_BaseTemplateField).Equals(objField.GetType.BaseType) Then
                        classGRL = CType(objField, CLS_BaseTemplateField)
                        ' The template's Cve_Doc is written into the caller's object before
                        ' validation. Objects rejected by the next test, and direct subclasses
                        ' other than the two handled below, still leave with this key set.
                        classGRL.Cve_Doc = Cve_Doc
                        ' A field needs a positive document key, a non-blank name and a section
                        ' type other than empty. Tipo_Sec is not trimmed, so a value of spaces
                        ' passes, while Nothing compares equal to String.Empty in VB and is
                        ' rejected.
                        If classGRL.Cve_Doc > 0 AndAlso Not (classGRL.Nombre Is Nothing) AndAlso classGRL.Nombre.Trim <> String.Empty AndAlso classGRL.Tipo_Sec <> String.Empty Then
                            ' These two types share FieldKey's key space with the key fields. A
                            ' key field and a general field with the same section and name
                            ' therefore get only one insert between them.
                            If (GetType(CLS_DOC_GRL01).Equals(objField.GetType)) Then
                                sqlScript.AppendLine(String.Format("-- Campo GEN con C_doc:{0}, Tipo de sec:{1}, Nombre:{2} --", classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                                If Saved.Add(FieldKey(classGRL.Tipo_Sec, classGRL.Nombre)) Then sqlScript.AppendLine(CType(objField, CLS_DOC_GRL01).GetInsertScript())
                                sqlScript.AppendLine(CType(objField, CLS_DOC_GRL01).GetUpdateScript(classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                            ElseIf (GetType(CLS_Doc_Num03).Equals(objField.GetType)) Then
                                sqlScript.AppendLine(String.Format("-- Campo CHK con C_doc:{0}, Tipo de sec:{1}, Nombre:{2} --", classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                                If Saved.Add(FieldKey(classGRL.Tipo_Sec, classGRL.Nombre)) Then sqlScript.AppendLine(CType(objField, CLS_Doc_Num03).GetInsertScript)
                                sqlScript.AppendLine(CType(objField, CLS_Doc_Num03).GetUpdateScript(classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                            End If
                        End If
                        classGRL = Nothing
                    End If
                Next
                ' strSQL keeps the script for the error report. A failure before this point leaves
                ' it empty, so the logged file and the message then carry no SQL.
                strSQL = sqlScript.ToString
                ' The whole script, comments included, goes to the database in one call. If no
                ' element produced SQL, the empty script is still sent.
                Dim Result As Integer = ExecuteNonQuery(sqlScript.ToString, ConnString)
                ' The new fields' columns of the book tables.
                If Saved.Count > Known Then ExecuteStoredProcedure("MINETRA_CORE_CFG_DOCS_DIC_DATOS", New Hashtable From {{"@Cve_Doc", Cve_Doc}}, ConnString)
                ' The returned value is the batch's result only. If the stored procedure fails,
                ' the catch runs after the batch has already changed the data, and nothing here
                ' undoes it.
                Return Result
            End If
        Catch ex As Exception
            ' WriteTextFile saves the script under the name Verify_TemplateFields before the plain
            ' Exception is thrown, so the failing SQL can be inspected.
            Dim ExMessage As String = String.Format("Error en metodo VerifyTemplateFields, Mensaje: {0}{1}SQL:{2}", ex.Message, vbCrLf, strSQL)
            WriteTextFile("Verify_TemplateFields", strSQL)
            Console.WriteLine(ExMessage)
            Throw New Exception(ExMessage)
        End Try
    End Function
    ''' <summary>
    ''' Follows the same flow as the overload above, but hands byCheckaModule to every
    ''' GetUpdateScript call; the insert scripts do not receive it.
    ''' </summary>
    Public Function VerifyTemplateFields(ByVal ConnString As String, ByVal Fields As ArrayList, ByVal byCheckaModule As Boolean) As Integer
        Dim strSQL As String = String.Empty
        Try
            Dim classGRL As CLS_BaseTemplateField

            If Not (Fields Is Nothing) AndAlso Fields.Count > 0 Then
                Dim sqlScript As New System.Text.StringBuilder
                Dim Saved As HashSet(Of String) = GetSavedFields(ConnString)
                Dim Known As Integer = Saved.Count
                For Each objField As Object In Fields
                    If GetType(CLS_TemplateFieldInfo).Equals(objField.GetType) Then
                        With CType(objField, CLS_TemplateFieldInfo)
                            Select Case .FieldType.Trim.ToUpper
                                Case "CLAVE"
                                    Dim newCVE As New CLS_DOC_CVE02
                                    newCVE.ConnectionString = ConnString
                                    sqlScript.AppendLine(String.Format("-- Campos de la Plantilla Num[{0}], Tipo de Secciones[{1}], Nombre de Campo[{2}] --", .TemplateId, .SectionType, .FieldName))
                                    If Saved.Add(FieldKey(.SectionType, .FieldName)) Then sqlScript.AppendLine(newCVE.GetInsertScript(CType(objField, CLS_TemplateFieldInfo)))
                                    sqlScript.AppendLine(newCVE.GetUpdateScript(CType(objField, CLS_TemplateFieldInfo), byCheckaModule))
                                Case Else
                            End Select
                        End With

                    ElseIf GetType(CLS_BaseTemplateField).Equals(objField.GetType.BaseType) Then
                        classGRL = CType(objField, CLS_BaseTemplateField)
                        classGRL.Cve_Doc = Cve_Doc
                        If classGRL.Cve_Doc > 0 AndAlso Not (classGRL.Nombre Is Nothing) AndAlso classGRL.Nombre.Trim <> String.Empty AndAlso classGRL.Tipo_Sec <> String.Empty Then
                            If (GetType(CLS_DOC_GRL01).Equals(objField.GetType)) Then
                                sqlScript.AppendLine(String.Format("-- Campo GEN con C_doc:{0}, Tipo de sec:{1}, Nombre:{2} --", classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                                If Saved.Add(FieldKey(classGRL.Tipo_Sec, classGRL.Nombre)) Then sqlScript.AppendLine(CType(objField, CLS_DOC_GRL01).GetInsertScript())
                                sqlScript.AppendLine(CType(objField, CLS_DOC_GRL01).GetUpdateScript(classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre, byCheckaModule))
                            ElseIf (GetType(CLS_Doc_Num03).Equals(objField.GetType)) Then
                                sqlScript.AppendLine(String.Format("-- Campo CHK con C_doc:{0}, Tipo de sec:{1}, Nombre:{2} --", classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre))
                                If Saved.Add(FieldKey(classGRL.Tipo_Sec, classGRL.Nombre)) Then sqlScript.AppendLine(CType(objField, CLS_Doc_Num03).GetInsertScript)
                                sqlScript.AppendLine(CType(objField, CLS_Doc_Num03).GetUpdateScript(classGRL.Cve_Doc, classGRL.Tipo_Sec, classGRL.Nombre, byCheckaModule))
                            End If
                        End If
                        classGRL = Nothing
                    End If
                Next
                strSQL = sqlScript.ToString
                Dim Result As Integer = ExecuteNonQuery(sqlScript.ToString, ConnString)
                ' As above, the procedure runs only when this call inserted at least one new
                ' field.
                If Saved.Count > Known Then ExecuteStoredProcedure("MINETRA_CORE_CFG_DOCS_DIC_DATOS", New Hashtable From {{"@Cve_Doc", Cve_Doc}}, ConnString)
                Return Result
            End If
        Catch ex As Exception
            Dim ExMessage As String = String.Format("Error en metodo VerifyTemplateFields, Mensaje: {0}{1}SQL:{2}", ex.Message, vbCrLf, strSQL)
            WriteTextFile("Verify_TemplateFields", strSQL)
            Console.WriteLine(ExMessage)
            Throw New Exception(ExMessage)
        End Try
    End Function

    ''' <summary>
    ''' The fields the template has already (section and name, as FieldKey gives them): saving the template again
    ''' only updates them.
    ''' </summary>
    Private Function GetSavedFields(ByVal ConnString As String) As HashSet(Of String)
        Dim Saved As New HashSet(Of String)
        ' The three tables are read by the same document key; DOC_CVE02 stores it as TemplateID.
        ' Each SELECT yields section then name, which is the order Row(0) and Row(1) rely on.
        ' UNION ALL can return the same pair twice, and the HashSet keeps one.
        Dim Sql As String = "SELECT Tipo_Sec, Nombre FROM DOC_GRL01 WHERE Cve_Doc = @Cve_Doc UNION ALL SELECT Tipo_Sec, Nombre FROM Doc_Num03 WHERE Cve_Doc = @Cve_Doc " &
                            "UNION ALL SELECT SectionType, FieldName FROM DOC_CVE02 WHERE TemplateID = @Cve_Doc"
        For Each Row As DataRow In ExecuteDatatable(Sql, New Hashtable From {{"@Cve_Doc", Cve_Doc}}, ConnString, 30).Rows
            ' A DBNull column becomes an empty string through ToString, so a key is still built
            ' for that row.
            Saved.Add(FieldKey(Row(0).ToString, Row(1).ToString))
        Next
        Return Saved
    End Function

    ''' <summary>
    ''' Trims and upper-cases both parts and joins them with a bar, so (" grl ", "Nombre") gives
    ''' "GRL|NOMBRE" and keys compare without regard to case or padding. A Nothing argument throws
    ''' at Trim.
    ''' </summary>
    Private Shared Function FieldKey(ByVal SectionType As String, ByVal FieldName As String) As String
        Return SectionType.Trim.ToUpper & "|" & FieldName.Trim.ToUpper
    End Function

    Public Function GetLastLetter(ByVal TemplateId As Integer) As String
        Try
            ' The column name is built from the id: TemplateId 15 selects CHECKSEC15 from the GRL
            ' row of document 15. If that column does not exist, the query fails and the catch
            ' rethrows.
            Dim strsql As String = String.Format("select CHECKSEC{0} from dtic_grl_tpl where cve_doc={0} and Tipo_Sec ='GRL'", TemplateId)
            Dim TResult As String
            TResult = ExecuteScalar(strsql, CONFIG.SystemConnectionString)
            Return TResult
        Catch ex As Exception
            Dim ExMessage As String = String.Format("Error en metodo GetLastLetter, Mensaje: {0}", ex.Message)
            Console.WriteLine(ExMessage)
            Throw New Exception(ExMessage)
        End Try
    End Function

#End Region


#Region " Search object "
    ''' <summary>
    ''' Works as a query by example. Each property of Template that differs from a newly constructed
    ''' CLS_Template becomes one AND-ed equality test on dtic_sch_doc, and text values are escaped
    ''' with ModFunciones.sqlEscape and quoted.
    ''' </summary>
    Public Shared Function FindBy(ByVal Template As CLS_Template) As CLS_Template()
        Dim strSQL As String = String.Empty
        Try
            If Not (Template Is Nothing) Then
                Dim defaultTemplate As New CLS_Template
                If (Not (Template.Alto_Pnlenc = defaultTemplate.Alto_Pnlenc)) Then
                    If strSQL.Trim = String.Empty Then

                        strSQL = strSQL & "Alto_Pnlenc=" & Template.Alto_Pnlenc
                    Else
                        strSQL = strSQL & " and Alto_Pnlenc=" & Template.Alto_Pnlenc
                    End If
                End If
                If (Not (Template.Common_Template = defaultTemplate.Common_Template)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Common_Template=" & Template.Common_Template
                    Else
                        strSQL = strSQL & " and Common_Template=" & Template.Common_Template
                    End If
                End If
                If (Not (Template.Cve_Bloq = defaultTemplate.Cve_Bloq)) Then
                    If strSQL.Trim = String.Empty Then

                        strSQL = strSQL & "Cve_Bloq=" & Template.Cve_Bloq
                    Else
                        strSQL = strSQL & " and Cve_Bloq=" & Template.Cve_Bloq
                    End If
                End If
                If (Not (Template.Cve_Doc = defaultTemplate.Cve_Doc)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Cve_Doc=" & Template.Cve_Doc
                    Else
                        strSQL = strSQL & " and Cve_Doc=" & Template.Cve_Doc
                    End If
                End If
                ' Desc_Doc, Reporte and Ult_Pasw are compared after Trim and ToUpper. A value that
                ' differs from the default only in case or padding adds no condition, and a
                ' Nothing value throws at Trim.
                If (Not (Template.Desc_Doc.Trim.ToUpper = defaultTemplate.Desc_Doc.Trim.ToUpper)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Desc_Doc='" & ModFunciones.sqlEscape(Template.Desc_Doc) & "'"
                    Else
                        strSQL = strSQL & " and Desc_Doc='" & ModFunciones.sqlEscape(Template.Desc_Doc) & "'"
                    End If
                End If
                ' Estatus has no default test, so it is always in the filter. With only Cve_Doc 12
                ' and Estatus A set, the clause becomes where Cve_Doc=12 and Estatus='A'.
                If strSQL.Trim = String.Empty Then
                    strSQL = strSQL & "Estatus='" & ModFunciones.sqlEscape(Template.Estatus) & "'"
                Else
                    strSQL = strSQL & " and Estatus='" & ModFunciones.sqlEscape(Template.Estatus) & "'"
                End If
                If (Not (Template.PlantillaPadre = defaultTemplate.PlantillaPadre)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "PlantillaPadre=" & Template.PlantillaPadre
                    Else
                        strSQL = strSQL & " and PlantillaPadre=" & Template.PlantillaPadre
                    End If
                End If
                If (Not (Template.Reporte.Trim.ToUpper = defaultTemplate.Reporte.Trim.ToUpper)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Reporte='" & ModFunciones.sqlEscape(Template.Reporte) & "'"
                    Else
                        strSQL = strSQL & " and Reporte='" & ModFunciones.sqlEscape(Template.Reporte) & "'"
                    End If
                End If
                If (Not (Template.Tipo_Doc = defaultTemplate.Tipo_Doc)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Tipo_Doc=" & Template.Tipo_Doc
                    Else
                        strSQL = strSQL & " and Tipo_Doc=" & Template.Tipo_Doc
                    End If
                End If
                If (Not (Template.Ult_Acc = defaultTemplate.Ult_Acc)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Ult_Acc='" & ModFunciones.sqlEscape(Template.Ult_Acc) & "'"
                    Else
                        strSQL = strSQL & " and Ult_Acc='" & ModFunciones.sqlEscape(Template.Ult_Acc) & "'"
                    End If
                End If
                If (Not (Template.Ult_Pasw.Trim.ToUpper = defaultTemplate.Ult_Pasw.Trim.ToUpper)) Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & "Ult_Pasw='" & ModFunciones.sqlEscape(Template.Ult_Pasw) & "'"
                    Else
                        strSQL = strSQL & " and Ult_Pasw='" & ModFunciones.sqlEscape(Template.Ult_Pasw) & "'"
                    End If
                End If
                ' String.Compare with ignoreCase also accepts Nothing on either side, unlike the
                ' Trim-based tests above.
                If String.Compare(Template.Version, defaultTemplate.Version, True) <> 0 Then
                    If strSQL.Trim = String.Empty Then
                        strSQL = strSQL & String.Format("Version='{0}'", ModFunciones.sqlEscape(Template.Version))
                    Else
                        strSQL = strSQL & String.Format(" and Version='{0}'", ModFunciones.sqlEscape(Template.Version))
                    End If
                End If
                If strSQL.Trim <> String.Empty Then
                    strSQL = String.Format("where {0}", strSQL)
                Else
                    strSQL = " where 1=2"
                End If

                Dim strsql_busca As String = "select * from dtic_sch_doc " & strSQL

                Dim dSource As DataTable
                dSource = ExecuteDatatable(strsql_busca, CONFIG.SystemConnectionString)
                If (Not (dSource Is Nothing)) AndAlso dSource.Rows.Count > 0 Then
                    ' tpls(-1) declares an empty array, and ReDim Preserve grows it by one per
                    ' row. Each element is built by the Integer constructor from the row's
                    ' Cve_Doc; the other columns selected by select * are not read here.
                    Dim tpls(-1) As CLS_Template
                    For Each drTempalte As DataRow In dSource.Rows
                        ReDim Preserve tpls(tpls.Length)
                        'Llenar el template a devolver 
                        tpls(tpls.Length - 1) = New CLS_Template(CType(drTempalte("Cve_Doc"), Integer))
                    Next
                    ' With no rows, the function ends without a Return and yields Nothing, not an
                    ' empty array.
                    Return tpls
                End If

            Else
                ' A Nothing template throws here, and the catch rewraps the message, so callers
                ' see the FindBy prefix.
                Throw New Exception("El objeto templete no puede ser nulo para buscar su contenido.")
            End If

        Catch ex As Exception
            Dim ExMessage As String = String.Format("Error en metodo FindBy, Mensaje: {0}", ex.Message)
            Console.WriteLine(ExMessage)
            Throw New Exception(ExMessage)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same filter as FindBy, with Version tested before Ult_Pasw. It reads only Cve_Doc
    ''' and Desc_Doc and fills plain templates with those two, the description trimmed, instead of
    ''' calling the Integer constructor.
    ''' </summary>
    Public Shared Function SimpleHelp_FindBy(ByVal Template As CLS_Template) As CLS_Template()
        Dim strFilter As String = String.Empty
        Try
            If Not (Template Is Nothing) Then
                Dim defaultTemplate As New CLS_Template
                If (Not (Template.Alto_Pnlenc = defaultTemplate.Alto_Pnlenc)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Alto_Pnlenc=" & Template.Alto_Pnlenc
                    Else
                        strFilter = strFilter & " and Alto_Pnlenc=" & Template.Alto_Pnlenc
                    End If
                End If
                If (Not (Template.Common_Template = defaultTemplate.Common_Template)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Common_Template=" & Template.Common_Template
                    Else
                        strFilter = strFilter & " and Common_Template=" & Template.Common_Template
                    End If
                End If
                If (Not (Template.Cve_Bloq = defaultTemplate.Cve_Bloq)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Cve_Bloq=" & Template.Cve_Bloq
                    Else
                        strFilter = strFilter & " and Cve_Bloq=" & Template.Cve_Bloq
                    End If
                End If
                If (Not (Template.Cve_Doc = defaultTemplate.Cve_Doc)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Cve_Doc=" & Template.Cve_Doc
                    Else
                        strFilter = strFilter & " and Cve_Doc=" & Template.Cve_Doc
                    End If
                End If
                If (Not (Template.Desc_Doc.Trim.ToUpper = defaultTemplate.Desc_Doc.Trim.ToUpper)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Desc_Doc='" & ModFunciones.sqlEscape(Template.Desc_Doc) & "'"
                    Else
                        strFilter = strFilter & " and Desc_Doc='" & ModFunciones.sqlEscape(Template.Desc_Doc) & "'"
                    End If
                End If
                ' As in FindBy, Estatus is always added.
                If strFilter.Trim = String.Empty Then
                    strFilter = strFilter & "Estatus='" & ModFunciones.sqlEscape(Template.Estatus) & "'"
                Else
                    strFilter = strFilter & " and Estatus='" & ModFunciones.sqlEscape(Template.Estatus) & "'"
                End If
                If (Not (Template.PlantillaPadre = defaultTemplate.PlantillaPadre)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "PlantillaPadre=" & Template.PlantillaPadre
                    Else
                        strFilter = strFilter & " and PlantillaPadre=" & Template.PlantillaPadre
                    End If
                End If
                If (Not (Template.Reporte.Trim.ToUpper = defaultTemplate.Reporte.Trim.ToUpper)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Reporte='" & ModFunciones.sqlEscape(Template.Reporte) & "'"
                    Else
                        strFilter = strFilter & " and Reporte='" & ModFunciones.sqlEscape(Template.Reporte) & "'"
                    End If
                End If
                If (Not (Template.Tipo_Doc = defaultTemplate.Tipo_Doc)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Tipo_Doc=" & Template.Tipo_Doc
                    Else
                        strFilter = strFilter & " and Tipo_Doc=" & Template.Tipo_Doc
                    End If
                End If
                If (Not (Template.Ult_Acc = defaultTemplate.Ult_Acc)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & String.Format("Ult_Acc='{0}'", ModFunciones.sqlEscape(Template.Ult_Acc.ToString))
                    Else
                        strFilter = strFilter & String.Format(" and Ult_Acc='{0}'", ModFunciones.sqlEscape(Template.Ult_Acc.ToString))
                    End If
                End If
                If String.Compare(Template.Version, defaultTemplate.Version, True) <> 0 Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & String.Format("Version='{0}'", ModFunciones.sqlEscape(Template.Version))
                    Else
                        strFilter = strFilter & String.Format(" and Version='{0}'", ModFunciones.sqlEscape(Template.Version))
                    End If
                End If
                If (Not (Template.Ult_Pasw.Trim.ToUpper = defaultTemplate.Ult_Pasw.Trim.ToUpper)) Then
                    If strFilter.Trim = String.Empty Then
                        strFilter = strFilter & "Ult_Pasw='" & ModFunciones.sqlEscape(Template.Ult_Pasw) & "'"
                    Else
                        strFilter = strFilter & " and Ult_Pasw='" & ModFunciones.sqlEscape(Template.Ult_Pasw) & "'"
                    End If
                End If
                If strFilter.Trim <> String.Empty Then
                    strFilter = "Where " & strFilter & " "
                Else
                    strFilter = " where 1=2"
                End If
                Dim strSelect As String = "Select Cve_Doc, Desc_Doc from dtic_sch_doc " & strFilter
                Dim dSource As DataTable
                dSource = ExecuteDatatable(strSelect, CONFIG.SystemConnectionString)
                If (Not (dSource Is Nothing)) AndAlso dSource.Rows.Count > 0 Then
                    Dim tpls(-1) As CLS_Template
                    For Each dRow As DataRow In dSource.Rows
                        ReDim Preserve tpls(tpls.Length)
                        ' Only Cve_Doc and Desc_Doc are set, so every other property keeps its
                        ' default from the parameterless constructor.
                        tpls(tpls.Length - 1) = New CLS_Template
                        tpls(tpls.Length - 1).Cve_Doc = dRow("Cve_Doc")
                        tpls(tpls.Length - 1).Desc_Doc = dRow("Desc_Doc").ToString.Trim
                    Next
                    Return tpls
                End If
            Else
                ' A Nothing template is only reported on the console, and the function then
                ' returns Nothing.
                Console.WriteLine("El objeto templete no puede ser nulo para buscar su contenido.")
            End If
        Catch ex As Exception
            ' Errors are written to the console with the failing method's name and not rethrown.
            ' The caller gets Nothing, the same as for a search with no rows.
            Console.WriteLine(String.Format("Error en metodo: {0} , Mensaje:{1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function
#End Region
End Class
End Namespace
