Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Windows.Forms


Namespace Welravia.BusinessLayer
Public Class CLS_TaskList
    Private _taskList_DAL As CLS_TASKLIST_HDR
    Private _taskDetail_DAL As CLS_TASKLIST_DET

    'constantes que representan el Estado de ejecución de las tareas que conforman la lista
    'ItemRunStatus
    Public Const ItemRunStatusPending As Integer = 0
    ''' <summary>
    ''' These values are stored in ExecutionStatus. Any other stored value is shown as pending, is
    ''' counted nowhere, and is never written by this class.
    ''' </summary>
    Public Const ItemRunStatusOK As Integer = 1
    Public Const ItemRunStatusError As Integer = 2

    Public Const StringItemRunStatusPending As String = "Pendiente"
    Public Const StringItemRunStatusOK As String = "Ejecutada OK"
    Public Const StringItemRunStatusError As String = "Ejecutada Error"

    Public Const DateFormat = ""

    ' Constantes para tipos de eventos en la bitácora
    Public Const LogBeginExecuteListSeq = 1
    Public Const LogEndExecuteListSeq = 2
    Public Const LogExecuteStepSeq = 3
    Public Const LogExecuteStep = 4
    Public Const LogResetList = 5
    Public Const LogCancelExecuteList = 6

    ''' <summary>
    ''' Leaves ListDetail and the arrays as Nothing. They must be assigned before saving or running.
    ''' </summary>
    Public Sub New()
        _taskList_DAL = New CLS_TASKLIST_HDR
        _taskDetail_DAL = New CLS_TASKLIST_DET
    End Sub

    Public Sub New(ByVal TaskId As Integer)
        _taskList_DAL = New CLS_TASKLIST_HDR
        _taskDetail_DAL = New CLS_TASKLIST_DET
        MapComponents(TaskId)
    End Sub

    Public Property Id As Integer

    Public Property Code As String = String.Empty

    Public Property Name As String = String.Empty

    Public Property Description As String = String.Empty


    'Properites related with the runtime call
    Private _nbrItems As Integer
    Private _listDetails As List(Of CLS_TaskItemInfo)
    Private _currentStep As Integer
    Private _items() As CLS_MenuOptionInfo
    Private _itemType() As Integer
    Private _itemParam() As String
    Private _nextItemSucc() As Integer
    Private _nextItemFail() As Integer
    Private _itemDesc() As String
    Private _itemRunStatus() As Integer
    Private _lastRun() As DateTime
    Private _inputvars() As String
    Private _outputvars() As String
    Private _nbrPending As Integer
    Private _nbrRunOK As Integer
    Private _nbrRunError As Integer
    Private _taskListInfo As CLS_TaskListInfo
    Private _sess_vars As MINETRA.CoreFoundation.eBook.CLS_SESS_VARS
    Public Property IsSilenceMode As Boolean = False

    Public Property currentStep As Integer
        Get
            currentStep = _currentStep
        End Get
        Set(ByVal Value As Integer)
            _currentStep = Value
        End Set
    End Property

    Public Property NbrItems() As Integer
        Get
            NbrItems = _nbrItems
        End Get
        Set(ByVal Value As Integer)
            _nbrItems = Value
        End Set
    End Property

    Public Property MenuItems() As CLS_MenuOptionInfo()
        Get
            MenuItems = _items
        End Get
        Set(ByVal Value As CLS_MenuOptionInfo())
            _items = Value
        End Set
    End Property

    Public Property ListDetail() As List(Of CLS_TaskItemInfo)
        Get
            ListDetail = _listDetails
        End Get
        Set(ByVal Value As List(Of CLS_TaskItemInfo))
            _listDetails = Value
        End Set
    End Property

    Private Property taskListInfo() As CLS_TaskListInfo
        Get
            taskListInfo = _taskListInfo
        End Get
        Set(ByVal Value As CLS_TaskListInfo)
            _taskListInfo = Value
        End Set
    End Property


    Public Property ItemTypes() As Integer()
        Get
            ItemTypes = _itemType
        End Get
        Set(ByVal Value As Integer())
            _itemType = Value
        End Set
    End Property

    Public Property ItemParams() As String()
        Get
            ItemParams = _itemParam
        End Get
        Set(ByVal Value As String())
            _itemParam = Value
        End Set
    End Property

    Public Property NextItemSucc() As Integer()
        Get
            NextItemSucc = _nextItemSucc
        End Get
        Set(ByVal Value As Integer())
            _nextItemSucc = Value
        End Set
    End Property

    Public Property NextItemFail() As Integer()
        Get
            NextItemFail = _nextItemFail
        End Get
        Set(ByVal Value As Integer())
            _nextItemFail = Value
        End Set
    End Property

    Public Property ItemDesc() As String()
        Get
            ItemDesc = _itemDesc
        End Get
        Set(ByVal Value As String())
            _itemDesc = Value
        End Set
    End Property

    Public Property ItemPreProc() As String()
        Get
            ItemPreProc = _inputvars
        End Get
        Set(ByVal Value As String())
            _inputvars = Value
        End Set
    End Property

    Public Property ItemPostProc() As String()
        Get
            ItemPostProc = _outputvars
        End Get
        Set(ByVal Value As String())
            _outputvars = Value
        End Set
    End Property

    Public Property ItemRunStatus() As Integer()
        Get
            ItemRunStatus = _itemRunStatus
        End Get
        Set(ByVal Value As Integer())
            _itemRunStatus = Value
        End Set
    End Property

    Public Property ItemLastRun() As Date()
        Get
            ItemLastRun = _lastRun
        End Get
        Set(ByVal Value As Date())
            _lastRun = Value
        End Set
    End Property


    Public Property nbrPending() As Integer
        Get
            nbrPending = _nbrPending
        End Get
        Set(ByVal Value As Integer)
            _nbrPending = Value
        End Set
    End Property

    Public Property nbrRunOK() As Integer
        Get
            nbrRunOK = _nbrRunOK
        End Get
        Set(ByVal Value As Integer)
            _nbrRunOK = Value
        End Set
    End Property

    Public Property nbrRunError() As Integer
        Get
            nbrRunError = _nbrRunError
        End Get
        Set(ByVal Value As Integer)
            _nbrRunError = Value
        End Set
    End Property

    Private Sub MapComponents(ByVal TaskListId As Integer)
        Dim Item As CLS_TaskItemInfo
        Try
            With Me
                .taskListInfo = _taskList_DAL.GetTaskList(TaskListId)

                ' Get the MenuOptions of the list
                Item = New CLS_TaskItemInfo()
                Item.TaskListId = TaskListId
                .ListDetail = _taskDetail_DAL.FindBy(Item)

                If Not (Me.taskListInfo Is Nothing) AndAlso (Not (ListDetail Is Nothing)) Then
                    ' Get the number of options   
                    Me.NbrItems = ListDetail.Count

                    If Me.NbrItems > 0 Then
                        .Name = Me.taskListInfo.Name
                        .Id = TaskListId

                        .Code = Me.taskListInfo.Code
                        .Description = Me.taskListInfo.Description
                        .currentStep = Me.taskListInfo.CurrentStep
                        .IsSilenceMode = Me.taskListInfo.IsSilenceMode

                        Dim n As Integer = Me.NbrItems
                        Dim i As Integer
                        Dim stat As Integer
                        For i = 1 To n
                            ' The arrays grow by one slot per item and stay parallel to
                            ' ListDetail, with index i - 1 for the i-th detail. With NbrItems 0
                            ' they stay Nothing, and Name, Code and Id are not loaded.
                            ReDim Preserve .MenuItems(i - 1)
                            ReDim Preserve .NextItemSucc(i - 1)
                            ReDim Preserve .NextItemFail(i - 1)
                            ReDim Preserve .ItemDesc(i - 1)
                            ReDim Preserve .ItemTypes(i - 1)
                            ReDim Preserve .ItemParams(i - 1)
                            ReDim Preserve .ItemRunStatus(i - 1)
                            ReDim Preserve .ItemLastRun(i - 1)
                            ReDim Preserve .ItemPreProc(i - 1)
                            ReDim Preserve .ItemPostProc(i - 1)

                            .ItemDesc(i - 1) = Me.ListDetail(i - 1).ItemDescription

                            .ItemTypes(i - 1) = Me.ListDetail(i - 1).ItemTypeId

                            .ItemParams(i - 1) = Me.ListDetail(i - 1).ItemParam

                            .ItemPreProc(i - 1) = Me.ListDetail(i - 1).InputVariables
                            .ItemPostProc(i - 1) = Me.ListDetail(i - 1).OutputVariables


                            .NextItemSucc(i - 1) = Me.ListDetail(i - 1).NextItemSucc
                            .NextItemFail(i - 1) = Me.ListDetail(i - 1).NextItemFail


                            ' Status
                            stat = Me.ListDetail(i - 1).ExecutionStatus
                            .ItemRunStatus(i - 1) = stat
                            .ItemLastRun(i - 1) = Me.ListDetail(i - 1).LastExecution
                            'Update counters in object properties.

                            If stat = MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_TaskList.ItemRunStatusPending Then .nbrPending += 1
                            If stat = MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_TaskList.ItemRunStatusOK Then .nbrRunOK += 1
                            If stat = MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_TaskList.ItemRunStatusError Then .nbrRunError += 1
                        Next i
                    End If
                Else
                    ' A missing header or a detail list of Nothing is an error. An empty detail
                    ' list is not.
                    Throw New Exception("No hay datos de la lista de tareas")
                End If
            End With
        Catch ex As Exception
            Dim ErrMessage As String = String.Format("Error al capturar los datos iniciales para la lista de tareas: {0}", ex.Message)
            Console.WriteLine(ErrMessage)
            ' Every failure is rethrown as a plain Exception with this prefix, so the original
            ' exception type is not passed on.
            Throw New Exception(ErrMessage)
        End Try
    End Sub

    Public Function StringItemRunStatus(ByVal index As Integer) As String
        If _itemRunStatus(index) = CLS_TaskList.ItemRunStatusPending Then
            Return StringItemRunStatusPending
        ElseIf _itemRunStatus(index) = CLS_TaskList.ItemRunStatusOK Then
            Return StringItemRunStatusOK
        ElseIf _itemRunStatus(index) = CLS_TaskList.ItemRunStatusError Then
            Return StringItemRunStatusError
        Else
            Return "Pendiente"
        End If
    End Function

    Private Function UpdateRunStatus(id As Integer, Run_Status As Integer, ordX As Integer, ByRef newStatus As String, ByRef newDate As DateTime, src As Integer) As Integer
        Dim runSt As Integer
        Dim itemDesc As String = String.Empty

        newDate = Nothing
        Dim runItem As CLS_TaskItemInfo
        Dim ordX_New As Integer
        Dim strMessage As String

        Try
            ' Run_Status 0 means success, and any other value is recorded as an error. The raw
            ' value is still logged as the event result.
            If Run_Status = 0 Then
                runSt = CLS_TaskList.ItemRunStatusOK
                newStatus = CLS_TaskList.StringItemRunStatusOK
            Else
                runSt = CLS_TaskList.ItemRunStatusError
                newStatus = CLS_TaskList.StringItemRunStatusError
            End If

            ' ordX is the 0-based position in ListDetail. It is also written to the log as the
            ' item order.
            runItem = ListDetail(ordX)
            runItem.ExecutionStatus = runSt
            runItem.LastExecution = Now

            _taskDetail_DAL.Update(runItem)

            ' update local reference for the newDate parameter
            newDate = runItem.LastExecution

            itemDesc = runItem.ItemDescription


            ' src = 1 logs a single manual step, and any other value logs a step run as part of a
            ' sequence.
            insertLogEntry(IIf(src = 1, LogExecuteStep, LogExecuteStepSeq), "Ejecuta Item :" & itemDesc, id, itemDesc, ordX, Run_Status)

            UpdateRunStatus = ordX_New

        Catch ex As Exception
            strMessage = String.Format("Ocurrió un error al actualizar el paso en ejecución: {0}.", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    Public Function UpdateNextStep(ByVal currentStep As Integer) As Integer
        ' Updates the current step in the execution of a task list.
        ' It effectivelly changes the Current Step flag in the Task List instance.

        Try
            Me.taskListInfo.CurrentStep = currentStep
            ' The whole header is written, so any other unsaved header changes are stored too.
            Return _taskList_DAL.Update(Me.taskListInfo)
        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al actualizar el paso en ejecución: {0}.", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Sub ResetList()
        ' Update the Execution Status Flag, for each item on the list, to pending status,
        ' such that it is ready to be re-executed.

        Dim Item As CLS_TaskItemInfo

        Try
            'updates the execution status for each item

            For Each Item In Me.ListDetail
                If Not Item Is Nothing Then
                    Item.ExecutionStatus = CLS_TaskList.ItemRunStatusPending
                    ' Resetting also stamps LastExecution with the current time, so the date no
                    ' longer shows the last real run.
                    Item.LastExecution = Now
                    _taskDetail_DAL.Update(Item)
                End If
            Next Item

            ' reset the current step to ZERO
            Me.taskListInfo.CurrentStep = 0
            ' Items are updated before the header. A failure in the loop leaves the earlier items
            ' pending and CurrentStep unchanged.
            _taskList_DAL.Update(Me.taskListInfo)

            insertLogEntry(LogResetList, "Resetea la tarea : " & Me.Name, 0, String.Empty, 0, 0)

        Catch ex As Exception
            Dim strMessage As String
            strMessage = String.Format("Error al resetear la lista de tareas: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Sub

    Public Function InsertTaskList() As Integer
        Dim NewTaskListId As Integer
        Dim item As CLS_TaskItemInfo
        Dim i As Integer
        Dim Rows As Integer
        Dim oTaskList As New CLS_TaskListInfo

        Try
            With oTaskList
                .Code = Me.Code
                .Name = Me.Name
                .Description = Me.Description
                .IsSilenceMode = IsSilenceMode
            End With

            'Creation of Task List head
            taskListInfo = oTaskList
            NewTaskListId = _taskList_DAL.Insert(taskListInfo)

            ' Details are written only when the header insert returned a positive Id. MenuItems
            ' and the other arrays must have at least MenuItems.Length entries, and ListDetail
            ' must not be Nothing.
            If NewTaskListId > 0 Then
                ' Creation of Task List details
                Rows = Me.MenuItems.Length - 1
                For i = 0 To Rows
                    ' Nothing entries are skipped without renumbering, so ItemOrder keeps gaps.
                    ' For example, a Nothing at index 1 yields orders 1 and 3.
                    If Not (Me.MenuItems(i) Is Nothing) Then
                        item = New CLS_TaskItemInfo
                        With item
                            .TaskListId = NewTaskListId


                            If Not MenuItems(i) Is Nothing Then
                                .ItemId = MenuItems(i).Id
                            End If

                            .ItemDescription = ItemDesc(i)
                            .ItemTypeId = ItemTypes(i)
                            .ItemParam = ItemParams(i)
                            .ItemOrder = (i + 1)

                            If Not (Me.ItemPreProc(i) Is Nothing) Then
                                .InputVariables = Me.ItemPreProc(i)
                            End If


                        End With

                        'Insert the item
                        _taskDetail_DAL.Insert(item)

                        'Push it into the information collection.
                        Me.ListDetail.Add(item)
                    End If
                Next

            End If
        Catch ex As Exception
            Dim strMessage As String = String.Format("Error al insertar la lista de tareas: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

        InsertTaskList = NewTaskListId
    End Function

    Public Function UpdateTaskList() As Integer
        ' This method updates an existing TaskList object in the DataBase.

        Dim i As Integer
        Dim Rows As Integer
        Dim currentItem As CLS_TaskItemInfo

        Try
            ' Updates the TaskList header by storing the current object in the DB.
            If Not (Me.taskListInfo Is Nothing) Then
                Me.taskListInfo.Code = Me.Code
                Me.taskListInfo.Name = Me.Name
                Me.taskListInfo.Description = Me.Description
                ' Saving the definition always restarts execution at step 0.
                Me.taskListInfo.CurrentStep = 0
                Me.taskListInfo.IsSilenceMode = IsSilenceMode

                UpdateTaskList = _taskList_DAL.Update(Me.taskListInfo)
            End If

            ' Delete the list of detail records from DB
            If Me.ListDetail IsNot Nothing Then
                ' Stored rows are removed using the orders held in ListDetail, and new rows are
                ' then written from the parallel arrays. Rows whose order is not in ListDetail are
                ' not deleted.
                For Each currentItem In Me.ListDetail
                    If currentItem IsNot Nothing Then
                        _taskDetail_DAL.Delete(currentItem.TaskListId, currentItem.ItemOrder)
                    End If
                Next
                Me.ListDetail.Clear()
            End If

            ' Insert new Task list items

            Rows = Me.MenuItems.Length - 1
            For i = 0 To Rows
                Dim item As New CLS_TaskItemInfo
                With item
                    .TaskListId = Me.Id

                    ' Unlike InsertTaskList, a Nothing menu entry is still inserted here, with
                    ' ItemId left at 0, and it keeps its slot in the 1-based ItemOrder.
                    If Not Me.MenuItems(i) Is Nothing Then
                        .ItemId = Me.MenuItems(i).Id
                    End If

                    .ItemDescription = Me.ItemDesc(i)
                    .ItemTypeId = Me.ItemTypes(i)
                    .ItemParam = Me.ItemParams(i)
                    .ItemOrder = (i + 1)
                    .InputVariables = Me.ItemPreProc(i)
                    If Me.NextItemSucc IsNot Nothing AndAlso i < Me.NextItemSucc.Length Then
                        .NextItemSucc = Me.NextItemSucc(i)
                    End If
                    If Me.NextItemFail IsNot Nothing AndAlso i < Me.NextItemFail.Length Then
                        .NextItemFail = Me.NextItemFail(i)
                    End If
                    If Me.ItemPostProc IsNot Nothing AndAlso i < Me.ItemPostProc.Length Then
                        .OutputVariables = Me.ItemPostProc(i)
                    End If

                End With

                'Insert the item
                _taskDetail_DAL.Insert(item)

                'Push it into the information collection.
                Me.ListDetail.Add(item)
            Next

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = "Error al salvar los cambios a la lista de tareas" & ": " & ex.Message
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try
    End Function

    Public Function SaveTaskList() As Integer
        Dim oTaskList As CLS_TaskListInfo
        Dim item As CLS_TaskItemInfo
        Dim i As Integer
        Dim Rows As Integer

        Try
            ' ConfigurationIsValid either returns True or throws, so an invalid configuration
            ' reaches the caller as the wrapped exception, not as a return value.
            If ConfigurationIsValid() Then
                'Insert or Update the main structure of the task list
                If taskListInfo Is Nothing Then
                    Me.taskListInfo = New CLS_TaskListInfo
                End If

                With Me.taskListInfo
                    .Code = Me.Code
                    .Name = Me.Name
                    .Description = Me.Description
                    .CurrentStep = 0
                    .IsSilenceMode = IsSilenceMode
                    .CreationUser = gUsuario.Iniciales
                End With

                ' Id 0 marks a header that has not been stored yet. The new Id is kept so that
                ' later saves update the header instead of inserting it again.
                If Me.taskListInfo.Id = 0 Then
                    Me.taskListInfo.Id = _taskList_DAL.Insert(taskListInfo)
                Else
                    _taskList_DAL.Update(taskListInfo)
                End If
                ' Delete the list of detail records from DB
                _taskDetail_DAL.ClearItems(Me.taskListInfo.Id)

                Rows = Me.ListDetail.Count - 1
                For i = 0 To Rows
                    item = Me.ListDetail(i)
                    ' ItemOrder is renumbered from 1, as InsertTaskList and UpdateTaskList do; Delete
                    ' and GetTaskListItem look items up by this order.
                    item.ItemOrder = i + 1

                    item.TaskListId = Me.taskListInfo.Id
                    _taskDetail_DAL.Insert(item)
                Next

                Return Me.taskListInfo.Id
            End If

        Catch ex As Exception
            Dim strErrMsg As String
            strErrMsg = String.Format("Error al salvar la lista de tareas: {0}", ex.Message)
            Console.WriteLine(strErrMsg)
            Throw New Exception(strErrMsg)
        End Try

        Return Nothing
    End Function
    Public Function ConfigurationIsValid() As Boolean
        ' Validate that the required fields are set (code, name, items collection, etc).
        Dim item As CLS_TaskItemInfo

        If String.IsNullOrEmpty(Me.Code) Then
            Throw New Exception("El valor del código es nulo o vacio")
        End If

        If String.IsNullOrEmpty(Me.Name) Then
            Throw New Exception("El valor del nombre es nulo o vacio")
        End If

        If Me.ListDetail Is Nothing OrElse Not Me.ListDetail.Count > 0 Then
            Throw New Exception("El valor de la colección de ítems es nulo o vacio")
        Else
            For Each item In Me.ListDetail
                If String.IsNullOrEmpty(item.ItemDescription) Then
                    Throw New Exception("La descripción asociada al ítem activo en la lista de tareas es nulo o vacio")
                End If

                ' An item with ItemId 0 is not tied to a menu option, so it must carry its own
                ' command parameter and a type greater than 0.
                If (item.ItemId = 0) AndAlso (String.IsNullOrEmpty(item.ItemParam)) Then
                    Throw New Exception(String.Format("Falta definir el código de comando en la descripción asociada a  la tarea asociada a la tarea {0}", item.ItemDescription))
                End If
                If (item.ItemId = 0) AndAlso (item.ItemTypeId <= 0) Then
                    Throw New Exception(String.Format("Falta definir el tipo de comando en la descripción asociada a la tarea {0}", item.ItemDescription))
                End If
            Next item
        End If

        Return True
    End Function
    Public Function insertLogEntry(eventType As Integer, eventDesc As String, ItemId As Integer, ItemDesc As String,
                                   ItemOrder As Integer, eventResult As Integer) As Integer
        Dim i As Integer
        Dim newRecord As CLS_TASKLIST_LOG

        Try
            newRecord = New CLS_TASKLIST_LOG()
            With newRecord
                .TaskList_id = Me.Id
                .TaskList_Name = Me.Name
                .Item_Id = ItemId
                .Item_Desc = ItemDesc
                .Item_Order = ItemOrder
                .Event_Type = eventType
                .Event_Date = Now
                .Event_User = gUsuario.Iniciales
                .Event_Desc = eventDesc
                .Event_Result = eventResult
                i = .Insert()
            End With
            newRecord = Nothing
            insertLogEntry = i
        Catch ex As Exception
            ' A logging failure is shown to the user and reported as -1 rather than thrown, so
            ' reset, run and status updates carry on without a log row.
            MessageBox.Show("Error al grabar en la bitácora " & ex.Message, "ERROR DB", MessageBoxButtons.OK, MessageBoxIcon.Error)
            insertLogEntry = -1
        End Try

    End Function


    Public Function SavePrevProc(s As String, itemId As Integer, itemOrder As Integer) As Integer
        Dim oDet As CLS_TaskItemInfo

        Try
            oDet = Me._taskDetail_DAL.GetTaskListItem(Me.Id, itemOrder)

            If oDet IsNot Nothing Then
                oDet.InputVariables = s
                Return Me._taskDetail_DAL.Update(oDet)
            Else
                ' The arguments are filled in the order the message names them, so the first
                ' placeholder gets Me.Id and the second gets itemOrder.
                Throw New Exception(String.Format("No existe el item de la tarea lista {0} con orden {1}", Me.Id, itemOrder))
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al salvar la declaración de variables iniciales: {0}.", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

    End Function

    ''' <summary>
    ''' Each call creates a new session object and replaces any held one. It needs gUsuario to be
    ''' set. It returns the log insert result, which is -1 if the log write failed; it does not
    ''' throw in that case.
    ''' </summary>
    Public Function InitTaskListExecution(GlobalVars As String()) As Integer
        ' This function is executed the first time a the items of a list are going to be executed.
        Dim msg As String = String.Empty
        Dim i As Integer = 0

        Try
            With Me
                ' initialize the session variable object.

                ._sess_vars = New MINETRA.CoreFoundation.eBook.CLS_SESS_VARS

                ' Load the Variables to the Session Variables Object
                ' including the Session Id and Execution Date and Time in [_sess_id] and [_exec_Date_Time]

                ._sess_vars.putVar("_sess_id", ._sess_vars.getSessionId())
                ' This holds only the date, in the short date pattern of the current culture, even
                ' though the name mentions time.
                ._sess_vars.putVar("_exec_Date_Time", Format(Now, "Short Date"))

                If Not GlobalVars Is Nothing AndAlso GlobalVars.Length > 0 Then
                    ' intialize the indexed collection of  variables,  one for each entry in the GlobalVars array.

                    For i = 0 To GlobalVars.Length - 1
                        If Not (GlobalVars(i) Is Nothing) Then
                            ' The index follows the array position even when entries are skipped.
                            ' For example, {"a", Nothing, "c"} gives GlobalVars0 and GlobalVars2
                            ' and no GlobalVars1.
                            ._sess_vars.putVar(String.Format("{0}{1}", "GlobalVars", i), GlobalVars(i))
                        End If

                    Next i

                End If
                ' Parsing the user login information out of the session object.
                ' Here we assume that the user has been "logged", thus the object must be
                ' in the Session Object Collection
                ._sess_vars.putVar("_Usr_Login", gUsuario.Iniciales)
                ._sess_vars.putVar("_Usr_Rango", gUsuario.Nivel)
                ._sess_vars.putVar("_Usr_Position", gUsuario.PositionCode)
                ._sess_vars.putVar("_Usr_Group", gUsuario.GroupCode)
                ._sess_vars.putVar("_Usr_Codigo", IIf(IsNothing(gUsuario.Codigo), String.Empty, gUsuario.Codigo))
                ._sess_vars.putVar("_Usr_IdBoss", gUsuario.IdJefe)

                ' Log in the Bitácora, the event of the start of an execution sequence.
                InitTaskListExecution = Me.insertLogEntry(LogBeginExecuteListSeq, "Inicio ejecución lista : " & Me.Name, 0, String.Empty, 0, 0)
            End With

        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al terminar la ejecución de la lista de tareas: {0}.", ex.Message)

            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function Pre_ProcessTask_Item(step_ As Integer) As Integer
        'returns the total number of input vars

        'fill every input var according to this string = "var_in=value;var_in=value"  etc.

        ' Before calling the pre- processor, we need just to set a collection of variables
        ' to be used with the task at hand.

        ' however, such collection problers must be externally loaded

        ' If successful, it Returns the total number of input vars.

        Dim tokens() As String
        Dim subTok() As String
        Dim i As Integer
        Dim var_val As String
        Dim var_lkp As String
        Dim initResult As Integer
        Dim varFound As Boolean


        Try
            ' step_ is 0-based. A negative value passes this check and then fails on the array
            ' access.
            If Not Me.MenuItems Is Nothing AndAlso (step_ < MenuItems.Length) Then
                If Me._sess_vars Is Nothing Then
                    initResult = Me.InitTaskListExecution(Nothing)
                End If

                ' initResult stays 0 when a session already exists. It is -1 only when the
                ' start-of-sequence log write failed, and in that case the session object has
                ' still been created.
                If initResult >= 0 Then

                    ' Ask about if a value for each input parameter has been previously set,
                    ' then set the string array of variables to be used directly for the task execution
                    ' with the appropriate values.

                    If Me._sess_vars Is Nothing Then
                        Return 0
                    End If

                    Dim iSesion As Integer = _sess_vars.getSessionId()

                    If iSesion <= 0 Then
                        Return 0
                    End If

                    ' Returns 0 when no session is available or the step has no input definition,
                    ' so 0 means nothing was assigned.
                    If Me.ItemPreProc(step_) Is Nothing Then
                        Return 0
                    End If

                    If Me.ItemPreProc(step_).Length = 0 Then
                        Return 0
                    End If


                    ' step_idx is stored 1-based. For example, step_ 0 gives 1.
                    Me._sess_vars.putVar("step_idx", step_ + 1)
                    tokens = Me.ItemPreProc(step_).Split(";"c)

                    ' Entries are taken from the text before each ';', so the definition must end
                    ' with ';' for its last entry to be read. For example, "a='x';b=y;" splits
                    ' into three tokens and assigns a and b.
                    For i = 1 To tokens.Length - 1
                        var_lkp = String.Empty

                        subTok = tokens(i - 1).Split("="c)

                        'process individual parms.
                        If subTok.Length > 2 Then
                            'repair parm definition
                            subTok(1) = subTok(1) & "=" & subTok(2)
                        End If

                        If subTok.Length >= 2 Then ' Then si la textDef tiene valor

                            ' A value in single quotes is taken literally with its first and last
                            ' characters stripped, so 'abc' gives abc. A lone quote makes
                            ' Substring throw here, and the value becomes empty. An entry with
                            ' nothing after '=' makes Substring(0, 1) throw, which fails the whole
                            ' call.
                            If subTok(1).Substring(0, 1) = "'" Then
                                Try
                                    var_val = subTok(1).Substring(1, subTok(1).Length - 2)
                                Catch
                                    var_val = String.Empty
                                End Try
                            Else
                                ' try to get it from the collection of Global variables
                                ' before it might have pushed into the array will all values.
                                ' then, set a static value for the parameter
                                ' If not found on the array, then try to get it from the Session Object.
                                var_lkp = subTok(1)

                                var_val = Me._sess_vars.getVar(var_lkp, varFound)

                            End If

                            Me._sess_vars.putVar(subTok(0), var_val)

                        End If
                    Next i
                    Pre_ProcessTask_Item = i - 1
                Else
                    'return error condition

                    Pre_ProcessTask_Item = -1
                End If

            Else
                Console.WriteLine("No hay ítem de la lista seleccionado para su ejecución o el indice indicado está fuera de rango")
                Pre_ProcessTask_Item = -1
            End If

        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al ejecutar el pre-proceso de la tarea: {0}.", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function Post_ProcessTask_Item(step_ As Integer, Run_Status As Integer, ByRef newStatus As String, _
                                    ByRef newDate As DateTime, InteractiveMode As Integer) As Integer
        Dim rdo As Integer
        Dim bt As CLS_Bitacora

        Try
            ' InteractiveMode is passed on as the log source, so 1 logs a single step and any
            ' other value logs a sequence step. The step is recorded both in the task list log and
            ' in the system log below.
            rdo = UpdateRunStatus(ListDetail(step_).ItemId, Run_Status, step_, newStatus, newDate, InteractiveMode)

            ' Registra la evidencia en la bitácora de Log del sistema de control array
            bt = New CLS_Bitacora()
            bt.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Execute, String.Format("Ejecutó Item de Proceso: {0} - {1}", Name, ListDetail(step_).ItemDescription))

            Post_ProcessTask_Item = rdo
        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al ejecutar el post-proceso de la tarea: {0}.", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    Public Sub CloseSession()

        Try
            If Not (Me._sess_vars Is Nothing) Then
                ' If closeSession throws, the field is not cleared. The next pre-process call then
                ' reuses that object instead of starting a new session.
                Me._sess_vars.closeSession()
                Me._sess_vars = Nothing
            End If

        Catch ex As Exception
            Console.WriteLine("Error al cerrar la sesión en el método: " & ex.TargetSite.Name & ". Descripción del error : " & ex.Message)
            Exit Sub
        End Try


    End Sub

    Public Function SessionId() As Integer

        Try
            If Not (Me._sess_vars Is Nothing) Then
                ' With no active session, this returns 0.
                Return CType(Me._sess_vars.getSessionId(), Integer)
            End If

        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al obtener el valor del SESSION ID: {0}.", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function DeleteTask(TaskItem As CLS_TaskItemInfo) As Boolean
        ' Deletes a task from the task list collection and from the data base.

        Try
            ' The item is also removed from ListDetail by Contains and Remove, which use Equals,
            ' so it must be the same entry or compare equal to one.
            If Not (TaskItem Is Nothing) Then
                ' Items with TaskListId 0 have never been stored, so they are only removed from
                ' memory.
                If TaskItem.TaskListId > 0 Then
                    ' delete the record from the DB
                    _taskDetail_DAL.Delete(TaskItem.TaskListId, TaskItem.ItemOrder)
                End If

                ' delete it from the list collection.
                If ListDetail.Contains(TaskItem) Then
                    ListDetail.Remove(TaskItem)
                End If

                ' Returns False when TaskItem is Nothing.
                DeleteTask = True
            End If

        Catch ex As Exception
            Dim strError As String = String.Format("Ocurrió un error al borrar la tarea de la lista: {0}.", ex.Message)

            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function DeleteTaskList(TaskListId As Integer) As Boolean
        ' Deletes a task list information from the DB
        Try
            ' First delete the detail
            _taskDetail_DAL.ClearItems(TaskListId)

            ' Now the director part.
            _taskList_DAL.Delete(TaskListId)

            Return True
        Catch ex As Exception
            Dim strError As String = String.Format("Error al borrar la lista de tareas: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    Public Shared Function GetLogMain(TaskListId As Integer) As DataTable
        ' Returns the history log for a given TaskList as a standard Datatable Object.

        Dim bitacora() As CLS_TASKLIST_LOG
        Dim rec_reset As CLS_TASKLIST_LOG
        Dim oTable As DataTable
        Dim row As DataRow
        Dim i As Integer

        Try
            rec_reset = New CLS_TASKLIST_LOG()
            rec_reset.TaskList_id = TaskListId

            'Retrieve the List
            bitacora = CLS_TASKLIST_LOG.findBy(rec_reset)

            ' Set the structure of a DataTable to be return to the calling sub
            oTable = New DataTable("Bitacora") ' constante

            With oTable
                .Columns.Add("Event_Date", GetType(DateTime))
                .Columns.Add("Event_User", GetType(String))
                .Columns.Add("Event_Desc", GetType(String))
            End With


            'Traverse the log list
            If Not bitacora Is Nothing AndAlso bitacora.Length > 0 Then
                For Each record In bitacora
                    row = oTable.NewRow()
                    row("Event_Desc") = record.Event_Desc
                    row("Event_Date") = record.Event_Date
                    row("Event_User") = record.Event_User

                    oTable.Rows.Add(row)
                Next
            End If

            GetLogMain = oTable
        Catch ex As Exception
            Dim strError As String = String.Format("Error al recuperar el log de la lista de tareas: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function GetSimpleHelpTable() As DataTable
        ' Gets an simple display list of task lists.
        Dim oTable As DataTable
        oTable = _taskList_DAL.GetSimpleHelpTable()
        Return oTable
    End Function

    Public Function FindBy(ByVal TaskList As CLS_TaskListInfo) As List(Of CLS_TaskListInfo)
        Return _taskList_DAL.FindBy(TaskList)
    End Function


    Public Shared Function GetModuleVars(moduleName As String, varMode As String) As DataTable
        'Method that gets all the variables registered for a particular Module name.
        'It returns a datatable with the information.

        Dim cat_vars() As CLS_SESS_VARS_CAT
        Dim rec_reset As CLS_SESS_VARS_CAT
        Dim oTable As DataTable
        Dim row As DataRow
        Dim i As Integer

        Try
            rec_reset = New CLS_SESS_VARS_CAT()

            rec_reset.Module_Name = moduleName
            rec_reset.Var_Mode = varMode

            'Retrieve the List
            cat_vars = CLS_SESS_VARS_CAT.findBy(rec_reset)

            ' Set the structure of a DataTable to be return to the caller
            oTable = New DataTable()

            With oTable
                .Columns.Add("Code", GetType(Integer))
                .Columns.Add("Module", GetType(String))
                .Columns.Add("Name", GetType(String))
                .Columns.Add("Descripction", GetType(String))
                .Columns.Add("Type", GetType(String))
                .Columns.Add("Creation Date", GetType(DateTime))
                .Columns.Add("Variable Mode", GetType(String))
            End With


            'Traverse the vars list and add them to the data Table.
            If Not cat_vars Is Nothing AndAlso cat_vars.Length > 0 Then
                For Each record In cat_vars
                    If Not record Is Nothing Then

                        row = oTable.NewRow()
                        ' Code is not filled, so that column holds DBNull in every row.
                        row("Module") = record.Module_Name
                        row("Name") = record.Var_Name
                        row("Descripction") = record.Var_Desc
                        row("Type") = record.Var_Type
                        row("Creation Date") = record.Create_Date
                        row("Variable Mode") = record.Var_Mode

                        oTable.Rows.Add(row)
                    End If

                Next
            End If

            oTable.TableName = "ModuleVars"
            GetModuleVars = oTable
        Catch ex As Exception
            Console.WriteLine("Error al obtener la lista de variables registradas")
            ' Failures give Nothing instead of an exception, so callers must check for Nothing.
            GetModuleVars = Nothing
        End Try
    End Function

    Public Shared Function GetPriorModuleVars(moduleNames() As String, varMode As String) As DataTable
        'Method that gets all the variables registered for a collection
        ' of Module names and the corresponding rules
        'It returns a datatable with the information.
        Dim oTableDest As DataTable = Nothing
        Dim oTable As DataTable
        Dim rec_reset As CLS_SESS_VARS_CAT
        Dim cat_vars() As CLS_SESS_VARS_CAT
        Dim row As DataRow
        Dim index_ As Integer
        Dim i As Integer

        Try
            ' Set the structure of a DataTable to be return to the caller
            oTable = New DataTable()

            With oTable
                .Columns.Add("Code", GetType(Integer))
                .Columns.Add("Module", GetType(String))
                .Columns.Add("Name", GetType(String))
                .Columns.Add("Descripction", GetType(String))
                .Columns.Add("Type", GetType(String))
                .Columns.Add("Creation Date", GetType(DateTime))
                .Columns.Add("Variable Mode", GetType(String))
            End With


            'Traverse the list by Module Name ---
            If moduleNames.Length > 0 Then
                ' Indicates that parts or all of the current levels on
                ' the Execution Tree (from the current to the root)
                ' Are set to [DECENDANT] VarMode
                ' In addition it indicates, that we should traverse the list of
                '  Module Var names and attemp to find all variables registered
                '  for each on of them.

                ' Clone the destination Parameter
                ' and execute it for every Module Name.

                oTableDest = oTable.Clone()

                For index_ = 1 To moduleNames.Length
                    rec_reset = New CLS_SESS_VARS_CAT()
                    rec_reset.Module_Name = moduleNames(index_ - 1)
                    rec_reset.Var_Mode = varMode

                    'Retrieve the List
                    cat_vars = CLS_SESS_VARS_CAT.findBy(rec_reset)

                    'Traverse the vars list and add them to the data Table.
                    If Not cat_vars Is Nothing AndAlso cat_vars.Length > 0 Then
                        For Each record In cat_vars
                            ' A Module_Name of Nothing makes Trim throw, and then the whole result
                            ' becomes Nothing. Blank names are skipped.
                            If Not record Is Nothing AndAlso record.Module_Name.Trim() <> String.Empty Then
                                row = oTableDest.NewRow()

                                ' Code is the 1-based position of the module in moduleNames. For
                                ' example, rows from the second name get 2.
                                row("Code") = index_
                                row("Module") = record.Module_Name
                                row("Name") = record.Var_Name
                                row("Descripction") = record.Var_Desc
                                row("Type") = record.Var_Type
                                row("Creation Date") = record.Create_Date
                                row("Variable Mode") = record.Var_Mode

                                oTableDest.Rows.Add(row)
                            End If

                        Next
                    End If
                Next index_
            End If
            GetPriorModuleVars = oTableDest
        Catch ex As Exception
            Console.WriteLine("Error al obtener la lista de variables de los módulos subordinados " & ex.Message)
            GetPriorModuleVars = Nothing
        End Try
    End Function

    Public Shared Function GetAllModuleVars() As DataTable
        'Method that gets all the variables registered for a particular Module name.
        'It returns a datatable with the information.

        Dim cat_vars() As CLS_SESS_VARS_CAT
        Dim oTable As DataTable = Nothing
        Dim row As DataRow
        Dim i As Integer

        Try
            'Retrieve the List
            cat_vars = CLS_SESS_VARS_CAT.findBy(New CLS_SESS_VARS_CAT())

            ' Set the structure of a DataTable to be return to the caller
            oTable = New DataTable()

            With oTable
                .Columns.Add("Code", GetType(Integer))
                .Columns.Add("Module", GetType(String))
                .Columns.Add("Name", GetType(String))
                .Columns.Add("Descripction", GetType(String))
                .Columns.Add("Type", GetType(String))
                .Columns.Add("Creation Date", GetType(DateTime))
                .Columns.Add("Variable Mode", GetType(String))
            End With

            ' Test if there is at least one row

            If Not (cat_vars Is Nothing) AndAlso cat_vars.Length > 0 Then

                'Traverse the vars list and add them to the data Table.
                For Each record In cat_vars
                    If Not record Is Nothing Then

                        row = oTable.NewRow()
                        row("Module") = record.Module_Name
                        row("Name") = record.Var_Name
                        row("Descripction") = record.Var_Desc
                        row("Type") = record.Var_Type
                        row("Creation Date") = record.Create_Date
                        row("Variable Mode") = record.Var_Mode

                        oTable.Rows.Add(row)
                    End If

                Next

            End If
            oTable.TableName = "ModuleVars"
            GetAllModuleVars = oTable
        Catch ex As Exception
            Console.WriteLine("Error al obtener la lista de variables registradas")
            GetAllModuleVars = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns String.Empty only when the option exists and its type is not "Start Process". Both
    ''' the Start Process case and every failure return non-empty text.
    ''' </summary>
    Public Shared Function ValidateMenuElementForList(OptionId As Integer) As String
        ' This function validates that an menu (Task) element, is of the correct OptionTypeID (=1001)
        ' that amounts to a [Start Process] command.

        Dim Item As CLS_MenuOptionInfo
        Dim bc As CLS_MENU_FILE
        Dim ops As CLS_OptionType
        Dim ot As CLS_OptionTypeInfo
        Dim msg As String = String.Empty

        Try
            bc = New CLS_MENU_FILE()
            Item = bc.GetEntityObject(OptionId, False)
            If Not (Item Is Nothing) AndAlso Item.Id > 0 Then
                'test that it has the correct type
                ' Notice that we use a hardcoded value to test the start process code

                ops = New CLS_OptionType()

                ' The type is looked up by the name "Start Process". A missing type makes ot
                ' Nothing, and the catch then returns an error message.
                ot = ops.GetEntityObject("Start Process")
                If Item.ItemType = ot.Id Then
                    Console.WriteLine("El elemento de menú corresponde a un [Inicio de Proceso]")
                    msg = "El elemento de menú corresponde a un [Inicio de Proceso]"
                    ValidateMenuElementForList = msg
                Else
                    ValidateMenuElementForList = String.Empty
                End If
            Else
                Console.WriteLine("Las condiciones iniciales del elemento de menú para pertenecer a una tarea no se satisfacen")
                msg = "Las condiciones iniciales del elemento de menú para pertenecer a una tarea no se satisfacen"
                ValidateMenuElementForList = msg
            End If
        Catch ex As Exception
            Console.WriteLine("Error al validar ítem de menú " & ex.TargetSite.Name & ". " & ex.Message)
            msg = "Error al validar ítem de menú. " & ex.Message
            ValidateMenuElementForList = msg
        End Try
    End Function

    Public Function GetTaskListName(ByVal TaskList_Id As Integer) As String
        Return _taskList_DAL.GetTaskListName(TaskList_Id)
    End Function

End Class
End Namespace
