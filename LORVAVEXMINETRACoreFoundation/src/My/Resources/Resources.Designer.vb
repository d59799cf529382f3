Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Devuelve la instancia de ResourceManager almacenada en caché utilizada por esta clase.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.CoreFoundation.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplaza la propiedad CurrentUICulture del subproceso actual para todas las
        '''  búsquedas de recursos mediante esta clase de recurso fuertemente tipado.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property lorvavex() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lorvavex", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property file_excel() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("file_excel", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property [error]() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("error", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property excel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("excel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_add", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property layOutAndChanges() As String
            Get
                Return ResourceManager.GetString("layOutAndChanges", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property layout() As String
            Get
                Return ResourceManager.GetString("layout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property reload() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reload", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property select_file() As String
            Get
                Return ResourceManager.GetString("select_file", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property zarry() As String
            Get
                Return ResourceManager.GetString("zarry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_01() As String
            Get
                Return ResourceManager.GetString("cadena_01", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_02() As String
            Get
                Return ResourceManager.GetString("cadena_02", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_03() As String
            Get
                Return ResourceManager.GetString("cadena_03", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_04() As String
            Get
                Return ResourceManager.GetString("cadena_04", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_05() As String
            Get
                Return ResourceManager.GetString("cadena_05", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_06() As String
            Get
                Return ResourceManager.GetString("cadena_06", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_07() As String
            Get
                Return ResourceManager.GetString("cadena_07", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_08() As String
            Get
                Return ResourceManager.GetString("cadena_08", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_09() As String
            Get
                Return ResourceManager.GetString("cadena_09", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_10() As String
            Get
                Return ResourceManager.GetString("cadena_10", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_11() As String
            Get
                Return ResourceManager.GetString("cadena_11", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_12() As String
            Get
                Return ResourceManager.GetString("cadena_12", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_13() As String
            Get
                Return ResourceManager.GetString("cadena_13", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_14() As String
            Get
                Return ResourceManager.GetString("cadena_14", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property Myimage() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Myimage", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property package() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("package", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleCreateLinkFromClipboard() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleCreateLinkFromClipboard", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleCreateEmbed() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleCreateEmbed", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleCreateLink() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleCreateLink", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleEmbedFromClipboard() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleEmbedFromClipboard", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleInsertObject() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleInsertObject", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleInsertObjectDisabled() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleInsertObjectDisabled", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleLinks() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleLinks", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property dbOleUpdateLinks() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("dbOleUpdateLinks", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_docx() As String
            Get
                Return ResourceManager.GetString("file_docx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_pptx() As String
            Get
                Return ResourceManager.GetString("file_pptx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_xlsx() As String
            Get
                Return ResourceManager.GetString("file_xlsx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_PPT_AMENDED() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_PPT_AMENDED", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_DOC_AMENDED() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_DOC_AMENDED", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_DOCX_AMENDED() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_DOCX_AMENDED", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_OLE_COMPOUND() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_OLE_COMPOUND", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_XLS_AMENDED() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_XLS_AMENDED", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_XLSX_AMENDED() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_XLSX_AMENDED", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property archivo_01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("archivo_01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property archivo_02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("archivo_02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_doc() As String
            Get
                Return ResourceManager.GetString("file_doc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_ppt() As String
            Get
                Return ResourceManager.GetString("file_ppt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property file_xls() As String
            Get
                Return ResourceManager.GetString("file_xls", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_15() As String
            Get
                Return ResourceManager.GetString("cadena_15", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_16() As String
            Get
                Return ResourceManager.GetString("cadena_16", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_17() As String
            Get
                Return ResourceManager.GetString("cadena_17", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_18() As String
            Get
                Return ResourceManager.GetString("cadena_18", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_19() As String
            Get
                Return ResourceManager.GetString("cadena_19", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_20() As String
            Get
                Return ResourceManager.GetString("cadena_20", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_21() As String
            Get
                Return ResourceManager.GetString("cadena_21", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_22() As String
            Get
                Return ResourceManager.GetString("cadena_22", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property mini_loader() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mini_loader", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_XLS_COMPOUND() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_XLS_COMPOUND", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property FILE_PDF() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FILE_PDF", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property archivo_03() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("archivo_03", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Byte[].
        '''</summary>
        Friend ReadOnly Property archivo_04() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("archivo_04", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Busca una cadena adaptada.
        '''</summary>
        Friend ReadOnly Property cadena_23() As String
            Get
                Return ResourceManager.GetString("cadena_23", resourceCulture)
            End Get
        End Property
        ' eBook core
        Friend ReadOnly Property CodigosPostales() As String
            Get
                Return ResourceManager.GetString("CodigosPostales", resourceCulture)
            End Get
        End Property
        Friend ReadOnly Property templateSystemSQLSTR() As String
            Get
                Return ResourceManager.GetString("templateSystemSQLSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getEncTableNameSTR() As String
            Get
                Return ResourceManager.GetString("getEncTableNameSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getDetTableNameSTR() As String
            Get
                Return ResourceManager.GetString("getDetTableNameSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getInternalBookIdSTR() As String
            Get
                Return ResourceManager.GetString("getInternalBookIdSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SELECTSTR() As String
            Get
                Return ResourceManager.GetString("SELECTSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getAllPagesSQLSTR() As String
            Get
                Return ResourceManager.GetString("getAllPagesSQLSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getAllPagesSQLSTR2() As String
            Get
                Return ResourceManager.GetString("getAllPagesSQLSTR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getAllPagesSQLSTR3() As String
            Get
                Return ResourceManager.GetString("getAllPagesSQLSTR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getEncSQLSTR1() As String
            Get
                Return ResourceManager.GetString("getEncSQLSTR1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getEncSQLSTR2() As String
            Get
                Return ResourceManager.GetString("getEncSQLSTR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property insertPageSQLSTR() As String
            Get
                Return ResourceManager.GetString("insertPageSQLSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property insertPageTableSQLSTR() As String
            Get
                Return ResourceManager.GetString("insertPageTableSQLSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property updatePageSQLSTR1() As String
            Get
                Return ResourceManager.GetString("updatePageSQLSTR1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property updatePageSQLSTR2() As String
            Get
                Return ResourceManager.GetString("updatePageSQLSTR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property updatePageTableSQLSTR() As String
            Get
                Return ResourceManager.GetString("updatePageTableSQLSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property deletePageSQLSTR1() As String
            Get
                Return ResourceManager.GetString("deletePageSQLSTR1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property deletePageSQLSTR2() As String
            Get
                Return ResourceManager.GetString("deletePageSQLSTR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property deletePageSQLSTR3() As String
            Get
                Return ResourceManager.GetString("deletePageSQLSTR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property METHODSTR() As String
            Get
                Return ResourceManager.GetString("METHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERRORSTR() As String
            Get
                Return ResourceManager.GetString("ERRORSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERRORCAPTIONSTR() As String
            Get
                Return ResourceManager.GetString("ERRORCAPTIONSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WarningSTR() As String
            Get
                Return ResourceManager.GetString("WarningSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQINSERTSTR() As String
            Get
                Return ResourceManager.GetString("REQINSERTSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property currentCONFIGERRSTR() As String
            Get
                Return ResourceManager.GetString("currentCONFIGERRSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property insertsqlMETHODSTR() As String
            Get
                Return ResourceManager.GetString("insertsqlMETHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property updateMETHODSTR() As String
            Get
                Return ResourceManager.GetString("updateMETHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property currentTable0() As String
            Get
                Return ResourceManager.GetString("currentTable0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property currentRecordErrorSTR() As String
            Get
                Return ResourceManager.GetString("currentRecordErrorSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property foreignDataErrorSTR() As String
            Get
                Return ResourceManager.GetString("foreignDataErrorSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property checkDataIndicationsSTR() As String
            Get
                Return ResourceManager.GetString("checkDataIndicationsSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property foreignDataMETHODSTR() As String
            Get
                Return ResourceManager.GetString("foreignDataMETHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property checkBookSTR() As String
            Get
                Return ResourceManager.GetString("checkBookSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getInternalBookSTR() As String
            Get
                Return ResourceManager.GetString("getInternalBookSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getEncTableNameMETHODSTR() As String
            Get
                Return ResourceManager.GetString("getEncTableNameMETHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mastertableNOTFOUNDSTR() As String
            Get
                Return ResourceManager.GetString("mastertableNOTFOUNDSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property getAllPagesMETHODSTR() As String
            Get
                Return ResourceManager.GetString("getAllPagesMETHODSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property deleteLogicSTR() As String
            Get
                Return ResourceManager.GetString("deleteLogicSTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionRegistry() As String
            Get
                Return ResourceManager.GetString("ExceptionRegistry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property sqlUpdateBookHeader() As String
            Get
                Return ResourceManager.GetString("sqlUpdateBookHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property sqlUpdateFileData() As String
            Get
                Return ResourceManager.GetString("sqlUpdateFileData", resourceCulture)
            End Get
        End Property

        Friend Class Messages
            Friend Shared ReadOnly Property Msg() As String
                Get
                    Return ResourceManager.GetString("Messages_Msg", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property ErrorControls() As String
                Get
                    Return ResourceManager.GetString("Messages_ErrorControls", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property cadSplitText() As String
                Get
                    Return ResourceManager.GetString("Messages_cadSplitText", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property SepSelFilter() As String
                Get
                    Return ResourceManager.GetString("Messages_SepSelFilter", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property typeCharDate() As String
                Get
                    Return ResourceManager.GetString("Messages_typeCharDate", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property labelFilter() As String
                Get
                    Return ResourceManager.GetString("Messages_labelFilter", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property closeQuote() As String
                Get
                    Return ResourceManager.GetString("Messages_closeQuote", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property labelFilterValue() As String
                Get
                    Return ResourceManager.GetString("Messages_labelFilterValue", resourceCulture)
                End Get
            End Property
        End Class

        Friend Class MissingLocal
            Friend Shared ReadOnly Property Cls_View_msg_1() As String
                Get
                    Return ResourceManager.GetString("MissingLocal_Cls_View_msg_1", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property Cls_View_msg_2() As String
                Get
                    Return ResourceManager.GetString("MissingLocal_Cls_View_msg_2", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property Cls_View_msg_3() As String
                Get
                    Return ResourceManager.GetString("MissingLocal_Cls_View_msg_3", resourceCulture)
                End Get
            End Property
            Friend Shared ReadOnly Property Cls_View_msg_4() As String
                Get
                    Return ResourceManager.GetString("MissingLocal_Cls_View_msg_4", resourceCulture)
                End Get
            End Property
        End Class

        
        Friend ReadOnly Property CreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("CreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PassCreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("PassCreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WelraviaCreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("WelraviaCreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property UpgradeScript() As String
            Get
                Return ResourceManager.GetString("UpgradeScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PassUpgradeScript() As String
            Get
                Return ResourceManager.GetString("PassUpgradeScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WelraviaUpgradeScript() As String
            Get
                Return ResourceManager.GetString("WelraviaUpgradeScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SPUpdateRelationalCreateScript() As String
            Get
                Return ResourceManager.GetString("SPUpdateRelationalCreateScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SPSaveRelationalCreateScript() As String
            Get
                Return ResourceManager.GetString("SPSaveRelationalCreateScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SplitFunctionCreateScript() As String
            Get
                Return ResourceManager.GetString("SplitFunctionCreateScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MinetraCreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("MinetraCreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MinetraUpgradeScript() As String
            Get
                Return ResourceManager.GetString("MinetraUpgradeScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SELECTPROCNASALOCALLICENSE() As String
            Get
                Return ResourceManager.GetString("SELECTPROCNASALOCALLICENSE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DELETEPROCNASALOCALLICENSE() As String
            Get
                Return ResourceManager.GetString("DELETEPROCNASALOCALLICENSE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Bg59msVwqpHhIRufawNvdb() As String
            Get
                Return ResourceManager.GetString("_Bg59msVwqpHhIRufawNvdb", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Bjmq4XVmogqlWniEkixGep() As String
            Get
                Return ResourceManager.GetString("_Bjmq4XVmogqlWniEkixGep", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _IFzmNLa7YmU5TVQoOKoD58() As String
            Get
                Return ResourceManager.GetString("_IFzmNLa7YmU5TVQoOKoD58", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Bk5U4fjouffH2bjTsCj6bo() As String
            Get
                Return ResourceManager.GetString("_Bk5U4fjouffH2bjTsCj6bo", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

' Texts of the CRM and Front modules (CRM.My.Resources, Front.My.Resources), read from the same .resx.
Namespace CRM.My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Friend ReadOnly Property CRM_ModuleDescription() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CRM_ModuleDescription", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CLS_CRM() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CLS_CRM", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CLS_Client() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CLS_Client", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property BaseReports_Methods() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_BaseReports_Methods", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Libro_Proveedores() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Libro_Proveedores", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Libro_Oficinas_Venta() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Libro_Oficinas_Venta", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Libro_Ejecutivos_Venta() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Libro_Ejecutivos_Venta", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Libro_Gestion_Campanas() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Libro_Gestion_Campanas", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Cap_SegmentAnalytic() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Cap_SegmentAnalytic", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptBook_CampainManagment() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptBook_CampainManagment", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptBook_EndUserName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptBook_EndUserName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptClientBirthDate() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptClientBirthDate", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptClientCode() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptClientCode", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptClientStatus() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptClientStatus", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptColumn_Folder() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptColumn_Folder", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptFields_ClientsBook() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptFields_ClientsBook", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptFields_ClientsBookName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptFields_ClientsBookName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptFields_ClientsBookSurname() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptFields_ClientsBookSurname", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptFields_ClientsBookSurnameName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_CaptFields_ClientsBookSurnameName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrM_PO_Invalid_BooksInfo() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ErrM_PO_Invalid_BooksInfo", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldID() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldID", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldBookId() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldBookId", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldPageName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldPageName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldPageDescription() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldPageDescription", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldRelationFieldName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldRelationFieldName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldRelationType() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldRelationType", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property FieldViewId() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_FieldViewId", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLGetCustomerAdditional_By_Id() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLGetCustomerAdditional_By_Id", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLSeparadorRestricciones() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLSeparadorRestricciones", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLAsignacionIgualQue() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLAsignacionIgualQue", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLAsignacionSimilarA() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLAsignacionSimilarA", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQL1isEqual1() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQL1isEqual1", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLSelectFiltradoConOrden() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLSelectFiltradoConOrden", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLSelectFiltradoOrdenSimple() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_SQLSelectFiltradoOrdenSimple", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportInitSQL() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportInitSQL", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportLibro() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportLibro", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportSelectSQLstr() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportSelectSQLstr", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportSelectSQLstrstr() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportSelectSQLstrstr", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportSelectSQLstrnum() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportSelectSQLstrnum", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportFromSQL() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportFromSQL", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property ReportWhereSQL() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_ReportWhereSQL", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_No_Existe_Libro_Sistema() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_No_Existe_Libro_Sistema", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_No_Existe_Libro_Reporte() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_No_Existe_Libro_Reporte", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Obtener_Entidad() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Obtener_Entidad", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Datatable_Invalido() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Datatable_Invalido", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_ObjetoNulo_Para_Insertar() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_ObjetoNulo_Para_Insertar", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_ObjetoNulo_Para_Buscar() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_ObjetoNulo_Para_Buscar", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Insertar_Objeto_BD() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Insertar_Objeto_BD", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Actualizar_Objeto_BD() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Actualizar_Objeto_BD", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Buscar_Objetos() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Buscar_Objetos", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property Error_Obtener_datatable() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Error_Obtener_datatable", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
    End Module

    Friend NotInheritable Class Common
        
        Friend Shared ReadOnly Property CaptMsg_RemoveBook() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMsg_RemoveBook", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgErr_VerifyTemplate() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_MsgErr_VerifyTemplate", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptName() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptName", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptClientSurname() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptClientSurname", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptClientType() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptClientType", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptClientStatus() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptClientStatus", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptClientCode() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptClientCode", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptClientBirthDate() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptClientBirthDate", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NameBook_ClientsBook() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_NameBook_ClientsBook", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NameBook_MarketSegment() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_NameBook_MarketSegment", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NameBook_Status() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_NameBook_Status", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Maestro() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Maestro", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Table() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Table", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Countries() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Countries", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_States() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_States", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Supplier() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Supplier", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Clients() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Clients", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_MarketSegment() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_MarketSegment", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_Status() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_Status", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_CoreBusines() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_CoreBusines", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_EndUser() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_EndUser", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_SalesOffice() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_SalesOffice", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_SalesOfficeExecutive() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_SalesOfficeExecutive", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_BasicReports() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_BasicReports", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMenu_ClientSubset() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMenu_ClientSubset", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_Mngr() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_Mngr", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_Rpts() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_Rpts", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_GestionRpt() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_GestionRpt", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_GestionRptByClient() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_GestionRptByClient", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_Visit() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_Visit", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptMnu_ZoneGestionRpt() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptMnu_ZoneGestionRpt", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptBook_ListOfClients() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptBook_ListOfClients", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptBook_SalesVendorsRpts() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptBook_SalesVendorsRpts", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptBook_CampainGestion() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptBook_CampainGestion", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CaptSegment_Analytic() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CRM_Common_CaptSegment_Analytic", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
    End Class
End Namespace

Namespace Front.My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Friend ReadOnly Property CaptAsm_Front() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Front_CaptAsm_Front", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property OpenMethod() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Front_OpenMethod", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CLS_GeneralConfig() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Front_CLS_GeneralConfig", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptBook_Table() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Front_CaptBook_Table", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
        
        Friend ReadOnly Property CaptBook_CoreBusiness() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Front_CaptBook_CoreBusiness", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property
    End Module
End Namespace

'eBook books: internal and default books
Namespace My.Resources
    Partial Friend Module Resources

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RAZON_SOCIAL_PATRON() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RAZON_SOCIAL_PATRON", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RFC_PATRON() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_RFC_PATRON", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_ID() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_ID", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_NAME() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_NAME", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP_EMP_NAME_DOC() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CURP_EMP_NAME_DOC", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_1() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_1", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_2() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_EMP_LNAME_2", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property FE_GEN_TEMPLATE_FIELDS_ISSTOCKOWNER_DESCR() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("FE_GEN_TEMPLATE_FIELDS_ISSTOCKOWNER_DESCR", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TFF() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TFF", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_TT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BRANCH_DEPOSIT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BRANCH_DEPOSIT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK_ACCOUNT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_BANK_ACCOUNT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_EMP_TEMPLATE_FIELDS_DESCR_PAYMENT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_EMP_TEMPLATE_FIELDS_DESCR_PAYMENT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SDI() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SDI", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SD() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SD", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CONTR_DATE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_CONTR_DATE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PROM_DATE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PROM_DATE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_OUTCOME_DATE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_JOB_OUTCOME_DATE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SOC_SECURITY() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SOC_SECURITY", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_TIME_JOURNEY() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_TIME_JOURNEY", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGION() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGION", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGIS_LOC() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_REGIS_LOC", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ENTIDAD_FEDERATIVA() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ENTIDAD_FEDERATIVA", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PAIS() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PAIS", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO_DOCS() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_NO_EMPLEADO_DOCS", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_DOB_GEN() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_DOB_GEN", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_JOB_GEN() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_SER_JOB_GEN", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PLACE_TYPE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_PLACE_TYPE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ZIP_CODE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_ZIP_CODE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_MAIN_ACT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_DESCR_MAIN_ACT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUMNUM() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUMNUM", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM_EXPR() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_ALFANUM_EXPR", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_SMALLINT() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_SMALLINT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_DATE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_TYPE_DATE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property FE_TEMPLATE_FIELDS_TYPE_RECEPTION_DATE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("FE_TEMPLATE_FIELDS_TYPE_RECEPTION_DATE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_ERR() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GEN_EMPLOYEE_TEMPLATE_FIELDS_ERR", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_GET_EMPLOYEE_BOOK_STRUCTURE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_GET_EMPLOYEE_BOOK_STRUCTURE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_SAVE_EMPLOYEE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_SAVE_EMPLOYEE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property NE_SAVE_EMPLOYEE_NOT_SPECIFIED() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("NE_SAVE_EMPLOYEE_NOT_SPECIFIED", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SE_GEN_DEFAULT_INTEGRADORES_NAME() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SE_GEN_DEFAULT_INTEGRADORES_NAME", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SE_GEN_EMPLOYEE_INTEGRADOR_DESCR() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SE_GEN_EMPLOYEE_INTEGRADOR_DESCR", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SE_GEN_EMPLOYEE_SUBCONJUNTO_TITLE() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SE_GEN_EMPLOYEE_SUBCONJUNTO_TITLE", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MSG_12() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ERROR_MSG_12", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MSG_116() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ERROR_MSG_116", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MSG_117() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ERROR_MSG_117", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MSG_55() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ERROR_MSG_55", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MSG_40() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ERROR_MSG_40", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ScheduleConfig() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ScheduleConfig", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionInformation() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ExceptionInformation", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property ConfigSchedulerInfoNully() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("ConfigSchedulerInfoNully", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SemaphoreBookNotNull() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SemaphoreBookNotNull", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property UpdateEventException() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("UpdateEventException", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property DoctosPorFirmar() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("DoctosPorFirmar", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property CLS_iCicloDocDevuelto_SQL() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CLS_iCicloDocDevuelto_SQL", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property CLS_iCicloDocDevuelto_SQL_TRIGGER() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("CLS_iCicloDocDevuelto_SQL_TRIGGER", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SqlReporteConfiguracionCicloFirmas1() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SqlReporteConfiguracionCicloFirmas1", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SqlReporteSolicitaIncorporacion() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SqlReporteSolicitaIncorporacion", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SqlReporteSolicitaModificacion() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SqlReporteSolicitaModificacion", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SqlReporteSolicitaHistorial() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SqlReporteSolicitaHistorial", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property SqlReporteSolicitaFirmas() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("SqlReporteSolicitaFirmas", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property EntidadFed() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("EntidadFed", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property Municipio() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Municipio", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property Scriptscolonias() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("Scriptscolonias", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property rpt_DefaultBooks_AuxMensual_DeptoNivel() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("rpt_DefaultBooks_AuxMensual_DeptoNivel", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property rpt_DefaultBooks_AuxAnual_Depto() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("rpt_DefaultBooks_AuxAnual_Depto", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property rpt_DefaultBooks_AuxAnual_DeptoNivel() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("rpt_DefaultBooks_AuxAnual_DeptoNivel", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property rpt_DefaultBooks_AuxiliarDeCuentasAnios() As String
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("rpt_DefaultBooks_AuxiliarDeCuentasAnios", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
            End Get
        End Property

        Friend ReadOnly Property reporte_auxiliar_mensual_depto_nivel() As Byte()
            Get
                Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("reporte_auxiliar_mensual_depto_nivel", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), Byte())
            End Get
        End Property

        Friend ReadOnly Property reporte_auxiliar_anual_depto() As Byte()
            Get
                Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("reporte_auxiliar_anual_depto", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), Byte())
            End Get
        End Property

        Friend ReadOnly Property reporte_auxiliar_anual_depto_nivel() As Byte()
            Get
                Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("reporte_auxiliar_anual_depto_nivel", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), Byte())
            End Get
        End Property

        Friend ReadOnly Property reporte_auxiliar_rango_anios() As Byte()
            Get
                Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("reporte_auxiliar_rango_anios", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), Byte())
            End Get
        End Property

        Friend NotInheritable Class UIModule

            Friend Shared ReadOnly Property Img_ClaveGenerica() As System.Drawing.Bitmap
                Get
                    Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("UIModule_Img_ClaveGenerica", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), System.Drawing.Bitmap)
                End Get
            End Property

            Friend Shared ReadOnly Property Img_ClaveSAT() As System.Drawing.Bitmap
                Get
                    Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("UIModule_Img_ClaveSAT", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), System.Drawing.Bitmap)
                End Get
            End Property

            Friend Shared ReadOnly Property Img_Comprobante() As System.Drawing.Bitmap
                Get
                    Return CType(Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetObject("UIModule_Img_Comprobante", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture), System.Drawing.Bitmap)
                End Get
            End Property

            Friend Shared ReadOnly Property MINETRA_ACTUALIZA_NIVELES() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("UIModule_MINETRA_ACTUALIZA_NIVELES", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

        End Class

        Friend NotInheritable Class iCatalogoConfig

            Friend Shared ReadOnly Property FieldName_1() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldName_1", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldName_2() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldName_2", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldName_3() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldName_3", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldName_4() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldName_4", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldName_5() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldName_5", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldDescription_1() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldDescription_1", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldDescription_2() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldDescription_2", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldDescription_3() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldDescription_3", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldDescription_4() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldDescription_4", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldDescription_5() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldDescription_5", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property DevExpress_TextBox() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_DevExpress_TextBox", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property DevExpress_DropDown() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_DevExpress_DropDown", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property DevExpress_DropDownCode() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_DevExpress_DropDownCode", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldLetter() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldLetter", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

            Friend Shared ReadOnly Property FieldLetterSub() As String
                Get
                    Return Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.ResourceManager.GetString("iCatalogoConfig_FieldLetterSub", Global.LORVAVEX.MINETRA.CoreFoundation.My.Resources.Resources.Culture)
                End Get
            End Property

        End Class


    End Module
End Namespace

''' <summary>
''' Database scripts kept as text files (Scripts\*.sql) and read as strings.
''' </summary>
Namespace My.Resources

    Partial Friend Module Resources
        
        Friend ReadOnly Property LicenseCreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("LicenseCreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CatalogosCreateDatabaseScript() As String
            Get
                Return ResourceManager.GetString("CatalogosCreateDatabaseScript", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BDCurrentVersion() As String
            Get
                Return ResourceManager.GetString("BDCurrentVersion", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property InitialScriptSecuritySeg() As String
            Get
                Return ResourceManager.GetString("InitialScriptSecuritySeg", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property InitialScriptUserManagement() As String
            Get
                Return ResourceManager.GetString("InitialScriptUserManagement", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property InitialScriptSecuritysegCharge() As String
            Get
                Return ResourceManager.GetString("InitialScriptSecuritysegCharge", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SqlUpdateTableFileAttachment() As String
            Get
                Return ResourceManager.GetString("SqlUpdateTableFileAttachment", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SqlUpdateTableAppSettings() As String
            Get
                Return ResourceManager.GetString("SqlUpdateTableAppSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SqlUpdateTableWelraviaConfig() As String
            Get
                Return ResourceManager.GetString("SqlUpdateTableWelraviaConfig", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SqlCreateTablePassComment() As String
            Get
                Return ResourceManager.GetString("SqlCreateTablePassComment", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
