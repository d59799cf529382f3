' Business layer for the discarded-documents internal book. Reads, saves and deletes are forwarded
' to a CLS_CicloDocDescartadoDAL that each instance creates for itself. The book's name,
' description, version and fixed-table flag are exposed through IInternalBook. Setting
' ConnectionString writes straight into that DAL, so it decides which database every later call
' uses. GetTemplateFieldStruct describes the book's two entry fields, and CreateDescartado
' prepares a record in memory for Save.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_CicloDocDescartadoBAL
    Inherits CLS_InternalBook
    Implements IInternalBook

#Region "InternalBook"
    ''' <summary>
    ''' The IInternalBook properties at the end of the class return these constants unchanged.
    ''' </summary>
    Public Const m_BookName As String = "iCicloDocDescartado"
    Public Const m_BookDescription As String = "Documentos descartados."
    Public Const m_Version As String = "4.4.6.0"
#End Region

#Region "Private Members"

    ''' <summary>
    ''' Each instance owns its own data-access object, and all data calls go through it.
    ''' </summary>
    Private m_CicloDocDescartadoDAL As New CLS_CicloDocDescartadoDAL

#End Region

#Region "IInternalBook"

    Public Const m_FixedTableName As Boolean = True
#End Region


#Region "Public Properties"

    ''' <summary>
    ''' No copy is kept here. Getting and setting both read and write the DAL's own value.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.m_CicloDocDescartadoDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_CicloDocDescartadoDAL.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CicloDocDescartadoInfo
        Return Me.m_CicloDocDescartadoDAL.GetEntityObject(Row)
    End Function

    Public Function GetEntityObject() As DataTable

        Return Me.m_CicloDocDescartadoDAL.GetEntityObject()

    End Function

    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CicloDocDescartadoInfo
        Return Me.m_CicloDocDescartadoDAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' CInt raises an InvalidCastException when Code is not numeric, so only numeric codes reach
    ''' the DAL lookup.
    ''' </summary>
    Public Function GetEntityObject(ByVal Code As String) As CLS_CicloDocDescartadoInfo
        Return Me.m_CicloDocDescartadoDAL.GetEntityObject(CInt(Code))
    End Function

    ''' <summary>
    ''' An Id of 0 marks a new record, which is inserted, and the DAL's return value is passed back.
    ''' Any other Id is updated in place, and that same Id is returned.
    ''' </summary>
    Public Function Save(ByVal CicloDocDescartadoInfo As CLS_CicloDocDescartadoInfo) As Integer

        If (Not CicloDocDescartadoInfo Is Nothing AndAlso CicloDocDescartadoInfo.Id = 0) Then
            Return Me.m_CicloDocDescartadoDAL.Insert(CicloDocDescartadoInfo)
        Else
            Me.m_CicloDocDescartadoDAL.Update(CicloDocDescartadoInfo)
            Return CicloDocDescartadoInfo.Id
        End If

    End Function

    Public Function Delete(ByVal Id As Integer) As Integer

        Return Me.m_CicloDocDescartadoDAL.Delete(Id)

    End Function

#End Region


#Region "Funciones de contrato"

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
    ''' Two mandatory Int64 fields are laid out in the entry section ("E"). They sit in one column
    ''' at X 5, at Y 5 and 25, with tab order 5 then 10.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

        Dim l_Templates As New CLS_Template_Field_Collection
        Dim l_Templates_Field As CLS_Template_Fields

        l_Templates_Field = New CLS_Template_Fields
        With l_Templates_Field
            .BaseField = 1
            .Coord_X = 5
            .Coord_Y = 5
            .Description = STR_Id_DocumentoDesc
            .FieldName = STR_Id_DocumentoDesc
            .FieldType = STR_Int64
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 5

        End With
        l_Templates.Add(l_Templates_Field)

        l_Templates_Field = New CLS_Template_Fields
        With l_Templates_Field
            .BaseField = 2
            .Coord_X = 5
            .Coord_Y = 25
            .Description = STR_DescartadoPor
            .FieldName = STR_DescartadoPor
            .FieldType = STR_Int64
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 10
        End With
        l_Templates.Add(l_Templates_Field)

        Return l_Templates
    End Function
#End Region

    ''' <summary>
    ''' Nothing is written to the database here. The object only carries the document and book ids
    ''' until it is passed to Save.
    ''' </summary>
    Public Function CreateDescartado(ByVal IdDocumento As Integer, ByVal BookId As Integer) As CLS_CicloDocDescartadoInfo
        Dim CicloDevDoc As New CLS_CicloDocDescartadoInfo
        With CicloDevDoc
            .IdDocumento = IdDocumento
            .BookId = BookId
        End With
        Return CicloDevDoc
    End Function

End Class
End Namespace
