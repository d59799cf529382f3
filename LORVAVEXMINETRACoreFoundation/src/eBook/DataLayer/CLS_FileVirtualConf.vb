Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBOOK.DataLayer
''' <summary>
''' Holds one row of TRA_CAT_FILE_VIRTUAL as properties, loads it by ID, builds INSERT/UPDATE SQL
''' text from the current property values, and searches the table by example through FindBy.
''' </summary>
Public Class CLS_FileVirtualConf

#Region "Properties"

    ''' <summary>
    ''' Stays 0 when built with the parameterless constructor or when the ID given to the loading
    ''' constructor matches no row; FindBy treats 0 as "no filter on id".
    ''' </summary>
    Public Property Id As Integer
    Public Property Cve_Bloq As Integer
    Public Property Id_Doc As Integer
    Public Property Hoja_Trabajo As String = String.Empty
    Public Property Des_Bloq As String = String.Empty
    ''' <summary>
    ''' Defaults to the time the object is created, so FindBy cannot use a fresh instance's value as
    ''' a neutral default and never filters on this column.
    ''' </summary>
    Public Property Ult_Import As DateTime = Now
    Public Property Ult_Archivo As String = String.Empty
    Public Property Inc_Col As String = String.Empty
    Public Property Nom_Col As String = String.Empty
    Public Property Tip_Col As String = String.Empty
    Public Property Key_Col As String = String.Empty
    Public Property Org_Col As String = String.Empty
    #End Region

#Region "Constructor"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads from the database immediately; a missing row is not an error and leaves every property
    ''' at its default.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        _chargeData(Id)
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Reads only the first returned row. Numeric and date columns are assigned only when not
    ''' DBNull, keeping their defaults otherwise; string columns go through ToString, which turns
    ''' DBNull into an empty string, then Trim.
    ''' </summary>
    Private Sub _chargeData(ByVal pId As Integer)
        Try
            Dim sqlText = $"SELECT * FROM TRA_CAT_FILE_VIRTUAL WHERE ID = {pId}"

            Dim VirtFile As DataTable = SqlHelper.ExecuteDatatable(sqlText, CONFIG.SystemConnectionString)

            If VirtFile IsNot Nothing AndAlso VirtFile.Rows.Count > 0 Then
                Dim row As DataRow = VirtFile.Rows(0)

                If Not IsDBNull(row.Item("CVE_BLOQ")) Then Me.Cve_Bloq = row.Item("CVE_BLOQ")
                Me.Des_Bloq = row.Item("DES_BLOQ").ToString.Trim
                Me.Hoja_Trabajo = row.Item("HOJA_TRABAJO").ToString.Trim
                If Not IsDBNull(row.Item("ID")) Then Me.Id = row.Item("ID")
                If Not IsDBNull(row.Item("ID_DOC")) Then Me.Id_Doc = row.Item("ID_DOC")
                Me.Inc_Col = row.Item("INC_COL").ToString.Trim
                Me.Key_Col = row.Item("KEY_COL").ToString.Trim
                Me.Nom_Col = row.Item("NOM_COL").ToString.Trim
                Me.Org_Col = row.Item("ORG_COL").ToString.Trim
                Me.Tip_Col = row.Item("TIP_COL").ToString.Trim
                Me.Ult_Archivo = row.Item("ULT_ARCHIVO").ToString.Trim
                If Not IsDBNull(row.Item("ULT_IMPORT")) Then Me.Ult_Import = row.Item("ULT_IMPORT")
            End If
        Catch ex As Exception
            ' Every method here rethrows as a plain Exception whose message is prefixed with the
            ' method name, so callers see messages such as "_chargeData() | ..." and lose the
            ' original exception type.
            Dim msg As String = "_chargeData() | " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

#Region "Insert & Update"
    ''' <summary>
    ''' Returns the new row's ID from SCOPE_IDENTITY but does not store it in Me.Id, so the caller
    ''' must assign it before calling Update on the same object.
    ''' </summary>
    Public Function Insert() As Integer
        Try
            ' SCOPE_IDENTITY comes back as a numeric scalar; CType converts it to Integer.
            Dim qry As String = GetInsertScript() + "; SELECT SCOPE_IDENTITY();"
            Return CType(SqlHelper.ExecuteScalar(qry, CONFIG.SystemConnectionString), Integer)
        Catch ex As Exception
            Dim msg As String = "Insert() | " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function GetInsertScript() As String
        Try
            ' Id is left out so the database assigns it. Single quotes in text values are doubled
            ' to stay inside the literals, and Ult_Import keeps only its date, so the time part is
            ' lost on insert.
            Dim qry As String = $"INSERT INTO TRA_CAT_FILE_VIRTUAL (CVE_BLOQ,ID_DOC,HOJA_TRABAJO,DES_BLOQ,ULT_IMPORT,ULT_ARCHIVO,INC_COL,NOM_COL,TIP_COL,KEY_COL,ORG_COL) VALUES ({Cve_Bloq},{Id_Doc},'{Replace(Hoja_Trabajo, "'", "''")}','{Replace(Des_Bloq, "'", "''")}','{Format(Ult_Import, "yyyy-MM-dd")}','{Replace(Ult_Archivo, "'", "''")}','{Replace(Inc_Col, "'", "''")}','{Replace(Nom_Col, "'", "''")}','{Replace(Tip_Col, "'", "''")}','{Replace(Key_Col, "'", "''")}','{Replace(Org_Col, "'", "''")}')"
            Return qry
        Catch ex As Exception
            Dim msg = $"GetInsertScript() | {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function GetUpdateScript() As String
        Try
            ' Text values come from Funciones.sqlEscape with no quotes added here, so its output
            ' must already be a complete SQL literal. The row is chosen by the absolute value of
            ' Id, so an Id of -5 updates row 5.
            Dim qry As String = $"UPDATE TRA_CAT_FILE_VIRTUAL SET CVE_BLOQ={Cve_Bloq}, ID_DOC={Id_Doc}, HOJA_TRABAJO={Funciones.sqlEscape(Hoja_Trabajo)}, DES_BLOQ={Funciones.sqlEscape(Des_Bloq)}, ULT_IMPORT='{Format(Ult_Import, "yyyy-MM-dd")}', ULT_ARCHIVO={Funciones.sqlEscape(Ult_Archivo)}, INC_COL={Funciones.sqlEscape(Inc_Col)}, NOM_COL={Funciones.sqlEscape(Nom_Col)}, TIP_COL={Funciones.sqlEscape(Tip_Col)}, KEY_COL={Funciones.sqlEscape(Key_Col)}, ORG_COL={Funciones.sqlEscape(Org_Col)} WHERE ID = {Math.Abs(Id)}"
            Return qry
        Catch ex As Exception
            Dim msg = $"GetUpdateScript() | {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function Update() As Integer
        Try
            ' Appends a second statement to the UPDATE text and runs both in a single batch
            ' through ExecuteScalar.
            Dim qry As String = GetUpdateScript() + "SELECT 1;"
            Return CType(SqlHelper.ExecuteScalar(qry, CONFIG.SystemConnectionString), Integer)
        Catch ex As Exception
            Dim msg As String = "Update() | " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds a query by example: only properties that differ from a fresh instance's defaults
    ''' become AND-ed equality conditions. Zero numbers and empty or whitespace-only strings are
    ''' never filtered on, so matching a stored 0 or empty value is not possible.
    ''' </summary>
    Public Shared Function FindBy(ByVal FileVirtualConf As CLS_FileVirtualConf) As List(Of CLS_FileVirtualConf)

        Dim lstFileVirtualConf As List(Of CLS_FileVirtualConf) = Nothing
        Dim qry As String = String.Empty
        Try
            If FileVirtualConf IsNot Nothing Then
                ' Provides the default values each property is compared against; a new instance is
                ' used rather than literal constants.
                Dim objCompare As New CLS_FileVirtualConf
                With FileVirtualConf
                    If .Cve_Bloq <> objCompare.Cve_Bloq Then
                        ' The first condition found opens a parenthesis, and the WHERE step later
                        ' closes it; later conditions are prefixed with AND.
                        If qry.Trim = String.Empty Then
                            qry += $"(cve_bloq = {.Cve_Bloq}"
                        Else
                            qry += $" AND cve_bloq = {.Cve_Bloq}"
                        End If
                    End If
                    ' The emptiness check trims and ignores case, but only des_bloq and
                    ' hoja_trabajo also trim the value written into the SQL; the other text
                    ' filters send the value untrimmed.
                    If .Des_Bloq.Trim.ToUpper <> objCompare.Des_Bloq.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(des_bloq = {Funciones.sqlEscape(.Des_Bloq.Trim)}"
                        Else
                            qry += $" AND des_bloq = {Funciones.sqlEscape(.Des_Bloq.Trim)}"
                        End If
                    End If
                    If .Hoja_Trabajo.Trim.ToUpper <> objCompare.Hoja_Trabajo.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(hoja_trabajo = {Funciones.sqlEscape(.Hoja_Trabajo.Trim)}"
                        Else
                            qry += $" AND hoja_trabajo = {Funciones.sqlEscape(.Hoja_Trabajo.Trim)}"
                        End If
                    End If
                    If .Id <> objCompare.Id Then
                        If qry.Trim = String.Empty Then
                            qry += $"(id = {.Id}"
                        Else
                            qry += $" AND id = {.Id}"
                        End If
                    End If
                    If .Id_Doc <> objCompare.Id_Doc Then
                        If qry.Trim = String.Empty Then
                            qry += $"(id_doc = {.Id_Doc}"
                        Else
                            qry += $" AND id_doc = {.Id_Doc}"
                        End If
                    End If
                    If .Inc_Col.Trim.ToUpper <> objCompare.Inc_Col.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(inc_col = {Funciones.sqlEscape(.Inc_Col)}"
                        Else
                            qry += $" AND inc_col = {Funciones.sqlEscape(.Inc_Col)}"
                        End If
                    End If
                    If .Key_Col.Trim.ToUpper <> objCompare.Key_Col.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(key_col = {Funciones.sqlEscape(.Key_Col)}"
                        Else
                            qry += $" AND key_col = {Funciones.sqlEscape(.Key_Col)}"
                        End If
                    End If

                    If .Nom_Col.Trim.ToUpper <> objCompare.Nom_Col.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(nom_col = {Funciones.sqlEscape(.Nom_Col)}"
                        Else
                            qry += $" AND nom_col = {Funciones.sqlEscape(.Nom_Col)}"
                        End If
                    End If

                    If .Org_Col.Trim.ToUpper <> objCompare.Org_Col.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(org_col = {Funciones.sqlEscape(.Org_Col)}"
                        Else
                            qry += $" AND org_col = {Funciones.sqlEscape(.Org_Col)}"
                        End If
                    End If

                    If .Tip_Col.Trim.ToUpper <> objCompare.Tip_Col.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(tip_col = {Funciones.sqlEscape(.Tip_Col)}"
                        Else
                            qry += $" AND tip_col = {Funciones.sqlEscape(.Tip_Col)}"
                        End If
                    End If

                    If .Ult_Archivo.Trim.ToUpper <> objCompare.Ult_Archivo.Trim.ToUpper Then
                        If qry.Trim = String.Empty Then
                            qry += $"(ult_archivo = {Funciones.sqlEscape(.Ult_Archivo)}"
                        Else
                            qry += $" AND ult_archivo = {Funciones.sqlEscape(.Ult_Archivo)}"
                        End If
                    End If

                End With
                If qry.Trim <> String.Empty Then
                    ' For example, Cve_Bloq = 3 and Id_Doc = 7 produce "WHERE (cve_bloq = 3 AND
                    ' id_doc = 7)".
                    qry = $"WHERE {qry})"
                End If

                ' With no conditions, qry is empty and the whole table is selected.
                qry = $"SELECT * FROM TRA_CAT_FILE_VIRTUAL {qry}"

                Dim dtFiles As DataTable = SqlHelper.ExecuteDatatable(qry, CONFIG.SystemConnectionString)

                If dtFiles IsNot Nothing AndAlso dtFiles.Rows.Count > 0 Then


                    lstFileVirtualConf = New List(Of CLS_FileVirtualConf)

                    ' Each match is reloaded through the ID constructor, so there is one extra
                    ' query per returned row, and rows without an ID are skipped.
                    For Each row As DataRow In dtFiles.Rows
                        If Not IsDBNull(row.Item("ID")) Then
                            lstFileVirtualConf.Add(New CLS_FileVirtualConf(row.Item("ID")))
                        End If

                    Next

                Else
                    ' When nothing matches, lstFileVirtualConf stays Nothing, so callers get
                    ' Nothing rather than an empty list.
                    FileVirtualConf = Nothing
                End If

            Else
                ' A Nothing argument is rejected rather than treated as "select all"; pass a new
                ' instance to get every row.
                Throw New Exception("Parameter Files is required!")
            End If

            Return lstFileVirtualConf

        Catch ex As Exception
            ' Unlike the instance methods, the caught exception itself is logged and rethrown,
            ' without a wrapping message.
            Console.WriteLine("FindBy():" & ex.Message)
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
