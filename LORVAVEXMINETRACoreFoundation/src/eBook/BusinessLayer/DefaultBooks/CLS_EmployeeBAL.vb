' Wraps employee records for the book named by BookName: lookups, the existence check and saves
' pass straight to one data-access object, whose connection string this class exposes, and Save
' chooses insert or update from the record's Id. GetEmployeeBookStructure builds an inactive book
' definition whose template takes its fields from the shared EmployeeFieldCollection, which lays
' out the form fields in one column and then passes them with several lists of column names
' through CLS_SinfCatalogBook.AddFields. GetOrCreateDefaultIntegrador and GetOrCreateDefaultSubset
' find configuration records by fixed codes and create and save them when missing; the integrador
' path calls the subset path and saves a link between the two. Save, the structure build and the
' field generation catch any failure, format its message into a resource text, write it to the
' console and rethrow it as a plain Exception.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook.BusinessLayer.DefaultBooks


    ''' <summary>
    ''' Clase de acceso a datos
    ''' </summary>
    Public Class CLS_EmployeeBAL : Inherits CLS_DefaultBooks.CLS_BaseDefaultBook

        ''' <summary>
        ''' The single name for this book: it fills the book's name, description and header table
        ''' name in GetEmployeeBookStructure and the template description, and both GetOrCreate
        ''' methods pass it to CLS_Book.GetId, so changing it changes which stored book those
        ''' lookups find.
        ''' </summary>
        Public Const BookName As String = "eEmployee"

        ''' <summary>
        ''' Objeto para accesar al modelo de datos
        ''' </summary>
        Private oDal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_EmployeeDAL

        ''' <summary>
        ''' Identificador del integrador de tarifas por defecto
        ''' </summary>
        Public Const m_DefaultIntegradorCode As String = "eIntegradorEmployee"
        ''' <summary>
        ''' Identificador del subconjunto de datos por defecto
        ''' </summary>
        Public Const m_DefaultSubsetCode As String = "eSubconjuntoEmployee"

        ''' <summary>
        ''' Version de la planillas actual
        ''' </summary>
        Public Const TemplateVersion As String = "4.5.1.6"

        ''' <summary>
        ''' Returns the BookName constant, so code that only holds the base class sees the same name
        ''' the rest of this class uses.
        ''' </summary>
        Public Overrides ReadOnly Property Book_Name() As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>
        ''' Keeps no value of its own. Get and Set read and write the property on oDal, so every
        ''' lookup and save of this instance shares whatever connection string was last set here.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return oDal.ConnectionString
            End Get
            Set(ByVal value As String)
                oDal.ConnectionString = value
            End Set
        End Property


        ''' <summary>
        ''' Overrides the base method with an empty Try block, so a call on this book performs no
        ''' field checks and returns at once.
        ''' </summary>
        Public Overrides Sub VerifyHelpinFields()
            Try
            Catch Ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Finds one employee by numeric Id and returns exactly what the data layer returns, with
        ''' no wrapping or error handling here.
        ''' </summary>
        Public Function GetEmployee(ByVal Id As Long) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo
            Return oDal.GetEmployee(Id)
        End Function

        ''' <summary>
        ''' Overload by RFC. The argument's type picks the overload: a Long goes to the Id lookup
        ''' above, a String comes here.
        ''' </summary>
        Public Function GetEmployee(ByVal RFC As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo
            Return oDal.GetEmployee(RFC)
        End Function

        ''' <summary>
        ''' Needs its own name because it also takes a single String, and a third GetEmployee
        ''' overload with that signature would clash with the RFC one.
        ''' </summary>
        Public Function GetEmployeeByNumEmpleado(ByVal NumEmpleado As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo
            Return oDal.GetEmployeeByNumEmpleado(NumEmpleado)
        End Function

        ''' <summary>
        ''' Existence check by RFC, passed to the data layer with no checking or exception handling
        ''' in between.
        ''' </summary>
        Public Function EmployeeExists(ByVal RFC As String) As Boolean
            Return oDal.EmployeeExists(RFC)
        End Function

        ''' <summary>
        ''' Returns the Integer result of Insert or Update on the data layer. A Nothing argument is
        ''' refused, and every failure leaves through the Catch below.
        ''' </summary>
        Public Function Save(ByVal Employee As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo) As Integer
            Try
                If Employee IsNot Nothing Then
                    ' An Id of zero marks a record that has never been stored. Example: Id 0 goes
                    ' to Insert, while Id 42, or any negative Id, goes to Update.
                    If Employee.Id = 0 Then
                        Return oDal.Insert(Employee)
                    Else
                        Return oDal.Update(Employee)
                    End If

                Else
                    ' Thrown inside the Try, so the Catch below handles it too: the caller gets
                    ' NE_SAVE_EMPLOYEE with this not-specified message formatted into it, not this
                    ' message alone.
                    Throw New Exception(My.Resources.NE_SAVE_EMPLOYEE_NOT_SPECIFIED)
                End If
            Catch Ex As Exception
                ' Errors from Insert and Update land here as well. Only the original message is
                ' kept: the new Exception carries no inner exception, so the original type and
                ' stack trace are lost, and the text is also written to standard output.
                Dim Msg = String.Format(My.Resources.NE_SAVE_EMPLOYEE, Ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Obtener estructura de libro para nominas
        ''' </summary>
        Public Function GetEmployeeBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Errors while building the book, the template or the field list are caught at the end
            ' of this method and wrapped in the same way as in Save.
            Try

                ' A fresh book starts with initial and current folio both at 1 and status
                ' Inactive. LastUser takes the login held in the global gUsuario at the moment of
                ' the call.
                Dim BookInfo = New CLS_BookInfo With _
                    { _
                        .ActualFolio = 1, _
                        .InitialFolio = 1, _
                        .LastUser = gUsuario.Login, _
                        .Name = BookName, _
                        .Description = BookName, _
                        .HeaderTableName = BookName, _
                        .Status = CLS_BookInfo.eStatus.Inactive _
                    }

                ' Fields is filled by calling EmployeeFieldCollection, so each call builds a new
                ' field list. Version takes TemplateVersion, which lets stored templates be
                ' matched to this layout.
                Dim NewTemplate = New CLS_Template
                With NewTemplate
                    .Description = BookName
                    .Fields = EmployeeFieldCollection()
                    .Version = TemplateVersion
                End With

                ' Combines the caller's assembly name, the book info, an empty string and the
                ' template into the structure that is returned.
                Dim oStr = New CLS_BookStructure(AssemblyName, BookInfo, "", NewTemplate)
                Return oStr
            Catch Ex As Exception
                ' Formats the caught message into NE_GET_EMPLOYEE_BOOK_STRUCTURE, writes it to the
                ' console and rethrows it with no inner exception.
                Dim Msg As String = String.Format(My.Resources.NE_GET_EMPLOYEE_BOOK_STRUCTURE, Ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Genera la coleccion de campos especifica para la plantilla de nomina
        ''' </summary>
        Public Shared Function EmployeeFieldCollection() As CLS_Template_Field_Collection

            ' Form fields are added in screen order and then handed, with four arrays of column
            ' names, to CLS_SinfCatalogBook.AddFields. The method returns AddFields' result, not
            ' Collection directly, and any failure becomes one wrapped exception.
            Try
                Dim Collection As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                ' Each block below follows the same pattern: a new field object is created, filled
                ' in a With block, then added. Reusing the Field variable is harmless, because
                ' each Add receives a different object.
                Field = New CLS_Template_Fields
                With Field
                    ' Every field here has BaseField 0 and Coord_X 0, so the form is a single
                    ' column. Coord_Y places each field 20 units below the one before.
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RAZON_SOCIAL_PATRON
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RAZON_SOCIAL_PATRON
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    ' Length and Width are set independently: this field allows 20 characters at
                    ' width 112, while the next allows 300 at width 437.
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    ' Every field in this collection uses section type "E".
                    .SectionType = "E"
                    ' This is the only field given a SpecialValidation expression; every other
                    ' field leaves it unset.
                    .SpecialValidation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM_EXPR
                    .TabIndex = 0
                    ' Width is 112 or 437 throughout the list, and 112 is used for the short
                    ' fields.
                    .Width = 112
                    .Hide = False
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    ' Second row: Coord_Y 20 is one 20-unit step below the first field at 0.
                    .Coord_Y = 20
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RFC_PATRON
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RFC_PATRON
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 437
                    .Hide = False
                End With
                Collection.Add(Field)

                'CURP
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP
                    ' Documentation is set from this field onward; the two fields above give only
                    ' Description and FieldName.
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' CURP and the employee-number field below both have TabIndex 4, as the first
                    ' two fields both have 0.
                    .TabIndex = 4
                    .Width = 437
                End With
                Collection.Add(Field)

                'Numero de empleado
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_ID
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_ID
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_ID
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                    .Width = 112
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_NAME
                    ' Documentation uses a separate resource here, not the one used for
                    ' Description and FieldName.
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP_EMP_NAME_DOC
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_NAME
                    ' This is the only field typed with the TYPE_ALFANUMNUM resource; the other
                    ' text fields use TYPE_ALFANUM.
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUMNUM
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' From here TabIndex grows by 4 for each field, ending at 112 on the last form
                    ' field.
                    .TabIndex = 8
                    .Width = 112
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_1
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_1
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_1
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_2
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_2
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_2
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                    .Width = 437
                End With
                Collection.Add(Field)

                'Socio
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 140
                    ' Description, Documentation and FieldName here come from an FE_ resource, not
                    ' from the NE_ resources used by most fields.
                    .Description = My.Resources.FE_GEN_TEMPLATE_FIELDS_ISSTOCKOWNER_DESCR
                    .Documentation = My.Resources.FE_GEN_TEMPLATE_FIELDS_ISSTOCKOWNER_DESCR
                    .FieldName = My.Resources.FE_GEN_TEMPLATE_FIELDS_ISSTOCKOWNER_DESCR
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    ' The seven fields above are mandatory; from this one to the end of the list,
                    ' every field is optional.
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 160
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TFF
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TFF
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TFF
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 180
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TT
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TT
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TT
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                    .Width = 437
                End With
                Collection.Add(Field)

                'banco
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 32
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 220
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BRANCH_DEPOSIT
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BRANCH_DEPOSIT
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BRANCH_DEPOSIT
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 240
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK_ACCOUNT
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK_ACCOUNT
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK_ACCOUNT
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 437
                End With
                Collection.Add(Field)

                'Periodicidad de pago
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    ' Coord_Y jumps from 240 to 280 here, one 40-unit step, so no field sits at
                    ' 260. Later positions are counted from 280: for example, the next field is at
                    ' 300.
                    .Coord_Y = 280
                    .Description = My.Resources.NE_EMP_TEMPLATE_FIELDS_DESCR_PAYMENT
                    .Documentation = My.Resources.NE_EMP_TEMPLATE_FIELDS_DESCR_PAYMENT
                    .FieldName = My.Resources.NE_EMP_TEMPLATE_FIELDS_DESCR_PAYMENT
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 44
                    .Width = 437
                End With
                Collection.Add(Field)

                'Salario diario integrado
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 300
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SDI
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SDI
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SDI
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 48
                    .Width = 437
                End With
                Collection.Add(Field)

                'Salario diario
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SD
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SD
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SD
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 52
                    .Width = 437
                End With
                Collection.Add(Field)

                'Fecha alta
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 340
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CONTR_DATE
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CONTR_DATE
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CONTR_DATE
                    ' The type for this date field comes from an FE_ reception-date resource,
                    ' while the two date fields below use
                    ' NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_DATE.
                    .FieldType = My.Resources.FE_TEMPLATE_FIELDS_TYPE_RECEPTION_DATE
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 56
                    .Width = 437
                End With
                Collection.Add(Field)

                'Fecha baja
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 360
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PROM_DATE
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PROM_DATE
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PROM_DATE
                    ' This field and the next share the NE_ date type resource and the
                    ' 300-character length.
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_DATE
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 380
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_OUTCOME_DATE
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_OUTCOME_DATE
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_OUTCOME_DATE
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_DATE
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 64
                    .Width = 437
                End With
                Collection.Add(Field)

                'Seguro social
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 400
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SOC_SECURITY
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SOC_SECURITY
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SOC_SECURITY
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 68
                    .Width = 437
                End With
                Collection.Add(Field)

                'Tipo de jornada
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 420
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_TIME_JOURNEY
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_TIME_JOURNEY
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_TIME_JOURNEY
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 72
                    .Width = 437
                End With
                Collection.Add(Field)

                'Lugar de expedicion

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 440
                    ' Description, Documentation and FieldName for this field come from an SE_
                    ' resource.
                    .Description = My.Resources.SE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGION
                    .Documentation = My.Resources.SE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGION
                    .FieldName = My.Resources.SE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGION
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 76
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 460
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGIS_LOC
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGIS_LOC
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGIS_LOC
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 480
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ENTIDAD_FEDERATIVA
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ENTIDAD_FEDERATIVA
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ENTIDAD_FEDERATIVA
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 84
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 500
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PAIS
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PAIS
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PAIS
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 88
                    .Width = 437
                End With
                Collection.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 520
                    ' The only field in the list with a DefaultValue, set to 0. It is optional, so
                    ' a record without a value can fall back on this default.
                    .DefaultValue = 0
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO_DOCS
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO
                    ' Typed with the SMALLINT resource, with Length 5 and the narrow width of 112
                    ' used for short fields.
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_SMALLINT
                    .isMandatory = False
                    .Length = 5
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 92
                    .Width = 112
                End With
                Collection.Add(Field)


                '¿Segundo sueldo?
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 540
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_DOB_GEN
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_DOB_GEN
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_DOB_GEN
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    ' From this field to the end, every field uses Length 20 and width 112.
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 96
                    .Width = 112
                End With
                Collection.Add(Field)


                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 560
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_JOB_GEN
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_JOB_GEN
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_JOB_GEN
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 100
                    .Width = 112
                End With
                Collection.Add(Field)

                'tipo de colocacion
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 580
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PLACE_TYPE
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PLACE_TYPE
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PLACE_TYPE
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 104
                    .Width = 112
                End With
                Collection.Add(Field)

                'código postal
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 600
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ZIP_CODE
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ZIP_CODE
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ZIP_CODE
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 108
                    .Width = 112
                End With
                Collection.Add(Field)

                'actividad principal
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 620
                    .Description = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_MAIN_ACT
                    .Documentation = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_MAIN_ACT
                    .FieldName = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_MAIN_ACT
                    .FieldType = My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 112
                    .Width = 112
                End With
                Collection.Add(Field)

                ' Below the form's fields, the columns CLS_EmployeeDAL writes and reads.
                Return InternalBooks.CLS_SinfCatalogBook.AddFields(Collection,
                    New String() {"AGRUPADOR_SAT", "ANTIGUEDAD", "BANCO", "CLAVE_CENTROC", "CLAVE_DEPARTAMENTO", "CLAVE_EMPRESA", "CLAVE_ENT_FED", "CLAVE_PUESTO",
                                  "CLAVE_SUCURSAL", "CUENTA_BANCARIA", "DEPARTAMENTO", "METODO_PAGO", "NOMBRE", "NUMERO_CURP", "NUMERO_RFC", "NUMERO_RFC_EMPRESA",
                                  "NUMERO_SEG_SOCIAL", "NUMERO_TRABAJADOR", "PERIODICIDAD_PAGO", "PUESTO", "RAZON_SOCIAL", "REGISTRO_PATRONAL", "RIESGO_PUESTO",
                                  "SINDICALIZADO", "TIPO_CONTRATO", "TIPO_JORNADA", "TIPO_REGIMEN"},
                    New String() {"ESTATUS_EMPLEADO"},
                    New String() {"FECHA_INICIO_REL_LAB"},
                    New String() {"SALARIO_BASE_COT_APOR", "SALARIO_DIARIO_INTEGRADO"})

            Catch Ex As Exception
                ' Any failure while building fields or inside AddFields is formatted into
                ' NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_ERR, written to the console and rethrown without
                ' the original exception attached.
                Dim Msg As String = String.Format(My.Resources.NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_ERR, Ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' Obtener el objeto de configuracion del integrador para obtener información para la configuracion de proceso de adaptaciones de información
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo

            ' Creates a new configuration business object on each call and looks up the integrador
            ' by the fixed code m_DefaultIntegradorCode.
            Dim oBal = New BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            Dim Integrador = oBal.GetEntityObject(m_DefaultIntegradorCode)
            ' A found record is used only if its Id is positive. It is then returned as it is, and
            ' its subset link is not checked.
            If Integrador IsNot Nothing AndAlso Integrador.Id > 0 Then
                Return Integrador
            Else
                Dim oBook As New CLS_Book
                ' The book's Id is looked up by BookName on each call. This method creates records
                ' only when that lookup returns a positive Id.
                Dim BookId As Integer = oBook.GetId(BookName)
                ' When the book Id is zero or less, nothing is created or saved. The method then
                ' returns what the lookup gave, which may be Nothing or a record whose Id is not
                ' positive.
                If BookId > 0 Then

                    ' ScheduleId below takes the Id of this schedule object, which is created here
                    ' and not saved by this method.
                    Dim NewSchedule = New EntityObjects.InternalBooks.CLS_ScheduleConfigInfo
                    ' A record found with a non-positive Id is kept and its fields overwritten; a
                    ' new object is built only when the lookup returned Nothing.
                    If Integrador Is Nothing Then Integrador = New EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
                    With Integrador
                        .BookId = BookId
                        .Clave = m_DefaultIntegradorCode
                        .Descripcion = My.Resources.SE_GEN_EMPLOYEE_INTEGRADOR_DESCR
                        .Nombre = My.Resources.SE_GEN_DEFAULT_INTEGRADORES_NAME
                        .ScheduleId = NewSchedule.Id
                        .UsarAgenda = True
                    End With

                    ' The integrador is saved before the link is made, because the link below
                    ' needs the Id that Save returns.
                    Integrador.Id = oBal.Save(Integrador)

                    'Subconjunto
                    Dim oSubconj = GetOrCreateDefaultSubset()
                    ' The subset comes from GetOrCreateDefaultSubset, so it may be created at this
                    ' point. The link pairs the two Ids; for example, an integrador saved as 7 and
                    ' a subset with Id 3 give IntegradorId 7 and SubconjuntoId 3, with the
                    ' subset's Title as its name.
                    Dim SubconjIntegr As New BusinessLayer.InternalBooks.CLS_SubConjuntosIntegradorBAL
                    Dim NewSubcjIntg As New EntityObjects.InternalBooks.CLS_SubConjuntosIntegradorInfo With {.IntegradorId = Integrador.Id, _
                              .SubconjuntoId = oSubconj.Id, .SubconjuntoName = oSubconj.Title}
                    SubconjIntegr.Save(NewSubcjIntg)

                End If

                ' Returns the saved integrador, or the unchanged lookup result when the book was
                ' not found.
                Return Integrador
            End If

        End Function
        ''' <summary>
        ''' Returns the subset stored under m_DefaultSubsetCode, creating and saving it when the
        ''' lookup returns Nothing. Unlike the integrador path, the Id of a found subset is not
        ''' checked.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim oBal = New BusinessLayer.InternalBooks.CLS_SubSet
            Dim InstanceSubset = oBal.GetSubSetConfiguration(m_DefaultSubsetCode)
            ' Only Nothing triggers creation, so a found subset is returned with its stored
            ' settings and is never updated here.
            If InstanceSubset Is Nothing Then
                InstanceSubset = New EntityObjects.InternalBooks.CLS_SubsetInfo
                ' The new subset does not allow delete, edit or new records.
                InstanceSubset.AllowDelete = False
                InstanceSubset.AllowEdit = False
                InstanceSubset.AllowNew = False
                InstanceSubset.Code = m_DefaultSubsetCode 'Identificador del subconjunto
                InstanceSubset.Title = My.Resources.SE_GEN_EMPLOYEE_SUBCONJUNTO_TITLE 'Titulo del subconjunto
                InstanceSubset.SourceType = EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Custom
                ' SourceId is the Id of the book named BookName. This method does not check it, so
                ' it is stored even when the lookup returns zero or less.
                InstanceSubset.SourceId = New CLS_Book().GetId(BookName)
                InstanceSubset.DisplayEmailButton = False
                ' Of the three buttons, only Excel is shown; email and preview stay hidden.
                InstanceSubset.DisplayExcelButton = True
                InstanceSubset.DisplayPreviewButton = False
                ' Save's return becomes the subset's Id, which GetOrCreateDefaultIntegrador then
                ' uses in its link record.
                InstanceSubset.Id = oBal.Save(InstanceSubset)
            End If

            ' Returns either the subset that was found or the one just created and saved.
            Return InstanceSubset

        End Function
    End Class
End Namespace
