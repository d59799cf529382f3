' Holds one set of numbered on/off rights for a single system and moves it to and from three
' tables: per user (ussister), per position (PERMPUES) and per group (PERMGROUP). The writing
' methods replace the stored set by deleting the owner's rows for the current Sistema and then
' inserting one row for each true slot from 0 to 99. The reading methods build an object by
' setting true each slot named in a Permiso column. GetAllPerms_ merges user, position and group
' rows into one object, so a right from any source is granted. The collection class keeps one such
' object per system, in the order the system list returns them.
Imports LORVAVEX.EVRERA.Classes
Imports System.Collections.Generic
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports [GLOBAL]

Namespace Classes
<Serializable()> Public Class CLS_PERMISOS
    ''' <summary>
    ''' VB arrays declare their upper bound, so this has 101 slots (0 to 100), all False at start.
    ''' Any index outside that range throws IndexOutOfRangeException.
    ''' </summary>
    Private _PERMIT(100) As Boolean
    ''' <summary>
    ''' Kept as text. The reading methods assign an integer system id here, which VB converts, so an
    ''' id of 7 is stored as "7".
    ''' </summary>
    Private _SISTEMA As String
    Private _IDSIST As Integer

    ''' <summary>
    ''' Default property, so code on this class can write Me(5) or p(5) to read or set right number
    ''' 5 directly.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Boolean
        Get
            Return _PERMIT(Index)
        End Get
        Set(ByVal value As Boolean)
            _PERMIT(Index) = value
        End Set
    End Property

    Public Property Sistema() As String
        Get
            Return _SISTEMA
        End Get
        Set(ByVal value As String)
            _SISTEMA = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces Sistema on this object before saving, so later calls on the same object also use
    ''' cSistema.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer, cSistema As String) As Integer
        _SISTEMA = cSistema
        Return Save(UserID)
    End Function

    ''' <summary>
    ''' Returns the value ExecuteNonQuery gave for the last statement it ran. With slots 3 and 7
    ''' true, that is the second insert. With no slot true, it is the result of the delete.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer) As Integer
        Try
            Dim nI As Integer
            Dim Result As Integer

            ' Single quotes in Sistema are doubled so the value stays one SQL string literal.
            Dim SQL = "Delete from ussister where sistema = '" + Replace(Sistema, "'", "''") + "' and Nuseid = " + UserID.ToString + ";"

            ' The delete must run before the inserts. Without it, rights cleared on this object
            ' would stay in the table, and rights still set would be inserted a second time.
            Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)

            ' Only slots 0 to 99 are written; slot 100 is never stored.
            For nI = 0 To 99
                If Me(nI) = True Then
                    SQL = "Insert into ussister (Nuseid , Sistema, Permiso) values (" + UserID.ToString + ", '" + Replace(Sistema, "'", "''") + "', " + nI.ToString + ")"
                    Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)
                End If
            Next
            Return Result
        Catch ex As Exception
            ' After the message the method returns 0, the same value a successful run can return.
            MessageBox.Show("ERROR Grabando Permisos" + ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Removes the user's rows for every system, not only the current Sistema. If an exception is
    ''' caught, the function ends without a Return and yields the Integer default 0.
    ''' </summary>
    Public Function DeleteByUser(ByVal UserId As Integer) As Integer
        Try
            Dim resultado As Integer

            Dim SQL As String = "Delete from ussister where nuseid = " & UserId.ToString & ";"
            resultado = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)
            Return resultado
        Catch ex As Exception
            MessageBox.Show("ERROR Borrando Permisos por Usuario" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same delete-then-insert pattern as Save, keyed by NumeroPuesto in PERMPUES.
    ''' </summary>
    Public Function SetPermisosPuesto_(ByVal PuestoID As Integer) As Integer
        Try
            Dim nI As Integer
            Dim Result As Integer

            Dim SQL = "Delete from PERMPUES where Sistema = '" + Replace(Sistema, "'", "''") + "' AND NumeroPuesto = " + PuestoID.ToString + ";"

            Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)

            For nI = 0 To 99
                If Me(nI) = True Then
                    SQL = "Insert into PERMPUES (NumeroPuesto, Sistema, Permiso) values (" + PuestoID.ToString + ", '" + Replace(Sistema, "'", "''") + "', " + nI.ToString + ")"
                    Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)
                End If
            Next
            Return Result
        Catch ex As Exception
            MessageBox.Show("ERROR Grabando Permisos" + ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same pattern keyed by Id_Group in PERMGROUP. Return Nothing in an Integer function yields 0.
    ''' </summary>
    Public Function SetPermGroup_(ByVal GroupID As Integer) As Integer
        Try
            Dim nI As Integer
            Dim Result As Integer

            Dim SQL = "Delete from PERMGROUP where Sistema = '" + Replace(Sistema, "'", "''") + "' AND Id_Group = " + GroupID.ToString + ";"

            Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)

            For nI = 0 To 99
                If Me(nI) = True Then
                    SQL = "Insert into PERMGROUP (Id_Group, Sistema, Permiso) values (" + GroupID.ToString + ", '" + Replace(Sistema, "'", "''") + "', " + nI.ToString + ")"
                    Result = ExecuteNonQuery(SQL, CONFIG.CONN_STRING_PASS)
                End If
            Next
            Return Result
        Catch ex As Exception
            MessageBox.Show("ERROR Grabando Permisos por Grupo" + ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a separate object with the same Sistema and all 101 slots copied. Later changes to
    ''' the copy do not affect this object.
    ''' </summary>
    Public Function Copy() As CLS_PERMISOS
        Dim npermiso As CLS_PERMISOS = Nothing
        Try
            Dim nI As Integer

            npermiso = New CLS_PERMISOS

            npermiso.Sistema = Sistema

            For nI = 0 To 100
                npermiso(nI) = Me(nI)
            Next
            Return npermiso
        Catch ex As Exception
            MessageBox.Show("ERROR copiando Permisos " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as Save(UserID), but every statement runs on the connection string the caller passes
    ''' instead of CONFIG.CONN_STRING_PASS.
    ''' </summary>
    Public Function SavePermisos(ByVal UserID As Integer, ByVal ConexionStringsP As String) As Integer
        Try
            Dim nI As Integer
            Dim Result As Integer

            Dim SQL = "Delete from ussister where sistema = '" + Replace(Sistema, "'", "''") + "' and Nuseid = " + UserID.ToString + ";"

            Result = ExecuteNonQuery(SQL, ConexionStringsP)

            For nI = 0 To 99
                If Me(nI) = True Then
                    SQL = "Insert into ussister (Nuseid , Sistema, Permiso) values (" + UserID.ToString + ", '" + Replace(Sistema, "'", "''") + "', " + nI.ToString + ")"
                    Result = ExecuteNonQuery(SQL, ConexionStringsP)
                End If
            Next
            Return Result
        Catch ex As Exception
            MessageBox.Show("ERROR Grabando Permisos" + ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sistema is compared with a numeric id without quotes here, unlike the writing methods, which
    ''' quote the text value.
    ''' </summary>
    Public Shared Function GetPermitById_(ByVal PermitId As Integer, ByVal nIDSIST As Integer) As DataTable
        Try
            Dim dt As DataTable
            Dim SQL As String = "Select * from USSISTER where Sistema = " & nIDSIST.ToString & " AND id = " & PermitId & ";"
            dt = ExecuteDatatable(SQL, CONFIG.CONN_STRING_PASS)
            Return dt
        Catch ex As Exception
            MessageBox.Show("ERROR obteniendo Permiso por Id " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' No Try block, so database exceptions reach the caller.
    ''' </summary>
    Public Shared Function GetAllPermisosBySystem_(nIDSIST As Integer) As DataTable
        Dim dt As DataTable
        Dim SQL As String = "Select * from USSISTER where Sistema = " + nIDSIST.ToString + ";"
        dt = ExecuteDatatable(SQL, CONFIG.CONN_STRING_PASS)
        Return dt
    End Function

    ''' <summary>
    ''' Returns the user's rows across all systems. Like the method above, it lets exceptions
    ''' propagate.
    ''' </summary>
    Public Shared Function GetAllPermisosByUser_(nIDUSER As Integer) As DataTable
        Dim dt As DataTable
        Dim SQL As String = "Select * from USSISTER where NUSEID = " + nIDUSER.ToString + ";"
        dt = ExecuteDatatable(SQL, CONFIG.CONN_STRING_PASS)
        Return dt
    End Function

    ''' <summary>
    ''' Starts with all slots false. Each source only ever sets slots to true, so the order of
    ''' sources does not change the result. For example, user rows 2, position row 5 and group rows
    ''' 2 and 9 give slots 2, 5 and 9 true.
    ''' </summary>
    Public Shared Function GetAllPerms_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer, ByVal PositionId As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Dim PERMISOS As New CLS_PERMISOS
        Dim SQL As String = "SELECT * FROM USSISTER WHERE SISTEMA =" + nIDSIST.ToString + " AND NUSEID = " + nIDUSER.ToString + ";"
        ' The same object is filled in place by each call, which is how the rights from all
        ' sources add up.
        GetAllPerms_Aux(SQL, nIDSIST, PERMISOS)
        SQL = "SELECT PERMISO FROM PERMPUES WHERE SISTEMA =" + nIDSIST.ToString + " AND NUMEROPUESTO = " & PositionId & ";"
        GetAllPerms_Aux(SQL, nIDSIST, PERMISOS)

        ' A Nothing result is treated as no groups, so only user and position rights apply.
        Dim GroupList As List(Of Integer) = CLS_GROUP.GroupsIdsByUserId(nIDUSER)
        If GroupList IsNot Nothing Then
            For Each IdGroup As Integer In GroupList
                SQL = "SELECT PERMISO FROM PERMGROUP WHERE SISTEMA =" + nIDSIST.ToString + " AND id_group = " & IdGroup & ";"
                GetAllPerms_Aux(SQL, nIDSIST, PERMISOS)
            Next
        End If
        Return PERMISOS
    End Function

    Public Shared Function GetPermisosByUserAndSystem_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer) As CLS_PERMISOS
        Dim SQL As String = "SELECT * FROM USSISTER WHERE SISTEMA =" + nIDSIST.ToString + " AND NUSEID = " + nIDUSER.ToString + ";"
        Return GetPermisosByUserAndSystem_Aux(SQL, nIDSIST)
    End Function

    Public Shared Function GetPermisosByPuestoAndSystem_(ByVal nIDSIST As Integer, ByVal nID_PUES As Integer) As CLS_PERMISOS
        Dim SQL As String = "SELECT PERMISO FROM PERMPUES WHERE SISTEMA =" + nIDSIST.ToString + " AND NUMEROPUESTO = " + nID_PUES.ToString + ";"
        Return GetPermisosByUserAndSystem_Aux(SQL, nIDSIST)
    End Function

    Public Shared Function GetPermByGroupAndSystem_(ByVal nIDSIST As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Dim SQL As String = "Select PERMISO from PERMGROUP where SISTEMA =" + nIDSIST.ToString + " AND id_group = " + GroupId.ToString + ";"
        Return GetPermisosByUserAndSystem_Aux(SQL, nIDSIST)
    End Function

    ''' <summary>
    ''' Shared by the three single-source getters; each call returns a new object. Each Permiso
    ''' value is used as a slot index, so it must lie in 0 to 100. Since there is no Try here, an
    ''' out-of-range value throws to the caller. An empty or Nothing table gives an all-false
    ''' object.
    ''' </summary>
    Private Shared Function GetPermisosByUserAndSystem_Aux(SQL As String, ByVal nIDSIST As Integer) As CLS_PERMISOS
        Dim PERMISOS_TAB As DataTable = ExecuteDatatable(SQL, CONFIG.CONN_STRING_PASS)
        Dim PERMISOS As CLS_PERMISOS
        PERMISOS = New CLS_PERMISOS
        ' The integer id becomes Sistema text through implicit conversion.
        PERMISOS.Sistema = nIDSIST
        If PERMISOS_TAB IsNot Nothing Then
            For Each dr As DataRow In PERMISOS_TAB.Rows
                PERMISOS(dr("Permiso")) = True
            Next
        End If
        Return PERMISOS
    End Function

    ''' <summary>
    ''' Adds rights to the object passed in rather than creating one. If one query fails, the
    ''' message is shown and GetAllPerms_ goes on with the next source. The merged result then lacks
    ''' that source's rights.
    ''' </summary>
    Private Shared Sub GetAllPerms_Aux(SQL As String, nIDSIST As Integer, ByRef PERMISOS As CLS_PERMISOS)
        Try
            Dim PERMISOS_TAB As DataTable = ExecuteDatatable(SQL, CONFIG.CONN_STRING_PASS)
            PERMISOS.Sistema = nIDSIST
            If PERMISOS_TAB IsNot Nothing Then
                For Each dr As DataRow In PERMISOS_TAB.Rows
                    PERMISOS(dr("Permiso")) = True
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("ERROR obteniendo permisos: " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Untyped ArrayList wrapper exposed through ICollection. Items are meant to be CLS_PERMISOS, one
''' per system.
''' </summary>
Public Class CLS_PERMISOS_COLLECTION
    Implements System.Collections.ICollection

    Default Public Property Item(ByVal index As Integer) As CLS_PERMISOS
        Get
            Return mList(index)
        End Get
        Set(ByVal value As CLS_PERMISOS)
            mList(index) = value
        End Set
    End Property

    ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return mList.Count
        End Get
    End Property

    ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection itself as the lock object, since IsSynchronized reports False.
    ''' </summary>
    ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Sub Add(ByVal mPERMISOS As CLS_PERMISOS)
        mList.Add(mPERMISOS)
    End Sub

    Public Sub Remove(ByVal mPERMISOS As CLS_PERMISOS)
        mList.Remove(mPERMISOS)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        mList.RemoveAt(index)
    End Sub

    Public Sub Clear()
        mList.Clear()
    End Sub

    Public Function IndexOf(ByVal mPERMISOS As CLS_PERMISOS) As Integer
        Return mList.IndexOf(mPERMISOS)
    End Function

    ''' <summary>
    ''' Writes items one by one into the array, starting at index. Array.SetValue throws once the
    ''' array runs out of room, after the earlier items have been written.
    ''' </summary>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim Pos As Object
        For Each Pos In mList
            array.SetValue(Pos, index)
            index += 1
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mList.GetEnumerator()
    End Function

    ''' <summary>
    ''' Linear search for the first entry whose Sistema equals nID, compared after VB conversion.
    ''' With entries "3" and "5" and nID 5, the result is 1. If no entry matches, the result is -1.
    ''' </summary>
    Function GetIndexByID_(ByVal nID As Integer) As Integer
        Dim nIndex As Integer = -1
        Try
            Dim i As Integer
            Dim PermisosSistema As CLS_PERMISOS
            For i = 0 To mList.Count - 1
                PermisosSistema = CType(mList.Item(i), CLS_PERMISOS)
                If PermisosSistema.Sistema = nID Then
                    nIndex = i
                    Return nIndex
                End If
            Next
            Return nIndex
        Catch
        End Try
    End Function

    ''' <summary>
    ''' One entry per row from GetAllSistemas_, in that order. Systems with no rights still get an
    ''' all-false entry. On any exception the message is shown and Nothing is returned.
    ''' </summary>
    Public Shared Function GetPuestoPermisosCollection_(ByVal nIdPuesto As Integer) As CLS_PERMISOS_COLLECTION
        Try
            Dim c = New CLS_PERMISOS_COLLECTION
            Dim Sistems As DataTable = CLS_SISTEMA.GetAllSistemas_()
            Dim Sist As CLS_PERMISOS
            If Sistems IsNot Nothing Then
                For Each dr As DataRow In Sistems.Rows
                    ' One query per system row, using the IDSISTEMA_CO column as the system id.
                    Sist = CLS_PERMISOS.GetPermisosByPuestoAndSystem_(dr("IDSISTEMA_CO"), nIdPuesto)
                    c.Add(Sist)
                Next
            End If
            Return c
        Catch ex As Exception
            MessageBox.Show("ERROR obteniendo Permisos por Puesto " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the position version: one entry per system row, in the same order, read from
    ''' USSISTER for this user. On exception the message is shown and Nothing is returned.
    ''' </summary>
    Public Shared Function GetUserPermisosCollection_(ByVal nIdUser As Integer) As CLS_PERMISOS_COLLECTION
        Try
            Dim Sistems As DataTable = CLS_SISTEMA.GetAllSistemas_()
            Dim PermsCol As New CLS_PERMISOS_COLLECTION
            Dim Sist As CLS_PERMISOS
            If Sistems IsNot Nothing Then
                For Each dr As DataRow In Sistems.Rows
                    Sist = CLS_PERMISOS.GetPermisosByUserAndSystem_(dr("IDSISTEMA_CO"), nIdUser)
                    PermsCol.Add(Sist)
                Next
            End If
            Return PermsCol
        Catch ex As Exception
            MessageBox.Show("ERROR obteniendo Permisos por Usuario " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Created at declaration, so Add and Count work right after New with no further setup.
    ''' </summary>
    Private mList As ArrayList = New ArrayList

End Class
End Namespace
