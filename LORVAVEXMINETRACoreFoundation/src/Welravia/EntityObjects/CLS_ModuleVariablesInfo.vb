' Describes one variable of a module as a data object. Its properties carry System.ComponentModel
' attributes, so a property grid or similar designer lists them under the "Datos" and "Fecha"
' categories with the given Spanish captions and help text. FieldName holds the upper-case column
' names for all six properties, one per property. String properties start as String.Empty, so a
' grid shows them blank rather than empty of a value.
Imports Procnasa
Imports Procnasa.entidades

Imports System.ComponentModel

Imports System.Windows.Forms
Imports System.Data.SqlClient

Namespace Welravia.EntityObjects
Public Class CLS_ModuleVariablesInfo

#Region "Properties"

#Region "Field Names"
    Public Class FieldName
        Public Const ModuleName As String = "MODULE_NAME"
        Public Const VariableName As String = "VAR_NAME"
        Public Const Description As String = "VAR_DESC"
        Public Const Type As String = "VAR_TYPE"
        Public Const CreateDate As String = "CREATE_DATE"
        Public Const Mode As String = "VAR_MODE"
    End Class
#End Region
    ''' <summary>
    ''' Browsable(True) and ReadOnly(False) make the property visible and editable in a property
    ''' grid. DesignOnly(False) keeps it available at run time, and Bindable(False) marks it as not
    ''' a usual data-binding target.
    ''' </summary>
    <Category("Datos"),
    Browsable(True),
    DesignOnly(False),
    Bindable(False),
    [ReadOnly](False),
    Description("Indica el nombre del modulo de minetra."),
    DisplayName("Nombre del Modulo")>
    Public Property ModuleName As String = String.Empty

    ''' <summary>
    ''' Listing the attributes in separate brackets has the same effect as the comma-separated list
    ''' above.
    ''' </summary>
    <Category("Datos")>
    <Browsable(True)>
    <DesignOnly(False)>
    <Bindable(False)>
    <[ReadOnly](False)>
    <Description("Indica el nombre de la variable para minetra.")>
    <DisplayName("Nombre de Variable")>
    Public Property VariableName As String = String.Empty

    <Category("Datos")>
    <Browsable(True)>
    <DesignOnly(False)>
    <Bindable(False)>
    <[ReadOnly](False)>
    <Description("Indica la descripcion de la variable.")>
    <DisplayName("Descripcion")>
    Public Property Description As String = String.Empty

    <Category("Datos")>
    <Browsable(True)>
    <DesignOnly(False)>
    <Bindable(False)>
    <[ReadOnly](False)>
    <Description("Indica el tipo de dato de la variable de minetra.")>
    <DisplayName("Tipo de dato")>
    Public Property Type As String = String.Empty


    ''' <summary>
    ''' CreateDate is the only property in the "Fecha" category. It has no initializer, so an unset
    ''' value is Date.MinValue.
    ''' </summary>
    <Category("Fecha")>
    <Browsable(True)>
    <DesignOnly(False)>
    <Bindable(False)>
    <[ReadOnly](False)>
    <Description("indica la fecha de creacion del regitro.")>
    <DisplayName("Fecha de creacion")>
    Public Property CreateDate As Date

    ''' <summary>
    ''' Mode is free text. The description speaks of input or output, but nothing here restricts the
    ''' value to either.
    ''' </summary>
    <Category("Datos")>
    <Browsable(True)>
    <DesignOnly(False)>
    <Bindable(False)>
    <[ReadOnly](False)>
    <Description("Indica si l a variable es de entrada o salida")>
    <DisplayName("Modalidad")>
    Public Property Mode() As String = String.Empty


#End Region

End Class
End Namespace
