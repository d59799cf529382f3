Namespace eBOOK.DataLayer.InternalBooks
    Partial Public Class CLS_SemaphoreConfigDAL
        ''' <summary>
        ''' Columns of the header table of the semaphore configuration book.
        ''' </summary>
        Public NotInheritable Class LIST_TABLE_HEADER
            ''' <summary>
            ''' Member names are lower-case but the column texts are mixed case; queries use the
            ''' text, so uid yields "Id".
            ''' </summary>
            Public Const uid As String = "Id"
            Public Const code As String = "Code"
            Public Const name As String = "Name"
            Public Const description As String = "Description"
            ''' <summary>
            ''' Description, filter and report each have one column per colour (Green, Yellow, Red).
            ''' Adding or renaming a colour touches all three groups.
            ''' </summary>
            Public Const description_green As String = "Description_Green"
            Public Const description_yellow As String = "Description_Yellow"
            Public Const description_red As String = "Description_Red"
            Public Const filter_green As String = "Filter_Green"
            Public Const filter_yellow As String = "Filter_Yellow"
            Public Const filter_red As String = "Filter_Red"
            ''' <summary>
            ''' This is the only report column without a colour suffix, unlike the three that
            ''' follow.
            ''' </summary>
            Public Const report_principal As String = "Report_Principal"
            Public Const report_green As String = "Report_Green"
            Public Const report_yellow As String = "Report_Yellow"
            Public Const report_red As String = "Report_Red"
            Public Const schedule_id As String = "Schedule_Id"
            Public Const workspace_id As String = "WorkSpace_Id"
            Public Const usar_agenda As String = "Usar_Agenda"
        End Class
    End Class
End Namespace
