' Business layer for stored-procedure records, delegating reads, saves and deletes to one
' CLS_ProceduresDbDAL owned by each instance, which also holds the connection string. Save chooses
' insert or update from the record's Id. Delete first removes the program-parameter records with
' the same Id through a CLS_ProgramParametersBAL. ExecuteProcedureDb runs a procedure by name only
' when it has no parameter record and exists in the database. Delete and ExecuteProcedureDb copy
' ConnectionString into a fresh CLS_ProgramParametersBAL, so ConnectionString should be set before
' they are called. The IInternalBook members describe the book and its four editable template
' fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common

Namespace eBook.BusinessLayer.InternalBooks

    Public Class CLS_ProceduresDbBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' These constants hold the same literals that BookName, BookDescription and Version
        ''' return, but those properties repeat the literals instead of reading the constants.
        ''' </summary>
        Public Const m_BookName As String = "ProceduresDb"
        Public Const m_BookDescription As String = "Procedimientos Almacenados"
        Public Const m_Version As String = "4.2.8.1"
        ''' <summary>
        ''' Every data call below is delegated to this object, and ConnectionString reads and writes
        ''' this object's value directly.
        ''' </summary>
        Private m_ProceduresDbDAL As New CLS_ProceduresDbDAL

        Public Const m_FixedTableName As Boolean = True

        Public Property ConnectionString() As String
            Get
                Return m_ProceduresDbDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ProceduresDbDAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' The overloads choose the lookup by argument: an existing DataRow, a numeric Id, a Code
        ''' string, or no argument for all records. GetEntityLists also takes a Code but returns a
        ''' list.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_ProceduresDbInfo
            Return m_ProceduresDbDAL.GetEntityObjects(Row)
        End Function

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProceduresDbInfo
            Return m_ProceduresDbDAL.GetEntityObjects(Id)
        End Function


        Public Function GetEntityObjects(ByVal Code As String) As CLS_ProceduresDbInfo
            Return m_ProceduresDbDAL.GetEntityObjects(Code)
        End Function

        Public Function GetEntityLists(ByVal Code As String) As List(Of CLS_ProceduresDbInfo)
            Return m_ProceduresDbDAL.GetEntityLists(Code)
        End Function

        Public Function GetEntityObjects() As List(Of CLS_ProceduresDbInfo)
            Return m_ProceduresDbDAL.GetEntityObjects
        End Function

        ''' <summary>
        ''' An Id of 0 marks a new record: it is inserted and the DAL's Insert result is returned.
        ''' Any other Id is updated in place and that same Id is returned; for example, a record
        ''' with Id 12 is updated and 12 comes back.
        ''' </summary>
        Public Function Save(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            If ProceduresDbInfo.Id = 0 Then
                Return m_ProceduresDbDAL.Insert(ProceduresDbInfo)
            Else
                m_ProceduresDbDAL.Update(ProceduresDbInfo)
                Return ProceduresDbInfo.Id
            End If
        End Function

        ''' <summary>
        ''' Removes the program-parameter records for the same Id first, through a
        ''' CLS_ProgramParametersBAL given this object's connection string. It then deletes the
        ''' procedure row and returns the DAL's Delete result. The parameter delete's own result is
        ''' not used.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Dim ProgramParametersBAL As New CLS_ProgramParametersBAL
            ProgramParametersBAL.ConnectionString = ConnectionString

            ProgramParametersBAL.Delete(Id)

            Return m_ProceduresDbDAL.Delete(Id)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return m_ProceduresDbDAL.GetSimpleTableHelp
        End Function

        Public Function IsValidForInsert(ByVal ProceduresInfo As CLS_ProceduresDbInfo) As Boolean
            Return False
        End Function

#Region "SPECIAL PROCEDURES."
        Public Function UpdateBaseStoredProcedure(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            Return m_ProceduresDbDAL.UpdateBaseStoredProcedure(ProcedureInfo)
        End Function

        ''' <summary>
        ''' Runs the named stored procedure only after two checks. A parameter record found for the
        ''' procedure's Id stops execution with an error asking that the parameters be removed from
        ''' the reference manual. The call below passes no parameters (Nothing). If no such record
        ''' exists, the procedure must already exist in the database under Name, otherwise an error
        ''' names it. A Nothing argument skips everything and the function returns its default
        ''' False; success returns True.
        ''' </summary>
        Public Function ExecuteProcedureDb(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            Try
                If ProcedureInfo Is Nothing = False Then
                    Dim ProgramParametersBAL As New CLS_ProgramParametersBAL
                    ProgramParametersBAL.ConnectionString = ConnectionString
                    Dim ProgramParametersInfo As New CLS_ProgramParametersInfo
                    ProgramParametersInfo = ProgramParametersBAL.GetEntityObjects(ProcedureInfo.Id)
                    If ProgramParametersInfo Is Nothing = False Then
                        Throw New Exception("Los Parametros de ejecución han sido almacenados en el Manual de Referencias de Campos de la empresa, remueva los parametros de dicho manual si desea ejecutar este procedimiento")
                    Else
                        If SqlHelper.StoreProcedureExists(ProcedureInfo.Name) Then
                            SqlHelper.ExecuteStoredProcedure(ProcedureInfo.Name, Nothing, ConnectionString)
                            Return True
                        Else
                            Throw New Exception("El Proceso " & ProcedureInfo.Name & ", no ha sido instalado en los procedimientos almacenados de esta base de datos")
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Every failure, including the two errors raised above, reaches the caller as a
                ' new plain Exception carrying only the original message.
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region
#Region "IInternalBook"

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "ProceduresDb"
            End Get
        End Property


        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Procedimientos Almacenados"
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "4.2.8.1"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' All four entries are editable (Read_Only False) and carry BaseField numbers. The method
        ''' has no Try block, so any error propagates unchanged to the caller.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim Objtemplate As New CLS_Template_Field_Collection
            Dim CurrentField As New CLS_Template_Fields
            'Code
            With CurrentField
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Cod."
                .FieldName = "Code"
                .FieldType = "Cadena de Caracteres"
                .isMandatory = True
                ' No Length is set for Code, so it keeps whatever default CLS_Template_Fields
                ' gives it. The other three entries set 200, 50 and 4000.
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Objtemplate.Add(CurrentField)

            'Description
            CurrentField = New CLS_Template_Fields
            With CurrentField
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Descripcion"
                .FieldName = "Description"
                .FieldType = "Cadena de Caracteres"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 200
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            Objtemplate.Add(CurrentField)
            'Name
            CurrentField = New CLS_Template_Fields
            With CurrentField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Categoria.Cliente"
                .FieldName = "Name"
                .FieldType = "Cadena de Caracteres"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            Objtemplate.Add(CurrentField)
            'DefinitionSnippet
            CurrentField = New CLS_Template_Fields
            With CurrentField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Sentencia T-SQL"
                ' DefinitionSnippet holds the procedure's T-SQL text, which is why it gets the
                ' largest Length, 4000.
                .FieldName = "DefinitionSnippet"
                .FieldType = "Cadena de Caracteres"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 4000
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            Objtemplate.Add(CurrentField)
            Return Objtemplate
        End Function

#End Region

    End Class


End Namespace
