Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Véase información de la cita en Módulo Calendario
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ScheduleAppointmentInfo
        ''' <summary>
        ''' The backing field is Protected, so derived classes can set the identifier without going
        ''' through the property. Ids here are Long, while the other info classes use Integer. New
        ''' instances take AssignedUser and Supervisor from the login current at construction.
        ''' ModificationDate defaults to Now, and StartDate defaults to midnight of today.
        ''' CreationDate, EndDate and the other dates without an initializer stay at Date.MinValue.
        ''' </summary>
        Protected m_Id As Long

        ''' <summary>
        ''' Identificador de la cita
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Id() As Long
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Long)
                m_Id = Value
            End Set
        End Property
        ''' <summary>
        ''' Fecha de alta
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CreationDate As Date
        ''' <summary>
        ''' Tipo de actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ActivityTypeName As String = String.Empty
        ''' <summary>
        ''' Comentario de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Comment As String = String.Empty
        ''' <summary>
        ''' Usuario al que se le asigna la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AssignedUser As String = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
        ''' <summary>
        ''' Supervisor de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Supervisor As String = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
        ''' <summary>
        ''' Descripción de la actividad 1
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help1 As String = String.Empty
        ''' <summary>
        ''' ID de la actividad 1
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HelpId1 As Integer
        ''' <summary>
        ''' Descripción de la actividad 2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help2 As String = String.Empty
        ''' <summary>
        ''' ID de la actividad 2
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HelpId2 As Integer
        ''' <summary>
        ''' Descripción de la actividad 3
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Help3 As String = String.Empty
        ''' <summary>
        ''' ID de la actividad 3
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HelpId3 As Integer
        ''' <summary>
        ''' Nombre de subtipo de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SubActivityTypeName As String = String.Empty
        ''' <summary>
        ''' Define si la actividad tiene alta prioridad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HighPriority As String = "N"
        ''' <summary>
        ''' Fecha de cambio
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ModificationDate As Date = Now
        ''' <summary>
        ''' Fecha de inicio de vigencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StartDate As Date = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        ''' <summary>
        ''' Fecha de reprogramación
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReprogDate As Date
        ''' <summary>
        ''' Fecha estimada de vigencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EstimatedDate As Date
        ''' <summary>
        ''' Fecha original de vigencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OriginalDate As Date
        ''' <summary>
        ''' Fecha de vencimiento
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EndDate As Date
        ''' <summary>
        ''' Fecha de cancelación
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CancelationDate As Date
        ''' <summary>
        ''' Hora de inicio de vigencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StartHour As Integer
        ''' <summary>
        ''' Minutos de inicio de vigencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StartMinute As Integer
        ''' <summary>
        ''' Estatus de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property StatusId As eStatus
        ''' <summary>
        ''' Llave de la configuración de agenda
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ScheduleConfigCode As String
        ''' <summary>
        ''' Indica si debe notificar
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Notify As Boolean
        ''' <summary>
        ''' Resultado de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Resultado As String
        ''' <summary>
        ''' Segundo supervisor de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Supervisor2 As String
        ''' <summary>
        ''' Nombre del usuario que aprobo la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AsignadoPor As String
        ''' <summary>
        ''' Meta de la actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Meta As String
        ''' <summary>
        ''' Usuario que tiene listo todo lo de una actividad
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Enterado As String
        ''' <summary>
        ''' Indica si el evento abarca todo un día.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllDay As Boolean = False
        ''' <summary>
        ''' Indica la localidad donde se llevará a cabo o donde se da el evento.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Location As String = String.Empty
        ''' <summary>
        ''' Indica el porcentaje que se ha completado en la cita/tarea.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PercentComplete As Integer = 0
        ''' <summary>
        ''' Indica el recordatorio que se ha establecido para la cita.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReminderInfo As String = String.Empty
        ''' <summary>
        ''' Indica el tipo de actividad, ya sea Tarea o Cita.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Type As Integer = 0
        ''' <summary>
        ''' Nombres de los campos correspondientes a Actividades
        ''' </summary>
        ''' <remarks></remarks>
        Public Class FieldName
            ''' <summary>
            ''' The identifier column is written in lower case as "num_doc", while other classes use
            ''' "NUM_DOC" or "Num_doc".
            ''' </summary>
            Public Const Id As String = "num_doc"
            ''' <summary>
            ''' No default is set for CreationDate, so an unsaved instance carries Date.MinValue
            ''' here.
            ''' </summary>
            Public Const CreationDate As String = "fha_alta"
            Public Const ActivityTypeName As String = "TipoActividad"
            Public Const Comment As String = "Comentario"
            Public Const AssignedUser As String = "UsuarioAsignado"
            Public Const Supervisor As String = "Supervisor"
            Public Const Help1 As String = "Ayuda1"
            Public Const HelpId1 As String = "IdHelp1"
            Public Const Help2 As String = "Ayuda2"
            Public Const HelpId2 As String = "IdHelp2"
            Public Const Help3 As String = "Ayuda3"
            Public Const HelpId3 As String = "IdHelp3"
            Public Const SubActivityTypeName As String = "SubTipoAct"
            ''' <summary>
            ''' HighPriority is a string flag that defaults to "N", not a Boolean.
            ''' </summary>
            Public Const HighPriority As String = "AltaPrioridad"
            ''' <summary>
            ''' ModificationDate holds the time the instance was created until someone assigns it.
            ''' </summary>
            Public Const ModificationDate As String = "FechaCambio"
            ''' <summary>
            ''' By default StartDate holds today's date with the time cut to 00:00:00. For example,
            ''' if Now is 14:35 on some day, StartDate is 00:00 on that same day.
            ''' </summary>
            Public Const StartDate As String = "FechaInicio"
            Public Const ReprogDate As String = "FechaReprog"
            Public Const EstimatedDate As String = "FechaEstimada"
            Public Const OriginalDate As String = "FechaOriginal"
            Public Const EndDate As String = "FechaTerminacion"
            Public Const CancelationDate As String = "FechaCancelacion"
            ''' <summary>
            ''' The start time is kept as two integers, with the hour here and the minutes in the
            ''' next column. It is not part of StartDate.
            ''' </summary>
            Public Const StartHour As String = "HoraInicio"
            ''' <summary>
            ''' This constant is named StartMinutes, but the property is StartMinute. Code that
            ''' pairs constants with properties by name will not match these two.
            ''' </summary>
            Public Const StartMinutes As String = "MinutosInicio"
            ''' <summary>
            ''' StatusId holds an eStatus value, which is an Integer underneath.
            ''' </summary>
            Public Const StatusId As String = "Estatus"
            Public Const ScheduleConfigCode As String = "ScheduleConfigCode"
            Public Const Notify As String = "Notify"
            ''' <summary>
            ''' The Resultado property is stored in the column "NoUsado1".
            ''' </summary>
            Public Const Resultado As String = "NoUsado1"
            Public Const Supervisor2 As String = "Supervisor2"
            Public Const AsignadoPor As String = "AsignadoPor"
            Public Const Meta As String = "Meta"
            Public Const Enterado As String = "Enterado"
            Public Const AllDay As String = "AllDay"
            Public Const Location As String = "Location"
            Public Const PercentComplete As String = "PercentComplete"
            Public Const ReminderInfo As String = "ReminderInfo"
            ''' <summary>
            ''' Type defaults to 0. No mapping from its numbers to tasks or appointments is defined
            ''' in this class.
            ''' </summary>
            Public Const Type As String = "Type"
        End Class
        ''' <summary>
        ''' Value of StatusId
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum eStatus
            ''' <summary>
            ''' New is 0, and the members after it take 1 to 4 in the order written. Inserting or
            ''' reordering members changes those numbers, so a stored status number would then read
            ''' as a different status.
            ''' </summary>
            [New] = 0
            Programmed
            InCurse
            Finished
            Cancelled
            ''' <summary>Passed on to another user; it can still change, like a new one.</summary>
            Reasignada
        End Enum
    End Class
End Namespace
