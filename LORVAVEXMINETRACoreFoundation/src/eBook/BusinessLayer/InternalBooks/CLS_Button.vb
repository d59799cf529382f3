' Exposes the button/process configuration as an internal book. It looks records up by Id or by
' program name, section and prompt, and saves, deletes, copies and searches them through the data
' layer's CLS_Button. It also uploads and downloads an icon file attached to a record. Save
' validates first, then inserts a record whose Id is 0 and updates one with any other Id. Both
' icon methods resolve the book's numeric id from BookName through CLS_Book before calling
' CLS_FileFieldAttachmentBAL, so the book must already exist. GetTemplateFieldStruct describes the
' entry form's fields and hands them to CLS_SinfCatalogBook.AddFields along with two lists of
' further column names.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports DAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports Entity = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_Button : Inherits CLS_InternalBook : Implements IInternalBook

    Public Const m_BookName As String = "iProcess"
    Public Const m_BookDescription As String = "Configuracion de Procesos"
    ''' <summary>
    ''' Returned by FixedHeaderTable, so this book always reports a fixed header table.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True

    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return DBEntities.internalBookSchema.button
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return DBEntities.internalBookSchema.Button_Desc
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the data layer's shared GetEntityObject; what comes back for an unknown Id is
    ''' decided there.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As Entity.InternalBooks.CLS_ButtonInfo
        Dim oProcessInfo As Entity.InternalBooks.CLS_ButtonInfo
        oProcessInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button.GetEntityObject(Id)
        Return oProcessInfo
    End Function

    ''' <summary>
    ''' Looks a record up by the same three values that IsValidButtonData requires before any save.
    ''' </summary>
    Public Function GetEntityObject(ProgramName As String, SectionName As String, Prompt As String) As Entity.InternalBooks.CLS_ButtonInfo
        Dim oProcessInfo As Entity.InternalBooks.CLS_ButtonInfo
        oProcessInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button.GetEntityObject(ProgramName, SectionName, Prompt)
        Return oProcessInfo
    End Function

    ''' <summary>
    ''' Returns 0 for Nothing, since Exit Function leaves the Integer default. Id = 0 means a new
    ''' record, and Insert's result is returned. Otherwise Update is called, its result is
    ''' discarded, and the caller gets the record's own Id back: saving a record with Id 42 returns
    ''' 42 regardless of what Update reports.
    ''' </summary>
    Public Function Save(ByVal ProcessInfo As Entity.InternalBooks.CLS_ButtonInfo) As Integer

        Try

            If ProcessInfo Is Nothing Then Exit Function
            With ProcessInfo
                ' IsValidButtonData throws rather than returning False for a non-null record. An
                ' invalid record therefore ends in the Catch, and its message is wrapped twice:
                ' first with ERROR_SAVING_PROCESS, then with ERROR_SAVING_INTERNALBOOK.
                If Not IsValidButtonData(ProcessInfo) Then Exit Function
                If ProcessInfo.Id = 0 Then
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button.Insert(ProcessInfo)
                Else
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button.Update(ProcessInfo)
                    Return ProcessInfo.Id
                End If
            End With
        Catch ex As Exception
            ' Only the formatted message is kept in the new exception; the same text is also
            ' written to the console.
            Dim sError As String
            sError = String.Format(DBEntities.ERROR_SAVING_INTERNALBOOK, ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the lookups and saves, deletion goes through an instance of the data-layer class, and
    ''' its Boolean is returned unchanged.
    ''' </summary>
    Public Function Delete(Id As Integer) As Boolean
        Dim oLib As New DAL.InternalBooks.CLS_Button
        Return oLib.Delete(Id)
    End Function

    ''' <summary>
    ''' Uploads a file for a specified Button's configuration record.
    ''' </summary>
    Public Function UploadIconImageFile(ProcessId As Integer, IconPath As String, UserInitials As String) As Boolean
        ' These guards return False instead of throwing. A ProcessId of 0 or less, or a path that
        ' File.Exists does not find, ends the call before any lookup.
        If Not ProcessId > 0 Then Return False
        If Not File.Exists(IconPath) Then Return False
        Dim oBook As New CLS_Book
        ' The book id is looked up by name on every call. An id of 0 or less means the book is
        ' missing and raises an exception formatted with MSG_BOOK_NOT_FOUND.
        Dim nBookId As Integer = oBook.GetId(Me.BookName)
        If nBookId <= 0 Then Throw New Exception(String.Format(MSG_BOOK_NOT_FOUND, Me.BookName))
        Dim oFileBAL As New CLS_FileFieldAttachmentBAL
        ' Passes the book id, Button_ProcessId with the record's ProcessId, and
        ' Button_ProcessIconFilename. DownloadIconImageFile passes the same values to GetFileData,
        ' so the two methods must be kept in step.
        Return oFileBAL.UploadFile(nBookId, Button_ProcessId, ProcessId, Button_ProcessIconFilename, UserInitials, IconPath)
    End Function

    ''' <summary>
    ''' Makes no check on ProcessId and no file check. It resolves the book id the same way as the
    ''' upload and returns whatever GetFileData gives for that record's icon field.
    ''' </summary>
    Public Function DownloadIconImageFile(ProcessId As Integer) As Byte()
        Dim oBook As New CLS_Book
        Dim nBookId As Integer = oBook.GetId(Me.BookName)
        If nBookId <= 0 Then Throw New Exception(String.Format(MSG_BOOK_NOT_FOUND, Me.BookName))
        Dim oFileBAL As New CLS_FileFieldAttachmentBAL
        Return oFileBAL.GetFileData(nBookId, Button_ProcessId, ProcessId, Button_ProcessIconFilename)
    End Function

    ''' <summary>
    ''' Requires ProgramName, ProgramSectionName and Prompt, in that order, and reports only the
    ''' first empty one, wrapped with ERROR_SAVING_PROCESS. Returns False only for Nothing, which
    ''' Save has already excluded.
    ''' </summary>
    Private Function IsValidButtonData(ByVal ButtonInfo As Entity.InternalBooks.CLS_ButtonInfo) As Boolean
        Try
            If ButtonInfo Is Nothing Then Exit Function
            With ButtonInfo
                If String.IsNullOrEmpty(.ProgramName) Then Throw New Exception(ERR_PROGRAM_NAME_EMPTY)
                If String.IsNullOrEmpty(.ProgramSectionName) Then Throw New Exception(ERR_PROGRAMSECTION_NAME_EMPTY)
                If String.IsNullOrEmpty(.Prompt) Then Throw New Exception(ERR_PROGRAM_PROMPT_EMPTY)
            End With
            Return True
        Catch ex As Exception
            Dim sError As String
            sError = String.Format(ERROR_SAVING_PROCESS, ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
    End Function

    ''' <summary>
    ''' Search criteria are passed through as a CLS_ButtonInfo; the matching rules belong to the
    ''' data layer.
    ''' </summary>
    Public Function FindBy(ByVal ProcessInfo As Entity.InternalBooks.CLS_ButtonInfo) As List(Of Entity.InternalBooks.CLS_ButtonInfo)
        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button.FindBy(ProcessInfo)
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing. Otherwise it builds the result with
    ''' CLS_Reflection.CopyPropertyValues and casts it back to CLS_ButtonInfo; a failed cast, like
    ''' any other error here, is rethrown wrapped with ERROR_COPY_RECORD.
    ''' </summary>
    Function Copy(ByVal ProcessInfo As Entity.InternalBooks.CLS_ButtonInfo) As Entity.InternalBooks.CLS_ButtonInfo
        Dim oReturnedInfo As Entity.InternalBooks.CLS_ButtonInfo = Nothing
        Try
            If ProcessInfo IsNot Nothing Then
                oReturnedInfo = CType(LORVAVEX.EVRERA.BusinessLayer.CLS_Reflection.CopyPropertyValues(ProcessInfo), Entity.InternalBooks.CLS_ButtonInfo)
            End If
        Catch ex As Exception
            Dim sError As String = String.Format(ERROR_COPY_RECORD, ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
        Return oReturnedInfo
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
    ''' Lays out the entry form in one column at X = 5, with rows 20 units apart from Y = 5 to Y =
    ''' 285; the program section field shares the first row at X = 150. TabIndex mostly steps by 4
    ''' but runs 0, 2, 4 at the start and 44, 46, 48, 54 at the end.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        Try
            Dim oFields As New CLS_Template_Field_Collection
            Dim oField As New CLS_Template_Fields

            With oField
                ' Program name is the only field given BaseField = 1.
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = DBEntities.DESC_PROGRAM_NAME
                .FieldName = Button_ProgramName
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0 'Index
                .Width = 100
            End With

            oFields.Add(oField)

            ' Placed beside program name on the same row, Y = 5, at X = 150, and marked optional.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 150
                .Coord_Y = 5
                .Description = DBEntities.DESC_PROGRAMSECTION_NAME
                .FieldName = Button_ProgramSectionName
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 50
            End With

            oFields.Add(oField)

            ' Prompt is mandatory here and in IsValidButtonData, with Length 100 and Width 100.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = DBEntities.DESC_PROGRAM_PROMPT
                .FieldName = Button_Prompt
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 100
            End With

            oFields.Add(oField)

            ' The menu item id is the only field in this template that is both mandatory and
            ' read-only.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 45
                .Description = DBEntities.DESC_MINETRADESKTOPMENUITEM_ID
                .FieldName = Button_MinetraDesktopMenuItemId
                .FieldType = FieldTypeCodes.LongIntegerCode
                .isMandatory = True
                .Length = 50
                .Letter = FieldTypeNames.LongIntegerFieldTypeName
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 8
            End With

            oFields.Add(oField)


            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 65
                .Description = DBEntities.DESC_PROCESSS_DISPLAYORDER
                .FieldName = Button_ProcessDisplayOrder
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                .Width = 300
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 85
                .Description = DBEntities.DESC_PROCESSS_TOOLTIP
                .FieldName = Button_ProcessTooltip
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                .Width = 500

            End With

            oFields.Add(oField)

            ' Visibility is stored as a long integer field, not as a Boolean type.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 105
                .Description = DBEntities.DESC_PROCESSS_ISVISIBLE
                .FieldName = Button_ProcessIsVisible
                .FieldType = FieldTypeCodes.LongIntegerCode
                .isMandatory = False
                .Length = 50
                .Letter = FieldTypeNames.LongIntegerFieldTypeName
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 125
                .Description = DBEntities.DESC_PROCESSS_LABEL
                .FieldName = Button_ProcessLabel
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
                .Width = 500
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 145
                .Description = DBEntities.DESC_PROCESSS_ORDERINGBACKMETHOD
                .FieldName = Button_OrderingClass
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 28
                .Width = 200
            End With

            oFields.Add(oField)

            ' This is the Button_ProcessIconFilename field that the icon upload and download
            ' methods address.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 165
                .Description = ERR_ICON_FILENAME_EMPTY
                .FieldName = Button_ProcessIconFilename
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 32
                .Width = 500

            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 185
                .Description = DBEntities.DESC_BUTTON_TRIGGERINGEVENT
                .FieldName = Button_TriggerEvent
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 36
                .Width = 300
            End With

            oFields.Add(oField)

            ' The only field in this template that sets Documentation, taken from
            ' DOC_IPROCESS_GROUPEDBYFIELD.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 205
                .Description = DBEntities.DESC_IPROCESS_GROUPEDBYFIELD
                .Documentation = DOC_IPROCESS_GROUPEDBYFIELD
                .FieldName = Button_GroupedByField
                .FieldType = FieldTypeCodes.LongIntegerCode
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 50
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 225
                .Description = DBEntities.DESC_IPROCESS_VERSIONFIELD
                .FieldName = Button_VersionField
                .FieldType = FieldTypeCodes.LongIntegerCode
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 44
                .Width = 50
            End With

            oFields.Add(oField)

            ' TabIndex steps by 2 here (44 to 46) and again to 48, then jumps to 54 for the lookup
            ' value.
            oField = New CLS_Template_Fields
            With oField
                .Coord_X = 5
                .Coord_Y = 245
                .Description = DBEntities.DESC_IPROCESS_GROUPORDERCRITERIA
                .FieldName = Button_OrderCriteria
                .FieldType = FieldTypeCodes.VarcharCode
                .isMandatory = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 46
                .Width = 300
            End With

            oFields.Add(oField)

            ' The two lookup fields leave isMandatory, Read_Only and Width unset, so they keep
            ' whatever CLS_Template_Fields defaults to.
            oField = New CLS_Template_Fields

            With oField
                .Coord_X = 5
                .Coord_Y = 265
                .Description = DBEntities.DESC_PROCESSS_LOOKUPTABLE
                .FieldName = Button_LookupTable
                .FieldType = FieldTypeCodes.LongIntegerCode
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 48
            End With

            oFields.Add(oField)

            oField = New CLS_Template_Fields

            With oField
                .Coord_X = 5
                .Coord_Y = 285
                .Description = DBEntities.DESC_LOOKUPVALUE
                .FieldName = Button_LookupValue
                .FieldType = FieldTypeCodes.LongIntegerCode
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 54
            End With

            ' After this last hand-built field, the collection is passed to
            ' CLS_SinfCatalogBook.AddFields with one list of nine column names and one of seven.
            ' The method returns AddFields' result, not oFields itself.
            oFields.Add(oField)

            ' The other columns the data layer's CLS_Button writes and reads.
            Return CLS_SinfCatalogBook.AddFields(oFields,
                New String() {Entity.InternalBooks.CLS_ButtonInfo.FieldName.ProgramName, Entity.InternalBooks.CLS_ButtonInfo.FieldName.ProgramSectionName, Entity.InternalBooks.CLS_ButtonInfo.FieldName.ExeFullPath, Entity.InternalBooks.CLS_ButtonInfo.FieldName.StoredProcedure,
                              Entity.InternalBooks.CLS_ButtonInfo.FieldName.Prompt, Entity.InternalBooks.CLS_ButtonInfo.FieldName.Description, Entity.InternalBooks.CLS_ButtonInfo.FieldName.IconPath, Entity.InternalBooks.CLS_ButtonInfo.FieldName.ExeParameters, Entity.InternalBooks.CLS_ButtonInfo.FieldName.MinetraParameters},
                New String() {Entity.InternalBooks.CLS_ButtonInfo.FieldName.ProcessType, Entity.InternalBooks.CLS_ButtonInfo.FieldName.Order, Entity.InternalBooks.CLS_ButtonInfo.FieldName.OptionType, Entity.InternalBooks.CLS_ButtonInfo.FieldName.IdOptionType,
                              Entity.InternalBooks.CLS_ButtonInfo.FieldName.IdConfiguracion, Entity.InternalBooks.CLS_ButtonInfo.FieldName.UpdateAfterExecution, Entity.InternalBooks.CLS_ButtonInfo.FieldName.Enabled})
        Catch ex As Exception
            ' Logs with ERROR_GETTEMPLATE_STRUCT and rethrows the same exception object unwrapped,
            ' unlike Save and Copy.
            Console.WriteLine(String.Format(ERROR_GETTEMPLATE_STRUCT, ex.Message))
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
