' Makes the integrator tab book available as an internal book; it holds the tabs that belong to an
' integrator configuration. Name, description, version and the fixed-table flag are reported
' through IInternalBook. Lookups, saves, searches and reports all go to one
' CLS_IntegradorPestanasDAL held by each instance, and that DAL also holds the connection string
' set through ConnectionString. Save picks insert or update from the entity's Id and wraps
' failures with the class message prefix. GetTemplateFieldStruct builds the editable form fields
' itself, then hands the collection to CLS_SinfCatalogBook.AddFields and returns what that call
' produces.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegradorPestanasBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        Public Const m_BookName = "iIntegradorPestanas"
        Public Const m_BookDescription = "Pestañas del Integrador"
        ''' <summary>
        ''' One DAL per instance, never reassigned. Every data method below and ConnectionString
        ''' forward to it, so the connection string set here applies to all of them.
        ''' </summary>
        Private m_BookDAL As CLS_IntegradorPestanasDAL = New CLS_IntegradorPestanasDAL
        Public Const m_FixedTableName As Boolean = True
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
        ''' Stores nothing in this class. The value is read from and written to m_BookDAL directly.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_BookDAL.ConnectionString
            End Get
            Set(value As String)
                m_BookDAL.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
            Return m_BookDAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Passes the integrator Id and tab name through unchanged. The DAL decides how a name is
        ''' matched and what is returned when no tab matches.
        ''' </summary>
        Public Function GetTabId_ByIntregadorIdAndTabName(ByVal idIntegrador As Integer, ByVal PageName As String) As Integer

            Return m_BookDAL.GetTabId_ByIntregadorIdAndTabName(idIntegrador, PageName)

        End Function

        ''' <summary>
        ''' An Id of 0 inserts the tab and any other Id updates it. Unlike the configuration book's
        ''' Save, the update path returns whatever Update returns rather than the entity's Id. So on
        ''' that path the result is not necessarily the tab's Id.
        ''' </summary>
        Public Function Save(ByVal Additional As eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) As Integer
            Try
                If Not Additional Is Nothing Then
                    If Additional.Id = 0 Then
                        Return m_BookDAL.Insert(Additional)
                    Else
                        Return m_BookDAL.Update(Additional)
                    End If
                Else
                    ' This throw sits inside the Try, so a null entity also reaches the caller
                    ' rewrapped, with MSG_CLASE and a slash in front of this message.
                    Throw New Exception(ERR_DEBE_PASAR_UN_OBJETO_NO_NULO)
                End If
            Catch ex As Exception
                ' The rethrown Exception keeps only the message text. The original exception's
                ' type is not carried over and it is not attached as an inner exception.
                Dim sMsg As String = String.Format(MSG_CLASE + "/{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

        End Function

        ''' <summary>
        ''' Passes the sample entity straight through. Which of its properties act as filters is
        ''' decided by the DAL.
        ''' </summary>
        Public Function FindBy(ByVal Additional As eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) As List(Of eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo)
            Return m_BookDAL.FindBy(Additional)
        End Function

        Public Function GetSimpleReport() As DataTable
            Return m_BookDAL.GetSimpleReport
        End Function

        ''' <summary>
        ''' Returns the tab report narrowed to one configuration Id, which is passed through as is.
        ''' </summary>
        Public Function GetSimpleReportByIdConfig(ByVal idConfig As Integer) As DataTable
            Return m_BookDAL.GetSimpleReportByIdConfig(idConfig)
        End Function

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
        ''' Builds the tab form. Each block adds one new descriptor in order, all at Coord_X 5 on
        ''' the General tab. Coord_Y steps by 20 from 5 to 165, and TabIndex steps by 5 from 0 to
        ''' 40. Orden is the only optional field.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Try
                Dim mResult As New CLS_Template_Field_Collection
                Dim Field As CLS_Template_Fields

                ' The field shown as Integrador is stored under FieldName Estado. It is bound to
                ' Id_Base_Codigo and is a list with the list letter.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Codigo
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Integrador"
                    .Documentation = "Permite ubicar la configuración del integrador."
                    .FieldName = "Estado"
                    .FieldType = OGUIType.List
                    .isMandatory = True
                    .Length = 50
                    .Letter = CLS_Template_Fields.Const_Letter_List
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 0
                End With
                mResult.Add(Field)

                ' NombrePestana is bound to Id_Base_Detalle and, like the field above, is
                ' mandatory text with no Width.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Detalle
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Pestaña"
                    .Documentation = "Nombre de la pestaña disponible en la tabla."
                    .FieldName = "NombrePestana"
                    .FieldType = OGUIType.Text
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 5
                End With
                mResult.Add(Field)

                ' Orden sets BaseField to 0 explicitly. It is the only optional field, with Length
                ' 500 and Width 300.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = 0
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Orden"
                    .Documentation = "Orden de carga de pestañas"
                    .FieldName = "Orden"
                    .FieldType = OGUIType.Text
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 10
                    .Width = 300
                End With
                mResult.Add(Field)

                ' PlantillaPadre is the only field bound to Id_Base_Padre.
                Field = New CLS_Template_Fields
                With Field
                    .BaseField = CLS_Template_Fields.Id_Base_Padre
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Plantilla Padre"
                    .Documentation = "Plantilla Desde donde se llenarán los datos."
                    .FieldName = "PlantillaPadre"
                    .FieldType = OGUIType.Text
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 15
                End With
                mResult.Add(Field)

                ' PlantillaPadreInstancia is a mandatory list that carries the autonumber letter.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Plantilla Padre Instancias"
                    .Documentation = "Número de la instancia dentro de la configuracion de catalogo que se desea recuperar."
                    .FieldName = "PlantillaPadreInstancia"
                    .FieldType = OGUIType.List
                    .isMandatory = True
                    .Length = 50
                    .Letter = CLS_Template_Fields.Const_Letter_Autonumber
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 20
                End With
                mResult.Add(Field)

                ' TypeCatalogStatus takes its Letter from OGUIAutoNumeric.Integer_4 rather than
                ' from one of the CLS_Template_Fields letter constants.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "TypeCatalogStatus"
                    .Documentation = "Tipo seleccion de configuracion"
                    .FieldName = "TypeCatalogStatus"
                    .FieldType = OGUIType.List
                    .isMandatory = True
                    .Length = 50
                    .Letter = OGUIAutoNumeric.Integer_4
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 25
                End With
                mResult.Add(Field)

                ' This switch is stored under FieldName Codigo_de_Interface and, unlike the fields
                ' around it, sets no Letter.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Activar Historia y Detalle"
                    .Documentation = "Si se activa el interructor se puede definir que pestaña contendrá historia y cual panel de detalle"
                    .FieldName = "Codigo_de_Interface"
                    .FieldType = OGUIType.List
                    .isMandatory = True
                    .Length = 50
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 30
                End With
                mResult.Add(Field)

                ' ResumenTabRelatedBy carries the literal letter Resumen rather than a named
                ' constant.
                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Resumen Relacionado por:"
                    .Documentation = "Si se activó el interruptor anterior, se debe definir que relacion entre el campo resumen y la pestaña detalle."
                    .FieldName = "ResumenTabRelatedBy"
                    .FieldType = OGUIType.List
                    .isMandatory = True
                    .Length = 50
                    .Letter = "Resumen"
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 35
                End With
                mResult.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "OrderSummaryBy"
                    .Documentation = "Ordena el contenido de la pestaña resumen de acuerdo a este campo. Debe ser vacio para ser ordenado por la primary key."
                    .FieldName = "OrderSummaryBy"
                    .FieldType = OGUIType.Text
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = OGUITabType.General
                    .TabIndex = 40
                End With
                ' After this Add, mResult holds the nine descriptors built above, in this order,
                ' and that collection is what AddFields receives.
                mResult.Add(Field)

                ' Below them, the columns CLS_IntegradorPestanasDAL writes and reads.
                Return CLS_SinfCatalogBook.AddFields(mResult, New String() {"PageDescription", "PageName", "RelationFieldName", "CampoPadreRelacional"},
                                                     New String() {"Id", "conbook_eb_iIntegradorPestanas", "RelationType", "idConfiguracion", "ViewId", "OrderIndex"})

            Catch ex As Exception
                ' Any failure lands here, including one from AddFields. It is logged with the
                ' IntegradorPestanas prefix joined straight to the message, and the same exception
                ' object is rethrown, so callers see its original type.
                Console.WriteLine(String.Format("IntegradorPestanas{0}", ex.Message))
                Throw ex
            End Try
        End Function
    End Class

End Namespace
