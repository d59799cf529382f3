Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' Catalogue linking users to groups and levels. It defines only its name, description, version and
''' form layout, and has no load or save methods of its own.
''' </summary>
Public Class CLS_UserGroup : Inherits CLS_InternalBook : Implements IInternalBook
    ''' <summary>
    ''' Public constant returned by FixedHeaderTable; being a Const, it can be read as
    ''' CLS_UserGroup.m_FixedTableName without creating an instance.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True

#Region "IInternalBook"
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            ' Unlike the fixed-table flag, the name, description and version are literals inside
            ' their getters, so they can be read only through an instance.
            Return "iUserGroups"
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Liga Usuarios / Grupos y Niveles."
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            ' The version is a fixed literal, and this class declares no constant for it.
            Return "4.0.9.6"
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property


    ''' <summary>
    ''' Builds four header fields in one column at X 5 and Y 5, 25, 45 and 65, with tab order 0, 4,
    ''' 8 and 12. All four are flagged mandatory and read-only.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        ' Declared before the Try so it is still in scope at the Return below the Try block.
        Dim _fields As CLS_Template_Field_Collection = Nothing
        Try
            _fields = New CLS_Template_Field_Collection
            ' Each field gets its own New object, so setting properties on a later field leaves
            ' the ones already added untouched. None of the four sets BaseField, Hide, Unique or
            ' Width, so those keep the defaults of CLS_Template_Fields.
            Dim _Field As New CLS_Template_Fields
            With _Field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Usuario"
                .FieldName = "Usuario"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Char
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 0
            End With
            _fields.Add(_Field)

            Dim _FieldGrupo = New CLS_Template_Fields
            With _FieldGrupo
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Grupo de Usuario"
                .FieldName = "GrupoUsuario"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Char
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 4
            End With
            _fields.Add(_FieldGrupo)

            Dim _FieldSubgrupo = New CLS_Template_Fields
            With _FieldSubgrupo
                .Coord_X = 5
                .Coord_Y = 45
                ' The label shown is "Jerarquía Usuario" while the field name is Nivel, so
                ' changing one does not change the other.
                .Description = "Jerarquía Usuario"
                .FieldName = "Nivel"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Char
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 8
            End With
            _fields.Add(_FieldSubgrupo)

            Dim _FieldIniciales = New CLS_Template_Fields
            With _FieldIniciales
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Iniciales"
                .FieldName = "Iniciales"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Char
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 12
            End With
            ' Fields are added in the order of their tab indexes, 0 to 12.
            _fields.Add(_FieldIniciales)

        Catch ex As Exception
            ' The message goes to the console and the exception is then rethrown, so callers still
            ' see the failure rather than a partly filled collection.
            Console.WriteLine("Error en clase CLS_UserGroup BAL : " & ex.Message)
            Throw ex
        End Try


        ' Reached only when every Add succeeded, so the collection returned always holds all four
        ' fields and the initial Nothing is never returned.
        Return _fields
    End Function


#End Region


End Class
End Namespace
