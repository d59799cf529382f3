' Exposes the book-tree structure field configuration as an internal book. It supplies a fixed
' name, description and version, a four-field entry template, and shared methods that pass records
' to and from the data layer's CLS_BookTreeStructFields. Save runs
' IsValidBookTreeStructFieldConfig before writing, then inserts when Id is 0 and updates
' otherwise, so each write goes through the same three checks. Validation failures are rethrown
' with a formatted message, and Save wraps that message once more, so a caller sees both formats
' nested.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports DAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports Entity = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_BookTreeStructField : Inherits CLS_InternalBook : Implements IInternalBook
    'Book structure configuration field
    Public Const m_FixedTableName As Boolean = True

    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return DBEntities.internalBookSchema.bookTreeStructField
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return DBEntities.internalBookSchema.TreeCfg_BookTreeStructFieldDesc
        End Get
    End Property

    ''' <summary>
    ''' Pure pass-through to the data layer; what comes back for an unknown Id is decided by
    ''' CLS_BookTreeStructFields.GetEntityObject.
    ''' </summary>
    Public Shared Function GetEntityObject(Id As Integer) As Entity.InternalBooks.CLS_BookTreeStructFieldInfo
        Dim oFieldCfgInfo As Entity.InternalBooks.CLS_BookTreeStructFieldInfo
        oFieldCfgInfo = DAL.InternalBooks.CLS_BookTreeStructFields.GetEntityObject(Id)
        Return oFieldCfgInfo
    End Function

    ''' <summary>
    ''' Returns 0 without touching the data layer when FieldCfg is Nothing, because Exit Function
    ''' leaves the Integer default. Id = 0 marks a new record, which goes to Insert, and Insert's
    ''' result is returned; any other Id goes to Update, whose result is converted with CInt.
    ''' </summary>
    Public Shared Function Save(ByVal FieldCfg As Entity.InternalBooks.CLS_BookTreeStructFieldInfo) As Integer

        Try

            If FieldCfg Is Nothing Then Exit Function
            With FieldCfg
                ' Validation throws rather than returning False for a non-null record, so a
                ' failure lands in the Catch below and gets wrapped again with
                ' ERROR_SAVING_LOOKUPTABLE.
                If Not IsValidBookTreeStructFieldConfig(FieldCfg) Then Exit Function
                If FieldCfg.Id = 0 Then
                    Return DAL.InternalBooks.CLS_BookTreeStructFields.Insert(FieldCfg)
                Else
                    Return CInt(DAL.InternalBooks.CLS_BookTreeStructFields.Update(FieldCfg))
                End If
            End With
        Catch ex As Exception
            ' Only the message survives: the new exception carries the formatted text, and each
            ' failure is also written to the console.
            Dim sError As String
            sError = String.Format(DBEntities.ERROR_SAVING_LOOKUPTABLE, ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    ''' <summary>
    ''' Checks FieldName, then FieldDescription, then TreeCfgId, and reports only the first that
    ''' fails. For example, a record with both texts filled in but TreeCfgId = 0 fails on the third
    ''' check, and any negative id fails the same way. Returns False only for Nothing.
    ''' </summary>
    Private Shared Function IsValidBookTreeStructFieldConfig(ByVal FieldCfg As Entity.InternalBooks.CLS_BookTreeStructFieldInfo) As Boolean
        Try
            If FieldCfg Is Nothing Then Exit Function
            With FieldCfg
                If String.IsNullOrEmpty(.FieldName) Then Throw New Exception(DBEntities.ERR_LOOKUPTABLENAME_MANDATORY)
                If String.IsNullOrEmpty(.FieldDescription) Then Throw New Exception(DBEntities.ERR_LOOKUPTABLEDESC_MANDATORY)
                If .TreeCfgId <= 0 Then Throw New Exception(DBEntities.ERR_BOOKTREESTRUCTFIELD_TREECFGID_MANDATORY)
            End With
            Return True
        Catch ex As Exception
            Dim sError As String
            sError = String.Format(DBEntities.ERROR_SAVING_BOOKTREESTRUCTFIELD, ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    Public Shared Function FindBy(ByVal FieldCfgInfo As Entity.InternalBooks.CLS_BookTreeStructFieldInfo) As List(Of Entity.InternalBooks.CLS_BookTreeStructFieldInfo)
        Return DAL.InternalBooks.CLS_BookTreeStructFields.FindBy(FieldCfgInfo)
    End Function

#Region "IInternalBook Interface Declarations"

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return DBEntities.VERSION_1
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Builds the entry form layout as four fields in one column at X = 5, 20 units apart on Y (5,
    ''' 25, 45, 65), with TabIndex stepping by 4 from 0 to 12.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oFields As New CLS_Template_Field_Collection
            Dim oField As New CLS_Template_Fields

            ' TreeCfgId is the only editable field; the other three are read-only.
            With oField
                .Coord_X = 5
                .Coord_Y = 5
                .Description = DBEntities.DESC_BOOKTREESTRUCTFIELD_TREECFGID
                .FieldName = DBEntities.TREECFGID
                .FieldType = DBEntities.FieldTypeCodes.LongIntegerCode
                .isMandatory = True
                .Letter = DBEntities.FieldTypeNames.LongIntegerFieldTypeName
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0 'Index

            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = DBEntities.DESC_BOOKTREESTRUCTFIELD_FIELDNAME
                .FieldName = DBEntities.FIELDNAME
                .FieldType = DBEntities.FieldTypeCodes.VarcharCode
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 4
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 45
                .Description = DBEntities.DESC_BOOKTREESTRUCTFIELD_FIELDDESC
                .FieldName = DBEntities.TREECFG_FIELDDESC
                .FieldType = DBEntities.FieldTypeCodes.VarcharCode
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 8
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 65
                .Description = DBEntities.DESC_BOOKTREESTRUCTFIELD_FIELDTYPE
                .FieldName = DBEntities.FIELDTYPE
                .FieldType = DBEntities.FieldTypeCodes.LongIntegerCode
                .isMandatory = True
                .Length = 50

                .Letter = DBEntities.FieldTypeNames.LongIntegerFieldTypeName
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 12
            End With

            oFields.Add(oField)

            Return oFields
        Catch ex As Exception
            ' Logs a fixed-prefix message and rethrows the same exception object instead of
            ' wrapping it, unlike Save.
            Console.WriteLine(String.Format("Error on CLS_BookTreeStructField.GetTemplateFieldStruct(): {0}", ex.Message))
            Throw ex
        End Try
    End Function

#End Region
End Class
End Namespace
