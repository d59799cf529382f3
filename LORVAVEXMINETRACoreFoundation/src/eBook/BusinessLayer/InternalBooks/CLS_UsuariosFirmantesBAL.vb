' Manages the users who sign, along with their groups and signing hierarchy. Each instance creates
' its own CLS_UsuariosFirmantesDAL in the constructor, and every method passes the call to that
' object. The ConnectionString property reads and writes the object's connection, so a value set
' here applies to every later call on the same instance. The overloaded GetEntityObject methods
' load from a DataRow, by Id or by a numeric code, or return the whole table.
' GetTemplateFieldStruct builds four editor fields and lets CLS_SinfCatalogBook.AddFields add the
' name, user and group columns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_UsuariosFirmantesBAL : Inherits CLS_InternalBook : Implements IInternalBook

    Public Const m_BookName As String = "iUsuariosFirmantes"
    Public Const m_BookDescription As String = "Configuracion de Usuarios de firmantes."
    Public Const m_Version As String = "4.0.9.7"
    ''' <summary>
    ''' Set once in the constructor and never replaced, so the connection string and any other state
    ''' on it last for the whole life of this instance.
    ''' </summary>
    Private _dalObj As CLS_UsuariosFirmantesDAL
    Public Const m_FixedTableName As Boolean = True

#Region "Propiedades"

    ''' <summary>
    ''' This has no storage of its own; getting and setting both read and write the data-layer
    ''' object.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _dalObj.ConnectionString
        End Get
        Set(ByVal value As String)
            _dalObj.ConnectionString = value
        End Set
    End Property

#End Region

    Public Sub New()
        _dalObj = New CLS_UsuariosFirmantesDAL
    End Sub


#Region "Metodos"

    ''' <summary>
    ''' Builds an entity from a row that the caller already holds, without another lookup.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_UsuariosFirmantesInfo
        Return _dalObj.GetEntityObject(Row)
    End Function

    ''' <summary>
    ''' The parameterless overload returns a DataTable instead of a single entity.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Return _dalObj.GetEntityObject()
    End Function

    Public Function GetEntityObject(ByVal Id As Integer) As CLS_UsuariosFirmantesInfo
        Return _dalObj.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Filters by group Id and returns rows, not entities.
    ''' </summary>
    Public Function GetEntityObjects(ByVal GrupoId As Integer) As DataTable
        Return _dalObj.GetEntityObjects(GrupoId)
    End Function

    ''' <summary>
    ''' The code goes through CInt before the Id lookup, so "7" loads Id 7 and "7.6" rounds to 8.
    ''' Text that is not a number, such as "abc", throws InvalidCastException before the data layer
    ''' is called.
    ''' </summary>
    Public Function GetEntityObject(ByVal Code As String) As CLS_UsuariosFirmantesInfo
        Return _dalObj.GetEntityObject(CInt(Code))
    End Function

    ''' <summary>
    ''' A new record needs both a non-Nothing entity and an Id of 0; in that case Insert's return
    ''' value is returned. Otherwise Update runs and the entity's own Id is returned, so Id 5 comes
    ''' back as 5.
    ''' </summary>
    Public Function Save(ByVal UsuariosFirmantesInfo As CLS_UsuariosFirmantesInfo) As Integer
        If Not UsuariosFirmantesInfo Is Nothing AndAlso UsuariosFirmantesInfo.Id = 0 Then
            Return _dalObj.Insert(UsuariosFirmantesInfo)
        Else
            _dalObj.Update(UsuariosFirmantesInfo)
            Return UsuariosFirmantesInfo.Id
        End If
    End Function

    ''' <summary>
    ''' Borra la entidad por Id
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Return _dalObj.Delete(Id)
    End Function

    ''' <summary>
    ''' Passes the cycle Id, initials and level key to the data layer, which chooses the last user
    ''' in the hierarchical signing order.
    ''' </summary>
    Public Function GetLastUserOfSignJerarquico(ByVal CicloId As Integer, ByVal Iniciales As String, ByVal ClaveNivel As String) As CLS_UsuariosFirmantesInfo
        Return _dalObj.GetLastUserOfSignJerarquico(CicloId, Iniciales, ClaveNivel)
    End Function

#End Region

#Region "IInternalBook"

    ''' <summary>
    ''' All four interface properties return this class's constants, so their values never change at
    ''' run time.
    ''' </summary>
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return m_BookName
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return m_BookDescription
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return m_Version
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Builds four fields at X 5, with Y at 5, 25, 45 and 65 and tab order 0, 5, 10 and 15. Only
    ''' Usuario and Identif. are mandatory.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim _fields As New CLS_Template_Field_Collection
        Dim _Field As CLS_Template_Fields

        _Field = New CLS_Template_Fields
        With _Field
            .BaseField = CamposBase.Codigo
            .Coord_X = 5
            .Coord_Y = 5
            .Description = "Usuario"
            .FieldName = "Usuario"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 0
        End With
        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        With _Field
            .BaseField = CamposBase.Descripcionlarga
            .Coord_X = 5
            .Coord_Y = 25
            .Description = "Identif."
            .FieldName = "Identif."
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 5
        End With
        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        With _Field
            .BaseField = CamposBase.Descripcioncorta
            .Coord_X = 5
            .Coord_Y = 45
            .Description = "Nombre"
            .FieldName = "NombreFirmante"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Byte
            .isMandatory = False
            .Letter = AVAILABLE_FIELD_TYPE.x_Char
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 10
        End With
        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        With _Field
            .BaseField = CamposBase.Descripcioncorta
            .Coord_X = 5
            .Coord_Y = 65
            .Description = "Iniciales"
            .FieldName = "Iniciales"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Byte
            .isMandatory = False
            .Letter = AVAILABLE_FIELD_TYPE.x_Decimals
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
        End With
        _fields.Add(_Field)

        ' The other columns CLS_UsuariosFirmantesDAL writes and reads.
        Return CLS_SinfCatalogBook.AddFields(_fields, New String() {CLS_UsuariosFirmantesInfo.FieldName.Nombre},
                                             New String() {CLS_UsuariosFirmantesInfo.FieldName.IdUsuario, CLS_UsuariosFirmantesInfo.FieldName.IdGrupo})
    End Function


#End Region

End Class
End Namespace
