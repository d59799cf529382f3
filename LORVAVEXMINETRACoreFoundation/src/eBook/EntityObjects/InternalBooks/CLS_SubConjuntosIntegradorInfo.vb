' Holds one link row between an integrator and a subset, with the subset's display name, and tags
' each property with System.ComponentModel attributes read by property grids and data binding.
' FieldName keys Id as lowercase "num_doc".
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_SubConjuntosIntegradorInfo
        Public Class FieldName
            Public Const Id = "num_doc"
            Public Const IntegradorId = "IntegradorId"
            Public Const SubconjuntoId = "SubconjuntoId"
            Public Const SubconjuntoName = "SubconjuntoName"

        End Class


        ''' <summary>
        ''' ReadOnly(True) only makes a property grid show the value as read-only; code can still
        ''' set it. Browsable(False) hides Id and SubconjuntoId from grids.
        ''' </summary>
        <ComponentModel.Category("Datos")>
        <ComponentModel.ReadOnly(True)>
        <ComponentModel.Browsable(False)>
        <ComponentModel.Bindable(True)>
        <ComponentModel.DesignOnly(False)>
        <ComponentModel.Description("Indica el...")>
        Public Property Id As Integer
        <ComponentModel.Category("Datos")>
        <ComponentModel.ReadOnly(True)>
        <ComponentModel.Browsable(True)>
        <ComponentModel.Bindable(True)>
        <ComponentModel.DesignOnly(False)>
        <ComponentModel.Description("Indica el...")>
        Public Property IntegradorId As Integer
        <ComponentModel.Category("Datos")>
        <ComponentModel.ReadOnly(True)>
        <ComponentModel.Browsable(False)>
        <ComponentModel.Bindable(True)>
        <ComponentModel.DesignOnly(False)>
        <ComponentModel.Description("Indica el...")>
        Public Property SubconjuntoId As Integer
        ''' <summary>
        ''' DisplayName makes grids label this property "SubConjunto" instead of its member name.
        ''' </summary>
        <ComponentModel.Category("Datos")>
        <ComponentModel.ReadOnly(True)>
        <ComponentModel.Browsable(True)>
        <ComponentModel.Bindable(True)>
        <ComponentModel.DesignOnly(False)>
        <ComponentModel.DisplayName("SubConjunto")>
        <ComponentModel.Description("Indica el...")>
        Public Property SubconjuntoName As String


    End Class
End Namespace
