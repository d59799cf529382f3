Namespace eBOOK.DataLayer.InternalBooks
    ' Column names of the schedule books (Agenda_Sistema and the books of each schedule
    ' configuration) and the filters this class builds over them.
    Partial Public Class CLS_ScheduleAppointment

        Private Const ConstBook_Master As String = "eClient"
        ''' <summary>
        ''' Pattern applied to dates before they fill the date placeholder of the filters. Month 3,
        ''' day 5 comes out as the four-digit year followed by -03-05.
        ''' </summary>
        Private Const SqlFormatDate1 As String = "yyyy-MM-dd"
        ''' <summary>Activities not finished nor cancelled whose estimated date has passed ({0} date, {1} schedule column, {2} schedule code).</summary>
        Private Const SqlConditionalFilter1 As String = " EstimatedDate < '{0}' AND Status NOT IN (3, 4) AND {1} = '{2}' "
        ''' <summary>The same for the activities assigned to one user ({0} user).</summary>
        Private Const SqlConditionalFilter2 As String = " AssignedUser = '{0}' AND EstimatedDate < '{1}' AND Status NOT IN (3, 4) AND {2} = '{3}' "

        ''' <summary>
        ''' NotInheritable holders of string constants, so queries and row readers share one
        ''' spelling of each column; no instances are needed.
        ''' </summary>
        Public NotInheritable Class FieldNames
            ''' <summary>
            ''' Columns and alias common to book records, kept apart from the schedule-specific
            ''' columns below.
            ''' </summary>
            Public NotInheritable Class eBookDebug
                ''' <summary>The record's number (NUM_DOC, its key); a deleted appointment keeps it negated.</summary>
                Public Const ID As String = "NUM_DOC"
                Public Const CREADO As String = "FHA_ALTA"
                ''' <summary>Alias of the schedule table in the queries.</summary>
                Public Const BODY As String = "BODY"
            End Class

            ''' <summary>
            ''' The constant names and column texts differ in several places; for example ASIGNADO
            ''' is AssignedUser, ASIGNADOPOR is AsignadoPor and STATUSID is Status. Always use the
            ''' constant rather than retyping the text.
            ''' </summary>
            Public NotInheritable Class ScheduleAppointment
                Public Const ACTIVITYTYPENAME As String = "ActivityTypeName"
                Public Const SUBACTIVITYTYPENAME As String = "SubActivityTypeName"
                ''' <summary>
                ''' This is the column SqlConditionalFilter2 compares with the user placeholder.
                ''' </summary>
                Public Const ASIGNADO As String = "AssignedUser"
                Public Const ASIGNADOPOR As String = "AsignadoPor"
                Public Const SUPERVISOR As String = "Supervisor"
                Public Const SUPERVISOR2 As String = "Supervisor2"
                Public Const COMMENT As String = "Comments"
                Public Const SUBJECT As String = "Subject"
                Public Const LOCATION As String = "Location"
                Public Const HELP1 As String = "Help1"
                Public Const HELP2 As String = "Help2"
                Public Const HELP3 As String = "Help3"
                Public Const HELPID1 As String = "HelpId1"
                Public Const HELPID2 As String = "HelpId2"
                Public Const HELPID3 As String = "HelpId3"
                Public Const HIGHPRIORITY As String = "HighPriority"
                ''' <summary>
                ''' The constant is spelled STARDATE, without the T, and references must use that
                ''' spelling.
                ''' </summary>
                Public Const STARDATE As String = "StartDate"
                Public Const STARTHOUR As String = "StartHour"
                Public Const STARTMINUTE As String = "StartMinute"
                Public Const ENDDATE As String = "EndDate"
                ''' <summary>
                ''' Both conditional filters compare this column against the cut-off date.
                ''' </summary>
                Public Const ESTIMATEDDATE As String = "EstimatedDate"
                Public Const ORIGINALDATE As String = "OriginalDate"
                Public Const REPROGDATE As String = "ReprogDate"
                Public Const CANCELATIONDATE As String = "CancelationDate"
                ''' <summary>
                ''' MODIFICATIONDATE maps to LastUpdate, not to a column named after the constant.
                ''' </summary>
                Public Const MODIFICATIONDATE As String = "LastUpdate"
                Public Const ALLDAY As String = "AllDay"
                ''' <summary>
                ''' Both conditional filters leave out the values 3 and 4 of this column.
                ''' </summary>
                Public Const STATUSID As String = "Status"
                Public Const NOTIFY As String = "Notify"
                ''' <summary>
                ''' The column is ScheduleConfigCode even though the constant is SCHEDULECONFIG.
                ''' </summary>
                Public Const SCHEDULECONFIG As String = "ScheduleConfigCode"
                Public Const RESULTADO As String = "Resultado"
                Public Const META As String = "Meta"
                Public Const ENTERADO As String = "Enterado"
                Public Const PERCENTCOMPLETE As String = "PercentComplete"
                Public Const REMINDERINFO As String = "ReminderInfo"
                Public Const TYPE As String = "Type"
                Public Const VOLUMEFROM As String = "VolumeFrom"
                Public Const VOLUMETO As String = "VolumeTo"
                Public Const NUMBERFROM As String = "NumberFrom"
                Public Const NUMBERTO As String = "NumberTo"
                Public Const ISBNFROM As String = "IsbnFrom"
                Public Const ISBNTO As String = "IsbnTo"
                Public Const OREGISTRO As String = "ORegistro"
                Public Const SECTOR As String = "Sector"
            End Class
        End Class
    End Class
End Namespace
