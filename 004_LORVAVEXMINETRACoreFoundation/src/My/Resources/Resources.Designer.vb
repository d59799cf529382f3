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
