' Exposes the directory configuration records of the internal book iDirectoryConfig to the
' business layer. Every read, search, validation, delete and write is forwarded to one shared
' data-layer object, so the connection string set on this class is the one those calls use. Save
' adds a validity check and chooses between insert and update. GetOrInstallDefaultDirectory
' returns the id of the system directory and creates that record, and if needed its base book,
' when it is absent. GetTemplateFieldStruct describes the five entry fields the book exposes
' through IInternalBook.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Internal book whose name, description, version and fixed-table flag come from the constants
    ''' below and are reported through the IInternalBook properties.
    ''' </summary>
    Public Class CLS_ContactDirectoryConfigBAL : Inherits CLS_InternalBook : Implements IInternalBook

#Region "Constantes"

        ''' <summary>
        ''' Nombre por defecto del libro
        ''' </summary>
        Public Const m_BookName As String = "iDirectoryConfig"

        ''' <summary>
        ''' Descripcion por defecto del libro
        ''' </summary>
        Public Const m_BookDescription As String = "Configuracion de Directorios"

        ''' <summary>
        ''' Version del libro
        ''' </summary>
        Public Const m_Version As String = "4.2.0.0"

        ''' <summary>
        ''' Mantener el nombre de la tabla
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Código del directorio por defecto
        ''' </summary>
        Public Const m_DefaultDirectory As String = "iDirectorioSistema"

#End Region

#Region "Variables"
        ''' <summary>
        ''' Single data-access instance behind every member, so its connection state is shared by
        ''' all calls made on this object.
        ''' </summary>
        Dim da As New CLS_ContactDirectoryConfigDAL

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Overloads the inherited member and stores the value on the data-access object.
        ''' GetOrInstallDefaultDirectory copies it to a second data-layer object, so both work
        ''' against the same connection.
        ''' </summary>
        Public Overloads Property ConnectionString() As String
            Get
                Return da.ConnectionString()
            End Get
            Set(ByVal Value As String)
                da.ConnectionString = Value
            End Set
        End Property
#End Region

#Region "Constructor"
#End Region

#Region "Métodos"
        ''' <summary>
        ''' Three overloads fetch a configuration by DataRow, numeric id or directory code, chosen
        ''' by the argument type at compile time.
        ''' </summary>
        Public Function GetDirectoryConfig(Row As DataRow) As CLS_ContactDirectoryConfigInfo
            Return da.GetDirectoryConfig(Row)
        End Function

        Public Function GetDirectoryConfig(Id As Integer) As CLS_ContactDirectoryConfigInfo
            Return da.GetDirectoryConfig(Id)
        End Function

        Public Function GetDirectoryConfig(Code As String) As CLS_ContactDirectoryConfigInfo
            Return da.GetDirectoryConfig(Code)
        End Function

        Public Function ConfigurationIsValid(ConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Boolean
            Return da.ConfigurationIsValid(ConfigurationInfo)
        End Function

        Public Function Delete(ConfigurationID As Integer) As Integer
            Return da.Delete(ConfigurationID)
        End Function

        Public Function GetId(DirectoryCode As String) As Integer
            Return da.GetId(DirectoryCode)
        End Function

        ''' <summary>
        ''' Shadows the base-class member, so a call made through a CLS_InternalBook reference
        ''' reaches the base version and not this one.
        ''' </summary>
        Public Shadows Function GetSimpleHelpTable() As DataTable
            Return da.GetSimpleHelpTable
        End Function

        Public Function FindBy(DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As List(Of CLS_ContactDirectoryConfigInfo)
            Return da.FindBy(DirectoryConfigInfo)
        End Function

        ''' <summary>
        ''' Salva o Actualiza una Entidad de Tipo Configuración de Directorios.
        ''' </summary>
        ''' <param name="DirectoryConfigurationInfo">Entidad a salvar</param>
        ''' <returns>Número de registros afectados o 0 si la entidad no es válida</returns>
        Public Function Save(DirectoryConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Integer
            Try
                ' A Nothing entity fails here before validation runs. Exit Function then leaves
                ' the Integer result at its default of 0, and no database call is made.
                Dim isValid As Boolean = DirectoryConfigurationInfo IsNot Nothing AndAlso ConfigurationIsValid(DirectoryConfigurationInfo)
                If Not isValid Then Exit Function

                ' An Id of 0 marks a new record. Any other value, negative ones included, goes to
                ' Update.
                Dim isInsert As Boolean = (DirectoryConfigurationInfo.Id = 0)
                If isInsert Then
                    Dim affectedRows As Integer = da.Insert(DirectoryConfigurationInfo)
                    Return affectedRows
                End If
                Return da.Update(DirectoryConfigurationInfo)

            Catch ex As Exception
                ' The error is written to the console, then a new Exception carrying only the
                ' original message text is thrown to the caller.
                Dim msg As String = String.Format("Error al salvar Configuracion de Directorio (iDirectoryConfig): {0}.", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Retorna la Configuración de Directorios por defecto.
        ''' </summary>
        Public Function GetDefaultDirectoryConfig() As CLS_ContactDirectoryConfigInfo
            ' Returns whatever the lookup by the fixed code gives. GetOrInstallDefaultDirectory
            ' treats a Nothing result or an Id of 0 as not installed.
            Dim contactConfigInfo As CLS_ContactDirectoryConfigInfo = GetDirectoryConfig(m_DefaultDirectory)
            Return contactConfigInfo
        End Function

        Public Function GetOrInstallDefaultDirectory() As Integer
            Dim contactConfigInfo As CLS_ContactDirectoryConfigInfo = da.GetDirectoryConfig(m_DefaultDirectory)

            ' An existing record with a positive Id ends the method early, so repeated calls
            ' return the stored id without inserting again.
            Dim isInstalled As Boolean = contactConfigInfo IsNot Nothing AndAlso contactConfigInfo.Id > 0
            If isInstalled Then Return contactConfigInfo.Id

            Dim cfg_BloqDAL As New DataLayer.CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            ' Looks up a book registered under the default directory code. A result of zero or
            ' less means none was found.
            Dim bookId As Integer = cfg_BloqDAL.GetBookId(m_DefaultDirectory)
            If bookId <= 0 Then
                Dim systemBook As New CLS_Book
                Dim endUserBook As New EndUser
                ' With no book found, the end-user structure "eDirectory" is passed to
                ' VerifyBookStruct, and the id it returns becomes the book for the new
                ' configuration.
                bookId = systemBook.VerifyBookStruct(endUserBook.GetEndUserBookStructure("eDirectory"), False)
            End If

            Dim isValid As Boolean = bookId > 0
            If isValid Then
                ' Only BookId, Code, Description and Name are set. Id stays at its default, so
                ' this is a new record.
                contactConfigInfo = New CLS_ContactDirectoryConfigInfo
                With contactConfigInfo
                    .BookId = bookId
                    .Code = m_DefaultDirectory
                    .Description = "Directorio de usuarios del Sistema"
                    .Name = "Directorio de usuarios del Sistema"
                End With
                da.Insert(contactConfigInfo)
                ' The id is read back by code after the insert, because the value Insert returns
                ' is not used.
                Return da.GetId(m_DefaultDirectory)

            Else
                ' Reached only when both the lookup and VerifyBookStruct yield an id of zero or
                ' less, so no configuration is inserted.
                Throw New Exception("No se encontró el Libro base para configuración del directorio.")

            End If

        End Function

        Public Shadows Function GetSimpleHelpTable(Bookid As Integer) As DataTable
            Return da.GetSimpleHelpTable(Bookid)
        End Function

#End Region

#Region "Funciones Y Metodos Iinternalbook"

        ''' <summary>
        ''' These four read-only properties return the constants from the Constantes region
        ''' unchanged.
        ''' </summary>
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
        ''' Builds a new collection on each call. All five fields share Coord_X 5 and section "E".
        ''' Coord_Y rises by 20 for each field, from 5 to 85, and TabIndex sets their order: 0, 5,
        ''' 10, 15, 35.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim TemplateStruct As New CLS_Template_Field_Collection
            Dim EntityField As CLS_Template_Fields

            ' Short description is mandatory and editable. Unlike the other four fields, it sets
            ' no Length.
            EntityField = New CLS_Template_Fields With {.BaseField = TemplateBase.Fields.DescripcionCorta,
                .Coord_X = 5, .Coord_Y = 5, .Description = TemplateBase.Descriptions.DescripcionCorta,
                .FieldName = TemplateBase.FieldNames.DescripcionCorta, .FieldType = TemplateBase.FieldTypes.Caracter,
                .isMandatory = True, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 0}

            TemplateStruct.Add(EntityField)

            ' Name is mandatory and limited to 50 characters.
            EntityField = New CLS_Template_Fields With {.BaseField = TemplateBase.Fields.Nombre, .Coord_X = 5,
                .Coord_Y = 25, .Description = TemplateBase.Descriptions.Nombre, .FieldName = TemplateBase.FieldNames.Nombre,
                .FieldType = TemplateBase.FieldTypes.Caracter, .isMandatory = True, .Letter = String.Empty, .Length = 50, .Read_Only = False,
                .SectionType = "E", .TabIndex = 5}

            TemplateStruct.Add(EntityField)

            ' The long description is the only optional character field, with a length of 500.
            EntityField = New CLS_Template_Fields With {.BaseField = TemplateBase.Fields.Descripcion, .Coord_X = 5,
                .Coord_Y = 45, .Description = TemplateBase.Descriptions.DescripcionLarga, .FieldName = TemplateBase.FieldNames.Descripcion,
                .FieldType = TemplateBase.FieldTypes.Caracter, .isMandatory = False, .Letter = String.Empty, .Length = 500, .Read_Only = False,
                .SectionType = "E", .TabIndex = 10}

            TemplateStruct.Add(EntityField)

            ' Mandatory integer field tied to the child-table letter cModTablasHijas.
            EntityField = New CLS_Template_Fields With {.BaseField = TemplateBase.Fields.ConfTablasCodigo, .Coord_X = 5,
                .Coord_Y = 65, .Description = TemplateBase.Descriptions.ConfTablasCodigo, .FieldName = TemplateBase.FieldNames.ConfTablasCodigo,
                .FieldType = TemplateBase.FieldTypes.EnteroSimple, .isMandatory = True, .Letter = TemplateBase.Letters.cModTablasHijas, .Length = 50, .Read_Only = False,
                .SectionType = "E", .TabIndex = 15}

            TemplateStruct.Add(EntityField)

            ' Optional integer acronym field, tied to the NroEstandarDocumento letter. It is last
            ' in the tab order at 35.
            EntityField = New CLS_Template_Fields With {.BaseField = TemplateBase.Fields.Acronimo, .Coord_X = 5, .Coord_Y = 85,
                .Description = TemplateBase.Descriptions.Acronimo, .FieldName = TemplateBase.FieldNames.Acronimo,
                .FieldType = TemplateBase.FieldTypes.EnteroSimple, .isMandatory = False, .Letter = TemplateBase.Letters.NroEstandarDocumento, .Length = 50, .Read_Only = False,
                .SectionType = "E", .TabIndex = 35}
            TemplateStruct.Add(EntityField)

            Return TemplateStruct

        End Function


#End Region

    End Class

End Namespace
