' Forwards reads, saves and deletes of project variables to one data-layer object created in the
' constructor. Save first runs ConfigurationIsValid, which throws on a missing required value,
' then inserts when Id is zero or updates otherwise, rethrowing any failure with a prefixed
' message. CreateNewAccountingProjectVariables makes two Save calls and then an alerts update to
' seed the month, year and process-month values for one accounting book code. The IInternalBook
' members return fixed values, and GetTemplateFieldStruct describes the capture layout.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Keeps no record state, so one instance can handle many variables in turn, as the two
    ''' back-to-back saves in CreateNewAccountingProjectVariables do.
    ''' </summary>
    Public Class CLS_ProjectVariableBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Set once in New; every data method and ConnectionString depend on it.
        ''' </summary>
        Private m_ProjectVariableDAL As CLS_ProjectVariableDAL

        ''' <summary>
        ''' Stores nothing locally; both accessors go to the data-layer object, so assign it before
        ''' any read or save.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_ProjectVariableDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_ProjectVariableDAL.ConnectionString = value
            End Set
        End Property

        Public Sub New()
            m_ProjectVariableDAL = New CLS_ProjectVariableDAL()
        End Sub

        ''' <summary>
        ''' The Integer id is narrowed to Int16 before reaching the data layer, so only ids from
        ''' −32768 to 32767 can be passed through this overload.
        ''' </summary>
        Public Function GetProjectVariable(ByVal Id As Integer) As CLS_ProjectVariableInfo
            Return Me.m_ProjectVariableDAL.GetProjectVariable(CType(Id, Int16))
        End Function

        Public Function GetAllProjectVariables() As List(Of CLS_ProjectVariableInfo)
            Return Me.m_ProjectVariableDAL.GetAllProjectVariables()
        End Function

        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Only checks for Nothing, so an empty string passes. The checks run in order and the
        ''' first missing value throws with its own message. Example: a variable missing both
        ''' ProgramName and VariableName reports only the program-name error.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal ProjectVariableInfo As CLS_ProjectVariableInfo) As Boolean
            If ProjectVariableInfo Is Nothing Then Throw New Exception("No hay una variable definida")
            If ProjectVariableInfo.ProgramName Is Nothing Then Throw New Exception("No se ha definido el programa de la variable")
            If ProjectVariableInfo.SectionName Is Nothing Then Throw New Exception("No se ha definido el libro de códigos de la variable")
            If ProjectVariableInfo.VariableType Is Nothing Then Throw New Exception("No se ha definido el tipo de la variable")
            If ProjectVariableInfo.VariableName Is Nothing Then Throw New Exception("No se ha definido el nombre de la variable")

            Return True
        End Function

        ''' <summary>
        ''' Returns the id from Insert when Id is 0. After an update it returns the Id if the update
        ''' reports rows affected, or −1 if it reports zero. Example: Id 7 with update result 1
        ''' returns 7; result 0 returns −1.
        ''' </summary>
        Public Function Save(ByVal ProjectVariableInfo As CLS_ProjectVariableInfo) As Int16
            Try
                Dim IsValid As Boolean = ConfigurationIsValid(ProjectVariableInfo)
                If IsValid Then
                    Dim ExecuteInsert As Boolean = ProjectVariableInfo.Id = 0
                    If ExecuteInsert Then
                        Dim Insert = Me.m_ProjectVariableDAL.Insert(ProjectVariableInfo)
                        Return Insert
                    Else
                        Dim Result As Int16 = Me.m_ProjectVariableDAL.Update(ProjectVariableInfo)
                        If Result > 0 Then
                            Return ProjectVariableInfo.Id
                        Else
                            Return -1
                        End If
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                ' Any failure, including the validation exceptions, comes back as a new exception
                ' whose message is this prefix, a line break and the original message text.
                Dim msg As String = String.Format("Ocurrió un error al tratar de grabar la variable de proyecto." & vbCrLf & "{0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Takes a Short, matching the Int16 the data layer uses, unlike the Integer-taking lookup.
        ''' </summary>
        Public Function Delete(ByVal Id As Short) As Short
            Return Me.m_ProjectVariableDAL.DeleteProjectVariable(Id)
        End Function

        ''' <summary>
        ''' Finds a variable by the same program, section and variable names that
        ''' ConfigurationIsValid requires.
        ''' </summary>
        Public Function GetProjectVariable(ByVal ProgramName As String, ByVal SectionName As String, ByVal VariableName As String) As CLS_ProjectVariableInfo
            Return Me.m_ProjectVariableDAL.GetProjectVariable(ProgramName, SectionName, VariableName)
        End Function

        ''' <summary>
        ''' Seeds one accounting book's variables, using the code as the section name and the
        ''' current local date for the values.
        ''' </summary>
        Public Function CreateNewAccountingProjectVariables(Code As String) As Integer
            Try
                Dim ProjectVar As New CLS_ProjectVariableInfo()
                'Actualiza el mes del libro contable
                With ProjectVar
                    .ProgramName = STR_ACCOUNTING_PROGRAM_NAME
                    .SectionName = Code
                    .VariableName = STR_CONFIG_MONTHYEAR
                    ' Now.Date.Month gives 1 to 12, so a run in March stores 3.
                    .NumeroValue = Now.Date.Month
                End With
                ' Any failure in this Save propagates to the Catch below, so the year variable and
                ' the alerts update are skipped.
                Me.Save(ProjectVar)
                'Actualiza el año del libro contable
                ProjectVar = New CLS_ProjectVariableInfo()
                With ProjectVar
                    .ProgramName = STR_ACCOUNTING_PROGRAM_NAME
                    .SectionName = Code
                    ' Unlike the month variable, which uses a shared constant, the year variable
                    ' uses a literal name, so a rename has to be made here.
                    .VariableName = "CONFIG_YEAR"
                    .NumeroValue = Now.Date.Year
                End With
                Me.Save(ProjectVar)
                ' PROCESANALISTA_MES
                Dim For_AlertasConfigBAL As New CLS_AlertasConfigBAL()
                ' Appends the code to the alert key, so code A1 gives PROCESANALISIS_MES_A1. This
                ' runs only if both saves returned without throwing.
                For_AlertasConfigBAL.UpdateProcessMonth(String.Format("PROCESANALISIS_MES_{0}", Code), STR_ACCOUNTING_PROGRAM_NAME, Code)
            Catch ex As Exception
                ' Rethrows with only the original message text; a Save failure already carries
                ' Save's prefix.
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "4.0.4.5"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' The book registers under SettingHelp rather than a name derived from the class.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "SettingHelp"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Ayuda para cada una de las variables"
            End Get
        End Property

        ''' <summary>
        ''' Id and ProgramName share the first row at Y 5 (X 5 and 150). The other eight fields
        ''' stack at X 5 from Y 25 in steps of 20, so Formula, the eighth, sits at 25 + 20 × 7 =
        ''' 165. Only Id, SectionName and VariableType are mandatory, and VariableType alone is
        ''' read-only. TabIndex goes 0, 2, 4, then rises by 4 up to 32.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim TemplateFieldCollection As CLS_Template_Field_Collection = Nothing
            Try
                Dim Collection = New CLS_Template_Field_Collection()

                ' Only this field sets BaseField; the rest leave it at its default.
                Collection.Add(New CLS_Template_Fields() With
                               {
                .BaseField = 1, .Coord_X = 5, .Coord_Y = 5, .Description = "Identificador de la variable", .FieldName = "Id", .FieldType = BaseValidationTypes.ENTERO,
                .isMandatory = True, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 0,
                .Width = 100
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                 .Coord_X = 150, .Coord_Y = 5, .Description = "Nombre del programa", .FieldName = "ProgramName", .FieldType = BaseValidationTypes.ENTERO,
                                  .isMandatory = False, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 2,
                                  .Width = 50
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                 .Coord_X = 5, .Coord_Y = 25, .Description = "Encabezado de la sección", .FieldName = "SectionName", .FieldType = BaseValidationTypes.ENTERO,
                 .isMandatory = True, .Length = 100, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 4,
                 .Width = 100
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 45, .Description = "Tipo de dato", .FieldName = "VariableType", .FieldType = BaseValidationTypes.ENTERO,
                .isMandatory = True, .Length = 50, .Letter = String.Empty, .Read_Only = True, .SectionType = "E", .TabIndex = 8
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 65, .Description = "Nombre de la variable", .FieldName = "VariableName", .FieldType = BaseValidationTypes.ENTERO,
                 .isMandatory = False, .Length = 50, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 12,
                 .Width = 112
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 85, .Description = "Nombre a desplegar en el programa", .FieldName = "VariableLabel", .FieldType = BaseValidationTypes.ENTERO,
                .isMandatory = False, .Length = 50, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 16,
                .Width = 112
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 105, .Description = "Descripción ampliada de los datos a capturar", .FieldName = "Descripcion", .FieldType = BaseValidationTypes.CADENA,
                .isMandatory = False, .Length = 1000, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 20
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 125, .Description = "Tipo Booleano", .FieldName = "Boolean", .FieldType = BaseValidationTypes.TEXTO,
                .isMandatory = False, .Length = 50, .Letter = "N", .Read_Only = False, .SectionType = "E", .TabIndex = 24,
                .Width = 112
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 145, .Description = "Grupo para captura", .FieldName = "Agrupacion", .FieldType = BaseValidationTypes.ENTERO_MEDIO,
                .isMandatory = False, .Length = 50, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 28,
                .Width = 200
                               })
                Collection.Add(New CLS_Template_Fields() With
                               {
                .Coord_X = 5, .Coord_Y = 165, .Description = "Fórmula a evaluar", .FieldName = "Formula", .FieldType = BaseValidationTypes.CADENA,
                .isMandatory = False, .Length = 255, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 32,
                .Width = 112
                               })

                ' Assigned only after all ten adds succeed, so a failure partway through never
                ' yields a partial collection.
                TemplateFieldCollection = Collection
            Catch ex As Exception
                ' Logs the message to the console, then rethrows so the caller still sees the
                ' failure.
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try
            Return TemplateFieldCollection
        End Function

    End Class
End Namespace
