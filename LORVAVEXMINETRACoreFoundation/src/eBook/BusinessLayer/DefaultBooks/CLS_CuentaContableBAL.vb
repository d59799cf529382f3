' Builds book definitions for several catalogs and passes deletions to a CLS_CuentaContableDAL
' that each instance owns. Each definition pairs book info with a template of field layouts. The
' catalogs are the chart of accounts, a copy of it whose name carries a suffix, a cash-flow
' accounts catalog and an account-to-department relation catalog. The shared
' GetTemplateFieldCollection supplies the account fields to three of the four structure builders,
' so one edit there changes all three; the relation builder uses its own collection, whose fields
' bind to other books. BookId and ConnectionString write straight into the same DAL object the
' delete methods call. Structure builders rethrow any failure as a new Exception that keeps the
' original as InnerException, while the delete methods let DAL exceptions pass through unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.Data

Namespace eBook.BusinessLayer.DefaultBooks

    ''' <summary>
    ''' Definición de la Lógica de Negocios para el Catalogo de la Cuenta Contable. 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class CLS_CuentaContableBAL : Inherits CLS_BaseDefaultBook

        ''' <summary>
        ''' GetBookStructure uses this text as both the book name and the header table name.
        ''' GetBookStructure, GetCuentaFlujoBookStructure and GetCatalogoBookStructure all use it as
        ''' the template Description, so changing it renames the template in all three.
        ''' </summary>
        Public Const BookName As String = "eCuentaContable"
        ''' <summary>
        ''' GetRelacionCuentaDeptoBookStructure writes the same text as literals and does not read
        ''' this constant or DetailTableNameRelCuentaDepto, so a rename has to be made in both
        ''' places to stay in step.
        ''' </summary>
        Public Const BookNameRelCuentaDepto As String = "eRelCuentaDepto"
        Public Const DetailTableNameRelCuentaDepto As String = "eRelCuentaDepto_Det"

        ' Nuevo
        Public Const BookNameCuentaFlujo As String = "eCuentaFlujo"
        ''' <summary>
        ''' Holds the same text as BookNameCuentaFlujo. GetCuentaFlujoBookStructure reads this
        ''' constant for both the book Name and the HeaderTableName, so the flow book and its header
        ''' table always share one name.
        ''' </summary>
        Public Const HeaderTableNameFlujo As String = "eCuentaFlujo"

        ''' <summary>
        ''' The auto-property creates one DAL per BAL instance when the object is built. The BookId
        ''' and ConnectionString properties and both delete methods all reach this one object, so
        ''' settings made through the properties stay with the instance that made them.
        ''' </summary>
        Private Property DAL As New CLS_CuentaContableDAL

        ''' <summary>
        ''' These are fixed ten-digit account keys published as public constants for callers; the
        ''' methods of this class do not take them as input.
        ''' </summary>
        Public Const CtaMayorBancos As String = "1120000000"
        Public Const CtaMayorClientes As String = "1140000000"
        Public Const CtaMayorProducts As String = "4140000000"
        Public Const CtaDescuentos As String = "4240000001"
        Public Const CtaIva16 As String = "2140000001"
        Public Const CtaPropina As String = "2130000001"
        Public Const CtaImpDerecho As String = "2141000002"
        Public Const Cta_IngresoPolizaApertura As String = "4340000001"
        Public Const Cta_PagoPolizaApertura As String = "1150000001"
        ''' <summary>
        ''' Only GetBookStructure stamps this value as the template Version; the flow,
        ''' suffixed-catalog and relation builders leave Version unset.
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.9.0"

        Public ApplicationPath As String = String.Empty

        ''' <summary>
        ''' BookDataSet and HelperDataTable start as Nothing and are never assigned by this class,
        ''' so callers must set them before any code reads them.
        ''' </summary>
        Public Property BookDataSet As CLS_BookDataset
        Public Property ProgressTable As GeneralTables.ProgressTableDataTable
        Public Property HelperDataTable As DataTable

        ''' <summary>
        ''' The constructor ensures every new instance has an empty progress table, so callers can
        ''' add rows without first checking ProgressTable for Nothing.
        ''' </summary>
        Public Sub New()

            If ProgressTable Is Nothing Then
                ProgressTable = New GeneralTables.ProgressTableDataTable
            End If
        End Sub


#Region "Propiedades"


        ''' <seealso cref="CLS_BaseDefaultBook.BookId"></seealso>
        ''' ''' <remarks></remarks>
        Overloads Property BookId() As String

            Get
                ' Overloads hides the base class BookId by signature instead of overriding it.
                ' Code that holds this object as a CLS_BaseDefaultBook reaches the base member,
                ' not this one, and never sees the value stored on the DAL.
                Return DAL.BookId
            End Get

            Set(ByVal value As String)

                ' The value is held only by the DAL; this class keeps no copy, so the getter
                ' always reflects what the DAL currently stores.
                DAL.BookId = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same pass-through pattern as BookId: it hides the base member of the same
        ''' name, and reading or writing goes straight to the DAL's ConnectionString.
        ''' </summary>
        Overloads Property ConnectionString() As String

            Get
                Return DAL.ConnectionString
            End Get

            Set(ByVal value As String)

                DAL.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Plantillas"

        ''' <summary>
        ''' Recupera la estructura del catálogo de Cuentas contables.
        ''' </summary>
        ''' <returns>El catalogo de cuentas contables con su definición de campos.</returns>        
        ''' <remarks></remarks>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Reslt As CLS_BookStructure
            Reslt = Nothing

            ' If any step throws, the catch rethrows, so the method either returns a fully built
            ' structure or raises an exception; Reslt being Nothing never reaches a caller.
            Try

                Dim StrucBook As New CLS_BookInfo

                With StrucBook

                    .Description = "Catálogo de cuentas contables."
                    ' For this catalog the book name and its header table name are the same
                    ' string, and no detail table is set, so the book has only a header section.
                    .HeaderTableName = BookName
                    .Name = BookName

                End With

                Dim StrucTemplate As New CLS_Template

                With StrucTemplate

                    .Description = BookName
                    .Version = TemplateVersion
                    ' GetTemplateFieldCollection builds new field objects on every call, so each
                    ' structure returned here gets its own field list and editing one leaves
                    ' earlier results untouched.
                    .Fields = GetTemplateFieldCollection()

                End With

                ' All four structure builders pass the same FUNCTIONS_EXPLODE value and differ
                ' only in the book info and template they supply.
                Reslt = New CLS_BookStructure(AssemblyName, StrucBook, ControlFunctions.GeneralFunctions.FUNCTIONS_EXPLODE, StrucTemplate)

            Catch ex As Exception
                ' The resource text is formatted with the original message, and the caught
                ' exception is kept as InnerException, so the stack trace of the first failure is
                ' not lost.
                Throw New Exception(String.Format(eBookResources.ErrorGeneric, ex.Message), ex)
            End Try

            Return Reslt
        End Function


        ''' <summary>
        ''' Recupera la Colección de Campos(eTemplate) de las Cuentas Contables Agregadas.
        ''' </summary>
        ''' <returns>La Colección de Campos(eTemplate) de las Cuentas Contables Agregadas.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            ' Declared Shared, so callers can get the field list without an instance and without a
            ' configured DAL; three instance builders in this class call it.
            Dim Reslt As CLS_Template_Field_Collection
            Reslt = New CLS_Template_Field_Collection()
            Dim Fields As New CLS_Template_Fields


            ' The object created on the declaration line is replaced at once. Each block below
            ' starts with its own New instance, so properties a block leaves unset do not carry
            ' over. For example, Unique = True on CveCtaContable would otherwise pass to
            ' NomCuentaContable, which never sets Unique.
            Fields = New CLS_Template_Fields

            With Fields
                ' Visible fields form a left column at X 5, each one 20 below the previous: 25,
                ' 45, 65 and so on up to 165. In the same order, TabIndex grows by 5 from 5 to 40.
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Número de Cuenta Contable"
                .FieldName = "CveCtaContable"
                .FieldType = ControlType.TextBox
                .Hide = False
                ' The account key is mandatory and is the only field in this collection with
                ' Unique set to True.
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                ' Every field in this collection uses section "E"; the relation template is the
                ' one that also places fields under "D".
                .SectionType = "E"
                .TabIndex = 5
                .Unique = True
                .Width = 112
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Nombre de Cuenta Contable"
                .FieldName = "NomCuentaContable"
                ' The name is a Memo of length 100 and width 400, more than three times the 112
                ' width every other field here uses.
                .FieldType = ControlType.Memo
                .Hide = False
                .isMandatory = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 400
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Naturaleza de la Cuenta"
                ' Letter holds "D", one of the two codes listed in Documentation. TipoCuenta below
                ' lists its codes in Validation instead, with Letter "M", so code that reads one
                ' property will not find the other's list.
                .Documentation = "D = Deudora, A = Acreedor"
                .FieldName = "Naturaleza"
                .FieldType = ControlType.LookUp
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "TipoCuenta"
                .Validation = "M = Mayor, D = Detalle"
                .FieldName = "TipoCuenta"
                .FieldType = ControlType.LookUp
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = "M"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Tipo Generación"
                ' The field is mandatory but has a DefaultValue of "Manual", so a new record
                ' already holds a value before the user types anything.
                .FieldName = "EsAutogenerada"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Unique = False
                .Width = 112
                .DefaultValue = "Manual"
            End With
            Reslt.Add(Fields)

            'Numero de cuenta cara sac
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "CveCtaSAC"
                .FieldName = "CveCtaSAC"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Unique = False
                .Width = 112
            End With
            Reslt.Add(Fields)
            'Desarrollo Contpaq


            'Cuenta de Sistema
            Fields = New CLS_Template_Fields
            ' IdCtaSistema is optional and not unique, so several accounts may carry the same
            ' system account value or none at all.
            With Fields
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Cuenta de Sistema"
                .FieldName = "IdCtaSistema"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Unique = False
                .Width = 112

            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "No de Cuenta Agro"
                .FieldName = "CveCtaAgro"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Unique = False
                .Width = 112
            End With
            Reslt.Add(Fields)
            'Configuración de campo para saber si maneja un centro de costo vacio

            Fields = New CLS_Template_Fields
            ' Every field in the second column sits at X 405 and has Hide = True. Y runs 25, 45,
            ' then jumps to 85 and rises by 20 up to 425, so 65 is skipped.
            With Fields
                .Coord_X = 405
                .Coord_Y = 25
                .Description = "Centro de costos Vacio"
                .FieldName = "IsCentroCostoVacio"
                .FieldType = ControlType.LookUp
                .Hide = True
                .isMandatory = False
                .Length = 50
                ' This lookup uses the word "No" as its Letter, not a single-character code like
                ' Naturaleza's "D" or TipoCuenta's "M".
                .Letter = "No"
                .Read_Only = False
                .SectionType = "E"
                ' TabIndex in the hidden column runs from 84 in steps of 4 up to 148 for
                ' ClaveUnidadNegocio. Example: NegociosId 88, ConceptoId 92, CentroDeCostoId 96.
                .TabIndex = 84
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 45
                .Description = "Segmento Negocios ID Contpaq"
                .FieldName = "NegociosId"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 88
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 85
                .Description = "Concepto ID Contpaq"
                .FieldName = "ConceptoId"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 92
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 105
                .Description = "Centro de Costo Id Contpaq"
                .FieldName = "CentroDeCostoId"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 96
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 125
                .Description = "Segmento Negocios"
                .FieldName = "SegmentoNegocios"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 100
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 145
                .Description = "Concepto"
                .FieldName = "Concepto"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 104
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 165
                .Description = "Tipo Polizas Id Contpaq"
                .FieldName = "TipoPolizasId"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 108
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 185
                .Description = "Cuenta Padre"
                .FieldName = "CveCtaPadre"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 112
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 205
                .Description = "Cuenta Natural"
                .FieldName = "CveCtaNatural"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 116
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 225
                .Description = "Centro de costos"
                .FieldName = "CveCentroCosto"
                ' The code lists here (centro de costos, clientes, productos and the rest) are
                ' Memo fields of length 100 but keep the narrow width of 112.
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 120
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 245
                .Description = "Clientes"
                .FieldName = "CveCliente"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 124
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 265
                .Description = "Productos"
                .FieldName = "CveProducto"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 128
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 285
                .Description = "Centro ViaTécnica"
                .FieldName = "CveCentroViaTecnica"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 132
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 305
                .Description = "Municipios"
                .FieldName = "ClaveMunicipio"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 136
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 325
                .Description = "Ingresos"
                .FieldName = "ClaveIngresos"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 140
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 345
                .Description = "Centro de Costos"
                .FieldName = "ClaveCentroCostos"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 144
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 365
                .Description = "Unidad de Negocio"
                .FieldName = "ClaveUnidadNegocio"
                .FieldType = ControlType.Memo
                .Hide = True
                .isMandatory = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 148
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 385
                .Description = "IsSubCuenta"
                .FieldName = "IsSubCuenta"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                ' IsSubCuenta, EsCuentaCheques and EntidadFinanciera all use TabIndex 10, the same
                ' value NomCuentaContable has, instead of continuing after 148.
                .TabIndex = 10
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 405
                .Description = "Es Cuenta de Cheques (SI/NO)"
                .FieldName = "EsCuentaCheques"
                ' This is the only LookUp_CheckBox field in the collection.
                .FieldType = ControlType.LookUp_CheckBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                ' DefaultValue takes a Boolean here, while EsAutogenerada and EntidadFinanciera
                ' assign strings, so the property must accept both kinds of value.
                .DefaultValue = False
                .Width = 112
            End With
            Reslt.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 405
                .Coord_Y = 425
                .Description = "EntidadFinanciera"
                .FieldName = "EntidadFinanciera"
                .FieldType = ControlType.TextBox
                .Hide = True
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
                .DefaultValue = String.Empty
            End With
            ' At this point 28 fields have been built by hand: 8 visible and 20 hidden. The call
            ' below passes two more name arrays, with 23 and 4 names, to
            ' CLS_SinfCatalogBook.AddFields, and whatever it returns is what this method returns.
            Reslt.Add(Fields)

            ' Below the form's fields, the columns CLS_CuentaContableDAL writes and reads (CamposCuenta, FillInfo).
            Return InternalBooks.CLS_SinfCatalogBook.AddFields(Reslt,
                New String() {"Descripcion", "CategoriaCuenta", "CveCtaEquivalencia", "CodAgrupacionSAT", "CodigoBancoSAT", "CtaBeneficiario",
                              "Nivel1", "Nivel2", "Nivel3", "Nivel4", "Nivel5", "Nivel6", "Nivel7", "Nivel8", "TextoNivel1", "TextoNivel2",
                              "TextoNivel3", "TextoNivel4", "TextoNivel5", "TextoNivel6", "TextoNivel7", "TextoNivel8", "CveCtaComplementaria"},
                New String() {"Id", "NivelSum", "IdCuentaPadre", "EsMonedaExtranjera"})
        End Function

        ''' <summary>
        ''' Recupera la estructura de Relacion de Cuentas - Departamentos 
        ''' </summary>
        ''' <returns>El catalogo de cuentas contables con su definición de campos.</returns>        
        ''' <remarks></remarks>
        Public Function GetRelacionCuentaDeptoBookStructure(ByVal AssemblyName As String, ByVal BookNames As String, ByVal CuentaBookName As String, ByVal DeptosBookName As String) As CLS_BookStructure
            Dim Reslt As CLS_BookStructure
            Reslt = Nothing

            Try

                Dim StrucBook As New CLS_BookInfo

                With StrucBook

                    .Description = "Catálogo Relación Cuentas Contables - Departamentos."

                    ' BookNames of Nothing throws NullReferenceException here, and the catch
                    ' rewraps it. Empty or all-blank input gets the fixed name, header table and
                    ' detail table.
                    If BookNames.ToString.Trim = String.Empty Then
                        .Name = "eRelCuentaDepto"
                        .HeaderTableName = "eRelCuentaDepto"
                        .DetailTableName = "eRelCuentaDepto_Det"
                    Else
                        ' With a suffix, only Name is set and the header and detail table names
                        ' stay unset. The untrimmed text is appended, so "01" gives
                        ' "eRelCuentaDepto01" while " 01" gives "eRelCuentaDepto 01".
                        .Name = String.Format("eRelCuentaDepto{0}", BookNames)
                    End If

                End With

                Dim StrucTemplate As New CLS_Template

                With StrucTemplate

                    ' Unlike the other builders, the template description follows the computed
                    ' book name, so it carries the suffix; no Version is set on this template.
                    .Description = StrucBook.Name
                    ' The two book names are not checked here; they are passed unchanged to the
                    ' field builder, which uses them only to request binding tables.
                    .Fields = GetRelacionCuentaDeptoTemplateFieldCollection(CuentaBookName, DeptosBookName)

                End With

                Reslt = New CLS_BookStructure(AssemblyName, StrucBook, ControlFunctions.GeneralFunctions.FUNCTIONS_EXPLODE, StrucTemplate)

            Catch ex As Exception
                Throw New Exception(String.Format(eBookResources.ErrorGeneric, ex.Message), ex)
            End Try

            Return Reslt
        End Function


        ''' <summary>
        ''' Builds four header fields bound to columns of the accounts book and two detail fields
        ''' bound to the departments book. It is an instance method, but it reads no instance state,
        ''' so the result depends only on the two book names.
        ''' </summary>
        Public Function GetRelacionCuentaDeptoTemplateFieldCollection(ByVal BookCuentas As String,
                                                                      ByVal BookDeptos As String) As CLS_Template_Field_Collection
            Dim Reslt As CLS_Template_Field_Collection
            Reslt = New CLS_Template_Field_Collection()

            Dim Fields As New CLS_Template_Fields

            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Número de Cuenta Contable"
                .FieldName = "CveCtaContable"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                ' Here the account key is a key field whose Unique is False, unlike the catalog
                ' template where the same field has Unique set to True.
                .TabIndex = 10
                .Unique = False
                .Width = 112

                .isKeyField = True
                ' A separate binding table is requested for each bound field. The column name is
                ' passed twice, and BindingField repeats it, so renaming a column means changing
                ' all three strings together.
                .BindingTable = CLS_CuentaContableDAL.GetBindingCuentas(BookCuentas, "CveCtaContable", "CveCtaContable")
                .BindingField = "CveCtaContable"
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Nombre de Cuenta Contable"
                .FieldName = "NomCuentaContable"
                .FieldType = ControlType.Memo
                .Hide = False
                .isMandatory = True
                .Length = 100
                .Letter = String.Empty
                ' Only CveCtaContable can be edited in the header; the name, Naturaleza and
                ' TipoCuenta are read-only and bound to the accounts-book columns of the same
                ' names.
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 15
                .Width = 400

                .isKeyField = False
                .BindingTable = CLS_CuentaContableDAL.GetBindingCuentas(BookCuentas, "NomCuentaContable", "NomCuentaContable")
                .BindingField = "NomCuentaContable"
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Naturaleza de la Cuenta"
                .Documentation = "D = Deudora, A = Acreedor"
                .FieldName = "Naturaleza"
                .FieldType = ControlType.LookUp
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = "D"
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112

                .isKeyField = False
                .BindingTable = CLS_CuentaContableDAL.GetBindingCuentas(BookCuentas, "Naturaleza", "Naturaleza")
                .BindingField = "Naturaleza"
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "TipoCuenta"
                .Validation = "M = Mayor, D = Detalle"
                .FieldName = "TipoCuenta"
                .FieldType = ControlType.LookUp
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = "M"
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112

                .isKeyField = False
                .BindingTable = CLS_CuentaContableDAL.GetBindingCuentas(BookCuentas, "TipoCuenta", "TipoCuenta")
                .BindingField = "TipoCuenta"
            End With
            Reslt.Add(Fields)


            '*************************************
            '*          Lista de Departamentos
            '*************************************
            Fields = New CLS_Template_Fields

            With Fields
                ' Detail fields use coordinates 0,0, so their position is not given by X and Y;
                ' they go in section "D", separate from the header fields above.
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "CveDepartamento"
                .FieldName = "CveDepartamento"
                .FieldType = ControlType.TextBox
                .Hide = False
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 5
                .Width = 112

                ' Within the detail section this is the only key field; NomDepartamento below is
                ' read-only and has isKeyField False.
                .isKeyField = True
                .BindingTable = CLS_DepartamentoDAL.GetBindingDepartamentos(BookDeptos, "CveCtaContable", "CveCtaContable")
                .BindingField = "CveCtaContable"
            End With
            Reslt.Add(Fields)


            Fields = New CLS_Template_Fields

            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "NomDepartamento"
                .FieldName = "NomDepartamento"
                .FieldType = ControlType.Memo
                .Hide = False
                .isMandatory = False
                ' NomDepartamento is a Memo of length 50, half the length of the Memo fields in
                ' the header.
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "D"
                .TabIndex = 10
                .Width = 112

                .isKeyField = False
                .BindingTable = CLS_DepartamentoDAL.GetBindingDepartamentos(BookDeptos, "NomCuentaContable", "NomCuentaContable")
                .BindingField = "NomCuentaContable"
            End With
            Reslt.Add(Fields)

            Return Reslt
        End Function


        ' Nuevo
        ''' <summary>
        ''' Recupera la estructura del catálogo de Cuentas de Flujo de Efectivo.
        ''' </summary>
        ''' <returns>El catalogo de cuentas de flujo de efectivo con su definición de campos.</returns>        
        ''' <remarks></remarks>
        Public Function GetCuentaFlujoBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Reslt As CLS_BookStructure
            Reslt = Nothing

            Try

                Dim StrucBook As New CLS_BookInfo

                With StrucBook

                    .Description = "Catálogo de cuentas contables de Flujo."
                    ' The flow book uses its own name for both the book and its header table, but
                    ' the template below is described as BookName and uses the account field
                    ' collection. Its rows therefore have exactly the same fields as the main
                    ' account catalog.
                    .HeaderTableName = HeaderTableNameFlujo
                    .Name = HeaderTableNameFlujo

                End With

                Dim StrucTemplate As New CLS_Template

                With StrucTemplate

                    ' No Version is set here, unlike GetBookStructure, which stamps
                    ' TemplateVersion.
                    .Description = BookName
                    .Fields = GetTemplateFieldCollection()

                End With

                Reslt = New CLS_BookStructure(AssemblyName, StrucBook, ControlFunctions.GeneralFunctions.FUNCTIONS_EXPLODE, StrucTemplate)

            Catch ex As Exception
                Throw New Exception(String.Format(eBookResources.ErrorGeneric, ex.Message), ex)
            End Try

            Return Reslt
        End Function

        ''' <summary>
        ''' Recupera la estructura del catálogo de Cuentas contables.
        ''' </summary>
        ''' <returns>El catalogo de cuentas contables con su definición de campos.</returns>        
        ''' <remarks></remarks>
        Public Function GetCatalogoBookStructure(ByVal AssemblyName As String,
                                                 ByVal BookNames As String) As CLS_BookStructure
            Dim Reslt As CLS_BookStructure
            Reslt = Nothing

            Try

                Dim StrucBook As New CLS_BookInfo

                With StrucBook

                    .Description = "Catálogo de cuentas contables."
                    ' String.Format treats a Nothing argument as empty, so BookNames of Nothing or
                    ' "" both give "eCuentaContable", the same name as BookName, where the
                    ' relation builder throws on Nothing. For example, "02" gives
                    ' "eCuentaContable02". No header table name is set for this book.
                    .Name = String.Format("eCuentaContable{0}", BookNames)
                    ' This is the only builder that sets MandatoryProcess and MandatoryParameters,
                    ' so only the suffixed catalog carries them.
                    .MandatoryProcess = "eAccount"
                    .MandatoryParameters = "eAccounts"

                End With

                Dim StrucTemplate As New CLS_Template

                With StrucTemplate

                    .Description = BookName
                    .Fields = GetTemplateFieldCollection()

                End With

                Reslt = New CLS_BookStructure(AssemblyName, StrucBook, ControlFunctions.GeneralFunctions.FUNCTIONS_EXPLODE, StrucTemplate)

            Catch ex As Exception
                Throw New Exception(String.Format(eBookResources.ErrorGeneric, ex.Message), ex)
            End Try

            Return Reslt
        End Function
#End Region

        ''' <summary>
        ''' Elimina una cuenta contable del catalogo que se especifique.
        ''' </summary>
        ''' <param name="CveCtaContable">Número de la Cuenta Contable a Eliminar.</param>
        ''' <param name="IsAccountingCatalog">Indica si la Cuenta pertenece al Catalogo Contable.</param>
        ''' <returns>Resultado de la eliminación de la cuenta contable.</returns>
        ''' <remarks></remarks>
        Public Function DeleteCuentaCatalogo(ByVal CveCtaContable As String,
                                             ByVal IsAccountingCatalog As Boolean) As Integer
            ' The integer from the DAL is returned unchanged. There is no Try block, so DAL
            ' exceptions reach the caller without the ErrorGeneric wrapping the structure builders
            ' add.
            Return DAL.DeleteCuentaCatalogo(CveCtaContable, IsAccountingCatalog)
        End Function

        ''' <summary>
        ''' Elimina una cuenta por su clave.
        ''' </summary>
        ''' <param name="CveCtaContable">Clave de la cuenta contable que se eliminará definitivamente.</param>
        ''' <returns>Resultado de la operación.</returns>
        ''' <remarks></remarks>
        Public Function DeleteCuenta(ByVal CveCtaContable As String) As Integer
            ' Like DeleteCuentaCatalogo, this forwards to the DAL owned by this instance and
            ' passes the key along without checking for empty or Nothing.
            Return DAL.DeleteCuenta(CveCtaContable)
        End Function

    End Class

End Namespace
