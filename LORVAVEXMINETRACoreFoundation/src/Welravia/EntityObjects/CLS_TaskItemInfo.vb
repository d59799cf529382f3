' Describes one item of a task list as a mutable record. The nested FieldName constants give the
' stored column for each property, and the properties carry the item's values. String properties
' start as String.Empty rather than Nothing, and the last-execution date starts at the creation
' day.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace Welravia.EntityObjects
Public Class CLS_TaskItemInfo
    ''' <summary>
    ''' Property and column names do not always line up: ExecutionStatus is stored under RunStatus
    ''' ("Run_Status"), InputVariables under "Pre_Proc" and OutputVariables under "Post_Proc".
    ''' Mappings must pair them through these constants.
    ''' </summary>
    Public Class FieldName
        Public Const TaskListId As String = "TaskList_Id"
        Public Const ItemId As String = "Item_Id"
        Public Const ItemDescription As String = "Item_Desc"
        Public Const ItemTypeId As String = "ItemTypeId"
        Public Const ItemParam As String = "ItemParam"
        Public Const ItemOrder As String = "Item_Order"
        Public Const NextItemSucc As String = "Next_Item_Succ"
        Public Const NextItemFail As String = "Next_Item_Fail"
        Public Const EnabledStatus As String = "EnabledStatus"
        Public Const RunStatus As String = "Run_Status"
        Public Const InputVariables As String = "Pre_Proc"
        Public Const OutputVariables As String = "Post_Proc"
        Public Const LastExecution As String = "Last_Run"
    End Class

    Public Property TaskListId As Integer

    Public Property ItemId As Integer

    Public Property ItemDescription As String = String.Empty

    Public Property ItemTypeId As Integer

    Public Property ItemParam As String = String.Empty

    Public Property ItemOrder As Integer

    Public Property NextItemSucc As Integer

    Public Property NextItemFail As Integer

    Public Property EnabledStatus As Integer

    Public Property ExecutionStatus As Integer

    ''' <summary>
    ''' Today() is evaluated when each instance is built and gives the local date with a zero time
    ''' of day. An item created at 15:30 therefore starts with that day at 00:00.
    ''' </summary>
    Public Property LastExecution As System.DateTime = Today()

    Public Property InputVariables As String = String.Empty

    Public Property OutputVariables As String = String.Empty


End Class
End Namespace
