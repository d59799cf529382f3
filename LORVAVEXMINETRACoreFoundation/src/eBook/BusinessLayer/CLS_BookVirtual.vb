' Configures a virtual book fed either from a SQL table or from a file worksheet, and turns that
' configuration into data-layer records. The caller fills the connection settings and the
' FieldConfigurations list. Save copies them into the data-layer object as one key-column record
' per key field plus one field record per supported field, and asks it to create the book when its
' Id is 0. The BookId constructor instead loads an existing book and requires an id and key
' columns, which the shared UpdateVirtualBook relies on to refresh the book from SQL or from a
' file. The shared MS Access helpers check their arguments and delegate to the MSAccess
' data-access class.
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.IO
Imports DalBookVirtual = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_BookVirtual
Imports MSAccess = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.MSAccess

Namespace eBook.BusinessLayer
Public Class CLS_BookVirtual
    ''' <summary>
    ''' Nothing after the parameterless constructor. Save and GetSimpleHelpTable then create an
    ''' empty data-layer object on demand, while the BookId constructor loads one.
    ''' </summary>
    Private _virtualBook As DalBookVirtual
    Private _bookId As Integer
    Private _bookName As String = String.Empty
    Private _server As String = String.Empty
    Private _user As String = String.Empty
    Private _pwd As String = String.Empty
    Private _database As String = String.Empty
    Private _tableSchema As String = String.Empty
    Private _tableName As String = String.Empty
    ''' <summary>
    ''' When True, Save marks each key-column record with UseFile = 1, which UpdateVirtualBook reads
    ''' to choose the file-based refresh.
    ''' </summary>
    Private _isFileBased As Boolean
    Private _fileName As String = String.Empty
    Private _worksheetName As String = String.Empty

    Private _fieldConfigurations As List(Of CLS_VirtualBookField)

    Public Property BookId() As Integer
        Get
            Return _bookId
        End Get
        Set(ByVal value As Integer)
            _bookId = value
        End Set
    End Property

    Public Property BookName() As String
        Get
            Return _bookName
        End Get
        Set(ByVal value As String)
            _bookName = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return _server
        End Get
        Set(ByVal value As String)
            _server = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return _user
        End Get
        Set(ByVal value As String)
            _user = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _pwd
        End Get
        Set(ByVal value As String)
            _pwd = value
        End Set
    End Property


    Public Property Database() As String
        Get
            Return _database
        End Get
        Set(ByVal value As String)
            _database = value
        End Set
    End Property

    Public Property TableSchema() As String
        Get
            Return _tableSchema
        End Get
        Set(ByVal value As String)
            _tableSchema = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return _tableName
        End Get
        Set(ByVal value As String)
            _tableName = value
        End Set
    End Property

    Public Property IsFileBased() As Boolean
        Get
            Return _isFileBased
        End Get
        Set(ByVal value As Boolean)
            _isFileBased = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Property WorkSheetName() As String
        Get
            Return _worksheetName
        End Get
        Set(ByVal value As String)
            _worksheetName = value
        End Set
    End Property


    ''' <summary>
    ''' The getter never returns Nothing: assigning Nothing just makes the next read create a new
    ''' empty list.
    ''' </summary>
    Public Overloads Property FieldConfigurations() As List(Of CLS_VirtualBookField)
        Get
            If _fieldConfigurations Is Nothing Then
                _fieldConfigurations = New List(Of CLS_VirtualBookField)
            End If

            Return _fieldConfigurations
        End Get
        Set(ByVal value As List(Of CLS_VirtualBookField))
            _fieldConfigurations = value
        End Set
    End Property

#Region " Constructors "

    Public Sub New()

    End Sub

    Public Sub New(ByVal BookId As Integer)
        InitVirtualBook(BookId)
    End Sub

#End Region

#Region " Instance methods "

    ''' <summary>
    ''' Failures from both checks, and any error raised by the data-layer constructor, land in the
    ''' same Catch and reach the caller as one exception formatted with wrnErrorCargandoCampos. If
    ''' KeyCols is Nothing, reading Length also throws and is wrapped the same way.
    ''' </summary>
    Private Sub InitVirtualBook(ByVal BookId As Integer)
        Try
            _virtualBook = New DalBookVirtual(BookId)

            If _virtualBook.Book.Id <= 0 OrElse _virtualBook.KeyCols.Length <= 0 Then
                Throw New Exception(wrnNoKeyColumnConfigured)
            End If
        Catch ex As Exception
            Dim S As String = String.Format(wrnErrorCargandoCampos, ex.Message)
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Sub

    Public Function Save() As Integer
        Try
            Dim result As Integer
            Dim DBBook As DalBookVirtual
            Dim Stru As CLS_FileVirtualConf


            ' On an object built with a BookId, this reuses the loaded data-layer book, so its
            ' existing Book and Id decide the create check at the end.
            If _virtualBook Is Nothing Then
                _virtualBook = New DalBookVirtual()
            End If

            DBBook = _virtualBook

            ' The new CLS_BookInfo gets only the name; its Id then decides whether the book is
            ' created at the end.
            If DBBook.Book Is Nothing Then
                DBBook.Book = New CLS_BookInfo()
                DBBook.Book.Name = Me.BookName
            End If

            ' Both collections are rebuilt from scratch on each call, so repeated Saves reflect
            ' only the current FieldConfigurations and never keep entries from an earlier call.
            DBBook.KeyCols = New CLS_Conf_TransfVirtual() {}
            DBBook.FieldConfigurations = New List(Of CLS_FileVirtualConf)

            ' Fields whose ColumnType is none of the four listed types produce neither a
            ' key-column record nor a field record.
            For i As Integer = 0 To Me.FieldConfigurations.Count - 1
                Select Case Me.FieldConfigurations(i).ColumnType
                    Case CLS_Template_Fields.eFieldTypes.Clave, CLS_Template_Fields.eFieldTypes.Fecha, CLS_Template_Fields.eFieldTypes.Numero, CLS_Template_Fields.eFieldTypes.Texto
                        If CBool(Me.FieldConfigurations(i).IsKeyColumn) Then
                            'se agrega como parámetro de configuración de libro virtual
                            ReDim Preserve DBBook.KeyCols(DBBook.KeyCols.Length)
                            ' The ReDim above grows the array by one. With Length 2 the new upper
                            ' bound is 2, giving three elements, and the fresh slot is index
                            ' Length - 1 = 2; from the empty array, the first key column lands at
                            ' index 0.
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1) = New CLS_Conf_TransfVirtual()

                            ' Each key-column record repeats the same source and credential
                            ' settings; only UKeyCol differs between them.
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).FileName = Me.FileName
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UCve_bloq = Me.BookId
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UDatabase = Me.Database
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UKeyCol = Me.FieldConfigurations(i).ColumnName
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UPassword = Me.Password
                            ' UseFile is only ever set to 1 here; for a non-file book it keeps
                            ' whatever default the new record has.
                            If Me.IsFileBased Then
                                DBBook.KeyCols(DBBook.KeyCols.Length - 1).UseFile = 1
                            End If

                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UServidor = Me.Server
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UTable = Me.TableName
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UTableSchema = Me.TableSchema
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).UUsuario = Me.UserName
                            DBBook.KeyCols(DBBook.KeyCols.Length - 1).WorkSheet = Me.WorkSheetName
                        End If

                        ' Each accepted field gets a field record whether or not it is a key
                        ' column, so key fields appear in both collections.
                        Stru = New CLS_FileVirtualConf

                        Stru.Cve_Bloq = Me.BookId
                        Stru.Des_Bloq = Me.BookName
                        Stru.Hoja_Trabajo = Me.WorkSheetName
                        Stru.Id_Doc = Me.FieldConfigurations(i).TemplateId

                        ' The flags are stored as text: "SI"/"NO" for inclusion and "S"/"N" for
                        ' key.
                        If Me.FieldConfigurations(i).IncludeColumn Then
                            Stru.Inc_Col = "SI"
                        Else
                            Stru.Inc_Col = "NO"
                        End If

                        If CBool(Me.FieldConfigurations(i).IsKeyColumn) Then
                            Stru.Key_Col = "S"
                        Else
                            Stru.Key_Col = "N"
                        End If


                        Stru.Nom_Col = Me.FieldConfigurations(i).ColumnName
                        Stru.Org_Col = Me.FieldConfigurations(i).OriginalColumn

                        Select Case Me.FieldConfigurations(i).ColumnType
                            ' Clave and Texto both map to CARACTER, so Tip_Col cannot tell a key
                            ' type from a text type.
                            Case CLS_Template_Fields.eFieldTypes.Clave
                                Stru.Tip_Col = "CARACTER"
                            Case CLS_Template_Fields.eFieldTypes.Fecha
                                Stru.Tip_Col = "FECHA"
                            Case CLS_Template_Fields.eFieldTypes.Numero
                                Stru.Tip_Col = "NUMERO"
                            Case CLS_Template_Fields.eFieldTypes.Texto
                                Stru.Tip_Col = "CARACTER"
                        End Select

                        Stru.Ult_Archivo = Me.FieldConfigurations(i).LastFileName
                        Stru.Ult_Import = Me.FieldConfigurations(i).LastImportDate

                        DBBook.FieldConfigurations.Add(Stru)
                End Select
            Next

            ' Only an Id of exactly 0 creates the book and returns CreateVirtualBook's result. Any
            ' other Id skips persistence, so Save returns 0. Clearing DBBook clears only the local
            ' variable; _virtualBook keeps the rebuilt KeyCols and FieldConfigurations.
            If DBBook.Book.Id = 0 Then
                'crear el libro virtual

                result = DBBook.CreateVirtualBook()
            Else
                'actualizar el libro virtual
                DBBook = Nothing    'no hay actualización del libro virtual por ahora
            End If

            Return result
        Catch ex As Exception
            ' Unlike the other handlers, this message is built by concatenation rather than
            ' String.Format.
            Dim S As String = wrnErrorGenerandoLibro & ex.Message
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Function

    ''' <summary>
    ''' Has no Catch, so data-layer errors reach the caller unwrapped.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        If _virtualBook Is Nothing Then
            _virtualBook = New DalBookVirtual
        End If

        Return _virtualBook.GetSimpleHelpTable
    End Function

    ''' <summary>
    ''' Constructing with the BookId runs InitVirtualBook first, so a missing book or one without
    ''' key columns fails there before any check below. This shared method can read the private
    ''' _virtualBook of the instance it creates because it belongs to the same class.
    ''' </summary>
    Public Shared Function UpdateVirtualBook(ByVal BookId As Integer) As Integer
        Try
            Dim _virtualBook As CLS_BookVirtual = New CLS_BookVirtual(BookId)

            If _virtualBook._virtualBook.Book.IsVirtualBook Then
                'actualizar
                If _virtualBook._virtualBook.KeyCols.Length > 0 Then
                    ' Only the first key column's UseFile picks the path. Any value but 1
                    ' regenerates the stored procedure and refreshes from SQL through it, while 1
                    ' refreshes from the file using all key columns and the column configuration.
                    If _virtualBook._virtualBook.KeyCols(0).UseFile <> 1 Then
                        'actualizado desde SQL
                        If _virtualBook._virtualBook.GenerateStoredProcedure() >= 0 Then
                            ' Reached only when GenerateStoredProcedure returned 0 or more. The
                            ' refresh uses the book's ActualFolio and the procedure name held by
                            ' the first key column; a negative result throws instead.
                            Return DalBookVirtual.UpdateBookVirtual(BookId, _virtualBook._virtualBook.Book.ActualFolio, _virtualBook._virtualBook.KeyCols(0).UStoredProcedure)
                        Else
                            Throw New Exception(wrnStoredProcedureGenerationFailed)
                        End If
                    Else
                        Return DalBookVirtual.UpdateFileVirtualBook(BookId, _virtualBook._virtualBook.Book.ActualFolio, _virtualBook._virtualBook.KeyCols, _virtualBook._virtualBook.ColConf)
                    End If
                Else
                    Throw New Exception(wrnNoKeyColumnFound)
                End If
            Else
                Throw New Exception(wrnInvalidOperation)
            End If
        Catch ex As Exception
            ' Each failure, including the validation exceptions thrown above, is rewrapped with
            ' the name of the method that raised the caught exception and its message.
            Throw New Exception(wrnBookUpdateFailed & ex.TargetSite.Name & ": " & ex.Message)
        End Try
    End Function

#End Region

#Region " Shared methods "

    ''' <summary>
    ''' Probar la conectividad a un origen de datos mdb de MSAccess
    ''' </summary>
    ''' <param name="MdbFile">Ruta al origen de datos</param>
    ''' <param name="Password">Contraseña de acceso</param>
    ''' <returns>True/False</returns>
    Public Shared Function TestMSAccessConnection(ByVal MdbFile As String, ByVal Password As String) As Boolean
        Try
            ' A missing, blank or nonexistent path throws instead of returning False. The Catch
            ' below rewraps that exception too, so the caller sees it prefixed with
            ' msgErrorProbandoConnOrig. True or False comes only from MSAccess.TestConnection.
            If Not (MdbFile Is Nothing OrElse MdbFile.Trim = String.Empty OrElse Not File.Exists(MdbFile)) Then
                Return MSAccess.TestConnection(MdbFile, Password)
            Else
                Throw New Exception(wrnMSAccessMdbRequired)
            End If
        Catch ex As Exception
            Dim S As String
            S = msgErrorProbandoConnOrig & ex.Message
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Function

    ''' <summary>
    ''' Obtener el catalogo de tablas de un origen de datos mdb de MSAccess
    ''' </summary>
    ''' <param name="MdbFile">Ruta al origen de datos mdb de MSAccess</param>
    ''' <param name="Password">Contraseña de acceso al origen de datos</param>
    ''' <returns>Colección de cadenas con el catalogo de tablas</returns>
    Public Shared Function GetMSAccessTableCatalog(ByVal MdbFile As String, ByVal Password As String) As List(Of String)
        Try
            ' Same path check as TestMSAccessConnection, with errors prefixed by
            ' wrnErrorObteniendoCatalogoDeTablas.
            If Not (MdbFile Is Nothing OrElse MdbFile.Trim = String.Empty OrElse Not File.Exists(MdbFile)) Then
                Return MSAccess.GetTableCatalog(MdbFile, Password)
            Else
                Throw New Exception(wrnMSAccessMdbRequired)
            End If
        Catch ex As Exception
            Dim S As String
            S = wrnErrorObteniendoCatalogoDeTablas & ex.Message
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
    End Function

    ''' <summary>
    ''' Requires a non-blank file path and table name but, unlike the two functions above, does not
    ''' check that the file exists. ProgressMaximum and ProgressValue are passed by reference to
    ''' MSAccess.GetTop100DataTable, so any values it writes to them reach the caller. Any failure
    ''' is rethrown with the wrnErrorCargandoVistaPrevia prefix, so the final Return is reached only
    ''' on success.
    ''' </summary>
    Public Shared Function GetMsAccessTop100PreviewDatatable(ByVal MdbFile As String, ByVal Password As String, ByVal TableName As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable
        Dim DT As DataTable = Nothing
        Try
            If Not (MdbFile Is Nothing OrElse MdbFile.Trim = String.Empty OrElse TableName Is Nothing OrElse TableName.Trim = String.Empty) Then
                DT = MSAccess.GetTop100DataTable(MdbFile, Password, TableName, ProgressMaximum, ProgressValue)
            Else
                Throw New Exception(wrnMissingParameter)
            End If
        Catch ex As Exception
            Dim S = wrnErrorCargandoVistaPrevia & ex.Message
            Console.WriteLine(S)
            Throw New Exception(S)
        End Try
        Return DT
    End Function

#End Region

End Class
End Namespace
