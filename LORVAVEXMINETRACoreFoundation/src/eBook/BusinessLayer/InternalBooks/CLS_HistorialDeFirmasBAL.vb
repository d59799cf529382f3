' Provides the business-layer entry point for a document's signature-history records. Every data
' call is forwarded to one private CLS_HistorialDeFirmasDAL instance, so the ConnectionString set
' here is the one all later calls use. Save chooses between insert and update from the record's
' Id. The class describes itself to the IInternalBook contract through name, description, version
' and a template field list for laying out the record. Three factory methods build
' CLS_HistorialDeFirmasInfo objects from plain parameters, and only the update variant fills the
' encrypted signature and clears cancellation when the record is not cancelled.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Members tagged Implements IInternalBook are the read-only properties and
    ''' GetTemplateFieldStruct; the rest are extra helpers callers reach through this concrete type.
    ''' </summary>
    Public Class CLS_HistorialDeFirmasBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' BookName, BookDescription and Version below return other identifiers, so editing these
        ''' three constants does not change what the interface reports.
        ''' </summary>
        Public Const m_BookName As String = "iHistorialDeFirmas"
        Public Const m_BookDescription As String = "Historial de firmas del documento."
        Public Const m_Version As String = "4.4.6.1"
        ''' <summary>
        ''' Created with the object and never replaced, so the connection string and any other state
        ''' live on this one DAL instance, not on the business object.
        ''' </summary>
        Private m_HistorialDeFirmasDAL As New CLS_HistorialDeFirmasDAL

        ''' <summary>
        ''' FixedHeaderTable returns a literal True rather than reading this constant.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' No copy is kept here; reading and writing go straight to the DAL instance, so a value
        ''' set before any data call applies to all of them.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_HistorialDeFirmasDAL.ConnectionString
            End Get
            Set(value As String)
                m_HistorialDeFirmasDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Maps an already fetched row to an entity through the DAL; no query is implied by this
        ''' overload.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As CLS_HistorialDeFirmasInfo
            Return m_HistorialDeFirmasDAL.GetEntityObject(Row)
        End Function

        ''' <summary>
        ''' Unlike the other overloads, the parameterless one returns the raw DataTable rather than
        ''' a single entity.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Return m_HistorialDeFirmasDAL.GetEntityObject()
        End Function

        Public Function GetEntityObject(Id As Integer) As CLS_HistorialDeFirmasInfo
            Return m_HistorialDeFirmasDAL.GetEntityObject(Id)
        End Function

        Public Function GetEntityObject(Code As String) As CLS_HistorialDeFirmasInfo
            ' Code must be numeric text because CInt converts it before the lookup: "12" looks up
            ' Id 12, while a non-numeric string makes CInt throw InvalidCastException before the
            ' DAL is reached.
            Return m_HistorialDeFirmasDAL.GetEntityObject(CInt(Code))
        End Function

        Public Function Save(HistorialDeFirmasINFO As CLS_HistorialDeFirmasInfo) As Integer
            ' An Id of 0 marks a record not yet stored. A record built by CreateFirma with id 0 is
            ' inserted, and the caller gets back whatever the DAL's Insert returns.
            If HistorialDeFirmasINFO IsNot Nothing AndAlso HistorialDeFirmasINFO.Id = 0 Then
                Return m_HistorialDeFirmasDAL.Insert(HistorialDeFirmasINFO)
            Else
                ' Any nonzero Id, including a negative one, takes the update path.
                m_HistorialDeFirmasDAL.Update(HistorialDeFirmasINFO)
                ' The caller's own Id is returned, for example 17 for a record with Id 17, so
                ' nothing from Update reaches the caller.
                Return HistorialDeFirmasINFO.Id
            End If
        End Function

        ''' <summary>
        ''' Returns the DAL's Delete result unchanged; this class applies no check of its own first.
        ''' </summary>
        Public Function Delete(Id As Integer) As Integer
            Return m_HistorialDeFirmasDAL.Delete(Id)
        End Function

        Public Function GetEntityObjectByGroup(code As Integer) As DataTable
            ' The code argument is handed to the DAL's group query as the signer group id.
            Return m_HistorialDeFirmasDAL.GetEntityObjectByGrupo(code)
        End Function


        Public Function GetEntityObjectByCicloDocumento(CicloId As Integer, DocId As Integer, Iniciales As String, IdGrupo As Integer) As DataTable
            ' All four filters are passed through in the same order, so argument order must match
            ' the DAL method's signature.
            Return m_HistorialDeFirmasDAL.getEntityObjectByCicloDocumentoDataTable(CicloId, DocId, Iniciales, IdGrupo)
        End Function

        Public Function GetEntityObjectByCicloGrupo(CicloId As Integer, GrupoId As Integer) As DataTable
            Return m_HistorialDeFirmasDAL.getEntityObjectsbyCicloGrupo(CicloId, GrupoId)
        End Function

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return iHistorialDeFirmas
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return HistorialDeFirmasDesc
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return iHistorialDeFirmasVerison
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ' Constant answer, independent of m_FixedTableName.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection on every call, in display order. X is always 5 and every field
        ''' is in section "E". Y grows by 20 from 25 to 225, then by 25 to 250. TabIndex grows by 5
        ''' from 0 to 55.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Field is only a reused handle: each block assigns a New instance before filling it,
            ' so every Add stores a distinct object and later changes to one entry do not affect
            ' another.
            Dim Fields As New CLS_Template_Field_Collection
            Dim Field As CLS_Template_Fields

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = gHistorialDeFirmasNumDoc
                .FieldName = gfc_NumDoc
                .FieldType = cNumber
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = gHistorialDeFirmasIniciales
                .FieldName = gfc_Iniciales
                .FieldType = cString
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = gHistorialDeFirmasNombre
                ' FieldName repeats the Description identifier here, unlike most entries, which
                ' take their FieldName from a separate identifier.
                .FieldName = gHistorialDeFirmasNombre
                .FieldType = cCharacter
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 85
                .Description = gHistorialDeFirmasPuesto
                .FieldName = gHistorialDeFirmasCargo
                .FieldType = cString
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 5
                .Coord_X = 5
                .Coord_Y = 105
                .Description = gHistorialDeFirmasInstitucion
                .FieldName = gHistorialDeFirmasNombreInst
                .FieldType = cString
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 125
                .Description = gHistorialDeFirmasEncriptada
                .FieldName = gHistorialDeFirmasFirmaEncriptada
                ' The binary field gets Length 1000, far above the 50 used elsewhere, and
                ' UpdateRegistroHistorialFirmasWF fills it from CLS_Encryption.Encrypt output.
                .FieldType = cBinary
                .isMandatory = True
                .Letter = String.Empty
                .Length = 1000
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 145
                .Description = gfc_FechaVisto
                .FieldName = gfc_FechaVisto
                .FieldType = cDateTime
                .isMandatory = False
                .Letter = String.Empty
                ' This date field is declared with Length 10, while the other cDateTime entry near
                ' the end uses 50.
                .Length = 10
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 165
                .Description = gHistorialDeFirmasCancelada
                .FieldName = gHistorialDeFirmasCancelada1
                ' Stored as a number, matching the Integer flag the factory methods write, where 1
                ' means cancelled.
                .FieldType = cNumber
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 185
                .Description = gHistorialDeFirmasFechaCan
                .FieldName = gHistorialDeFirmasFechaCancela
                .FieldType = cString
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 205
                .Description = gHistorialDeFirmasNoPagado
                .FieldName = gHistorialDeFirmasNoPagado
                .FieldType = cString
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 225
                .Description = gHistorialDeFirmasOrden
                .FieldName = gHistorialDeFirmasOrden
                .FieldType = cString
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
            End With
            Fields.Add(Field)
            '******************************************************************************************************
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 250
                .Description = gHistorialDeFirmasFakeSign
                .FieldName = gHistorialDeFirmasFakeSign
                .FieldType = cDateTime
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
            End With
            Fields.Add(Field)
            '******************************************************************************************************

            ' The other columns CLS_HistorialDeFirmasDAL writes and reads.
            Return CLS_SinfCatalogBook.AddFields(Fields, New String() {},
                New String() {CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante, CLS_HistorialDeFirmasInfo.FieldName.Ciclo, CLS_HistorialDeFirmasInfo.FieldName.DocumentoBookId,
                              CLS_HistorialDeFirmasInfo.FieldName.OrdenPaso, CLS_HistorialDeFirmasInfo.FieldName.Devuelto})
        End Function

        ''' <summary>
        ''' Builds the entity in memory only; nothing is stored until it is passed to Save, which
        ''' inserts it when id is 0 and updates it otherwise.
        ''' </summary>
        Public Function CreateFirma(idCiclo As Integer, idGrupo As Integer, idDoc As Integer, iniciales As String, cancelar As Integer, id As Integer) As CLS_HistorialDeFirmasInfo
            Dim Firma As New CLS_HistorialDeFirmasInfo
            With Firma
                .Id = id
                .DocId = idDoc
                .GrupoFirmante = idGrupo
                .Iniciales = iniciales
                .Ciclo = idCiclo
                .Cancelada = cancelar
                ' Only the value 1 stamps the local current time as the cancellation date. Any
                ' other value, such as 0 or 2, is stored as given in Cancelada while
                ' FechaCancelacion keeps the entity's default.
                If cancelar = 1 Then
                    .FechaCancelacion = Date.Now
                End If
            End With
            Return Firma
        End Function

        ''' <summary>
        ''' Extends CreateFirma with the group order and the book id of the document, and records
        ''' when the signer saw the document.
        ''' </summary>
        Public Function CreateRegistroHistorialFirmasWF(idCiclo As Integer, idGrupo As Integer, idDoc As Integer, iniciales As String, cancelar As Integer, id As Integer, OrdenGrupo As Integer, DocumentoBookId As Integer,
                                                        Optional IsFake As Boolean = False) As CLS_HistorialDeFirmasInfo
            Dim Firma As New CLS_HistorialDeFirmasInfo
            With Firma
                .Id = id
                .DocId = idDoc
                ' FechaVisto is stamped with the local current time on every call, whether IsFake
                ' is True or False.
                .FechaVisto = Date.Now
                If IsFake Then
                    .FechaVisto = Date.Now
                End If
                .GrupoFirmante = idGrupo
                .Iniciales = iniciales
                .Ciclo = idCiclo
                .Cancelada = cancelar
                ' Same rule as CreateFirma: only cancelar = 1 sets a cancellation date.
                If cancelar = 1 Then
                    .FechaCancelacion = Date.Now
                End If
                .GrupoOrden = OrdenGrupo
                .DocumentoBookId = DocumentoBookId
            End With
            Return Firma
        End Function

        ''' <summary>
        ''' Unlike the create variant, FechaVisto comes from the caller, so re-saving a record can
        ''' keep its original viewed time instead of restamping it.
        ''' </summary>
        Public Function UpdateRegistroHistorialFirmasWF(idCiclo As Integer, idGrupo As Integer, idDoc As Integer, iniciales As String, cancelar As Integer, id As Integer, OrdenGrupo As Integer, DocumentoBookId As Integer, FechaVisto As Date) As CLS_HistorialDeFirmasInfo
            Dim Firma As New CLS_HistorialDeFirmasInfo
            With Firma
                .Id = id
                .DocId = idDoc
                .FechaVisto = FechaVisto
                .GrupoFirmante = idGrupo
                .Iniciales = iniciales
                .Ciclo = idCiclo
                ' The plaintext joins DocId, Iniciales, Ciclo and the current time formatted with
                ' sDateTimeFormatSQL, with no separators. Custom format "0" prints an Integer as
                ' plain digits, and format strings on String arguments are ignored, so DocId 12,
                ' Iniciales "AB" and Ciclo 3 give "12AB3" followed by the time. Because the time
                ' is read on each call, two calls with identical arguments encrypt different text.
                .FirmaEncriptada = CLS_Encryption.Encrypt(String.Format("{0:0}{1:1}{2:0}{3:3}", .DocId, .Iniciales, .Ciclo, Date.Now.ToString(sDateTimeFormatSQL)))
                ' Cancelada is set from the argument first, and the Else branch below may
                ' overwrite it.
                .Cancelada = cancelar
                If cancelar = 1 Then
                    .FechaCancelacion = Date.Now
                Else
                    ' Any value other than 1, for example 2, is forced back to 0, and the
                    ' cancellation date is reset to Date.MinValue, so a record saved through this
                    ' path loses an earlier cancellation.
                    .Cancelada = 0
                    .FechaCancelacion = Date.MinValue
                End If
                .GrupoOrden = OrdenGrupo
                .DocumentoBookId = DocumentoBookId
            End With
            ' A fresh entity is returned on every call; to store it, the caller passes it to Save,
            ' which updates it when id is nonzero.
            Return Firma
        End Function
    End Class
End Namespace
