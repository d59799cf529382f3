' Stores documents attached to a menu item in CFG_MENU_DOCS, reusing the base class's name,
' description and parent fields. The constructor fixes the parent item, which Insert writes as the
' document's IDPADRE00 and Clear uses to delete all of that item's documents.
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
Public Class CLS_ITEMS_FILE
    Inherits CLS_ITEMS
    Public Property Archivo As String
    Public Property Tipo As Integer
    Public Property FileLength As Integer
    Public Property Parametros As String
    Public Property User As String
    Public Property FileDate As Date
    Public Icono As Byte()
    Public ActualFile As Byte()

    Public Sub New(ByVal IDparent As Integer)
        Me.Parent = IDparent
    End Sub

    ''' <summary>
    ''' Overloads with the same signature hides the base Insert by signature, so a call through a
    ''' CLS_ITEMS reference runs the base version. The full table is filled so NewRow has the
    ''' table's schema and the adapter can write the added row; the result is the count of rows
    ''' written, and 0 after an error.
    ''' </summary>
    Public Overloads Function Insert() As Integer
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            Dim acc As New CLS_SQL_DATA([GLOBAL].CONFIG.CONN_STRING_SIST)

            acc.SetDataAdapter_("Select * From CFG_MENU_DOCS")
            acc.DataAdapter.Fill(dt)
            dr = dt.NewRow

            dr!IDPADRE00 = Me.IDPADRE00.ToString.Trim
            dr!TIPOARC00 = Me.Tipo.ToString.Trim
            dr!ARCHIVO00 = Me.Archivo
            ' Only the first 30 characters of the option are kept.
            dr!NomItem01 = Mid(Me.OPCITEM00, 1, 30)
            dr!DESITEM00 = Me.DESITEM00
            dr!Parametro = Me.Parametros
            If Me.Icono IsNot Nothing Then
                dr!ICON000 = Me.Icono
            End If

            dr!DateFiled = Now
            dr!Usuario = Me.User
            ' Compares with the default Date value; optional columns that are unset stay DBNull in
            ' the new row.
            If Me.FileDate <> Nothing Then
                dr!FILEDATE = Me.FileDate
            End If
            If Me.FileLength <> 0 Then
                dr!FILELENG = Me.FileLength
            End If
            If Me.ActualFile IsNot Nothing Then
                dr!ActualArchivo = Me.ActualFile
            End If

            dt.Rows.Add(dr)
            Return acc.DataAdapter.Update(dt)
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try
        Return 0
    End Function

    Public Sub Clear()
        Dim Sql As String
        Try
            ' Removes every document of the parent item, not just one.
            Sql = "Delete From CFG_MENU_DOCS Where IDPADRE00 = " & Me.IDPADRE00.ToString & ";"
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try
    End Sub

    Public Shared Function GetAllFiles_(ByVal Id As Integer) As DataTable
        Dim Sql As String
        Dim dtSt As DataTable
        Dim dt As DataTable = Nothing
        Try
            Sql = "Select * From CFG_MENU_DOCS Where IDPADRE00 =" & Id.ToString & ";"
            dtSt = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt = dtSt
        Catch ex As Exception
            MessageBox.Show("Error " & ex.Message)
        End Try

        Return dt
    End Function


End Class
End Namespace
