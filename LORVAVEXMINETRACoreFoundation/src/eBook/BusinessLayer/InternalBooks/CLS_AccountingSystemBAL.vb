' Manages the accounting-system book. Its record methods pass CLS_AccountingSystemInfo objects and
' keys to one CLS_AccountingSystemDAL, which is created in the constructor and also holds the
' connection string. Save chooses between insert and update from the record's Id, while Delete,
' the lookups, the help table and the code check return the DAL's results unchanged. The
' processing month and year are kept apart from the record as project variables, read and written
' through CLS_ProjectVariableBAL under ProgramName and the accounting system code. The
' IInternalBook members report the book's name, version and fixed-header flag, and
' GetTemplateFieldStruct builds the ordered list of form fields and passes it, with two arrays of
' further column names, to CLS_SinfCatalogBook.AddFields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' Of the constants below, m_BookName and m_Version back the BookName and Version properties. The
''' other interface properties return literals instead of reading the constants.
''' </summary>
Public Class CLS_AccountingSystemBAL
    Inherits CLS_InternalBook
    Implements IInternalBook
    Public Const m_BookDescription As String = ""
    ''' <summary>
    ''' Returned unchanged by Version. It is a fixed string in code, not read from the assembly at
    ''' run time.
    ''' </summary>
    Public Const m_Version As String = "4.4.6.6"

    ''' <summary>
    ''' Returned by BookName, so this is the name other code sees through IInternalBook.
    ''' </summary>
    Public Const m_BookName As String = "eAccountingSystem"

    ''' <summary>
    ''' Each instance gets its own DAL in New. Every data method and the ConnectionString property
    ''' go through this field, and the class keeps no other data state.
    ''' </summary>
    Private M_DAO As CLS_AccountingSystemDAL
    ''' <summary>
    ''' Public and writable. ModificaMes and ModificaAnio pass it as the first key of every
    ''' project-variable lookup, so changing it on an instance makes those methods read and write a
    ''' different set of month and year variables.
    ''' </summary>
    Public ProgramName As String = "CON.BAL.005"
    ''' <summary>
    ''' FixedHeaderTable returns the literal True rather than this constant, so changing only this
    ''' value does not change what the interface reports.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True
    Public Sub New()
        M_DAO = New CLS_AccountingSystemDAL
    End Sub
    ''' <summary>
    ''' There is no backing field here. The getter and setter go straight to M_DAO, so the value set
    ''' is the one the DAL uses for every call made after it.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return M_DAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            M_DAO.ConnectionString = Value
        End Set
    End Property
    ''' <summary>
    ''' Looks up one record by its numeric Id and returns whatever the DAL produces for that Id.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Id As Integer) As CLS_AccountingSystemInfo
        Return M_DAO.GetEntityObjects(Id)
    End Function
    ''' <summary>
    ''' The same lookup keyed by the Clave string, which is the code field that appears first and is
    ''' the only mandatory field in the template layout.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Clave As String) As CLS_AccountingSystemInfo
        Return M_DAO.GetEntityObjects(Clave)
    End Function
    ''' <summary>
    ''' Returns the DAL's full list of records, with no filtering or sorting added here.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_AccountingSystemInfo)
        Return M_DAO.GetEntityObjects()
    End Function
    ''' <summary>
    ''' An Id of exactly 0 marks the record as new, and answer takes Insert's return value. Any
    ''' other Id, negative ones included, goes down the update branch, and answer takes Update's
    ''' return value.
    ''' </summary>
    Public Function Save(ByVal AccountingSystemInfo As CLS_AccountingSystemInfo) As Integer
        Dim answer As Integer
        Try

            Dim isNew As Boolean
            isNew = AccountingSystemInfo.Id = 0

            If isNew = True Then
                answer = M_DAO.Insert(AccountingSystemInfo)
            Else
                M_DAO.Update(AccountingSystemInfo)
                answer = M_DAO.Update(AccountingSystemInfo)

            End If
        Catch ex As Exception
            ' Any failure from the DAL reaches the caller as a plain Exception carrying only the
            ' message. The original exception type is lost and is not attached as an inner
            ' exception.
            Throw New Exception(ex.Message)
        End Try
        Return answer
    End Function
    ''' <summary>
    ''' There is no Try block here, unlike in Save, so DAL exceptions reach the caller with their
    ''' own type and stack trace.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer

        Dim answer As Integer

        answer = M_DAO.Delete(Id)


        Return answer
    End Function
    ''' <summary>
    ''' Returns the DAL's DataTable as is. This class adds no columns, ordering or filtering.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Return M_DAO.GetSimpleHelpTable()
    End Function
    ''' <summary>
    ''' The DAL alone decides what True means for the given code. Nothing here trims or otherwise
    ''' normalises the code before the check.
    ''' </summary>
    Public Function VerifyCodeField(ByVal Code As String) As Boolean
        Return M_DAO.VerifyCodeField(Code)
    End Function

    ''' <summary>
    ''' Modifica el valor del mes que se almacena en VariableProyecto. Al llegar al mes 13 pasa al mes 1 del año siguiente.
    ''' </summary>
    Public Sub ModificaMes(ByVal AccountingSystemCode As String, ByVal AnioProceso As Integer, ByVal MesNuevo As Integer)
        ' A new CLS_ProjectVariableBAL is created for each call. Every lookup is keyed by
        ' ProgramName, the accounting system code and the variable name.
        Dim vars As New CLS_ProjectVariableBAL
        Dim v As CLS_ProjectVariableInfo = vars.GetProjectVariable(Me.ProgramName, AccountingSystemCode, "MES")
        ' The new month is always saved first, even when it is 13, so MES briefly holds 13 before
        ' the rollover below rewrites it.
        v.NumeroValue = MesNuevo
        vars.Save(v)
        ' Only exactly 13 triggers the rollover. With MesNuevo 13 and AnioProceso 7, MES is saved
        ' as 13, then reloaded and saved as 1, and Anio is saved as 8. Other values, such as 14 or
        ' 0, are stored as given, and the year is left untouched.
        If MesNuevo = 13 Then
            ' The month variable is fetched again before it is set to 1, rather than reusing the
            ' object that was just saved.
            v = vars.GetProjectVariable(Me.ProgramName, AccountingSystemCode, "MES")
            v.NumeroValue = 1
            vars.Save(v)
            ' The year key is spelled "Anio", the same as in ModificaAnio, while the month key is
            ' "MES". A lookup spelled any other way would reach a different variable. The new year
            ' is derived from the AnioProceso argument, not from the stored year.
            v = vars.GetProjectVariable(Me.ProgramName, AccountingSystemCode, "Anio")
            v.NumeroValue = AnioProceso + 1
            vars.Save(v)

        End If

    End Sub

    ''' <summary>
    ''' Modifica el valor del año que se almacena en VariableProyecto.
    ''' </summary>
    Public Sub ModificaAnio(ByVal AccountingSystemCode As String, ByVal AnioNuevo As Integer)
        ' Writes the year variable directly, with no range check, and does not touch MES.
        Dim vars As New CLS_ProjectVariableBAL
        Dim v As CLS_ProjectVariableInfo = vars.GetProjectVariable(Me.ProgramName, AccountingSystemCode, "Anio")
        v.NumeroValue = AnioNuevo
        vars.Save(v)
    End Sub

#Region "Miembros de IInternalBook"

    ''' <summary>
    ''' Returns the m_BookName constant.
    ''' </summary>
    Public ReadOnly Property BookName() As String Implements LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks.IInternalBook.BookName
        Get
            Return m_BookName
        End Get
    End Property

    ''' <summary>
    ''' Returns String.Empty directly rather than the m_BookDescription constant.
    ''' </summary>
    Public ReadOnly Property BookDescription() As String Implements LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks.IInternalBook.BookDescription
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns the m_Version constant.
    ''' </summary>
    Public ReadOnly Property Version() As String Implements LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks.IInternalBook.Version
        Get
            Return m_Version
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable() As Boolean Implements LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks.IInternalBook.FixedHeaderTable
        Get

            Return True
        End Get
    End Property

    ''' <summary>
    ''' Each field is a new CLS_Template_Fields object added to TFColl in order. Coord_X is 5 for
    ''' all of them, and Coord_Y rises by 20 per field, so field n (counting from 0) sits at 25 +
    ''' 20n. The 26th field, UltimoAnioIntegrado, is at 25 + 20 × 25 = 525. Adding a field in the
    ''' middle means shifting Coord_Y for every field after it.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim TFColl As New CLS_Template_Field_Collection
        Dim TF As New CLS_Template_Fields
        TF = New CLS_Template_Fields

        With TF
            ' Only the first three fields get nonzero BaseField values (2, 3 and 4). Every later
            ' field uses 0.
            .BaseField = 2
            .Coord_X = 5
            .Coord_Y = 25
            .Description = "Clave"
            .FieldName = "Clave"
            ' Only two FieldType strings appear in this method: "TexBox" for plain entries and
            ' "Ebook_Searcher" for account fields. New fields should reuse one of these spellings
            ' exactly.
            .FieldType = "TexBox"
            ' Clave is the only field marked mandatory. Every other field in this method sets
            ' isMandatory to False.
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 5
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 45
            .Description = "Sucursal"
            .FieldName = "Sucursal"
            .FieldType = "TexBox"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 10
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 4
            .Coord_X = 5
            .Coord_Y = 65
            .Description = "Descripcion"
            .FieldName = "Descripcion"
            .FieldType = "TexBox"
            .isMandatory = False
            .Letter = String.Empty
            ' Descripcion is the only field given Length 70. The other text and account fields use
            ' 50, except for the two "last integrated" fields at the end.
            .Length = 70
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
        End With
        TFColl.Add(TF)


        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 85
            .Description = "CtaActivoFijo"
            .FieldName = "CtaActivoFijo"
            ' Account fields pair "Ebook_Searcher" with a two-letter Letter value, while every
            ' "TexBox" field leaves Letter empty.
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "AF"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 20
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 105
            .Description = "CtaCostoVenta"
            .FieldName = "CtaCostoVenta"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "CV"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 25
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 125
            .Description = "CtaIngresoVenta"
            .FieldName = "CtaIngresoVenta"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "IN"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 27
        End With
        TFColl.Add(TF)


        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 145
            .Description = "CtaDepreciacionAcumulada"
            .FieldName = "CtaDepreciacionAcumulada"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DA"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 30
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 165
            .Description = "CtaDepreciacion"
            .FieldName = "CtaDepreciacion"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DE"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 35
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 185
            .Description = "CtaUtilidadVenta"
            .FieldName = "CtaUtilidadVenta"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "UT"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 38
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 205
            .Description = "CtaPerdidaVenta"
            .FieldName = "CtaPerdidaVenta"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "PE"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 39
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 225
            .Description = "CtaResultadoEjercicio"
            .FieldName = "CtaResultadoEjercicio"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "RE"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 40
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 245
            .Description = "CtaAmortizacionDif"
            .FieldName = "CtaAmortizacionDif"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "AD"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 40
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 265
            .Description = "CtaDiferenciaPositiva"
            .FieldName = "CtaDiferenciaPositiva"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DI"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 40
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 285
            ' From this field on, Description holds a readable label with spaces, while the
            ' earlier fields repeat their FieldName.
            .Description = "Cta. Diferencia Negativas"
            .FieldName = "CtaDiferenciaNegativa"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DI"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 45
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 305
            .Description = "Cta. Context por Pagar (Proveedores)"
            .FieldName = "CtaContasPorPagar"
            ' FieldName is the key that identifies the field, and it differs from the label text
            ' above it. Keep this name exactly as written, including its case, when code refers to
            ' the field.
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "CP"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 50
        End With
        TFColl.Add(TF)
        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 325
            .Description = "Cta. Contas por Cobrar (Clientes)"
            ' The lowercase "contas" in this FieldName differs from CtaContasPorPagar. Any lookup
            ' by name has to use each spelling as written.
            .FieldName = "CtacontasPorCobrar"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "CC"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 50
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 345
            .Description = "Cta. Anticipo a proveedores"
            .FieldName = "CtaAnticipoaProveedores"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "AP"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 55
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 365
            .Description = "Cta. Anticipo de clientes"
            .FieldName = "CtaAnticipoaClientes"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "AC"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 60
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 385
            .Description = "Cta. Impuesto por pagar"
            .FieldName = "CtaImpuestoporPagar"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "IP"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 65
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 405
            .Description = "Cta. Impuesto acreditable"
            .FieldName = "CtaImpuestoAcreditable"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "IA"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 70
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 425
            .Description = "Cta. Resultado Cambiario"
            .FieldName = "CtaResultadoCambiario"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "VV"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 75
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 445
            .Description = "Cta. Variación Cambiaria"
            .FieldName = "CtaVariacionCambiaria"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "CA"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 80
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 465
            .Description = "Cta. Fletes sobre Compras"
            .FieldName = "CtaFletesSobreCompras"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DE"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 85
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 485
            .Description = "Cta. Seguros sobre Compras"
            .FieldName = "CtaSegurosSobreCompras"
            .FieldType = "Ebook_Searcher"
            .isMandatory = False
            .Letter = "DE"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 85
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 505
            .Description = "UltimoMesIntegrado"
            .FieldName = "UltimoMesIntegrado"
            .FieldType = "TexBox"
            .isMandatory = False
            .Letter = String.Empty
            ' The "last integrated" fields are set to Length 2 (month) and 4 (year), unlike the 50
            ' or 70 of the other text fields.
            .Length = 2
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 95
        End With
        TFColl.Add(TF)

        TF = New CLS_Template_Fields
        With TF
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 525
            .Description = "Ultimo Año Integrado"
            .FieldName = "UltimoAnioIntegrado"
            .FieldType = "TexBox"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 4
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 95
        End With
        TFColl.Add(TF)
        ' The other columns CLS_AccountingSystemDAL writes and reads (its Id is the book's key).
        Return CLS_SinfCatalogBook.AddFields(TFColl, New String() {"esNOMBRE", "esDESCRIPCION", "esEmpresaConsolidadora", "lBloquearEditarPolizas"},
                                             New String() {"id_book_generico", "id_book_saldos", "id_book_presupuestos", "id_book_generico_origen",
                                                           "id_catalogo_cuentas", "id_catalogo_deptos", "id_balanza_comprobacion", "id_polizas_por_fecha",
                                                           "id_polizas_por_fecha_resumen", "id_aux_mensual", "id_aux_anual", "id_book_cta_depto",
                                                           "id_balanza_comprobacion_anual", "id_auxiliar_mensual_depto", "id_auxiliar_mensual_depto_nivel",
                                                           "id_auxiliar_anual_depto", "id_auxiliar_anual_depto_nivel", "id_polizas_por_fecha_resumen_depto",
                                                           "id_estado_resultados", "id_estado_resultados_depto", "id_balance_general"})
    End Function

#End Region
End Class
End Namespace
