' Holds one inbox message as a plain data object with auto-implemented properties and no behavior.
' Two nested enums give the message kind and its read state, and the nested FieldName class keeps
' a string key beside most properties. Nothing here validates values, so every property keeps its
' type default until a caller sets it.
Namespace ABCP.EntityObjects

    Public Class CLS_MessageInfo
        ''' <summary>
        ''' Message is 0, so a new instance is a Message until MessageType is set.
        ''' </summary>
        Public Enum eMessageType
            Message = 0
            Flag = 1
        End Enum
        ''' <summary>
        ''' Read is 0, so a new instance reports Read, not New, until Status is assigned. New needs
        ''' brackets because it is a keyword.
        ''' </summary>
        Public Enum eStatus
            Read = 0
            [New] = 1
        End Enum
        ''' <summary>
        ''' The keys are constants, so callers can refer to them without repeating the literal
        ''' strings.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "ID"
            Public Const Type As String = "MTIPO__77"
            Public Const Status As String = "MSTATUS77"
            Public Const DestinationId As String = "MCVEDES77"
            Public Const SenderName As String = "MNOMORI77"
            Public Const CreationDate As String = "MFHACAP77"
            Public Const CreationHour As String = "MHRACAP77"
            Public Const InitialDate As String = "MFHAINI77"
            Public Const FinalDate As String = "MFHAFIN77"
            ''' <summary>
            ''' There are five line keys here, but the class itself holds a single Message string.
            ''' </summary>
            Public Const MessageLine1 As String = "MLINEA177"
            Public Const MessageLine2 As String = "MLINEA277"
            Public Const MessageLine3 As String = "MLINEA377"
            Public Const MessageLine4 As String = "MLINEA477"
            Public Const MessageLine5 As String = "MLINEA577"
            Public Const SenderId As String = "MSENDER77"
            Public Const RequireConfirmation As String = "MCONFIRM77"
            Public Const Asunto As String = "mAsunto"
            Public Const Ubicacion As String = "mUbicacion"
            Public Const ScheduleCode As String = "ScheduleCode"
            Public Const ActivityId As String = "ActivityId"
            Public Const HTMLField As String = "HTMLField"
            Public Const IdConfirmationMessage As String = "MCIDCONFIRM77"
            Public Const DestinoMails As String = "DestinoMails"
            Public Const IdHelp1 As String = "IdHelp1"
            Public Const IdHelp2 As String = "IdHelp2"
            Public Const IdHelp3 As String = "IdHelp3"
            Public Const Ayuda1 As String = "Ayuda1"
            Public Const Ayuda2 As String = "Ayuda2"
            Public Const Ayuda3 As String = "Ayuda3"
            Public Const InitialHour As String = "MHORAINI"
        End Class
        Public Property Id As Integer
        Public Property MessageType As eMessageType
        Public Property Status As eStatus
        Public Property DestinationId As Integer
        Public Property SenderName As String
        ''' <summary>
        ''' The dates are typed as Date, but CreationHour and InitialHour are strings, so no time
        ''' format is enforced on them.
        ''' </summary>
        Public Property CreationDate As Date
        Public Property CreationHour As String
        Public Property InitialDate As Date
        Public Property FinalDate As Date
        Public Property Message As String
        Public Property SenderId As Integer
        ''' <summary>
        ''' This is False by default, so confirmation is off unless set.
        ''' </summary>
        Public Property NeedReadConfirmation As Boolean
        Public Property Asunto As String
        Public Property Ubicacion As String
        Public Property ScheduleCode As String
        Public Property ActivityId As Integer

        ''' <summary>
        ''' Campo para el envío del cuerpo del mensaje en formato HTML, así como las capturas de pantalla
        ''' </summary>
        Public Property HTMLField As String
        ''' <summary>
        ''' Aplica para el envío de mensajes de confirmación
        ''' </summary>
        Public Property IdConfirmationMessage As Integer
        ''' <summary>
        ''' Validamos si el envío del mensaje aparte de usarse como mensaje en la bandeja se usará como un correo electrónico
        ''' </summary>
        Public Property DestinoMails As String

        ''' <summary>
        ''' All three start at 0 when not set.
        ''' </summary>
        Public Property IdHelp1 As Integer
        Public Property IdHelp2 As Integer
        Public Property IdHelp3 As Integer

        ''' <summary>
        ''' Like the other strings in this class, these have no initializer and start as Nothing.
        ''' </summary>
        Public Property Ayuda1 As String
        Public Property Ayuda2 As String
        Public Property Ayuda3 As String

        Public Property InitialHour As String
    End Class

End Namespace
