' Writes diagnostic messages either to the Windows event log or to a monthly text file under the
' current directory. The two methods share no state and do not depend on each other.
Imports System.Diagnostics
Imports System.Data.SqlClient

Namespace BusinessLayer
    Public Class CLS_EventLog

        ''' <summary>
        ''' Registers AppName as a source under LogName on first use, which can need elevated
        ''' rights. Any failure returns False instead of throwing.
        ''' </summary>
        Public Shared Function WriteToEventLog(ByVal Entry As String,
                                               Optional ByVal AppName As String = "Minetra", Optional ByVal EventType As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information,
                                               Optional ByVal LogName As String = "Application") As Boolean
            Dim objEventLog As New EventLog()
            Try
                'Register the App as an Event Source
                If Not EventLog.SourceExists(AppName) Then
                    EventLog.CreateEventSource(AppName, LogName)
                End If
                objEventLog.Source = AppName
                objEventLog.WriteEntry(Entry, EventType)
                Return True
            Catch Ex As Exception
                Return False
            Finally
                objEventLog.Dispose()
            End Try
        End Function
        Public Shared Sub AppendToLogFile(ByVal Message As String)
            Dim LogFile As IO.TextWriter
            Dim LogPath As String = IO.Path.Combine(System.Environment.CurrentDirectory, "LogFiles")
            If Not IO.Directory.Exists(LogPath) Then IO.Directory.CreateDirectory(LogPath)
            ' The yyyyMM format gives one file per calendar month, named by a four-digit year and
            ' a two-digit month.
            Dim LogFileFullPath As String = IO.Path.Combine(LogPath, String.Format("{0:yyyyMM}.txt", DateTime.Now))
            If Not IO.File.Exists(LogFileFullPath) Then
                LogFile = IO.File.CreateText(LogFileFullPath)
            Else
                LogFile = IO.File.AppendText(LogFileFullPath)
            End If
            ' hh with tt is a 12-hour clock with an AM/PM marker, and zzz adds the UTC offset.
            LogFile.WriteLine(String.Format("{0:yyyy-MM-dd hh:mm:ss tt zzz}: {1}", DateTime.Now, Message))
            LogFile.Flush()
            LogFile.Close()
        End Sub
    End Class
End Namespace
