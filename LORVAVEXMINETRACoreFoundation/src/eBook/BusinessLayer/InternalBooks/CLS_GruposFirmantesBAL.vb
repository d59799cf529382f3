' Business layer for signer-group records. Every call is forwarded to one data-layer object held
' per instance, so ConnectionString, reads, saves and deletes all share it. Save chooses between
' insert and update from the entity's Id, and the GetEntityObjects overloads pass a CicloId, and
' optionally Iniciales, through. GetTemplateFieldStruct lays out fourteen fields: six bound to
' CLS_GruposFirmantes or CLS_GruposFirmantes_Detalles enum members, one with BaseField 1 and seven
' with BaseField 0.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports DevExpress.XtraEditors

Namespace eBOOK.BusinessLayer.InternalBooks
Public Class CLS_GruposFirmantesBAL
    Inherits CLS_InternalBook
    Implements InternalBooks.IInternalBook
    Public Const m_BookName As String = "iGruposFirmantes"
    Public Const m_BookDescription = "Configuracion de Grupos de firmantes."
    Public Const m_Version As String = "4.1.0.5"
    ''' <summary>
    ''' Created once per instance; every data method and the ConnectionString property go through
    ''' this same object.
    ''' </summary>
    Dim m_clsGruposFirmantesDal As DataLayer.InternalBooks.CLS_GruposFirmantesDAL = New DataLayer.InternalBooks.CLS_GruposFirmantesDAL()
    Public Const m_FixedTableName As Boolean = True
    Public Property ConnectionString() As String
        Get
            Return m_clsGruposFirmantesDal.ConnectionString
        End Get
        Set(ByVal value As String)
            m_clsGruposFirmantesDal.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Four overloads are chosen by argument type. A DataRow, an Integer Id or a String Code each
    ''' give one CLS_GruposFirmantesInfo, while the parameterless one returns a DataTable. The
    ''' mapping and lookups happen in the data layer, and nothing is checked here.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_GruposFirmantesInfo
        GetEntityObject = m_clsGruposFirmantesDal.GetEntityObject(Row)
    End Function
    Public Function GetEntityObject() As DataTable
        GetEntityObject = m_clsGruposFirmantesDal.GetEntityObject()
    End Function
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_GruposFirmantesInfo
        GetEntityObject = m_clsGruposFirmantesDal.GetEntityObject(Id)
    End Function
    Public Function GetEntityObject(ByVal Code As String) As CLS_GruposFirmantesInfo
        GetEntityObject = m_clsGruposFirmantesDal.GetEntityObject(Code)
    End Function
    ''' <summary>
    ''' An Id of 0 marks a new record: Insert runs and its return value is passed back. Any other Id
    ''' is updated in place and that same Id is returned. Example: an entity with Id 12 is updated
    ''' and Save returns 12.
    ''' </summary>
    Public Function Save(ByVal GruposFirmantesInfo As CLS_GruposFirmantesInfo) As Integer
        If GruposFirmantesInfo IsNot Nothing AndAlso GruposFirmantesInfo.Id = 0 Then
            Save = m_clsGruposFirmantesDal.Insert(GruposFirmantesInfo)
        Else
            m_clsGruposFirmantesDal.Update(GruposFirmantesInfo)
            Save = GruposFirmantesInfo.Id
        End If
    End Function
    ''' <summary>
    ''' Returns the data layer's result unchanged, without first checking here that the Id exists.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Delete = m_clsGruposFirmantesDal.Delete(Id)
    End Function
    ''' <summary>
    ''' Both overloads hand CicloId to the data layer; the second also passes Iniciales.
    ''' </summary>
    Public Function GetEntityObjects(ByVal CicloId As Integer) As DataTable
        GetEntityObjects = m_clsGruposFirmantesDal.GetEntityOjects(CicloId)
    End Function
    Public Function GetEntityObjects(ByVal CicloId As Integer, ByVal Iniciales As String) As DataTable
        GetEntityObjects = m_clsGruposFirmantesDal.GetEntityObjects(CicloId, Iniciales)
    End Function
#Region "InformacionLibro"
    Public ReadOnly Property BookName() As String Implements InternalBooks.IInternalBook.BookName
        Get
            Return CStr(p.a(1344479719))
        End Get
    End Property
    Public ReadOnly Property BookDescription() As String Implements InternalBooks.IInternalBook.BookDescription
        Get
            Return CStr(p.a(1344528071))
        End Get
    End Property
    Public ReadOnly Property Version() As String Implements InternalBooks.IInternalBook.Version
        Get
            Return CStr(p.a(1344528051))
        End Get
    End Property
    Public ReadOnly Property FixedHeaderTable() As Boolean Implements InternalBooks.IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Fourteen fields, all in section "E" and all at X 5 except Ciclo. The first six are 20 apart,
    ''' from Y 5 to Y 105, followed by the rows from 130 onward. TabIndex rises by 5 in the order
    ''' fields are added, from 0 to 65, not by their position on screen. Width 400 is set only on
    ''' the eight optional fields.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements InternalBooks.IInternalBook.GetTemplateFieldStruct
        Dim m_TemplCol As New CLS_Template_Field_Collection
        Dim m_structField As New CLS_Template_Fields
        With m_structField
            ' BaseField is a plain 1 here, while the next six fields take enum members and the
            ' last seven take 0.
            .BaseField = 1
            .Coord_X = 5
            .Coord_Y = 5
            .Description = CStr(p.a(1344423765))
            .FieldName = CStr(p.a(1344423765))
            ' This is the only field using this FieldType key, and its Description and FieldName
            ' share a single key.
            .FieldType = CStr(p.a(1344423740))
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 0
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = CLS_GruposFirmantes.Template_Field.Iniciales
            .Coord_X = 5
            .Coord_Y = 25
            .Description = CStr(p.a(1344423688))
            .FieldName = CStr(p.a(1344423688))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .isMandatory = True
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 5
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = CLS_GruposFirmantes.Template_Field.Descripcion
            .Coord_X = 5
            .Coord_Y = 45
            .Description = CStr(p.a(1344428044))
            .FieldName = CStr(p.a(1344428044))
            .FieldType = CStr(p.a(1344424361))
            ' This is the only MultiLine field and the first optional one.
            .MultiLine = True
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 10
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = CLS_GruposFirmantes.Template_Field.Ciclo
            ' In a second column, beside Puesto, which holds X 5 on this row.
            .Coord_X = 305
            .Coord_Y = 105
            .Description = CStr(p.a(1344528013))
            .FieldName = CStr(p.a(1344528029))
            .FieldType = CStr(p.a(1344421894))
            .isMandatory = True
            ' Ciclo and TipoGrupo are the only fields that set Letter; all the others use
            ' String.Empty.
            .Letter = CStr(p.a(1344421907))
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 15
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            ' Added after Ciclo yet placed above it at Y 65, so tabbing reaches Ciclo (15) before
            ' this field (20).
            .BaseField = CLS_GruposFirmantes.Template_Field.TipoGrupo
            .Coord_X = 5
            .Coord_Y = 65
            .Description = CStr(p.a(1344484508))
            .FieldName = CStr(p.a(1344484508))
            .FieldType = CStr(p.a(1344421894))
            .isMandatory = True
            .Letter = CStr(p.a(1344422762))
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 20
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            ' Its BaseField comes from the detail enum rather than
            ' CLS_GruposFirmantes.Template_Field, and Puesto below does the same.
            .BaseField = CLS_GruposFirmantes_Detalles.Template_Field_Detalle.TipoGrupoDetalle
            .Coord_X = 5
            .Coord_Y = 85
            .Description = CStr(p.a(1344527975))
            .FieldName = CStr(p.a(1344527975))
            .FieldType = CStr(p.a(1344421894))
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 25
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = CLS_GruposFirmantes_Detalles.Template_Field_Detalle.Puesto
            .Coord_X = 5
            .Coord_Y = 105
            .Description = CStr(p.a(1344527950))
            .FieldName = CStr(p.a(1344527950))
            .FieldType = CStr(p.a(1344421894))
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 30
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            ' From here to the end every field has BaseField 0. This one keeps the text FieldType
            ' of Iniciales and Descripcion but is single-line.
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 130
            .Description = CStr(p.a(1344527961))
            .FieldName = CStr(p.a(1344527961))
            .FieldType = CStr(p.a(1344424361))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 35
        End With
        m_TemplCol.Add(m_structField)
        ' This field and the five after it share a FieldType key that no other field uses. Each of
        ' them has a FieldName key that differs from its Description key.
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 150
            .Description = CStr(p.a(1344527904))
            .FieldName = CStr(p.a(1344527874))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 40
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 170
            .Description = CStr(p.a(1344527889))
            .FieldName = CStr(p.a(1344528375))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 45
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 190
            .Description = CStr(p.a(1344528350))
            .FieldName = CStr(p.a(1344528312))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 50
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 210
            .Description = CStr(p.a(1344528259))
            .FieldName = CStr(p.a(1344528225))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 55
        End With
        m_TemplCol.Add(m_structField)
        ' Rows from here are 10 apart (210, 220, 230) instead of 20.
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 220
            .Description = CStr(p.a(1344528206))
            .FieldName = CStr(p.a(1344528175))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 60
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 230
            .Description = CStr(p.a(1344528177))
            .FieldName = CStr(p.a(1344526571))
            .FieldType = CStr(p.a(1344438349))
            .MultiLine = False
            .isMandatory = False
            .Letter = String.Empty
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .Width = 400
            .TabIndex = 65
        End With
        m_TemplCol.Add(m_structField)
        ' A new collection is returned on every call; nothing is cached between calls.
        Return m_TemplCol
    End Function
#End Region
End Class
End Namespace
