' Keeps an in-memory list of component license records and synchronises it with a local server
' process over Windows mailslots. Construction checks that a process with the server's name is
' running, starting it from the application folder if none is, then opens a uniquely named reply
' slot and a writer to the server's fixed slot. GetVar sends a request and polls for the reply,
' SetVar sends a one-way update, and both hold a named mutex so requests from different instances
' and processes do not interleave. Load turns four pipe-separated server values into the list, and
' SaveChanges writes them back and reloads.
Imports System.DirectoryServices
Namespace ЛИСЭНСЬ

    Public Class Components
        Inherits List(Of ComponentLicense)

        ''' <summary>
        ''' Entry i of each of these four arrays describes the same component, as split by the last
        ''' Load.
        ''' </summary>
        Private _names As String()
        Private _meters As String()
        Private _evals As String()
        Private _unlims As String()
        Private _reader As MailSlotReader
        Private _writer As MailSlotWriter
        Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
        ''' <summary>
        ''' Lets the API fill a 260-character buffer and keeps only as many characters as it
        ''' reports; a return of 0, for example when the file does not exist, gives an empty string.
        ''' </summary>
        Public Shared Function GetShortName(ByVal sLongFileName As String) As String
            Dim lRetVal As Long
            Dim sShortPathName As String = Space(260)
            Dim lBuffer As Integer = Len(sShortPathName)
            lRetVal = GetShortPathName(sLongFileName, sShortPathName, lBuffer)
            If lRetVal <> 0 Then GetShortName = sShortPathName.Substring(0, CInt(lRetVal)) Else GetShortName = ""
        End Function
        Public Sub New()
            ' The server may be listed under its short file name, so both that form and the plain
            ' name are tested; without a short name the plain name is used for both tests.
            Dim psoc = GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "pslicsrvr.exe")
            If psoc = "" Then
                psoc = ("pslicsrvr")
            Else
                psoc = IO.Path.GetFileNameWithoutExtension(psoc)
            End If
            For Each p As Process In Process.GetProcesses
                Try
                    If p.ProcessName.Equals("pslicsrvr", StringComparison.OrdinalIgnoreCase) OrElse p.ProcessName.Equals(psoc) Then
                        GoTo _started
                    End If
                Catch ex As InvalidOperationException
                    ' The process has ended since the list was read, so it is not the server.
                End Try
            Next

            Process.Start(New ProcessStartInfo With {.UseShellExecute = False, .FileName = IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "pslicsrvr.exe")})
            ' Gives a newly started server a second to create its slot; nothing checks that it
            ' did.
            Threading.Thread.Sleep(1000)
_started:
            ' A fresh GUID gives each instance its own reply slot, so replies meant for one client
            ' are not read by another.
            _reader = New MailSlotReader(New SlotName(Guid.NewGuid.ToString))
            _writer = New MailSlotWriter(New SlotName("pslicsvr"))
            Me.Load()
        End Sub
        ''' <summary>
        ''' Builds the list from four parallel pipe-separated strings instead of asking the server:
        ''' Names "A|B" with Meters "5|0" gives A 5 meters and B 0. A list shorter than Names, or
        ''' text that does not convert, throws here, since nothing catches it.
        ''' </summary>
        Friend Sub New(ByVal Names As String, ByVal Meters As String, ByVal Evals As String, ByVal Unlimiteds As String)
            Dim psoc = GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "pslicsrvr.exe")
            If psoc = "" Then
                psoc = ("pslicsrvr")
            Else
                psoc = IO.Path.GetFileNameWithoutExtension(psoc)
            End If

            For Each p As Process In Process.GetProcesses
                Try
                    If p.ProcessName.Equals("pslicsrvr", StringComparison.OrdinalIgnoreCase) OrElse p.ProcessName.Equals(psoc) Then
                        GoTo _started
                    End If
                Catch ex As InvalidOperationException
                    ' The process has ended since the list was read, so it is not the server.
                End Try
            Next

            Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "pslicsrvr.exe"))
            Threading.Thread.Sleep(1000)

_started:
            _reader = New MailSlotReader(New SlotName(Guid.NewGuid.ToString))
            _writer = New MailSlotWriter(New SlotName("pslicsvr"))

            Dim arrName() As String = New String() {}
            If Not String.IsNullOrEmpty(Names) Then
                arrName = Names.Split("|"c)
            End If
            Dim arrMeter() As String = New String() {}
            If Not String.IsNullOrEmpty(Meters) Then
                arrMeter = Meters.Split("|"c)
            End If
            Dim arrEvals() As String = New String() {}
            If Not String.IsNullOrEmpty(Evals) Then
                arrEvals = Evals.Split("|"c)
            End If
            Dim arrUnlimiteds() As String = New String() {}
            If Not String.IsNullOrEmpty(Unlimiteds) Then
                arrUnlimiteds = Unlimiteds.Split("|"c)
            End If

            For Index As Integer = 0 To arrName.Length - 1
                Add(New ComponentLicense(arrName(Index), CType(arrMeter(Index), Integer), CType(arrEvals(Index), Boolean), CType(arrUnlimiteds(Index), Boolean)))
            Next
        End Sub

        Public ReadOnly Property IsSuiteLicense As Boolean
            Get
                ' An empty reply counts as a suite license; otherwise the text is parsed as a
                ' Boolean and inverted, so "False" yields True.
                Dim standalone = GetVar("standalone")
                If String.IsNullOrEmpty(standalone) Then Return True
                Return Not Boolean.Parse(standalone)
            End Get
        End Property

        Public ReadOnly Property SuiteLicenseCount() As Integer
            Get
                Dim ciCount As Integer
                ' An empty or non-integer reply reads as 0.
                If Integer.TryParse(GetVar("get.ts_keydata_01"), ciCount) Then
                    Return ciCount
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        ''' Writes "get.name:replyslot" and resends it every 50 ms until any message sits in the
        ''' reply slot, so this blocks for as long as the server stays silent. Among the messages
        ''' read, the first one starting with "name=" (case ignored, with the "get." prefix stripped
        ''' by Substring(4)) supplies the text after its first "=", so "standalone=False" gives
        ''' "False". No match gives an empty string.
        ''' </summary>
        Friend Function GetVar(ByVal varName As String) As String

            If _writer Is Nothing Then Throw New Exception("The License manager service is not running.")
            ' The mutex is named, so it is shared across processes; the Using block releases it on
            ' every exit, including the Return inside.
            Using New MutexThis("Ellerix.LicenseManager.GetSetVar")
                If varName.StartsWith("get.", StringComparison.OrdinalIgnoreCase) = False Then _
                    varName = "get." + varName
                Dim response() As String
                Do
                    _writer.WriteData(varName + ":" + _reader.Name.Name)
                    Threading.Thread.Sleep(50)
                    response = _reader.GetString
                Loop While response.Length = 0

                For Each item As String In response
                    If item.StartsWith(varName.Substring(4) + "=", StringComparison.OrdinalIgnoreCase) Then
                        Return item.Substring(item.IndexOf("=") + 1)
                    End If
                Next
                Return ""
            End Using
        End Function
        ''' <summary>
        ''' Sends "set.name:value" under the same mutex and returns only whether the write
        ''' succeeded; no reply is read.
        ''' </summary>
        Friend Function SetVar(ByVal varName As String, ByVal value As String) As Boolean

            If _writer Is Nothing Then Throw New Exception("The License manager service is not running.")
            Using New MutexThis("Ellerix.LicenseManager.GetSetVar")
                If varName.StartsWith("set.", StringComparison.OrdinalIgnoreCase) = False Then _
                    varName = "set." + varName
                Return _writer.WriteData(varName + ":" + value)
            End Using
        End Function
        Friend Sub Load()

            ' Clearing first makes a repeated Load replace the list rather than append to it.
            Me.Clear()

            ' With no stored names, two default components are used, each an evaluation with 0
            ' meters and not unlimited.
            If String.IsNullOrEmpty(GetVar("get.TS_KEYDATA_20")) Then
                _names = {"MMM", "PFMM"}
                _meters = {"0", "0"}
                _unlims = {"False", "False"}
                _evals = {"True", "True"}
            Else
                _names = GetVar("get.TS_KEYDATA_20").Split("|"c)
                _meters = GetVar("get.TS_KEYDATA_21").Split("|"c)
                _evals = GetVar("get.TS_KEYDATA_22").Split("|"c)
                _unlims = GetVar("get.TS_KEYDATA_23").Split("|"c)
            End If

            ' If a list is shorter than the names or a value does not convert, the exception is
            ' swallowed and the components added so far remain.
            Try
                For Index As Integer = 0 To _names.Length - 1
                    Add(New ComponentLicense(_names(Index), CInt(_meters(Index)), CBool(_evals(Index)), CBool(_unlims(Index))))
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Reloading after the write makes the list hold what the server returns rather than the
        ''' edited objects; any exception ends the method silently, after whatever was already sent.
        ''' </summary>
        Friend Sub SaveChanges()
            Try
                SetVar("set.ts_keydata_20", Names)
                SetVar("set.ts_keydata_21", Meters)
                SetVar("set.ts_keydata_22", Evals)
                SetVar("set.ts_keydata_23", UnLimited)

                Load()
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Joins each Name with "|" and drops the trailing separator, giving "MMM|PFMM" for the two
        ''' defaults, the form Load splits again.
        ''' </summary>
        Friend ReadOnly Property Names As String
            Get
                Dim listNames = Me.GetEnumerator
                Dim sb As New System.Text.StringBuilder
                While (listNames.MoveNext)
                    sb.Append(listNames.Current.Name).Append("|")
                End While
                sb.Length -= 1
                Return sb.ToString
            End Get
        End Property
        Friend ReadOnly Property Meters As String
            Get
                Dim listmeter = Me.GetEnumerator
                Dim sb As New System.Text.StringBuilder
                While (listmeter.MoveNext)
                    sb.Append(listmeter.Current.MeterCount).Append("|")
                End While
                sb.Length -= 1
                Return sb.ToString
            End Get
        End Property
        ''' <summary>
        ''' Booleans append as "True" or "False", which CBool in Load converts back.
        ''' </summary>
        Friend ReadOnly Property Evals As String
            Get
                Dim listevals = Me.GetEnumerator
                Dim sb As New System.Text.StringBuilder
                While (listevals.MoveNext)
                    sb.Append(listevals.Current.IsEval).Append("|")
                End While
                sb.Length -= 1
                Return sb.ToString
            End Get
        End Property
        Friend ReadOnly Property UnLimited As String
            Get
                Dim listunmeters = Me.GetEnumerator
                Dim sb As New System.Text.StringBuilder
                While (listunmeters.MoveNext)
                    sb.Append(listunmeters.Current.IsUnlimited).Append("|")
                End While
                sb.Length -= 1
                Return sb.ToString
            End Get
        End Property

        Public Class ComponentLicense
            Public Name As String = ""
            Public MeterCount As Integer
            Public IsEval As Boolean
            Public IsUnlimited As Boolean
            Sub New(ByVal name As String, ByVal meterCount As Integer, ByVal isEval As Boolean, ByVal isUnlimited As Boolean)
                Me.Name = name
                Me.MeterCount = meterCount
                Me.IsEval = isEval
                Me.IsUnlimited = isUnlimited
            End Sub
        End Class

        ''' <summary>
        ''' Returns the first component whose name matches without regard to case, or Nothing;
        ''' Overloads keeps the inherited integer indexer available beside this one.
        ''' </summary>
        Default Overloads ReadOnly Property Component(ByVal Name As String) As ComponentLicense
            Get
                Dim lic As ComponentLicense = Nothing
                Dim listComponents = Me.GetEnumerator
                While (listComponents.MoveNext)
                    If listComponents.Current.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) Then
                        lic = listComponents.Current
                        Exit While
                    End If
                End While
                Return lic
            End Get
        End Property

        ReadOnly Property ComponentExists(ByVal Name As String) As Boolean
            Get
                Dim listComponents = Me.GetEnumerator
                While (listComponents.MoveNext)
                    If listComponents.Current.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) Then

                        Return True

                    End If
                End While
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Owns a named mutex for the span of a Using block: the constructor blocks until it is
        ''' acquired, and Dispose releases it only once, ignoring release errors.
        ''' </summary>
        Private Class MutexThis
            Implements IDisposable

            Private disposedValue As Boolean = False        ' To detect redundant calls

            Private m As System.Threading.Mutex

            ' IDisposable
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If Not m Is Nothing Then
                            Try
                                m.ReleaseMutex()
                            Catch
                                ' throw away any errors
                            End Try
                        End If

                    End If
                End If
                Me.disposedValue = True
            End Sub

            Public Sub New(ByVal Name As String)
                ' An AbandonedMutexException means the previous owner exited without releasing;
                ' the wait still grants ownership, so after it is swallowed this instance holds
                ' the mutex.
                Try
                    ' Backslashes are replaced because the system treats them in mutex names as a
                    ' namespace separator.
                    Name = Name.Replace(":", "_").Replace("\", "_")
                    m = New Threading.Mutex(False, Name)
                    If Not m Is Nothing Then
                        m.WaitOne()
                    End If
                Catch ex As Threading.AbandonedMutexException

                End Try
            End Sub

        End Class
    End Class
End Namespace
