' Business-layer wrapper for the configuration records of OLAP cube fields, and one of the
' internal books that implement IInternalBook. Reads, saves and searches are passed through to the
' data-layer class of the same name. Save first runs Validar, then chooses Insert or Update
' depending on whether the record's Id is zero. The interface members report a fixed name,
' description and version string. GetTemplateFieldStruct builds a form layout of seven fields and
' hands that collection to CLS_SinfCatalogBook.AddFields together with two lists of column names.
Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_OLAPCubeFieldCfg
        Inherits CLS_InternalBook
        Implements IInternalBook


#Region "Constantes"

        ''' <summary>
        ''' Public constants let callers read the book name and description without an instance;
        ''' BookName and BookDescription just return them.
        ''' </summary>
        Public Const m_BookName As String = "eOLAPCubeField_Sist"
        Public Const m_BookDescription As String = "Campos del Cubo de Datos"
        Public Const m_FixedTableName As Boolean = True
#End Region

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

#Region "DataBase CRUD"

        ''' <summary>
        ''' Shared pass-through to the data layer with no validation or error wrapping, so any
        ''' data-layer exception reaches the caller exactly as thrown.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Id As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Returns the record's Id. For a new record (Id = 0) the key returned by Insert is stored
        ''' in the record's Id and returned; for an existing record its Id is returned after Update.
        ''' Validar throws instead of returning False, so invalid input surfaces as an exception.
        ''' When FieldCfg is Nothing, nothing is saved and the function ends with the Integer
        ''' default of 0.
        ''' </summary>
        Public Shared Function Save(ByVal FieldCfg As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As Integer
            Dim l_CampoInfo As eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
            Try
                If FieldCfg IsNot Nothing Then
                    l_CampoInfo = FieldCfg
                    If Validar(FieldCfg) Then

                        ' Only exactly zero counts as new; any other value, including a negative
                        ' one, is sent to Update.
                        If l_CampoInfo.Id = 0 Then 'Nuevo
                            l_CampoInfo.Id = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.Insert(FieldCfg)
                        Else        'Actualizar
                            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.Update(FieldCfg)
                        End If

                        Return l_CampoInfo.Id
                    End If
                    l_CampoInfo = Nothing
                End If
            Catch ex As Exception
                ' Validar's messages already carry this prefix, so a validation failure arrives
                ' doubled. For example: "Error procesando la información de campo. Error
                ' procesando la información de campo. No se ha ingresado la descripción del
                ' campo." The caller receives a new plain Exception that holds only that text.
                Dim strMesage As String = String.Format("Error procesando la información de campo. {0}", ex.Message)
                Console.WriteLine(strMesage)
                Throw New Exception(strMesage)
            End Try
        End Function

        ''' <summary>
        ''' Checks Caption, then FieldName, then OLAPCubeId, and throws at the first failure. When
        ''' all checks pass, or FieldCfg is Nothing, it returns True, so it never returns False.
        ''' </summary>
        Private Shared Function Validar(ByVal FieldCfg As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As Boolean
            Dim l_CampoInfo As eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
            Try
                If FieldCfg IsNot Nothing Then
                    l_CampoInfo = FieldCfg

                    If String.IsNullOrEmpty(l_CampoInfo.Caption) Then
                        Throw New Exception("No se ha ingresado la descripción del campo.")
                    End If

                    If String.IsNullOrEmpty(l_CampoInfo.FieldName) Then
                        Throw New Exception("No se ha ingresado el nombre de la columna para el campo.")
                    End If

                    ' The cube link must be a positive key: 0, which is what an unset Integer
                    ' holds, is refused, and so are negatives such as -1.
                    If l_CampoInfo.OLAPCubeId <= 0 Then
                        Throw New Exception("El Cubo de Datos es requerido en información del campo.")
                    End If

                    l_CampoInfo = Nothing
                End If
                Return True
            Catch ex As Exception
                Dim strMesage As String = String.Format("Error procesando la información de campo. {0}", ex.Message)
                Console.WriteLine(strMesage)
                Throw New Exception(strMesage)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the shared CRUD members this is an instance method, so a CLS_OLAPCubeFieldCfg
        ''' object is needed; the filter record is passed to the data layer as given.
        ''' </summary>
        Public Function FindBy(ByVal FieldCfgInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo)
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_OLAPCubeFieldCfg.FindBy(FieldCfgInfo)
        End Function

#End Region

        ''' <summary>
        ''' Fixed literal returned to IInternalBook callers; it is not read from the assembly.
        ''' </summary>
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "5.0.0.4"
            End Get
        End Property

        ''' <summary>
        ''' Returns the literal True and does not read m_FixedTableName, so changing that constant
        ''' has no effect here.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Lays out seven fields in one column at X = 5, with Y running 5, 25, 45 and so on up to
        ''' 125 in steps of 20. TabIndex goes 0, then 4, then 12 through 28 in steps of 4. Every
        ''' field is placed in section "E". A fresh CLS_Template_Fields object is created for each
        ''' entry before it is added.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim l_Template_Fields_Collection As CLS_Template_Field_Collection = Nothing
            Try
                l_Template_Fields_Collection = New CLS_Template_Field_Collection()

                Dim l_Template_Fields As New CLS_Template_Fields()

                With l_Template_Fields
                    ' The Id entry is the only editable one (Read_Only False) and the only one
                    ' without a Length.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Id"
                    .FieldName = "eOLAPCubeFieldsCfg_Id"
                    .FieldType = CF.eBook.Base.eFieldType.STRING
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 0
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre de Columna"
                    .FieldName = "eOLAPCubeFieldsCfg_FieldName"
                    .FieldType = CF.eBook.Base.eFieldType.STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 4
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Descripción del Campo"
                    .FieldName = "eOLAPCubeFieldsCfg_Description"
                    ' Description is the only entry not marked as mandatory.
                    .FieldType = CF.eBook.Base.eFieldType.MEMO
                    .isMandatory = False
                    .Length = 50
                    ' MEMO entries use Formato.Texto as their Letter, while the STRING entries
                    ' (Id, FieldName and the data type) leave it empty.
                    .Letter = Formato.Texto
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 12
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Caption"
                    .FieldName = "eOLAPCubeFieldsCfg_Caption"
                    .FieldType = CF.eBook.Base.eFieldType.MEMO
                    .isMandatory = True
                    .Length = 50
                    .Letter = Formato.Texto
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 16
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Tipo Datos"
                    .FieldName = "eOLAPCubeFieldsCfg_UnderlyingDataType"
                    .FieldType = CF.eBook.Base.eFieldType.STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 20
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Tabla asociada"
                    .FieldName = "eOLAPCubeFieldsCfg_Anchor"
                    .FieldType = CF.eBook.Base.eFieldType.MEMO
                    .isMandatory = True
                    .Length = 50
                    .Letter = Formato.Texto
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 24
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

                l_Template_Fields = New CLS_Template_Fields()

                With l_Template_Fields
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Campo asociado"
                    .FieldName = "eOLAPCubeFieldsCfg_AnchorField"
                    .FieldType = CF.eBook.Base.eFieldType.MEMO
                    .isMandatory = True
                    .Length = 50
                    .Letter = Formato.Texto
                    .Read_Only = True
                    .SectionType = "E"c    ' indica que las propiedades  van en la seccion de propiedades de Bitacora del Campo
                    .TabIndex = 28
                End With

                l_Template_Fields_Collection.Add(l_Template_Fields)

            Catch ex As Exception
                ' The message is written to the console and the exception is rethrown, so the
                ' AddFields call below runs only when all seven entries were built without error.
                Console.WriteLine(String.Format("Error Definiendo la plantilla del libro. Detalle: {0}", ex.Message))
                Throw ex
            End Try

            ' The columns the data layer's CLS_OLAPCubeFieldCfg writes and reads.
            Return CLS_SinfCatalogBook.AddFields(l_Template_Fields_Collection, New String() {"SL_FieldName", "SL_Caption", "SL_formatString"},
                                                 New String() {"B_OLAPCube_Id", "SL_Width", "SL_area", "SL_formatType"})
        End Function

    End Class
End Namespace
