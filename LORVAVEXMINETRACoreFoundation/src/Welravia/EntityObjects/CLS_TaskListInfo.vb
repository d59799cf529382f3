' Describes a task list as a mutable record, with nested FieldName constants naming each stored
' column. Every property carries System.ComponentModel attributes that tell a property grid or
' data binding how to show it. Each one is in the "Data" category, browsable, bindable and
' read-only, and has a Spanish display name and description. The order of the attributes varies
' from property to property, which changes nothing.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace Welravia.EntityObjects
Public Class CLS_TaskListInfo
    Public Class FieldName
        ''' <summary>
        ''' This is the same column string as CLS_TaskItemInfo.FieldName.TaskListId, so list and
        ''' item records name the shared key column identically.
        ''' </summary>
        Public Const Id As String = "TaskList_Id"
        Public Const Code As String = "Code"
        Public Const Name As String = "TaskList_Name"
        Public Const Description As String = "Description"
        ''' <summary>
        ''' The column here is "Enabled_Status", while the item record uses "EnabledStatus". The
        ''' property below is Boolean, whereas the item's is Integer.
        ''' </summary>
        Public Const EnabledStatus As String = "Enabled_Status"
        Public Const CreationDate As String = "Create_Date"
        Public Const CreationUser As String = "Create_User"
        Public Const CurrentStep As String = "Current_Step"
        Public Const IsSilenceMode As String = "Silence_Mode"
    End Class

    ''' <summary>
    ''' ReadOnly(True) only stops designers and property grids from editing. The setter is public,
    ''' so code can still assign Id and every other property.
    ''' </summary>
    <ComponentModel.DisplayName("Id")>
    <ComponentModel.Category("Data")>
    <ComponentModel.Browsable(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.Description("Indica el id de la lista de tareas")>
    Public Property Id As Integer

    <ComponentModel.ReadOnly(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.Description("Indica la clave de la tarea")>
    <ComponentModel.Category("Data")>
    <ComponentModel.DisplayName("Clave")>
    <ComponentModel.Browsable(True)>
    Public Property Code As String = String.Empty

    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Browsable(True)>
    <ComponentModel.Category("Data")>
    <ComponentModel.DisplayName("Nombre")>
    <ComponentModel.Description("Indica el nombre de la lista de tareas")>
    Public Property Name As String = String.Empty

    <ComponentModel.Browsable(True)>
    <ComponentModel.Category("Data")>
    <ComponentModel.Description("Indica la descripción de la lista de tareas")>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.DisplayName("Descripcion")>
    Public Property Description As String = String.Empty

    <ComponentModel.Category("Data")>
    <ComponentModel.Browsable(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.DisplayName("Activa")>
    <ComponentModel.Description("Indica si la lista está habilitada o deshabilitada")>
    <ComponentModel.Bindable(True)>
    Public Property EnabledStatus As Boolean

    ''' <summary>
    ''' No initializer is given, so a new instance holds the default Date value (DateTime.MinValue)
    ''' until a creation date is assigned.
    ''' </summary>
    <ComponentModel.Bindable(True)>
    <ComponentModel.Browsable(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Description("Indica la fecha de creación de la lista de tareas")>
    <ComponentModel.Category("Data")>
    <ComponentModel.DisplayName("FechaCreacion")>
    <ComponentModel.ReadOnly(True)>
    Public Property CreationDate As System.DateTime

    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Browsable(True)>
    <ComponentModel.Category("Data")>
    <ComponentModel.DisplayName("UsuarioCreacion")>
    <ComponentModel.Description("Indica el usuario que creó la lista de tareas")>
    Public Property CreationUser As String = String.Empty

    ''' <summary>
    ''' Starts at 0 on a new instance because no initializer is given.
    ''' </summary>
    <ComponentModel.Bindable(True)>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Browsable(True)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Description("Indica el paso en el cual se encuentra la ejecución de la lista de tareas")>
    <ComponentModel.DisplayName("PasoActual")>
    <ComponentModel.Category("Data")>
    Public Property CurrentStep As Integer

    ''' <summary>
    ''' The explicit False matches the Boolean default, so a new list is not in silence mode until
    ''' this is set.
    ''' </summary>
    <ComponentModel.Description("Indica si la lista de tareas debe ejecutarse sin la pantalla de interacción con el usuario.")>
    <ComponentModel.DesignOnly(False)>
    <ComponentModel.Bindable(True)>
    <ComponentModel.ReadOnly(True)>
    <ComponentModel.Browsable(True)>
    <ComponentModel.Category("Data")>
    <ComponentModel.DisplayName("ModoSilecionso")>
    Public Property IsSilenceMode As Boolean = False


End Class
End Namespace
