' Keeps MigStats records as files in a shared folder under CommonApplicationData so they can be
' sent later. SaveMetricsToQueue serializes each record to its own GUID-named .SI file.
' GetStatsRecordsFromQueue reads a batch of those files, renames each one to .Processing and
' stores the new path on the record so the caller can find the file again. CleanUpQueue turns
' every .Processing file back into .SI, so records that were handed out but never finished are
' fetched again. Log appends timestamped lines to Log.txt in the parent Queue folder.
Imports System.IO
Imports Ellerix.MMMCommon.EllerixADHelperClass.EllerixADHelper
''' <summary>
''' Disk queue of MigStats records. A file is *.SI while it waits and *.Processing once it has been
''' handed out. Every queue access holds the named mutex "Ellerix.Cloud.Metrics", so separate
''' processes share one lock.
''' </summary>
Public Class CloundStatsQueue

    ''' <summary>
    ''' Outgoing queue folder. It sits under the machine-wide application data folder, so every user
    ''' and process on the machine sees the same queue.
    ''' </summary>
    Public Shared ReadOnly _LocalDiskQueueLocationOut As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ellerix\Queue\Out"
    Public Shared ReadOnly _LocalLoglocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ellerix\Queue"
    Public Const LogFileName As String = "Log.txt"
    ''' <summary>
    ''' CreateDirectory also builds any missing parents, so after construction the Queue folder that
    ''' Log writes into exists too.
    ''' </summary>
    Public Sub New()
        If Not (System.IO.Directory.Exists(_LocalDiskQueueLocationOut)) Then
            System.IO.Directory.CreateDirectory(_LocalDiskQueueLocationOut)
        End If
    End Sub

    ''' <summary>
    ''' Puts handed-out records back in the queue by renaming them. A file that cannot be renamed is
    ''' logged and skipped, and the remaining files are still processed.
    ''' </summary>
    Public Sub CleanUpQueue()
        'try to clean up records that may be stuck in the out queue.
        Dim qfiles() As String = Nothing
        Using m As New EllerixMutex("Ellerix.Cloud.Metrics")
            qfiles = System.IO.Directory.GetFiles(_LocalDiskQueueLocationOut, "*.Processing", SearchOption.TopDirectoryOnly)
            If qfiles IsNot Nothing Then
                If qfiles.Length <> 0 Then
                    Log("Found " & qfiles.Length.ToString & " local queued files that need to be cleaned.")
                End If
                For Each f In qfiles
                    Try
                        ' ChangeExtension swaps only the last extension, so "abc.Processing"
                        ' becomes "abc.SI" and keeps its GUID name.
                        File.Move(f, Path.ChangeExtension(f, "SI"))
                    Catch ex As Exception
                        Log("Error requeuing metrics record - Error: " & ex.ToString)
                    End Try
                Next
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Returns True only after the record file has been written. It returns False when Stats is
    ''' Nothing or when any step throws, so callers never see an exception.
    ''' </summary>
    Public Function SaveMetricsToQueue(Stats As MigStats) As Boolean
        If Stats IsNot Nothing Then
            Try
                Using m As New EllerixMutex("Ellerix.Cloud.Metrics")
                    Log("Attempting to Queue metrics record for migration batch " & Stats.BatchName & " and source user " & Stats.DisplayName)
                    ' A new GUID for each file name means concurrent saves never target the same
                    ' file.
                    HelperClass.SerializeToFile(Stats, _LocalDiskQueueLocationOut & "\" & Guid.NewGuid.ToString() & ".SI")
                    Log("Queued metrics record for migration batch " & Stats.BatchName & " and source user " & Stats.DisplayName)
                End Using
                Return True
            Catch ex As Exception
                Log("Error queuing metrics record for migration batch " & Stats.BatchName & " and source user " & Stats.DisplayName & vbNewLine & "Error: " & ex.ToString)
                'handle the unlikely case of write failure - not to break the existing function operation
                Try
                    ' This is a second record of the failure, appended to CloudExceptions.txt in
                    ' the application folder with a sortable "s" timestamp. Its own errors are
                    ' dropped, so the caller still just gets False.
                    Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\CloudExceptions.txt", (DateAndTime.Now.ToString("s") & " - " & ex.Message + vbNewLine & ex.StackTrace & vbNewLine & vbNewLine), True)
                Catch ex2 As Exception
                    'ignore file write errors
                End Try
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A NumberToFetch of zero or less falls back to NumberToFetchFromQueuePerCall. For example,
    ''' with 25 .SI files and the default, only the first 10 in GetFiles order are taken.
    ''' </summary>
    Public Function GetStatsRecordsFromQueue(Optional NumberToFetch As Integer = 0) As List(Of MigStats)
        Dim qfiles() As String = Nothing
        Using m As New EllerixMutex("Ellerix.Cloud.Metrics")
            qfiles = System.IO.Directory.GetFiles(_LocalDiskQueueLocationOut, "*.SI", SearchOption.TopDirectoryOnly)
            If NumberToFetch = 0 Then
                NumberToFetch = NumberToFetchFromQueuePerCall
            End If
            If NumberToFetch < 0 Then
                NumberToFetch = NumberToFetchFromQueuePerCall
            End If
            If qfiles IsNot Nothing Then
                If qfiles.Length <> 0 Then
                    Log("Found " & qfiles.Length.ToString & " local queued files.")
                End If
                Dim stats As New List(Of MigStats)
                Dim i As Integer = 0
                For Each f In qfiles
                    ' i counts attempts, not successes, so a file that fails still uses a slot.
                    ' With a limit of 10 and 2 bad files, 8 records are returned.
                    If i >= NumberToFetch Then Exit For


                    Try
                        Dim stat As MigStats = Nothing
                        ' Deserializing happens before the rename. If it throws, the file stays
                        ' .SI and is tried again on the next call. If the rename throws, the
                        ' record is not added.
                        stat = HelperClass.DeSerializeFromFile(f)

                        File.Move(f, Path.ChangeExtension(f, "Processing"))

                        ' The caller uses this path to locate the .Processing file after sending
                        ' the record.
                        stat.LocalQueueFileName = Path.ChangeExtension(f, "Processing")
                        stats.Add(stat)

                    Catch ex As Exception
                        Log("Error during local de-queue of file " & f & " to transmit. The error was: " & ex.ToString)
                    End Try
                    i = i + 1
                Next
                Return stats
            Else
                Return Nothing
            End If
        End Using


    End Function

    ''' <summary>
    ''' Default batch size used when the caller passes zero or a negative count.
    ''' </summary>
    Public Const NumberToFetchFromQueuePerCall As Integer = 10

    ''' <summary>
    ''' Write failures are swallowed, for example when the Queue folder has not yet been created by
    ''' a constructor, so logging never interrupts queue work.
    ''' </summary>
    Public Shared Sub Log(Message As String)
        Try
            File.AppendAllText(_LocalLoglocation & "\" & LogFileName, System.DateTime.Now.ToString() & " - " & Message & vbNewLine)
        Catch ex As Exception
            'nowhere to log the error...
        End Try
    End Sub
End Class
