' Describes the internal book that configures SQL triggers. It gives the book's fixed name,
' description and header-table flag through IInternalBook, and builds the field layout that the
' book's template editor shows. Every read and write goes straight to static methods on
' CLS_TriggersSQL_DAL, with no state kept between calls. Save picks insert or update from the
' entity's Id, so callers use that one method for new and existing records. GetTemplateFieldStruct
' adds the fixed fields first and then passes them to CLS_SinfCatalogBook.AddFields, which appends
' the trigger name column and the three trigger-sequence columns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports System.Exception
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Ebook.BusinessLayer


Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' The class has no instance fields, so every instance behaves the same and acts only as a gateway
''' to the data layer.
''' </summary>
Public Class CLS_TriggersSQL_BAL : Inherits CLS_InternalBook : Implements IInternalBook

    ''' <summary>
    ''' These are public constants, so code can read the book name and description without an
    ''' instance; the interface properties return the same values.
    ''' </summary>
    Public Const m_BookName As String = "iTriggersSQL"
    Public Const m_BookDescription As String = "Config. de SQL Triggers Minetra"
    ''' <summary>
    ''' FixedHeaderTable returns this value, so the book always reports a fixed header table.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True


#Region "IInternalBook"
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
    ''' Builds the editor fields in order, all at X 5 in section "E", with Y going up by 20 from 5
    ''' to 145; the collection is then passed through CLS_SinfCatalogBook.AddFields rather than
    ''' returned directly.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim _fields As New CLS_Template_Field_Collection
        Dim _Field As CLS_Template_Fields

        _Field = New CLS_Template_Fields
        With _Field
            ' Codigo is the only mandatory field here, and it sets no Length, so it keeps whatever
            ' default CLS_Template_Fields gives it.
            .BaseField = CamposBase.Codigo
            .Coord_X = 5
            .Coord_Y = 5
            .Description = "Identif."
            .FieldName = "Codigo"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = True
            .Letter = String.Empty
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
            .Description = "Nombre"
            .FieldName = "Descripcion"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = False
            .Letter = String.Empty
            .Length = 200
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
            .Description = "Grupo"
            .FieldName = "Grupo"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
        End With
        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        With _Field
            ' The script uses the same base field as Grupo and Tabla but has a 5000 length, so it
            ' can hold the full trigger text.
            .BaseField = CamposBase.Descripcioncorta
            .Coord_X = 5
            .Coord_Y = 65
            .Description = "TriggerSQLScript"
            .FieldName = "TriggerSQLScript"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = False
            .Letter = String.Empty
            .Length = 5000
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
        End With
        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        With _Field
            .BaseField = CamposBase.Descripcioncorta
            .Coord_X = 5
            .Coord_Y = 85
            .Description = "Tabla"
            .FieldName = "Tabla"
            .FieldType = AVAILABLE_FIELD_TYPE.x_Char
            .isMandatory = False
            .Letter = String.Empty
            .Length = 100
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
        End With
        _fields.Add(_Field)

        ' The last three fields (Letra, Activo, Clave) have no base field, are single-byte fields
        ' marked Unique with width 112, and are set one property at a time instead of in a With
        ' block.
        _Field = New CLS_Template_Fields
        _Field.BaseField = CamposBase.Ninguno
        _Field.Coord_X = 5
        _Field.Coord_Y = 105
        _Field.Description = "Identif."
        _Field.FieldName = "Letra"
        _Field.FieldType = AVAILABLE_FIELD_TYPE.x_Byte
        _Field.Hide = False
        _Field.isMandatory = False
        _Field.Length = 1
        _Field.Letter = String.Empty
        _Field.Read_Only = False
        _Field.SectionType = "E"
        _Field.TabIndex = 10
        _Field.Unique = True
        _Field.Width = 112

        _fields.Add(_Field)

        _Field = New CLS_Template_Fields
        _Field.BaseField = CamposBase.Ninguno
        _Field.Coord_X = 5
        _Field.Coord_Y = 125
        _Field.Description = "Activo"
        _Field.FieldName = "Activo"
        _Field.FieldType = AVAILABLE_FIELD_TYPE.x_Byte
        _Field.Hide = False
        _Field.isMandatory = False
        _Field.Length = 1
        _Field.Letter = String.Empty
        _Field.Read_Only = False
        _Field.SectionType = "E"
        _Field.TabIndex = 10
        _Field.Unique = True
        _Field.Width = 112

        _fields.Add(_Field)


        _Field = New CLS_Template_Fields
        _Field.BaseField = CamposBase.Ninguno
        _Field.Coord_X = 5
        _Field.Coord_Y = 145
        _Field.Description = "Identif."
        _Field.FieldName = "Clave"
        _Field.FieldType = AVAILABLE_FIELD_TYPE.x_Byte
        _Field.Hide = False
        _Field.isMandatory = False
        _Field.Length = 1
        _Field.Letter = String.Empty
        _Field.Read_Only = False
        _Field.SectionType = "E"
        _Field.TabIndex = 10
        _Field.Unique = True
        _Field.Width = 112

        _fields.Add(_Field)
        ' The other columns CLS_TriggersSQL_DAL writes and reads.
        Return CLS_SinfCatalogBook.AddFields(_fields, New String() {CLS_TriggersSQL_Info.NAME_COLUMN}, New String() {CLS_TriggersSQL_Info.IS_TRIGGER_INSERT_SECUENCE_COLUMN,
                                             CLS_TriggersSQL_Info.IS_TRIGGER_UPDATE_SECUENCE_COLUMN, CLS_TriggersSQL_Info.IS_TRIGGER_DELETE_SECUENCE_COLUMN})
    End Function

    ''' <summary>
    ''' Returns the data layer's help table unchanged; any filtering or empty result comes from
    ''' CLS_TriggersSQL_DAL.GetSimpleTableHelp.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Return CLS_TriggersSQL_DAL.GetSimpleTableHelp
    End Function


#End Region


    ''' <summary>
    ''' A separate help listing that also comes straight from the data layer, with no added
    ''' processing.
    ''' </summary>
    Public Function GetSimpleHelpTable_TriggersBDDSQL() As DataTable
        Return CLS_TriggersSQL_DAL.GetSimpleHelpTable_TriggersBDDSQL()
    End Function

    ''' <summary>
    ''' Looks a record up by numeric Id and returns whatever the data layer builds, including its
    ''' result when no row matches.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Id As Integer) As CLS_TriggersSQL_Info
        Return CLS_TriggersSQL_DAL.GetEntityObjects(Id)
    End Function

    ''' <summary>
    ''' Does the same lookup by its code string, passing the code to the data layer unchanged.
    ''' </summary>
    Public Function GetEntityObjectsByCode(ByVal Code As String) As CLS_TriggersSQL_Info
        Return CLS_TriggersSQL_DAL.GetEntityObjectsByCode(Code)
    End Function

    ''' <summary>
    ''' An Id of 0 marks a new record, so Insert runs and its return value is passed on. Any other
    ''' Id runs Update and returns that same Id, so an entity with Id 12 comes back as 12. A Nothing
    ''' argument raises NullReferenceException when Id is read.
    ''' </summary>
    Public Function Save(ByVal TriggersSQLInfo As CLS_TriggersSQL_Info) As Integer
        If TriggersSQLInfo.Id = 0 Then
            Return CLS_TriggersSQL_DAL.Insert(TriggersSQLInfo)
        Else
            CLS_TriggersSQL_DAL.Update(TriggersSQLInfo)
            Return TriggersSQLInfo.Id
        End If
    End Function

    ''' <summary>
    ''' Returns the data layer's Delete result as is; this class adds no check on the Id.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Return CLS_TriggersSQL_DAL.Delete(Id)
    End Function

    ''' <summary>
    ''' Sends the entity to the data layer, which applies the trigger to the database, and returns
    ''' its Boolean result.
    ''' </summary>
    Public Function UpdateSQLBDD_Trigger(ByVal TriggersSQLInfo As CLS_TriggersSQL_Info) As Boolean
        Return CLS_TriggersSQL_DAL.UpdateSQLBDD_Trigger(TriggersSQLInfo)
    End Function

    ''' <summary>
    ''' Any exception is caught here and passed on to the caller, so a 0 is always a zero result
    ''' from the data layer.
    ''' </summary>
    Public Function UpdateFieldTriggerScript() As Integer
        Try
            Return CLS_TriggersSQL_DAL.UpdateFieldTriggerScript
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Function

End Class
End Namespace
