' Writes Windows event log entries and creates event sources and custom logs. Every write and
' setup step runs inside a Using block on the mutex returned by HelperClass.ObtainEventLogMutex.
' The shared constructor registers a default source in the Application log once. The Write
' overloads differ in whether they take an explicit source or EventLog, and only the
' category-with-source overload and the EventLog-without-category overload swallow write errors.
' The others let exceptions reach the caller.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.Win32.SafeHandles
Imports System
Imports System.Diagnostics


Public NotInheritable Class Logger

    ''' <summary>
    ''' Holds the Application log; its display name is used when the default source is registered.
    ''' </summary>
    Private Shared defaultLog As New EventLog("Application")
    Private Shared defaultSource As String = EnumAndConstant.ApplicationName(EnumAndConstant.GetOEMStatus)
    Private Shared defaultEventType As EventLogEntryType
    Private Shared defaultEventId As Integer
    Shared Sub New()

        ' The first check avoids taking the mutex on every start. The second check inside the
        ' mutex covers another process registering the source in the meantime.
        If Not EventLog.SourceExists(defaultSource) Then


            Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex

                If Not EventLog.SourceExists(defaultSource) Then
                    EventLog.CreateEventSource(defaultSource, defaultLog.LogDisplayName)
                End If

            End Using

        End If
        defaultEventType = EventLogEntryType.Information
        ' Overloads without an explicit type or id use Information and 200.
        defaultEventId = 200
    End Sub

    ''' <summary>
    ''' Uses the static EventLog.WriteEntry, so the source must already be registered. Exceptions
    ''' are not caught here.
    ''' </summary>
    Public Shared Sub Write(ByVal source As String, ByVal message As String, ByVal eventType As EventLogEntryType, Optional ByVal eventId As Integer = 200)

        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex
            EventLog.WriteEntry(source, message, eventType, eventId)
        End Using


    End Sub
    Public Shared Sub Write(ByVal source As String,
                            ByVal message As String,
                            ByVal eventType As EventLogEntryType,
                            ByVal eventId As Integer,
                            ByVal eventCategory As Short)


        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex
            Try

                EventLog.WriteEntry(source,
                                    message,
                                    eventType,
                                    eventId,
                                    eventCategory)
            Catch ex As Exception

            End Try
        End Using


    End Sub

    Public Shared Sub Write(ByVal message As String,
                          ByVal eventType As EventLogEntryType,
                           ByVal eventId As Integer,
                           ByVal eventCategory As Short, ByVal log As EventLog)

        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex
            log.WriteEntry(message,
                           eventType,
                           eventId,
                           eventCategory)

        End Using
    End Sub

    Public Shared Sub Write(ByVal message As String,
                           ByVal source As String,
                           ByVal eventType As EventLogEntryType,
                           ByVal eventId As Integer,
                           ByVal eventCategory As Short, ByVal log As EventLog)

        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex
            EventLog.WriteEntry(source, message,
                           eventType,
                           eventId,
                           eventCategory)
        End Using
    End Sub

    ''' <summary>
    ''' Goes through the first overload with the default source, Information type and id 200.
    ''' </summary>
    Public Shared Sub Write(ByVal message As String)
        Write(defaultSource, message, defaultEventType, defaultEventId)
    End Sub

    Public Shared Sub Write(ByVal message As String,
                          ByVal eventType As EventLogEntryType,
                          ByVal eventId As Integer,
                          ByVal log As EventLog)
        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex
            Try
                log.WriteEntry(message, eventType, eventId)
            Catch ex As Exception

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Uses the Information type and id 200 on the given log, and errors are swallowed by the
    ''' overload it calls.
    ''' </summary>
    Public Shared Sub Write(ByVal message As String, ByVal log As EventLog)

        Write(message, defaultEventType, defaultEventId, log)

    End Sub


    ''' <summary>
    ''' Deletes only the first log whose name starts with the first 8 characters of eventLogName. A
    ''' name shorter than 8 characters makes Substring throw.
    ''' </summary>
    Private Shared Sub DeleteEventLogByName(ByVal eventLogName As String)
        Dim eventLogs() As EventLog = EventLog.GetEventLogs

        For Each ev As EventLog In eventLogs

            If ev.Log.StartsWith(eventLogName.Substring(0, 8)) Then
                EventLog.Delete(ev.Log)
                Exit Sub
            End If

        Next




    End Sub

    ''' <summary>
    ''' If the source is already registered to a different log, three characters from a new GUID are
    ''' appended to get a fresh source name (for example "MySource" becomes "MySourcea1b"). The
    ''' returned EventLog uses that possibly changed name.
    ''' </summary>
    Private Shared Function CreateNewEventLog(ByVal source As String, ByVal eventLogName As String) As EventLog

        If EventLog.SourceExists(source) And Not (EventLog.LogNameFromSourceName(source, ".").Equals(eventLogName, StringComparison.OrdinalIgnoreCase)) Then
            source = source + (Guid.NewGuid.ToString.Substring(0, 3))
            EventLog.CreateEventSource(source, eventLogName)
        Else
            If Not (EventLog.SourceExists(source)) Then
                EventLog.CreateEventSource(source, eventLogName)
            End If
        End If
        Dim Elog As EventLog = New EventLog(eventLogName)
        Elog.Source = source
        ' 52428800 / 1024 = 51200, so the log is capped at 51200 KB.
        Elog.MaximumKilobytes = 52428800 / 1024 ' 52428800 is 50 meg in bytes, so just convert it. 
        Elog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
        Return Elog
    End Function

    ''' <summary>
    ''' Registers the source only when the target log already exists. Otherwise it still returns an
    ''' EventLog bound to the local machine "." with that source name.
    ''' </summary>
    Public Shared Function SetupEventSource(ByVal eventSourceName As String, ByVal eventLogName As String) As EventLog
        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex

            If Not (EventLog.SourceExists(eventSourceName)) And EventLog.Exists(eventLogName) Then
                EventLog.CreateEventSource(eventSourceName, eventLogName)
                ' Spins, yielding with Sleep(0), until the new registration can be seen, so the
                ' returned EventLog can write right away.
                Do While Not (EventLog.SourceExists(eventSourceName))
                    Thread.Sleep(0)
                Loop
            End If
            Return New EventLog(eventLogName, ".", eventSourceName)
        End Using
    End Function

    ''' <summary>
    ''' Runs CreateNewEventLog under the event log mutex so concurrent callers do not both create
    ''' the same source.
    ''' </summary>
    Public Shared Function SetupEventLog(ByVal eventLogName As String, ByVal eventSourceName As String) As EventLog

        Dim log As EventLog = Nothing
        Using m As Mutex = Ellerix.MMMCommon.HelperClass.ObtainEventLogMutex

            log = CreateNewEventLog(eventSourceName, eventLogName)

        End Using
        Return log
    End Function

End Class
