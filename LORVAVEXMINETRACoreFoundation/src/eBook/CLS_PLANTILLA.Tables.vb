Namespace eBook
    ''' <summary>
    ''' Tabla y columnas de plantilla (encabezado y campos) de la generación anterior.
    ''' </summary>
    Public Class TemplateConfTable
        ''' <summary>
        ''' Public Const values are copied into each calling assembly at compile time, so a changed
        ''' table or column name reaches other projects only after they are rebuilt.
        ''' </summary>
        Public Const tblName As String = "TEMPLATECONF"
        ''' <summary>
        ''' The value ALTO_PNLENC is what a query or row lookup receives, whatever the constant's
        ''' name suggests, so callers get that column.
        ''' </summary>
        Public Const fldAnchoPanel As String = "ALTO_PNLENC"
        Public Const fldAtomicFunction As String = "ATOMICFUNCTION"
        Public Const fldBNGFieldName As String = "BNGFIELDNAME"
        Public Const fldBNGTable As String = "BNGTABLE"
        Public Const fldCalcOrder As String = "CALCORDER"
        ''' <summary>
        ''' CVE_BLOQ is also the parameter name that CLS_IDRELACIONAL passes to its stored
        ''' procedures, so this template column and those calls use the same key name.
        ''' </summary>
        Public Const fldCodeTerminos As String = "CVE_BLOQ"
        Public Const fldComments As String = "COMMENTS"
        Public Const fldConfig As String = "CONFIG"
        Public Const fldDataID As String = "DATAID"
        ''' <summary>
        ''' The text DEFULTVALUE is used exactly as written; changing its spelling here would point
        ''' every query built from this constant at a different column name.
        ''' </summary>
        Public Const fldDefultvalue As String = "DEFULTVALUE"
        Public Const fldDescDoc As String = "DESC_DOC"
        Public Const fldFieldFather As String = "FIELDFATHER"
        Public Const fldFieldName As String = "FIELDNAME"
        Public Const fldFilter As String = "FILTER"
        ''' <summary>
        ''' fldFormID and fldPKClaveDoc both hold CVE_DOC, so either constant addresses the same
        ''' column, and changing one without the other splits them.
        ''' </summary>
        Public Const fldFormID As String = "CVE_DOC"
        Public Const fldFormula As String = "FORMULA"
        Public Const fldHour As String = "HOUR"
        ''' <summary>
        ''' INDEX is a reserved keyword in SQL Server, so any SQL text built with this column name
        ''' needs brackets or quotes around it to parse.
        ''' </summary>
        Public Const fldIndex As String = "INDEX"
        Public Const fldIsBaseField As String = "ISBASEFIELD"
        Public Const fldIsCombo As String = "ISCOMBO"
        Public Const fldIsDuplicate As String = "ISDUPLICATE"
        Public Const fldIsFieldFullWord As String = "ISFIELDFULLWORD"
        Public Const fldIsHidden As String = "ISHIDDEN"
        Public Const fldIsKey As String = "ISKEY"
        Public Const fldIsMultiple As String = "ISMULTIPLE"
        Public Const fldIsRdOnly As String = "ISRDONLY"
        Public Const fldIsRelated As String = "ISRELATED"
        Public Const fldIsRequired As String = "ISREQUIRED"
        Public Const fldIsTable As String = "ISTABLE"
        ''' <summary>
        ''' fldLastUser reads the column ULT_PASW, so a search for "last user" by column name will
        ''' not find it.
        ''' </summary>
        Public Const fldLastUser As String = "ULT_PASW"
        ''' <summary>
        ''' The value is spelled LENGHT, and queries receive exactly that text.
        ''' </summary>
        Public Const fldLenght As String = "LENGHT"
        Public Const fldLetter As String = "LETTER"
        Public Const fldName As String = "NAME"
        Public Const fldPKClaveDoc As String = "CVE_DOC"
        Public Const fldPassword As String = "PASSWORD"
        Public Const fldPasswordTable As String = "PASSWORDTABLE"
        Public Const fldPlantillaPadre As String = "PLANTILLAPADRE"
        Public Const fldSerieLogFolio As String = "SERIELOGFOLIO"
        Public Const fldSerieLogNumCtl As String = "SERIELOGNUMCTL"
        Public Const fldSource As String = "SOURCE"
        Public Const fldSpecialFunction As String = "SPECIALFUNCTION"
        Public Const fldSpecialValidation As String = "SPECIALVALIDATION"
        ''' <summary>
        ''' In TEMPLATECONF, fldStatus is ESTATUS, but the view and general-field classes map
        ''' fldStatus to TIPO_SEC, so code that swaps one class for another under the same member
        ''' name reads a different column.
        ''' </summary>
        Public Const fldStatus As String = "ESTATUS"
        Public Const fldTipoDoc As String = "TIPO_DOC"
        Public Const fldType As String = "TYPE"
        Public Const fldValidation As String = "VALIDATION"
        Public Const fldWebService As String = "WEBSERVICE"
        Public Const fldWidth As String = "WIDTH"
    End Class

    ''' <summary>
    ''' Tabla y columnas de campos de vista de una plantilla.
    ''' </summary>
    Public Class TemplateConfVistaTable
        ''' <summary>
        ''' TAB_VISTAS repeats many TEMPLATECONF column names and adds LINKAVISTA, which neither of
        ''' the other two template tables declares.
        ''' </summary>
        Public Const tblName As String = "TAB_VISTAS"
        Public Const fldAtomicFunction As String = "ATOMICFUNCTION"
        Public Const fldBNGFieldName As String = "BNGFIELDNAME"
        Public Const fldBNGTable As String = "BNGTABLE"
        Public Const fldCalcOrder As String = "CALCORDER"
        Public Const fldComments As String = "COMMENTS"
        Public Const fldConfig As String = "CONFIG"
        Public Const fldDataID As String = "DATAID"
        Public Const fldFieldFather As String = "FIELDFATHER"
        Public Const fldFieldName As String = "FIELDNAME"
        Public Const fldFilter As String = "FILTER"
        ''' <summary>
        ''' CVE_DOC has the same column name as TemplateConfTable.fldFormID, so the same document
        ''' key value can filter both tables.
        ''' </summary>
        Public Const fldFormID As String = "CVE_DOC"
        Public Const fldFormula As String = "FORMULA"
        Public Const fldIndex As String = "INDEX"
        Public Const fldIsBaseField As String = "ISBASEFIELD"
        Public Const fldIsHidden As String = "ISHIDDEN"
        Public Const fldIsKey As String = "ISKEY"
        Public Const fldIsRdOnly As String = "ISRDONLY"
        Public Const fldIsRelated As String = "ISRELATED"
        Public Const fldIsRequired As String = "ISREQUIRED"
        Public Const fldLetter As String = "LETTER"
        ''' <summary>
        ''' LINKAVISTA is declared only in this class, so code that handles all three field tables
        ''' the same way cannot use it.
        ''' </summary>
        Public Const fldLinkaVista As String = "LINKAVISTA"
        Public Const fldName As String = "NAME"
        Public Const fldSerieLogFolio As String = "SERIELOGFOLIO"
        Public Const fldSpecialFunction As String = "SPECIALFUNCTION"
        Public Const fldSpecialValidation As String = "SPECIALVALIDATION"
        ''' <summary>
        ''' This fldStatus maps to TIPO_SEC, not ESTATUS.
        ''' </summary>
        Public Const fldStatus As String = "TIPO_SEC"
        Public Const fldValidation As String = "VALIDATION"
    End Class

    ''' <summary>
    ''' Tabla y columnas de campos generales de una plantilla.
    ''' </summary>
    Public Class TemplateConfDataTable
        ''' <summary>
        ''' TAB_CPGRAL keeps the password and web-service columns of TEMPLATECONF but has no
        ''' formula, calculation-order or letter columns, so those constants exist only on the other
        ''' classes.
        ''' </summary>
        Public Const tblName As String = "TAB_CPGRAL"
        Public Const fldAtomicFunction As String = "ATOMICFUNCTION"
        Public Const fldBNGFieldName As String = "BNGFIELDNAME"
        Public Const fldBNGTable As String = "BNGTABLE"
        Public Const fldComments As String = "COMMENTS"
        Public Const fldConfig As String = "CONFIG"
        Public Const fldDataID As String = "DATAID"
        Public Const fldFieldFather As String = "FIELDFATHER"
        Public Const fldFieldName As String = "FIELDNAME"
        Public Const fldFilter As String = "FILTER"
        Public Const fldFormID As String = "CVE_DOC"
        Public Const fldIndex As String = "INDEX"
        Public Const fldIsBaseField As String = "ISBASEFIELD"
        Public Const fldIsDuplicate As String = "ISDUPLICATE"
        Public Const fldIsHidden As String = "ISHIDDEN"
        Public Const fldIsKey As String = "ISKEY"
        Public Const fldIsRdOnly As String = "ISRDONLY"
        Public Const fldIsRelated As String = "ISRELATED"
        Public Const fldIsRequired As String = "ISREQUIRED"
        Public Const fldName As String = "NAME"
        Public Const fldPassword As String = "PASSWORD"
        Public Const fldPasswordTable As String = "PASSWORDTABLE"
        Public Const fldSerieLogFolio As String = "SERIELOGFOLIO"
        Public Const fldSpecialFunction As String = "SPECIALFUNCTION"
        Public Const fldSpecialValidation As String = "SPECIALVALIDATION"
        ''' <summary>
        ''' Same TIPO_SEC mapping as the view table.
        ''' </summary>
        Public Const fldStatus As String = "TIPO_SEC"
        Public Const fldWebService As String = "WEBSERVICE"
    End Class

    ''' <summary>
    ''' Tabla y columnas de textos de ayuda de los campos.
    ''' </summary>
    Public Class HELPFIELDTABLE
        ''' <summary>
        ''' Help rows combine TEMPLATEID, TABID and FIELDNAME, so finding one field's help text
        ''' needs all three values.
        ''' </summary>
        Public Const tblName As String = "HELPFIELD"
        Public Const fldFieldName As String = "FIELDNAME"
        Public Const fldHelpText As String = "HELPTEXT"
        Public Const fldTabId As String = "TABID"
        Public Const fldTemplateID As String = "TEMPLATEID"
    End Class

    ''' <summary>
    ''' Tabla y columnas de ayudas (tablas de consulta): la misma Tab_Est de eBOOK.DataLayer.CLS_TAB_EST.
    ''' </summary>
    Public Class TABHELPTABLE
        Public Const tblName As String = "Tab_Est"
        ''' <summary>
        ''' The help-table field name is read from the Valor1 column, so the member name and the
        ''' column name do not match.
        ''' </summary>
        Public Const fldFieldname As String = "Valor1"
        ''' <summary>
        ''' Tab_Est_Id is the row id column, and Tab_Nom names the table that each help entry
        ''' belongs to.
        ''' </summary>
        Public Const fldId As String = "Tab_Est_Id"
        Public Const fldTablename As String = "Tab_Nom"
    End Class

    ''' <summary>
    ''' Textos de las plantillas de la generación anterior.
    ''' </summary>
    Public Module ModPlantillaTexts
        Public Const STR_APP_NAME As String = "MINETRA"
        ' Tipos de control de los campos fijos.
        Public Const STR_TXTOBJ As String = "Captura de texto"
        Public Const STR_CMBOBJ As String = "Lista de selección"
        Public Const STR_GRDOBJ As String = "Tabla de captura"
        ' Campos fijos del encabezado de una plantilla.
        Public Const STR_TEM_TIPDOC As String = "Tipo de documento"
        ''' <summary>
        ''' Each fixed header field comes as a pair: the constant without a suffix is the label
        ''' shown to users, and the _Nombre constant is the internal TEM_ key, so both values must
        ''' be kept in step.
        ''' </summary>
        Public Const STR_TEM_TIPDOC_Nombre As String = "TEM_TIPDOC"
        ''' <summary>
        ''' The label is Área with an accent; the key TEM_AREA has none, so lookups should use the
        ''' key.
        ''' </summary>
        Public Const STR_TEM_AREA As String = "Área"
        Public Const STR_TEM_AREA_Nombre As String = "TEM_AREA"
        Public Const STR_TEM_ELABORO As String = "Elaboró"
        Public Const STR_TEM_ELABORO_Nombre As String = "TEM_ELABORO"
        Public Const STR_TEM_REVISO As String = "Revisó"
        Public Const STR_TEM_REVISO_Nombre As String = "TEM_REVISO"
        Public Const STR_TEM_AUTORIZO As String = "Autorizó"
        Public Const STR_TEM_AUTORIZO_Nombre As String = "TEM_AUTORIZO"
        ''' <summary>
        ''' The label Términos has an accent, while its key TEM_TERMINOS is plain ASCII.
        ''' </summary>
        Public Const STR_TEM_TERMINOS As String = "Términos"
        Public Const STR_TEM_TERMINOS_Nombre As String = "TEM_TERMINOS"
        Public Const STR_TEM_SUBTIPDOC As String = "Subtipo de documento"
        Public Const STR_TEM_SUBTIPDOC_Nombre As String = "TEM_SUBTIPDOC"
        Public Const STR_TEM_ESTADO As String = "Estado"
        Public Const STR_TEM_ESTADO_Nombre As String = "TEM_ESTADO"
        ''' <summary>
        ''' The label Número interno pairs with the key TEM_NUMINT, the last of the header fields
        ''' declared here.
        ''' </summary>
        Public Const STR_TEM_NUMINT As String = "Número interno"
        Public Const STR_TEM_NUMINT_Nombre As String = "TEM_NUMINT"
    End Module
End Namespace
