' Business layer for the notes book of the signature cycle: each data operation goes through one
' private DAL instance, and the ConnectionString property reads and writes that instance's
' setting. GetEntityObject, getNotasByIdDoc and Save catch failures, print a prefixed message to
' the console and throw it again as a new exception. Delete and CancelarNota let DAL exceptions
' pass unchanged. Save chooses between insert and update from the entity's Id. The IInternalBook
' properties report the constant name, description and version, and GetTemplateFieldStruct turns a
' fixed list of comma-separated descriptors into a single column of form fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBook.BusinessLayer.InternalBooks

	Public Class CLS_iCicloFirmaDocNotasBAL
		Inherits CLS_InternalBook
		Implements IInternalBook

#Region "Constants"
		''' <summary>
		''' Returned by BookName; BookDescription and Version return the next two constants the same
		''' way.
		''' </summary>
		Public Const m_BookName = "iCicloFirmaDocNotas"
		Public Const m_BookDescription = "Book para almacenar las Notas/Observaciones de cada Documento en el ciclo de firmas."
        Public Const m_Version = "4.4.7.2"

        Public Const m_FixedTableName As Boolean = True

#End Region

        ''' <summary>
        ''' Every method and the ConnectionString property go through this one instance.
        ''' </summary>
        Private m_DAL As New CLS_iCicloFirmaDocNotasDAL()

#Region "Constructor"
        Public Sub New()
		End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Nothing is stored on this class itself, so setting this changes the connection used by
        ''' every later call through m_DAL.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Methods Select's"

        ''' <summary>
        ''' Obtiene los datos de un registro de la base de datos
        ''' </summary>
        ''' <param name="Id">Identificador</param>
        ''' <returns>entityObject</returns>
        ''' <remarks>Methodo que regresa un registro de la Base de Datos en un entityObject</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public Overloads Function GetEntityObject(
                    ByVal Id As Integer
                    ) As CLS_iCicloFirmaDocNotasInfo

            Try
                Dim loResult As CLS_iCicloFirmaDocNotasInfo = m_DAL.GetEntityObject(Id)

                Return loResult

            Catch ex As Exception
                ' Only ex.Message is carried into the new exception, so callers see the BAL prefix
                ' followed by the DAL's text, and the console line shows the same text.
                Dim lcMessage As String = String.Format("BAL. Error al tratar de obtener los datos del libro Notas para los documentos. Inner Excepcion: {0}", ex.Message)
                Console.WriteLine(lcMessage)
                Throw New System.Exception(lcMessage)
            End Try

        End Function

        ''' <summary>
        '''     recuperar Notas/Observaciones x documento
        ''' </summary>
        ''' <param name="IdCiclo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getNotasByIdDoc(
                    ByVal IdCiclo As Integer,
                    ByVal IdDocumento As Integer
                ) As DataTable

            Try
                ' Rows for one document within one cycle are returned as the DAL gives them;
                ' failures are wrapped the same way as in GetEntityObject.
                Dim ldtResult As DataTable = Me.m_DAL.GetNotasByIdDoc(IdCiclo, IdDocumento)
                Return ldtResult
            Catch ex As Exception
                Dim lcMessage As String = String.Format("BAL. Al Tratar de consultar las notas de los documentos. Inner Exception: {0}", ex.Message)
                Console.WriteLine(lcMessage)
                Throw New System.Exception(lcMessage)
            End Try
        End Function

#End Region


#Region "Methods Save and Delete"

        ''' <summary>
        ''' Almacena en la base de datos
        ''' </summary>
        ''' <param name="iCicloFirmaDocNotasInfo">entityObject</param>
        ''' <returns>Identificador</returns>
        ''' <remarks>Me regresa un Identificador de acuerdo a la operacion realizada</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public Overloads Function Save(
                    ByVal iCicloFirmaDocNotasInfo As CLS_iCicloFirmaDocNotasInfo
                    ) As Integer
            Dim lnId As Integer = 0

            Try
                ' TypeOf ... Is gives False for Nothing, so a null argument reaches the throw
                ' below, and the catch then wraps that message in the save error.
                If TypeOf iCicloFirmaDocNotasInfo Is CLS_iCicloFirmaDocNotasInfo Then

                    With iCicloFirmaDocNotasInfo
                        ' Id is an Integer, so comparing it with Nothing tests for 0. An entity
                        ' with Id 0 is inserted and the DAL's return value becomes the result. Any
                        ' non-zero Id, e.g. 42, is updated and 42 is returned. The entity's own Id
                        ' is not changed by this method.
                        If iCicloFirmaDocNotasInfo.Id = Nothing Then
                            lnId = m_DAL.Insert(iCicloFirmaDocNotasInfo)
                        Else
                            Me.m_DAL.Update(iCicloFirmaDocNotasInfo)
                            lnId = .Id
                        End If
                    End With

                    Return lnId
                Else
                    Throw New System.Exception(c_SYS_Cant_Identify_EntityObject)
                End If

            Catch ex As Exception
                Dim lcMessage As String = String.Format("BAL. Error al tratar de grabar los datos en el libro Notas para los Documentos. Inner Excepcion: {0}", ex.Message)
                Console.WriteLine(lcMessage)
                Throw New System.Exception(lcMessage)
            End Try
        End Function

        ''' <summary>
        ''' Elimina de la base de datos
        ''' </summary>
        ''' <param name="Id">Identificador</param>
        ''' <returns>Identificador</returns>
        ''' <remarks>Me regresa un Identificador</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public Overloads Function Delete(
                    ByVal Id As Integer
                    ) As Integer

            ' There is no Try here: DAL exceptions reach the caller with their own message, unlike
            ' the reads and Save.
            Return m_DAL.Delete(Id)

        End Function

        Public Function CancelarNota(
                    ByVal Id As Integer
                    ) As Integer

            ' This also passes straight through to the DAL, returning its value and its exceptions
            ' unchanged.
            Return m_DAL.CancelarNota(Id)

        End Function

#End Region

#Region "Methods Implements"

        ''' <summary>
        ''' Propiedad que Regrasa el BookName
        ''' </summary>
        ''' <value></value>
        ''' <returns>String</returns>
        ''' <remarks>Propiedad que Regrasa el Nombre del Libro</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public ReadOnly Property BookName() As String _
        Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Propiedad que Regrasa el Descripcion
        ''' </summary>
        ''' <value></value>
        ''' <returns>String</returns>
        ''' <remarks>Propiedad que Regrasa el Descripcion del Libro</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public ReadOnly Property BookDescription() As String _
        Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        ''' <summary>
        ''' Property que regresa la Version del Book
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Property que regresa la Version del Book</remarks>
        ''' <history>
        ''' 	24-Oct-2007	Created
        ''' </history>
        Public ReadOnly Property Version() As String _
        Implements IInternalBook.Version
            Get
                Return m_Version
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ' This is the literal True and does not depend on any state of the instance.
                Return True
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Array de la estructura de la INTERFASE FORMA del Libro.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' 27/Oct/2009 - Creado...
        ''' </history>
        Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim ldcTemp_Fields As CLS_Template_Field_Collection
            Dim ltypField As New CLS_Template_Fields
            Dim larrField() As String
            Dim lcType, lcItemTemp As String

            'Atributos:  Objeto.Nombre, Objeto.Descripcion, Objeto.Tipo, Objeto.Longitud, IdBase
            Dim larrItem As New List(Of String)
            Dim lnCoordY As Double
            Dim lnTabIndex As Double
            ' Both steps are applied before each field is placed, so they also set the first
            ' field's position.
            Dim lnCoordY_Increment As Double = 20
            Dim lnTabIndex_Increment As Double = 5

            ' Each descriptor has seven comma-separated parts: name, description, type code,
            ' length, base field, mandatory marker and section code. NINGUNO marks an absent
            ' length or base field. No part may contain a comma, because the Split below would
            ' shift every later index.
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_iCicloFirmaDocNotasObservaciones, c_iCicloFirmaDocNotasObservaciones, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_iCicloFirmaDocNotasFecha, c_iCicloFirmaDocNotasFecha, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_CicloFirmaCuentaId, c_CicloFirmaCuentaId, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_iCicloFirmaDocId, c_iCicloFirmaDocId, c_Type_Numeric, ACTS, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_iCicloFirmaDocRegional, c_iCicloFirmaDocRegional, c_Type_Numeric, ACTS, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5},{6}", c_iCicloFirmaDocEsADM, c_iCicloFirmaDocEsADM, c_Type_BigString, NINGUNO, NINGUNO, c_Type_Bool_CHK, c_Type_Data_Entry))

            ldcTemp_Fields = New CLS_Template_Field_Collection

            ' Y is advanced before each field is placed, so the six fields land at Y 25, 45, 65,
            ' 85, 105 and 125 with tab indexes 5 through 30, all at X 5.
            lnCoordY = 5
            lnTabIndex = 0

            For Each lcItemTemp In larrItem
                ltypField = New CLS_Template_Fields

                larrField = lcItemTemp.Split(","c)

                'Coordenadas de la Columna  LÓGICA (3 valores diferentes) 1->X=5   2->X=113    3->X=221
                lnCoordY += lnCoordY_Increment
                lnTabIndex += lnTabIndex_Increment
                ltypField.Coord_X = 5
                ltypField.Coord_Y = lnCoordY
                ltypField.TabIndex = lnTabIndex
                ltypField.Hide = False
                ' All six descriptors carry c_Type_Bool_CHK in part 5, so every field built here
                ' is marked mandatory (1).
                ltypField.isMandatory = If(larrField(5) = c_Type_Bool_CHK, 1, 0)

                ltypField.FieldName = larrField(0)    '0
                ltypField.Description = larrField(1)  '1

                lcType = larrField(2)    '2
                ' A type code with no matching Case leaves FieldType at its initial value. The
                ' big-string case stores the type code itself rather than a literal.
                Select Case lcType
                    Case c_Type_Numeric
                        ltypField.FieldType = c_LITERAL_Numeric
                    Case c_Type_Byte
                        ltypField.FieldType = c_LITERAL_Byte
                    Case c_Type_SmallString
                        ltypField.FieldType = c_LITERAL_SmallString
                        ltypField.Letter = String.Empty
                    Case c_Type_Date
                        ltypField.FieldType = c_LITERAL_Date
                    Case c_Type_Currency
                        ltypField.FieldType = c_LITERAL_Currency
                    Case c_Type_BigString
                        ltypField.FieldType = c_Type_BigString
                End Select

                ' Length and BaseField are set only when their part differs from NINGUNO;
                ' otherwise they keep their initial values.
                If larrField(3) <> NINGUNO Then ltypField.Length = CInt(larrField(3))   '3
                If larrField(4) <> NINGUNO Then ltypField.BaseField = CInt(larrField(4))  '4

                ' The width is the length when that exceeds 112, and otherwise 112. A length of
                ' 200 gives width 200, and a length of 40 gives 112.
                ltypField.Width = If(CInt(larrField(3)) > 112, CInt(larrField(3)), 112)

                ltypField.Read_Only = False
                ltypField.DefaultValue = String.Empty

                ' Part 6 chooses the section. Data-entry fields get E and dynamic ones get D, both
                ' with ActualizaChecka 1. Any other code leaves both unset. Every descriptor here
                ' is data entry.
                If larrField(6) = c_Type_Data_Entry Then
                    ltypField.SectionType = "E"
                    ltypField.ActualizaChecka = 1
                ElseIf larrField(6) = c_Type_Data_Dinamic Then
                    'Sección Dinámica.
                    ltypField.SectionType = "D"
                    ltypField.ActualizaChecka = 1
                End If

                ' Fields are added in descriptor order, which is also the order of their Y
                ' positions and tab indexes.
                ldcTemp_Fields.Add(ltypField)
            Next

            ' A new collection is built on every call, so callers may change it without affecting
            ' later calls.
            Return ldcTemp_Fields

        End Function

    End Class

End Namespace
