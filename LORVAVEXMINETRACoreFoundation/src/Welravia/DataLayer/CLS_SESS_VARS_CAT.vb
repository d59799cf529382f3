Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.GLOBAL.CONFIG

Namespace Welravia.DataLayer
    Public Class CLS_SESS_VARS_CAT

#Region " Member Properties "

        ''' <summary>
        ''' Every string property starts empty. findBy treats a trimmed, case-insensitive match with
        ''' these defaults as "no filter", so a value of only spaces also counts as unset.
        ''' </summary>
        Public Property Module_Name As String = String.Empty
        Public Property Var_Name As String = String.Empty
        Public Property Var_Desc As String = String.Empty
        Public Property Var_Type As String = String.Empty
        ''' <summary>
        ''' Defaults to today's date at midnight. findBy compares this against a fresh instance, so
        ''' an unchanged object made on an earlier day still adds a Create_Date filter.
        ''' </summary>
        Public Property Create_Date As Date = Today
        Public Property Var_Mode As String = String.Empty

        '”Module_Name”,”Var_Name”,”Var_Desc”,”Var_Type”,”Create_Date”,”Var_Mode”

#End Region

#Region " Constructors "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the object from the first matching row. If no row matches, all properties keep
        ''' their defaults, so Module_Name stays empty rather than taking the argument. A read
        ''' failure propagates out of the constructor because LoadfromDB rethrows.
        ''' </summary>
        Public Sub New(Module_Name As String, Var_Name As String)
            LoadfromDB(Module_Name, Var_Name)
        End Sub

#End Region

#Region " Member Methods "

        Public Function Insert() As Integer
            Try
                ' Create_Date is written in a fixed invariant format, so the text does not depend
                ' on the current culture.
                Dim _qInsert As String = "INSERT INTO SESS_VARS_CAT([Module_Name],[Var_Name],[Var_Desc],[Var_Type],[Create_Date],[Var_Mode]) VALUES('" & sqlEscape(Module_Name) & "','" & sqlEscape(Var_Name) & "','" & sqlEscape(Var_Desc) & "','" & sqlEscape(Var_Type) & "','" & Create_Date.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & sqlEscape(Var_Mode) & "')"
                ' Returns the scalar result converted to Integer. Any exception is logged and
                ' turned into -1, so callers must check for -1 rather than catch.
                Return CInt(DataAccess.SqlHelper.ExecuteScalar(_qInsert, CONFIG.WelraviaConnectionString))
            Catch ex As Exception
                Console.WriteLine("DataLayer: Error in Insert: " & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function

        Public Function Update() As Integer
            Try
                ' The WHERE clause uses the same Module_Name and Var_Name that are being set.
                ' Changing either property before calling Update therefore targets the row with
                ' the new key, not the row that was loaded.
                Dim _qUpdate As String = "UPDATE SESS_VARS_CAT Set [Module_Name]='" & sqlEscape(Module_Name) & "',[Var_Name]='" & sqlEscape(Var_Name) & "',[Var_Desc]='" & sqlEscape(Var_Desc) & "',[Var_Type]='" & sqlEscape(Var_Type) & "',[Create_Date]='" & Create_Date.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "',[Var_Mode]='" & sqlEscape(Var_Mode) & "' WHERE [Module_Name]='" & sqlEscape(Module_Name) & "' AND [Var_Name]='" & sqlEscape(Var_Name) & "'"
                ' Returns the affected-row count from ExecuteNonQuery, or -1 after a logged
                ' exception.
                Return DataAccess.SqlHelper.ExecuteNonQuery(_qUpdate, CONFIG.WelraviaConnectionString)
            Catch ex As Exception
                Console.WriteLine("DataLayer: Error in Update: " & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function

        Public Function Delete() As Integer
            Try
                ' Rows are identified by the Module_Name plus Var_Name pair, the same key used by
                ' LoadfromDB and Update.
                Dim _qDelete As String = "DELETE FROM SESS_VARS_CAT WHERE [Module_Name]='" & sqlEscape(Module_Name) & "' AND [Var_Name]='" & sqlEscape(Var_Name) & "'"
                Return DataAccess.SqlHelper.ExecuteNonQuery(_qDelete, CONFIG.WelraviaConnectionString)
            Catch ex As Exception
                Console.WriteLine("DataLayer: Error in Delete: " & ex.TargetSite.Name & " - " & ex.Message)
                Return -1
            End Try
        End Function

#End Region

#Region " Private Methods "

        Private Sub LoadfromDB(mName As String, vName As String)
            Try
                Dim _qRead As String = "SELECT * FROM SESS_VARS_CAT WHERE [Module_Name]='" & sqlEscape(mName) & "' AND [Var_Name]='" & sqlEscape(vName) & "'"
                Dim _Tab As DataTable = DataAccess.SqlHelper.ExecuteDatatable(_qRead, CONFIG.WelraviaConnectionString)
                ' Only the first row is read. With no rows, nothing changes and no error is
                ' raised.
                If _Tab IsNot Nothing AndAlso _Tab.Rows.Count > 0 Then
                    With Me
                        .Module_Name = _Tab.Rows(0)("Module_Name").ToString.Trim
                        Me.Var_Name = _Tab.Rows(0)("Var_Name").ToString.Trim
                        Me.Var_Desc = _Tab.Rows(0)("Var_Desc").ToString.Trim
                        Me.Var_Type = _Tab.Rows(0)("Var_Type").ToString.Trim
                        ' A null Create_Date leaves the property at its default, Today.
                        If Not IsDBNull(_Tab.Rows(0)("Create_Date")) Then Me.Create_Date = CDate(_Tab.Rows(0)("Create_Date"))
                        Me.Var_Mode = _Tab.Rows(0)("Var_Mode").ToString.Trim
                    End With
                End If
            Catch ex As Exception
                Console.WriteLine("Error in LoadFromDB: " & ex.TargetSite.Name & " - " & ex.Message)
                ' The exception is rethrown after logging, unlike the public methods, which return
                ' -1.
                Throw
            End Try
        End Sub      'LoadfromDB

#End Region

#Region " Shared Methods "

        ''' <summary>
        ''' Query by example: each property that differs from a new instance's default becomes an
        ''' equality condition joined with AND. Returns Nothing for a Nothing argument, for no
        ''' matching rows, or after any exception, since errors are logged and swallowed.
        ''' </summary>
        Public Shared Function findBy(Var As CLS_SESS_VARS_CAT) As CLS_SESS_VARS_CAT()

            Dim _r_vars_cat() As CLS_SESS_VARS_CAT = Nothing
            Dim _qFind As String = String.Empty

            Try

                If Var IsNot Nothing Then
                    Dim _r_var As New CLS_SESS_VARS_CAT
                    ' This uses the Date's default string conversion rather than the fixed format
                    ' used by Insert and Update.
                    If Var.Create_Date <> _r_var.Create_Date Then
                        If _qFind.Trim = String.Empty Then
                            _qFind &= "Create_Date='" & Var.Create_Date & "'"
                        Else
                            _qFind &= " AND Create_Date='" & Var.Create_Date & "'"
                        End If
                    End If
                    ' Calling Trim on a property set to Nothing throws; the outer Catch then logs
                    ' it and findBy returns Nothing.
                    If Not Var.Module_Name.Trim.ToUpper = _r_var.Module_Name.Trim.ToUpper Then
                        If _qFind.Trim = String.Empty Then
                            ' Single quotes are doubled so the value stays inside the SQL literal.
                            _qFind &= "Module_Name='" & Var.Module_Name.Replace("'", "''") & "'"
                        Else
                            _qFind &= " AND Module_Name='" & Var.Module_Name.Replace("'", "''") & "'"
                        End If
                    End If
                    If Not Var.Var_Desc.Trim.ToUpper = _r_var.Var_Desc.Trim.ToUpper Then
                        If _qFind.Trim = String.Empty Then
                            _qFind &= "Var_Desc='" & Var.Var_Desc.Replace("'", "''") & "'"
                        Else
                            _qFind &= " AND Var_Desc='" & Var.Var_Desc.Replace("'", "''") & "'"
                        End If
                    End If
                    If Not Var.Var_Mode.Trim.ToUpper = _r_var.Var_Mode.Trim.ToUpper Then
                        If _qFind.Trim = String.Empty Then
                            _qFind &= "Var_Mode='" & Var.Var_Mode.Replace("'", "''") & "'"
                        Else
                            _qFind &= " AND Var_Mode='" & Var.Var_Mode.Replace("'", "''") & "'"
                        End If
                    End If
                    If Not Var.Var_Name.Trim.ToUpper = _r_var.Var_Name.Trim.ToUpper Then
                        If _qFind.Trim = String.Empty Then
                            _qFind &= "Var_Name='" & Var.Var_Name.Replace("'", "''") & "'"
                        Else
                            _qFind &= " AND Var_Name='" & Var.Var_Name.Replace("'", "''") & "'"
                        End If
                    End If
                    If Not Var.Var_Type.Trim.ToUpper = _r_var.Var_Type.Trim.ToUpper Then
                        If _qFind.Trim = String.Empty Then
                            _qFind &= "Var_Type='" & Var.Var_Type.Replace("'", "''") & "'"
                        Else
                            _qFind &= " AND Var_Type='" & Var.Var_Type.Replace("'", "''") & "'"
                        End If
                    End If

                    ' For example, Module_Name "Core" and Var_Name "X" on an instance created
                    ' today give " WHERE Module_Name='Core' AND Var_Name='X'". If every property
                    ' is at its default, no WHERE is added and the whole table is returned.
                    If _qFind.Trim <> String.Empty Then _qFind = " WHERE " & _qFind
                    Dim _qRead As String = "SELECT * FROM SESS_VARS_CAT" & _qFind & ""
                    Dim _Tab As DataTable = DataAccess.SqlHelper.ExecuteDatatable(_qRead, CONFIG.WelraviaConnectionString)
                    If _Tab IsNot Nothing AndAlso _Tab.Rows.Count > 0 Then
                        Dim _Found() As CLS_SESS_VARS_CAT = New CLS_SESS_VARS_CAT() {}
                        For Each _r As DataRow In _Tab.Rows
                            ' Grows the array by one slot per row, so the final length equals the
                            ' row count.
                            ReDim Preserve _Found(_Found.Length)
                            ' Each match is reloaded through the key constructor, which issues one
                            ' further query per row. A reload failure aborts the loop, and the
                            ' outer Catch returns Nothing.
                            _Found(_Found.Length - 1) = New CLS_SESS_VARS_CAT(_r("Module_Name").ToString.Trim, _r("Var_Name").ToString.Trim)
                        Next
                        _r_vars_cat = _Found
                    End If
                Else
                    Console.WriteLine("FindBy: No Arguments To Find")
                End If

            Catch ex As Exception
                Console.WriteLine("Error in find: " & ex.TargetSite.Name & " - " & ex.Message)
            End Try
            Return _r_vars_cat
        End Function

#End Region


    End Class  'CLS_SESS_VARS_CAT

End Namespace  'LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
