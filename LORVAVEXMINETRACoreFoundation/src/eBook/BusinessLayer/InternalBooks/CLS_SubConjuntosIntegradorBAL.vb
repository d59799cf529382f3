Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' Capa de lógica de negocios para la tabla tblSubConjuntosIntegrador
''' </summary>
Public Class CLS_SubConjuntosIntegradorBAL : Inherits CLS_InternalBook : Implements IInternalBook


    ''' <summary>
    ''' Public Const values are copied into referencing assemblies at compile time, so changing them
    ''' requires rebuilding the callers.
    ''' </summary>
    Public Const m_BookName As String = "iIntegradorSubConjuntos"
    Public Const m_BookDescription As String = "Subconjuntos del Integrador"
    Public Const m_FixedTableName As Boolean = True 'Define que el nombre de la tabla no es modificable por el usuario

#Region "Propiedades"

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

#End Region

    ''' <summary>
    ''' Obtiene un objeto CLS_SubConjuntosIntegradorInfo con la información de un registro de la tabla tblSubConjuntosIntegrador
    ''' </summary>
    ''' <param name="Id">Identificador (Llave primaria) del objeto a obtener</param>    
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_SubConjuntosIntegradorInfo
        Dim oCLS_SubConjuntosIntegradorInfo As CLS_SubConjuntosIntegradorInfo = CLS_SubConjuntosIntegradorDAL.GetEntityObject(Id)
        Return oCLS_SubConjuntosIntegradorInfo
    End Function

    Public Function GetIdRelacion_IntegradorIdSubConjuntoId(ByVal idIntegrador As Integer, ByVal idSubconjunto As Integer) As Integer
        Return CLS_SubConjuntosIntegradorDAL.GetIdRelacion_IntegradorIdSubConjuntoId(idIntegrador, idSubconjunto)
    End Function

    ''' <summary>
    ''' Inserta o actualiza la información de un CLS_SubConjuntosIntegradorInfo en la tabla tblSubConjuntosIntegrador
    ''' </summary>
    ''' <param name="SubConjuntosIntegrador">CLS_SubConjuntosIntegradorInfo con la información a registrar</param>
    ''' <returns>Identificador (Llave primaria) del registro afectado</returns>    
    Public Function Save(ByVal SubConjuntosIntegrador As CLS_SubConjuntosIntegradorInfo) As Integer

        Try
            ' A Nothing argument skips saving entirely, so the function returns the Integer
            ' default, 0, without touching the data layer.
            If Not SubConjuntosIntegrador Is Nothing AndAlso Me.ValidateEntity(SubConjuntosIntegrador) Then
                With SubConjuntosIntegrador
                    ' An Id of 0 marks a new record: Insert returns the newly assigned key, while
                    ' any other Id is updated in place and returned unchanged.
                    If .Id = 0 Then
                        Return CLS_SubConjuntosIntegradorDAL.Insert(SubConjuntosIntegrador)
                    Else
                        CLS_SubConjuntosIntegradorDAL.Update(SubConjuntosIntegrador)
                        Return SubConjuntosIntegrador.Id
                    End If
                End With
            End If
        Catch ex As Exception
            Dim message As String = String.Format("No se pudo guardar el SubConjunto del Integrador '{0}'", ex.Message)
            Console.WriteLine(message)
            ' The caller receives a new plain Exception built only from the message text, without
            ' the original exception attached, so its type and stack trace do not travel upward.
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Valida la información de un CLS_SubConjuntosIntegradorInfo antes de registrarla
    ''' </summary>
    ''' <param name="SubConjuntosIntegrador">CLS_SubConjuntosIntegradorInfo a validar</param>
    ''' <returns>True si la información es válida</returns>
    Private Function ValidateEntity(ByVal SubConjuntosIntegrador As CLS_SubConjuntosIntegradorInfo) As Boolean

        Try
            If Not SubConjuntosIntegrador Is Nothing Then
                With SubConjuntosIntegrador
                    If String.IsNullOrEmpty(CStr(.IntegradorId)) Then
                        Throw New Exception("")
                    End If
                    If String.IsNullOrEmpty(CStr(.SubconjuntoId)) Then
                        Throw New Exception("")
                    End If
                End With
            End If
            ' This function returns True or throws; it never returns False, and a Nothing argument
            ' also yields True.
            Return True
        Catch ex As Exception
            Dim message As String = String.Format("El SubConjunto del Integrador no es válido: {0}", ex.Message)
            Console.WriteLine(message)
            ' Because Save calls this inside its own Try, a validation failure is wrapped a second
            ' time by Save's handler.
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Busca los subconjuntos del integrador que coinciden con el filtro
    ''' </summary>
    ''' <param name="SubConjuntosIntegrador">CLS_SubConjuntosIntegradorInfo con la información filtro para la consulta</param>
    ''' <returns>lista de CLS_SubConjuntosIntegradorInfo</returns>
    Public Function FindBy(ByVal SubConjuntosIntegrador As CLS_SubConjuntosIntegradorInfo) As List(Of CLS_SubConjuntosIntegradorInfo)
        Return CLS_SubConjuntosIntegradorDAL.FindBy(SubConjuntosIntegrador)
    End Function

    ''' <summary>
    ''' Devuelve todos los subconjutos del integrador que estan asociados al id
    ''' </summary>
    ''' <returns>Datatable con infofmacion de los integradores</returns>
    Public Function getSimpleTableByIdConfig(ByVal IdIntegradorConfig As Integer) As DataTable
        Return CLS_SubConjuntosIntegradorDAL.getSimpleTableByIdConfig(IdIntegradorConfig)
    End Function

#Region "Configuracion Template"

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            ' Returned as a fixed literal; any change to the field layout below must be
            ' accompanied by an update here.
            Return "$REV32"
        End Get
    End Property


    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            ' Always True for this book; the header layout is not user-configurable.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Se usa para almacenar la Estructura del libro.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        ' Stays Nothing until all three fields are built; any failure is rethrown, so Nothing is
        ' never returned.
        Dim oTemplate_Field_Collection As CLS_Template_Field_Collection = Nothing

        Try
            'Crea el objeto que será retornado al final.
            Dim lstITemplate_Field_Collection As New CLS_Template_Field_Collection
            'Se crean los campos
            Dim oTemplate_Fields As CLS_Template_Fields

            'Campo Id
            oTemplate_Fields = New CLS_Template_Fields()
            With oTemplate_Fields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Codigo del integrador"
                .FieldName = CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId
                .FieldType = C_FIELD_NUMERIC
                .isMandatory = False
                .SectionType = "E"c
                .Width = 50
            End With

            'Agrega el campo al Collection
            lstITemplate_Field_Collection.Add(oTemplate_Fields)

            oTemplate_Fields = New CLS_Template_Fields()
            With oTemplate_Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Codigo del subconjunto del integrador"
                .FieldName = CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId
                .FieldType = C_FIELD_NUMERIC
                .isMandatory = False
                .SectionType = "E"c
                .Width = 50
            End With
            'Agrega el campo al Collection
            lstITemplate_Field_Collection.Add(oTemplate_Fields)

            oTemplate_Fields = New CLS_Template_Fields()
            With oTemplate_Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Descripcion del subconjunto"
                .FieldName = CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoName
                .FieldType = C_FIELD_STRING
                .isMandatory = False
                ' Only the description is read-only; the two numeric identifiers remain editable.
                .Read_Only = True
                .SectionType = "E"c
                .Width = 100
                ' Length limits the stored text to 500 characters, while Width sets the 100-unit
                ' display size.
                .Length = 500
            End With
            'Agrega el campo al Collection
            lstITemplate_Field_Collection.Add(oTemplate_Fields)

            'Retorna el objeto con la estructura del libro.
            oTemplate_Field_Collection = lstITemplate_Field_Collection
        Catch ex As Exception
            Console.WriteLine(String.Format("Problemas al cargar la configuración del libro. {0}", ex.Message))
            ' Throw ex restarts the stack trace at this line, unlike a bare Throw.
            Throw ex
        End Try

        Return oTemplate_Field_Collection
    End Function

#End Region

End Class
End Namespace
