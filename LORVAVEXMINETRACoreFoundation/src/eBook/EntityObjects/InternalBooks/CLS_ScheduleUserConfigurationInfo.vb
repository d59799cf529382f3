' Holds schedule display settings as plain auto-properties: a start and end hour kept as strings,
' an interval and an anticipation day count as integers, five groups of three colours, and view
' and permission flags. The nested FieldName class gives one string key per property, each
' constant carrying the same name as its property, so keys and properties pair up by name. Nothing
' in the class reads those keys or checks any value, so callers own all validation.
Namespace eBook.EntityObjects.InternalBooks

	Public Class CLS_ScheduleUserConfigurationInfo
		''' <summary>
		''' Constants here are compile-time strings; the upper groups use short codes, while the
		''' last seven reuse the property name text as their key.
		''' </summary>
		Public Class FieldName
			Public Const InitialHour As String = "HINI"
			Public Const FinalHour As String = "HFIN"
			Public Const Interval As String = "INTER"
			Public Const AnticipationDays As String = "DANT"
			Public Const ViewExpiredActivities As String = "PVEN"

			Public Const DurationColor As String = "CDUR"
			Public Const TextColor As String = "CTEX"
			Public Const BackgroundColor As String = "CFON"
			Public Const DurationInProcessColor As String = "CDURP"
			Public Const TextInProcessColor As String = "CTEXP"
			Public Const BackgroundInProcessColor As String = "CFONP"
			Public Const DurationFinishedColor As String = "CDURT"
			Public Const TextFinishedColor As String = "CTEXT"
			Public Const BackgroundFinishedColor As String = "CFONT"
			Public Const DurationCancelledColor As String = "CDURC"
			Public Const TextCancelledColor As String = "CTEXC"
			Public Const BackgroundCancelledColor As String = "CFONC"
			Public Const DurationFinalizadoColor As String = "CDURF"
			Public Const TextFinalizadoColor As String = "CTEXF"
			Public Const BackgroundFinalizadoColor As String = "CFONF"

            Public Const GroupType As String = "GroupType"
            Public Const ActiveViewType As String = "ActiveViewType"
            Public Const SnapToCells As String = "SnapToCells"
            Public Const WorkTimeOnly As String = "WorkTimeOnly"
            Public Const CalendarLocation As String = "CalendarLocation"

			Public Const AllowShowMultiSchedule As String = "AllowShowMultiSchedule"
			Public Const AllowScheduleChange As String = "AllowScheduleChange"

		End Class

		''' <summary>
		''' Leaves every property at its type default: Nothing for the strings, 0 for the integers,
		''' False for the booleans and the Color type's default value.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' Stored as text, so nothing here checks the format or that the start comes before the
		''' end.
		''' </summary>
		Public Property InitialHour As String

		Public Property FinalHour As String

		Public Property Interval As Integer

		Public Property AnticipationDays As Integer

		Public Property ViewExpiredActivities As Boolean

		''' <summary>
		''' Each state group has a Duration, Text and Background colour; the unsuffixed group here
		''' is followed by InProcess, Finished, Cancelled and Finalizado groups, matching FieldName
		''' keys ending in P, T, C and F.
		''' </summary>
		Public Property DurationColor As Color
		Public Property TextColor As Color
		Public Property BackgroundColor As Color

		Public Property DurationInProcessColor As Color
		Public Property TextInProcessColor As Color
		Public Property BackgroundInProcessColor As Color

		Public Property DurationFinishedColor As Color
		Public Property TextFinishedColor As Color
		Public Property BackgroundFinishedColor As Color

		Public Property DurationCancelledColor As Color
		Public Property TextCancelledColor As Color
		Public Property BackgroundCancelledColor As Color

		Public Property DurationFinalizadoColor As Color
		Public Property TextFinalizadoColor As Color
        Public Property BackgroundFinalizadoColor As Color

        ''' <summary>
        ''' The explicit 0 equals the Integer default, so it changes nothing at construction.
        ''' </summary>
        Public Property GroupType As Integer = 0

        Public Property ActiveViewType As Integer = 0

        Public Property WorkTimeOnly As Boolean
        ''' <summary>
        ''' SnapToCells is an Integer although WorkTimeOnly beside it is a Boolean, so code
        ''' assigning it must supply a number.
        ''' </summary>
        Public Property SnapToCells As Integer
        Public Property CalendarLocation As Integer

		Public Property AllowShowMultiSchedule As Boolean
		Public Property AllowScheduleChange As Boolean

    End Class
End Namespace
