Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

Namespace eBook.BusinessLayer.InternalBooks
	''' <summary>
	''' Business layer for attachments digitized during the signing cycle. It handles listing, file
	''' contents, hard and soft deletion, the delete rule and a header-table change.
	''' </summary>
	Public Class CLS_iDigitalizador_DoctosBAL
		Inherits CLS_InternalBook
		Implements IInternalBook

#Region "Constants"
        Public Const m_BookName = "iDigitalizador_Doctos"
		Public Const m_BookDescription = "Digitalizador de archivos adjuntos durante el ciclo de firmas."
		Public Const m_Version = "4.0.9.5"

        'ID.Subset de Libros.
        Public Const SubSetName As String = "SubSet-iPasosFlujoDeTrabajo"
        ''' <summary>
        ''' As in the notes book, FixedHeaderTable returns True directly and ignores this constant.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True
#End Region

        ''' <summary>
        ''' Every method uses this instance except GetEntityObject, which creates its own with this
        ''' instance's ConnectionString.
        ''' </summary>
        Private m_DAL As New CLS_iDigitalizador_DoctosDAL()

#Region "Constructor"
        Public Sub New()
		End Sub

#End Region

#Region "Properties"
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
                    ) As CLS_iDigitalizador_DoctosInfo

            Try
                ' This read goes through a new DAL instance, which takes the ConnectionString set
                ' on this object.
                Dim loDAL As New CLS_iDigitalizador_DoctosDAL() With {.ConnectionString = m_DAL.ConnectionString}
                Dim loResult As CLS_iDigitalizador_DoctosInfo = loDAL.GetEntityObject(Id)

                Return loResult

            Catch ex As Exception
                ' The inner message is written to the console and rethrown without the original
                ' exception type or stack.
                Dim lcMessage As String = String.Format("BAL.Al tratar de obtener la definición del libro. Inner Exception: {0}", ex.Message)
                Console.WriteLine(lcMessage)
                Throw New Exception(lcMessage)
            End Try

        End Function

        ''' <summary>
        ''' Retorna los Documentos Digitalizados para determinado Ciclo de Firmas.
        ''' </summary>
        ''' <param name="CicloId">ID del Ciclo.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' 28/Oct/2009 - Creado.
        ''' </history>
        Public Function GetDigitalDocumentsByDocId(ByVal CicloId As Integer, ByVal DocId As Integer, ByVal GrupoFirmanteId As Integer) As DataTable
            ' Attachments are filtered by cycle, document and signer group together.
            Return m_DAL.GetDigitalDocumentsByDocId(CicloId, DocId, GrupoFirmanteId)
        End Function
        ''' <summary>
        ''' This uses the same filter, but keyed by book id instead of cycle id.
        ''' </summary>
        Public Function GetDigitalDocuments69ByDocId(ByVal BookId As Integer, ByVal DocId As Integer, ByVal GrupoFirmanteId As Integer) As DataTable
            Return m_DAL.GetDigitalDocuments69ByDocId(BookId, DocId, GrupoFirmanteId)
        End Function

        Public Overloads Function Save(
                    ByVal EntityObject As CLS_iDigitalizador_DoctosInfo
                    ) As Integer
            Dim Id As Integer = 0

            Try
                ' A Nothing argument fails this test and ends in the wrapped not-identified
                ' exception.
                If TypeOf EntityObject Is CLS_iDigitalizador_DoctosInfo Then

                    With EntityObject
                        ' Id 0 means insert; any other value means update.
                        If EntityObject.Id = Nothing Then
                            Id = m_DAL.Insert(EntityObject)
                            ' Writing the new key back makes a later Save of the same object an
                            ' update, not a second insert.
                            EntityObject.Id = Id
                        Else
                            Me.m_DAL.Update(EntityObject)
                            Id = .Id
                        End If
                    End With

                    Return Id
                Else
                    Throw New Exception(c_SYS_Cant_Identify_EntityObject)
                End If

            Catch ex As Exception
                Dim lcMessage As String = String.Format("BAL. Al tratar de grabar los datos en el libro. Inner Exception: {0}", ex.Message)
                Console.WriteLine(lcMessage)
                Throw New Exception(lcMessage)
            End Try
        End Function

        ''' <summary>
        ''' Elimina de la base de datos
        ''' </summary>
        ''' <param name="Id">Identificador</param>
        ''' <returns>Identificador</returns>
        ''' <history>
        ''' Created
        ''' 28/Oct/2009 - Adecuación para identificar de manera unica a todos los archivos. En iDigitalizador_Docs
        ''' </history>
        Public Overloads Function Delete(
                    ByVal Id As Integer, ByVal CicloId As Integer, ByVal GrupoFirmanteId As Integer
                    ) As Integer

            ' Per the history note, a file is identified by id, cycle and signer group together,
            ' so all three are passed on. Errors are not wrapped here.
            Return m_DAL.Delete(Id, CicloId, GrupoFirmanteId)

        End Function

        Public Overloads Function DeleteByNumDoc(
                    ByVal Id As Integer
                    ) As Integer

            ' This acts on the document number alone. DeletedIndicatorByNumDoc, by its summary,
            ' only stamps a deletion date and keeps the row as history.
            Return m_DAL.DeleteByNumDoc(Id)

        End Function

        Public Overloads Function GetDocumentFileFromDb(ByVal Folio As Integer) As Byte()
            ' Returns the stored file bytes for the folio. DAL errors are not wrapped.
            Return m_DAL.GetDocumentFileFromDb(Folio)
        End Function

        ''' <summary>
        '''     Determina si el Crudo de Firmas se puede o no eliminar.
        ''' </summary>
        ''' <param name="CicloId"></param>
        ''' <param name="GrupoFirmanteId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function GetDeleteRule(ByVal CicloId As Integer, ByVal GrupoFirmanteId As Integer) As Boolean
            ' Neither Delete nor DeleteByNumDoc calls this rule, so callers must check it
            ' themselves before deleting.
            Return m_DAL.GetDeleteRule(CicloId, GrupoFirmanteId)
        End Function


        ''' <summary>
        '''     llena una fecha de eliminacion y se mantiene como historial
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        Public Overloads Function DeletedIndicatorByNumDoc(
                    ByVal Id As Integer
                    ) As Integer

            Return m_DAL.DeletedIndicatorByNumDoc(Id)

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
                Return True
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Schema change for this book's header table. It runs as one batch, and any failure
        ''' propagates to the caller.
        ''' </summary>
        Public Sub AlterTable_iDigitalizador()


            Try
                Dim Maestra As New CLS_MAESTRA()

                ' The table name is looked up from the book name, not taken from a fixed value.
                Dim HeaderTable As String = Maestra.GetHeaderTableName(m_BookName)

                Dim sbQuery As New StringBuilder

                ' The delete mark is added once: a later run finds the column and leaves the table as it is.
                sbQuery.AppendLine(String.Format("IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}')", HeaderTable, CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado))
                sbQuery.AppendLine(String.Format("ALTER TABLE [{0}] ADD [{1}] Bit CONSTRAINT [DF_{0}_{1}] DEFAULT(0) NOT NULL", HeaderTable, CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado))

                ' This runs on CONFIG.SystemConnectionString, not on this instance's
                ' ConnectionString.
                SQLDisconectedSchema.ExecuteNonQuery(sbQuery.ToString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Array de la estructura de la INTERFASE FORMA del Libro.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' 27/Oct/2009 - Creado...
        ''' </history>
        Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Builds one form field per entry, in list order, placed in a single column.
            Dim ldcTemp_Fields As CLS_Template_Field_Collection
            Dim ltypField As New CLS_Template_Fields
            Dim larrField() As String
            Dim lcType, lcItemTemp As String

            'Atributos:  Objeto.Nombre, Objeto.Descripcion, Objeto.Tipo, Objeto.Longitud, IdBase
            Dim larrItem As New List(Of String)
            Dim lnCoordY As Double
            Dim lnTabIndex As Double
            Dim lnCoordY_Increment As Double = 20
            Dim lnTabIndex_Increment As Double = 5

            ' Each entry has six parts: 0 name, 1 description, 2 type, 3 length, 4 base field, 5
            ' section. There is no mandatory part, and a comma inside any constant would shift the
            ' split.
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_iCicloFirmaId, c_iCicloFirmaId, c_Type_Numeric, c_Type_Bool_CHK, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_GrupoFirmanteId, c_GrupoFirmanteId, c_Type_Numeric, c_Type_Bool_CHK, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Archivo, c_Archivo, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Tipo, c_Tipo, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Longitud, c_Longitud, c_Type_Numeric, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_MD5complete, c_MD5complete, c_Type_Numeric, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Archivo_Nombre, c_Archivo_Nombre, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Enviar, c_Enviar, c_Type_SmallString, NINGUNO, NINGUNO, c_Type_Data_Entry))
            larrItem.Add(String.Format("{0},{1},{2},{3},{4},{5}", c_Extension, c_Extension, c_Type_BigString, NINGUNO, NINGUNO, c_Type_Data_Entry))

            ldcTemp_Fields = New CLS_Template_Field_Collection

            ' The nine fields land at Y = 25, 45, ... 185 with TabIndex 5, 10, ... 45, all at X =
            ' 5.
            lnCoordY = 5
            lnTabIndex = 0

            For Each lcItemTemp In larrItem
                ' A fresh object is needed per item; reusing one would make every collection entry
                ' the same field.
                ltypField = New CLS_Template_Fields

                larrField = lcItemTemp.Split(","c)

                'Coordenadas de la Columna  LÓGICA (3 valores diferentes) 1->X=5   2->X=113    3->X=221
                lnCoordY += lnCoordY_Increment
                lnTabIndex += lnTabIndex_Increment
                ltypField.Coord_X = 5
                ltypField.Coord_Y = lnCoordY
                ltypField.TabIndex = lnTabIndex
                ltypField.Hide = False
                ' No field of this book is ever mandatory.
                ltypField.isMandatory = False

                ltypField.FieldName = larrField(0)    '0
                ltypField.Description = larrField(1)  '1

                lcType = larrField(2)    '2
                ' A type matching no case leaves FieldType unset. BigString stores the type code
                ' itself.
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

                If larrField(3) <> NINGUNO Then ltypField.Length = CInt(larrField(3))   '3
                If larrField(4) <> NINGUNO Then ltypField.BaseField = CInt(larrField(4))  '4

                ' Width is never below 112. A length of 300 gives 300; a length of 40 gives 112.
                ltypField.Width = If(CInt(larrField(3)) > 112, CInt(larrField(3)), 112)

                ltypField.Read_Only = False
                ltypField.DefaultValue = String.Empty

                ' The section comes from part 5 here, not part 6 as in the notes book. Other
                ' values leave SectionType and ActualizaChecka at their defaults.
                If larrField(5) = c_Type_Data_Entry Then
                    ltypField.SectionType = "E"
                    ltypField.ActualizaChecka = 1
                ElseIf larrField(5) = c_Type_Data_Dinamic Then
                    'Sección Dinámica.
                    ltypField.SectionType = "D"
                    ltypField.ActualizaChecka = 1
                End If

                ldcTemp_Fields.Add(ltypField)
            Next

            Return ldcTemp_Fields

        End Function

    End Class

End Namespace
