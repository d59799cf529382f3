Imports System.ComponentModel
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBOOK.DataLayer
''' <summary>
''' Holds one detail setting for a workspace: a book id, a view id and the name of its
''' document-number column. It stores the setting in a table whose name is read at run time from the
''' TableName of the Config row with idBook 0; the WS_Id constructor loads it, and insert or update
''' write it back.
''' </summary>
Public Class CLS_WSMAXDETAIL

    Public Const BookName As String = "WSMaxDetail_Sist"
    ''' <summary>
    ''' Apoya a la detalleidad entre libros de un mismo espacio de trabajo
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' w_Id backs Id and is filled from the llRow column on load; update uses it as the key of the
    ''' row it replaces.
    ''' </summary>
    Private w_Id As Integer
    ''' <summary>
    ''' wP_Id backs WS_Id and is written to the WS_id column.
    ''' </summary>
    Private wP_Id As Integer
    ''' <summary>
    ''' m_Detail_Cnfg_Mim backs DetailBookId and m_Detail_Cnfg_Max backs DetailViewId; both are
    ''' written to columns of those names.
    ''' </summary>
    Private m_Detail_Cnfg_Mim As Integer
    Private m_Detail_Cnfg_Max As Integer
    ''' <summary>
    ''' Starts empty, so a NumDocColumn that is never set is written as empty text.
    ''' </summary>
    Private m_NumDocColumn As String = String.Empty


    ''' <summary>
    ''' Loads the first stored row for the workspace; when there is none or the lookup fails, only a
    ''' console message is written and every field keeps its default, so Id stays 0.
    ''' </summary>
    Public Sub New(ByVal WS_Id As Integer)
        MyBase.New()
        LoadData(WS_Id)
    End Sub
    <Category("Datos"), Description("Indicates the id of the Detail object."), Browsable(False), DesignOnly(False), Bindable(False), [ReadOnly](True)>
    Public Property Id() As Integer
        Get
            Return w_Id
        End Get
        Set(ByVal Value As Integer)
            w_Id = Value
        End Set
    End Property

    <Category("Datos"), Description("Indicates the id of the Workspace."), Browsable(False), DesignOnly(False), Bindable(False), [ReadOnly](True)>
    Public Property WS_Id() As Integer
        Get
            Return wP_Id
        End Get
        Set(ByVal Value As Integer)
            wP_Id = Value
        End Set
    End Property

    <Category("Datos"), Description("Indicates the id of the book to be detailed."), Browsable(False), DesignOnly(False), Bindable(False), [ReadOnly](True)>
    Public Property DetailBookId() As Integer
        Get
            Return m_Detail_Cnfg_Mim
        End Get
        Set(ByVal Value As Integer)
            m_Detail_Cnfg_Mim = Value
        End Set
    End Property

    <Category("Datos"), Description("Indicates the book view id to be detailed."), Browsable(False), DesignOnly(False), Bindable(False), [ReadOnly](False), DefaultValue("Nombre")>
    Public Property DetailViewId() As Integer
        Get
            Return m_Detail_Cnfg_Max
        End Get
        Set(ByVal Value As Integer)
            m_Detail_Cnfg_Max = Value
        End Set
    End Property

    <Category("Datos"), Description("Indicates the column name that contains the document number of the detailed book."), Browsable(False), DesignOnly(False), Bindable(False), [ReadOnly](False), DefaultValue("Descripción")>
    Public Property NumDocColumn() As String
        Get
            Return m_NumDocColumn
        End Get
        Set(ByVal Value As String)
            m_NumDocColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Inserta un objeto Detail al espacio de trabajo 
    ''' </summary>
    ''' <returns>Identificador del nuevo objeto</returns>
    Function insert() As Integer
        ' Reads TableName and idBookEnc from the Config row with idBook 0 and inserts only when
        ' both are non-blank; idBookEnc takes part only in that check. newId stays 0 when CONFIG
        ' or its connection string is missing, when the settings are blank, or when an exception
        ' is caught, and the new id is returned without being stored in Id.
        Dim SqlStatement As String
        Dim newId As Integer
        Dim dtGetEncTable As DataTable
        Dim hayEncTable As Boolean = False
        Dim TableEncName As String = String.Empty
        Dim CampoIdBookEnc As String = String.Empty
        Dim Creator As String = String.Empty
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.SystemConnectionString.Trim <> String.Empty Then
                SqlStatement = "SELECT TableName,idBookEnc FROM Config WHERE idBook=0"
                dtGetEncTable = SqlHelper.ExecuteDatatable(SqlStatement, CONFIG.SystemConnectionString)
                hayEncTable = (dtGetEncTable IsNot Nothing) AndAlso (dtGetEncTable.Rows.Count > 0)
                If hayEncTable Then
                    TableEncName = dtGetEncTable.Rows(0)("TableName").ToString.Trim
                    CampoIdBookEnc = dtGetEncTable.Rows(0)("idBookEnc").ToString.Trim
                    ' The creator is the current user's initials when a user with a non-blank
                    ' login is set; otherwise it stays the empty string.
                    If (gUsuario IsNot Nothing) AndAlso (gUsuario.Login.Trim <> String.Empty) Then Creator = gUsuario.Iniciales
                    If TableEncName.Trim <> String.Empty AndAlso CampoIdBookEnc.Trim <> String.Empty Then
                        SqlStatement = "INSERT INTO"
                        ' Values go in as literals: the three integers unquoted, the creator and
                        ' NumDocColumn through sqlEscape inside quotes, and the date from the
                        ' server's getdate().
                        SqlStatement += " " & TableEncName & "(creator,datecreated,WS_id,DetailBookId,DetailViewId,NumDocColumn) VALUES ('" & sqlEscape(Creator) & "',getdate()," & Me.wP_Id & "," & Me.m_Detail_Cnfg_Mim & "," & Me.m_Detail_Cnfg_Max & ",'" & sqlEscape(m_NumDocColumn) & "')"
                        SqlStatement += ";SELECT @Error = @@ERROR, @RowCount = @@ROWCOUNT;"
                        SqlStatement += "select @@identity"
                        ' Wraps the statement built above in one batch: it opens a transaction and
                        ' declares @Error and @RowCount before the INSERT, and their values are
                        ' captured right after it. It then rolls back when the error is non-zero
                        ' or no row was written, commits otherwise, and finally selects both
                        ' values; the select @@identity is the first result the batch returns.
                        SqlStatement = "Begin Tran;DECLARE @Error AS int SET @Error = @@ERROR; DECLARE @RowCount AS int; " & SqlStatement & "; if @@Rowcount=0 SET @RowCount = @@Rowcount if @Error <> 0 or @RowCount = 0 Begin Rollback End Else Begin Commit Tran End Select @Error as Error, @Rowcount as [Rows affected];"
                        newId = CInt(SqlHelper.ExecuteScalar(SqlStatement, CONFIG.SystemConnectionString))
                    Else
                        Console.WriteLine("No se especificó una nombre valido para la tabla encriptada o bien para la llave encriptada. Favor de corregir en la configuración del sistema.")
                    End If
                Else
                    Console.WriteLine("No se especificó una nombre valido para la tabla encriptada o bien para la llave encriptada. Favor de corregir en la configuración del sistema.")
                End If
            Else
                Console.WriteLine("Falta la cadena de conexión para inicializar este objeto")
            End If
        Catch ex As Exception
            Console.WriteLine("Error al obtener objeto (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try
        Return newId
    End Function

    ''' <summary>
    ''' Actualiza un objeto Detail en el espacio de trabajo
    ''' </summary>
    ''' <returns>Código de validación</returns>
    Function update() As Integer
        ' Replaces the stored row rather than updating it in place: it deletes the row whose llRow
        ' equals Id and inserts a new one with llRow = Id and idDetail = Math.Abs(Id), inside the
        ' same transaction wrapper as insert. For Id = -7, the new row has llRow -7 and idDetail
        ' 7. code stays 0 on missing configuration, blank settings or a caught exception.
        Dim SqlStatement As String
        Dim dtGetEncTable As DataTable
        Dim hayEncTable As Boolean
        Dim TableEncName As String
        Dim CampoIdBookEnc As String
        ' Creator starts as Nothing here, not as an empty string, and keeps that value when no
        ' user is logged in.
        Dim Creator As String = Nothing
        Dim code As Integer
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.SystemConnectionString.Trim <> String.Empty Then
                SqlStatement = "SELECT TableName,idBookEnc FROM Config WHERE idBook=0"
                dtGetEncTable = SqlHelper.ExecuteDatatable(SqlStatement, CONFIG.SystemConnectionString)
                hayEncTable = (dtGetEncTable IsNot Nothing) AndAlso (dtGetEncTable.Rows.Count > 0)
                If hayEncTable Then
                    TableEncName = dtGetEncTable.Rows(0)("TableName").ToString.Trim
                    CampoIdBookEnc = dtGetEncTable.Rows(0)("idBookEnc").ToString.Trim
                    If (gUsuario IsNot Nothing) AndAlso (gUsuario.Login.Trim <> String.Empty) Then Creator = gUsuario.Iniciales
                    If TableEncName.Trim <> String.Empty AndAlso CampoIdBookEnc.Trim() <> String.Empty Then
                        ' The DELETE comes before the INSERT, so the @@ERROR and @@ROWCOUNT
                        ' captured after the INSERT describe the INSERT alone, and a DELETE that
                        ' matched nothing does not cause a rollback.
                        SqlStatement = "DELETE from " & TableEncName & " WHERE llRow=" & Me.w_Id & ";"
                        SqlStatement += "INSERT INTO " & TableEncName & "(creator,datecreated,llRow,WS_id,DetailBookId,DetailViewId,NumDocColumn,idDetail) VALUES ('" & sqlEscape(Creator) & "',getdate()," & Me.w_Id & "," & Me.wP_Id & "," & Me.m_Detail_Cnfg_Mim & "," & Me.m_Detail_Cnfg_Max & ",'" & sqlEscape(m_NumDocColumn) & "'," & Math.Abs(w_Id) & ");SELECT @Error = @@ERROR, @RowCount = @@ROWCOUNT;"
                        SqlStatement += "select @@identity"
                        SqlStatement = "Begin Tran;DECLARE @Error AS int SET @Error = @@ERROR; DECLARE @RowCount AS int; " & SqlStatement & "; if @@Rowcount=0 SET @RowCount = @@Rowcount if @Error <> 0 or @RowCount = 0 Begin Rollback End Else Begin Commit Tran End Select @Error as Error, @Rowcount as [Rows affected];"
                        ' code receives the first result of the batch, which is the select
                        ' @@identity after the INSERT, not a separate status value.
                        code = CInt(SqlHelper.ExecuteScalar(SqlStatement, CONFIG.SystemConnectionString))
                    Else
                        Console.WriteLine("No se especificó una nombre valido para la tabla encriptada o bien para la llave encriptada. Favor de corregir en la configuración del sistema.")
                    End If
                Else
                    Console.WriteLine("No se especificó una nombre valido para la tabla encriptada o bien para la llave encriptada. Favor de corregir en la configuración del sistema.")
                End If
            Else
                Console.WriteLine("Falta la cadena de conexión para inicializar este objeto")
            End If
        Catch ex As Exception
            Console.WriteLine("Error al obtener objeto (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try
        Return code
    End Function

    ''' <summary>
    ''' Copies the first row returned by getWSMaxDetailEnc into the fields; only that row is used
    ''' when several rows share the workspace id.
    ''' </summary>
    Private Sub LoadData(ByVal WS_Id As Integer)
        Try
            Dim mdt As DataTable = getWSMaxDetailEnc(WS_Id)
            Dim ExisteRegEnc As Boolean
            ExisteRegEnc = (mdt IsNot Nothing) AndAlso (mdt.Rows.Count > 0)
            If ExisteRegEnc Then
                ' Each integer column is copied only when it is not DBNull, so a null column
                ' leaves the field at its current value; llRow becomes Id.
                If Not IsDBNull(mdt.Rows(0)("llRow")) Then Me.w_Id = CInt(mdt.Rows(0)("llRow"))
                If Not IsDBNull(mdt.Rows(0)("WS_id")) Then Me.wP_Id = CInt(mdt.Rows(0)("WS_id"))
                If Not IsDBNull(mdt.Rows(0)("DetailBookId")) Then Me.m_Detail_Cnfg_Mim = CInt(mdt.Rows(0)("DetailBookId"))
                If Not IsDBNull(mdt.Rows(0)("DetailViewId")) Then Me.m_Detail_Cnfg_Max = CInt(mdt.Rows(0)("DetailViewId"))
                ' NumDocColumn needs no DBNull test because DBNull.ToString returns an empty
                ' string.
                m_NumDocColumn = mdt.Rows(0)("NumDocColumn").ToString.Trim
            Else
                Console.WriteLine("No existen detalles entre libros para el espacio de trabajo")
            End If
        Catch ex As Exception
            Console.WriteLine("Error al obtener objeto Detail (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns idBook of the Config row with BookType -1 that also has a Dictionary entry; a
    ''' missing configuration, an empty result or any exception ends in 0 after a console message.
    ''' </summary>
    Public Shared Function getInternalBookId() As Integer
        Dim value As Integer = 0
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.SystemConnectionString <> String.Empty Then
                Dim SqlStatement = "SELECT Config.idBook From Dictionary Inner Join Config on Dictionary.idBook=Config.idBook WHERE Config.BookType=-1"
                value = CInt(SqlHelper.ExecuteScalar(SqlStatement, CONFIG.SystemConnectionString))
            Else
                Console.WriteLine("Falta la cadena de conexión para inicializar este objeto")
            End If
        Catch ex As Exception
            Console.WriteLine("Error al obtener el nombre de la tabla Enc (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try
        Return value
    End Function

    ''' <summary>
    ''' Reads the trimmed TableName of the Config row with idBook 0, the same row that insert and
    ''' update read inline; no row, missing configuration or an exception all give an empty string.
    ''' </summary>
    Public Shared Function getEncTableName() As String
        Dim TbName = String.Empty
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.SystemConnectionString <> String.Empty Then
                Dim SqlStatement As String = "SELECT TableName FROM Config WHERE idBook=0"
                Dim dtGetEncTable As DataTable = SqlHelper.ExecuteDatatable(SqlStatement, CONFIG.SystemConnectionString)
                Dim hayEncTable As Boolean = (dtGetEncTable IsNot Nothing) AndAlso (dtGetEncTable.Rows.Count > 0)
                If hayEncTable Then
                    TbName = dtGetEncTable.Rows(0)("TableName").ToString.Trim
                Else
                    TbName = String.Empty
                End If
            Else
                Console.WriteLine("Falta la cadena de conexión para inicializar este objeto")
            End If
        Catch ex As Exception
            Console.WriteLine("Error al obtener el nombre de la tabla Enc (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try
        Return TbName
    End Function

    ''' <summary>
    ''' Selects every column of the rows for Ws_id from the table named by getEncTableName. If that
    ''' name is empty, the SQL cannot run; that or any other exception is logged and Nothing is
    ''' returned, which LoadData treats as no record.
    ''' </summary>
    Public Shared Function getWSMaxDetailEnc(ByVal Ws_id As Integer) As DataTable
        Dim tDestino As DataTable = Nothing
        Dim SqlStatement As String
        Try
            Dim tb_WSMAXDETAIL_Name As String = getEncTableName()
            SqlStatement = "SELECT * FROM " & tb_WSMAXDETAIL_Name & " WHERE ws_id=" & Ws_id & ";"
            tDestino = SqlHelper.ExecuteDatatable(SqlStatement, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("Error al obtener tabla WSMaxDetail (" + ex.TargetSite.Name + "): " + ex.Message)
        End Try

        Return tDestino
    End Function

End Class
End Namespace
