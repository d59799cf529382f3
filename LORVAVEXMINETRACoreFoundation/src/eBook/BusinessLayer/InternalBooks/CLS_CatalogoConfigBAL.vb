' Exposes catalog configuration records to callers by forwarding reads, saves, deletes and code
' checks to one data-access object created with the instance, and describes itself to the
' internal-book framework through fixed constants and a form template. Save picks insert or update
' from the record's Id. Book lookup goes from a catalog record to its tree structure configuration
' and from there to the book. Because every call goes through the same data-access object, the
' connection string set on this class is the one held by that object.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_CatalogoConfigBAL
        Inherits CLS_InternalBook
        Implements InternalBooks.IInternalBook
        'Informacion del Libro
        Public Const m_BookName As String = "iCatalogoConfig"
        Public Const m_BookDescription As String = "Configuracion de Catalogos"
        Public Const m_Version As String = "4.0.9.2"
        ''' <summary>
        ''' Returned by FixedHeaderTable, so the interface member and this constant differ in name
        ''' but carry the same value.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#Region "Instancias Internas"
        ''' <summary>
        ''' Sole data-access instance; every CRUD method and the ConnectionString property delegate
        ''' to it, so it must exist before any of them run, which the constructor ensures.
        ''' </summary>
        Private mobjDAL As CLS_CatalogoConfigDAL
#End Region

#Region "Constructor"
        Public Sub New()
            Me.mobjDAL = New CLS_CatalogoConfigDAL
        End Sub
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' No value is stored here; getting and setting both read and write the data-access
        ''' object's own property.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.mobjDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                Me.mobjDAL.ConnectionString = Value
            End Set
        End Property
#End Region

#Region "CRUD Operation"

        ''' <summary>
        ''' Builds an entity from a row the caller already holds, with no lookup by key.
        ''' </summary>
        Public Overloads Function GetEntityObject(ByVal Row As DataRow) As CLS_CatalogoConfigInfo

            'Llamada a DAL
            Return Me.mobjDAL.GetEntityObject(Row)

        End Function

        ''' <summary>
        ''' Returns a DataTable rather than an entity, for callers that bind or iterate rows
        ''' themselves.
        ''' </summary>
        Public Overloads Function GetEntityObject() As DataTable

            'Llamada a DAL
            Return Me.mobjDAL.GetEntityObject()

        End Function

        ''' <summary>
        ''' The Integer and String overloads are chosen by argument type, so passing a numeric
        ''' string looks up by code, not by Id.
        ''' </summary>
        Public Overloads Function GetEntityObject(ByVal Id As Integer) As CLS_CatalogoConfigInfo

            'Llamada a DAL
            Return Me.mobjDAL.GetEntityObject(Id)


        End Function

        Public Overloads Function GetEntityObject(ByVal Code As String) As CLS_CatalogoConfigInfo

            'Llamada a DAL
            Return Me.mobjDAL.GetEntityObject(Code)

        End Function

        ''' <summary>
        ''' An Id of zero marks an unsaved record: it is inserted and the insert's result is
        ''' returned. Any other Id is updated and that same Id is returned. A Nothing argument fails
        ''' the first test and takes the update branch.
        ''' </summary>
        Public Function Save(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Try
                If (Not CatalogoConfigInfo Is Nothing) AndAlso CatalogoConfigInfo.Id = 0 Then
                    Return Me.mobjDAL.Insert(CatalogoConfigInfo)
                Else
                    Me.mobjDAL.Update(CatalogoConfigInfo)
                    Return CatalogoConfigInfo.Id
                End If
            Catch ex As Exception
                Dim msg = ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' The returned integer comes straight from the data layer; this method adds no checks.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            'Llamada a DAL
            Return Me.mobjDAL.Delete(Id)

        End Function

        ''' <summary>
        ''' Forwards the code check to the data layer unchanged; true or false carries whatever
        ''' meaning the data layer gives it.
        ''' </summary>
        Public Function VerifyCodeField(ByVal Code As String) As Boolean
            Return Me.mobjDAL.VerifyCodeField(Code)
        End Function

#End Region

        ''' <summary>
        ''' Loads the catalog record by Id, then resolves its book through the overload below.
        ''' </summary>
        Public Overloads Function GetBookInfo(ByVal IdCatalogo As Integer) As CLS_BookInfo
            Return GetBookInfo(GetEntityObject(IdCatalogo))
        End Function

        ''' <summary>
        ''' Resolves the book in two hops: the record's IdTreeConfig gives a tree structure
        ''' configuration, and that configuration's BookId gives the book. A Nothing argument or
        ''' missing tree configuration fails on property access.
        ''' </summary>
        Public Overloads Function GetBookInfo(ByVal CatalagoInfo As EntityObjects.InternalBooks.CLS_CatalogoConfigInfo) As CLS_BookInfo
            Dim objTreeBal As New CLS_BookTreeStructCfg
            Dim TreeInfo As CLS_BookTreeStructCfgInfo = objTreeBal.GetEntityObject(CatalagoInfo.IdTreeConfig)

            Dim objBookBal As New CLS_Book
            Return objBookBal.GetBook(TreeInfo.BookId)
        End Function

#Region "IInternalBook"

        ''' <summary>
        ''' The four interface properties only return the class constants, so every instance reports
        ''' the same identity.
        ''' </summary>
        Public ReadOnly Property BookName() As String Implements InternalBooks.IInternalBook.BookName
            Get
                Return CLS_CatalogoConfigBAL.m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements InternalBooks.IInternalBook.BookDescription
            Get
                Return CLS_CatalogoConfigBAL.m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements InternalBooks.IInternalBook.Version
            Get
                Return CLS_CatalogoConfigBAL.m_Version
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements InternalBooks.IInternalBook.FixedHeaderTable
            Get
                Return CLS_CatalogoConfigBAL.m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds five entry-section ("E") fields in one column at X 5. Each field sits 20 units
        ''' below the previous one, from Y 5 through 25, 45 and 65 to 85. Tab order runs 0, 5, 10,
        ''' 15, then jumps to 35 for the last field. Labels, names and control types come from
        ''' resources, so changing the displayed text does not change this code.
        ''' </summary>
        Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements InternalBooks.IInternalBook.GetTemplateFieldStruct
            Dim pTemplateCollection As New CLS_Template_Field_Collection
            Dim pTemplateField As CLS_Template_Fields

            pTemplateField = New CLS_Template_Fields
            With pTemplateField
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = My.Resources.iCatalogoConfig.FieldDescription_1
                .FieldName = My.Resources.iCatalogoConfig.FieldName_1
                .FieldType = My.Resources.iCatalogoConfig.DevExpress_TextBox
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            pTemplateCollection.Add(pTemplateField)

            pTemplateField = New CLS_Template_Fields
            With pTemplateField
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = My.Resources.iCatalogoConfig.FieldDescription_2
                .FieldName = My.Resources.iCatalogoConfig.FieldName_2
                .FieldType = My.Resources.iCatalogoConfig.DevExpress_DropDown
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            pTemplateCollection.Add(pTemplateField)

            pTemplateField = New CLS_Template_Fields
            With pTemplateField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = My.Resources.iCatalogoConfig.FieldDescription_3
                .FieldName = My.Resources.iCatalogoConfig.FieldName_3
                .FieldType = My.Resources.iCatalogoConfig.DevExpress_TextBox
                .isMandatory = False
                .Letter = String.Empty
                ' This free-text field allows 500 characters, against 50 for the others, and is
                ' optional.
                .Length = 500
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
            End With
            pTemplateCollection.Add(pTemplateField)

            pTemplateField = New CLS_Template_Fields
            With pTemplateField
                .BaseField = 4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = My.Resources.iCatalogoConfig.FieldDescription_4
                .FieldName = My.Resources.iCatalogoConfig.FieldName_4
                .FieldType = My.Resources.iCatalogoConfig.DevExpress_DropDownCode
                .isMandatory = True
                ' Of the five fields, only the two coded dropdowns carry a letter, taken from
                ' resources.
                .Letter = My.Resources.iCatalogoConfig.FieldLetter
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            pTemplateCollection.Add(pTemplateField)

            pTemplateField = New CLS_Template_Fields
            With pTemplateField
                ' The last field has BaseField 0 while the others are numbered 1 to 4, and it is
                ' the other optional field.
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 85
                .Description = My.Resources.iCatalogoConfig.FieldDescription_5
                .FieldName = My.Resources.iCatalogoConfig.FieldName_5
                .FieldType = My.Resources.iCatalogoConfig.DevExpress_DropDownCode
                .isMandatory = False
                .Letter = My.Resources.iCatalogoConfig.FieldLetterSub
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
            End With
            pTemplateCollection.Add(pTemplateField)

            Return pTemplateCollection
        End Function


#End Region

    End Class
End Namespace
