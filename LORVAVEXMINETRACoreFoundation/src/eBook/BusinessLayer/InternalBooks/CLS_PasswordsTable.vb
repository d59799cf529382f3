' Exposes a user and password table as an internal book. UpdateFromTabPass copies rows from
' CLS_USUARIO into the TabPass data layer, and the three GetOrCreateHelp methods register lookup
' entries built on this book's id and header table. GetTemplateFieldStruct describes a fixed
' header layout. Every data call goes through the shared TabPass object or ConnectionStringObject,
' so a configuration object has to be set, either by the constructor from the global config or by
' the caller, before those calls are made.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_Config99
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Classes

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_PasswordsTable
    Inherits CLS_InternalBook
    Implements IInternalBook

    ''' <summary>
    ''' Shared data-layer object for every method here; its connection string is only assigned
    ''' through the ConnectionStringObject setter, so it has none if the global config was Nothing
    ''' at construction and the property was never set.
    ''' </summary>
    Dim TabPass As New CLS_TabPassBook
    Public Const m_FixedTableName = True

    Public Sub New()
        ' The check keeps Nothing away from the setter, which dereferences the value it receives.
        If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
            ConnectionStringObject = LORVAVEX.EVRERA.GLOBAL.CONFIG
        End If
    End Sub

#Region "BOOK ATTRIBUTES"
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            ' This same constant is the key the help methods pass to CLS_Book.GetId and
            ' CLS_MAESTRA.GetHeaderTableName.
            Return bUsuario_ConTabPwd
        End Get
    End Property
    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return bTabPassBook
        End Get
    End Property
    Private _ConnectionStringObject As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99
    Public Property ConnectionStringObject As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99
        Get
            Return _ConnectionStringObject
        End Get
        Set(value As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99)
            _ConnectionStringObject = value
            ' Callers must assign a non-null config: the field is stored first and then this
            ' dereference throws on Nothing, leaving TabPass without a connection string.
            TabPass.ConnectionString = _ConnectionStringObject.SystemConnectionString
        End Set
    End Property

#End Region
#Region "BOOK ACTIONS"
    ''' <summary>
    ''' Inserts each user row whose trimmed login is not yet found in TabPass, so running it again
    ''' does not add the same login twice; existing rows are never updated. A Nothing or empty
    ''' source table makes it a no-op.
    ''' </summary>
    Public Function UpdateFromTabPass() As Integer
        Try
            Dim TabPassTable = CLS_USUARIO.GetAllUsuario_()
            If Not TabPassTable Is Nothing AndAlso TabPassTable.Rows.Count > 0 Then
                For Each roTabPass As DataRow In TabPassTable.Rows
                    ' A fresh entity holding only TabPass_Id serves as the search criterion and,
                    ' when nothing matches, is filled in and inserted.
                    Dim TabPassEntity As New CLS_TabPassInfo
                    With TabPassEntity
                        .TabPass_Id = roTabPass(Cn_Login).ToString.Trim
                    End With
                    Dim TabPassList = TabPass.FindBy(TabPassEntity)
                    If TabPassList Is Nothing OrElse TabPassList.Count <= 0 Then
                        With TabPassEntity
                            .Codigo = roTabPass(Cn_Codigo).ToString.Trim
                            .Email = roTabPass(Cn_Email).ToString.Trim
                            .IdJefe = roTabPass(Cn_IdJefe).ToString.Trim
                            .InicPw = roTabPass(Cn_InicPw).ToString.Trim
                            ' Login is read from the cnUsuario column, while TabPass_Id comes from
                            ' the Cn_Login column.
                            .Login = roTabPass(cnUsuario).ToString.Trim
                            .Nivel = roTabPass(Cn_Nivel).ToString.Trim
                            .NombrePw = roTabPass(Cn_NombrePw).ToString.Trim
                            .Puesto = roTabPass(Cn_Puesto).ToString.Trim
                            .TabPass_Id = roTabPass(Cn_Login).ToString.Trim
                            .Usar_Email = roTabPass(Cn_Usar_Email).ToString.Trim
                        End With
                        TabPass.Insert(TabPassEntity)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure ends the loop at the row that caused it, is written to the console and
            ' rethrown to the caller.
            Console.WriteLine(Cn_ErrGetPwdTable & ex.Message)
            Throw ex
        End Try
    End Function
    Public Function GetSimpleHelpTable() As DataTable
        Return TabPass.GetSimpleHelpTable
    End Function
    ''' <summary>
    ''' Returns the id of the help entry whose description is dDesHelpTable, creating it on first
    ''' use so later calls get the same id. When the book id is not positive nothing is searched or
    ''' saved and the function reaches its end, yielding the Integer default 0.
    ''' </summary>
    Public Function GetOrCreateHelp() As Integer
        Try
            Dim BookConsult As New CLS_Book
            Dim BookId As Integer = BookConsult.GetId(bUsuario_ConTabPwd)
            ' Needs ConnectionStringObject to be set; the header table name is read even when the
            ' book id later turns out not to be positive.
            Dim TableConsult As New CLS_MAESTRA With {.ConnectionString = ConnectionStringObject.SystemConnectionString}
            Dim TableName As String = TableConsult.GetHeaderTableName(bUsuario_ConTabPwd)
            If BookId > 0 Then
                Dim ObjHelp As New CLS_HELP
                ' The description is the lookup key, so two entries saved with the same
                ' description would make Item(0) pick whichever FindBy lists first.
                Dim TabEstConsult As New CLS_TabEstInfo With {.Description = dDesHelpTable}
                Dim TabEstList = ObjHelp.FindBy(TabEstConsult)
                If Not TabEstList Is Nothing AndAlso TabEstList.Count > 0 Then
                    Return TabEstList.Item(0).Id
                Else
                    With TabEstConsult
                        .Field1 = cnTabPassId
                        .Field2 = cnDESCR
                        ' The book id is formatted into the shared query template, for example
                        ' book id 7 becomes "7" in place of {0}. All three help methods use this
                        ' template and differ only in description, fields and headers.
                        .Code = String.Format(dSelectFromTabPassByName, BookId.ToString)
                        .Header1 = cnCODIGO
                        .Header2 = cnDescripcion
                        .TableName = TableName
                    End With
                    Return ObjHelp.Save(TabEstConsult)
                End If
            End If
        Catch ex As Exception
            ' The error is re-raised as a new Exception carrying only the formatted message, so
            ' the original exception type does not reach the caller.
            Dim msg As String = String.Format(dErrGetHelpTab, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Same find-or-create flow as GetOrCreateHelp, but with a single description column and no Try
    ''' block, so errors propagate unchanged and are not logged. A non-positive book id again yields
    ''' 0.
    ''' </summary>
    Public Function GetOrCreateHelpByName() As Integer
        Dim BookConsult As New CLS_Book
        Dim BookId As Integer = BookConsult.GetId(bUsuario_ConTabPwd)
        Dim TableConsult As New CLS_MAESTRA With {.ConnectionString = ConnectionStringObject.SystemConnectionString}
        Dim TableName As String = TableConsult.GetHeaderTableName(bUsuario_ConTabPwd)
        If BookId > 0 Then
            Dim ObjHelp As New CLS_HELP
            Dim TabEstConsult As New CLS_TabEstInfo With {.Description = dDescpTabPassByName}
            Dim TabEstList = ObjHelp.FindBy(TabEstConsult)
            If Not TabEstList Is Nothing AndAlso TabEstList.Count > 0 Then
                Return TabEstList.Item(0).Id
            Else
                With TabEstConsult
                    .Field1 = cnDESCR
                    .Code = String.Format(dSelectFromTabPassByName, BookId.ToString)
                    .Header1 = cnDescripcion
                    .TableName = TableName
                End With
                Return ObjHelp.Save(TabEstConsult)
            End If
        End If
    End Function
    ''' <summary>
    ''' Find-or-create variant with two columns, initials then description, keyed by the
    ''' dDescpTabPassByInitials description. A non-positive book id yields 0.
    ''' </summary>
    Public Function GetOrCreateHelpByInitials() As Integer
        Dim BookConsult As New CLS_Book
        Dim BookId As Integer = BookConsult.GetId(bUsuario_ConTabPwd)
        Dim TableConsult As New CLS_MAESTRA With {.ConnectionString = ConnectionStringObject.SystemConnectionString}
        Dim TableName As String = TableConsult.GetHeaderTableName(bUsuario_ConTabPwd)
        If BookId > 0 Then
            Dim ObjHelp As New CLS_HELP
            Dim TabEstConsult As New CLS_TabEstInfo With {.Description = dDescpTabPassByInitials}
            Dim TabEstList = ObjHelp.FindBy(TabEstConsult)
            If Not TabEstList Is Nothing AndAlso TabEstList.Count > 0 Then
                Return TabEstList.Item(0).Id
            Else
                With TabEstConsult
                    .Field1 = cnInic
                    .Field2 = cnDESCR
                    .Code = String.Format(dSelectFromTabPassByName, BookId.ToString)
                    .Header1 = cnIniciales
                    .Header2 = cnDescripcion
                    .TableName = TableName
                End With
                Return ObjHelp.Save(TabEstConsult)
            End If
        End If
    End Function
#End Region

    'BOOK VERSION
    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return bTabPassVersion
        End Get
    End Property
    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            ' Always True, matching the fixed header table declared by this book.
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Builds ten header-section ("E") fields stacked in one column at X 5, with Y going from 5 to
    ''' 185 in steps of 20. Every field is mandatory, read-only and has TabIndex 0.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Try
            Dim ObjReturn As CLS_Template_Field_Collection = Nothing
            Dim TmpObj As New CLS_Template_Field_Collection
            'Section Header *********************************************************************************
            Dim TmpFld As New CLS_Template_Fields
            With TmpFld

                .Coord_X = 5
                .Coord_Y = 5
                .Description = cnCODIGO
                .FieldName = cnTabPassId
                ' Only this first id field is ctWord; the rest are ctText, with length 1000 except
                ' the last field, which is 50.
                .FieldType = ctWord
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 25
                .Description = cnIniciales
                .FieldName = cnInic
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 45
                .Description = cnDescripcion
                .FieldName = cnDESCR
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 65
                .Description = cnMail
                .FieldName = cnEmail
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 85
                .Description = cnJefe
                .FieldName = cnIdJefe
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 105
                .Description = cnDefult
                .FieldName = cnInicPWs
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 125
                .Description = cnVersion
                .FieldName = cnNombreTab
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 145
                .Description = cnDesEmpresa
                .FieldName = cnEmpresa
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 165
                .Description = cnDesNivel
                .FieldName = cnNIVEL
                .FieldType = ctText
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            TmpFld = New CLS_Template_Fields
            With TmpFld
                .Coord_X = 5
                .Coord_Y = 185
                ' Description and field name use the same constant for this last field.
                .Description = cnUsuario
                .FieldName = cnUsuario
                .FieldType = ctText
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            TmpObj.Add(TmpFld)
            ObjReturn = TmpObj
            Return ObjReturn
        Catch ex As Exception
            ' A failure while building the collection is logged to the console and rethrown, so no
            ' partial collection is returned.
            Console.WriteLine(dfErr & ex.Message)
            Throw ex
        End Try
    End Function

End Class
End Namespace
