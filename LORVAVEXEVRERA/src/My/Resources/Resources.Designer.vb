Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.EVRERA.Resources", GetType(Resources).Assembly)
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
        '''  Busca una cadena traducida similar a la del recurso _ClaseExceptoinGetAll.
        '''</summary>
        Friend ReadOnly Property _ClaseExceptoinGetAll() As String
            Get
                Return ResourceManager.GetString("_ClaseExceptoinGetAll", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a la del recurso _ClaseExceptionGetPuesto.
        '''</summary>
        Friend ReadOnly Property _ClaseExceptionGetPuesto() As String
            Get
                Return ResourceManager.GetString("_ClaseExceptionGetPuesto", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a la del recurso _UtilQueryGetPuestoById.
        '''</summary>
        Friend ReadOnly Property _UtilQueryGetPuestoById() As String
            Get
                Return ResourceManager.GetString("_UtilQueryGetPuestoById", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca una cadena traducida similar a la del recurso _UtilQueryGetPuestoByClave.
        '''</summary>
        Friend ReadOnly Property _UtilQueryGetPuestoByClave() As String
            Get
                Return ResourceManager.GetString("_UtilQueryGetPuestoByClave", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AcceptOrder_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AcceptOrder_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeclineOrder_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeclineOrder_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property privacy_small() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("privacy_small", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Busca un recurso adaptado de tipo System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DevExpress_Images_16x16_Office2013_PowerPoint_accept_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DevExpress_Images_16x16_Office2013_PowerPoint_accept_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
