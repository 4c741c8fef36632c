Imports System.IO.File
Imports System.Collections.Generic
Imports ErrStatus = Ellerix.Migration.Staging.iBase.ErrStatus
Imports Ellerix.Migration.Staging.Logic
Imports System.DirectoryServices
Imports Status = Ellerix.Migration.Staging.iBase.Status
Imports System.IO


''' <summary>
''' Runs one connection agreement per process. The single argument names the agreement folder, and
''' everything below reads and writes files inside that folder. State lives in module fields, so
''' each process handles exactly one agreement.
''' </summary>
Module Module1

#Region "Globals"
    ''' <summary>
    ''' DoCheckLicense creates this fresh on every run. Main reads only the flags that
    ''' DoCheckLicense sets from it.
    ''' </summary>
    Public ЛИСЭНСЬ As Ellerix.Migration.Staging.Engine.ЛИСЭНСЬ.Components


    ''' <summary>
    ''' Agreement folder taken from the command line. Every data, log and report path is built from
    ''' it.
    ''' </summary>
    Private CA_Location As String = String.Empty
    ''' <summary>
    ''' Stays an empty collection in What If mode, because props.dat is loaded only for real runs.
    ''' </summary>
    Private Props As New PropsCollection
    ''' <summary>
    ''' Starts as an empty instance so WriteConsole can test LogInfo before options.dat has been
    ''' read.
    ''' </summary>
    Private CaOptions As New options
    'used for the connection agreement
    Private targetGc As DirectoryEntry = Nothing
    Private SourceGc As DirectoryEntry = Nothing
    ''' <summary>
    ''' TargetCont and TargetExchangeOrg, like targetGc above, stay Nothing for Office 365 based
    ''' targets, because DoTask skips those binds.
    ''' </summary>
    Private TargetCont As DirectoryEntry = Nothing
    Private SourceExchangeOrg As EXOrgInfo = Nothing
    Private TargetExchangeOrg As EXOrgInfo = Nothing
    ''' <summary>
    ''' These status lists hold users and groups alike. Their counts become the run totals saved to
    ''' options.dat and the Completed, Failed and Skipped report files.
    ''' </summary>
    Private _CompletedUsers As List(Of Status) = New List(Of Status)
    Private _FailedUsers As List(Of Status) = New List(Of Status)
    Private _SkippedUsers As List(Of Status) = New List(Of Status)
    ''' <summary>
    ''' Stays Nothing in What If mode. Only real runs load, change and save users.data.
    ''' </summary>
    Private _userDataBase As DS_SynchObjectDataBase = Nothing
    Private _listOfEmailAddressesToSendTo As List(Of String) = New List(Of String)
    Private _SendNotifications As Boolean = False
    Private _SendLogASAttachment As Boolean = False
    Private MetricsSharedKey As String = "YOUR_METRICS_SHARED_KEY"

    ''' <summary>
    ''' Source objectGUIDs of groups that were processed or USN-skipped this run. After the group
    ''' run, any GDF file whose GUID is not in this list is deleted.
    ''' </summary>
    Private _GroupGUIDSProcessedThisRUN As List(Of Guid) = New List(Of Guid)

    ''' <summary>
    ''' All three start False and only DoCheckLicense sets them, always to True, never back.
    ''' </summary>
    Public IsComponetLicensed As Boolean = False
    Public IsEvalutation As Boolean = False
    Public IsLicensed As Boolean = False

#End Region

#Region "Classes"
    ''' <summary>
    ''' A source object queued for a later pass. WhenCreated is the time it was queued, and the
    ''' second pass uses it to hold back until the object has aged.
    ''' </summary>
    Public Class NewObject
        Public AdsPath As String
        Public DN As String
        Public WhenCreated As Date

        ''' <summary>
        ''' Callers pass Now, which is converted to a string and back through CDate, so fractional
        ''' seconds are lost. The stored time can be up to one second early, which makes the object
        ''' look slightly older.
        ''' </summary>
        Public Sub New(ByVal AdsPath As String, ByVal DN As String, ByVal WhenCreated As String)
            Me.AdsPath = AdsPath
            Me.DN = DN
            Me.WhenCreated = CDate(WhenCreated)
        End Sub
    End Class

#End Region

#Region "Logic Methods"

    ''' <summary>
    ''' Any failure while reading these settings turns notifications off for this run.
    ''' </summary>
    Private Sub DoLoadNotifySettings()
        Try
            _SendNotifications = CBool(Common.ObtainAppSetting("SendNotifications", Common.AppSettingType.LOGICALTYPE, "Control", False, ""))
            _SendLogASAttachment = CBool(Common.ObtainAppSetting("SendNotificationsWithLOG", Common.AppSettingType.LOGICALTYPE, "Control", False, ""))
            ' Cleared first so a repeated call does not duplicate addresses.
            _listOfEmailAddressesToSendTo.Clear()
            _listOfEmailAddressesToSendTo.AddRange(Common.ObtainAppSetting("NotificationEmailList", Common.AppSettingType.STRINGARRAYTYPE, "Control", False, ""))

            'in production this is static nothing should be able to change this.
            _SendLogASAttachment = False

        Catch ex As Exception
            _SendNotifications = False
            WriteConsole("Error loading Notification settings from the local registry. The error was: " & ex.ToString, True, ConsoleColor.Green)
        End Try
    End Sub

    ''' <summary>
    ''' Error text is always red, whatever TextColor says. Text also reaches the agreement log only
    ''' while CaOptions.LogInfo is set; otherwise it goes to the console alone.
    ''' </summary>
    Private Sub WriteConsole(ByVal Text As String, Optional IsError As Boolean = False, Optional TextColor As ConsoleColor = ConsoleColor.Green)
        If IsError = True Then
            Console.ForegroundColor = ConsoleColor.Red
        Else
            Console.ForegroundColor = TextColor
        End If

        Console.WriteLine(Text)
        If Not CaOptions Is Nothing AndAlso Not CaOptions.LogInfo Is Nothing Then
            Logic.LogEvent(Text, CaOptions.LogInfo, True, False, ConsoleColor.Green)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A named system mutex held for the life of the Using block in Main, so two processes never
    ''' run the same agreement at once. The constructor blocks until the mutex is free.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable

        ' To detect redundant calls
        Private disposedValue As Boolean = False
        Private m As Threading.Mutex
        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            System.GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' The body runs only once; later calls do nothing. Release errors are swallowed, for
        ''' example the exception ReleaseMutex throws when this thread does not own the mutex.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not m Is Nothing Then
                        Try
                            m.ReleaseMutex()
                        Catch ex As Exception

                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub New(ByVal Name As String)
            Try
                ' Backslash is reserved in kernel object names for the Global\ and Local\
                ' prefixes, so it is replaced, and colons are replaced as well. Example: "a:b"
                ' becomes "a_b".
                Name = Name.Replace(":", "_").Replace("\", "_")
                ' initiallyOwned is False, so ownership comes only from WaitOne below, which waits
                ' with no timeout.
                m = New Threading.Mutex(False, Name)

                If Not m Is Nothing Then
                    ' If the previous holder exited without releasing, WaitOne throws
                    ' AbandonedMutexException but this thread still gains ownership. The empty
                    ' Catch lets the run go on under the lock.
                    m.WaitOne()
                End If
            Catch ex As Threading.AbandonedMutexException

            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Order of steps: banner, argument check, options.dat, logging setup, props.dat and users.data
    ''' (real runs only), licence check, then the agreement lock and the run. Any failure before the
    ''' lock exits without saving options.dat or users.data.
    ''' </summary>
    Public Sub Main()

        Console.ForegroundColor = ConsoleColor.Green
        Try
            ' This throws when there is no console window or the size is larger than the screen.
            ' Nothing later depends on the window size.
            Console.SetWindowSize(110, 60)
        Catch ex As Exception

        End Try

        Console.WriteLine(My.Resources.Strings.UnderscoreLine)
        Console.ForegroundColor = ConsoleColor.White
        Console.WriteLine(My.Resources.Strings.EllerixCollaborationServicesEngine)

        Console.WriteLine("Version: " + FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion.ToString)
        Console.ForegroundColor = ConsoleColor.Green
        Console.WriteLine(My.Resources.Strings.UnderscoreLine)
        Console.Title = Common.ApplicatioName

        'Check To See IF We Are Running With Commandline To the Path
        WriteConsole(My.Resources.Strings.CheckingCommandline)
        ' Exactly one argument is accepted. None or several fall to the Else branch at the bottom,
        ' which waits for a keypress before exiting.
        If My.Application.CommandLineArgs.Count = 1 Then


            Dim AgreementPath As String = My.Application.CommandLineArgs.Item(0)

            If AgreementPath.StartsWith("$$=") Then
                AgreementPath = AgreementPath.Replace("$$=", "")
            End If

            If AgreementPath <> String.Empty AndAlso Directory.Exists(AgreementPath) = True Then
                CA_Location = AgreementPath
                WriteConsole(My.Resources.Strings.FoundAgreementPathToRun + CA_Location)

                'only attempt to run if there is an actual connection agreement at the other end of the path.
                If Not String.IsNullOrEmpty(CA_Location) AndAlso Directory.Exists(CA_Location) Then
                    'set the title os the command prompt
                    Console.Title = Common.ApplicatioName & " - " & Path.GetFileNameWithoutExtension(CA_Location)
                    WriteConsole(My.Resources.Strings.LookingForConfigurationSettings)
                    ' options.dat and props.dat must both exist, even in What If mode where
                    ' props.dat is never read.
                    If Not File.Exists(CA_Location & My.Resources.Strings.OptionsDat) Then
                        Console.ForegroundColor = ConsoleColor.Red
                        Console.WriteLine("The connection agreement is missing a key system file (options.dat) and cannot be run.")
                        Exit Sub
                        'without this file the CA is not interpreted or processed.
                    End If
                    WriteConsole(My.Resources.Strings.LookingForPropertiesSettings)
                    If Not File.Exists(CA_Location & My.Resources.Strings.PropsDat) Then
                        Console.ForegroundColor = ConsoleColor.Red
                        Console.WriteLine("The connection agreement is missing a key system file (props.dat) and cannot be run.")
                        Exit Sub
                        'without this file the CA is not interpreted or processed.
                    End If
                    'Start deserializing the setting for the ca options
                    Try
                        WriteConsole(My.Resources.Strings.LoadingConfigurationSettingsFromDisk)
                        CaOptions = New options
                        ' Replaces the placeholder instance. From here on WriteConsole can also
                        ' log, once LogInfo is present.
                        CaOptions = options.DeSerializeFromFile(CA_Location & My.Resources.Strings.OptionsDat)
                        WriteConsole(My.Resources.Strings.LoadedConfigurationSettingsFromDisk)
                    Catch ex As Exception
                        WriteConsole(My.Resources.Strings.ErrorLoadingOptionsFile & CA_Location & My.Resources.Strings.OptionsDat & "." & vbCrLf & vbCrLf & ex.ToString, True)

                        Exit Sub
                    End Try
                    'Set up logging for this CA
                    Dim LogFileName As String = String.Empty
                    If CaOptions.IsWhatIfMode = False Then
                        ' The culture-formatted timestamp becomes the file name, with colons,
                        ' spaces and slashes turned into underscores. Example: "10:05:07 AM"
                        ' becomes "10_05_07_AM". Other culture separators pass through unchanged.
                        ' What If runs get the separate .Synch.WhatIf.log suffix.
                        LogFileName = System.DateTime.Now.ToString.Replace(":", "_").Replace(" ", "_").Replace("/", "_") & ".Synch.log"
                    Else
                        LogFileName = System.DateTime.Now.ToString.Replace(":", "_").Replace(" ", "_").Replace("/", "_") & ".Synch.WhatIf.log"
                    End If

                    Dim Location As String = String.Empty

                    ' If the logs folder cannot be created, the log goes to the agreement folder
                    ' itself. The Completed, Failed and Skipped reports written later still target
                    ' \logs.
                    If Not Directory.Exists(CA_Location & "\logs") Then
                        Try
                            Directory.CreateDirectory(CA_Location & "\logs")
                            'Create the Connection Agreements log directory if it does not exist.
                            Location = CA_Location & "\logs\"
                        Catch ex As Exception
                            Location = CA_Location & "\"
                        End Try

                    Else 'the directory exists.
                        Location = CA_Location & "\logs\"
                    End If
                    'now set the logging location
                    CaOptions.LogInfo.LogFileName = LogFileName
                    CaOptions.LogInfo.LogLocation = Location

                    ' Event id 1111 tags the start entry; the matching completion entry uses 1112.
                    My.Application.Log.WriteEntry("Starting Connection Agreement - " & Console.Title & vbCrLf & "Description: " + CaOptions.AgreementDescription + vbCrLf & _
                                                 "Process PID: " & Process.GetCurrentProcess.Id.ToString & vbCrLf & "LDAP Filter: " & CaOptions.SourceFilter.ResolvedProductionFilter(False), TraceEventType.Information, 1111)
                    ' start the process.
                    WriteConsole("Starting Connection Agreement - " & Console.Title & vbCrLf & "Description: " + CaOptions.AgreementDescription + vbCrLf & _
                                    "Process PID: " & Process.GetCurrentProcess.Id.ToString & vbCrLf & "LDAP Filter: " & CaOptions.SourceFilter.ResolvedProductionFilter(False))

                    'do we have user options defined
                    If CaOptions.UserOptions Is Nothing Then
                        ' options.dat may deserialize without user or group property sets. Empty
                        ' defaults keep later dereferences valid.
                        CaOptions.UserOptions = New UserProps
                    End If

                    If CaOptions.GroupOptions Is Nothing Then
                        CaOptions.GroupOptions = New GroupProps
                    End If

                    ' Later paths, such as USN.data and the console title, read this value, so it
                    ' must be the folder actually being run rather than whatever was saved.
                    CaOptions.AgreementFileSystemLocation = CA_Location 'set the location of the agreement to the ca on disk path.

                    If CaOptions.IsWhatIfMode Then
                        WriteConsole("Starting process in 'What If' Mode (no changes will be made)", , ConsoleColor.Yellow)
                    End If

                    ' Only real runs need the property map. In What If mode Props stays the empty
                    ' collection, which is also why DoTask runs its link-attribute check only for
                    ' real runs.
                    If CaOptions.IsWhatIfMode = False Then
                        Try
                            WriteConsole(My.Resources.Strings.LoadingPropertiesSettingsFromDisk)
                            Props = New PropsCollection
                            Props.DeSerializeFromFile(CA_Location + My.Resources.Strings.PropsDat)
                            WriteConsole(My.Resources.Strings.LoadedPropertiesSettingsFromDisk)

                        Catch ex As Exception

                            WriteConsole(My.Resources.Strings.ErrorLoadingOptionsFile & CA_Location & My.Resources.Strings.PropsDat & "." & vbCrLf & vbCrLf & ex.ToString, True)
                            Exit Sub
                            'we do this in standalone as for What If mode it just is not needed.
                        End Try
                    End If
                    'handle object database here
                    If CaOptions.IsWhatIfMode = False Then
                        Try

                            'create the new user database.
                            _userDataBase = New DS_SynchObjectDataBase

                            WriteConsole("Loading users database, if any")
                            ' A missing users.data means a first run: the database starts empty
                            ' and is written out at the end.
                            If File.Exists(CA_Location & "\users.data") = True Then
                                _userDataBase.ReadXml(CA_Location & "\users.data")

                            End If
                        Catch ex As Exception
                            WriteConsole("Error loading users database file " & CA_Location & "\users.data ." & vbCrLf & vbCrLf & ex.ToString, True)
                            ' Stopping here leaves users.data on disk untouched, because it is
                            ' only written back after the run.
                            Exit Sub
                        End Try

                        'Test to see if we are storing the old version of the users database. If we this this fixes the issue in the data in that database with this release.
                        Dim DoesDataBaseNeedToBeUpdated As Boolean = False
                        ' A table named ObjectMatchTable, the layout MakeSynchTable builds, marks
                        ' the older format. Its rows are copied into Ts_SynchDatabase below.
                        For Each TableItem As System.Data.DataTable In _userDataBase.Tables
                            If TableItem.TableName = "ObjectMatchTable" Then
                                DoesDataBaseNeedToBeUpdated = True
                            End If
                        Next

                        If DoesDataBaseNeedToBeUpdated = True Then
                            WriteConsole("User database needs to be upgraded, upgrading...")
                            ' The new table is rebuilt solely from the old one, so its current
                            ' rows are discarded first.
                            _userDataBase.Ts_SynchDatabase.Rows.Clear()
                            For Each Dr As System.Data.DataRow In _userDataBase.Tables("ObjectMatchTable").Rows
                                Try
                                    Dim Bdr As DS_SynchObjectDataBase.Ts_SynchDatabaseRow = _userDataBase.Ts_SynchDatabase.Rows.Add()
                                    Bdr.DisplayName = CType(Dr("DisplayName"), String)
                                    Bdr.SourceGUID = CType(Dr("SourceGUID"), Guid)
                                    Bdr.TargetGUID = CType(Dr("TargetGUID"), Guid)
                                    Bdr.SourceDistinguishedName = CType(Dr("SourceDistinguishedName"), String)
                                    Bdr.TargetDistinguishedName = CType(Dr("TargetDistinguishedName"), String)
                                    Bdr.LastUpdated = CType(Dr("LastUpdated"), DateTime)
                                    Bdr.IsStale = CType(Dr("IsStale"), Boolean)
                                    Bdr.StaleCount = CType(Dr("StaleCount"), Integer)
                                    ' A uSNChanged of zero turns off the USN skip test for the
                                    ' row, so every upgraded object is processed in full at least
                                    ' once.
                                    Bdr.uSNChanged = 0
                                    Bdr.AcceptChanges()
                                Catch ex As Exception
                                    WriteConsole("Could not update user database. " & ex.ToString, True)
                                    ' One bad row aborts the whole run. Nothing has been saved
                                    ' yet, so users.data still holds the old format and the
                                    ' upgrade runs again next time.
                                    Exit Sub
                                End Try

                            Next
                            _userDataBase.Tables("ObjectMatchTable").Rows.Clear()
                            ' After the old table is removed, the next WriteXml saves only the new
                            ' layout and this upgrade does not run again.
                            _userDataBase.Tables.Remove("ObjectMatchTable")
                            WriteConsole("User database upgraded...")

                        End If

                    End If

                    Try
                        ' Any exception here, including failure to create or query the component,
                        ' stops the run before the lock is taken.
                        DoCheckLicense()
                    Catch ex As Exception
                        WriteConsole("Error checking license status. Make sure the pslicsrvr.exe is running and try again. The error was: " & ex.ToString, True)
                        Exit Sub
                    End Try


                    ' IsLicensed stays False when the "MMM" component is missing, expired or not
                    ' unlimited.
                    If IsLicensed = False Then
                        WriteConsole("The current license has expired. Please contact sales@vendor.example if you need a new license.", True)
                        Exit Sub
                    End If

                    ' Taken before waiting on the lock, so LastTotalRunTime includes any wait for
                    ' another process. Rows refreshed during the run therefore get a LastUpdated
                    ' at or after this, which MarkDirtyObjects relies on.
                    Dim starttime As Date = Now
                    'start the process for real now
                    'insure that only one instance of this connection agreement is running at once.
                    WriteConsole("Trying to obtain a unique lock on this connection agreement to insure only one worker process is active at any one time. If another process is active this instance will wait until the other is completed")
                    ' The lock is named after the agreement folder name, so two folders with the
                    ' same name in different places share one lock. Everything up to End Using
                    ' runs while holding it, including saving users.data and options.dat.
                    ' options.dat and props.dat were read before it was taken.
                    Using New MutexThis(Path.GetFileNameWithoutExtension(CA_Location))
                        WriteConsole("Unique lock on this connection agreement obtained")
                        ' do the synchronization work.
                        DoTask()

                        'check settings for notification.
                        DoLoadNotifySettings()

                        If Not _CompletedUsers Is Nothing AndAlso _CompletedUsers.Count <> 0 Then
                            Dim FileNamePrefix As String = Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName)
                            ' Reports go to the fixed \logs subfolder and are named after the log
                            ' file. Example: "X.Synch.log" gives "X.Synch.Completed".
                            ' AppendAllText adds to an existing file of the same name.
                            DumpObjectsToDIsk(CA_Location & "\logs\" & Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName) & ".Completed", _CompletedUsers)
                        End If

                        If Not _FailedUsers Is Nothing AndAlso _FailedUsers.Count <> 0 Then
                            Dim FileNamePrefix As String = Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName)
                            DumpObjectsToDIsk(CA_Location & "\logs\" & Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName) & ".Failed", _FailedUsers)
                        End If

                        If Not _SkippedUsers Is Nothing AndAlso _SkippedUsers.Count <> 0 Then
                            Dim FileNamePrefix As String = Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName)
                            DumpObjectsToDIsk(CA_Location & "\logs\" & Path.GetFileNameWithoutExtension(CaOptions.LogInfo.LogFileName) & ".Skipped", _SkippedUsers)
                        End If

                        Dim EndMessage As String = My.Resources.Strings.Processed0ObjectsWith1Completed2FailedAnd3SkippedAs
                        ' Counts only objects that landed in one of the three lists. Example: 10
                        ' completed, 2 failed and 3 skipped give 15. In What If mode objects
                        ' returning Provisioned are held in NewObjects only and appear in no total.
                        Dim TotalObjectscount As Integer = (_CompletedUsers.Count + _FailedUsers.Count + _SkippedUsers.Count)


                        CaOptions.LastTotalRunTime = Now.Subtract(starttime)
                        EndMessage = String.Format(EndMessage, TotalObjectscount.ToString, _CompletedUsers.Count.ToString, _FailedUsers.Count.ToString, _SkippedUsers.Count.ToString)


                        ' What If runs never change HasRun or LastRun, but they do overwrite the
                        ' totals set just below.
                        If CaOptions.IsWhatIfMode = False Then
                            CaOptions.HasRun = True
                            CaOptions.LastRun = DateTime.Now

                        End If
                        CaOptions.TotalCompleted = (_CompletedUsers.Count)
                        CaOptions.TotalFailed = (_FailedUsers.Count)
                        CaOptions.TotalSkippedAsAlreadyMigrated = (_SkippedUsers.Count)
                        CaOptions.TotalProcessed = (TotalObjectscount)

                        ' This runs after every real run, even one where DoTask stopped early on a
                        ' bind error. So the one-time delete flag is used up either way, and
                        ' FailObjectifTargetExists and TreatMatchingObjectsAsMatch are forced for
                        ' all later runs.
                        If CaOptions.IsWhatIfMode = False Then
                            If CaOptions.DeleteAndRecreate = True Then
                                CaOptions.DeleteAndRecreate = False 'the delete comes one time and kind fo destrysub it self.
                            End If
                            CaOptions.FailObjectifTargetExists = True 'permamnently set to true.
                            CaOptions.TreatMatchingObjectsAsMatch = False 'Permanately set to no.
                        End If

                        'The users and objects are handled here.
                        If CaOptions.IsWhatIfMode = False Then

                            ' Must run before users.data is written, so the new stale flags and
                            ' counts are saved with it.
                            MarkDirtyObjects(starttime)


                        End If


                        If CaOptions.IsWhatIfMode = False Then
                            'here we reserialize the users back to disk
                            Try
                                'This needs to be serialized back out.
                                If Not _userDataBase Is Nothing Then
                                    _userDataBase.WriteXml(CA_Location & "\users.data", XmlWriteMode.WriteSchema)
                                End If
                            Catch ex As Exception
                                WriteConsole("Could not save the users database. The error was: " + ex.ToString, True)
                            End Try

                        End If


                        ' options.dat is always saved with What If off, so the next run is a real
                        ' one unless What If is set again. The notification still reports the mode
                        ' this run actually used.
                        Dim KeepWhatIf As Boolean = CaOptions.IsWhatIfMode
                        CaOptions.IsWhatIfMode = False

                        Try
                            ' Saved in What If mode too, so the totals and LastTotalRunTime of a
                            ' preview replace those of the last real run.
                            CaOptions.SerializeToFile(CA_Location & My.Resources.Strings.OptionsDat)
                        Catch ex As Exception
                            WriteConsole(My.Resources.Strings.CouldNotUpdateOptionsDataWithLastRunTimeError + ex.ToString, True)
                        End Try
                        'Send a notification email fo this complete of this CA.
                        DoSendNotification(EndMessage, KeepWhatIf)

                        WriteConsole(vbCrLf + My.Resources.Strings.JobSummary, , ConsoleColor.Yellow)
                        WriteConsole(My.Resources.Strings.endmarker, , ConsoleColor.Yellow)
                        WriteConsole(EndMessage, , ConsoleColor.Yellow)
                        WriteConsole("Total run time: " & CaOptions.LastTotalRunTime.ToString, , ConsoleColor.Yellow)
                        WriteConsole(My.Resources.Strings.endmarker, , ConsoleColor.Yellow)
                        My.Application.Log.WriteEntry("Completed Connection Agreement - " & Console.Title & vbCrLf & vbCrLf + EndMessage + vbCrLf & "Total run time: " & CaOptions.LastTotalRunTime.ToString, TraceEventType.Information, 1112)
                    End Using

                    ' This runs after End Using, so the lock is already free while this process
                    ' waits.
                    System.Threading.Thread.Sleep(New TimeSpan(0, 0, 30)) 'sleeo for thirty seconds to insure that othe items are waiting to aquire the mutex as the mutex does not fair share.
                Else

                    WriteConsole(My.Resources.Strings.TheCommandLineArgumentPassedToTheApplicationAsNotIn, True)
                    Exit Sub
                End If
            Else
                WriteConsole(My.Resources.Strings.TheCommandLineArgumentPassedToTheApplicationAsNotIn, True)
                Exit Sub
            End If
        Else

            WriteConsole(My.Resources.Strings.ThisConsoleIsNotDesignedToBeRunDirectly, True)
            Console.ForegroundColor = ConsoleColor.Gray
            Console.WriteLine(My.Resources.Strings.PressAnyKeyToContinue)
            Console.ReadKey(True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sets flags only and never clears them. Exceptions from creating or querying the component
    ''' propagate to Main, which stops the run.
    ''' </summary>
    Private Sub DoCheckLicense()

        ЛИСЭНСЬ = New Ellerix.Migration.Staging.Engine.ЛИСЭНСЬ.Components

        If ЛИСЭНСЬ.ComponentExists("MMM") = True Then
            ' Today is packed as year*10000 + month*100 + day, an eight-digit YYYYMMDD number, so
            ' a larger MeterCount means a later last day. The test is strict: a MeterCount equal
            ' to today's number fails unless IsUnlimited is set.
            If ЛИСЭНСЬ("MMM").MeterCount >
                    (Now.Year * 10000) + (Now.Month * 100) + Now.Day _
            OrElse ЛИСЭНСЬ("MMM").IsUnlimited Then

                IsLicensed = True
                IsComponetLicensed = True

                ' Evaluation status only sets IsEvalutation and does not affect IsLicensed.
                If ЛИСЭНСЬ("MMM").IsEval = True Then
                    IsEvalutation = True
                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing unless SendNotifications is on. Every send error is logged and swallowed, so a
    ''' failed e-mail never fails the run.
    ''' </summary>
    Private Sub DoSendNotification(ByVal Message As String, ByVal IsWhatIfMode As Boolean)
        If _SendNotifications = True Then

            Dim Subject As String = "Completed Connection Agreement Notification from host " & My.Computer.Name

            ' The agreement folder name fills AgreementFolderName. name.dat, when
            ' present, supplies the other label.
            Dim AgreementFolderName As String = Path.GetFileName(CA_Location)
            Dim AgreementName As String
            ' When name.dat is absent the value stays Nothing, and String.Format renders its
            ' placeholder as empty text. Only a read error falls back to the folder name.
            Try
                If File.Exists(CA_Location & "\name.dat") Then
                    AgreementName = File.ReadAllText(CA_Location & "\name.dat")

                End If
            Catch ex As Exception
                AgreementName = AgreementFolderName
            End Try


            Dim HtMLStringbody As String = My.Resources.Resources.HTMLBody

            Dim ObjectFilter As String = CaOptions.SourceFilter.ResolvedProductionFilter(False)

            Dim TargetObjectType As String = System.Enum.GetName(GetType(iBase.ObjectType), CaOptions.TargetObjectType)
            Dim TargetContPath As String = CaOptions.TargetLocation


            ' This order fixes which value fills placeholders {0} to {8} in the HTML template. Any
            ' added or moved entry must match the template.
            Dim ReplaceTextList() As String = {AgreementFolderName, _
                           AgreementName, _
                           CaOptions.AgreementDescription, _
                           ObjectFilter, _
                           TargetObjectType, _
                           TargetContPath, _
                           CStr(IsWhatIfMode), _
                           CaOptions.LastTotalRunTime.ToString, _
                           Message}

            HtMLStringbody = String.Format(HtMLStringbody, ReplaceTextList)
            Try
                Using Metrics As New WsAzure.WSMigrationClient
                    ' The log is zipped in memory as a single entry named after the log file and
                    ' sent as "<log name>.zip".
                    If _SendLogASAttachment = True Then

                        Dim zipms As New System.IO.MemoryStream
                        Dim zip As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(zipms)

                        Dim zipe As New ICSharpCode.SharpZipLib.Zip.ZipEntry(CaOptions.LogInfo.LogFileName)
                        zipe.DateTime = Date.Now

                        Dim LogBytes As Byte() = File.ReadAllBytes(CaOptions.LogInfo.LogLocation & "\" & CaOptions.LogInfo.LogFileName)
                        ' Size is set from the byte count before PutNextEntry, so the entry header
                        ' can record it.
                        zipe.Size = LogBytes.Length

                        zip.PutNextEntry(zipe)
                        zip.Write(LogBytes, 0, LogBytes.Length)
                        ' Finish writes the zip directory without closing zipms, so ToArray below
                        ' sees the complete archive.
                        zip.Finish()

                        Metrics.SendEmailwithAttachment(MetricsSharedKey, HtMLStringbody, Subject, zipms.ToArray, CaOptions.LogInfo.LogFileName & ".zip", _listOfEmailAddressesToSendTo.ToArray, Nothing, Nothing, True)

                    Else
                        Metrics.SendEmail(MetricsSharedKey, HtMLStringbody, Subject, _listOfEmailAddressesToSendTo.ToArray, Nothing, Nothing, True)

                    End If
                End Using
            Catch ex As Exception
                WriteConsole("Error sending Notification email via the Ellerix Secure Cloud. The Error was: " + ex.ToString, True)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Any row whose LastUpdated is before Filterdate was not refreshed this run. It is flagged
    ''' stale and its count goes up by one, for example StaleCount 2 becomes 3. A row that throws is
    ''' printed and skipped.
    ''' </summary>
    Private Sub MarkDirtyObjects(ByVal Filterdate As DateTime)
        If Not _userDataBase Is Nothing Then
            For Each Udr As DS_SynchObjectDataBase.Ts_SynchDatabaseRow In _userDataBase.Ts_SynchDatabase.Rows
                Try

                    ' Filterdate is the run start, taken before the lock, so rows refreshed during
                    ' the run are never older than it.
                    If Udr.LastUpdated < Filterdate Then
                        Udr.IsStale = True
                        Udr.StaleCount += 1
                        Udr.AcceptChanges()
                    End If

                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    'skip this object cannot read the DB.
                End Try

            Next

        End If
    End Sub
    ''' <summary>
    ''' Writes a tab-separated report: one header line per call, then one line per status, with
    ''' "N/A" where the DN or the reason is empty. An empty FileName or a Nothing collection writes
    ''' nothing.
    ''' </summary>
    Public Sub DumpObjectsToDIsk(ByVal FileName As String, ByVal UserCollection As List(Of Status))
        If Not FileName = String.Empty AndAlso Not UserCollection Is Nothing Then
            Dim FileToWrite As System.Text.StringBuilder = New System.Text.StringBuilder
            FileToWrite.AppendLine("Object Status Code" + vbTab + "Source Object DN" + vbTab + "Target Object DN (if any)" + vbTab + "Extended Info (if any)")
            For Each Item As Status In UserCollection
                ' Reason(False) decides which columns are filled; Reason(True) supplies the text
                ' that is written.
                If Not Item.Reason(False) = String.Empty Then
                    If Not Item.DupeDN = String.Empty Then
                        FileToWrite.AppendLine(System.Enum.GetName(GetType(ErrStatus), Item.ReasonCode) + vbTab + Item.SourceDN + vbTab + Item.DupeDN + vbTab + Item.Reason(True))
                    Else
                        FileToWrite.AppendLine(System.Enum.GetName(GetType(ErrStatus), Item.ReasonCode) + vbTab + Item.SourceDN + vbTab + "N/A" + vbTab + Item.Reason(True))
                    End If

                ElseIf Item.Reason(False) = String.Empty AndAlso Not Item.DupeDN = String.Empty Then
                    FileToWrite.AppendLine(System.Enum.GetName(GetType(ErrStatus), Item.ReasonCode) + vbTab + Item.SourceDN + vbTab + Item.DupeDN + vbTab + "N/A")
                Else
                    FileToWrite.AppendLine(System.Enum.GetName(GetType(ErrStatus), Item.ReasonCode) + vbTab + Item.SourceDN + vbTab + "N/A" + vbTab + "N/A")
                End If
            Next

            ' Write errors are swallowed, so a missing logs folder or a locked file loses only
            ' this report.
            Try
                Dim ob As String = FileToWrite.ToString
                System.IO.File.AppendAllText(FileName, ob)
            Catch ex As Exception

            Finally
                FileToWrite = Nothing
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Runs the checks, then binds the source GC, target GC, target container and both Exchange
    ''' orgs, verifies the forest-wide link attribute and prepares PowerShell. Only then does it
    ''' synchronize. A failure in any of these steps returns before any source object is read.
    ''' </summary>
    Private Sub DoTask()
        'insure that there are no enabled propeties to be synchronised that use the link attribute on the target object.
        If CaOptions.IsWhatIfMode = False Then
            ' The link attribute name is the custom name for Custom, otherwise the
            ' enum member name. The same expression is repeated further down and must stay in step
            ' with this one.
            Dim TargetProp As Synch_Property = Props.findPropByName(IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))))
            ' The run refuses to start when the link attribute is also an enabled property that is
            ' not overridden.
            If Not TargetProp Is Nothing AndAlso TargetProp.IsEnabled = True AndAlso TargetProp.IsOverRidden = False Then
                WriteConsole("The connection agreement link attribute '" & IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))) & "' is an enabled property to be synchronized to the target object. This is not supported. You must either disable this property in the schema prop editor or change the connection agreement to use another custom attribute as the link attribute.", True)


                Exit Sub
            End If
        End If

        'First we try to bind to the source GC
        Try
            Dim LogMessage As String = String.Empty 'we do this to be able to report errors without actually dying
            WriteConsole(My.Resources.Strings.BindingToAGCInTheSourceDomain)

            Dim GcError As Exception = Nothing
            If Common.ObtainAppSetting("ForceSourceGC", Common.AppSettingType.STRINGTYPE, "Control", False, "") <> "" Then
                SourceGc = LDAP.Common.GetAdObject("GC://" & Common.ObtainAppSetting("ForceSourceGC", Common.AppSettingType.STRINGTYPE, "Control", False, ""), CaOptions.SourceCreds.NetworkCreds.Domain, CaOptions.SourceCreds.NetworkCreds.UserName, CaOptions.SourceCreds.NetworkCreds.Password, False, False, GcError)
            Else
                ' Discovery reports problems through LogMessage. GcError is filled only by the
                ' forced bind above.
                SourceGc = LDAP.GetFirstGCInDomain(CaOptions.SourceCreds.ServerName, CaOptions.SourceCreds.NetworkCreds, True, CaOptions.SourceCreds.LdapPort, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, LogMessage)
            End If

            If SourceGc Is Nothing AndAlso Not GcError Is Nothing Then
                'then we failed to get a gc this may be indicative of a problem and we should not proceed.
                Throw GcError
            End If
            ' A Nothing SourceGc with neither message set reaches SourceGc.Name below. That
            ' exception also lands in the Catch, so the run still stops.
            If SourceGc Is Nothing AndAlso LogMessage <> String.Empty Then
                'then we failed to get a gc this may be indicative of a problem and we should not proceed.
                Throw New Exception(LogMessage)
            End If
            WriteConsole("Bound to source GC - " & SourceGc.Name, , ConsoleColor.Yellow)
            ' Once a GC is bound, LogMessage is treated as non-fatal and only reported.
            If LogMessage <> String.Empty Then
                WriteConsole("The following non critical GC errors occurred " & vbCrLf & LogMessage, , ConsoleColor.Yellow)
            End If

        Catch ex As Exception
            WriteConsole(My.Resources.Strings.ErrorBindingToGCInTheSourceDomainError + ex.ToString, True)

            Exit Sub
        End Try

        'here we bind to a GC in the target domain.
        If CaOptions.IsOffice365BasedTarget = False Then
            ' Office 365 targets skip the target GC, container and Exchange org binds.
            Try
                Dim LogMessage As String = String.Empty
                WriteConsole(My.Resources.Strings.BindingToAGCInTheTargetDomain)
                targetGc = LDAP.GetFirstGCInDomain(CaOptions.TargetCreds.ServerName, CaOptions.TargetCreds.NetworkCreds, True, CaOptions.TargetCreds.LdapPort, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, LogMessage)
                If targetGc Is Nothing AndAlso LogMessage <> String.Empty Then
                    'then we failed to get a gc this may be indicative of a problem and we should not proceed.
                    Throw New Exception(LogMessage)
                End If
                If targetGc Is Nothing Then
                    Throw New Exception("No GC in the target could be located.")
                End If
                WriteConsole("Bound to target GC - " & targetGc.Name, , ConsoleColor.Yellow)
                If LogMessage <> String.Empty Then
                    WriteConsole("The following non critical GC errors occurred " & vbCrLf & LogMessage, , ConsoleColor.Yellow)
                End If


            Catch ex As Exception
                WriteConsole(My.Resources.Strings.ErrorBindingToGCInTheTargetDomainError + ex.ToString, True)
                Exit Sub
            End Try

        End If

        ' here we bind to the existing target container (at the time of the original ca run) this will aloow us to 
        'create new objects in the container using the credentials that are represented by the target to source creds
        If CaOptions.IsOffice365BasedTarget = False Then
            Try

                WriteConsole(My.Resources.Strings.BindingToTheTargetLocationToCreateObjects & CaOptions.TargetLocation & "...")
                If CaOptions.TargetLocation.StartsWith("LDAP://") Then
                    TargetCont = LDAP.Common.GetAdObject(CaOptions.TargetLocation, CaOptions.TargetCreds.Domain, CaOptions.TargetCreds.Username, CaOptions.TargetCreds.Password, False, False, Nothing)
                Else
                    TargetCont = LDAP.Common.GetAdObject("LDAP://" & CaOptions.TargetCreds.ServerName & ":" & CaOptions.TargetCreds.LdapPort.ToString & "/" & CaOptions.TargetLocation, CaOptions.TargetCreds.Domain, CaOptions.TargetCreds.Username, CaOptions.TargetCreds.Password, False, False, Nothing)
                End If
                If TargetCont Is Nothing Then
                    'then the conneciton agreement is pointed at a cotnainer that does not exist.
                    WriteConsole(My.Resources.Strings.ErrorBindingToTheTargetContainer & CaOptions.TargetLocation & My.Resources.Strings.stError & "The container path no longer exists or the credentials are insufficient to make the connection.", True)

                End If
                'overwrite the existing targetlocation with the  actual AdsPath
                CaOptions.TargetLocation = TargetCont.Path
            Catch ex As Exception
                WriteConsole(My.Resources.Strings.ErrorBindingToTheTargetContainer & CaOptions.TargetLocation & My.Resources.Strings.stError & ex.ToString, True)

                Exit Sub
            End Try
        End If

        'first we make sure we can bind to all the exchange org information before we begin.
        Try
            WriteConsole(My.Resources.Strings.CheckingSourceExchangeOrg)
            ' Source org information is needed for every target type; Nothing stops the run.
            SourceExchangeOrg = Logic.GetExchangeOrgInfoFromForest(CaOptions.SourceCreds.ServerName, CaOptions.SourceCreds.LdapPort, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password)
            If SourceExchangeOrg Is Nothing Then
                WriteConsole(My.Resources.Strings.CouldNotGetInformationOnTheSourceExchangeOrgFromThe, , ConsoleColor.Green)
                Exit Sub
            End If

        Catch ex As Exception
            WriteConsole(My.Resources.Strings.ErrorCheckingSourceExchangeOrgError + ex.ToString, True)
            Exit Sub
            'probable loss of connection to source or target server or GC.
        End Try

        If CaOptions.IsOffice365BasedTarget = False Then
            Try
                WriteConsole(My.Resources.Strings.CheckingTargetExchangeOrg)
                TargetExchangeOrg = Logic.GetExchangeOrgInfoFromForest(CaOptions.TargetCreds.ServerName, CaOptions.TargetCreds.LdapPort, CaOptions.TargetCreds.Domain, CaOptions.TargetCreds.Username, CaOptions.TargetCreds.Password)

                If TargetExchangeOrg Is Nothing Then
                    WriteConsole(My.Resources.Strings.CouldNotGetInformationOnTheTargetExchangeOrgFromThe, , ConsoleColor.Green)
                    Exit Sub
                End If
                ' OverrideTargetVersionString replaces the detected Exchange version. That value
                ' selects the PowerShell branch below and the RUS notice in the second passes.
                If Common.ObtainAppSetting("OverrideTargetVersionString", Common.AppSettingType.STRINGTYPE, "Control", False, "") <> String.Empty Then
                    TargetExchangeOrg.ExchangeVersionString(False) = CStr(Common.ObtainAppSetting("OverrideTargetVersionString", Common.AppSettingType.STRINGTYPE, "Control", False, ""))
                End If


            Catch ex As Exception
                WriteConsole(My.Resources.Strings.ErrorCheckingTargetExchangeOrgError + ex.ToString, True)
                Exit Sub
            End Try

        End If

        'We also insure that for every agreement that uses a empty <custom> link attribute we store the results in the solutionsettings on the target forest.
        Dim PreviousUsedLinkAttribute As String = String.Empty

        If CaOptions.IsOffice365BasedTarget = False Then
            Try
                ' The first agreement that reaches a target forest records its link attribute
                ' there. Every later agreement to that forest must use the same one.
                Using settings As New SolutionSettings(CaOptions.TargetCreds.ServerName, CaOptions.TargetCreds.LdapPort, CaOptions.TargetCreds.Username, CaOptions.TargetCreds.Domain, CaOptions.TargetCreds.Password, TargetExchangeOrg.DistinguishedName)
                    Dim TargetAppSettings As Dictionary(Of String, String) = settings.GetSettings(Common.ApplicatioName)
                    ' A Nothing result is treated as no stored settings, so this agreement's
                    ' attribute gets recorded.
                    If TargetAppSettings Is Nothing Then
                        TargetAppSettings = New Dictionary(Of String, String)
                    End If

                    'Are we using custom link attribute?
                    If TargetAppSettings.ContainsKey("LinkAttribute") = True Then
                        PreviousUsedLinkAttribute = TargetAppSettings.Item("LinkAttribute")
                    Else
                        TargetAppSettings.Add("LinkAttribute", IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))))
                        settings.SaveSettings(Common.ApplicatioName, TargetAppSettings)
                        PreviousUsedLinkAttribute = IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))
                    End If
                End Using

            Catch ex As Exception
                ' If the settings cannot be read or saved, this agreement's own attribute is used,
                ' so the comparison below passes.
                PreviousUsedLinkAttribute = IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))
            End Try
        End If

        'now we check to see if we have a match.
        If CaOptions.IsOffice365BasedTarget = False AndAlso IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))) <> PreviousUsedLinkAttribute Then
            ' A mismatch stops the run before any source object is read.
            WriteConsole("The connection agreement link attribute '" & IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))) & "' is not the same as the previously used global link attribute '" & PreviousUsedLinkAttribute & "'. All agreements to this target Exchange forest must use the same link attribute. Please edit the agreement and use the global link attribute " & PreviousUsedLinkAttribute, True)

            Exit Sub
        End If

        'Handle special link attribute processing for Office 365 based target.
        If CaOptions.IsOffice365BasedTarget = True Then

        End If

        'this code is only required if the comnnection agreement is targeting a legacy Exchange server for synchronization.
        If CaOptions.IsOffice365BasedTarget = False Then
            'finally we set up a powershell instance so that we would have the abilty to better sychronize Exchange
            'related attributes.
            If TargetExchangeOrg.ExchangeVersionString(False) = My.Resources.Strings.ex2010 OrElse _
                TargetExchangeOrg.ExchangeVersionString(False) = "2013" OrElse _
                TargetExchangeOrg.ExchangeVersionString(False) = "2016" OrElse _
                TargetExchangeOrg.ExchangeVersionString(False) = "2019" Then

                ' Exchange 2010 and later get a remote PowerShell instance, 2007 gets a local
                ' administration object, and 2000 and 2003 get none. Any other version string
                ' leaves ExchangePowerShell as EXOrgInfo had it.
                Try


                    WriteConsole(My.Resources.Strings.PleaseWaitGettingExchange2010PowershellInstance)
                    ' A Nothing result means no 2010-or-later server produced an instance, and the
                    ' run stops here.
                    TargetExchangeOrg.ExchangePowerShell = DoGetExchange2010PowerShell(CaOptions.TargetCreds, TargetExchangeOrg)

                    'insure that we actually have some sort of connection back to the powershell instance.
                    If TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                        'then we cannot bind to the PS instance. so we just stop here.
                        WriteConsole(My.Resources.Strings.CouldNotBindToARemoteExchangePowerShellInstance, True)
                        Exit Sub

                    End If

                Catch ex As Exception
                    WriteConsole(My.Resources.Strings.CouldNotBindToARemoteExchangePowerShellInstanceError + ex.ToString, True)
                    Exit Sub
                End Try


            ElseIf TargetExchangeOrg.ExchangeVersionString(False) = "2007" Then
                Try
                    WriteConsole("Please wait, getting Exchange 2007 PowerShell Instance")
                    ' Created by assembly name in the current AppDomain. NonPublic lets a
                    ' non-public constructor be used.
                    TargetExchangeOrg.ExchangePowerShell = AppDomain.CurrentDomain.CreateInstanceAndUnwrap("Ellerix.Ex2007Mgmt", "Ellerix.Exchange2007.Exchange2007Administration", True, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing)
                    If TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                        WriteConsole("Could not get reference to the Exchange 2007 Powershell Instance.", True)
                        Exit Sub
                    End If


                Catch ex As Exception
                    WriteConsole("Could not get reference to the Exchange 2007 Powershell Instance. The error was: " & ex.ToString, True)
                    Exit Sub
                End Try


            ElseIf TargetExchangeOrg.ExchangeVersionString(False) = "2000" OrElse TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then

                'we do not need to do anything here.
                TargetExchangeOrg.ExchangePowerShell = Nothing ' set it to nite just for safety. These objects are disposed by the exchange 2000 synch process
                'as there is no practical way to keep these objects alive manually.
            End If
        End If
        ' What If and real runs use separate methods. Only the real ones run pre-scripts, change
        ' users.data or write group report and GDF files.
        If CaOptions.IsWhatIfMode = False Then
            If CaOptions.IsGroupMode Then
                DoGroupBasedSynch()
            Else
                DoUserBasedSynch()
            End If
        Else
            If CaOptions.IsGroupMode Then
                DoWhatIfGroupBasedSynch()
            Else
                DoWhatIfUserBasedSynch()
            End If
        End If

        'Process any post script
        If Not CaOptions.IsWhatIfMode AndAlso Not CaOptions.FinalizationScript Is Nothing AndAlso CaOptions.FinalizationScript.RunScript = True Then

            ' The post script runs once, after all objects, and only for real runs. Its failure is
            ' logged and does not change the totals.
            Try
                Logic.LogEvent("Attempting to Start Post Job-script.", CaOptions.LogInfo, False, False, ConsoleColor.Yellow)
                Logic.RunScript(New Logic.ScriptDirectoryObejcts(Nothing, Nothing), CaOptions, Logic.ScriptMode.PostjobScript)
                Logic.LogEvent("Completed Post Job-script.", CaOptions.LogInfo, False, False, ConsoleColor.Yellow)
            Catch ex As Exception
                Logic.LogEvent("Error running Post Job-script.. The error was:" + ex.ToString, CaOptions.LogInfo, False, True, ConsoleColor.Green)
            End Try
        End If

    End Sub

#Region "RUN Modes"
#Region "WhatIf"
    ''' <summary>
    ''' What If user pass. It applies the same skip rules as the real user pass except USN tracking,
    ''' and evaluates each object through DoWhatIfWork. No second pass runs.
    ''' </summary>
    Private Sub DoWhatIfUserBasedSynch()
        WriteConsole(My.Resources.Strings.StartingQueryForSourceUsers)

        Dim SearchFilter As String = CaOptions.SourceFilter.ResolvedProductionFilter(False)
        WriteConsole("Searching for source users with the following search filter: " & SearchFilter, , ConsoleColor.White)

        'make sure that the noreputy attribute is a part of the search results
        Dim NoRepattrib As String = CStr(Common.ObtainAppSetting("NOREPAttributeName", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
        ' The NOREP attribute name comes from the registry. It is added to the properties to load
        ' so the skip test below can read it from the search result.
        If NoRepattrib <> String.Empty Then
            If CaOptions.SourceFilter.PropertiesToLoad.Contains(NoRepattrib) = False Then
                CaOptions.SourceFilter.PropertiesToLoad.Add(NoRepattrib)
            End If
        End If

        ' The query loads exactly CaOptions.SourceFilter.PropertiesToLoad, so an attribute must be
        ' added before this call to be readable from resROW.
        Dim results As SearchResultCollection = RunQuery_QueryBasedGroup(CaOptions.SourceCreds, CaOptions.SourceFilter.SearchRootDN, CaOptions.SourceFilter.SearchScope, SearchFilter)

        ' An empty result collection is not Nothing. It just runs no iterations, and the totals
        ' stay zero.
        If results Is Nothing Then
            WriteConsole(My.Resources.Strings.QueryForSourceUsersDidNotReturnAnyResults)
            Exit Sub
        End If

        Dim countresults As Integer = results.Count

        WriteConsole(My.Resources.Strings.StartingProcess)
        WriteConsole(My.Resources.Strings.UnderscoreLine)

        'create the list to store the objects that 
        Dim NewObjects As List(Of NewObject) = New List(Of NewObject)

        Dim CurrentUser As Integer = 1

        ' Every check below is evaluated for each row, and any one of them marks the object linked
        ' so it is skipped.
        For Each resROW As SearchResult In results

            Console.Title = Common.ApplicatioName & " : WhatIf Processing " & CurrentUser.ToString & " of " & countresults.ToString & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)

            'check if the user is linked, if the user is linked then we skip
            Dim IsLinked As Boolean = False
            Dim NORepSet As Boolean = False

            If resROW.Properties.Contains("info") = True Then
                Dim info As String = String.Empty
                info = LDAP.Common.GetSRStringProp(resROW, "info", vbCr, False)
                ' The info text is matched as a case-sensitive substring.
                If Not String.IsNullOrEmpty(info) AndAlso info.Contains("in support of migrated Exchange object LDAP://") Then
                    IsLinked = True
                End If
            End If

            ' SKIP recipient objects which have already been migrated
            If resROW.Properties.Contains(My.Resources.Strings.MailNickname) = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.MailNickname, vbCr, False)

                ' "mig$" is matched case-insensitively, while the PHU_ and DRU_ prefixes below are
                ' case-sensitive.
                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("mig$", StringComparison.InvariantCultureIgnoreCase) Then
                    IsLinked = True
                End If
            End If

            If resROW.Properties.Contains("mailNickname") = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, "mailNickname", vbCr, False)

                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("PHU_") Then
                    IsLinked = True
                End If
            End If

            If resROW.Properties.Contains("sAMAccountName") = True Then

                Dim accountProp As String = String.Empty
                accountProp = LDAP.Common.GetSRStringProp(resROW, "sAMAccountName", vbCr, False)

                If Not String.IsNullOrEmpty(accountProp) AndAlso accountProp.StartsWith("DRU_") Then
                    IsLinked = True
                End If
            End If

            'skip users that have noreputy attribute present (this will be cross forest migrated groups.)
            If resROW.Properties.Contains(NoRepattrib) = True Then
                Dim noreptest As String = String.Empty
                noreptest = LDAP.Common.GetSRStringProp(resROW, NoRepattrib, vbCr, False)

                If Not String.IsNullOrEmpty(noreptest) Then 'user has had the value ser since this is the only value being injected into NOREP
                    Dim NoRepAttributeValue As String = CStr(Common.ObtainAppSetting("NoRepAttributeValue", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
                    ' Comparing both the upper-cased and lower-cased forms makes the match
                    ' case-insensitive. The expected value is read from the registry again for
                    ' each object.
                    If noreptest.ToUpper.Contains(NoRepAttributeValue.ToUpper) OrElse noreptest.ToLower.Contains(NoRepAttributeValue.ToLower) Then
                        IsLinked = True 'we set to islinked this way the existing checking code will handle this
                        NORepSet = True
                    End If
                End If

            End If

            ' Read before the branch so that every outcome, skips included, records the DN.
            Dim UserDn As String = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.DistinguishedName, vbCr, False)

            If Not IsLinked Then
                'here we get the Dir entry for the current source object.
                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(resROW.Path, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)
                ' A source object that cannot be bound gets a made-up Failed status, so it
                ' counts as failed.
                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user.
                    Dim ProcessUser = New User(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, Nothing)
                    Status = ProcessUser.DoWhatIfWork()


                    ProcessUser.Dispose()
                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & resROW.Path & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    ' Completed and MigratingSkip count as completed; CompletedWithErrors, Failed, FailedDupeCheck and None count
                    ' as failed. Any code not listed here is recorded nowhere.
                    Case iBase.ErrStatus.Completed
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)

                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed, iBase.ErrStatus.FailedDupeCheck
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.Failed, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.MigratingSkip
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & " has resulted in this object being skipped as its currently marked as activity migrating.", , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)

                    Case iBase.ErrStatus.Provisioned
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & " object creation completed. Object is new and will automatically be processed in a second pass to set Exchange attributes.", , ConsoleColor.White)
                        ' No second pass follows in What If mode, so objects listed here appear in
                        ' no total.
                        NewObjects.Add(New NewObject(resROW.Path, UserDn, Now))
                End Select

                If CurrentSourceUser IsNot Nothing Then
                    CurrentSourceUser.Close()
                End If


            ElseIf NORepSet = True AndAlso IsLinked = True Then
                WriteConsole("User " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", , ConsoleColor.Green)

                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "User " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", "")
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
            Else 'then the users were not processed as they are link by part of a previous run.
                ' Objects linked by an earlier run are skipped. In What If mode no database row is
                ' removed.
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "User " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, "")
                WriteConsole("User " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, , ConsoleColor.Green)
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
            End If

            WriteConsole(My.Resources.Strings.UnderscoreLine)
            CurrentUser += 1
        Next

        ' A single Try covers every release below, so the first call that throws skips all the
        ' rest.
        Try
            'cleaup remaining objects from this run.
            'unload the objects from mamory.
            If Not TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                TargetExchangeOrg.ExchangePowerShell.dispose()
            End If
            SourceExchangeOrg = Nothing
            TargetExchangeOrg = Nothing

            SourceGc.Close()
            SourceGc.Dispose()
            TargetCont.Close()
            TargetCont.Dispose()
            targetGc.Close()
            targetGc.Dispose()
            results.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' What If group pass. It builds the same target link list and shared member structures as the
    ''' real pass, but evaluates each group through DoWhatIfwork and runs no second or re-nesting
    ''' pass.
    ''' </summary>
    Private Sub DoWhatIfGroupBasedSynch()
        'We start off by querying the source and collecting the objects
        WriteConsole("Starting query for source groups...")
        'this is the client side filters from disk for this connection agreement.
        Dim SearchFilter As String = CaOptions.SourceFilter.ResolvedProductionFilter(False)
        WriteConsole("Searching for source groups with the following search filter: " & SearchFilter, , ConsoleColor.White)
        'make sure that the noreputy attribute is a part of the search results
        Dim NoRepattrib As String = CStr(Common.ObtainAppSetting("NOREPAttributeName", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
        If NoRepattrib <> String.Empty Then
            If CaOptions.SourceFilter.PropertiesToLoad.Contains(NoRepattrib) = False Then
                CaOptions.SourceFilter.PropertiesToLoad.Add(NoRepattrib)
            End If
        End If
        'here we go ahead and query our search objects first we start off by quering for all the groups within the search scope of the directory entry.
        Dim results As SearchResultCollection = RunQuery_QueryBasedGroup(CaOptions.SourceCreds, CaOptions.SourceFilter.SearchRootDN, CaOptions.SourceFilter.SearchScope, SearchFilter)
        If results Is Nothing Then
            WriteConsole(My.Resources.Strings.QueryForSourceUsersDidNotReturnAnyResults)
            Exit Sub
        End If
        'no we have the objects we can start the group/user synchronization process
        Dim countresults As Integer = results.Count
        WriteConsole(My.Resources.Strings.StartingProcess)
        WriteConsole(My.Resources.Strings.UnderscoreLine)

        'create the list to store the objects that 
        Dim NewObjects As List(Of NewObject) = New List(Of NewObject)
        Dim NewObjectsForRelinking As List(Of NewObject) = New List(Of NewObject)


        'here we get a list of the active objects in the targt environment based on the link attribute for the CA.
        WriteConsole("Building list of target objects to use for member resolution based on link attribute " & IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))))
        ' Built once before the loop and shared by every group for member resolution. A Nothing
        ' result is replaced by an empty dictionary.
        Dim SynchObject As Dictionary(Of String, String) = DoFindSynchObjectsInTarget(CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, targetGc, CaOptions)

        If SynchObject Is Nothing Then
            SynchObject = New Dictionary(Of String, String)
        End If
        WriteConsole("Completed build of list. The search returned " & SynchObject.Count.ToString & " objects total")

        ' The same dictionaries are passed to every Group, so any entries one group adds are
        ' visible to the next.
        Dim CrossDomainMemberList As Dictionary(Of String, ResolvedMemberDetails) = New Dictionary(Of String, ResolvedMemberDetails)

        ' Collects member results per group. The real pass writes them to the group reports; the
        ' What If pass does not save them.
        Dim MemberDataresults As Dictionary(Of GroupInfo, List(Of MemberResult)) = New Dictionary(Of GroupInfo, List(Of MemberResult))


        Dim CurrentObject As Integer = 1

        For Each resROW As SearchResult In results
            Console.Title = Common.ApplicatioName & " : What If Processing " & CurrentObject.ToString & " of " & countresults.ToString & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)

            'check if the user is linked, if the user is linked then we skip
            Dim IsLinked As Boolean = False
            Dim NORepSet As Boolean = False

            If resROW.Properties.Contains("info") = True Then
                Dim info As String = String.Empty
                info = LDAP.Common.GetSRStringProp(resROW, "info", vbCr, False)
                If Not String.IsNullOrEmpty(info) AndAlso info.Contains("in support of migrated Exchange object LDAP://") Then
                    IsLinked = True
                End If
            End If
            ' SKIP recipient objects which have already been migrated
            If resROW.Properties.Contains(My.Resources.Strings.MailNickname) = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.MailNickname, vbCr, False)

                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("mig$", StringComparison.InvariantCultureIgnoreCase) Then
                    IsLinked = True
                End If
            End If
            If resROW.Properties.Contains("sAMAccountName") = True Then

                Dim accountProp As String = String.Empty
                accountProp = LDAP.Common.GetSRStringProp(resROW, "sAMAccountName", vbCr, False)

                If Not String.IsNullOrEmpty(accountProp) AndAlso accountProp.StartsWith("DRU_") Then
                    IsLinked = True
                End If
            End If

            'skip users that have noreputy attribute present (this will be cross forest migrated groups.)
            If resROW.Properties.Contains(NoRepattrib) = True Then
                Dim noreptest As String = String.Empty
                noreptest = LDAP.Common.GetSRStringProp(resROW, NoRepattrib, vbCr, False)

                If Not String.IsNullOrEmpty(noreptest) Then 'user has had the value ser since this is the only value being injected into NOREP
                    Dim NoRepAttributeValue As String = CStr(Common.ObtainAppSetting("NoRepAttributeValue", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
                    If noreptest.ToUpper.Contains(NoRepAttributeValue.ToUpper) OrElse noreptest.ToLower.Contains(NoRepAttributeValue.ToLower) Then
                        IsLinked = True 'we set to islinked this way the existing checking code will handle this
                        NORepSet = True
                    End If
                End If

            End If

            Dim UserDn As String = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.DistinguishedName, vbCr, False)
            If Not IsLinked Then

                'here we get the Dir entry for the current source object. The dir enty may be a user, or group
                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(resROW.Path, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)
                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user, contact, shareduser or group
                    Dim processGroup = New Group(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, SynchObject, MemberDataresults, CrossDomainMemberList, CaOptions.LinkAttribute)
                    Status = processGroup.DoWhatIfwork()
                    processGroup.Dispose()
                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & resROW.Path & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    Case iBase.ErrStatus.Completed
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)
                        NewObjectsForRelinking.Add(New NewObject(resROW.Path, UserDn, Now))
                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed, iBase.ErrStatus.FailedDupeCheck
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.Failed, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Provisioned
                        WriteConsole("Process for group " & UserDn & " object creation completed. Object is new and will automatically be processed in a second pass to set Exchange attributes.", , ConsoleColor.White)
                        NewObjects.Add(New NewObject(resROW.Path, UserDn, Now))
                End Select

                If CurrentSourceUser IsNot Nothing Then
                    CurrentSourceUser.Close()
                End If

            ElseIf NORepSet = True AndAlso IsLinked = True Then
                WriteConsole("Object " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", , ConsoleColor.Green)

                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "Object " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", "")
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
            Else 'then the users were not processed as they are link by part of a previous run.
                WriteConsole("Object " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, , ConsoleColor.Green)
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "Object " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, "")
                ObjStatus.SourceDN = UserDn

                _SkippedUsers.Add(ObjStatus)
            End If

            WriteConsole(My.Resources.Strings.UnderscoreLine)
            CurrentObject += 1
        Next


        Try
            'cleaup remaining objects from this run.
            'unload the objects from mamory.
            If Not TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                TargetExchangeOrg.ExchangePowerShell.dispose()
            End If
            SourceExchangeOrg = Nothing
            TargetExchangeOrg = Nothing

            SourceGc.Close()
            SourceGc.Dispose()
            TargetCont.Close()
            TargetCont.Dispose()
            targetGc.Close()
            targetGc.Dispose()
            results.Dispose()
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "RUN"
    ''' <summary>
    ''' Merges this run's member results into the DataSet. A group row is matched by SourceGUID and
    ''' reused only when exactly one match exists; otherwise a new row is added. Member rows are
    ''' always appended, so each run adds a full member set again.
    ''' </summary>
    Private Sub DoGroupMemberDataSetSave(ByVal MemberResults As Dictionary(Of GroupInfo, List(Of MemberResult)), ByVal Ds As DS_JobResults)

        For Each items As KeyValuePair(Of GroupInfo, List(Of MemberResult)) In MemberResults
            'this code creates the main top level node to hold the datahere
            Dim DsRow As DS_JobResults.TS_GroupResultsRow = Nothing
            Dim Rows As DS_JobResults.TS_GroupResultsRow() = Ds.TS_GroupResults.Select("SourceGUID = '" & items.Key.SourceGuid.ToString & "'")
            If Not Rows Is Nothing AndAlso Rows.Length = 1 Then
                DsRow = Rows(0)
            End If
            If DsRow Is Nothing Then
                DsRow = Ds.TS_GroupResults.Rows.Add
            End If
            DsRow.SourceGUID = items.Key.SourceGuid
            DsRow.SourceDN = items.Key.SourceDN
            DsRow.TargetGUID = items.Key.TargetGuid
            DsRow.TargetDN = items.Key.TargetDN
            DsRow.SourceDisplayName = items.Key.DisplayName
            ' Example: 5 successful and 2 failed members give TotalMembers 7 and
            ' HasIncompleteMembers True. Members with any other status are in neither count.
            DsRow.TotalCompletedMembers = GetMemberCountbyStatus(items.Value, MemberResultStatus.Completed)
            DsRow.TotalIncompleteMembers = GetMemberCountbyStatus(items.Value, MemberResultStatus.Failed)
            DsRow.TotalMembers = DsRow.TotalIncompleteMembers + DsRow.TotalCompletedMembers
            If DsRow.TotalIncompleteMembers <> 0 Then
                DsRow.HasIncompleteMembers = True
            Else
                DsRow.HasIncompleteMembers = False
            End If
            DsRow.DataCollectedTime = DateTime.Now
            DsRow.AcceptChanges()

            'add the row and persit the memberdata
            For Each Member As MemberResult In items.Value
                Dim DsMemberRow As DS_JobResults.TS_GroupMemberStatusRow = Ds.TS_GroupMemberStatus.Rows.Add()
                DsMemberRow.DisplayName = Member.DisplayName
                DsMemberRow.FailedReason = Member.FailedReason
                DsMemberRow.GroupGUIDBL = items.Key.SourceGuid
                DsMemberRow.Mail = Member.Mail
                DsMemberRow.MemberStatus = [Enum].GetName(GetType(MemberResultStatus), Member.Status)
                DsMemberRow.MemberType = [Enum].GetName(GetType(Membertype), Member.MemberType)
                DsMemberRow.SamAccountName = Member.SamAccountName
                DsMemberRow.MemberDN = Member.Member
                DsMemberRow.AcceptChanges()
            Next
        Next

    End Sub

    ''' <summary>
    ''' Real group pass in three stages. First each source group is processed once. Then groups
    ''' created in the first stage are processed again after they have aged. Finally every group
    ''' that completed is processed again for re-nesting. Reports and GDF cleanup follow.
    ''' </summary>
    Private Sub DoGroupBasedSynch()
        'We start off by querying the source and collecting the objects
        WriteConsole("Starting query for source groups...")

        'this is the client side filters from disk for this connection agreement.
        Dim SearchFilter As String = CaOptions.SourceFilter.ResolvedProductionFilter(False)

        WriteConsole("Searching for source groups with the following search filter: " & SearchFilter, , ConsoleColor.White)

        'make sure that the noreputy attribute is a part of the search results
        Dim NoRepattrib As String = CStr(Common.ObtainAppSetting("NOREPAttributeName", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
        If NoRepattrib <> String.Empty Then
            If CaOptions.SourceFilter.PropertiesToLoad.Contains(NoRepattrib) = False Then
                CaOptions.SourceFilter.PropertiesToLoad.Add(NoRepattrib)
            End If
        End If

        ' The USN skip test below needs uSNChanged and objectGUID in the search results. They are
        ' added before the query because the query loads exactly PropertiesToLoad.
        If CaOptions.SourceFilter.PropertiesToLoad.Contains("uSNChanged") = False Then
            CaOptions.SourceFilter.PropertiesToLoad.Add("uSNChanged")
        End If

        If CaOptions.SourceFilter.PropertiesToLoad.Contains("objectGUID") = False Then
            CaOptions.SourceFilter.PropertiesToLoad.Add("objectGUID")
        End If

        'here we go ahead and query our search objects first we start off by quering for all the groups within the search scope of the directory entry.
        Dim results As SearchResultCollection = RunQuery_QueryBasedGroup(CaOptions.SourceCreds, CaOptions.SourceFilter.SearchRootDN, CaOptions.SourceFilter.SearchScope, SearchFilter)

        If results Is Nothing Then
            WriteConsole(My.Resources.Strings.QueryForSourceUsersDidNotReturnAnyResults)
            Exit Sub
        End If
        'no we have the objects we can start the group/user synchronization process
        Dim countresults As Integer = results.Count

        WriteConsole(My.Resources.Strings.StartingProcess)
        WriteConsole(My.Resources.Strings.UnderscoreLine)

        'create the list to store the objects that 
        Dim NewObjects As List(Of NewObject) = New List(Of NewObject)
        Dim NewObjectsForRelinking As List(Of NewObject) = New List(Of NewObject)


        'here we get a list of the active objects in the targt environment based on the link attribute for the CA.
        WriteConsole("Building list of target objects to use for member resolution based on link attribute " & IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))))
        Dim SynchObject As Dictionary(Of String, String) = DoFindSynchObjectsInTarget(CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, targetGc, CaOptions)

        If SynchObject Is Nothing Then
            SynchObject = New Dictionary(Of String, String)
        End If
        WriteConsole("Completed build of list. The search returned " & SynchObject.Count.ToString & " objects total")

        Dim CrossDomainMemberList As Dictionary(Of String, ResolvedMemberDetails) = New Dictionary(Of String, ResolvedMemberDetails)

        Dim MemberDataresults As Dictionary(Of GroupInfo, List(Of MemberResult)) = New Dictionary(Of GroupInfo, List(Of MemberResult))


        Dim CurrentObject As Integer = 1
        'setup the USN logic
        Dim UseUsnBasedSynch As Boolean = False
        Dim UsnData As Logic.uSNSynchData = Nothing


        ' Decides once per run whether USN skipping is allowed, depending on whether the source DC
        ' matches the one recorded in USN.data.
        DoUSNDomainControllerCheck(UseUsnBasedSynch, UsnData)


        For Each resROW As SearchResult In results

            Console.Title = Common.ApplicatioName & " : Processing " & CurrentObject.ToString & " of " & countresults.ToString & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)

            'check if the user is linked, if the user is linked then we skip
            Dim IsLinked As Boolean = False
            Dim NORepSet As Boolean = False
            Dim IsLinkedByUSN As Boolean = False

            If resROW.Properties.Contains("info") = True Then
                Dim info As String = String.Empty
                info = LDAP.Common.GetSRStringProp(resROW, "info", vbCr, False)
                If Not String.IsNullOrEmpty(info) AndAlso info.Contains("in support of migrated Exchange object LDAP://") Then
                    IsLinked = True
                End If
            End If
            ' SKIP recipient objects which have already been migrated
            If resROW.Properties.Contains(My.Resources.Strings.MailNickname) = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.MailNickname, vbCr, False)

                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("mig$", StringComparison.InvariantCultureIgnoreCase) Then
                    IsLinked = True
                End If
            End If
            If resROW.Properties.Contains("sAMAccountName") = True Then

                Dim accountProp As String = String.Empty
                accountProp = LDAP.Common.GetSRStringProp(resROW, "sAMAccountName", vbCr, False)

                If Not String.IsNullOrEmpty(accountProp) AndAlso accountProp.StartsWith("DRU_") Then
                    IsLinked = True
                End If
            End If

            'skip users that have noreputy attribute present (this will be cross forest migrated groups.)
            If resROW.Properties.Contains(NoRepattrib) = True Then
                Dim noreptest As String = String.Empty
                noreptest = LDAP.Common.GetSRStringProp(resROW, NoRepattrib, vbCr, False)

                If Not String.IsNullOrEmpty(noreptest) Then 'user has had the value ser since this is the only value being injected into NOREP
                    Dim NoRepAttributeValue As String = CStr(Common.ObtainAppSetting("NoRepAttributeValue", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
                    If noreptest.ToUpper.Contains(NoRepAttributeValue.ToUpper) OrElse noreptest.ToLower.Contains(NoRepAttributeValue.ToLower) Then
                        IsLinked = True 'we set to islinked this way the existing checking code will handle this
                        NORepSet = True
                    End If
                End If

            End If

            'here we check to see if we are using USN based onject tracking before we even try to see if we cab search the database.
            If CBool(Common.ObtainAppSetting("USNBasedSynchEnabled", Common.AppSettingType.LOGICALTYPE, "Control", False, "")) = True Then
                ' USN skipping needs all of these: registry USNBasedSynchEnabled on, the agreement
                ' option on, the same source DC as last run, DeleteAndRecreate off, exactly one
                ' database row for the objectGUID, and a non-zero stored uSNChanged. Otherwise the
                ' object is processed in full.
                Try
                    'determin if USN based object tracking is enabled (the agreent suports it, and the DC suports it)
                    If CaOptions.UseUSNBasedObjectTracking = True Then
                        If UseUsnBasedSynch = True AndAlso Not CaOptions.DeleteAndRecreate Then
                            Dim _ObjectSynchOjbect As DS_SynchObjectDataBase.Ts_SynchDatabaseRow = Nothing
                            If Not _userDataBase Is Nothing Then
                                'we identify the object by using the source AD GUID.
                                Dim row As DS_SynchObjectDataBase.Ts_SynchDatabaseRow() = _userDataBase.Ts_SynchDatabase.Select("SourceGUID = '" & New Guid(LDAP.Common.GetSRBinaryProp(resROW, "objectGUID", 0, True)).ToString & "'")
                                ' Zero or duplicate rows for the GUID leave _ObjectSynchOjbect as
                                ' Nothing, so the object is processed.
                                If Not row Is Nothing AndAlso row.Length = 1 Then
                                    _ObjectSynchOjbect = row(0)
                                End If
                            End If

                            If Not _ObjectSynchOjbect Is Nothing Then
                                'we compare the uSNChanged stored in the db row with the one on the object
                                'and then update the stale flag and refresh the object in the db.
                                If _ObjectSynchOjbect.uSNChanged <> 0 Then
                                    ' An equal uSNChanged means the source object has not changed
                                    ' since its row was saved.
                                    If _ObjectSynchOjbect.uSNChanged = LDAP.Common.GetSRProp(resROW, "uSNChanged", False) Then
                                        'then we skip this object and flag it out.
                                        IsLinked = True
                                        IsLinkedByUSN = True
                                        WriteConsole("The source object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " with a uSNChanged value of " & _ObjectSynchOjbect.uSNChanged.ToString & " has not changed since the last time it was processed, this object will be skipped.", , ConsoleColor.White)
                                        ' Refreshing LastUpdated keeps MarkDirtyObjects from
                                        ' flagging an unchanged object as stale.
                                        _ObjectSynchOjbect.LastUpdated = Date.Now
                                        _ObjectSynchOjbect.IsStale = False
                                        _ObjectSynchOjbect.StaleCount = 0

                                        _ObjectSynchOjbect.AcceptChanges()
                                        Try
                                            Dim GroupId As Guid = New Guid(LDAP.Common.GetSRBinaryProp(resROW, "objectGUID", 0, True))
                                            ' Adding the GUID keeps this group's GDF file from
                                            ' being deleted in the cleanup at the end.
                                            If Not _GroupGUIDSProcessedThisRUN.Contains(GroupId) Then
                                                _GroupGUIDSProcessedThisRUN.Add(GroupId)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                        'the error here has nothing to do with not addign the objects to the processed objects list the only thing we need to do
                                        'is to remove any gdf's that may be present for this group during cleanup.
                                    Else
                                        WriteConsole("The source object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " with a uSNChanged value of " & _ObjectSynchOjbect.uSNChanged.ToString & " has changed since the last time it was processed, this object will be processed.", , ConsoleColor.Green)

                                    End If

                                End If
                            End If


                        Else
                            WriteConsole("USN based object tracking is disabled for this run due to the Delete and recreate UI option being enabled in the UI.", , ConsoleColor.Yellow)
                        End If

                    Else
                        WriteConsole("USN based object tracking is disabled per UI.", , ConsoleColor.Yellow)
                    End If

                Catch ex As Exception
                    ' An error here only disables the skip for this one object.
                    WriteConsole("Error during USN database search for object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & ". The object will be processed. The error was: " & ex.Message, True, ConsoleColor.Green)
                    'just continue.
                End Try
            Else
                WriteConsole("USN based object tracking is disabled per the registry setting USNBasedSynchEnabled being set to false or 0.", , ConsoleColor.Yellow)

            End If

            Dim UserDn As String = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.DistinguishedName, vbCr, False)
            If Not IsLinked Then

                'here we get the Dir entry for the current source object. The dir enty may be a user, or group
                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(resROW.Path, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)

                'run the pre-synch script for the object if one is configured.
                If Not CurrentSourceUser Is Nothing AndAlso Not CaOptions.PreScript Is Nothing AndAlso CaOptions.PreScript.RunScript = True Then

                    ' The pre-script runs only for objects about to be processed, before the Group
                    ' instance is created. Its failure is logged and processing continues.
                    Try
                        WriteConsole("Attempting to Start Pre-script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr), , ConsoleColor.Yellow)
                        Logic.RunScript(New Logic.ScriptDirectoryObejcts(CurrentSourceUser, Nothing), CaOptions, Logic.ScriptMode.Precript)
                        WriteConsole("Completed Pre-script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr), , ConsoleColor.Yellow)
                    Catch ex As Exception
                        WriteConsole("Error running Pre-Script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr) & ". The error was:" + ex.ToString, True)
                    End Try
                End If

                ' The group's GUID is recorded before DoWork, so its GDF file survives cleanup
                ' even when processing fails. DirectoryEntry.Guid is the objectGUID, the same
                ' value GDF file names are compared against.
                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user, contact, shareduser or group
                    _GroupGUIDSProcessedThisRUN.Add(CurrentSourceUser.Guid)
                    Dim processGroup = New Group(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, SynchObject, MemberDataresults, CrossDomainMemberList, CaOptions.LinkAttribute)

                    Status = processGroup.DoWork(False, False)
                    processGroup.Dispose()

                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & resROW.Path & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    Case iBase.ErrStatus.Completed
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)
                        ' Groups that completed are queued for the re-nesting pass at the end.
                        NewObjectsForRelinking.Add(New NewObject(resROW.Path, UserDn, Now))
                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed, iBase.ErrStatus.FailedDupeCheck
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.Failed, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole("Process for group " & UserDn & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Provisioned
                        WriteConsole("Process for group " & UserDn & " object creation completed. Object is new and will automatically be processed in a second pass to set Exchange attributes.", , ConsoleColor.White)
                        NewObjects.Add(New NewObject(resROW.Path, UserDn, Now))
                End Select

                If CurrentSourceUser IsNot Nothing Then
                    CurrentSourceUser.Close()
                End If

            ElseIf NORepSet = True AndAlso IsLinked = True Then
                WriteConsole("Object " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", , ConsoleColor.Green)

                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "Object " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", "")
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
                ' Objects skipped as already linked or NOREP lose their users.data row.
                ' USN-skipped objects keep theirs.
                RemoveUserDataRow(UserDn)

            ElseIf IsLinkedByUSN = True Then
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "Object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " has been skipped due to USN has not changed since last processed.", "")

                ObjStatus.SourceDN = UserDn

                _SkippedUsers.Add(ObjStatus)
            Else 'then the users were not processed as they are link by part of a previous run.
                WriteConsole("Object " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, , ConsoleColor.Green)
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "Object " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, "")
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
                RemoveUserDataRow(UserDn)
            End If

            WriteConsole(My.Resources.Strings.UnderscoreLine)
            CurrentObject += 1
        Next

        'processing of any new objects - this is where we notice that we need to reset our options to now set the exchange related attributes.
        CaOptions.DeleteAndRecreate = False 'clear the flag to prevent endless loop.
        ' DeleteAndRecreate was cleared just above, so the second pass never runs with it set.
        If Not NewObjects Is Nothing AndAlso NewObjects.Count <> 0 Then
            CurrentObject = 1
            WriteConsole(My.Resources.Strings.UnderscoreLine)
            WriteConsole("A total of " & NewObjects.Count.ToString & " new objects remain to be processed and will begin now.", , ConsoleColor.Yellow)
            ' Shown only for Exchange 2000 and 2003 targets, where new objects need the RUS before
            ' they are fully provisioned.
            If TargetExchangeOrg.ExchangeVersionString(False) = "2000" OrElse TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then
                WriteConsole("Note: new objects must be processed by the Exchange Recipient Update Service (RUS) in order to be fully provisioned.", , ConsoleColor.Yellow)
                WriteConsole("To learn more about the RUS visit - http://support.microsoft.com/kb/319065.", , ConsoleColor.Yellow)
            End If
            WriteConsole(My.Resources.Strings.UnderscoreLine)

            For Each nobj As NewObject In NewObjects
                Console.Title = Common.ApplicatioName & " : Processing " & CurrentObject.ToString & " of " & NewObjects.Count.ToString & " new objects." & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)
                'insure that the new objects have aged at least the number of seconds desired to allow for Eg, DC, GG replication
                Dim waittimesec As Integer = CInt(Common.ObtainAppSetting("NewObjectWaitTimeInTotalSec", Common.AppSettingType.NUMERICTYPE, "Control", True, ""))

                ' Example: a wait time of 120 s and an object queued 45.6 s ago give CInt(74.4) =
                ' 74, so the pass sleeps 74000 ms.
                If (Now.Subtract(nobj.WhenCreated).TotalSeconds) < waittimesec Then
                    'then we put the application to sleep until just after the object ages to the point where we hope it has replicated to the necessary DC and GC level or hope for the best.
                    WriteConsole("Object " & nobj.DN & " is " & Now.Subtract(nobj.WhenCreated).TotalSeconds.ToString & " seconds old. Waiting for object to age to " & waittimesec & " Seconds for DC/GG replication. To change the wait time add the following value NewObjectWaitTimeInTotalSec under HKEY_LOCAL_MACHINE\SOFTWARE\Ellerix\Ellerix Collaboration Suite XX.X\Control in the registry.")
                    Dim singleobjectwaittime As Integer = CInt((waittimesec) - Now.Subtract(nobj.WhenCreated).TotalSeconds) * 1000
                    ' CInt rounds, so less than half a second remaining gives 0 ms and no sleep.
                    If singleobjectwaittime > 1 Then
                        System.Threading.Thread.Sleep(singleobjectwaittime) 'Sleep For The Needed Time To Allow the object to replicate.
                    End If
                    'wait for the correct time here before we process the object.
                End If

                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(nobj.AdsPath, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)
                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user, contact, shareduser or group
                    _GroupGUIDSProcessedThisRUN.Add(CurrentSourceUser.Guid)
                    Dim processGroup = New Group(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, SynchObject, MemberDataresults, CrossDomainMemberList, CaOptions.LinkAttribute)
                    Status = processGroup.DoWork(False, False)

                    processGroup.Dispose()
                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & nobj.AdsPath & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    ' This pass records only Completed, CompletedWithErrors, Failed and None. Any other code leaves the object
                    ' out of every total.
                    Case iBase.ErrStatus.Completed
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = nobj.DN
                        _CompletedUsers.Add(Status)
                        NewObjectsForRelinking.Add(New NewObject(nobj.AdsPath, nobj.DN, Now))
                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.Failed, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)


                End Select
                If Not CurrentSourceUser Is Nothing Then
                    CurrentSourceUser.Close()
                End If

                CurrentObject += 1
            Next
        End If

        CurrentObject = 1
        'After we have processed all ther new objects we then process the group objects again to re-nest the groups for the newly created objects linked during the second pass.
        For Each nobj As NewObject In NewObjectsForRelinking
            Console.Title = Common.ApplicatioName & " : Processing " & CurrentObject.ToString & " of " & NewObjectsForRelinking.Count.ToString & " groups for re-nesting." & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)
            ' Re-nesting pass: every group that completed in either stage is processed again with
            ' DoWork(False, True). Its status is not recorded, so the totals come from the earlier
            ' stages only.
            Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(nobj.AdsPath, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)
            Dim processGroup = New Group(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, SynchObject, MemberDataresults, CrossDomainMemberList, CaOptions.LinkAttribute)
            processGroup.DoWork(False, True)
            CurrentObject += 1
        Next

        Console.Title = Common.ApplicatioName & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)

        'now we have the group membership data we persist this to disk as well so that the admin has access to the data
        'we also loop through each group and if there are 1 or more incomplete member entries then we will also dump a incomplete member list to disk for the objects.

        'creates a directory for the group member reports if not exist, else it deletes any existing ones from the disk. then we write the new reports out.
        If Not Directory.Exists(CA_Location + "\Group Reports") Then
            ' Old Incomplete reports are deleted first, so a group that no longer has failed
            ' members does not keep a stale report.
            Directory.CreateDirectory(CA_Location + "\Group Reports")
        Else
            Dim FIlestodelete As String() = Directory.GetFiles(CA_Location + "\Group Reports", "*.Incomplete")
            If FIlestodelete IsNot Nothing Then
                Array.ForEach(Of String)(FIlestodelete, (Sub(_s As String)
                                                             Try
                                                                 IO.File.Delete(_s)
                                                             Catch ex As Exception

                                                             End Try

                                                         End Sub))
            End If
        End If
        'here we run the logic to delete any GDF's that may be present for objects that were not processed this run.
        Dim GdfFiles As String() = Directory.GetFiles(CA_Location, "*.GDF")

        If Not GdfFiles Is Nothing Then
            For Each Gdffile As String In GdfFiles
                ' Each GDF file name without extension must parse as a GUID. It is compared
                ' against the source objectGUIDs processed or USN-skipped this run, and files for
                ' groups not seen this run are deleted.
                If _GroupGUIDSProcessedThisRUN.Contains(New Guid(Path.GetFileNameWithoutExtension(Gdffile))) = False Then
                    'here we delete the file.
                    Try
                        System.IO.File.Delete(Gdffile)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

        'here we save the member data table for the report.
        Using DsJob As New DS_JobResults
            Try
                If File.Exists(CA_Location + "\Group Reports\GroupMemberResults.Data.xml") Then
                    ' The existing data file is read first so DoGroupMemberDataSetSave can merge
                    ' into it.
                    DsJob.ReadXml(CA_Location + "\Group Reports\GroupMemberResults.Data.xml")
                End If
                WriteConsole("Processing group MemberData file")
                DoGroupMemberDataSetSave(MemberDataresults, DsJob)
                DsJob.WriteXml(CA_Location + "\Group Reports\GroupMemberResults.Data.xml", XmlWriteMode.WriteSchema)
                WriteConsole("Completed processing group MemberData file...")
            Catch ex As Exception
                WriteConsole("Could not save memberData to disk. " & ex.ToString, True)
            End Try
        End Using
        Try
            If Not MemberDataresults Is Nothing Then
                WriteConsole("Processing group XML report file in " & CA_Location + "\Group Reports...")
                ' GroupMemberResults.xml is rewritten each run and holds only this run's results,
                ' unlike the merged .Data.xml above.
                SerializeGroupResultDatatoXML(CA_Location + "\Group Reports\GroupMemberResults.xml", MemberDataresults)
                WriteConsole("Completed processing group XML report file in " & CA_Location + "\Group Reports...")
            End If
        Catch ex As Exception
            WriteConsole("Could not save GroupResults.xml file. " & ex.ToString, True)
        End Try

        WriteConsole("Processing group Incomplete report files in " & CA_Location + "\Group Reports...")
        Try
            SaveGroupResultDatatoIncompleteFiles(MemberDataresults)
        Catch ex As Exception
            WriteConsole("Could not save some or all group Incomplete report files. " & ex.ToString, True)
        End Try
        WriteConsole("Completed processing group Incomplete report files in " & CA_Location + "\Group Reports...")
        ' Cleared only after all three reports have been written from it.
        MemberDataresults.Clear()

        'clear all cache and information (mood flush) between runs.
        CrossDomainMemberList.Clear()
        Try
            'cleaup remaining objects from this run.
            'unload the objects from mamory.
            If Not TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                TargetExchangeOrg.ExchangePowerShell.dispose()
            End If
            SourceExchangeOrg = Nothing
            TargetExchangeOrg = Nothing

            SourceGc.Close()
            SourceGc.Dispose()
            TargetCont.Close()
            TargetCont.Dispose()
            targetGc.Close()
            targetGc.Dispose()
            results.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces characters that Windows file names do not allow. With FilenameIncludesDirectory
    ''' left True, slashes are kept as path separators.
    ''' </summary>
    Public Function CleanFileName(ByVal Filename As String, Optional ByVal BadCharReplacement As Char = "_"c, Optional ByVal FilenameIncludesDirectory As Boolean = True) As String
        Dim fn As New System.Text.StringBuilder(Filename)
        If Not FilenameIncludesDirectory Then
            fn.Replace("/", BadCharReplacement)
            fn.Replace("\", BadCharReplacement)
        End If

        ' The colon scan starts at index 2, so a drive colon survives: "C:\a:b" becomes "C:\a_b".
        ' Filename must be at least two characters long, or the negative count makes Replace
        ' throw.
        fn.Replace(":", BadCharReplacement, 2, fn.Length - 2)
        fn.Replace("*", BadCharReplacement)
        fn.Replace("?", BadCharReplacement)
        fn.Replace("""", BadCharReplacement)
        fn.Replace("<", BadCharReplacement)
        fn.Replace(">", BadCharReplacement)
        fn.Replace("|", BadCharReplacement)

        ' limit filename length to 250
        If fn.Length > 250 Then
            ' Cuts the name to 250 characters and then appends "...", so a long name ends up 253
            ' characters.
            fn.Length = 250
            fn.Append("...")
        End If

        Return fn.ToString
    End Function
    ''' <summary>
    ''' Writes one tab-separated .Incomplete file into Group Reports for each group with a failed
    ''' member. A failure for one group is logged, and the other groups still get their files.
    ''' </summary>
    Private Sub SaveGroupResultDatatoIncompleteFiles(ByVal MemberResults As Dictionary(Of GroupInfo, List(Of MemberResult)))
        For Each items As KeyValuePair(Of GroupInfo, List(Of MemberResult)) In MemberResults
            Dim FileName As String = String.Empty
            'this code creates the main top level node to hold the data
            Try
                ' The file name is the group's first DN component plus the hex hash of its
                ' upper-cased form. Example: "CN=Sales,OU=x" gives "CN=Sales {<hex>}.Incomplete".
                ' Both parts come from the same component, so two groups with the same first
                ' component get the same name, and the later write replaces the earlier file.
                If GetMemberCountbyStatus(items.Value, MemberResultStatus.Failed) > 0 Then
                    'then we save the incomplete file to disk
                    FileName = items.Key.SourceDN.Split(",")(0) & " {" & items.Key.SourceDN.Split(",")(0).ToUpper.GetHashCode.ToString("X") & "}" & ".Incomplete"
                    FileName = CleanFileName(FileName)
                    Dim incompletefile As Text.StringBuilder = New Text.StringBuilder
                    incompletefile.AppendLine("Group incomplete member report")
                    incompletefile.AppendLine("Group DN: " & items.Key.SourceDN)
                    incompletefile.AppendLine(vbCrLf)
                    incompletefile.AppendLine("MemberDN" + vbTab + "MemberType" + vbTab + "DisplayName" + vbTab + "Mail" + vbTab + "SamAccountName" + vbTab + "Status" + vbTab + "Reason")
                    For Each Member As MemberResult In items.Value
                        If Member.Status = MemberResultStatus.Failed Then
                            incompletefile.AppendLine(Member.Member + vbTab + [Enum].GetName(GetType(Membertype), Member.MemberType) + vbTab + Member.DisplayName + vbTab + Member.Mail + vbTab + Member.SamAccountName + vbTab + [Enum].GetName(GetType(MemberResultStatus), Member.Status) + vbTab + Member.FailedReason)
                        End If
                    Next
                    If Not incompletefile Is Nothing AndAlso incompletefile.Length <> 0 Then
                        File.WriteAllText(CA_Location + "\Group Reports\" + FileName, incompletefile.ToString)
                    End If
                End If
            Catch ex As Exception
                WriteConsole("Failed to write group " & items.Key.SourceDN & " Incomplete file to disk. " & ex.ToString, True)
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Rewrites the XML report. Each group gets a Total covering all its members, then
    ''' FailedMembers and CompletedMembers lists with their own totals. Members with any other
    ''' status count in Total but appear in neither list.
    ''' </summary>
    Private Sub SerializeGroupResultDatatoXML(ByVal filename As String, ByVal MemberResults As Dictionary(Of GroupInfo, List(Of MemberResult)))
        Dim writer As New Xml.XmlTextWriter(filename, System.Text.Encoding.UTF8)
        Try

            writer.WriteStartDocument(True)
            writer.Formatting = Xml.Formatting.Indented
            writer.Indentation = 2
            writer.WriteStartElement("SourceGroups")
            For Each items As KeyValuePair(Of GroupInfo, List(Of MemberResult)) In MemberResults
                writer.WriteStartElement("SourceGroup")
                writer.WriteAttributeString("DN", items.Key.SourceDN)
                writer.WriteStartElement("GroupMemberResults")
                writer.WriteAttributeString("Total", items.Value.Count.ToString)
                writer.WriteStartElement("FailedMembers")
                writer.WriteAttributeString("Total", GetMemberCountbyStatus(items.Value, MemberResultStatus.Failed).ToString)
                For Each Member As MemberResult In items.Value
                    If Member.Status = MemberResultStatus.Failed Then
                        createNode(Member, writer)
                    End If
                Next
                writer.WriteEndElement()
                writer.WriteStartElement("CompletedMembers")
                writer.WriteAttributeString("Total", GetMemberCountbyStatus(items.Value, MemberResultStatus.Completed).ToString)
                For Each Member As MemberResult In items.Value
                    If Member.Status = MemberResultStatus.Completed Then
                        createNode(Member, writer)
                    End If
                Next
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
            writer.WriteEndDocument()
        Catch ex As Exception
            ' The Finally below closes the writer, so the file is released even when the error is
            ' rethrown.
            Throw ex
        Finally
            writer.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Linear count; an empty list gives 0.
    ''' </summary>
    Private Function GetMemberCountbyStatus(ByVal memberRes As List(Of MemberResult), ByVal Status As MemberResultStatus) As Integer
        Dim cnt As Integer = 0
        For Each Mem As MemberResult In memberRes
            If Mem.Status = Status Then
                cnt += 1
            End If
        Next
        Return cnt
    End Function

    ''' <summary>
    ''' Writes one Member element. The order of its children defines the report layout.
    ''' </summary>
    Private Sub createNode(ByVal memberRes As MemberResult, ByVal writer As Xml.XmlTextWriter)
        writer.WriteStartElement("Member")
        writer.WriteStartElement("MemberDN")
        writer.WriteString(memberRes.Member)
        writer.WriteEndElement()
        writer.WriteStartElement("Status")
        writer.WriteString([Enum].GetName(GetType(MemberResultStatus), memberRes.Status))
        writer.WriteEndElement()
        writer.WriteStartElement("Type")
        writer.WriteString([Enum].GetName(GetType(Membertype), memberRes.MemberType))
        writer.WriteEndElement()
        writer.WriteStartElement("DisplayName")
        writer.WriteString(memberRes.DisplayName)
        writer.WriteEndElement()
        writer.WriteStartElement("Mail")
        writer.WriteString(memberRes.Mail)
        writer.WriteEndElement()
        writer.WriteStartElement("SamAccountName")
        writer.WriteString(memberRes.SamAccountName)
        writer.WriteEndElement()
        writer.WriteStartElement("FailedReason")
        writer.WriteString(memberRes.FailedReason)
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub


    ''' <summary>
    ''' Real user pass. Each source user is processed once, then users created in the first stage
    ''' are processed again after they have aged. Unlike the group pass there is no re-nesting
    ''' stage, no report file and no GDF cleanup.
    ''' </summary>
    Private Sub DoUserBasedSynch()
        'We start off by querying the source and collecting the objects
        WriteConsole(My.Resources.Strings.StartingQueryForSourceUsers)

        'this is the client side filters from disk for this connection agreement.
        Dim SearchFilter As String = CaOptions.SourceFilter.ResolvedProductionFilter(False)

        WriteConsole("Searching for source users with the following search filter: " & SearchFilter, , ConsoleColor.White)

        'make sure that the noreputy attribute is a part of the search results
        Dim NoRepattrib As String = CStr(Common.ObtainAppSetting("NOREPAttributeName", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
        If NoRepattrib <> String.Empty Then
            If CaOptions.SourceFilter.PropertiesToLoad.Contains(NoRepattrib) = False Then
                CaOptions.SourceFilter.PropertiesToLoad.Add(NoRepattrib)
            End If
        End If

        If CaOptions.SourceFilter.PropertiesToLoad.Contains("uSNChanged") = False Then
            CaOptions.SourceFilter.PropertiesToLoad.Add("uSNChanged")
        End If

        If CaOptions.SourceFilter.PropertiesToLoad.Contains("objectGUID") = False Then
            CaOptions.SourceFilter.PropertiesToLoad.Add("objectGUID")
        End If

        Dim results As SearchResultCollection = RunQuery_QueryBasedGroup(CaOptions.SourceCreds, CaOptions.SourceFilter.SearchRootDN, CaOptions.SourceFilter.SearchScope, SearchFilter)

        If results Is Nothing Then
            WriteConsole(My.Resources.Strings.QueryForSourceUsersDidNotReturnAnyResults)
            Exit Sub
        End If

        Dim countresults As Integer = results.Count

        WriteConsole(My.Resources.Strings.StartingProcess)
        WriteConsole(My.Resources.Strings.UnderscoreLine)

        'create the list to store the objects that 
        Dim NewObjects As List(Of NewObject) = New List(Of NewObject)

        Dim CurrentUser As Integer = 1
        'setup the USN logic
        Dim UseUsnBasedSynch As Boolean = False
        Dim UsnData As Logic.uSNSynchData = Nothing


        DoUSNDomainControllerCheck(UseUsnBasedSynch, UsnData)


        For Each resROW As SearchResult In results

            Console.Title = Common.ApplicatioName & " : Processing " & CurrentUser.ToString & " of " & countresults.ToString & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)

            'check if the user is linked, if the user is linked then we skip
            Dim IsLinked As Boolean = False
            Dim NORepSet As Boolean = False
            Dim IsLinkedByUSN As Boolean = False

            If resROW.Properties.Contains("info") = True Then
                Dim info As String = String.Empty
                info = LDAP.Common.GetSRStringProp(resROW, "info", vbCr, False)
                If Not String.IsNullOrEmpty(info) AndAlso info.Contains("in support of migrated Exchange object LDAP://") Then
                    IsLinked = True
                End If
            End If

            If resROW.Properties.Contains("mailNickname") = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, "mailNickname", vbCr, False)

                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("PHU_") Then
                    IsLinked = True
                End If
            End If

            ' SKIP recipient objects which have already been migrated
            If resROW.Properties.Contains(My.Resources.Strings.MailNickname) = True Then

                Dim mailNicknameProp As String = String.Empty
                mailNicknameProp = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.MailNickname, vbCr, False)

                If Not String.IsNullOrEmpty(mailNicknameProp) AndAlso mailNicknameProp.StartsWith("mig$", StringComparison.InvariantCultureIgnoreCase) Then
                    IsLinked = True
                End If
            End If

            If resROW.Properties.Contains("sAMAccountName") = True Then

                Dim accountProp As String = String.Empty
                accountProp = LDAP.Common.GetSRStringProp(resROW, "sAMAccountName", vbCr, False)

                If Not String.IsNullOrEmpty(accountProp) AndAlso accountProp.StartsWith("DRU_") Then
                    IsLinked = True
                End If
            End If

            'skip users that have noreputy attribute present (this will be cross forest migrated groups.)
            If resROW.Properties.Contains(NoRepattrib) = True Then
                Dim noreptest As String = String.Empty
                noreptest = LDAP.Common.GetSRStringProp(resROW, NoRepattrib, vbCr, False)

                If Not String.IsNullOrEmpty(noreptest) Then 'user has had the value ser since this is the only value being injected into NOREP
                    Dim NoRepAttributeValue As String = CStr(Common.ObtainAppSetting("NoRepAttributeValue", Common.AppSettingType.STRINGTYPE, "Control", True, ""))
                    If noreptest.ToUpper.Contains(NoRepAttributeValue.ToUpper) OrElse noreptest.ToLower.Contains(NoRepAttributeValue.ToLower) Then
                        IsLinked = True 'we set to islinked this way the existing checking code will handle this
                        NORepSet = True
                    End If
                End If

            End If

            'here we check to see if we are using USN based onject tracking before we even try to see if we cab search the database.
            If CBool(Common.ObtainAppSetting("USNBasedSynchEnabled", Common.AppSettingType.LOGICALTYPE, "Control", False, "")) = True Then
                Try
                    'determin if USN based object tracking is enabled (the agreent suports it, and the DC suports it)
                    If CaOptions.UseUSNBasedObjectTracking = True Then
                        If UseUsnBasedSynch = True AndAlso Not CaOptions.DeleteAndRecreate Then
                            Dim _ObjectSynchOjbect As DS_SynchObjectDataBase.Ts_SynchDatabaseRow = Nothing
                            If Not _userDataBase Is Nothing Then
                                'we identify the object by using the source AD GUID.
                                Dim row As DS_SynchObjectDataBase.Ts_SynchDatabaseRow() = _userDataBase.Ts_SynchDatabase.Select("SourceGUID = '" & New Guid(LDAP.Common.GetSRBinaryProp(resROW, "objectGUID", 0, True)).ToString & "'")
                                If Not row Is Nothing AndAlso row.Length = 1 Then
                                    _ObjectSynchOjbect = row(0)
                                End If
                            End If

                            If Not _ObjectSynchOjbect Is Nothing Then
                                'we compare the uSNChanged stored in the db row with the one on the object
                                'and then update the stale flag and refresh the object in the db.
                                If _ObjectSynchOjbect.uSNChanged <> 0 Then
                                    If _ObjectSynchOjbect.uSNChanged = LDAP.Common.GetSRProp(resROW, "uSNChanged", False) Then
                                        'then we skip this object and flag it out.
                                        IsLinked = True
                                        IsLinkedByUSN = True
                                        WriteConsole("The source object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " with a uSNChanged value of " & _ObjectSynchOjbect.uSNChanged.ToString & " has not changed since the last time it was processed, this object will be skipped.", , ConsoleColor.White)
                                        _ObjectSynchOjbect.LastUpdated = Date.Now
                                        _ObjectSynchOjbect.IsStale = False
                                        _ObjectSynchOjbect.StaleCount = 0
                                        _ObjectSynchOjbect.AcceptChanges()
                                    Else
                                        WriteConsole("The source object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " with a uSNChanged value of " & _ObjectSynchOjbect.uSNChanged.ToString & " has changed since the last time it was processed, this object will be processed.", , ConsoleColor.Green)

                                    End If

                                End If
                            End If


                        Else
                            WriteConsole("USN based object tracking is disabled for this run due to the Delete and recreate UI option being enabled in the UI.", , ConsoleColor.Yellow)
                        End If

                    Else
                        WriteConsole("USN based object tracking is disabled per UI.", , ConsoleColor.Yellow)
                    End If

                Catch ex As Exception
                    WriteConsole("Error during USN database search for object " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & ". The object will be processed. The error was: " & ex.Message, True, ConsoleColor.Green)
                    'just continue.
                End Try

            Else
                WriteConsole("USN based object tracking is disabled per the registry setting USNBasedSynchEnabled being set to false or 0.", , ConsoleColor.Yellow)

            End If

            Dim UserDn As String = LDAP.Common.GetSRStringProp(resROW, My.Resources.Strings.DistinguishedName, vbCr, False)
            If Not IsLinked Then
                'here we get the Dir entry for the current source object.
                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(resROW.Path, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)

                If Not CurrentSourceUser Is Nothing AndAlso Not CaOptions.PreScript Is Nothing AndAlso CaOptions.PreScript.RunScript = True Then

                    Try
                        WriteConsole("Attempting to Start Pre-script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr), , ConsoleColor.Yellow)
                        Logic.RunScript(New Logic.ScriptDirectoryObejcts(CurrentSourceUser, Nothing), CaOptions, Logic.ScriptMode.Precript)
                        WriteConsole("Completed Pre-script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr), , ConsoleColor.Yellow)
                    Catch ex As Exception
                        WriteConsole("Error running Pre-Script for object " & LDAP.Common.GetStringProp(CurrentSourceUser, "distinguishedName", vbCr) & ". The error was:" + ex.ToString, True)
                    End Try
                End If

                'here we get a list of the active objects in the targt environment based on the link attribute for the CA.
                WriteConsole("Building list of target objects to use for member resolution based on link attribute " & IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, IIf(CaOptions.LinkAttribute = iBase.LinkAttrib.Custom, CaOptions.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), CaOptions.LinkAttribute))))
                ' This target search runs again for every user that is processed, whereas the
                ' group pass builds it once before its loop.
                Dim SynchObject As Dictionary(Of String, String) = DoFindSynchObjectsInTarget(CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, targetGc, CaOptions)
                If SynchObject Is Nothing Then
                    SynchObject = New Dictionary(Of String, String)
                End If

                WriteConsole("Completed build of list. The search returned " & SynchObject.Count.ToString & " objects total")


                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user, contact, shareduser or group
                    Dim processUser = New User(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, SynchObject)

                    Status = processUser.DoWork(False, False)
                    processUser.Dispose()
                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & resROW.Path & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    Case iBase.ErrStatus.Completed
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)

                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed, iBase.ErrStatus.FailedDupeCheck
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.Failed, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = UserDn
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.MigratingSkip
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & " has resulted in this object being skipped as its currently marked as activity migrating.", , ConsoleColor.White)
                        Status.SourceDN = UserDn
                        _CompletedUsers.Add(Status)

                    Case iBase.ErrStatus.Provisioned
                        WriteConsole(My.Resources.Strings.ProcessForUser & UserDn & " object creation completed. Object is new and will automatically be processed in a second pass to set Exchange attributes.", , ConsoleColor.White)
                        NewObjects.Add(New NewObject(resROW.Path, UserDn, Now))
                End Select
                If Not CurrentSourceUser Is Nothing Then
                    CurrentSourceUser.Close()
                End If
            ElseIf NORepSet = True AndAlso IsLinked = True Then
                WriteConsole("User " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", , ConsoleColor.Green)

                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "User " & UserDn & " has been skipped due to NOREP being present in " & NoRepattrib & ".", "")
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
                RemoveUserDataRow(UserDn)
            ElseIf IsLinkedByUSN = True Then
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "User " & LDAP.Common.GetSRProp(resROW, "distinguishedName", False) & " has been skipped due to USN has not changed since last processed.", "")

                ObjStatus.SourceDN = UserDn

                _SkippedUsers.Add(ObjStatus)
            Else 'then the users were not processed as they are link by part of a previous run.
                Dim ObjStatus As Status = New Status(ErrStatus.Skipped, "User " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, "")
                WriteConsole("User " & UserDn & My.Resources.Strings.IsBeingSkippedAsItHasAlreadyBeenMigratedFromTheSource, , ConsoleColor.Green)
                ObjStatus.SourceDN = UserDn
                _SkippedUsers.Add(ObjStatus)
                RemoveUserDataRow(UserDn)
            End If

            WriteConsole(My.Resources.Strings.UnderscoreLine)
            CurrentUser += 1
        Next

        'processing of any new objects - this is where we notice that we need to reset our options to now set the exchange related attributes.
        CaOptions.DeleteAndRecreate = False 'clear the flag to prevent endless loop.
        If Not NewObjects Is Nothing AndAlso NewObjects.Count <> 0 Then
            CurrentUser = 1
            WriteConsole(My.Resources.Strings.UnderscoreLine)
            WriteConsole("A total of " & NewObjects.Count.ToString & " new objects remain to be processed and will begin now.", , ConsoleColor.Yellow)
            If TargetExchangeOrg.ExchangeVersionString(False) = "2000" OrElse TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then
                WriteConsole("Note: new objects must be processed by the Exchange Recipient Update Service (RUS) in order to be fully provisioned.", , ConsoleColor.Yellow)
                WriteConsole("To learn more about the RUS visit - http://support.microsoft.com/kb/319065.", , ConsoleColor.Yellow)
            End If
            WriteConsole(My.Resources.Strings.UnderscoreLine)

            For Each nobj As NewObject In NewObjects
                Console.Title = Common.ApplicatioName & " : Processing " & CurrentUser.ToString & " of " & NewObjects.Count.ToString & " new objects." & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)
                'insure that the new objects have aged at least the number of seconds desired to allow for Eg, DC, GG replication
                Dim waittimesec As Integer = CInt(Common.ObtainAppSetting("NewObjectWaitTimeInTotalSec", Common.AppSettingType.NUMERICTYPE, "Control", True, ""))

                If (Date.Now.Subtract(nobj.WhenCreated).TotalSeconds) < waittimesec Then
                    'then we put the application to sleep until just after the object ages to the point where we hope it has replicated to the necessary DC and GC level or hope for the best.
                    WriteConsole("Object " & nobj.DN & " is " & Date.Now.Subtract(nobj.WhenCreated).TotalSeconds.ToString & " seconds old. Waiting for object to age to " & waittimesec & " Seconds for DC/GG replication. To change the wait time add the following value NewObjectWaitTimeInTotalSec under HKEY_LOCAL_MACHINE\SOFTWARE\Ellerix\Ellerix Collaboration Suite XX.X\Control in the registry.")
                    Dim singleobjectwaittime As Integer = CInt((waittimesec) - Date.Now.Subtract(nobj.WhenCreated).TotalSeconds) * 1000
                    If singleobjectwaittime > 1 Then
                        System.Threading.Thread.Sleep(singleobjectwaittime) 'Sleep For The Needed Time To Allow the object to replicate.
                    End If
                    'wait for the correct time here before we process the object.
                End If

                Dim CurrentSourceUser As DirectoryEntry = LDAP.Common.GetAdObject(nobj.AdsPath, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password, False, False, Nothing)
                ' The second pass hands User Nothing in place of the target link list.
                Dim Status As Status = Nothing
                'here we need to create the current object class form the source object data we just read.
                If CurrentSourceUser IsNot Nothing Then
                    'process the user, contact, shareduser or group
                    Dim processUser = New User(_userDataBase, CaOptions.SourceCreds, CaOptions.TargetCreds, CurrentSourceUser, Props, SourceGc, targetGc, CaOptions, CaOptions.TargetObjectType, SourceExchangeOrg, TargetExchangeOrg, CaOptions.UseLinkAttribute, CaOptions.LinkAttribute, Nothing)
                    Status = processUser.DoWork(False, False)
                    processUser.Dispose()
                Else
                    'fabricate a status for the current no work item.
                    Status = New Status(ErrStatus.Failed, "Could not bind to source object " & nobj.AdsPath & ". The object may have been moved or deleted.", "")
                End If

                'set syncronization status 
                Select Case Status.ReasonCode
                    ' This pass records only Completed, CompletedWithErrors, Failed and None. Any other code leaves the object
                    ' out of every total.
                    Case iBase.ErrStatus.Completed
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.Completed, , ConsoleColor.White)
                        Status.SourceDN = nobj.DN
                        _CompletedUsers.Add(Status)

                    Case iBase.ErrStatus.CompletedWithErrors
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.CompletedWithErrors, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.Failed
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.Failed, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)

                    Case iBase.ErrStatus.None
                        WriteConsole(My.Resources.Strings.ProcessForUser & nobj.DN & My.Resources.Strings.ReturnedWithNoStatusPleaseVerifyObject, True)
                        Status.SourceDN = nobj.DN
                        _FailedUsers.Add(Status)
                End Select

                If Not CurrentSourceUser Is Nothing Then
                    CurrentSourceUser.Close()
                End If

                CurrentUser += 1
            Next
        End If

        Console.Title = Common.ApplicatioName & " - " & Path.GetFileNameWithoutExtension(CaOptions.AgreementFileSystemLocation)
        Try
            'cleaup remaining objects from this run.
            'unload the objects from mamory.
            If Not TargetExchangeOrg.ExchangePowerShell Is Nothing Then
                TargetExchangeOrg.ExchangePowerShell.dispose()
            End If
            SourceExchangeOrg = Nothing
            TargetExchangeOrg = Nothing

            SourceGc.Close()
            SourceGc.Dispose()
            TargetCont.Close()
            TargetCont.Dispose()
            targetGc.Close()
            targetGc.Dispose()
            results.Dispose()
        Catch ex As Exception

        End Try

    End Sub

#End Region
#End Region

    ''' <summary>
    ''' UseUsnBasedSynch comes out True only when USN.data exists, deserializes, and names the same
    ''' DC host (case-insensitive) with the same invocationID as now. Every other path rewrites
    ''' USN.data with the current values. A first run or a DC change therefore disables skipping
    ''' once, and the next run can use it again.
    ''' </summary>
    Private Sub DoUSNDomainControllerCheck(ByRef UseUsnBasedSynch As Boolean, ByRef UsnData As Logic.uSNSynchData)


        Try
            UsnData = Logic.GetuSNSynchData(CaOptions.SourceCreds.ServerName, CaOptions.SourceCreds.LdapPort, CaOptions.SourceCreds.Domain, CaOptions.SourceCreds.Username, CaOptions.SourceCreds.Password)
            If CaOptions.UseUSNBasedObjectTracking Then
                WriteConsole("Domain USN information from the source RootDse: dnsHostName: " & UsnData.dnsHostName & " HighestCommitedUSN: " & UsnData.HighestCommitedUSN.ToString & " invocationID id: " & UsnData.invocationID.ToString, , ConsoleColor.White)

            End If
            If Not UsnData Is Nothing Then
                If File.Exists(CaOptions.AgreementFileSystemLocation & "\USN.data") = True Then
                    'then we need to compare this to the last serilized version.
                    Dim LastSavedUsnData As Logic.uSNSynchData = Logic.uSNSynchData.DeSerializeFromFile(CaOptions.AgreementFileSystemLocation & "\USN.data")

                    If Not LastSavedUsnData Is Nothing Then
                        If CaOptions.UseUSNBasedObjectTracking Then
                            WriteConsole("Domain USN information cached to disk from last processing: dnsHostName: " & LastSavedUsnData.dnsHostName & " HighestCommitedUSN: " & LastSavedUsnData.HighestCommitedUSN.ToString & " invocationID id: " & LastSavedUsnData.invocationID.ToString, , ConsoleColor.White)
                        End If
                        ' Each DC keeps its own USN sequence, so uSNChanged values stored from a
                        ' different host cannot be compared.
                        If LastSavedUsnData.dnsHostName.ToLower = UsnData.dnsHostName.ToLower Then
                            'then we have  a match now we need to look at the invocationID of the respective DC and compare that to what ever we were sent earlier
                            If LastSavedUsnData.invocationID = UsnData.invocationID Then
                                ' Same host and same invocationID mean the stored uSNChanged
                                ' values are comparable.
                                UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                                UseUsnBasedSynch = True
                            Else
                                WriteConsole("The host used with this agreement last time was " & LastSavedUsnData.dnsHostName & " invocationID of " & LastSavedUsnData.invocationID.ToString & " has changed due to a restore operation, therefore, USN tracking will be disabled for this run of the CA.", , ConsoleColor.Yellow)
                                UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                            End If
                        Else
                            WriteConsole("The host used with this agreement last time was " & LastSavedUsnData.dnsHostName & " and the host now being used is " & UsnData.dnsHostName & ", therefore, USN tracking will be disabled for this run of the CA.", , ConsoleColor.Yellow)
                            UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                        End If
                    Else
                        UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                    End If
                Else
                    UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                End If
            End If

        Catch ex As Exception
            ' Any error leaves UseUsnBasedSynch False, and the run continues without USN skipping.
            WriteConsole("Problem checking USN status on this CA. The agreement will still run, however, no USN tracking will be available. The error was: " + ex.ToString, , ConsoleColor.Magenta)
            Try
                'serializ to ensure that the process error states aee not check there usn.
                If Not UsnData Is Nothing Then
                    UsnData.SerializeToFile(CaOptions.AgreementFileSystemLocation & "\USN.data")
                End If
            Catch ex2 As Exception
                WriteConsole("Problem checking USN status on this CA. The agreement will still run, however, no USN tracking will be available. The error was: " + ex.ToString, , ConsoleColor.Magenta)
            End Try

        End Try


    End Sub

    ''' <summary>
    ''' Removes every row whose SourceDistinguishedName equals Source. Single quotes are doubled for
    ''' the Select expression, so "CN=a'b" becomes "CN=a''b". Called only from real runs, where Main
    ''' always creates _userDataBase.
    ''' </summary>
    Private Sub RemoveUserDataRow(ByVal Source As String)
        'here we locate a user peince of data that was found to no longer be relevent inorder to try to cleanup long standing objects.

        Dim rows As DS_SynchObjectDataBase.Ts_SynchDatabaseRow() = _userDataBase.Ts_SynchDatabase.Select("SourceDistinguishedName = '" & Source.Replace("'", "''") & "'")
        If Not rows Is Nothing AndAlso rows.Length <> 0 Then
            For Each row As DS_SynchObjectDataBase.Ts_SynchDatabaseRow In rows
                _userDataBase.Ts_SynchDatabase.Rows.Remove(row)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Binds to server:port, plus RootDN when given, with the passed credentials and returns every
    ''' match. Server, domain and user must not be Nothing; the password may be. The properties
    ''' loaded always come from CaOptions.SourceFilter, whichever credentials are passed.
    ''' </summary>
    Private Function RunQuery_QueryBasedGroup(ByRef Creds As NetCredential, ByVal RootDN As String, ByVal SearchScope As SearchScope, ByVal FilterString As String) As SearchResultCollection

        If Creds.ServerName Is Nothing Then
            Throw New ArgumentNullException(My.Resources.Strings.AValueDomainControllerIsRequired)
        End If
        If Creds.Domain Is Nothing Then
            Throw New ArgumentNullException(My.Resources.Strings.AValueDomainIsRequired)
        End If
        If Creds.Username Is Nothing Then
            Throw New ArgumentNullException(My.Resources.Strings.AValueUserNameIsRequired)
        End If


        Dim RootDirectory As DirectoryEntry = Nothing
        If String.IsNullOrEmpty(RootDN) Then
            RootDirectory = LDAP.Common.GetAdObject(Creds.ServerName & ":" & Creds.LdapPort.ToString, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)
        Else
            RootDirectory = LDAP.Common.GetAdObject(Creds.ServerName & ":" & Creds.LdapPort.ToString & "/" & RootDN, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)
        End If
        If RootDirectory Is Nothing Then
            Throw New Exception(My.Resources.Strings.CouldNotBindToTheSourceDirectoryObjectMakeSureTheInformation)
        End If


        Dim Searchresults As SearchResultCollection = _
            (LDAP.Common.CreateDirectorySearcher(True, RootDirectory, SearchScope, FilterString, CaOptions.SourceFilter.PropertiesToLoad.ToArray)).FindAll

        Return Searchresults

    End Function

    ''' <summary>
    ''' Builds the older ObjectMatchTable layout, the one Main converts when it finds it in
    ''' users.data. ForceRebuild drops an existing table first; without it an existing table is left
    ''' as it is.
    ''' </summary>
    Public Sub MakeSynchTable(ByVal Ds As DataSet, Optional ByVal ForceRebuild As Boolean = False)

        If Ds Is Nothing Then
            Throw New NullReferenceException("The dataset cannot be null")
        End If

        If Not Ds.Tables.Contains("ObjectMatchTable") = True OrElse ForceRebuild Then

            If Ds.Tables.Contains("ObjectMatchTable") = True AndAlso ForceRebuild Then
                Ds.Tables.Remove("ObjectMatchTable")
            End If

            ' DataSetName is the agreement folder name without extension.
            Ds.DataSetName = Path.GetFileNameWithoutExtension(CA_Location)
            Dim dt As DataTable = Ds.Tables.Add("ObjectMatchTable")
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            dt.Columns.Add("SourceGUID", System.Type.GetType("System.String"))
            dt.Columns.Add("TargetGUID", System.Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", System.Type.GetType("System.String"))
            dt.Columns.Add("SourceDistinguishedName", System.Type.GetType("System.String"))
            dt.Columns.Add("TargetDistinguishedName", System.Type.GetType("System.String"))
            dt.Columns.Add("LastUpdated", System.Type.GetType("System.DateTime"))
            dt.Columns.Add("IsStale", System.Type.GetType("System.Boolean"))
            Dim c As DataColumn = dt.Columns.Add("StaleCount")
            c.DefaultValue = 0
            c.AllowDBNull = False
            c.DataType = System.Type.GetType("System.String")
        End If
    End Sub

    ''' <summary>
    ''' PowerShellHostOverride takes priority over the org's server list. Otherwise the first
    ''' 2010-or-later server that yields an instance is returned. An exception on any server is
    ''' rethrown, so later servers are not tried. Nothing means no server qualified.
    ''' </summary>
    Private Function DoGetExchange2010PowerShell(ByVal TempDc As NetCredential, ByVal Exinfo As EXOrgInfo) As Object

        If Common.ObtainAppSetting("PowerShellHostOverride", Common.AppSettingType.STRINGTYPE, "Control", False, "") <> String.Empty Then
            'then we just replace the hostname being used here to redirect the powershell connection to the 
            'user specified hostname supplied by the registry override.
            Try

                ' The helper assembly is loaded from the application folder, and the host is
                ' placed into the remote PowerShell endpoint with full serialization.
                Dim ExAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Ex2010PowerShell.dll")

                'now we create a reference of the type that we wish to use as declared in the dll we just loaded.
                Dim Exserv As Object = ExAssembly.CreateInstance("Ellerix.Migration.Staging.Exchange2010.Exchange2010Administration", True, (Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.CreateInstance), Nothing, New Object() {String.Format("http://{0}/PowerShell/?serializationLevel=Full", Common.ObtainAppSetting("PowerShellHostOverride", Common.AppSettingType.STRINGTYPE, "Control", False, "")), TempDc}, Nothing, Nothing)
                If Not Exserv Is Nothing Then
                    Return Exserv
                Else
                    Throw New NotSupportedException("The 'PowerShellHostOverride' host name " & Common.ObtainAppSetting("PowerShellHostOverride", Common.AppSettingType.STRINGTYPE, "Control", False, "") & " is not a valid Exchange PowersShell host.")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        ElseIf Exinfo.ExchangeServers IsNot Nothing AndAlso Exinfo.ExchangeServers.Count <> 0 Then
            'now we work through the list of exchange servers and we return on the first valid Exchange 2010 or later instance that we find. ignore all others.
            For Each Exser As EXServerInfo In Exinfo.ExchangeServers
                Try
                    If Exser.ServerIs2010 OrElse Exser.ServerIs2013 OrElse Exser.ServerIs2016 OrElse Exser.ServerIs2019 Then
                        Dim ExSer201x As Reflection.Assembly = Reflection.Assembly.LoadFrom(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Ex2010PowerShell.dll")

                        'now we create a reference of the type that we wish to use as declared in the dll we just loaded.
                        Dim Exserv As Object = ExSer201x.CreateInstance("Ellerix.Migration.Staging.Exchange2010.Exchange2010Administration", True, (Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.CreateInstance), Nothing, New Object() {String.Format("http://{0}/PowerShell/?serializationLevel=Full", Exser.ServerName), TempDc}, Nothing, Nothing)

                        If Not Exserv Is Nothing Then
                            Return Exserv
                        End If
                    End If

                Catch ex As Exception
                    Throw ex
                End Try

            Next
        End If

        Return Nothing

    End Function

End Module
