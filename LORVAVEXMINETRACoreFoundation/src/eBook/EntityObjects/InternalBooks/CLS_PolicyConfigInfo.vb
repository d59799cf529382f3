' Describes a policy capture configuration for binding and display in a property grid. FieldName
' maps each property to its column, eStatus gives the two states, and System.ComponentModel
' attributes set how each property appears. Most properties are marked read-only, browsable and
' bindable under the "Datos" category; these attributes steer designers and grids only, since
' every property keeps a public setter. AccountingSystemId carries no attributes, so a grid shows
' it editable under the default category.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_PolicyConfigInfo
        Public Class FieldName
            Public Const Id As String = "Num_doc"
            Public Const Code As String = "Code"
            Public Const Name As String = "Nombre"
            Public Const Status As String = "Estatus"
            ''' <summary>
            ''' Several constants differ from their member names: BookId reads "Book", TemplateId
            ''' "Plantilla", ActualFolio "FolioAct_Grupo", Name "Nombre" and Status "Estatus".
            ''' </summary>
            Public Const BookId As String = "Book"
            Public Const TemplateId As String = "Plantilla"
            Public Const ActualFolio As String = "FolioAct_Grupo"
            Public Const AccountingSystemId As String = "AccountingSystemId"
        End Class
        ''' <summary>
        ''' Empty parameterless constructor; the property initializers still run when it is called,
        ''' so Code and Name start as empty strings.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Stored as Integer; a new instance's Status is Inactivo because the enum default 0 maps
        ''' to it.
        ''' </summary>
        Public Enum eStatus As Integer
            Inactivo = 0
            Activo = 1
        End Enum

        ''' <summary>
        ''' Id has no DisplayName, so grids label it by its member name; ReadOnly(True) blocks
        ''' editing in a grid, not assignment in code.
        ''' </summary>
        <System.ComponentModel.ReadOnly(True),
        System.ComponentModel.Description("Indica el id de la configuración."),
        System.ComponentModel.BindableAttribute(True), System.ComponentModel.CategoryAttribute("Datos"), System.ComponentModel.DesignOnlyAttribute(False), System.ComponentModel.BrowsableAttribute(True)>
        Public Property Id As Integer

        <System.ComponentModel.BrowsableAttribute(True),
        System.ComponentModel.Description("Indica la clave de la configuración."),
        System.ComponentModel.CategoryAttribute("Datos"),
        System.ComponentModel.ReadOnlyAttribute(True), System.ComponentModel.BindableAttribute(True), System.ComponentModel.DesignOnlyAttribute(False)>
        Public Property Code As String = String.Empty

        ''' <summary>
        ''' DisplayName("Nombre") makes grids label this property Nombre rather than Name.
        ''' </summary>
        <System.ComponentModel.ReadOnlyAttribute(True),
        System.ComponentModel.Description("Indica el id de la configuración."),
        System.ComponentModel.DisplayName("Nombre"),
        System.ComponentModel.CategoryAttribute("Datos"),
        System.ComponentModel.BindableAttribute(True),
        System.ComponentModel.DesignOnlyAttribute(False),
        System.ComponentModel.BrowsableAttribute(True)>
        Public Property Name As String = String.Empty

        ''' <summary>
        ''' Typed as eStatus, so grids show Activo or Inactivo instead of the raw 0 or 1.
        ''' </summary>
        <System.ComponentModel.ReadOnlyAttribute(True),
        System.ComponentModel.Description("Indica el estatus de la configuración."),
        System.ComponentModel.DisplayName("Estatus"), System.ComponentModel.BindableAttribute(True),
        System.ComponentModel.CategoryAttribute("Datos"),
        System.ComponentModel.DesignOnlyAttribute(False),
        System.ComponentModel.BrowsableAttribute(True)>
        Public Property Status As eStatus

        <System.ComponentModel.ReadOnlyAttribute(True),
         System.ComponentModel.Description("Indica el id del book que se captura en esta configuración."),
         System.ComponentModel.DisplayName("IdBook"),
         System.ComponentModel.BindableAttribute(True),
         System.ComponentModel.DesignOnlyAttribute(False),
         System.ComponentModel.CategoryAttribute("Datos"),
         System.ComponentModel.BrowsableAttribute(True)>
        Public Property BookId As Integer

        <System.ComponentModel.ReadOnlyAttribute(True),
         System.ComponentModel.Description("Indica el id de la plantilla que usa esta configuración."),
         System.ComponentModel.DisplayName("IdPlantilla"), System.ComponentModel.BindableAttribute(True),
         System.ComponentModel.CategoryAttribute("Datos"),
         System.ComponentModel.DesignOnlyAttribute(False),
         System.ComponentModel.BrowsableAttribute(True)>
        Public Property TemplateId As Integer

        ''' <summary>
        ''' Long rather than Integer, so the folio can pass 2,147,483,647.
        ''' </summary>
        <System.ComponentModel.ReadOnlyAttribute(True),
             System.ComponentModel.Description("Indica el folio actual que lleva la configuracion."),
             System.ComponentModel.DisplayName("SiguienteFolio"), System.ComponentModel.BindableAttribute(True),
             System.ComponentModel.CategoryAttribute("Datos"),
             System.ComponentModel.DesignOnlyAttribute(False),
             System.ComponentModel.BrowsableAttribute(True)>
        Public Property ActualFolio As Long

        ''' <summary>
        ''' Identificador del sistema contable al que se vincula la configuracion
        ''' </summary>
        Public Property AccountingSystemId As Integer

    End Class
End Namespace
