' Makes the integrator configuration book available as an internal book. Through IInternalBook it
' reports its name, description, version and fixed-table flag, and GetTemplateFieldStruct
' describes the form fields of a configuration record. Saves, lookups by Id or Code, and reports
' are all passed straight to one CLS_IntegradorConfigDAL held by each instance, so the connection
' string given through ConnectionString is the one every one of them uses. Save is the only data
' method with logic of its own: it picks insert or update from the entity's Id and wraps any
' failure in a new exception that carries the class message prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegradorConfigBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Public constants, so callers can read the book name and description without an instance.
        ''' BookName and BookDescription below return these same values through the interface.
        ''' </summary>
        Public Const m_BookName = "iIntegradorConfig"
        Public Const m_BookDescription = "Configuracion de Integrador"
        ''' <summary>
        ''' Created with each BAL instance and never reassigned. Every data method and the
        ''' ConnectionString property forward to this one object, so a connection string set here is
        ''' the one every later save, lookup and report runs with.
        ''' </summary>
        Private m_BookDAL As CLS_IntegradorConfigDAL = New CLS_IntegradorConfigDAL
        Public Const ProgramName = "Integrador"
        Public Const PrincipalSectionName = "IntegradorPrincipal"
        Public Const DetalleSectionName = "IntegradorDetalle"
        ''' <summary>
        ''' FixedHeaderTable returns this constant, so every instance of this book reports True.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Keeps no value of its own. Both the getter and the setter go straight to m_BookDAL, so
        ''' the setting lives in the DAL and is read back from it.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_BookDAL.ConnectionString
            End Get
            Set(value As String)
                m_BookDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed by the constant above, so the name is the same for every instance and cannot be
        ''' changed at run time.
        ''' </summary>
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

        ''' <summary>
        ''' Saves one configuration record. An Id of 0 marks a new record: it is inserted and Save
        ''' returns whatever Insert returns. Any other Id, negative ones included, is taken as an
        ''' existing record: it is updated, and Save returns the entity's own Id whatever Update
        ''' reports. Example: an entity with Id 0 goes to Insert; one with Id 7 goes to Update, and
        ''' Save returns 7.
        ''' </summary>
        Public Function Save(ByVal IntegradorConfigInfo As eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo) As Integer
            Try
                ' The null check comes first because both branches below read the entity's Id.
                If Not IntegradorConfigInfo Is Nothing Then
                    If IntegradorConfigInfo.Id = 0 Then
                        Return m_BookDAL.Insert(IntegradorConfigInfo)
                    Else
                        m_BookDAL.Update(IntegradorConfigInfo)
                        Return IntegradorConfigInfo.Id
                    End If
                Else
                    ' This throw sits inside the Try, so a null entity also passes through the
                    ' Catch below. It reaches the caller with the class prefix in front of this
                    ' message.
                    Throw New Exception(ERR_DEBE_PASAR_UN_OBJETO_NO_NULO)
                End If
            Catch ex As Exception
                ' Every failure, whether from the null check or the DAL, is rethrown as a plain
                ' Exception whose message is MSG_CLASE, a slash and the original message. The
                ' original exception is not attached as an inner exception, so callers can only
                ' tell failures apart by their text.
                Dim sMsg As String = String.Format(MSG_CLASE + "/{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

        End Function

        ''' <summary>
        ''' There are two overloads: an Integer argument looks up by Id and a String looks up by
        ''' Code. The compiler chooses by the declared argument type, so a numeric code held in a
        ''' String still goes to the Code lookup. Neither overload adds a null check or error
        ''' handling, so DAL results and exceptions pass through unchanged.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            Return m_BookDAL.GetEntityObject(Id)
        End Function

        Public Function GetEntityObject(ByVal Code As String) As eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            Return m_BookDAL.GetEntityObject(Code)
        End Function

        ''' <summary>
        ''' Returns whatever Id the DAL resolves for the code. What an unknown code yields is
        ''' decided there, not here.
        ''' </summary>
        Public Function GetId(ByVal Code As String) As Integer
            Return m_BookDAL.GetId(Code)
        End Function

        ''' <summary>
        ''' The report methods hand back the DAL's DataTable as is. GetViewTableIntegradorBook
        ''' passes the integrator book Id through unchanged, and the other two take no filter.
        ''' </summary>
        Public Function GetSimpleReport() As System.Data.DataTable
            Return m_BookDAL.GetSimpleReport
        End Function
        Public Function GetViewTableIntegradorBook(ByVal IntegradorBookId As Integer) As DataTable
            Return m_BookDAL.GetViewTableIntegradorBook(IntegradorBookId)
        End Function

        Public Function GetSimpleIntegradorActualizarProyectobyBiblioteca() As DataTable

            Return m_BookDAL.GetSimpleIntegradorActualizarProyectobyBiblioteca()

        End Function

        ''' <summary>
        ''' m_Version is not declared in this class, so it is reached through the CLS_InternalBook
        ''' base or an imported module. This property returns it unchanged.
        ''' </summary>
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
        ''' Describes the configuration form as an ordered list of field descriptors. Each block
        ''' creates a new CLS_Template_Fields, sets its layout, type and rules, and adds it, so the
        ''' order of the blocks is the order of the collection. All fields sit at Coord_X 5 on the
        ''' General tab, and TabIndex rises with each field from 5 to 90. Only Codigo and Nombre are
        ''' mandatory.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Try
                Dim mResult As New CLS_Template_Field_Collection
                Dim Field As CLS_Template_Fields

                ' Codigo is the only field bound to Id_Base_Codigo. Unlike the fields after it, it
                ' leaves Width unset.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Codigo
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Codigo"
                    .Documentation = "Calve de identificacion para la configuración del integrador."
                    .FieldName = "Codigo"
                    .FieldType = OGUIType.Text
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 5
                End With
                mResult.Add(Field)

                ' Nombre and Descripcion are both bound to Id_Base_Detalle. They differ in Length
                ' (50 against 500), and only Nombre is mandatory.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Detalle
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Nombre"
                    .Documentation = "Nombre Informativo de la configuración del integrador."
                    .FieldName = "Nombre"
                    .FieldType = OGUIType.Text
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 10
                    .Width = 300
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Detalle
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Descripcion"
                    .Documentation = "Descripción informativa del integrador."
                    .FieldName = "Descripcion"
                    .FieldType = OGUIType.Text
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 15
                    .Width = 300
                End With
                mResult.Add(Field)

                ' No field from here on sets BaseField. TypeState is an editable list marked with
                ' the list letter. Its DefaultValue is the NotSet member of OGUITypeState
                ' converted to Integer, so the default is held as a number rather than as the
                ' enum.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Tipo Estado"
                    .Documentation = "Indica si el integrador está activo o no..."
                    .FieldName = "TypeState"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = CLS_Template_Fields.Const_Letter_List
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 20
                    .Width = 112
                    .DefaultValue = CType(OGUITypeState.NotSet, Integer)
                End With
                mResult.Add(Field)

                ' Estado is a list like TypeState, but it is read-only and carries the autonumber
                ' letter instead of the list letter.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Estado"
                    .Documentation = "A partir de este estado podremos cargar los archivos posteriormente."
                    .FieldName = "Estado"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = CLS_Template_Fields.Const_Letter_Autonumber
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 25
                    .Width = 112
                End With
                mResult.Add(Field)

                ' Codigo_de_Interface and every field after it are read-only and leave Letter
                ' empty, so the form shows their values without letting the user edit them.
                ' Coord_Y stops rising here: this field and the ones after it share row 125, until
                ' NumeroTotalRepeticiones at 145.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Codigo_de_Interface"
                    .Documentation = "Determina el codigo de Interface del Integrador"
                    .FieldName = "Codigo_de_Interface"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 30
                    .Width = 112
                End With
                mResult.Add(Field)

                ' Biblioteca_eBook keeps the same shape as Codigo_de_Interface: a read-only list,
                ' Length 50 and Width 112. Only its name and TabIndex (35) differ.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Biblioteca_eBook"
                    .Documentation = "Determina el codigo del Proyecto cargado en la base de datos eBook."
                    .FieldName = "Biblioteca_eBook"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 35
                    .Width = 112
                End With
                mResult.Add(Field)

                ' TemplateRecord is one of only two fields typed Autoincrement. The other is
                ' NumeroTotalRepeticiones, and every remaining read-only field is a List.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecord"
                    .Documentation = "Determina el código del registro de las plantillas encadenadas"
                    .FieldName = "TemplateRecord"
                    .FieldType = OGUIType.Autoincrement
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 40
                    .Width = 112
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordDescription"
                    .Documentation = ""
                    .FieldName = "TemplateRecordDescription"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 45
                    .Width = 112
                End With
                mResult.Add(Field)

                ' The TemplateRecord* fields from here to TemplateRecordObjectTabNumber are the
                ' same read-only list shape. Each one differs only in name, documentation and a
                ' TabIndex 5 higher than the one before it.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordHoraFin"
                    .Documentation = "Determina la hora en la que finaliza la carga de los datos  en eBook."
                    .FieldName = "TemplateRecordHoraFin"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 50
                    .Width = 112
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordHoraInicio"
                    .Documentation = "Determina la hora en la que comienza la carga de datos en eBOok."
                    .FieldName = "TemplateRecordHoraInicio"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 55
                    .Width = 112
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordFechaRegistro"
                    .Documentation = "Determina la fecha en que se registro el registro de la configuración."
                    .FieldName = "TemplateRecordFechaRegistro"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 60
                    .Width = 112

                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordFechaCarga"
                    .Documentation = "Determina la fecha de carga en eBook."
                    .FieldName = "TemplateRecordFechaCarga"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 65
                    .Width = 112

                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordNumeroRegistros"
                    .Documentation = "Determina el numero de registros que se cargan en eBOOK."
                    .FieldName = "TemplateRecordNumeroRegistros"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 70
                    .Width = 112

                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordObjectFieldNumber"
                    .Documentation = "Determina el numero de campos que se cargan en eBook."
                    .FieldName = "TemplateRecordObjectFieldNumber"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 75
                    .Width = 112

                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "TemplateRecordObjectTabNumber"
                    .Documentation = "Determina el numero de Pestañas que se cargan en eBook."
                    .FieldName = "TemplateRecordObjectTabNumber"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    ' TabIndex 77 is below FechaUltimaActualizacionAPI's 80, so this field still
                    ' comes before it in tab order even though it breaks the step of 5.
                    .TabIndex = 77
                    .Width = 112
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "FechaUltimaActualizacionAPI"
                    .Documentation = "Determina la fecha de última actualización de bases de datos por la API."
                    .FieldName = "FechaUltimaActualizacionAPI"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 80
                    .Width = 112
                End With
                mResult.Add(Field)

                ' NumeroRepeticiones is a read-only list like the fields before it. The related
                ' total below uses the Autoincrement type instead.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "NumeroRepeticiones"
                    .Documentation = "Determina el número de repeticiones que se debe ejecutar el integrador de forma continua."
                    .FieldName = "NumeroRepeticiones"
                    .FieldType = OGUIType.List
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 85
                    .Width = 112
                End With
                mResult.Add(Field)

                ' NumeroTotalRepeticiones is the last field and the only one at Coord_Y 145. It
                ' takes TabIndex 90, the highest in the form.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "NumeroTotalRepeticiones"
                    .Documentation = "Número total de ejecución del integrador."
                    .FieldName = "NumeroTotalRepeticiones"
                    .FieldType = OGUIType.Autoincrement
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = OGUITabType.General
                    .TabIndex = 90
                    .Width = 112
                End With
                mResult.Add(Field)

                ' A new collection and new descriptors are built on every call, so changes a
                ' caller makes to the result do not carry over to the next call.
                Return mResult

            Catch ex As Exception
                ' Logs the message with the Integrador Configuracion prefix, joined to it with no
                ' separator, and rethrows the same exception object. Unlike Save, this means the
                ' caller gets the original exception type.
                Console.WriteLine(String.Format("Integrador Configuracion{0}", ex.Message))
                Throw ex
            End Try
        End Function

    End Class
End Namespace
