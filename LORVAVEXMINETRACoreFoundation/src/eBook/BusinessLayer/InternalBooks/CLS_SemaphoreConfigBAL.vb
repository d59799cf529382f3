' Business-layer entry point for semaphore configuration records, exposed to the rest of the
' program as an internal book through CLS_InternalBook and IInternalBook. Every data operation is
' forwarded to one CLS_SemaphoreConfigDAL held by the instance, and this class's ConnectionString
' simply reads and writes that DAL's property. Save chooses between insert and update from the
' record's Id and returns the resulting Id. Failures in Save are logged and rethrown as a wrapped
' exception. GetTemplateFieldStruct describes the book's header fields as a fixed list of
' positioned template fields, with their sizes, types and tab order.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_SemaphoreConfigBAL : Inherits CLS_InternalBook : Implements IInternalBook


        ''' <summary>
        ''' Created along with the instance, and every data method below delegates to it.
        ''' </summary>
        Dim _SemaphoreConfigDAL As New CLS_SemaphoreConfigDAL
        ''' <summary>
        ''' m_BookName is what BookName reports through IInternalBook, and m_BookDescription backs
        ''' BookDescription.
        ''' </summary>
        Public Const m_BookName As String = "iSemaphoreConfig"
        Public Const m_BookDescription As String = "Configuración de Semáforos"
        Public Const ProgramName As String = "Semaphore"
        Public Const PrincipalSectionName = "SemaforoPrincipal"
        Public Const DetalleSectionName = "SemaforoDetalle"

        ''' <summary>
        ''' Backs FixedHeaderTable, which therefore always reports True.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' No value is kept here; both the getter and the setter go straight to the DAL's
        ''' ConnectionString.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return _SemaphoreConfigDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                _SemaphoreConfigDAL.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Returns the record's Id. A record with Id 0 is inserted, and the method returns whatever
        ''' Insert returns. Any other Id is updated, so a record with Id 7 is passed to Update and 7
        ''' is returned.
        ''' </summary>
        Public Function Save(SemaphoreConfigInfo As EntityObjects.InternalBooks.CLS_SemaphoreConfigInfo) As Integer
            Try
                Dim SemaphoreConfigNotNull As Boolean = Not SemaphoreConfigInfo Is Nothing

                If SemaphoreConfigNotNull Then
                    ' CurrentId is a Boolean, True only when the record's Id is 0.
                    Dim CurrentId = SemaphoreConfigInfo.Id = 0

                    If CurrentId Then

                        Dim _LastId = _SemaphoreConfigDAL.Insert(SemaphoreConfigInfo)
                        Return _LastId
                    Else

                        _SemaphoreConfigDAL.Update(SemaphoreConfigInfo)
                        Return SemaphoreConfigInfo.Id

                    End If
                Else
                    ' Thrown inside the Try, so a null argument also reaches the Catch and reaches
                    ' the caller wrapped in the UpdateEventException message.
                    Throw New Exception(My.Resources.SemaphoreBookNotNull)
                End If

            Catch Excep As Exception
                ' Insert failures, update failures and the null-argument case are all written to
                ' the console and rethrown as a plain Exception that carries only the formatted
                ' message.
                Dim ExceptionMsg As String = String.Format(My.Resources.UpdateEventException, Excep.Message)
                Console.WriteLine(ExceptionMsg)
                Throw New Exception(ExceptionMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 when the DAL call completes. There is no Try here, so exceptions from the DAL
        ''' reach the caller unchanged.
        ''' </summary>
        Public Function Delete(ConfigurationID As Integer) As Integer
            _SemaphoreConfigDAL.Delete(ConfigurationID)
            Return 0
        End Function

        ''' <summary>
        ''' The two GetEntityObject overloads look up a record by numeric Id or by Code and return
        ''' the DAL's result as it comes.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As EntityObjects.InternalBooks.CLS_SemaphoreConfigInfo
            Return _SemaphoreConfigDAL.GetEntityObject(Id)
        End Function

        Public Function GetEntityObject(Code As String) As EntityObjects.InternalBooks.CLS_SemaphoreConfigInfo
            Return _SemaphoreConfigDAL.GetEntityObject(Code)
        End Function

        Public Function GetId(Code As String) As Integer
            Return _SemaphoreConfigDAL.GetId(Code)
        End Function

        ''' <summary>
        ''' The given record is passed through as the search filter, and the DAL's list is returned
        ''' unchanged.
        ''' </summary>
        Public Function FindBy(SemaphoreConfig As EntityObjects.InternalBooks.CLS_SemaphoreConfigInfo) As List(Of EntityObjects.InternalBooks.CLS_SemaphoreConfigInfo)
            Return _SemaphoreConfigDAL.FindBy(SemaphoreConfig)
        End Function

        Public Function GetSimpleReport() As DataTable
            Return _SemaphoreConfigDAL.GetSimpleReport
        End Function

        ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return CON_INTERNAL_BOOK_VERSION_3_49
            End Get
        End Property

        ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds sixteen header fields, all with SectionType "E" and BaseField 0, and only the
        ''' name field is mandatory. The layout uses two columns, at X 2 and X 243, with rows 20
        ''' units apart starting at Y 23. TabIndex values rise in insertion order but have gaps: 0,
        ''' 4, 10, 12 to 14, then 17 to 26. A new collection is built on each call, so changes a
        ''' caller makes do not carry into later calls.
        ''' </summary>
        Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim _TemplateFieldCollec As New CLS_Template_Field_Collection()
            Dim _TemplateField As CLS_Template_Fields

            ' Name field: top row at Y 23, 112 wide, up to 50 characters, and the only required
            ' entry.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 23
                .Description = LABEL_NOMBRE
                .FieldName = LABEL_NOMBRE
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
                .Length = 50
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            ' Code field one row below the name, drawn wider at 300 but also limited to 50
            ' characters.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 43
                .Description = LABEL_CODE
                .FieldName = LABEL_CODE
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 300
            End With
            _TemplateFieldCollec.Add(_TemplateField)


            ' Description row at Y 63, which accepts up to 500 characters, the longest Length in
            ' this list.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 63
                .Description = "Descripción"
                .FieldName = "Descripción"
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 300
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            ' Added before the extended descriptions but placed below them at Y 183, so collection
            ' order is not top-to-bottom screen order. The two string fields that follow continue
            ' down at Y 203 and 223, also with Length 200.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 183
                .Description = "Programa"
                .FieldName = "Programa"
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = False
                .Length = 200
                .Read_Only = False
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 12
                .Width = 112
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 203
                .Description = "Solicitar centro de costo"
                .FieldName = "Solicitar centro de costo"
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = False
                .Length = 200
                .Read_Only = False
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 13
                .Width = 112
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 223
                .Description = "Solicitar Proyecto"
                .FieldName = "Solicitar Proyecto"
                .FieldType = FIELD_TYPE_STRING
                .isMandatory = False
                .Length = 200
                .Read_Only = False
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 14
                .Width = 112
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            ' From here on, the fields use FIELD_TYPE_BIG_DECIMAL and carry a Letter constant,
            ' unlike the string fields above, whose Letter is empty. This field starts the left
            ' block of five rows, running from Y 83 to Y 163.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 83
                .Description = "Descripción Extendida Cliente"
                .FieldName = "Descripción Extendida Cliente"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_CLIENT
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 17
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            ' Next row down, at Y 103, with the supplier letter; the left block continues in
            ' 20-unit steps until Otros at Y 163.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 103
                .Description = "Descripción Extendida Proveedor"
                .FieldName = "Descripción Extendida Proveedor"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_SUPPLIER
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 18
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 123
                .Description = "Descripción Extendida articulo"
                .FieldName = "Descripción Extendida articulo"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_ARTICLE
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 19
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            ' Y 143 and TabIndex 20 put this field between the article row and the Otros row, both
            ' in position and in tab order.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 143
                .Description = "Descripción Extendida Maquinaria"
                .FieldName = "Descripción Extendida Maquinaria"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_MODELAPIECE
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 20
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 2
                .Coord_Y = 163
                .Description = "Descripción Extendida Otros"
                .FieldName = "Descripción Extendida Otros"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_OTROS
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 21
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            ' The right column at X 243 starts here. Each Complemento Emisión field sits at the
            ' same Y as its Descripción Extendida counterpart, so the two Cliente fields share Y
            ' 83 and the two Otros fields share Y 163.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 243
                .Coord_Y = 83
                .Description = "Complemento Emisión Cliente"
                .FieldName = "Complemento Emisión Cliente"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_EMISION_CLIENT
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 22
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            ' Right-column row at Y 103, beside the supplier extended description, with TabIndex
            ' 23.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 243
                .Coord_Y = 103
                .Description = "Complemento Emisión Proveedores"
                .FieldName = "Complemento Emisión Proveedores"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_EMISION_SUPPLIER
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 23
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 243
                .Coord_Y = 123
                .Description = "Complemento Emisión Articulos"
                .FieldName = "Complemento Emisión Articulos"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_EMISION_ARTICLE
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 24
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 243
                .Coord_Y = 143
                .Description = "Complemento Emisión Maquinaria"
                .FieldName = "Complemento Emisión Maquinaria"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_EMISION_MODELAPIECE
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 25
            End With
            _TemplateFieldCollec.Add(_TemplateField)
            ' Last field added, with TabIndex 26, the highest in the collection.
            _TemplateField = New CLS_Template_Fields
            With _TemplateField
                .BaseField = 0
                .Coord_X = 243
                .Coord_Y = 163
                .Description = "Complemento Emisión Otros"
                .FieldName = "Complemento Emisión Otros"
                .FieldType = FIELD_TYPE_BIG_DECIMAL
                .isMandatory = False
                .Letter = LETTER_EMISION_OTROS
                .Length = 50
                .Read_Only = False
                .Width = 112
                .SectionType = "E"c
                .TabIndex = 26
            End With
            _TemplateFieldCollec.Add(_TemplateField)

            ' Returned with sixteen entries, in the order they were added.
            Return _TemplateFieldCollec
        End Function

    End Class
End Namespace
