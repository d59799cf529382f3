' Holds the configuration for showing a book as a hierarchical tree. It stores the book id, a code
' and title, the field that links each record to its parent, flags that switch tree actions on or
' off, and an ordered list of CLS_BookTreeStructFieldInfo entries for the displayed fields. The
' System.ComponentModel attributes set the display name, category and editability of each property
' in a property grid. The FieldName and FieldNames constants give the string key for each
' property. A new instance starts with every permission flag on and an account length of 10.
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks

Public Class CLS_BookTreeStructCfgInfo

    ''' <summary>
    ''' Keys do not always match the property names: Id uses "num_doc" and AccountCaracterNumber
    ''' uses "CaracteresCuenta".
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        Public Const Code As String = "Code"
        Public Const Title As String = "Title"
        Public Const ParentFieldName As String = "ParentFieldName"
        Public Const AllowPrintPreview As String = "AllowPrintPreview"
        Public Const AllowExportExcel As String = "AllowExportExcel"
        Public Const AllowMoveTree As String = "AllowMoveTree"
        Public Const AllowAddNew As String = "AllowAddNew"
        Public Const AllowEdit As String = "AllowEdit"
        Public Const AllowDelete As String = "AllowDelete"
        'Catálogo Contable
        Public Const BookCategoryId As String = "BookCategoryId"
        Public Const IsAccountingCatalog As String = "IsAccountingCatalog"
        Public Const AccountCaracterNumber As String = "CaracteresCuenta"

    End Class

    ''' <summary>
    ''' Backing store for FieldCfg. It stays Nothing until the getter first reads it or the setter
    ''' assigns it.
    ''' </summary>
    Private _FieldCfg As List(Of CLS_BookTreeStructFieldInfo)

    ''' <summary>
    ''' Turns on all six Allow flags, so a fresh configuration permits every action until a caller
    ''' clears one. BookCategoryId and IsAccountingCatalog are not set here, so they start at 0 and
    ''' False.
    ''' </summary>
    Public Sub New()
        AllowAddNew = True
        AllowEdit = True
        AllowDelete = True
        AllowExportExcel = True
        AllowMoveTree = True
        AllowPrintPreview = True
        ParentFieldName = String.Empty
        AccountCaracterNumber = 10
    End Sub

    ''' <summary>indica el identificador único interno de LORVAVEX</summary>
    Public Property Id As Integer
    ''' <summary>Indica el id del book que funcionará como cfg para el arbol.</summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("IdDelBook"), Description("Indica el book que tiene la caracteristica de comportarse como arbol.")>
    Public Property BookId As Integer
    ''' <summary>Indica la clave del cfg del BookStruct.</summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Clave"), Description("Indica el la clave de este árbol jerarquico.")>
    Public Property Code As String = String.Empty
    ''' <summary>Indica el titulo del arbol.</summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Título"), Description("Indica el titulo que se utilizará para el árbol.")>
    Public Property Title As String = String.Empty
    ''' <summary>Indica el nombre del campo del Book que utilizará como campo de relación para la jerarquia</summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("CampoPadre"), Description("Indica el nombre del campo que se utilizará como campo padre para realizar la relacion jerarquica entre los elementos..")>
    Public Property ParentFieldName As String = String.Empty
    ''' <summary>
    ''' Unlike the other Allow flags, this one carries ReadOnlyAttribute(True). A property grid
    ''' shows it but does not let the user change it, while code can still assign it.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("MostrarBotonVistaPrevia"), Description("Indica si el botón de vista previa a la impresión deberá aparecer en el arbol.")>
    Public Property AllowPrintPreview As Boolean
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("MostrarBotonExportarAExcel"), Description("Indica si el botón de exportar a excel deberá aparecer en la pantalla de este arbol.")>
    Public Property AllowExportExcel As Boolean
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("PermitirMoverNodos"), Description("Indica si los usuarios tendran la posibilidad de mover los nodos del arbol.")>
    Public Property AllowMoveTree As Boolean
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("PermitirNuevos"), Description("Indica si el usuario podrá agregar nuevos elementos al arbol.")>
    Public Property AllowAddNew As Boolean
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("PermitirEditar"), Description("Indica si los usuarios podrán editar un elemento del árbol.")>
    Public Property AllowEdit As Boolean
    ''' <summary>
    ''' Each field entry's TreeCfgId is meant to hold this configuration's Id, and each entry's
    ''' Order gives its position.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("CamposDelArbol"), Description("Indica los campos que se mostrarán en el arbol.")>
    Public Property FieldCfg As List(Of CLS_BookTreeStructFieldInfo)
        Get
            ' Lazy creation means the getter never returns Nothing. If Nothing is assigned through
            ' the setter, the next read replaces it with a new empty list.
            If Me._FieldCfg Is Nothing Then
                Me._FieldCfg = New List(Of CLS_BookTreeStructFieldInfo)
            End If
            ' Returns the instance's own list rather than a copy, so callers that add or remove
            ' entries change this configuration directly.
            Return Me._FieldCfg
        End Get
        Set(value As List(Of CLS_BookTreeStructFieldInfo))
            Me._FieldCfg = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True from the constructor, like the other permission flags.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("PermitirEliminar"), Description("Indica si los usuarios podrán eliminar un elemento del árbol.")>
    Public Property AllowDelete As Boolean

    ''' <summary>
    ''' Has no ComponentModel attributes and is not set by the constructor, so it stays 0 unless
    ''' assigned.
    ''' </summary>
    Public Property BookCategoryId As Integer

    ''' <summary>
    ''' Starts False. It belongs with BookCategoryId and AccountCaracterNumber under the
    ''' accounting-catalog group in FieldName.
    ''' </summary>
    Public Property IsAccountingCatalog As Boolean

    ''' <summary>
    ''' The constructor sets this to 10. The setter does no range check, so 0 or negative values are
    ''' accepted as given.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(False), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Caracteres Cuenta"), Description("Indica la cantidad de caracteres o dígitos asignados para la cuenta contable.")>
    Public Property AccountCaracterNumber As Integer
End Class

End Namespace


Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Clase que almacena la información que define los campos de un BookTreeStructConfig.
''' </summary>
Public Class CLS_BookTreeStructFieldInfo

    ''' <summary>
    ''' Clase que expone los nombres de los campos en las tablas de la base de datos donde se almacena la información del BookTreeStrutCfg.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' As in FieldName, the keys can differ from the property names: FieldDescription uses
        ''' "FieldDesc" and Order uses "ColOrder".
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const TreeCfgId As String = "TreeCfgId"
        Public Const FieldName As String = "FieldName"
        Public Const FieldDescription As String = "FieldDesc"
        Public Const Order As String = "ColOrder"
    End Class

    Public Property Id As Integer
    ''' <summary>
    ''' Per its description, holds the Id of the tree configuration that owns this field entry.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
     DisplayName("IdDelArbol"), Description("Indica el id del arbol al cual pertenece")>
    Public Property TreeCfgId As Integer
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on an unassigned entry
    ''' do not fail.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Campo"), Description("Indica el nombre del campo.")>
    Public Property FieldName As String = String.Empty
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Descripción"), Description("Indica la descripción del campo.")>
    Public Property FieldDescription As String = String.Empty
    ''' <summary>
    ''' Defaults to 0, so entries that are never given an order all share position 0.
    ''' </summary>
    <CategoryAttribute("Data"), BrowsableAttribute(True), ReadOnlyAttribute(True), BindableAttribute(True), DesignOnlyAttribute(False), _
    DisplayName("Orden"), Description("Indica el orden de este campo.")>
    Public Property Order As Integer
End Class
End Namespace
