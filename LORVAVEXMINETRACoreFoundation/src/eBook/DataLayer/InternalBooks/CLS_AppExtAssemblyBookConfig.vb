Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' A book that reads the structures of another assembly: its header (the book and the
    ''' assembly) and, in the detail, how each field of the assembly maps to a field of the book.
    ''' </summary>
    Public Class CLS_AppExtAssemblyBookConfig

        ''' <summary>
        ''' The book name through which Functions finds the header and detail tables.
        ''' </summary>
        Public Const BookName As String = "AppExtAssemblyBookConfig"

        ''' <summary>
        ''' Column names. Id is the header key CVE_ENC, and the next four are header columns. The
        ''' last four are detail columns, with one detail row per mapped field.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "CVE_ENC"
            Public Const AssemblyBookId As String = "AssemblyBookId"
            Public Const AssemblyBookName As String = "AssemblyBookName"
            Public Const AssemblyBookDescription As String = "AssemblyBookDescription"
            Public Const AssemblyName As String = "AssemblyName"
            Public Const AssemblyField As String = "AssemblyField"
            Public Const BookField As String = "BookField"
            Public Const SectionType As String = "SectionType"
            Public Const FieldDocumentation As String = "FieldDocumentation"
        End Class

        Public Property Id As Integer
        Public Property AssemblyBookId As Integer
        Public Property AssemblyBookName As String = String.Empty
        Public Property AssemblyBookDescription As String = String.Empty
        Public Property AssemblyName As String = String.Empty
        Public Property AssemblyBookFields As New List(Of CLS_AppExtAssemblyBookField)

        Public Sub New()
        End Sub

        ''' <summary>Loads the configuration with this Id and its fields.</summary>
        Public Sub New(ByVal Id As Integer)
            ' When no header has this Id, the object keeps its defaults: Id stays 0 and the field
            ' list stays empty. Otherwise Load fills the object and reads its detail rows.
            Dim Header As DataTable = InternalBooks.ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", HeaderTable(), FieldNames.Id), ConnectionString, Id)
            If Header.Rows.Count = 0 Then Return
            Load(Header.Rows(0))
        End Sub

        Private Shared ReadOnly Property ConnectionString As String
            Get
                ' Nothing when there is no global configuration. Functions then gets Nothing as
                ' well and has no system connection to fall back on.
                If [GLOBAL].CONFIG Is Nothing Then Return Nothing
                Return [GLOBAL].CONFIG.SystemConnectionString
            End Get
        End Property

        Private Shared Function HeaderTable() As String
            ' The table name is resolved on every query, not stored. It throws when the book has
            ' no header table, so each query of this class fails before running in that case.
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Sub Load(ByVal Row As DataRow)
            ' DBNull text columns become empty strings through ToString. A DBNull AssemblyBookId
            ' or SectionType leaves the current value. The field list is rebuilt from the detail
            ' rows whose CVE_ENC equals this Id, costing one query per record.
            Id = CInt(Row(FieldNames.Id))
            If Not IsDBNull(Row(FieldNames.AssemblyBookId)) Then AssemblyBookId = CInt(Row(FieldNames.AssemblyBookId))
            AssemblyBookName = Row(FieldNames.AssemblyBookName).ToString.Trim
            AssemblyBookDescription = Row(FieldNames.AssemblyBookDescription).ToString.Trim
            AssemblyName = Row(FieldNames.AssemblyName).ToString.Trim
            AssemblyBookFields = New List(Of CLS_AppExtAssemblyBookField)
            Dim Detail As String = Functions.GetDetailTableName(BookName, ConnectionString)
            Dim Fields As DataTable = InternalBooks.ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", Detail, Functions.DetailHeaderField), ConnectionString, Id)
            For Each FieldRow As DataRow In Fields.Rows
                Dim Field As New CLS_AppExtAssemblyBookField
                Field.AssemblyField = FieldRow(FieldNames.AssemblyField).ToString.Trim
                Field.BookField = FieldRow(FieldNames.BookField).ToString.Trim
                If Not IsDBNull(FieldRow(FieldNames.SectionType)) Then Field.SectionType = CType(CInt(FieldRow(FieldNames.SectionType)), ModEnums.eSectionType)
                Field.FieldDocumentation = FieldRow(FieldNames.FieldDocumentation).ToString.Trim
                AssemblyBookFields.Add(Field)
            Next
        End Sub

        Private Function HeaderValues() As List(Of CLS_FieldValues)
            ' The key is not among the values. The insert takes it from the table, and the update
            ' matches the record through Id.
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(FieldNames.AssemblyBookId, AssemblyBookId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(FieldNames.AssemblyBookName, AssemblyBookName, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(FieldNames.AssemblyBookDescription, AssemblyBookDescription, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(FieldNames.AssemblyName, AssemblyName, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Private Function DetailValues() As List(Of List(Of CLS_FieldValues))
            ' Each mapped field becomes one detail row. Functions adds CVE_ENC when the row is
            ' inserted, and SectionType is stored as its integer value.
            Dim Rows As New List(Of List(Of CLS_FieldValues))
            For Each Field As CLS_AppExtAssemblyBookField In AssemblyBookFields
                Dim Values As New List(Of CLS_FieldValues)
                Values.Add(New CLS_FieldValues(FieldNames.AssemblyField, Field.AssemblyField, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(FieldNames.BookField, Field.BookField, ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(FieldNames.SectionType, CInt(Field.SectionType), ModEnums.FieldType.Numero))
                Values.Add(New CLS_FieldValues(FieldNames.FieldDocumentation, Field.FieldDocumentation, ModEnums.FieldType.Texto))
                Rows.Add(Values)
            Next
            Return Rows
        End Function

        Public Function Insert() As Integer
            ' Header and fields are written in one transaction. Id is set to the new key so that a
            ' later Update targets this record.
            Id = Functions.InsertinBook(BookName, HeaderValues(), DetailValues(), ConnectionString)
            Return Id
        End Function

        Public Function Update() As Integer
            ' DetailValues always returns a list, never Nothing. Every update therefore deletes
            ' the stored fields and writes the current list, and an empty list leaves the record
            ' with no fields.
            Return Functions.UpdateinBook(BookName, HeaderValues(), DetailValues(), Id, ConnectionString)
        End Function

        ''' <summary>
        ''' The configurations matching the example: each of book id, book name, description,
        ''' assembly and Id counts only when it is set.
        ''' </summary>
        Public Shared Function FindBy(ByVal Example As CLS_AppExtAssemblyBookConfig) As List(Of CLS_AppExtAssemblyBookConfig)
            ' Zero or empty text in the example acts as a wildcard for that column. An example
            ' with only AssemblyBookId 7 set returns every configuration of book 7. The five
            ' values are listed in the order of @p0 to @p4.
            Dim Sql As String = String.Format("SELECT * FROM {0} WHERE (@p0 = 0 OR {1} = @p0) AND (@p1 = '' OR {2} = @p1) AND (@p2 = '' OR {3} = @p2) AND (@p3 = '' OR {4} = @p3) AND (@p4 = 0 OR {5} = @p4)",
                                              HeaderTable(), FieldNames.AssemblyBookId, FieldNames.AssemblyBookName, FieldNames.AssemblyBookDescription, FieldNames.AssemblyName, FieldNames.Id)
            Dim Result As New List(Of CLS_AppExtAssemblyBookConfig)
            For Each Row As DataRow In InternalBooks.ModBookQuery.QueryTable(Sql, ConnectionString, Example.AssemblyBookId, Example.AssemblyBookName, Example.AssemblyBookDescription, Example.AssemblyName, Example.Id).Rows
                Dim Config As New CLS_AppExtAssemblyBookConfig
                ' Each match is filled through Load, which costs one more query for its fields.
                Config.Load(Row)
                Result.Add(Config)
            Next
            Return Result
        End Function

        ''' <summary>Removes the configurations (and their fields) of one assembly.</summary>
        Public Function DeleteAssemblyInformation(ByVal AssemblyName As String) As Boolean
            ' The parameter hides the AssemblyName property, so only the argument counts. Field
            ' rows are deleted first, chosen by the header keys of that assembly, so none are left
            ' pointing at a removed header. The two deletes are separate calls. True is returned
            ' whenever neither call throws.
            Dim Detail As String = Functions.GetDetailTableName(BookName, ConnectionString)
            InternalBooks.ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} IN (SELECT {2} FROM {3} WHERE {4} = @p0)", Detail, Functions.DetailHeaderField, FieldNames.Id, HeaderTable(), FieldNames.AssemblyName),
                                               ConnectionString, AssemblyName)
            InternalBooks.ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", HeaderTable(), FieldNames.AssemblyName), ConnectionString, AssemblyName)
            Return True
        End Function

        ''' <summary>Names of the assemblies some book reads.</summary>
        Public Shared Function GetInstalledAssemblies() As List(Of String)
            Dim Result As New List(Of String)
            ' DISTINCT lists each assembly once, and names are trimmed as they are read.
            For Each Row As DataRow In InternalBooks.ModBookQuery.QueryTable(String.Format("SELECT DISTINCT {0} FROM {1}", FieldNames.AssemblyName, HeaderTable()), ConnectionString).Rows
                Result.Add(Row(0).ToString.Trim)
            Next
            Return Result
        End Function
    End Class
End Namespace
