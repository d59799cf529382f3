' Reads and writes book variable records through SqlHelper, using the connection string held in
' [GLOBAL].CONFIG. An instance is filled either by the Id constructor, which loads one row, or by
' setting its properties. Before insert or Delete runs its statement, it runs a lookup query and
' needs a non-blank id and login in the first row. The shared findBy builds a filter from the
' properties that differ from a default instance, finds the table name through getTableName, and
' returns one reloaded instance per matching row. Errors go to the console or a message box and
' come back as -1 or Nothing, never as exceptions.
Option Explicit On
Imports System.Data.SqlClient
Imports Oracle.ManagedDataAccess.Client
Imports System.ComponentModel
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.ModEnums
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer
    Public Class CLS_BOOK_GLOBALVARS

        Public Const bookName_ As String = "Book_GlobalVars_Sist"

#Region " Variables "
        ''' <summary>
        ''' _Id and _BOOK_Id start at 0 and _Book_Field starts as an empty string. findBy treats
        ''' these defaults as "not set" and leaves those properties out of its filter, so an Id or
        ''' BOOK_Id of 0 cannot be searched for.
        ''' </summary>
        Private _Id As Integer
        Private _BOOK_Id As Integer
        Private _Book_Field As String = String.Empty

#End Region

#Region " Constructor "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Loads the row with this Id through loadFromDB. If no row is found or the load fails, a
        ''' message box is shown and the instance keeps its default values; the constructor does not
        ''' throw.
        ''' </summary>
        Public Sub New(ByVal id As Integer)

            loadFromDB(id)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' ReadOnlyAttribute and BrowsableAttribute only change how designers and property grids
        ''' show this property. Code can still assign it through the setter, which is how a findBy
        ''' caller describes a search.
        ''' </summary>
        <DesignOnlyAttribute(False), ReadOnlyAttribute(True), BrowsableAttribute(False), BindableAttribute(False), CategoryAttribute("Datos"), DescriptionAttribute("Indicates the Id of the variable.")> _
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        <DesignOnlyAttribute(False), ReadOnlyAttribute(True), BrowsableAttribute(False), BindableAttribute(False), CategoryAttribute("Datos"), DescriptionAttribute("Indicates the book where the variable is located.")> _
        Public Property BOOK_Id() As Integer
            Get
                Return _BOOK_Id
            End Get
            Set(ByVal Value As Integer)
                _BOOK_Id = Value
            End Set
        End Property

        <DesignOnlyAttribute(False), ReadOnlyAttribute(True), BrowsableAttribute(False), BindableAttribute(False), CategoryAttribute("Datos"), DescriptionAttribute("Indicates the name of the variable.")> _
        Public Property Book_Field() As String
            Get
                Return _Book_Field
            End Get
            Set(ByVal value As String)
                _Book_Field = value
            End Set
        End Property

#End Region

#Region " Public "

        'Method to Save a variable 
        Public Function insert() As Integer
            ' Returns the integer from the scalar statement on success. Every failure path returns
            ' -1: missing configuration, an empty lookup result, a blank id or login in its first
            ' row, or any exception.
            Dim result As Integer
            Dim dTable As DataTable
            Dim sql As String
            Dim hasRows As Boolean
            Dim hasData As Boolean
            Dim a_strid As String = String.Empty
            Dim a_strLogin As String = String.Empty
            Dim a_strNickName As String = String.Empty


            Try
                ' AndAlso short-circuits, so a missing CONFIG is detected before its connection
                ' string is read, and a string of only spaces also counts as missing. In this
                ' single-line If, the Return after the colon belongs to the Then part.
                Dim hasConfig As Boolean = (Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty)
                If Not hasConfig Then System.Console.WriteLine(p.a(112617573)) : Return -1

                sql = p.a(112596306)
                dTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)

                'Set the has Rows indicator
                hasRows = If(Not dTable Is Nothing, dTable.Rows.Count > 0, False)

                If hasRows Then

                    ' Only the first row of the lookup result is read. Its id value is spliced
                    ' into the statement, and its login value only has to be non-blank.
                    a_strid = dTable.Rows(0).Item(p.a(112618126)).ToString.Trim
                    a_strLogin = dTable.Rows(0).Item(p.a(112618128)).ToString.Trim
                    ' The current user's initials are used only when a user with a non-blank Login
                    ' exists; otherwise an empty string goes through sqlEscape.
                    If Not [GLOBAL].gUsuario Is Nothing AndAlso [GLOBAL].gUsuario.Login.Trim <> String.Empty Then
                        a_strNickName = [GLOBAL].gUsuario.Iniciales
                    End If


                    'Check for the Login
                    If a_strid.Trim <> String.Empty AndAlso a_strLogin.Trim <> String.Empty Then
                        sql = p.a(112618146)

                        ' Mid(_Book_Field, 1, 50) keeps at most the first 50 characters, so a
                        ' 60-character name is stored as its first 50 and a 12-character name is
                        ' kept whole.
                        sql += p.a(112618479) & a_strid & p.a(112618492) & sqlEscape(a_strNickName) & p.a(112647835) & _BOOK_Id & p.a(112647829) & sqlEscape(Mid(_Book_Field, 1, 50)) & p.a(112618336)
                        sql += p.a(112618259)
                        sql += p.a(112617697)

                        sql = p.a(112617606) & sql & p.a(112617618)
                        ' ExecuteScalar's first value is converted to Integer and becomes the
                        ' method's result.
                        result = CType(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString), Integer)
                    Else

                        System.Console.WriteLine(p.a(112617647))
                        result = -1
                    End If

                Else

                    System.Console.WriteLine(p.a(112617647))
                    result = -1

                End If

            Catch ex As Exception

                ' The exception is not rethrown. The message names the failing method through
                ' TargetSite, and the caller sees -1.
                System.Console.WriteLine(p.a(112617488) & ex.TargetSite.Name & p.a(112655949) & ex.Message, p.a(112626465), MessageBoxButtons.OK, MessageBoxIcon.Error)
                result = -1

            End Try

            Return result

        End Function

        ''' <summary>
        ''' Applies the same checks as insert: the same lookup must return a first row with a
        ''' non-blank id and login. The statement is then keyed on this instance's Id, not BOOK_Id.
        ''' </summary>
        Public Function Delete() As Integer
            Dim sql As String
            Dim hasData As Boolean
            Dim result As Integer
            Dim dTable As DataTable
            Dim a_strid As String = String.Empty
            Dim a_strLogin As String = String.Empty
            Dim a_strNickName As String = String.Empty

            Try
                Dim hasConfig As Boolean = (Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty)
                If Not hasConfig Then System.Console.WriteLine(p.a(112617573)) : Return -1

                sql = p.a(112596306)
                dTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                hasData = If(Not dTable Is Nothing, dTable.Rows.Count > 0, False)

                If hasData = True Then

                    a_strid = dTable.Rows(0).Item(p.a(112618126)).ToString.Trim
                    a_strLogin = dTable.Rows(0).Item(p.a(112618128)).ToString.Trim
                    If Not [GLOBAL].gUsuario Is Nothing AndAlso [GLOBAL].gUsuario.Login.Trim <> String.Empty Then
                        a_strNickName = [GLOBAL].gUsuario.Iniciales
                    End If

                    'Check for the Login

                    If a_strid.Trim <> String.Empty AndAlso a_strLogin.Trim <> String.Empty Then
                        ' _Id is concatenated as it stands, so an instance that was never loaded
                        ' or assigned targets Id 0.
                        sql = p.a(112617930) & a_strid & p.a(112617948) & _Id
                        result = CType(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString), Integer)
                    Else
                        System.Console.WriteLine(p.a(112617647))
                        result = -1
                    End If

                Else
                    System.Console.WriteLine(p.a(112617647))
                    result = -1

                End If

            Catch ex As Exception

                System.Console.WriteLine(p.a(112617488) & ex.TargetSite.Name & p.a(112655949) & ex.Message, p.a(112626465), MessageBoxButtons.OK, MessageBoxIcon.Error)
                result = -1

            End Try
            Return result
        End Function

#End Region

#Region " Private "

        ''' <summary>
        ''' Copies the first returned row straight into the backing fields, without going through
        ''' the property setters.
        ''' </summary>
        Private Sub loadFromDB(ByVal id As Integer)

            Try

                Dim dTable As DataTable = getVariableById(id)
                Dim hasData As Boolean = If(Not dTable Is Nothing, dTable.Rows.Count > 0, False)

                If hasData Then

                    ' Id and BOOK_Id are assigned only when their column is not DBNull, so a null
                    ' column leaves the value at 0. Book_Field goes through ToString, which turns
                    ' DBNull into an empty string.
                    If Not IsDBNull(dTable.Rows(0).Item(p.a(112623990))) Then
                        _Id = CType(dTable.Rows(0).Item(p.a(112623990)), Integer)
                    End If

                    If Not IsDBNull(dTable.Rows(0).Item(p.a(112617877))) Then
                        _BOOK_Id = CType(dTable.Rows(0).Item(p.a(112617877)), Integer)
                    End If

                    _Book_Field = dTable.Rows(0).Item(p.a(112617895)).ToString.Trim


                Else
                    ' A missing row is reported through a message box, and all fields stay at
                    ' their defaults.
                    MessageBox.Show(p.a(112617910))
                End If


            Catch ex As Exception
                MessageBox.Show(p.a(112617853) & ex.TargetSite.Name & p.a(112655949) & ex.Message, p.a(112626465), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the table for one id, or Nothing if anything throws. CONFIG is read here without
        ''' a check, so missing configuration surfaces as Nothing and then as the missing-row
        ''' message in loadFromDB.
        ''' </summary>
        Private Function getVariableById(ByVal id As Integer) As DataTable

            Try

                Dim tableName As String
                tableName = getTableName()

                Dim sql As String
                sql = p.a(112595153) & tableName & p.a(112595180) & id & p.a(112617776)

                Dim dTable As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                Return dTable

            Catch ex As Exception
                System.Console.WriteLine(p.a(112619206) & ex.TargetSite.Name & p.a(112655949) & ex.Message)
                getVariableById = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Shared so that findBy can call it without an instance. It returns the trimmed first
        ''' column of the first row of a fixed query. It returns an empty string when configuration
        ''' is missing, no row comes back, or the query throws.
        ''' </summary>
        Private Shared Function getTableName() As String
            Dim dTable As DataTable
            Dim hasData As Boolean

            Try
                Dim hasConfig As Boolean = (Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString <> String.Empty)

                If hasConfig Then

                    dTable = SqlHelper.ExecuteDatatable(p.a(112619257), [GLOBAL].CONFIG.SystemConnectionString)

                    'Set the has Rows indicator
                    hasData = If(Not dTable Is Nothing, dTable.Rows.Count > 0, False)

                    If hasData Then


                        Return dTable.Rows(0).Item(p.a(112618126)).ToString.Trim

                    Else

                        Return String.Empty

                    End If

                Else

                    System.Console.WriteLine(p.a(112619040))
                    Return String.Empty

                End If

            Catch ex As Exception
                System.Console.WriteLine(p.a(112619509) & ex.TargetSite.Name & p.a(112655949) & ex.Message)
                Return String.Empty
            End Try

        End Function

#End Region

#Region " Shared "

        ''' <summary>
        ''' Searches by example: each property of GlobalVar that differs from a new default instance
        ''' adds one condition. Returns Nothing, never an empty array, when GlobalVar is Nothing,
        ''' the table name is blank, no rows match, or an exception occurs.
        ''' </summary>
        Public Overloads Shared Function findBy(ByVal GlobalVar As CLS_BOOK_GLOBALVARS) As CLS_BOOK_GLOBALVARS()
            findBy = Nothing
            Dim condition As String = String.Empty
            Try


                If Not GlobalVar Is Nothing Then

                    Dim defaultObj As New CLS_BOOK_GLOBALVARS

                    ' The comparison trims and upper-cases Book_Field, so a value of only spaces
                    ' counts as the default. The untrimmed value is what gets escaped into the
                    ' condition.
                    If GlobalVar.Book_Field.Trim.ToUpper <> defaultObj.Book_Field.Trim.ToUpper Then
                        ' Each property uses one fragment when it starts the condition and a
                        ' different one when it follows an earlier condition. For example, BOOK_Id
                        ' 7 with the other properties at their defaults produces only the opening
                        ' BOOK_Id fragment followed by 7.
                        If condition.Trim = String.Empty Then
                            condition = condition & p.a(112619446) & sqlEscape(GlobalVar.Book_Field) & p.a(112652777)
                        Else
                            condition = condition & p.a(112619329) & sqlEscape(GlobalVar.Book_Field) & p.a(112652777)
                        End If
                    End If

                    If Not GlobalVar.BOOK_Id = defaultObj.BOOK_Id Then
                        If condition.Trim = String.Empty Then
                            condition = condition & p.a(112619367) & GlobalVar.BOOK_Id
                        Else
                            condition = condition & p.a(112619382) & GlobalVar.BOOK_Id
                        End If
                    End If

                    If Not GlobalVar.Id = defaultObj.Id Then
                        If condition.Trim = String.Empty Then
                            condition = condition & p.a(112596741) & GlobalVar.Id
                        Else
                            condition = condition & p.a(112596756) & GlobalVar.Id
                        End If
                    End If

                    ' A non-empty condition is wrapped in a prefix and suffix. If no property was
                    ' set, a fixed fallback is used, so a default GlobalVar still runs a query.
                    If condition.Trim <> String.Empty Then
                        condition = p.a(112653869) + condition + p.a(112619264)
                    Else
                        condition = p.a(112596170)
                    End If

                    Dim tableName As String = getTableName()

                    If Not tableName Is Nothing AndAlso tableName.Trim <> String.Empty Then

                        Dim sql As String = p.a(112619289) & tableName & p.a(112619326) & condition & p.a(112618694)
                        Dim dTable As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)

                        If Not dTable Is Nothing AndAlso dTable.Rows.Count > 0 Then

                            Dim objects() As CLS_BOOK_GLOBALVARS
                            objects = New CLS_BOOK_GLOBALVARS() {}

                            For Each row As DataRow In dTable.Rows
                                ' Using the current length as the new upper bound grows the array
                                ' by one element per row: length 0 becomes 1 and the new slot is
                                ' index 0.
                                ReDim Preserve objects(objects.Length)
                                ' Each element is rebuilt through the Id constructor, which runs
                                ' getTableName and another select. So n rows cost 2n more queries,
                                ' and a row that fails to load yields an instance with default
                                ' values.
                                objects(objects.Length - 1) = New CLS_BOOK_GLOBALVARS(CType(row.Item(p.a(112623990)), Integer))
                            Next

                            Return objects

                        End If

                    Else

                        System.Console.WriteLine(p.a(112618717))
                    End If


                Else

                    System.Console.WriteLine(p.a(112618666))

                End If

            Catch ex As Exception

                System.Console.WriteLine(p.a(112618503) & ex.TargetSite.Name & p.a(112655949) & ex.Message)

            End Try

            ' Reached on every path that did not return the array, including after a caught
            ' exception.
            Return Nothing

        End Function

#End Region

    End Class

End Namespace
